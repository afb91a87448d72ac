' Reads a device option file stored as plain text, one value per line, and copies the lines in a
' fixed order into the device settings, the device object and the client options passed in. The
' file has no keys, so line position alone ties each value to its property. Some lines are read
' and discarded to keep later positions aligned, and two fixed-size loops read the program and
' random test schedules. Option Strict Off lets each text line convert to its property's type at
' run time. Any problem ends the load with an exception rather than a False result.
Option Strict Off
Option Explicit On

Imports System.IO

Imports PISCommon.Conversions
Imports PISCommon.Utilities

Imports BRIDEVEL_DeviceCommon.cDeviceOptionDR

Imports BRIDEVELClientHelper
Imports DataTransfer
Partial Public Class cLSAXR
#Region "LoadOptionFile"
    ''' <summary>
    ''' Fills oDevice and oClient by setting their properties, so the caller sees the changes
    ''' through the same objects. It consumes 387 lines in all: 138 before the schedules, 24 for six
    ''' program test times, 144 for 24 random test times and 81 after them. Lines past 387 are never
    ''' read.
    ''' </summary>
    Public Function LoadOptionFile(ByVal sFile As String, ByRef oDevice As BRIDEVEL_DeviceCommon.cDeviceOptionDR, 
                                   ByRef oClient As BRIDEVEL_DeviceCommon.cClientOptionDR) As Boolean

        ' Byte-order-mark detection is off, so the reader uses the StreamReader default UTF-8
        ' encoding. The constructor opens the file immediately, so a missing or locked file throws
        ' here, before the Using block, and nothing is left to dispose.
        Dim LoadOptionFileInfo As New StreamReader(sFile,False)
        ' Counter shared by both schedule loops.
        Dim i As Integer

        ' Using closes the file whether all reads finish or a conversion throws partway. If one
        ' throws, the objects keep whatever values were assigned before the failure.
        Using LoadOptionFileInfo

            ' Each ReadLine takes the next line, and the assignment converts the text to the
            ' property's type. A line that cannot convert throws InvalidCastException and stops
            ' the load. Past the end of the file ReadLine returns Nothing, and that Nothing is
            ' what gets converted, because the line count is never compared with 387.
            oDevice.Settings.Fail_Level = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Warn_Level = LoadOptionFileInfo.ReadLine
            oDevice.Settings.High_Brac_Level = LoadOptionFileInfo.ReadLine
            LoadOptionFileInfo.ReadLine()
            oDevice.EngineRun = LoadOptionFileInfo.ReadLine
            oClient.Horn = LoadOptionFileInfo.ReadLine
            oDevice.Settings.High_BrAC_Violation = LoadOptionFileInfo.ReadLine
            oClient.ImmobileEnable = LoadOptionFileInfo.ReadLine
            oClient.RestrictEnable = LoadOptionFileInfo.ReadLine
            ' Retest ranges are read low then high. Nothing compares the pair, so two lines
            ' exchanged in the file arrive exchanged in the settings.
            oDevice.Settings.First_Retest_Low = LoadOptionFileInfo.ReadLine
            oDevice.Settings.First_Retest_High = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Second_Retest_Low = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Second_Retest_High = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Max_Attempts = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Violation_Reset_Counter = LoadOptionFileInfo.ReadLine
            ' The inner CInt parses the text and the division yields a Double. CInt divides by
            ' 1440, the minutes in a day, and rounds halves to even: 2880 gives 2, 2160 (1.5)
            ' gives 2, 720 (0.5) gives 0 and 3600 (2.5) gives 2.
            oDevice.Settings.Grace_Period_Before_Serv = CInt(CInt(LoadOptionFileInfo.ReadLine) / 1440)
            oDevice.Settings.Grace_Period_After_Vio = CInt(CInt(LoadOptionFileInfo.ReadLine) / 1440)
            oDevice.Settings.Stall_Protect_Time = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Louder_Tone_In = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Violation_Recorded_In = LoadOptionFileInfo.ReadLine
            oDevice.Settings.First_Lockout_Time_Fail = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Lockout_Violation = LoadOptionFileInfo.ReadLine
            oDevice.Settings.High_Brac_Lockout = LoadOptionFileInfo.ReadLine
            ' The early recall count of lockout violations is read further down, as BuildOptionFile writes it.
            oDevice.Settings.Max_Lockout_vio = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Max_High_Brac_Temp_Lockout = LoadOptionFileInfo.ReadLine
            oClient.OverrideGrace = LoadOptionFileInfo.ReadLine
            ' Three more grace periods use the same minutes-to-days division. A fractional line
            ' such as 90.5 is first rounded by the inner CInt, before the division happens.
            oDevice.Settings.Grace_Period_After_Serv = CInt(CInt(LoadOptionFileInfo.ReadLine) / 1440)
            oDevice.Settings.Grace_Period_After_Event_Log_Full = CInt(CInt(LoadOptionFileInfo.ReadLine) / 1440)
            oDevice.Settings.Grace_Period_After_Device_Mal = CInt(CInt(LoadOptionFileInfo.ReadLine) / 1440)
            oDevice.Settings.Horn_Blows_In = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Subsequent_Lockout_Time_Fail = LoadOptionFileInfo.ReadLine
            oDevice.Settings.High_Brac_Lockout_Time = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Min_Tach_Freq = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Retest_Fail_Level = LoadOptionFileInfo.ReadLine
            LoadOptionFileInfo.ReadLine()
            oDevice.Settings.Max_Aborts = LoadOptionFileInfo.ReadLine
            LoadOptionFileInfo.ReadLine()
            oDevice.Settings.Max_High_Brac = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Max_Disconnects = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Too_Many_Fails = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Max_Startup_Violation = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Max_Running_Retest = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Max_Lockout_vio_Early_Recall = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Max_High_Brac_OnOff = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Max_Disconnects_OnOff = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Too_Many_Fails_OnOff = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Max_Startup_Violation_OnOff = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Max_Running_Retest_OnOff = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Max_Lockout_Vio_OnOff = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Subsequent_Retest_Low = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Subsequent_Retest_High = LoadOptionFileInfo.ReadLine
            ' These two values go to the client options while the lines around them go to device
            ' settings. The target object changes, but the single line sequence continues
            ' unbroken.
            oClient.EmergencyOverride = LoadOptionFileInfo.ReadLine
            oClient.OverrideLength = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Wait_Time_After_Initial_Fail = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Max_Subsequent_Lockouts = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Max_Subsequent_Lockouts_OnOff = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Violation_Recorded_After = LoadOptionFileInfo.ReadLine
            ' The text is parsed as a Boolean first and then narrowed to Short, so True is stored
            ' as -1 and False as 0. Text that is neither a Boolean word nor a number throws.
            oClient.Hum = CShort(CBool(LoadOptionFileInfo.ReadLine))
            oClient.RunningRetest = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Retest_Refused_Vio_OnOff = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Retest_Refused_Vio = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Retest_Failed_Vio_OnOff = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Retest_Failed_Vio = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Repeated_Retest = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Valid_Test_Confirmation_OnOff = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Valid_Test_Confirmation = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Speaker = LoadOptionFileInfo.ReadLine
            oDevice.Settings.SanctionTone = LoadOptionFileInfo.ReadLine
            oDevice.Settings.SanctionHorn = LoadOptionFileInfo.ReadLine
            oDevice.Settings.SanctionViolation = LoadOptionFileInfo.ReadLine
            oDevice.Settings.MaxHandsetDisconnectTime = LoadOptionFileInfo.ReadLine
            oDevice.Settings.IdleProtect = LoadOptionFileInfo.ReadLine
            oDevice.Settings.IdleTimeProtect = LoadOptionFileInfo.ReadLine
            oDevice.Settings.IdleProtectTime = LoadOptionFileInfo.ReadLine
            oDevice.Settings.CameraTrackStartup = LoadOptionFileInfo.ReadLine
            oDevice.Settings.CameraTrackRetest = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Startup_Test_Refused_OnOff = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Startup_Test_Refused = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Startup_Test_Failed_OnOff = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Startup_Test_Failed = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Blow_Wait_Time = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Wait_Time_After_Retest_Fail = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Valid_Retest_Confirmation_OnOff = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Valid_Retest_Confirmation = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Camera_Power_Disconnect_Vio_OnOff = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Camera_Power_Disconnect_Vio = LoadOptionFileInfo.ReadLine
            LoadOptionFileInfo.ReadLine()
            LoadOptionFileInfo.ReadLine()
            oDevice.Settings.Max_Camera_Attempts = LoadOptionFileInfo.ReadLine
            ' The text is parsed as Integer, with any fraction rounded half to even, then narrowed
            ' to Short. A value outside -32768 to 32767 throws OverflowException.
            oClient.FlowAmount = CShort(CInt(LoadOptionFileInfo.ReadLine))
            oClient.WarmEnable1 = LoadOptionFileInfo.ReadLine
            oClient.WarmTime1 = LoadOptionFileInfo.ReadLine
            oClient.WarmEnable2 = LoadOptionFileInfo.ReadLine
            oClient.WarmTime2 = LoadOptionFileInfo.ReadLine
            oClient.WarmEnable3 = LoadOptionFileInfo.ReadLine
            oClient.WarmTime3 = LoadOptionFileInfo.ReadLine
            oClient.ImmobileDT = LoadOptionFileInfo.ReadLine
            ' Fourteen day flags come first: set A, then set B, each running Sunday to Saturday.
            ' Three start/end time pairs per set follow them.
            oClient.RestrictSundayA = LoadOptionFileInfo.ReadLine
            oClient.RestrictMondayA = LoadOptionFileInfo.ReadLine
            oClient.RestrictTuesdayA = LoadOptionFileInfo.ReadLine
            oClient.RestrictWednesdayA = LoadOptionFileInfo.ReadLine
            oClient.RestrictThursdayA = LoadOptionFileInfo.ReadLine
            oClient.RestrictFridayA = LoadOptionFileInfo.ReadLine
            oClient.RestrictSaturdayA = LoadOptionFileInfo.ReadLine
            oClient.RestrictSundayB = LoadOptionFileInfo.ReadLine
            oClient.RestrictMondayB = LoadOptionFileInfo.ReadLine
            oClient.RestrictTuesdayB = LoadOptionFileInfo.ReadLine
            oClient.RestrictWednesdayB = LoadOptionFileInfo.ReadLine
            oClient.RestrictThursdayB = LoadOptionFileInfo.ReadLine
            oClient.RestrictFridayB = LoadOptionFileInfo.ReadLine
            oClient.RestrictSaturdayB = LoadOptionFileInfo.ReadLine
            oClient.RestrictStartTimeA1 = LoadOptionFileInfo.ReadLine
            oClient.RestrictEndTimeA1 = LoadOptionFileInfo.ReadLine
            oClient.RestrictStartTimeA2 = LoadOptionFileInfo.ReadLine
            oClient.RestrictEndTimeA2 = LoadOptionFileInfo.ReadLine
            oClient.RestrictStartTimeA3 = LoadOptionFileInfo.ReadLine
            oClient.RestrictEndTimeA3 = LoadOptionFileInfo.ReadLine
            oClient.RestrictStartTimeB1 = LoadOptionFileInfo.ReadLine
            oClient.RestrictEndTimeB1 = LoadOptionFileInfo.ReadLine
            oClient.RestrictStartTimeB2 = LoadOptionFileInfo.ReadLine
            oClient.RestrictEndTimeB2 = LoadOptionFileInfo.ReadLine
            oClient.RestrictStartTimeB3 = LoadOptionFileInfo.ReadLine
            oClient.RestrictEndTimeB3 = LoadOptionFileInfo.ReadLine
            oClient.RestrictAllowDriveTime = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Violation_Disables_StallProt = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Retest_Violation_EngineOff = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Start_Wait_Time = LoadOptionFileInfo.ReadLine
            oDevice.Settings.BrAC_Fail_Horn_Enable = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Speaker = LoadOptionFileInfo.ReadLine
            oDevice.Settings.MaxHandsetDisconnectTime = LoadOptionFileInfo.ReadLine
            oDevice.Settings.IdleProtect = LoadOptionFileInfo.ReadLine
            oDevice.Settings.IdleTimeProtect = LoadOptionFileInfo.ReadLine
            oDevice.Settings.IdleProtectTime = LoadOptionFileInfo.ReadLine
            oDevice.EngineRun = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Min_Tach_Freq = LoadOptionFileInfo.ReadLine
            oDevice.Settings.CameraTrackStartup = LoadOptionFileInfo.ReadLine
            oDevice.Settings.CameraTrackRetest = LoadOptionFileInfo.ReadLine

            For i = 0 To 5
                oClient.ProgramTestTimes(i).Enable = LoadOptionFileInfo.ReadLine
                oClient.ProgramTestTimes(i).ProgramTime = LoadOptionFileInfo.ReadLine
                oClient.ProgramTestTimes(i).Window = LoadOptionFileInfo.ReadLine
                oClient.ProgramTestTimes(i).Days = LoadOptionFileInfo.ReadLine
            Next

            For i = 0 To 23
                oClient.RandomTestTimes(i).Enable = LoadOptionFileInfo.ReadLine
                oClient.RandomTestTimes(i).StartTime = LoadOptionFileInfo.ReadLine
                oClient.RandomTestTimes(i).EndTime = LoadOptionFileInfo.ReadLine
                oClient.RandomTestTimes(i).Window = LoadOptionFileInfo.ReadLine
                oClient.RandomTestTimes(i).Days = LoadOptionFileInfo.ReadLine
                oClient.RandomTestTimes(i).NoPrompt = LoadOptionFileInfo.ReadLine
            Next

            oDevice.Settings.Refused_Program_Test_Vio_OnOff = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Refused_Program_Test_Vio = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Failed_Program_Test_Vio_OnOff = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Failed_Program_Test_Vio = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Refused_Random_Test_Vio_OnOff = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Refused_Random_Test_Vio = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Failed_Random_Test_Vio_OnOff = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Failed_Random_Test_Vio = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Brac_Fail_Engine_Off_Horn_Off = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Second_Lockout_Time_Fail = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Third_Lockout_Time_Fail = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Startup_LoudToneTime = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Startup_HornBlowTime = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Startup_LogViolationTime = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Wait_Time_After_Max_Aborts = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Wait_Time_After_Initial_Abort = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Sub_Lockout_Reset_Timer = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Tone_Time = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Horn_Time = LoadOptionFileInfo.ReadLine
            oClient.LockoutStarts = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Violation_Time = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Count_Aborts_As_Attempts = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Lockout_After_Retest_Enable = LoadOptionFileInfo.ReadLine
            oDevice.Settings.No_ReAttempts_Until_Retest = LoadOptionFileInfo.ReadLine
            oDevice.RunLevel = LoadOptionFileInfo.ReadLine
            oDevice.RunRise = LoadOptionFileInfo.ReadLine
            ' The grace values follow the same sequence of violation kinds as the Applied values
            ' further down. The file order must keep both lists aligned with these property
            ' assignments.
            oDevice.Settings.Max_High_Brac_Grace = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Max_Startup_Grace = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Max_Retest_Grace = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Max_Lockout_Grace = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Max_Disconnects_Grace = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Too_Many_Fails_Grace = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Max_Subsequent_Lockouts_Grace = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Retest_Failed_Grace = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Retest_Refused_Grace = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Startup_Test_Refused_Grace = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Startup_Test_Failed_Grace = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Camera_Power_Disconnect_Grace = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Refused_Program_Test_Grace = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Failed_Program_Test_Grace = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Refused_Random_Test_Grace = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Failed_Random_Test_Grace = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Retest_EngineOff_Vio = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Retest_EngineOff_OnOff = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Retest_EngineOff_Grace = LoadOptionFileInfo.ReadLine
            oClient.StandingRetest = LoadOptionFileInfo.ReadLine
            oDevice.Settings.RetestRequestedImageEnabled = LoadOptionFileInfo.ReadLine
            oDevice.OverrideSeed = CInt(LoadOptionFileInfo.ReadLine)
            oDevice.Settings.MaxDailyOverrideAttempts = LoadOptionFileInfo.ReadLine
            oDevice.Settings.DstEnabled = LoadOptionFileInfo.ReadLine
            ' Both dates use Visual Basic's string-to-Date conversion at run time. Text it cannot
            ' parse throws InvalidCastException.
            oDevice.Settings.DstStart = LoadOptionFileInfo.ReadLine 'datetime
            oDevice.Settings.DstEnd = LoadOptionFileInfo.ReadLine 'datetime
            oDevice.Settings.HighBracCountIL = LoadOptionFileInfo.ReadLine
            oDevice.Settings.HighBracTimeIL = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Timed_Fail_OnOff = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Timed_Fail_Violations = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Timed_High_Brac_OnOff = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Timed_High_Brac_Violations = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Timed_Fail_Grace = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Timed_High_Brac_Grace = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Retest_Wait_Time = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Fail_Brac_Count = LoadOptionFileInfo.ReadLine 'integer
            oDevice.Settings.Fail_Brac_Time = LoadOptionFileInfo.ReadLine 'integer

            oDevice.Settings.Max_Startup_Applied = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Max_Retest_Applied = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Max_Lockout_Applied = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Max_Disconnects_Applied = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Too_Many_Fails_Applied = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Max_Subsequent_Lockouts_Applied = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Retest_Failed_Applied = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Retest_Refused_Applied = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Startup_Test_Refused_Applied = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Startup_Test_Failed_Applied = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Camera_Power_Disconnect_Applied = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Refused_Program_Test_Applied = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Failed_Program_Test_Applied = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Refused_Random_Test_Applied = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Failed_Random_Test_Applied = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Retest_EngineOff_Applied = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Timed_Fail_Applied = LoadOptionFileInfo.ReadLine
            oDevice.Settings.Timed_High_Brac_Applied = LoadOptionFileInfo.ReadLine

        End Using


        ' Reached only after every read and conversion has succeeded, so True means a complete
        ' pass. Failures leave the method as exceptions and never as False.
        Return True

    End Function
#End Region


End Class
