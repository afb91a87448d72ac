Imports BRIDEVEL_DeviceCommon
Imports System.IO
Imports System.Deployment.Application
Imports System.ServiceModel
Imports ComponentGo.Controls
Imports PlusDomain
Imports TalvaTix.PlusIO.BuiltInDataOut
Imports PlusWebCommon
Imports System.Net.Sockets
Imports PlusClientHelper
Imports Renci.SshNet
Imports System.Web.HttpUtility
Imports PlusCD.cPlusCD
Imports PlusCommon.cCommCenter
Imports PlusDataTransfer
Imports PlusDataTransfer.cCalibrationData
Imports PlusDataTransfer.cConfigData
Imports PlusCommon.cUserMgmt
Imports PlusCommon
Imports PlusCommon.cEventLogging
Imports MelmeVan.cReports
Imports SerDeviceComm
Imports BRIDEVEL_DeviceCommon.Constants
Imports PlusCommon.cEnum

Partial Public Class cLSAXR

    ''' <summary>
    ''' Builds a .dat file.
    ''' </summary>
    ''' <param name="sFile">The text string of the file to build.</param>
    ''' <param name="oDevice">Reference to a cDeviceOptionDR object.</param>
    ''' <param name="oClient">Reference to a cClientOptionDR object.</param>
    Public Function BuildOptionFile(ByVal sFile As String, ByRef oDevice As BRIDEVEL_DeviceCommon.cDeviceOptionDR, ByRef oClient As BRIDEVEL_DeviceCommon.cClientOptionDR) As Boolean
        ' Every WriteLine below is one field of the option file, and a field is known only by its
        ' place in the sequence. Adding, removing or reordering a line shifts every field after
        ' it. A retired field therefore has to keep its slot, as the literal "0" lines do.
        Dim fp As StreamWriter
        ' Index for the two fixed-size test-time tables near the end. Both For loops reuse it, and
        ' each loop starts it again at zero.
        Dim a As Integer

        ' Passing False overwrites any existing file at this path instead of appending to it. The
        ' writer is opened before the Try, so a failure here, such as a bad path or denied access,
        ' goes straight to the caller with nothing to dispose. This constructor writes UTF-8
        ' without a byte order mark.
        fp = New StreamWriter(sFile, False)

        ' There is no Catch. An exception from a property read, such as oDevice, oDevice.Settings
        ' or oClient being Nothing, or from a write, reaches the caller after the Finally block
        ' runs. The file was opened for overwrite, so such a failure leaves a truncated file in
        ' place of any earlier one. That file holds only the fields written so far, possibly none.
        Try
            ' Numeric values go through the TextWriter overload for their type, which formats them
            ' with the writer's format provider. That provider defaults to the current culture, so
            ' a non-integer level is written with the machine's decimal separator.
            fp.WriteLine(oDevice.Settings.Fail_Level)
            fp.WriteLine(oDevice.Settings.Warn_Level)
            fp.WriteLine(oDevice.Settings.High_Brac_Level)
            ' This placeholder holds the field's position, and its value is always zero.
            fp.WriteLine("0")
            ' EngineRun is written in its own text form, without the 1 or 0 conversion used for
            ' the flags. It is written a second time near the end of the file.
            fp.WriteLine(oDevice.EngineRun)
            ' For a Boolean, CType to Short gives -1 for True, and Math.Abs turns that into 1. A
            ' flag is therefore written as 1 or 0, and every wrapped flag below follows the same
            ' pattern.
            fp.WriteLine(Math.Abs(CType(oClient.Horn, Short)))
            fp.WriteLine(Math.Abs(CType(oDevice.Settings.High_BrAC_Violation, Short)))
            fp.WriteLine(Math.Abs(CType(oClient.ImmobileEnable, Short)))
            fp.WriteLine(Math.Abs(CType(oClient.RestrictEnable, Short)))
            ' Each retest window is a low-then-high pair. The first and second windows come here,
            ' and the subsequent pair is written later at its own position.
            fp.WriteLine(oDevice.Settings.First_Retest_Low)
            fp.WriteLine(oDevice.Settings.First_Retest_High)
            fp.WriteLine(oDevice.Settings.Second_Retest_Low)
            fp.WriteLine(oDevice.Settings.Second_Retest_High)
            fp.WriteLine(oDevice.Settings.Max_Attempts)
            fp.WriteLine(oDevice.Settings.Violation_Reset_Counter)
            ' The value is scaled by 1440, the number of minutes in a day, so a value of 2 is
            ' written as 2880. The other grace periods multiplied by 1440 below follow the same
            ' rule.
            fp.WriteLine(oDevice.Settings.Grace_Period_Before_Serv * 1440)
            fp.WriteLine(oDevice.Settings.Grace_Period_After_Serv * 1440)
            fp.WriteLine(oDevice.Settings.Stall_Protect_Time)
            fp.WriteLine(oDevice.Settings.Louder_Tone_In)
            fp.WriteLine(oDevice.Settings.Violation_Recorded_In)
            fp.WriteLine(oDevice.Settings.First_Lockout_Time_Fail)
            fp.WriteLine(Math.Abs(CType(oDevice.Settings.Lockout_Violation, Short)))
            fp.WriteLine(Math.Abs(CType(oDevice.Settings.High_Brac_Lockout, Short)))
            fp.WriteLine(oDevice.Settings.Max_Lockout_vio)
            fp.WriteLine(oDevice.Settings.Max_High_Brac_Temp_Lockout)
            ' Unlike the grace periods on either side of it, this client value is written unscaled
            ' and is not multiplied by 1440.
            fp.WriteLine(oClient.OverrideGrace)
            fp.WriteLine(oDevice.Settings.Grace_Period_After_Vio * 1440)
            fp.WriteLine(oDevice.Settings.Grace_Period_After_Event_Log_Full * 1440)
            fp.WriteLine(oDevice.Settings.Grace_Period_After_Device_Mal * 1440)
            fp.WriteLine(oDevice.Settings.Horn_Blows_In)
            fp.WriteLine(oDevice.Settings.Subsequent_Lockout_Time_Fail)
            fp.WriteLine(oDevice.Settings.High_Brac_Lockout_Time)
            fp.WriteLine(oDevice.Settings.Min_Tach_Freq)
            fp.WriteLine(oDevice.Settings.Retest_Fail_Level)
            '8/1/2012 removed irrelevant settings
            fp.WriteLine("0")
            ' Max_Aborts is the only live value between the two zero placeholders, so both
            ' placeholders must keep their places around it.
            fp.WriteLine(oDevice.Settings.Max_Aborts)
            fp.WriteLine("0")
            'End 8/1/2012 removed irrelevant settings
            fp.WriteLine(oDevice.Settings.Max_High_Brac)
            fp.WriteLine(oDevice.Settings.Max_Disconnects)
            fp.WriteLine(oDevice.Settings.Too_Many_Fails)
            fp.WriteLine(oDevice.Settings.Max_Startup_Violation)
            fp.WriteLine(oDevice.Settings.Max_Running_Retest)
            fp.WriteLine(oDevice.Settings.Max_Lockout_vio_Early_Recall)
            fp.WriteLine(Math.Abs(CType(oDevice.Settings.Max_High_Brac_OnOff, Short)))
            fp.WriteLine(Math.Abs(CType(oDevice.Settings.Max_Disconnects_OnOff, Short)))
            fp.WriteLine(Math.Abs(CType(oDevice.Settings.Too_Many_Fails_OnOff, Short)))
            fp.WriteLine(Math.Abs(CType(oDevice.Settings.Max_Startup_Violation_OnOff, Short)))
            fp.WriteLine(Math.Abs(CType(oDevice.Settings.Max_Running_Retest_OnOff, Short)))
            fp.WriteLine(Math.Abs(CType(oDevice.Settings.Max_Lockout_Vio_OnOff, Short)))
            fp.WriteLine(oDevice.Settings.Subsequent_Retest_Low)
            fp.WriteLine(oDevice.Settings.Subsequent_Retest_High)
            ' The emergency override and its length come from the client object and are written as
            ' their own text, without the 1 or 0 conversion.
            fp.WriteLine(oClient.EmergencyOverride)
            fp.WriteLine(oClient.OverrideLength)
            fp.WriteLine(oDevice.Settings.Wait_Time_After_Initial_Fail)
            fp.WriteLine(oDevice.Settings.Max_Subsequent_Lockouts)
            fp.WriteLine(Math.Abs(CType(oDevice.Settings.Max_Subsequent_Lockouts_OnOff, Short)))
            fp.WriteLine(oDevice.Settings.Violation_Recorded_After)
            ' Math.Abs is applied here without the Short conversion, so the value must already be
            ' numeric. A negative number such as -3 is written as 3.
            fp.WriteLine(Math.Abs(oClient.Hum))
            fp.WriteLine(Math.Abs(CType(oClient.RunningRetest, Short)))
            ' From here most violation settings come as a flag followed by its value, so each
            ' on/off line sits directly above the value it switches.
            fp.WriteLine(Math.Abs(CType(oDevice.Settings.Retest_Refused_Vio_OnOff, Short)))
            fp.WriteLine(oDevice.Settings.Retest_Refused_Vio)
            fp.WriteLine(Math.Abs(CType(oDevice.Settings.Retest_Failed_Vio_OnOff, Short)))
            fp.WriteLine(oDevice.Settings.Retest_Failed_Vio)
            ' Repeated_Retest is a lone flag with no value line after it, which breaks the
            ' flag-then-value rhythm around it. A field added nearby has to be placed by counting,
            ' not by that rhythm.
            fp.WriteLine(Math.Abs(CType(oDevice.Settings.Repeated_Retest, Short)))
            fp.WriteLine(Math.Abs(CType(oDevice.Settings.Valid_Test_Confirmation_OnOff, Short)))
            fp.WriteLine(oDevice.Settings.Valid_Test_Confirmation)
            fp.WriteLine(Math.Abs(CType(oDevice.Settings.Speaker, Short)))
            fp.WriteLine(Math.Abs(CType(oDevice.Settings.SanctionTone, Short)))
            fp.WriteLine(Math.Abs(CType(oDevice.Settings.SanctionHorn, Short)))
            fp.WriteLine(Math.Abs(CType(oDevice.Settings.SanctionViolation, Short)))
            fp.WriteLine(oDevice.Settings.MaxHandsetDisconnectTime)
            ' IdleProtect and IdleTimeProtect are converted to 1 or 0 here. Their second
            ' appearance near the end writes them unconverted.
            fp.WriteLine(Math.Abs(CType(oDevice.Settings.IdleProtect, Short)))
            fp.WriteLine(Math.Abs(CType(oDevice.Settings.IdleTimeProtect, Short)))
            fp.WriteLine(oDevice.Settings.IdleProtectTime)
            fp.WriteLine(Math.Abs(CType(oDevice.Settings.CameraTrackStartup, Short)))
            fp.WriteLine(Math.Abs(CType(oDevice.Settings.CameraTrackRetest, Short)))
            fp.WriteLine(Math.Abs(CType(oDevice.Settings.Startup_Test_Refused_OnOff, Short)))
            fp.WriteLine(oDevice.Settings.Startup_Test_Refused)
            fp.WriteLine(Math.Abs(CType(oDevice.Settings.Startup_Test_Failed_OnOff, Short)))
            fp.WriteLine(oDevice.Settings.Startup_Test_Failed)
            fp.WriteLine(oDevice.Settings.Blow_Wait_Time)
            fp.WriteLine(oDevice.Settings.Wait_Time_After_Retest_Fail)
            fp.WriteLine(Math.Abs(CType(oDevice.Settings.Valid_Retest_Confirmation_OnOff, Short)))
            fp.WriteLine(oDevice.Settings.Valid_Retest_Confirmation)
            fp.WriteLine(Math.Abs(CType(oDevice.Settings.Camera_Power_Disconnect_Vio_OnOff, Short)))
            fp.WriteLine(oDevice.Settings.Camera_Power_Disconnect_Vio)
            ' These two values are fixed and are written whatever either options object holds.
            ' Their slots must stay in place.
            fp.WriteLine("60")
            fp.WriteLine("10")
            ' Max_Camera_Attempts comes right after the two fixed values, so its slot depends on
            ' both fixed lines staying in place.
            fp.WriteLine(oDevice.Settings.Max_Camera_Attempts)
            'bridevel 1.1
            fp.WriteLine(oClient.FlowAmount)
            ' Three warm-up pairs follow, each an enable flag then its time. The times use the
            ' value's own ToString, so their text format is that of the property's type and would
            ' change if that type changed.
            fp.WriteLine(Math.Abs(CType(oClient.WarmEnable1, Short)))
            fp.WriteLine(oClient.WarmTime1.ToString)
            fp.WriteLine(Math.Abs(CType(oClient.WarmEnable2, Short)))
            fp.WriteLine(oClient.WarmTime2.ToString)
            fp.WriteLine(Math.Abs(CType(oClient.WarmEnable3, Short)))
            fp.WriteLine(oClient.WarmTime3.ToString)
            ' ImmobileDT is also written through ToString. Its layout is that type's default text
            ' form, which for date or time types depends on the current culture.
            fp.WriteLine(oClient.ImmobileDT.ToString)
            ' Fourteen day flags follow: all of set A from Sunday to Saturday, then all of set B
            ' in the same order. The seventh line is Saturday of set A and the eighth is Sunday of
            ' set B.
            fp.WriteLine(Math.Abs(CType(oClient.RestrictSundayA, Short)))
            fp.WriteLine(Math.Abs(CType(oClient.RestrictMondayA, Short)))
            fp.WriteLine(Math.Abs(CType(oClient.RestrictTuesdayA, Short)))
            fp.WriteLine(Math.Abs(CType(oClient.RestrictWednesdayA, Short)))
            fp.WriteLine(Math.Abs(CType(oClient.RestrictThursdayA, Short)))
            fp.WriteLine(Math.Abs(CType(oClient.RestrictFridayA, Short)))
            fp.WriteLine(Math.Abs(CType(oClient.RestrictSaturdayA, Short)))
            fp.WriteLine(Math.Abs(CType(oClient.RestrictSundayB, Short)))
            fp.WriteLine(Math.Abs(CType(oClient.RestrictMondayB, Short)))
            fp.WriteLine(Math.Abs(CType(oClient.RestrictTuesdayB, Short)))
            fp.WriteLine(Math.Abs(CType(oClient.RestrictWednesdayB, Short)))
            fp.WriteLine(Math.Abs(CType(oClient.RestrictThursdayB, Short)))
            fp.WriteLine(Math.Abs(CType(oClient.RestrictFridayB, Short)))
            fp.WriteLine(Math.Abs(CType(oClient.RestrictSaturdayB, Short)))
            ' Twelve time lines follow: three start-then-end ranges for set A, then three for set
            ' B, each through ToString. A1 start comes first and B3 end comes last.
            fp.WriteLine(oClient.RestrictStartTimeA1.ToString)
            fp.WriteLine(oClient.RestrictEndTimeA1.ToString)
            fp.WriteLine(oClient.RestrictStartTimeA2.ToString)
            fp.WriteLine(oClient.RestrictEndTimeA2.ToString)
            fp.WriteLine(oClient.RestrictStartTimeA3.ToString)
            fp.WriteLine(oClient.RestrictEndTimeA3.ToString)
            fp.WriteLine(oClient.RestrictStartTimeB1.ToString)
            fp.WriteLine(oClient.RestrictEndTimeB1.ToString)
            fp.WriteLine(oClient.RestrictStartTimeB2.ToString)
            fp.WriteLine(oClient.RestrictEndTimeB2.ToString)
            fp.WriteLine(oClient.RestrictStartTimeB3.ToString)
            fp.WriteLine(oClient.RestrictEndTimeB3.ToString)
            fp.WriteLine(oClient.RestrictAllowDriveTime)
            fp.WriteLine(Math.Abs(CType(oDevice.Settings.Violation_Disables_StallProt, Short)))
            fp.WriteLine(Math.Abs(CType(oDevice.Settings.Retest_Violation_EngineOff, Short)))
            fp.WriteLine(oDevice.Settings.Start_Wait_Time)
            fp.WriteLine(Math.Abs(CType(oDevice.Settings.BrAC_Fail_Horn_Enable, Short)))
            ' Speaker and the handset, idle, engine-run, tach and camera values after it were
            ' already written earlier in the file. These later lines are separate fields at their
            ' own positions, so they must stay even though they repeat a value.
            fp.WriteLine(oDevice.Settings.Speaker)
            'bridevel1.3
            fp.WriteLine(oDevice.Settings.MaxHandsetDisconnectTime)
            ' Here IdleProtect and IdleTimeProtect are written without the Abs and Short
            ' conversion used earlier, so the text is their own form. For a Boolean that is True
            ' or False, not 1 or 0, so the two copies of a field can differ in text.
            fp.WriteLine(oDevice.Settings.IdleProtect)
            fp.WriteLine(oDevice.Settings.IdleTimeProtect)
            fp.WriteLine(oDevice.Settings.IdleProtectTime)
            'end bridevel 1.3
            fp.WriteLine(oDevice.EngineRun)
            'bridevel2.0
            fp.WriteLine(oDevice.Settings.Min_Tach_Freq)
            ' The camera tracking values are also written unconverted here, unlike their earlier 1
            ' or 0 copies.
            fp.WriteLine(oDevice.Settings.CameraTrackStartup)
            fp.WriteLine(oDevice.Settings.CameraTrackRetest)
            'bridevel 2.0
            For a = 0 To 5
                ' Six program test slots, indices 0 to 5 inclusive, are each written as four
                ' lines: enable flag, time, window and days, for 24 lines in all. ProgramTestTimes
                ' needs at least six entries, or the index throws and the file stops partway.
                ' Entries past the sixth are not written.
                fp.WriteLine(Math.Abs(CType(oClient.ProgramTestTimes(a).Enable, Short)))
                fp.WriteLine(oClient.ProgramTestTimes(a).ProgramTime)
                fp.WriteLine(oClient.ProgramTestTimes(a).Window)
                fp.WriteLine(oClient.ProgramTestTimes(a).Days)
            Next a

            'bridevel 2.0
            For a = 0 To 23
                ' Twenty-four random test slots, indices 0 to 23, are each written as six lines:
                ' enable, start, end, window, days and the no-prompt flag, for 144 lines.
                ' RandomTestTimes needs at least 24 entries, under the same rule as the program
                ' table.
                fp.WriteLine(Math.Abs(CType(oClient.RandomTestTimes(a).Enable, Short)))
                fp.WriteLine(oClient.RandomTestTimes(a).StartTime)
                fp.WriteLine(oClient.RandomTestTimes(a).EndTime)
                fp.WriteLine(oClient.RandomTestTimes(a).Window)
                fp.WriteLine(oClient.RandomTestTimes(a).Days)
                fp.WriteLine(Math.Abs(CType(oClient.RandomTestTimes(a).NoPrompt, Short)))
            Next a

            ' After the tables, the flag-then-value pairs resume for refused program, failed
            ' program, refused random and failed random tests, in that order.
            fp.WriteLine(Math.Abs(CType(oDevice.Settings.Refused_Program_Test_Vio_OnOff, Short)))
            fp.WriteLine(oDevice.Settings.Refused_Program_Test_Vio)
            fp.WriteLine(Math.Abs(CType(oDevice.Settings.Failed_Program_Test_Vio_OnOff, Short)))
            fp.WriteLine(oDevice.Settings.Failed_Program_Test_Vio)
            fp.WriteLine(Math.Abs(CType(oDevice.Settings.Refused_Random_Test_Vio_OnOff, Short)))
            fp.WriteLine(oDevice.Settings.Refused_Random_Test_Vio)
            fp.WriteLine(Math.Abs(CType(oDevice.Settings.Failed_Random_Test_Vio_OnOff, Short)))
            fp.WriteLine(oDevice.Settings.Failed_Random_Test_Vio)
            fp.WriteLine(Math.Abs(CType(oDevice.Settings.Brac_Fail_Engine_Off_Horn_Off, Short)))
            ' These add second and third lockout times. The first and subsequent lockout times
            ' were written much earlier, so the four values are not adjacent in the file.
            fp.WriteLine(oDevice.Settings.Second_Lockout_Time_Fail)
            fp.WriteLine(oDevice.Settings.Third_Lockout_Time_Fail)
            fp.WriteLine(oDevice.Settings.Startup_LoudToneTime)
            fp.WriteLine(oDevice.Settings.Startup_HornBlowTime)
            fp.WriteLine(oDevice.Settings.Startup_LogViolationTime)
            fp.WriteLine(oDevice.Settings.Wait_Time_After_Max_Aborts)
            fp.WriteLine(oDevice.Settings.Wait_Time_After_Initial_Abort)
            fp.WriteLine(oDevice.Settings.Sub_Lockout_Reset_Timer)
            fp.WriteLine(oDevice.Settings.Tone_Time)
            fp.WriteLine(oDevice.Settings.Horn_Time)
            fp.WriteLine(oDevice.Settings.Violation_Time)
            ' LockoutStarts is a client value placed among device settings. Its position, not the
            ' object it comes from, fixes its slot.
            fp.WriteLine(oClient.LockoutStarts)
            fp.WriteLine(Math.Abs(CType(oDevice.Settings.Count_Aborts_As_Attempts, Short)))
            fp.WriteLine(Math.Abs(CType(oDevice.Settings.Lockout_After_Retest_Enable, Short)))
            'bridevel2.5
            fp.WriteLine(Math.Abs(CType(oDevice.Settings.No_ReAttempts_Until_Retest, Short)))
            ' RunLevel and RunRise are read from oDevice itself, not from its Settings, as are
            ' EngineRun and OverrideSeed.
            fp.WriteLine(oDevice.RunLevel)
            fp.WriteLine(oDevice.RunRise)
            'bridevel 2.6
            fp.WriteLine(oDevice.Settings.Max_High_Brac_Grace)
            fp.WriteLine(oDevice.Settings.Max_Startup_Grace)
            fp.WriteLine(oDevice.Settings.Max_Retest_Grace)
            fp.WriteLine(oDevice.Settings.Max_Lockout_Grace)
            fp.WriteLine(oDevice.Settings.Max_Disconnects_Grace)
            fp.WriteLine(oDevice.Settings.Too_Many_Fails_Grace)
            fp.WriteLine(oDevice.Settings.Max_Subsequent_Lockouts_Grace)
            fp.WriteLine(oDevice.Settings.Retest_Failed_Grace)
            fp.WriteLine(oDevice.Settings.Retest_Refused_Grace)
            fp.WriteLine(oDevice.Settings.Startup_Test_Refused_Grace)
            fp.WriteLine(oDevice.Settings.Startup_Test_Failed_Grace)
            fp.WriteLine(oDevice.Settings.Camera_Power_Disconnect_Grace)
            fp.WriteLine(oDevice.Settings.Refused_Program_Test_Grace)
            fp.WriteLine(oDevice.Settings.Failed_Program_Test_Grace)
            fp.WriteLine(oDevice.Settings.Refused_Random_Test_Grace)
            fp.WriteLine(oDevice.Settings.Failed_Random_Test_Grace)
            ' This group breaks the usual layout: the value comes first, then the on/off flag,
            ' then the grace, all three together.
            fp.WriteLine(oDevice.Settings.Retest_EngineOff_Vio)
            fp.WriteLine(Math.Abs(CType(oDevice.Settings.Retest_EngineOff_OnOff, Short)))
            fp.WriteLine(oDevice.Settings.Retest_EngineOff_Grace)
            'bridevel 2.0 new data
            fp.WriteLine(Math.Abs(CType(oClient.StandingRetest, Short)))
            fp.WriteLine(Math.Abs(CType(oDevice.Settings.RetestRequestedImageEnabled, Short)))
            fp.WriteLine(oDevice.OverrideSeed)
            fp.WriteLine(oDevice.Settings.MaxDailyOverrideAttempts)
            ' The Dst group is a flag followed by its start and end, both written through
            ' ToString.
            fp.WriteLine(Math.Abs(CType(oDevice.Settings.DstEnabled, Short)))
            fp.WriteLine(oDevice.Settings.DstStart.ToString)
            fp.WriteLine(oDevice.Settings.DstEnd.ToString)
            fp.WriteLine(oDevice.Settings.HighBracCountIL)
            fp.WriteLine(oDevice.Settings.HighBracTimeIL)
            ' The two timed groups write flag and value for fail, then flag and value for high
            ' BrAC, and only then both grace values. The graces therefore do not sit next to their
            ' pairs.
            fp.WriteLine(Math.Abs(CType(oDevice.Settings.Timed_Fail_OnOff, Short)))
            fp.WriteLine(oDevice.Settings.Timed_Fail_Violations)
            fp.WriteLine(Math.Abs(CType(oDevice.Settings.Timed_High_Brac_OnOff, Short)))
            fp.WriteLine(oDevice.Settings.Timed_High_Brac_Violations)
            fp.WriteLine(oDevice.Settings.Timed_Fail_Grace)
            fp.WriteLine(oDevice.Settings.Timed_High_Brac_Grace)
            fp.WriteLine(oDevice.Settings.Retest_Wait_Time)
            fp.WriteLine(oDevice.Settings.Fail_Brac_Count)
            fp.WriteLine(oDevice.Settings.Fail_Brac_Time)
            ' Eighteen applied flags close the file, each written as 1 or 0. From Startup to
            ' Failed_Random they follow the grace block's order, then add Retest_EngineOff,
            ' Timed_Fail and Timed_High_Brac.
            fp.WriteLine(Math.Abs(CType(oDevice.Settings.Max_Startup_Applied, Short)))
            fp.WriteLine(Math.Abs(CType(oDevice.Settings.Max_Retest_Applied, Short)))
            fp.WriteLine(Math.Abs(CType(oDevice.Settings.Max_Lockout_Applied, Short)))
            fp.WriteLine(Math.Abs(CType(oDevice.Settings.Max_Disconnects_Applied, Short)))
            fp.WriteLine(Math.Abs(CType(oDevice.Settings.Too_Many_Fails_Applied, Short)))
            fp.WriteLine(Math.Abs(CType(oDevice.Settings.Max_Subsequent_Lockouts_Applied, Short)))
            fp.WriteLine(Math.Abs(CType(oDevice.Settings.Retest_Failed_Applied, Short)))
            fp.WriteLine(Math.Abs(CType(oDevice.Settings.Retest_Refused_Applied, Short)))
            fp.WriteLine(Math.Abs(CType(oDevice.Settings.Startup_Test_Refused_Applied, Short)))
            fp.WriteLine(Math.Abs(CType(oDevice.Settings.Startup_Test_Failed_Applied, Short)))
            fp.WriteLine(Math.Abs(CType(oDevice.Settings.Camera_Power_Disconnect_Applied, Short)))
            fp.WriteLine(Math.Abs(CType(oDevice.Settings.Refused_Program_Test_Applied, Short)))
            fp.WriteLine(Math.Abs(CType(oDevice.Settings.Failed_Program_Test_Applied, Short)))
            fp.WriteLine(Math.Abs(CType(oDevice.Settings.Refused_Random_Test_Applied, Short)))
            fp.WriteLine(Math.Abs(CType(oDevice.Settings.Failed_Random_Test_Applied, Short)))
            fp.WriteLine(Math.Abs(CType(oDevice.Settings.Retest_EngineOff_Applied, Short)))
            fp.WriteLine(Math.Abs(CType(oDevice.Settings.Timed_Fail_Applied, Short)))
            ' This is the final field. WriteLine ends it with a line terminator like every other
            ' field, so the file ends with a newline.
            fp.WriteLine(Math.Abs(CType(oDevice.Settings.Timed_High_Brac_Applied, Short)))

        Finally

            ' Dispose flushes the buffered lines and closes the file, and it runs even when a
            ' write throws. In that case the exception still reaches the caller, and the file
            ' holds only the lines written before the failure.
            If Not fp Is Nothing Then
                fp.Dispose()
            End If

        End Try

        ' This line is reached only when every line was written. A failure surfaces as an
        ' exception, never as a False result.
        Return True

    End Function

End Class
