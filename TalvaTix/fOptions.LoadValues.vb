' Copies stored settings into the options form's controls. Device values come through
' m_oDeviceSettings, mostly its Settings member. Client values come through m_oClientSettings, and
' prompt labels through m_oClientData's language resource. The method runs once, top to bottom and
' tab by tab, so these fields and m_oDevice must be set before it is called. A stored -1 disables
' the matching text box instead of filling it, and each OnOff flag decides whether its count and
' grace boxes are filled or blanked. Settings are written back only when the random test time list
' is empty, which then gets 24 default entries.
Option Explicit On

Imports PlusDomain
Imports PlusResource

Partial Public Class fOptions
    Inherits Form

    ''' <summary>
    ''' There is no Try block, so an exception from any conversion or control assignment goes to the
    ''' caller and leaves every control after that point holding whatever it held before. Enabled is
    ''' only ever set to False here, and lstRandomTimes is only appended to, so a second call builds
    ''' on the control state left by the first.
    ''' </summary>
    Private Sub LoadValues()
        ' An empty serial number disables the upload button. A non-empty one leaves the button's
        ' Enabled state as it was rather than turning it on.
        If m_oDevice.HandsetSerialNumber = "" Then
            tbutUploadOptions.Enabled = False
        End If

        'R20 Elite Options tab
        chkHighBracVio.Checked = m_oDeviceSettings.Settings.High_BrAC_Violation
        chkLockoutViolation.Checked = m_oDeviceSettings.Settings.Lockout_Violation
        txtStallProtect.Text = CStr(m_oDeviceSettings.Settings.Stall_Protect_Time)
        chkVtcStartEnable.Checked = m_oDeviceSettings.Settings.Valid_Test_Confirmation_OnOff
        chkVtcRetestEnable.Checked = m_oDeviceSettings.Settings.Valid_Retest_Confirmation_OnOff
        txtValidTest.Text = CStr(m_oDeviceSettings.Settings.Valid_Test_Confirmation)
        txtValidRetest.Text = CStr(m_oDeviceSettings.Settings.Valid_Retest_Confirmation)
        ' Unlike its neighbours, this value comes from client settings. VB's / operator always
        ' divides as floating point, so a stored FlowAmount of 15 shows as 1.5, and 20 shows as 2
        ' with no fraction.
        txtBreathVolume.Text = CStr(m_oClientSettings.FlowAmount / 10) 'R20 Constant Flow
        txtBlowWaitTime.Text = CStr(m_oDeviceSettings.Settings.Blow_Wait_Time)
        txtStartWaitTime.Text = CStr(m_oDeviceSettings.Settings.Start_Wait_Time)
        txtWarnLevel.Text = CStr(m_oDeviceSettings.Settings.Warn_Level)
        txtFailLevel.Text = CStr(m_oDeviceSettings.Settings.Fail_Level)
        txtRetestFailLevel.Text = CStr(m_oDeviceSettings.Settings.Retest_Fail_Level)
        txtHighBracLevel.Text = CStr(m_oDeviceSettings.Settings.High_Brac_Level)
        ' These three startup timings are compared with the string "-1". On a match the box is
        ' disabled and its Text is left unchanged; otherwise the box is filled. This differs from
        ' the later -1 checks, which compare against an Integer literal.
        If m_oDeviceSettings.Settings.Startup_LoudToneTime = "-1" Then
            txtStartLouderToneTimeRetest.Enabled = False
        Else
            txtStartLouderToneTimeRetest.Text = CStr(m_oDeviceSettings.Settings.Startup_LoudToneTime)
        End If
        If m_oDeviceSettings.Settings.Startup_HornBlowTime = "-1" Then
            txtStartHornBlowTimeRetest.Enabled = False
        Else
            txtStartHornBlowTimeRetest.Text = CStr(m_oDeviceSettings.Settings.Startup_HornBlowTime)
        End If
        If m_oDeviceSettings.Settings.Startup_LogViolationTime = "-1" Then
            txtStartViolationRecordTimeRetest.Enabled = False
        Else
            txtStartViolationRecordTimeRetest.Text = CStr(m_oDeviceSettings.Settings.Startup_LogViolationTime)
        End If
        ' Each retest stage has a From and a To box fed from a Low and a High setting. The values
        ' are copied as stored, with no check here that Low is not above High.
        txt1stRetestFrom.Text = CStr(m_oDeviceSettings.Settings.First_Retest_Low)
        txt1stRetestTo.Text = CStr(m_oDeviceSettings.Settings.First_Retest_High)
        txt2ndRetestFrom.Text = CStr(m_oDeviceSettings.Settings.Second_Retest_Low)
        txt2ndRetestTo.Text = CStr(m_oDeviceSettings.Settings.Second_Retest_High)
        txtSubsequentRetestFrom.Text = CStr(m_oDeviceSettings.Settings.Subsequent_Retest_Low)
        txtSubsequentRetestTo.Text = CStr(m_oDeviceSettings.Settings.Subsequent_Retest_High)
        chkRepeatedRetest.Checked = m_oDeviceSettings.Settings.Repeated_Retest
        txtLouderToneTimeRetest.Text = CStr(m_oDeviceSettings.Settings.Louder_Tone_In)
        txtHornBlowTimeRetest.Text = CStr(m_oDeviceSettings.Settings.Horn_Blows_In)
        txtViolationRecordTimeRetest.Text = CStr(m_oDeviceSettings.Settings.Violation_Recorded_In)
        txtRetestAttemptViolation.Text = CStr(m_oDeviceSettings.Settings.Violation_Recorded_After)
        chkHighBracLockout.Checked = m_oDeviceSettings.Settings.High_Brac_Lockout
        txtHighBracLockoutTime.Text = CStr(m_oDeviceSettings.Settings.High_Brac_Lockout_Time)
        txtMaxHighBracs.Text = CStr(m_oDeviceSettings.Settings.Max_High_Brac_Temp_Lockout)
        ' The early recall count of lockout violations is Max_Lockout_vio_Early_Recall, which fills
        ' txtMaxLockoutsViolations further down.
        txtMaxLockouts.Text = CStr(m_oDeviceSettings.Settings.Max_Lockout_vio)
        ' Max_Attempts has no -1 rule and is always shown, unlike the Max_Aborts and
        ' Wait_Time_After_Max_Aborts boxes that follow.
        txtMaxAttempts.Text = CStr(m_oDeviceSettings.Settings.Max_Attempts)

        ' A stored -1 greys out the box and leaves its previous text in place, so a disabled box
        ' never shows -1 from this setting. Example: Max_Aborts = -1 disables txtMaxAborts, while
        ' Max_Aborts = 3 puts "3" in it.
        If m_oDeviceSettings.Settings.Max_Aborts = -1 Then
            txtMaxAborts.Enabled = False
        Else
            txtMaxAborts.Text = CStr(m_oDeviceSettings.Settings.Max_Aborts)
        End If

        If m_oDeviceSettings.Settings.Wait_Time_After_Max_Aborts = -1 Then
            txtWaitTimeAfterMaxAborts.Enabled = False
        Else
            txtWaitTimeAfterMaxAborts.Text = CStr(m_oDeviceSettings.Settings.Wait_Time_After_Max_Aborts)
        End If

        txtWaitTimeAfterInitialAbort.Text = CStr(m_oDeviceSettings.Settings.Wait_Time_After_Initial_Abort)
        txtWaitTimeAfterInitialFail.Text = CStr(m_oDeviceSettings.Settings.Wait_Time_After_Initial_Fail)
        txtWaitTimeAfterRetestFail.Text = CStr(m_oDeviceSettings.Settings.Wait_Time_After_Retest_Fail)
        txtFirstLockoutTime.Text = CStr(m_oDeviceSettings.Settings.First_Lockout_Time_Fail)

        ' The second and third lockout times follow the same -1 rule. The first and subsequent
        ' lockout times around them are always filled, so a -1 stored there would appear as text.
        If m_oDeviceSettings.Settings.Second_Lockout_Time_Fail = -1 Then
            txtSecondLockoutTime.Enabled = False
        Else
            txtSecondLockoutTime.Text = CStr(m_oDeviceSettings.Settings.Second_Lockout_Time_Fail)
        End If

        If m_oDeviceSettings.Settings.Third_Lockout_Time_Fail = -1 Then
            txtThirdLockoutTime.Enabled = False
        Else
            txtThirdLockoutTime.Text = CStr(m_oDeviceSettings.Settings.Third_Lockout_Time_Fail)
        End If

        txtSubsequentLockoutTime.Text = CStr(m_oDeviceSettings.Settings.Subsequent_Lockout_Time_Fail)
        txtSubsequentLockoutResetTime.Text = CStr(m_oDeviceSettings.Settings.Sub_Lockout_Reset_Timer)

        If m_oDeviceSettings.Settings.Max_Camera_Attempts = -1 Then
            txtMaxCameraAttempts.Enabled = False
        Else
            txtMaxCameraAttempts.Text = CStr(m_oDeviceSettings.Settings.Max_Camera_Attempts)
        End If

        ' The count and time pairs for high and fail BrAC results are copied as plain numbers with
        ' no sentinel handling.
        txtHighBracCount.Text = CStr(m_oDeviceSettings.Settings.HighBracCountIL)
        txtHighBracTime.Text = CStr(m_oDeviceSettings.Settings.HighBracTimeIL)
        txtFailBracCount.Text = CStr(m_oDeviceSettings.Settings.Fail_Brac_Count)
        txtFailBracTime.Text = CStr(m_oDeviceSettings.Settings.Fail_Brac_Time)
        txtMaxViolations.Text = CStr(m_oDeviceSettings.Settings.Violation_Reset_Counter)
        txtMaxViolationGrace.Text = CStr(m_oDeviceSettings.Settings.Grace_Period_After_Vio)
        ' From here on, each violation type repeats one shape: an OnOff checkbox, an Applied
        ' (recall) checkbox, then a count box and a grace box that are filled only while OnOff is
        ' True. Applied is copied whatever OnOff holds, so it can show checked beside two blank
        ' boxes.
        chkMaxHighBracsEarlyRecall.Checked = m_oDeviceSettings.Settings.Max_High_Brac_OnOff
        chkMaxHighBracsRecall.Checked = m_oDeviceSettings.Settings.Max_High_Brac_Applied

        ' When the flag is off, both boxes are blanked rather than left alone, so the stored count
        ' is hidden while the feature is off. Example: Max_High_Brac_OnOff False with
        ' Max_High_Brac 4 gives two empty boxes, not "4".
        If m_oDeviceSettings.Settings.Max_High_Brac_OnOff = True Then
            txtMaxHighBracsEarlyRecall.Text = CStr(m_oDeviceSettings.Settings.Max_High_Brac)
            txtMaxHighBracsEarlyRecallGrace.Text = CStr(m_oDeviceSettings.Settings.Max_High_Brac_Grace)
        Else
            txtMaxHighBracsEarlyRecall.Text = ""
            txtMaxHighBracsEarlyRecallGrace.Text = ""
        End If

        chkMaxStartupViolations.Checked = m_oDeviceSettings.Settings.Max_Startup_Violation_OnOff
        chkMaxStartupRecall.Checked = m_oDeviceSettings.Settings.Max_Startup_Applied

        If m_oDeviceSettings.Settings.Max_Startup_Violation_OnOff = True Then
            txtMaxStartupViolations.Text = CStr(m_oDeviceSettings.Settings.Max_Startup_Violation)
            txtMaxStartupViolationsGrace.Text = CStr(m_oDeviceSettings.Settings.Max_Startup_Grace)
        Else
            txtMaxStartupViolations.Text = ""
            txtMaxStartupViolationsGrace.Text = ""
        End If

        chkRetestFailedViolation.Checked = m_oDeviceSettings.Settings.Retest_Failed_Vio_OnOff
        chkRetestFailedRecall.Checked = m_oDeviceSettings.Settings.Retest_Failed_Applied

        If m_oDeviceSettings.Settings.Retest_Failed_Vio_OnOff = True Then
            txtRetestFailedViolation.Text = CStr(m_oDeviceSettings.Settings.Retest_Failed_Vio)
            txtRetestFailedViolationGrace.Text = CStr(m_oDeviceSettings.Settings.Retest_Failed_Grace)
        Else
            txtRetestFailedViolation.Text = ""
            txtRetestFailedViolationGrace.Text = ""
        End If

        chkRetestRefusedViolation.Checked = m_oDeviceSettings.Settings.Retest_Refused_Vio_OnOff
        chkRetestRefusedRecall.Checked = m_oDeviceSettings.Settings.Retest_Refused_Applied

        If m_oDeviceSettings.Settings.Retest_Refused_Vio_OnOff = True Then
            txtRetestRefusedViolation.Text = CStr(m_oDeviceSettings.Settings.Retest_Refused_Vio)
            txtRetestRefusedViolationGrace.Text = CStr(m_oDeviceSettings.Settings.Retest_Refused_Grace)
        Else
            txtRetestRefusedViolation.Text = ""
            txtRetestRefusedViolationGrace.Text = ""
        End If

        chkMaxRunningRetestViolations.Checked = m_oDeviceSettings.Settings.Max_Running_Retest_OnOff
        chkMaxRunningRetestRecall.Checked = m_oDeviceSettings.Settings.Max_Retest_Applied

        If m_oDeviceSettings.Settings.Max_Running_Retest_OnOff = True Then
            txtMaxRunningRetestViolations.Text = CStr(m_oDeviceSettings.Settings.Max_Running_Retest)
            txtMaxRunningRetestViolationsGrace.Text = CStr(m_oDeviceSettings.Settings.Max_Retest_Grace)
        Else
            txtMaxRunningRetestViolations.Text = ""
            txtMaxRunningRetestViolationsGrace.Text = ""
        End If

        chkMaxLockoutsViolations.Checked = m_oDeviceSettings.Settings.Max_Lockout_Vio_OnOff
        chkMaxLockoutsRecall.Checked = m_oDeviceSettings.Settings.Max_Lockout_Applied

        If m_oDeviceSettings.Settings.Max_Lockout_Vio_OnOff = True Then
            txtMaxLockoutsViolations.Text = CStr(m_oDeviceSettings.Settings.Max_Lockout_vio_Early_Recall)
            txtMaxLockoutsViolationsGrace.Text = CStr(m_oDeviceSettings.Settings.Max_Lockout_Grace)
        Else
            txtMaxLockoutsViolations.Text = ""
            txtMaxLockoutsViolationsGrace.Text = ""
        End If

        chkMaxDisconnects.Checked = m_oDeviceSettings.Settings.Max_Disconnects_OnOff
        chkMaxDisconnectsRecall.Checked = m_oDeviceSettings.Settings.Max_Disconnects_Applied

        If m_oDeviceSettings.Settings.Max_Disconnects_OnOff = True Then
            txtMaxDisconnects.Text = CStr(m_oDeviceSettings.Settings.Max_Disconnects)
            txtMaxDisconnectsGrace.Text = CStr(m_oDeviceSettings.Settings.Max_Disconnects_Grace)
        Else
            txtMaxDisconnects.Text = ""
            txtMaxDisconnectsGrace.Text = ""
        End If

        chkTooManyFails.Checked = m_oDeviceSettings.Settings.Too_Many_Fails_OnOff
        chkTooManyFailsRecall.Checked = m_oDeviceSettings.Settings.Too_Many_Fails_Applied

        If m_oDeviceSettings.Settings.Too_Many_Fails_OnOff = True Then
            txtTooManyFails.Text = CStr(m_oDeviceSettings.Settings.Too_Many_Fails)
            txtTooManyFailsGrace.Text = CStr(m_oDeviceSettings.Settings.Too_Many_Fails_Grace)
        Else
            txtTooManyFails.Text = ""
            txtTooManyFailsGrace.Text = ""
        End If

        chkMaxSubsequentLockouts.Checked = m_oDeviceSettings.Settings.Max_Subsequent_Lockouts_OnOff
        chkMaxSubsequentLockoutsRecall.Checked = m_oDeviceSettings.Settings.Max_Subsequent_Lockouts_Applied

        If m_oDeviceSettings.Settings.Max_Subsequent_Lockouts_OnOff = True Then
            txtMaxSubsequentLockouts.Text = CStr(m_oDeviceSettings.Settings.Max_Subsequent_Lockouts)
            txtMaxSubsequentLockoutsGrace.Text = CStr(m_oDeviceSettings.Settings.Max_Subsequent_Lockouts_Grace)
        Else
            txtMaxSubsequentLockouts.Text = ""
            txtMaxSubsequentLockoutsGrace.Text = ""
        End If

        chkStartupTestRefused.Checked = m_oDeviceSettings.Settings.Startup_Test_Refused_OnOff
        chkStartupTestRefusedRecall.Checked = m_oDeviceSettings.Settings.Startup_Test_Refused_Applied

        If m_oDeviceSettings.Settings.Startup_Test_Refused_OnOff = True Then
            txtStartupTestRefused.Text = CStr(m_oDeviceSettings.Settings.Startup_Test_Refused)
            txtStartupTestRefusedGrace.Text = CStr(m_oDeviceSettings.Settings.Startup_Test_Refused_Grace)
        Else
            txtStartupTestRefused.Text = ""
            txtStartupTestRefusedGrace.Text = ""
        End If

        chkStartupTestFailed.Checked = m_oDeviceSettings.Settings.Startup_Test_Failed_OnOff
        chkStartupTestFailedRecall.Checked = m_oDeviceSettings.Settings.Startup_Test_Failed_Applied

        If m_oDeviceSettings.Settings.Startup_Test_Failed_OnOff = True Then
            txtStartupTestFailed.Text = CStr(m_oDeviceSettings.Settings.Startup_Test_Failed)
            txtStartupTestFailedGrace.Text = CStr(m_oDeviceSettings.Settings.Startup_Test_Failed_Grace)
        Else
            txtStartupTestFailed.Text = ""
            txtStartupTestFailedGrace.Text = ""
        End If

        ' Camera power disconnect and the program and random test violations use the same OnOff
        ' gating; only the property names differ. A new violation type added in this style needs
        ' both assignments in each branch.
        chkCameraPowerDisconnectViolation.Checked = m_oDeviceSettings.Settings.Camera_Power_Disconnect_Vio_OnOff
        chkCameraPowerDisconnectRecall.Checked = m_oDeviceSettings.Settings.Camera_Power_Disconnect_Applied

        If m_oDeviceSettings.Settings.Camera_Power_Disconnect_Vio_OnOff = True Then
            txtCameraPowerDisconnectViolation.Text = CStr(m_oDeviceSettings.Settings.Camera_Power_Disconnect_Vio)
            txtCameraPowerDisconnectViolationGrace.Text = CStr(m_oDeviceSettings.Settings.Camera_Power_Disconnect_Grace)
        Else
            txtCameraPowerDisconnectViolation.Text = ""
            txtCameraPowerDisconnectViolationGrace.Text = ""
        End If

        chkRefusedProgramTestViolation.Checked = m_oDeviceSettings.Settings.Refused_Program_Test_Vio_OnOff
        chkRefusedProgramTestRecall.Checked = m_oDeviceSettings.Settings.Refused_Program_Test_Applied

        If m_oDeviceSettings.Settings.Refused_Program_Test_Vio_OnOff = True Then
            txtRefusedProgramTestViolation.Text = CStr(m_oDeviceSettings.Settings.Refused_Program_Test_Vio)
            txtRefusedProgramTestViolationGrace.Text = CStr(m_oDeviceSettings.Settings.Refused_Program_Test_Grace)
        Else
            txtRefusedProgramTestViolation.Text = ""
            txtRefusedProgramTestViolationGrace.Text = ""
        End If

        chkFailedProgramTestViolation.Checked = m_oDeviceSettings.Settings.Failed_Program_Test_Vio_OnOff
        chkFailedProgramTestRecall.Checked = m_oDeviceSettings.Settings.Failed_Program_Test_Applied

        If m_oDeviceSettings.Settings.Failed_Program_Test_Vio_OnOff = True Then
            txtFailedProgramTestViolation.Text = CStr(m_oDeviceSettings.Settings.Failed_Program_Test_Vio)
            txtFailedProgramTestViolationGrace.Text = CStr(m_oDeviceSettings.Settings.Failed_Program_Test_Grace)
        Else
            txtFailedProgramTestViolation.Text = ""
            txtFailedProgramTestViolationGrace.Text = ""
        End If

        chkRefusedRandomTestViolation.Checked = m_oDeviceSettings.Settings.Refused_Random_Test_Vio_OnOff
        chkRefusedRandomTestRecall.Checked = m_oDeviceSettings.Settings.Refused_Random_Test_Applied

        If m_oDeviceSettings.Settings.Refused_Random_Test_Vio_OnOff = True Then
            txtRefusedRandomTestViolation.Text = CStr(m_oDeviceSettings.Settings.Refused_Random_Test_Vio)
            txtRefusedRandomTestViolationGrace.Text = CStr(m_oDeviceSettings.Settings.Refused_Random_Test_Grace)
        Else
            txtRefusedRandomTestViolation.Text = ""
            txtRefusedRandomTestViolationGrace.Text = ""
        End If

        chkFailedRandomTestViolation.Checked = m_oDeviceSettings.Settings.Failed_Random_Test_Vio_OnOff
        chkFailedRandomTestRecall.Checked = m_oDeviceSettings.Settings.Failed_Random_Test_Applied

        If m_oDeviceSettings.Settings.Failed_Random_Test_Vio_OnOff = True Then
            txtFailedRandomTestViolation.Text = CStr(m_oDeviceSettings.Settings.Failed_Random_Test_Vio)
            txtFailedRandomTestViolationGrace.Text = CStr(m_oDeviceSettings.Settings.Failed_Random_Test_Grace)
        Else
            txtFailedRandomTestViolation.Text = ""
            txtFailedRandomTestViolationGrace.Text = ""
        End If

        ' For retest engine-off, the OnOff flag carries no Vio suffix, but the count box is still
        ' filled from Retest_EngineOff_Vio.
        chkRetestEngineOffViolation.Checked = m_oDeviceSettings.Settings.Retest_EngineOff_OnOff
        chkRetestEngineOffRecall.Checked = m_oDeviceSettings.Settings.Retest_EngineOff_Applied

        If m_oDeviceSettings.Settings.Retest_EngineOff_OnOff = True Then
            txtRetestEngineOffViolation.Text = CStr(m_oDeviceSettings.Settings.Retest_EngineOff_Vio)
            txtRetestEngineOffViolationGrace.Text = CStr(m_oDeviceSettings.Settings.Retest_EngineOff_Grace)
        Else
            txtRetestEngineOffViolation.Text = ""
            txtRetestEngineOffViolationGrace.Text = ""
        End If

        chkTimedFailViolation.Checked = m_oDeviceSettings.Settings.Timed_Fail_OnOff
        chkTimedFailRecall.Checked = m_oDeviceSettings.Settings.Timed_Fail_Applied

        If m_oDeviceSettings.Settings.Timed_Fail_OnOff = True Then
            txtTimedFailViolations.Text = CStr(m_oDeviceSettings.Settings.Timed_Fail_Violations)
            txtTimedFailGrace.Text = CStr(m_oDeviceSettings.Settings.Timed_Fail_Grace)
        Else
            txtTimedFailViolations.Text = ""
            txtTimedFailGrace.Text = ""
        End If

        chkTimedHighBracViolation.Checked = m_oDeviceSettings.Settings.Timed_High_Brac_OnOff
        chkTimedHighBracRecall.Checked = m_oDeviceSettings.Settings.Timed_High_Brac_Applied

        If m_oDeviceSettings.Settings.Timed_High_Brac_OnOff = True Then
            txtTimedHighBracViolations.Text = CStr(m_oDeviceSettings.Settings.Timed_High_Brac_Violations)
            txtTimedHighBracGrace.Text = CStr(m_oDeviceSettings.Settings.Timed_High_Brac_Grace)
        Else
            txtTimedHighBracViolations.Text = ""
            txtTimedHighBracGrace.Text = ""
        End If

        ' The four grace periods below are shown without sentinel handling. A -1 stored here would
        ' appear as the text -1.
        txtBeforeServiceDate.Text = CStr(m_oDeviceSettings.Settings.Grace_Period_Before_Serv)
        txtAfterServiceDate.Text = CStr(m_oDeviceSettings.Settings.Grace_Period_After_Serv)
        txtAfterDeviceMalfunction.Text = CStr(m_oDeviceSettings.Settings.Grace_Period_After_Device_Mal)
        txtEventsLogNinetyFull.Text = CStr(m_oDeviceSettings.Settings.Grace_Period_After_Event_Log_Full)
        ' These flags fill checkboxes directly and are not gated by any other setting.
        chkViolationDisablesStallProtect.Checked = m_oDeviceSettings.Settings.Violation_Disables_StallProt
        chkEngineOffViolationAfterRunningRetest.Checked = m_oDeviceSettings.Settings.Retest_Violation_EngineOff
        chkBracFailHornEnable.Checked = m_oDeviceSettings.Settings.BrAC_Fail_Horn_Enable
        chkBracFailEngineOffHornOff.Checked = m_oDeviceSettings.Settings.Brac_Fail_Engine_Off_Horn_Off
        chkCountAborts.Checked = m_oDeviceSettings.Settings.Count_Aborts_As_Attempts
        chkLockoutAfterRetest.Checked = m_oDeviceSettings.Settings.Lockout_After_Retest_Enable
        chkNoReattemptsUntilRetest.Checked = m_oDeviceSettings.Settings.No_ReAttempts_Until_Retest
        'r20 elite.
        txtOverrideSeed.Text = CStr(m_oDeviceSettings.OverrideSeed)
        txtMaxDailyAttempts.Text = CStr(m_oDeviceSettings.Settings.MaxDailyOverrideAttempts)

        'r23 daylight savings
        chkDstEnabled.Checked = m_oDeviceSettings.Settings.DstEnabled
        ' Convert.ToDateTime turns the stored DST start into a DateTime. Its date part goes to the
        ' date picker here, and its time part goes below to a separate time picker, so one stored
        ' value feeds two controls. A value that cannot convert throws here and ends the load.
        dtDstStartDate.Value = Convert.ToDateTime(m_oDeviceSettings.Settings.DstStart).Date
        ' ToLongTimeString and the picker's Text parsing both use the current culture (Mono's
        ' time picker takes only the long time pattern), so the string round-trips on the same machine.
        dtDstStartTime.Text = Convert.ToDateTime(m_oDeviceSettings.Settings.DstStart).ToLongTimeString
        ' The DST end is split across two pickers the same way as the start.
        dtDstEndDate.Value = Convert.ToDateTime(m_oDeviceSettings.Settings.DstEnd).Date
        dtDstEndTime.Text = Convert.ToDateTime(m_oDeviceSettings.Settings.DstEnd).ToLongTimeString

        txtRetestBrACWaitTime.Text = CStr(m_oDeviceSettings.Settings.Retest_Wait_Time)

        'R19 Elite SL Options tab
        chkHum.Checked = CBool(m_oClientSettings.Hum)
        chkHorn.Checked = m_oClientSettings.Horn
        chkRunningRetest.Checked = m_oClientSettings.RunningRetest
        chkStandingRetest.Checked = m_oClientSettings.StandingRetest
        ' SelectedIndex treats the stored number as a position in cbxBypass's item list, so the
        ' items must be in the same order as the stored codes. A value outside -1 to Count - 1
        ' throws ArgumentOutOfRangeException, and -1 clears the selection.
        cbxBypass.SelectedIndex = m_oClientSettings.EmergencyOverride
        txtStarts.Text = CStr(m_oClientSettings.LockoutStarts)
        txtLength.Text = CStr(m_oClientSettings.OverrideLength)
        txtGracePeriod.Text = CStr(m_oClientSettings.OverrideGrace)

        'R19 Elite SL Options tab
        chkDisplayPassBrac.Checked = m_oClientSettings.DisplayPassBrac
        chkDisplayWarnBrac.Checked = m_oClientSettings.DisplayWarnBrac
        chkDisplayFailBrac.Checked = m_oClientSettings.DisplayFailBrac
        ' Each warm-up time goes to its picker as a long time string, so only the time of day is
        ' carried over. The culture note on the DST time pickers applies here too.
        chkEnable1st.Checked = m_oClientSettings.WarmEnable1
        dtWarmup1.Text = m_oClientSettings.WarmTime1.ToLongTimeString
        chkEnable2nd.Checked = m_oClientSettings.WarmEnable2
        dtWarmup2.Text = m_oClientSettings.WarmTime2.ToLongTimeString
        chkEnable3rd.Checked = m_oClientSettings.WarmEnable3
        dtWarmup3.Text = m_oClientSettings.WarmTime3.ToLongTimeString
        chkImmobilization.Checked = m_oClientSettings.ImmobileEnable
        ' ImmobileDT holds date and time together. The date goes to dtImmoCal as a Value and the
        ' time goes to dtImmoTime as text, the same split used for DST.
        dtImmoCal.Value = m_oClientSettings.ImmobileDT.Date
        dtImmoTime.Text = m_oClientSettings.ImmobileDT.ToLongTimeString
        chkRestrictedDriving.Checked = m_oClientSettings.RestrictEnable

        ' Day set A fills the first row of day checkboxes and set B the second. Unlike the program
        ' test days below, these are separate Boolean properties, not bits of a mask.
        chkRestSunday1.Checked = m_oClientSettings.RestrictSundayA
        chkRestMonday1.Checked = m_oClientSettings.RestrictMondayA
        chkRestTuesday1.Checked = m_oClientSettings.RestrictTuesdayA
        chkRestWednesday1.Checked = m_oClientSettings.RestrictWednesdayA
        chkRestThursday1.Checked = m_oClientSettings.RestrictThursdayA
        chkRestFriday1.Checked = m_oClientSettings.RestrictFridayA
        chkRestSaturday1.Checked = m_oClientSettings.RestrictSaturdayA

        chkRestSunday2.Checked = m_oClientSettings.RestrictSundayB
        chkRestMonday2.Checked = m_oClientSettings.RestrictMondayB
        chkRestTuesday2.Checked = m_oClientSettings.RestrictTuesdayB
        chkRestWednesday2.Checked = m_oClientSettings.RestrictWednesdayB
        chkRestThursday2.Checked = m_oClientSettings.RestrictThursdayB
        chkRestFriday2.Checked = m_oClientSettings.RestrictFridayB
        chkRestSaturday2.Checked = m_oClientSettings.RestrictSaturdayB

        ' The six allowed windows pair From and To boxes by number. Boxes 1 to 3 take the A times
        ' 1 to 3, and boxes 4 to 6 take the B times 1 to 3, so From4 with To4 is window B1.
        dtAllowTimesFrom1.Text = m_oClientSettings.RestrictStartTimeA1.ToLongTimeString
        dtAllowTimesFrom2.Text = m_oClientSettings.RestrictStartTimeA2.ToLongTimeString
        dtAllowTimesFrom3.Text = m_oClientSettings.RestrictStartTimeA3.ToLongTimeString
        dtAllowTimesFrom4.Text = m_oClientSettings.RestrictStartTimeB1.ToLongTimeString
        dtAllowTimesFrom5.Text = m_oClientSettings.RestrictStartTimeB2.ToLongTimeString
        dtAllowTimesFrom6.Text = m_oClientSettings.RestrictStartTimeB3.ToLongTimeString

        dtAllowTimesTo1.Text = m_oClientSettings.RestrictEndTimeA1.ToLongTimeString
        dtAllowTimesTo2.Text = m_oClientSettings.RestrictEndTimeA2.ToLongTimeString
        dtAllowTimesTo3.Text = m_oClientSettings.RestrictEndTimeA3.ToLongTimeString
        dtAllowTimesTo4.Text = m_oClientSettings.RestrictEndTimeB1.ToLongTimeString
        dtAllowTimesTo5.Text = m_oClientSettings.RestrictEndTimeB2.ToLongTimeString
        dtAllowTimesTo6.Text = m_oClientSettings.RestrictEndTimeB3.ToLongTimeString

        txtAllowTimeBeforeAfterService.Text = CStr(m_oClientSettings.RestrictAllowDriveTime)

        'Nautilus Elite Options tab
        chkSpeaker.Checked = m_oDeviceSettings.Settings.Speaker
        txtMaxHandsetDisconnectTime.Text = CStr(m_oDeviceSettings.Settings.MaxHandsetDisconnectTime)

        ' The three relay sanction times are treated as one group. If any of them is Nothing, all
        ' three checkboxes are cleared and all three boxes blanked, even when SanctionTone and the
        ' other flags are stored as True. Example: Tone_Time 5, Horn_Time Nothing and
        ' Violation_Time 10 leave every sanction control empty.
        If m_oDeviceSettings.Settings.Tone_Time Is Nothing OrElse m_oDeviceSettings.Settings.Horn_Time Is Nothing OrElse m_oDeviceSettings.Settings.Violation_Time Is Nothing Then
            chkSanctionTone.Checked = False
            chkSanctionHorn.Checked = False
            chkSanctionViolation.Checked = False
            txtRelaySanctionTone.Text = ""
            txtRelaySanctionHorn.Text = ""
            txtRelaySanctionViolation.Text = ""
        Else
            ' The stored flags and times are shown only when all three times are present. CStr of
            ' each time follows the current culture.
            chkSanctionTone.Checked = m_oDeviceSettings.Settings.SanctionTone
            chkSanctionHorn.Checked = m_oDeviceSettings.Settings.SanctionHorn
            chkSanctionViolation.Checked = m_oDeviceSettings.Settings.SanctionViolation

            txtRelaySanctionTone.Text = CStr(m_oDeviceSettings.Settings.Tone_Time)
            txtRelaySanctionHorn.Text = CStr(m_oDeviceSettings.Settings.Horn_Time)
            txtRelaySanctionViolation.Text = CStr(m_oDeviceSettings.Settings.Violation_Time)
        End If

        chkIdleProtect.Checked = m_oDeviceSettings.Settings.IdleProtect
        chkItemTimeProtect.Checked = m_oDeviceSettings.Settings.IdleTimeProtect
        txtIdleProtectTime.Text = CStr(m_oDeviceSettings.Settings.IdleProtectTime)
        ' The same index rule as cbxBypass applies: EngineRun is a position in cbxRunDetect's item
        ' list and must lie in range.
        cbxRunDetect.SelectedIndex = m_oDeviceSettings.EngineRun
        txtMinTachFreq.Text = CStr(m_oDeviceSettings.MinTachFreq)

        ' The run levels are shown with exactly three decimals, rounded, using the current
        ' culture's separator. For example, 12.5 becomes 12.500 and 1.23456 becomes 1.235.
        txtRunLevel.Text = String.Format("{0:0.000}", m_oDeviceSettings.RunLevel)
        txtRunRise.Text = String.Format("{0:0.000}", m_oDeviceSettings.RunRise)
        txtMaxRunLevel.Text = String.Format("{0:0.000}", m_oDeviceSettings.MaxRunLevel)
        chkTrackStartup.Checked = m_oDeviceSettings.Settings.CameraTrackStartup
        chkTrackRetest.Checked = m_oDeviceSettings.Settings.CameraTrackRetest

        'R25
        chkRrtRequestImage.Checked = m_oDeviceSettings.Settings.RetestRequestedImageEnabled

        ' iUnit walks the six program test slots, index 0 to 5, and each slot fills the controls
        ' numbered one higher. ProgramTestTimes must hold at least six entries, or the indexing
        ' throws.
        Dim iUnit As Integer
        iUnit = 0
        'R19 Elite SL Reports tab
        chkProgramTest1.Checked = m_oClientSettings.ProgramTestTimes(iUnit).Enable
        ' Assigning Value to a DateTimePicker throws if the time lies outside the picker's MinDate
        ' to MaxDate range.
        dtProgTime1.Value = m_oClientSettings.ProgramTestTimes(iUnit).ProgramTime
        txtWindow1.Text = CStr(m_oClientSettings.ProgramTestTimes(iUnit).Window)
        ' Days is a bit mask: Sunday is &H80, Monday to Saturday are &H2 through &H40, and &H1 is
        ' never tested. Example: Days = &H3E (2 + 4 + 8 + 16 + 32 = 62) checks Monday to Friday
        ' and leaves Sunday and Saturday clear, while &HC0 checks only Sunday and Saturday.
        chkSunday1.Checked = (m_oClientSettings.ProgramTestTimes(iUnit).Days And &H80) <> 0
        chkMonday1.Checked = (m_oClientSettings.ProgramTestTimes(iUnit).Days And &H2) <> 0
        chkTuesday1.Checked = (m_oClientSettings.ProgramTestTimes(iUnit).Days And &H4) <> 0
        chkWednesday1.Checked = (m_oClientSettings.ProgramTestTimes(iUnit).Days And &H8) <> 0
        chkThursday1.Checked = (m_oClientSettings.ProgramTestTimes(iUnit).Days And &H10) <> 0
        chkFriday1.Checked = (m_oClientSettings.ProgramTestTimes(iUnit).Days And &H20) <> 0
        chkSaturday1.Checked = (m_oClientSettings.ProgramTestTimes(iUnit).Days And &H40) <> 0
        ' Slots 1 to 5 repeat slot 0 with the next row of controls. Any change to the bit layout
        ' must be made in all six blocks and in the random test loop below.
        iUnit = 1
        chkProgramTest2.Checked = m_oClientSettings.ProgramTestTimes(iUnit).Enable
        dtProgTime2.Value = m_oClientSettings.ProgramTestTimes(iUnit).ProgramTime
        txtWindow2.Text = CStr(m_oClientSettings.ProgramTestTimes(iUnit).Window)
        chkSunday2.Checked = (m_oClientSettings.ProgramTestTimes(iUnit).Days And &H80) <> 0
        chkMonday2.Checked = (m_oClientSettings.ProgramTestTimes(iUnit).Days And &H2) <> 0
        chkTuesday2.Checked = (m_oClientSettings.ProgramTestTimes(iUnit).Days And &H4) <> 0
        chkWednesday2.Checked = (m_oClientSettings.ProgramTestTimes(iUnit).Days And &H8) <> 0
        chkThursday2.Checked = (m_oClientSettings.ProgramTestTimes(iUnit).Days And &H10) <> 0
        chkFriday2.Checked = (m_oClientSettings.ProgramTestTimes(iUnit).Days And &H20) <> 0
        chkSaturday2.Checked = (m_oClientSettings.ProgramTestTimes(iUnit).Days And &H40) <> 0
        iUnit = 2
        chkProgramTest3.Checked = m_oClientSettings.ProgramTestTimes(iUnit).Enable
        dtProgTime3.Value = m_oClientSettings.ProgramTestTimes(iUnit).ProgramTime
        txtWindow3.Text = CStr(m_oClientSettings.ProgramTestTimes(iUnit).Window)
        chkSunday3.Checked = (m_oClientSettings.ProgramTestTimes(iUnit).Days And &H80) <> 0
        chkMonday3.Checked = (m_oClientSettings.ProgramTestTimes(iUnit).Days And &H2) <> 0
        chkTuesday3.Checked = (m_oClientSettings.ProgramTestTimes(iUnit).Days And &H4) <> 0
        chkWednesday3.Checked = (m_oClientSettings.ProgramTestTimes(iUnit).Days And &H8) <> 0
        chkThursday3.Checked = (m_oClientSettings.ProgramTestTimes(iUnit).Days And &H10) <> 0
        chkFriday3.Checked = (m_oClientSettings.ProgramTestTimes(iUnit).Days And &H20) <> 0
        chkSaturday3.Checked = (m_oClientSettings.ProgramTestTimes(iUnit).Days And &H40) <> 0
        iUnit = 3
        chkProgramTest4.Checked = m_oClientSettings.ProgramTestTimes(iUnit).Enable
        dtProgTime4.Value = m_oClientSettings.ProgramTestTimes(iUnit).ProgramTime
        txtWindow4.Text = CStr(m_oClientSettings.ProgramTestTimes(iUnit).Window)
        chkSunday4.Checked = (m_oClientSettings.ProgramTestTimes(iUnit).Days And &H80) <> 0
        chkMonday4.Checked = (m_oClientSettings.ProgramTestTimes(iUnit).Days And &H2) <> 0
        chkTuesday4.Checked = (m_oClientSettings.ProgramTestTimes(iUnit).Days And &H4) <> 0
        chkWednesday4.Checked = (m_oClientSettings.ProgramTestTimes(iUnit).Days And &H8) <> 0
        chkThursday4.Checked = (m_oClientSettings.ProgramTestTimes(iUnit).Days And &H10) <> 0
        chkFriday4.Checked = (m_oClientSettings.ProgramTestTimes(iUnit).Days And &H20) <> 0
        chkSaturday4.Checked = (m_oClientSettings.ProgramTestTimes(iUnit).Days And &H40) <> 0
        iUnit = 4
        chkProgramTest5.Checked = m_oClientSettings.ProgramTestTimes(iUnit).Enable
        dtProgTime5.Value = m_oClientSettings.ProgramTestTimes(iUnit).ProgramTime
        txtWindow5.Text = CStr(m_oClientSettings.ProgramTestTimes(iUnit).Window)
        chkSunday5.Checked = (m_oClientSettings.ProgramTestTimes(iUnit).Days And &H80) <> 0
        chkMonday5.Checked = (m_oClientSettings.ProgramTestTimes(iUnit).Days And &H2) <> 0
        chkTuesday5.Checked = (m_oClientSettings.ProgramTestTimes(iUnit).Days And &H4) <> 0
        chkWednesday5.Checked = (m_oClientSettings.ProgramTestTimes(iUnit).Days And &H8) <> 0
        chkThursday5.Checked = (m_oClientSettings.ProgramTestTimes(iUnit).Days And &H10) <> 0
        chkFriday5.Checked = (m_oClientSettings.ProgramTestTimes(iUnit).Days And &H20) <> 0
        chkSaturday5.Checked = (m_oClientSettings.ProgramTestTimes(iUnit).Days And &H40) <> 0
        iUnit = 5
        chkProgramTest6.Checked = m_oClientSettings.ProgramTestTimes(iUnit).Enable
        dtProgTime6.Value = m_oClientSettings.ProgramTestTimes(iUnit).ProgramTime
        txtWindow6.Text = CStr(m_oClientSettings.ProgramTestTimes(iUnit).Window)
        chkSunday6.Checked = (m_oClientSettings.ProgramTestTimes(iUnit).Days And &H80) <> 0
        chkMonday6.Checked = (m_oClientSettings.ProgramTestTimes(iUnit).Days And &H2) <> 0
        chkTuesday6.Checked = (m_oClientSettings.ProgramTestTimes(iUnit).Days And &H4) <> 0
        chkWednesday6.Checked = (m_oClientSettings.ProgramTestTimes(iUnit).Days And &H8) <> 0
        chkThursday6.Checked = (m_oClientSettings.ProgramTestTimes(iUnit).Days And &H10) <> 0
        chkFriday6.Checked = (m_oClientSettings.ProgramTestTimes(iUnit).Days And &H20) <> 0
        chkSaturday6.Checked = (m_oClientSettings.ProgramTestTimes(iUnit).Days And &H40) <> 0

        ' A non-empty list is shown one row per entry. An empty one is given 24 default entries in
        ' settings instead, and the list box gets no rows on this call.
        If m_oClientSettings.RandomTestTimes.Count > 0 Then
            For Each oTime As RandomTestTimeDO In m_oClientSettings.RandomTestTimes
                Dim sTest As String
                ' Each row starts with the start and end as short times, then the window in
                ' minutes and the literal "min.", then day codes and a prompt label. Example in an
                ' en-US culture: 8:00 to 9:30 with window 15 and Days &H22 gives "8:00 AM-9:30 AM
                ' 15 min. M F " followed by the prompt text.
                sTest = oTime.StartTime.ToShortTimeString & "-" & oTime.EndTime.ToShortTimeString & " " & oTime.Window & " min. "
                ' Day codes use the same mask bits as the program test days. They are added in
                ' Sunday-to-Saturday order, each followed by a space.
                If (oTime.Days And &H80) <> 0 Then
                    sTest = sTest & "Su "
                End If
                If (oTime.Days And &H2) <> 0 Then
                    sTest = sTest & "M "
                End If
                If (oTime.Days And &H4) <> 0 Then
                    sTest = sTest & "Tu "
                End If
                If (oTime.Days And &H8) <> 0 Then
                    sTest = sTest & "W "
                End If
                If (oTime.Days And &H10) <> 0 Then
                    sTest = sTest & "Th "
                End If
                If (oTime.Days And &H20) <> 0 Then
                    sTest = sTest & "F "
                End If
                If (oTime.Days And &H40) <> 0 Then
                    sTest = sTest & "Sa "
                End If
                ' The prompt label comes from the language resource, so its wording follows the
                ' loaded language. NoPrompt True picks the NO_PROMPT text, and False picks PROMPT.
                If oTime.NoPrompt Then
                    sTest = sTest & m_oClientData.LangResource.GetTextC(ResTextClient.NO_PROMPT)
                Else
                    sTest = sTest & m_oClientData.LangResource.GetTextC(ResTextClient.PROMPT)
                End If

                ' Rows are appended to whatever lstRandomTimes already holds; this method does not
                ' clear it first.
                lstRandomTimes.Items.Add(sTest)
            Next
        Else
            ' The loop runs 24 times, index 0 to 23, adding a new RandomTestTimeDO on each pass.
            ' The new entries are not added to lstRandomTimes here. If LoadValues runs again, the
            ' list is no longer empty, and each entry is then shown as a row.
            For index As Integer = 0 To 23
                m_oClientSettings.RandomTestTimes.Add(New RandomTestTimeDO())
            Next
        End If

    End Sub

End Class
