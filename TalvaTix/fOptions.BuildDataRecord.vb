' Copies the values entered on the options form into the settings objects held by the form. Most
' values go into the option record reached through m_oDeviceSettings.Settings; a few go onto
' m_oDeviceSettings itself, and the rest go into m_oClientSettings. Check boxes are copied as
' Booleans, text boxes are parsed with CInt, CShort or CDec, and pairs of date and time pickers
' are joined into one Date. Each violation group follows the same enable/recall pattern, and the
' six program test slots get a weekday bit mask. SetupDisplay runs last, after every field has
' been written.
Imports PlusDomain

Partial Public Class fOptions
    Inherits Form

#Region "Methods"

    ''' <summary> Build data record. </summary>
    Private Sub BuildDataRecord()
        ' CType throws InvalidCastException unless the Settings object is an OptionSettingDO.
        ' Every bare ".Member" inside this With block refers to that cast object, while client and
        ' device fields are named in full. No exception is caught here, so a bad entry ends the
        ' method part way through. Fields assigned before the failing line keep their new values,
        ' and the fields after it keep their old ones.
        With CType(m_oDeviceSettings.Settings, OptionSettingDO)
            .High_BrAC_Violation = chkHighBracVio.Checked
            .Lockout_Violation = chkLockoutViolation.Checked
            ' CInt accepts text such as "30" and rounds fractional text to the nearest even
            ' integer, so "2.5" gives 2 and "3.5" gives 4. Empty or non-numeric text throws
            ' InvalidCastException. The same holds for every CInt on a text box below.
            .Stall_Protect_Time = CInt(txtStallProtect.Text)
            .Valid_Test_Confirmation_OnOff = chkVtcStartEnable.Checked
            .Valid_Retest_Confirmation_OnOff = chkVtcRetestEnable.Checked
            ' Both confirmation values are parsed whether or not their on/off check boxes are
            ' ticked, so these text boxes must hold a number even when the feature is off.
            .Valid_Test_Confirmation = CInt(txtValidTest.Text)
            .Valid_Retest_Confirmation = CInt(txtValidRetest.Text)
            .Blow_Wait_Time = CInt(txtBlowWaitTime.Text)
            .Start_Wait_Time = CInt(txtStartWaitTime.Text)
            ' The breath volume is stored in tenths. For example, "1.5" becomes 15, and "1.25"
            ' becomes 12.5, which CShort rounds to even, giving 12. Input above 3276.7 overflows
            ' Short and throws OverflowException.
            m_oClientSettings.FlowAmount = CShort(CDec(txtBreathVolume.Text) * 10)
            .Warn_Level = CInt(txtWarnLevel.Text)
            .Fail_Level = CInt(txtFailLevel.Text)
            .Retest_Fail_Level = CInt(txtRetestFailLevel.Text)
            .High_Brac_Level = CInt(txtHighBracLevel.Text)
            ' The three startup times are first reset to zero so that a disabled text box below
            ' leaves 0 in the record rather than an earlier value.
            .Startup_LoudToneTime = CInt("0")
            .Startup_HornBlowTime = CInt("0")
            .Startup_LogViolationTime = CInt("0")
            ' A startup time is read only while its text box is enabled. Otherwise the zero
            ' written just above stands, so a disabled box with any text still yields 0.
            If txtStartLouderToneTimeRetest.Enabled = True Then .Startup_LoudToneTime = CInt(txtStartLouderToneTimeRetest.Text)
            If txtStartHornBlowTimeRetest.Enabled = True Then .Startup_HornBlowTime = CInt(txtStartHornBlowTimeRetest.Text)
            If txtStartViolationRecordTimeRetest.Enabled = True Then .Startup_LogViolationTime = CInt(txtStartViolationRecordTimeRetest.Text)
            ' Each From/To pair is copied exactly as typed. This method does not check that a From
            ' value is not above its To value.
            .First_Retest_Low = CInt(txt1stRetestFrom.Text)
            .First_Retest_High = CInt(txt1stRetestTo.Text)
            .Second_Retest_Low = CInt(txt2ndRetestFrom.Text)
            .Second_Retest_High = CInt(txt2ndRetestTo.Text)
            .Subsequent_Retest_Low = CInt(txtSubsequentRetestFrom.Text)
            .Subsequent_Retest_High = CInt(txtSubsequentRetestTo.Text)
            .Repeated_Retest = chkRepeatedRetest.Checked
            ' These retest timing values are parsed unconditionally, unlike the startup times
            ' above, which depend on their text boxes being enabled.
            .Louder_Tone_In = CInt(txtLouderToneTimeRetest.Text)
            .Horn_Blows_In = CInt(txtHornBlowTimeRetest.Text)
            .Violation_Recorded_In = CInt(txtViolationRecordTimeRetest.Text)
            .Violation_Recorded_After = CInt(txtRetestAttemptViolation.Text)
            .High_Brac_Lockout = chkHighBracLockout.Checked
            .High_Brac_Lockout_Time = CInt(txtHighBracLockoutTime.Text)
            ' The high BrAC and lockout maximums here are separate fields from the early-recall
            ' counts set further down. For example, Max_Lockout_vio comes from txtMaxLockouts,
            ' while Max_Lockout_vio_Early_Recall comes from txtMaxLockoutsViolations.
            .Max_High_Brac_Temp_Lockout = CInt(txtMaxHighBracs.Text)
            .Max_Lockout_vio = CInt(txtMaxLockouts.Text)
            .Max_Attempts = CInt(txtMaxAttempts.Text)
            ' Unlike the startup times, a disabled text box here skips the assignment without any
            ' reset. Max_Aborts then keeps whatever value the record already held. The same holds
            ' for the second and third lockout times and the maximum camera attempts below.
            If txtMaxAborts.Enabled = True Then .Max_Aborts = CInt(txtMaxAborts.Text)
            .Wait_Time_After_Initial_Abort = CInt(txtWaitTimeAfterInitialAbort.Text)
            .Wait_Time_After_Max_Aborts = CInt(txtWaitTimeAfterMaxAborts.Text)
            .Wait_Time_After_Initial_Fail = CInt(txtWaitTimeAfterInitialFail.Text)
            .Wait_Time_After_Retest_Fail = CInt(txtWaitTimeAfterRetestFail.Text)
            .First_Lockout_Time_Fail = CInt(txtFirstLockoutTime.Text)
            ' The second and third lockout times are written only when their text boxes are
            ' enabled. The first and subsequent lockout times are always parsed.
            If txtSecondLockoutTime.Enabled = True Then .Second_Lockout_Time_Fail = CInt(txtSecondLockoutTime.Text)
            If txtThirdLockoutTime.Enabled = True Then .Third_Lockout_Time_Fail = CInt(txtThirdLockoutTime.Text)
            .Subsequent_Lockout_Time_Fail = CInt(txtSubsequentLockoutTime.Text)
            .Sub_Lockout_Reset_Timer = CInt(txtSubsequentLockoutResetTime.Text)
            If txtMaxCameraAttempts.Enabled = True Then .Max_Camera_Attempts = CInt(txtMaxCameraAttempts.Text)
            .HighBracCountIL = CInt(txtHighBracCount.Text)
            .HighBracTimeIL = CInt(txtHighBracTime.Text)
            .Fail_Brac_Count = CInt(txtFailBracCount.Text)
            .Fail_Brac_Time = CInt(txtFailBracTime.Text)
            ' The maximum violations box feeds Violation_Reset_Counter, and the grace box feeds
            ' Grace_Period_After_Vio.
            .Violation_Reset_Counter = CInt(txtMaxViolations.Text)
            .Grace_Period_After_Vio = CInt(txtMaxViolationGrace.Text)

            ' Each violation group from here on follows the same steps. The OnOff flag and the
            ' Applied flag are copied from their two check boxes. When the group is on, the count
            ' and grace text boxes are parsed. When it is off, both text boxes are cleared on the
            ' form, the count is set to 255, and Applied is forced to False.
            .Max_High_Brac_OnOff = chkMaxHighBracsEarlyRecall.Checked
            ' Applied is assigned before the If so that the Else branch can overwrite it. If this
            ' line moved below the If, a ticked recall box would survive while its group is turned
            ' off.
            .Max_High_Brac_Applied = chkMaxHighBracsRecall.Checked
            If chkMaxHighBracsEarlyRecall.Checked Then
                .Max_High_Brac = CInt(txtMaxHighBracsEarlyRecall.Text)
                .Max_High_Brac_Grace = CInt(txtMaxHighBracsEarlyRecallGrace.Text)
            Else
                ' Clearing these boxes changes what the user sees, not just the record. The grace
                ' field is left untouched in this branch, so Max_High_Brac_Grace keeps its
                ' previous value. Example: with the early-recall box unchecked and the recall box
                ' checked, Max_High_Brac becomes 255 and Max_High_Brac_Applied ends up False.
                txtMaxHighBracsEarlyRecall.Text = ""
                txtMaxHighBracsEarlyRecallGrace.Text = ""
                .Max_High_Brac = 255
                .Max_High_Brac_Applied = False
            End If
            
            .Max_Startup_Violation_OnOff = chkMaxStartupViolations.Checked
            .Max_Startup_Applied = chkMaxStartupRecall.Checked
            ' The count and grace boxes are parsed only in this branch, so they may be empty while
            ' the group is off without causing a conversion error.
            If chkMaxStartupViolations.Checked Then
                .Max_Startup_Violation = CInt(txtMaxStartupViolations.Text)
                .Max_Startup_Grace = CInt(txtMaxStartupViolationsGrace.Text)
            Else
                txtMaxStartupViolations.Text = ""
                txtMaxStartupViolationsGrace.Text = ""
                .Max_Startup_Violation = 255
                .Max_Startup_Applied = False
            End If
            
            .Max_Running_Retest_OnOff = chkMaxRunningRetestViolations.Checked
            .Max_Retest_Applied = chkMaxRunningRetestRecall.Checked
            If chkMaxRunningRetestViolations.Checked Then
                .Max_Running_Retest = CInt(txtMaxRunningRetestViolations.Text)
                .Max_Retest_Grace = CInt(txtMaxRunningRetestViolationsGrace.Text)
            Else
                txtMaxRunningRetestViolations.Text = ""
                txtMaxRunningRetestViolationsGrace.Text = ""
                .Max_Running_Retest = 255
                .Max_Retest_Applied = False
            End If
            
            .Retest_Failed_Vio_OnOff = chkRetestFailedViolation.Checked
            .Retest_Failed_Applied = chkRetestFailedRecall.Checked
            If chkRetestFailedViolation.Checked Then
                .Retest_Failed_Vio = CInt(txtRetestFailedViolation.Text)
                .Retest_Failed_Grace = CInt(txtRetestFailedViolationGrace.Text)
            Else
                txtRetestFailedViolation.Text = ""
                txtRetestFailedViolationGrace.Text = ""
                .Retest_Failed_Vio = 255
                .Retest_Failed_Applied = False
            End If
            
            .Retest_Refused_Vio_OnOff = chkRetestRefusedViolation.Checked
            .Retest_Refused_Applied = chkRetestRefusedRecall.Checked
            If chkRetestRefusedViolation.Checked Then
                .Retest_Refused_Vio = CInt(txtRetestRefusedViolation.Text)
                .Retest_Refused_Grace = CInt(txtRetestRefusedViolationGrace.Text)
            Else
                txtRetestRefusedViolation.Text = ""
                txtRetestRefusedViolationGrace.Text = ""
                .Retest_Refused_Vio = 255
                .Retest_Refused_Applied = False
            End If
            
            .Max_Lockout_Vio_OnOff = chkMaxLockoutsViolations.Checked
            .Max_Lockout_Applied = chkMaxLockoutsRecall.Checked
            If chkMaxLockoutsViolations.Checked Then
                ' This group writes Max_Lockout_vio_Early_Recall, not the Max_Lockout_vio field
                ' set from txtMaxLockouts earlier, so the two lockout limits are stored
                ' independently.
                .Max_Lockout_vio_Early_Recall = CInt(txtMaxLockoutsViolations.Text)
                .Max_Lockout_Grace = CInt(txtMaxLockoutsViolationsGrace.Text)
            Else
                txtMaxLockoutsViolations.Text = ""
                txtMaxLockoutsViolationsGrace.Text = ""
                .Max_Lockout_vio_Early_Recall = 255
                .Max_Lockout_Applied = False
            End If
            
            .Max_Disconnects_OnOff = chkMaxDisconnects.Checked
            .Max_Disconnects_Applied = chkMaxDisconnectsRecall.Checked
            ' Same pattern for disconnects. When the group is off, the 255 count and the False
            ' Applied flag override whatever the two check boxes held before.
            If chkMaxDisconnects.Checked Then
                .Max_Disconnects = CInt(txtMaxDisconnects.Text)
                .Max_Disconnects_Grace = CInt(txtMaxDisconnectsGrace.Text)
            Else
                txtMaxDisconnects.Text = ""
                txtMaxDisconnectsGrace.Text = ""
                .Max_Disconnects = 255
                .Max_Disconnects_Applied = False
            End If

            .Too_Many_Fails_OnOff = chkTooManyFails.Checked
            .Too_Many_Fails_Applied = chkTooManyFailsRecall.Checked
            If chkTooManyFails.Checked Then
                .Too_Many_Fails = CInt(txtTooManyFails.Text)
                .Too_Many_Fails_Grace = CInt(txtTooManyFailsGrace.Text)
            Else
                txtTooManyFails.Text = ""
                txtTooManyFailsGrace.Text = ""
                .Too_Many_Fails = 255
                .Too_Many_Fails_Applied = False
            End If
            
            .Max_Subsequent_Lockouts_OnOff = chkMaxSubsequentLockouts.Checked
            .Max_Subsequent_Lockouts_Applied = chkMaxSubsequentLockoutsRecall.Checked
            If chkMaxSubsequentLockouts.Checked Then
                .Max_Subsequent_Lockouts = CInt(txtMaxSubsequentLockouts.Text)
                .Max_Subsequent_Lockouts_Grace = CInt(txtMaxSubsequentLockoutsGrace.Text)
            Else
                txtMaxSubsequentLockouts.Text = ""
                txtMaxSubsequentLockoutsGrace.Text = ""
                .Max_Subsequent_Lockouts = 255
                .Max_Subsequent_Lockouts_Applied = False
            End If
            
            .Startup_Test_Refused_OnOff = chkStartupTestRefused.Checked
            .Startup_Test_Refused_Applied = chkStartupTestRefusedRecall.Checked
            If chkStartupTestRefused.Checked Then
                .Startup_Test_Refused = CInt(txtStartupTestRefused.Text)
                .Startup_Test_Refused_Grace = CInt(txtStartupTestRefusedGrace.Text)
            Else
                txtStartupTestRefused.Text = ""
                txtStartupTestRefusedGrace.Text = ""
                .Startup_Test_Refused = 255
                .Startup_Test_Refused_Applied = False
            End If

            .Startup_Test_Failed_OnOff = chkStartupTestFailed.Checked
            .Startup_Test_Failed_Applied = chkStartupTestFailedRecall.Checked
            If chkStartupTestFailed.Checked Then
                .Startup_Test_Failed = CInt(txtStartupTestFailed.Text)
                .Startup_Test_Failed_Grace = CInt(txtStartupTestFailedGrace.Text)
            Else
                txtStartupTestFailed.Text = ""
                txtStartupTestFailedGrace.Text = ""
                .Startup_Test_Failed = 255
                .Startup_Test_Failed_Applied = False
            End If

            .Timed_Fail_OnOff = chkTimedFailViolation.Checked
            .Timed_Fail_Applied = chkTimedFailRecall.Checked
            ' The timed fail count goes into Timed_Fail_Violations. Its grace value, like the
            ' grace value in every group, is written only while the group is enabled.
            If chkTimedFailViolation.Checked Then
                .Timed_Fail_Violations = CInt(txtTimedFailViolations.Text)
                .Timed_Fail_Grace = CInt(txtTimedFailGrace.Text)
            Else
                txtTimedFailViolations.Text = ""
                txtTimedFailGrace.Text = ""
                .Timed_Fail_Violations = 255
                .Timed_Fail_Applied = False
            End If
            
            .Timed_High_Brac_OnOff = chkTimedHighBracViolation.Checked
            .Timed_High_Brac_Applied = chkTimedHighBracRecall.Checked
            If chkTimedHighBracViolation.Checked Then
                .Timed_High_Brac_Violations = CInt(txtTimedHighBracViolations.Text)
                .Timed_High_Brac_Grace = CInt(txtTimedHighBracGrace.Text)
            Else
                txtTimedHighBracViolations.Text = ""
                txtTimedHighBracGrace.Text = ""
                .Timed_High_Brac_Violations = 255
                .Timed_High_Brac_Applied = False
            End If
            
            .Camera_Power_Disconnect_Vio_OnOff = chkCameraPowerDisconnectViolation.Checked
            .Camera_Power_Disconnect_Applied = chkCameraPowerDisconnectRecall.Checked
            ' Camera power disconnect follows the same pattern. Clearing its text boxes when the
            ' group is off means the form shows them empty afterwards.
            If chkCameraPowerDisconnectViolation.Checked Then
                .Camera_Power_Disconnect_Vio = CInt(txtCameraPowerDisconnectViolation.Text)
                .Camera_Power_Disconnect_Grace = CInt(txtCameraPowerDisconnectViolationGrace.Text)
            Else
                txtCameraPowerDisconnectViolation.Text = ""
                txtCameraPowerDisconnectViolationGrace.Text = ""
                .Camera_Power_Disconnect_Vio = 255
                .Camera_Power_Disconnect_Applied = False
            End If

            .Refused_Program_Test_Vio_OnOff = chkRefusedProgramTestViolation.Checked
            .Refused_Program_Test_Applied = chkRefusedProgramTestRecall.Checked
            If chkRefusedProgramTestViolation.Checked Then
                .Refused_Program_Test_Vio = CInt(txtRefusedProgramTestViolation.Text)
                .Refused_Program_Test_Grace = CInt(txtRefusedProgramTestViolationGrace.Text)
            Else
                txtRefusedProgramTestViolation.Text = ""
                txtRefusedProgramTestViolationGrace.Text = ""
                .Refused_Program_Test_Vio = 255
                .Refused_Program_Test_Applied = False
            End If

            .Failed_Program_Test_Vio_OnOff = chkFailedProgramTestViolation.Checked
            .Failed_Program_Test_Applied = chkFailedProgramTestRecall.Checked
            If chkFailedProgramTestViolation.Checked Then
                .Failed_Program_Test_Vio = CInt(txtFailedProgramTestViolation.Text)
                .Failed_Program_Test_Grace = CInt(txtFailedProgramTestViolationGrace.Text)
            Else
                txtFailedProgramTestViolation.Text = ""
                txtFailedProgramTestViolationGrace.Text = ""
                .Failed_Program_Test_Vio = 255
                .Failed_Program_Test_Applied = False
            End If

            .Refused_Random_Test_Vio_OnOff = chkRefusedRandomTestViolation.Checked
            .Refused_Random_Test_Applied = chkRefusedRandomTestRecall.Checked
            If chkRefusedRandomTestViolation.Checked Then
                .Refused_Random_Test_Vio = CInt(txtRefusedRandomTestViolation.Text)
                .Refused_Random_Test_Grace = CInt(txtRefusedRandomTestViolationGrace.Text)
            Else
                txtRefusedRandomTestViolation.Text = ""
                txtRefusedRandomTestViolationGrace.Text = ""
                .Refused_Random_Test_Vio = 255
                .Refused_Random_Test_Applied = False
            End If

            .Failed_Random_Test_Vio_OnOff = chkFailedRandomTestViolation.Checked
            .Failed_Random_Test_Applied = chkFailedRandomTestRecall.Checked
            If chkFailedRandomTestViolation.Checked Then
                .Failed_Random_Test_Vio = CInt(txtFailedRandomTestViolation.Text)
                .Failed_Random_Test_Grace = CInt(txtFailedRandomTestViolationGrace.Text)
            Else
                txtFailedRandomTestViolation.Text = ""
                txtFailedRandomTestViolationGrace.Text = ""
                .Failed_Random_Test_Vio = 255
                .Failed_Random_Test_Applied = False
            End If

            .Retest_EngineOff_OnOff = chkRetestEngineOffViolation.Checked
            .Retest_EngineOff_Applied = chkRetestEngineOffRecall.Checked
            ' Retest engine-off is the last violation group. Its field names drop "_Vio" from the
            ' OnOff flag but keep it on the count.
            If chkRetestEngineOffViolation.Checked Then
                .Retest_EngineOff_Vio = CInt(txtRetestEngineOffViolation.Text)
                .Retest_EngineOff_Grace = CInt(txtRetestEngineOffViolationGrace.Text)
            Else
                txtRetestEngineOffViolation.Text = ""
                txtRetestEngineOffViolationGrace.Text = ""
                .Retest_EngineOff_Vio = 255
                .Retest_EngineOff_Applied = False
            End If
            

            ' The four grace periods are parsed unconditionally, so each of these text boxes must
            ' hold a number every time the record is built.
            .Grace_Period_Before_Serv = CInt(txtBeforeServiceDate.Text)
            .Grace_Period_After_Serv = CInt(txtAfterServiceDate.Text)
            .Grace_Period_After_Device_Mal = CInt(txtAfterDeviceMalfunction.Text)
            .Grace_Period_After_Event_Log_Full = CInt(txtEventsLogNinetyFull.Text)
            .Violation_Disables_StallProt = chkViolationDisablesStallProtect.Checked
            .Retest_Violation_EngineOff = chkEngineOffViolationAfterRunningRetest.Checked


            ' The horn and abort flags are plain check box copies with no dependency on other
            ' controls.
            .BrAC_Fail_Horn_Enable = chkBracFailHornEnable.Checked
            .Brac_Fail_Engine_Off_Horn_Off = chkBracFailEngineOffHornOff.Checked
            .Count_Aborts_As_Attempts = chkCountAborts.Checked
            .Retest_Wait_Time = CInt(txtRetestBrACWaitTime.Text)
            .Lockout_After_Retest_Enable = chkLockoutAfterRetest.Checked
           
            .No_ReAttempts_Until_Retest = chkNoReattemptsUntilRetest.Checked
            ' The override seed is stored on m_oDeviceSettings itself rather than on the option
            ' record, while the daily attempt limit goes on the option record.
            m_oDeviceSettings.OverrideSeed = CInt(txtOverrideSeed.Text)
            .MaxDailyOverrideAttempts = CInt(txtMaxDailyAttempts.Text)

            .DstEnabled = chkDstEnabled.Checked
            ' The DST start and end are written only when DST is enabled. Otherwise they keep
            ' their previous values.
            If chkDstEnabled.Checked Then
                ' The date picker supplies the day and the time picker supplies the clock time.
                ' Each is rendered with the current culture's short format and parsed back by
                ' CDate under the same culture. ToShortTimeString drops seconds, so a picker
                ' showing 02:00:45 yields 02:00.
                .DstStart = CDate(dtDstStartDate.Value.ToShortDateString() & " " & dtDstStartTime.Value.ToShortTimeString())
                .DstEnd = CDate(dtDstEndDate.Value.ToShortDateString() & " " & dtDstEndTime.Value.ToShortTimeString())
            End If

            ' These two lines repeat the assignments made earlier from the same text boxes, so the
            ' stored values are the same as after the first pass.
            .Fail_Brac_Count = CInt(txtFailBracCount.Text)
            .Fail_Brac_Time = CInt(txtFailBracTime.Text)
            
            ' CShort of a Boolean gives -1 for True and 0 for False, so Hum is stored as -1 or 0
            ' rather than 1 or 0.
            m_oClientSettings.Hum = CShort(chkHum.Checked)
            m_oClientSettings.Horn = chkHorn.Checked
            m_oClientSettings.RunningRetest = chkRunningRetest.Checked
            m_oClientSettings.StandingRetest = chkStandingRetest.Checked
            ' SelectedIndex is stored directly, so the value depends on the order of items in the
            ' combo box. It is -1 when nothing is selected.
            m_oClientSettings.EmergencyOverride = cbxBypass.SelectedIndex
            ' The lockout start count, override length and override grace are parsed even when
            ' emergency override is not selected.
            m_oClientSettings.LockoutStarts = CInt(txtStarts.Text)
            m_oClientSettings.OverrideLength = CInt(txtLength.Text)
            m_oClientSettings.OverrideGrace = CInt(txtGracePeriod.Text)
            m_oClientSettings.DisplayPassBrac = chkDisplayPassBrac.Checked
            m_oClientSettings.DisplayWarnBrac = chkDisplayWarnBrac.Checked
            m_oClientSettings.DisplayFailBrac = chkDisplayFailBrac.Checked
            m_oClientSettings.WarmEnable1 = chkEnable1st.Checked
            ' A warm-up time is copied only when its slot is enabled. A disabled slot keeps its
            ' previous time while its enable flag turns False.
            If chkEnable1st.Checked Then m_oClientSettings.WarmTime1 = dtWarmup1.Value
            m_oClientSettings.WarmEnable2 = chkEnable2nd.Checked
            If chkEnable2nd.Checked Then m_oClientSettings.WarmTime2 = dtWarmup2.Value
            m_oClientSettings.WarmEnable3 = chkEnable3rd.Checked
            If chkEnable3rd.Checked Then m_oClientSettings.WarmTime3 = dtWarmup3.Value
            m_oClientSettings.ImmobileEnable = chkImmobilization.Checked
            ' The immobilisation date and time are joined the same way as the DST dates and are
            ' written only when immobilisation is enabled.
            If chkImmobilization.Checked Then m_oClientSettings.ImmobileDT = CDate(dtImmoCal.Value.ToShortDateString() & " " & dtImmoTime.Value.ToShortTimeString())
            m_oClientSettings.RestrictEnable = chkRestrictedDriving.Checked
            ' The day flags for both restriction sets (A and B) are copied even when restricted
            ' driving is off. Only the time windows below depend on that check box.
            m_oClientSettings.RestrictSundayA = chkRestSunday1.Checked
            m_oClientSettings.RestrictMondayA = chkRestMonday1.Checked
            m_oClientSettings.RestrictTuesdayA = chkRestTuesday1.Checked
            m_oClientSettings.RestrictWednesdayA = chkRestWednesday1.Checked
            m_oClientSettings.RestrictThursdayA = chkRestThursday1.Checked
            m_oClientSettings.RestrictFridayA = chkRestFriday1.Checked
            m_oClientSettings.RestrictSaturdayA = chkRestSaturday1.Checked
            m_oClientSettings.RestrictSundayB = chkRestSunday2.Checked
            m_oClientSettings.RestrictMondayB = chkRestMonday2.Checked
            m_oClientSettings.RestrictTuesdayB = chkRestTuesday2.Checked
            m_oClientSettings.RestrictWednesdayB = chkRestWednesday2.Checked
            m_oClientSettings.RestrictThursdayB = chkRestThursday2.Checked
            m_oClientSettings.RestrictFridayB = chkRestFriday2.Checked
            m_oClientSettings.RestrictSaturdayB = chkRestSaturday2.Checked
            If chkRestrictedDriving.Checked Then
                ' The six From/To pickers map to three windows per set: pickers 1 to 3 feed set A
                ' and pickers 4 to 6 feed set B. Each stores the picker's full Date value.
                m_oClientSettings.RestrictStartTimeA1 = dtAllowTimesFrom1.Value
                m_oClientSettings.RestrictStartTimeA2 = dtAllowTimesFrom2.Value
                m_oClientSettings.RestrictStartTimeA3 = dtAllowTimesFrom3.Value
                m_oClientSettings.RestrictStartTimeB1 = dtAllowTimesFrom4.Value
                m_oClientSettings.RestrictStartTimeB2 = dtAllowTimesFrom5.Value
                m_oClientSettings.RestrictStartTimeB3 = dtAllowTimesFrom6.Value
                m_oClientSettings.RestrictEndTimeA1 = dtAllowTimesTo1.Value
                m_oClientSettings.RestrictEndTimeA2 = dtAllowTimesTo2.Value
                m_oClientSettings.RestrictEndTimeA3 = dtAllowTimesTo3.Value
                m_oClientSettings.RestrictEndTimeB1 = dtAllowTimesTo4.Value
                m_oClientSettings.RestrictEndTimeB2 = dtAllowTimesTo5.Value
                m_oClientSettings.RestrictEndTimeB3 = dtAllowTimesTo6.Value
            End If
            ' The allowed drive time around service is parsed regardless of whether restricted
            ' driving is enabled.
            m_oClientSettings.RestrictAllowDriveTime = CInt(txtAllowTimeBeforeAfterService.Text)
            .Speaker = chkSpeaker.Checked
            .MaxHandsetDisconnectTime = CInt(txtMaxHandsetDisconnectTime.Text)
            .SanctionTone = chkSanctionTone.Checked
            .SanctionHorn = chkSanctionHorn.Checked
            .SanctionViolation = chkSanctionViolation.Checked
            ' The relay tone, horn and violation times are parsed even when their sanction check
            ' boxes are clear.
            .Tone_Time = CInt(txtRelaySanctionTone.Text)
            .Horn_Time = CInt(txtRelaySanctionHorn.Text)
            .Violation_Time = CInt(txtRelaySanctionViolation.Text)
            .IdleProtect = chkIdleProtect.Checked
            .IdleTimeProtect = chkItemTimeProtect.Checked
            .IdleProtectTime = CInt(txtIdleProtectTime.Text)
            ' Engine run detection is stored as the combo box index, with the same -1 case as the
            ' bypass selection above.
            m_oDeviceSettings.EngineRun = cbxRunDetect.SelectedIndex
            m_oDeviceSettings.MinTachFreq = CInt(txtMinTachFreq.Text)
            ' The run thresholds use CDec so fractions survive. "13.2" is stored as 13.2, whereas
            ' CInt would round it to 13. Empty or non-numeric text still throws
            ' InvalidCastException.
            m_oDeviceSettings.RunLevel = CDec(txtRunLevel.Text)
            m_oDeviceSettings.RunRise = CDec(txtRunRise.Text)
            m_oDeviceSettings.MaxRunLevel = CDec(txtMaxRunLevel.Text)
            .CameraTrackStartup = chkTrackStartup.Checked
            .CameraTrackRetest = chkTrackRetest.Checked
            .RetestRequestedImageEnabled = chkRrtRequestImage.Checked

            '================================== Program times =======================
            Dim i As Integer = 0
            ' ProgramTestTimes is indexed 0 through 5 by the six blocks below, so it must hold at
            ' least six entries, or this throws IndexOutOfRangeException. Each block reads the
            ' controls with suffix i + 1.
            m_oClientSettings.ProgramTestTimes(i).Enable = chkProgramTest1.Checked
            If chkProgramTest1.Checked Then
                ' The full picker value is stored, including its date part, not just the time of
                ' day.
                m_oClientSettings.ProgramTestTimes(i).ProgramTime = dtProgTime1.Value
            Else
                ' A disabled slot gets midnight on 1 January 1900 instead of the picker value. Its
                ' Window is still parsed on the next line, so txtWindow1 must hold a number even
                ' when the slot is off.
                m_oClientSettings.ProgramTestTimes(i).ProgramTime = New Date(1900, 1, 1, 0, 0, 0)
            End If
            m_oClientSettings.ProgramTestTimes(i).Window = CInt(txtWindow1.Text)
            ' Days is cleared first so that days unticked since the last build do not stay set.
            ' The mask uses Monday=2, Tuesday=4, Wednesday=8, Thursday=16, Friday=32, Saturday=64
            ' and Sunday=128, and the value 1 is never set. Example: Monday and Friday give 2 Or
            ' 32 = 34, and Saturday and Sunday give 192.
            m_oClientSettings.ProgramTestTimes(i).Days = 0
            If chkSunday1.Checked = True Then m_oClientSettings.ProgramTestTimes(i).Days = m_oClientSettings.ProgramTestTimes(i).Days Or 128
            If chkMonday1.Checked = True Then m_oClientSettings.ProgramTestTimes(i).Days = m_oClientSettings.ProgramTestTimes(i).Days Or 2
            If chkTuesday1.Checked = True Then m_oClientSettings.ProgramTestTimes(i).Days = m_oClientSettings.ProgramTestTimes(i).Days Or 4
            If chkWednesday1.Checked = True Then m_oClientSettings.ProgramTestTimes(i).Days = m_oClientSettings.ProgramTestTimes(i).Days Or 8
            If chkThursday1.Checked = True Then m_oClientSettings.ProgramTestTimes(i).Days = m_oClientSettings.ProgramTestTimes(i).Days Or 16
            If chkFriday1.Checked = True Then m_oClientSettings.ProgramTestTimes(i).Days = m_oClientSettings.ProgramTestTimes(i).Days Or 32
            If chkSaturday1.Checked = True Then m_oClientSettings.ProgramTestTimes(i).Days = m_oClientSettings.ProgramTestTimes(i).Days Or 64
            ' The second slot repeats the first slot's steps using the controls numbered 2, with
            ' the same 1900 default and the same day bits.
            i = 1
            m_oClientSettings.ProgramTestTimes(i).Enable = chkProgramTest2.Checked
            If chkProgramTest2.Checked Then
                m_oClientSettings.ProgramTestTimes(i).ProgramTime = dtProgTime2.Value
            Else
                m_oClientSettings.ProgramTestTimes(i).ProgramTime = New Date(1900, 1, 1, 0, 0, 0)
            End If
            m_oClientSettings.ProgramTestTimes(i).Window = CInt(txtWindow2.Text)
            m_oClientSettings.ProgramTestTimes(i).Days = 0
            If chkSunday2.Checked = True Then m_oClientSettings.ProgramTestTimes(i).Days = m_oClientSettings.ProgramTestTimes(i).Days Or 128
            If chkMonday2.Checked = True Then m_oClientSettings.ProgramTestTimes(i).Days = m_oClientSettings.ProgramTestTimes(i).Days Or 2
            If chkTuesday2.Checked = True Then m_oClientSettings.ProgramTestTimes(i).Days = m_oClientSettings.ProgramTestTimes(i).Days Or 4
            If chkWednesday2.Checked = True Then m_oClientSettings.ProgramTestTimes(i).Days = m_oClientSettings.ProgramTestTimes(i).Days Or 8
            If chkThursday2.Checked = True Then m_oClientSettings.ProgramTestTimes(i).Days = m_oClientSettings.ProgramTestTimes(i).Days Or 16
            If chkFriday2.Checked = True Then m_oClientSettings.ProgramTestTimes(i).Days = m_oClientSettings.ProgramTestTimes(i).Days Or 32
            If chkSaturday2.Checked = True Then m_oClientSettings.ProgramTestTimes(i).Days = m_oClientSettings.ProgramTestTimes(i).Days Or 64
            ' The third slot uses the controls numbered 3. Only the control suffix changes from
            ' block to block.
            i = 2
            m_oClientSettings.ProgramTestTimes(i).Enable = chkProgramTest3.Checked
            If chkProgramTest3.Checked Then
                m_oClientSettings.ProgramTestTimes(i).ProgramTime = dtProgTime3.Value
            Else
                m_oClientSettings.ProgramTestTimes(i).ProgramTime = New Date(1900, 1, 1, 0, 0, 0)
            End If
            m_oClientSettings.ProgramTestTimes(i).Window = CInt(txtWindow3.Text)
            m_oClientSettings.ProgramTestTimes(i).Days = 0
            If chkSunday3.Checked = True Then m_oClientSettings.ProgramTestTimes(i).Days = m_oClientSettings.ProgramTestTimes(i).Days Or 128
            If chkMonday3.Checked = True Then m_oClientSettings.ProgramTestTimes(i).Days = m_oClientSettings.ProgramTestTimes(i).Days Or 2
            If chkTuesday3.Checked = True Then m_oClientSettings.ProgramTestTimes(i).Days = m_oClientSettings.ProgramTestTimes(i).Days Or 4
            If chkWednesday3.Checked = True Then m_oClientSettings.ProgramTestTimes(i).Days = m_oClientSettings.ProgramTestTimes(i).Days Or 8
            If chkThursday3.Checked = True Then m_oClientSettings.ProgramTestTimes(i).Days = m_oClientSettings.ProgramTestTimes(i).Days Or 16
            If chkFriday3.Checked = True Then m_oClientSettings.ProgramTestTimes(i).Days = m_oClientSettings.ProgramTestTimes(i).Days Or 32
            If chkSaturday3.Checked = True Then m_oClientSettings.ProgramTestTimes(i).Days = m_oClientSettings.ProgramTestTimes(i).Days Or 64
            ' The fourth slot uses the controls numbered 4 and writes index 3.
            i = 3
            m_oClientSettings.ProgramTestTimes(i).Enable = chkProgramTest4.Checked
            If chkProgramTest4.Checked Then
                m_oClientSettings.ProgramTestTimes(i).ProgramTime = dtProgTime4.Value
            Else
                m_oClientSettings.ProgramTestTimes(i).ProgramTime = New Date(1900, 1, 1, 0, 0, 0)
            End If
            m_oClientSettings.ProgramTestTimes(i).Window = CInt(txtWindow4.Text)
            m_oClientSettings.ProgramTestTimes(i).Days = 0
            If chkSunday4.Checked = True Then m_oClientSettings.ProgramTestTimes(i).Days = m_oClientSettings.ProgramTestTimes(i).Days Or 128
            If chkMonday4.Checked = True Then m_oClientSettings.ProgramTestTimes(i).Days = m_oClientSettings.ProgramTestTimes(i).Days Or 2
            If chkTuesday4.Checked = True Then m_oClientSettings.ProgramTestTimes(i).Days = m_oClientSettings.ProgramTestTimes(i).Days Or 4
            If chkWednesday4.Checked = True Then m_oClientSettings.ProgramTestTimes(i).Days = m_oClientSettings.ProgramTestTimes(i).Days Or 8
            If chkThursday4.Checked = True Then m_oClientSettings.ProgramTestTimes(i).Days = m_oClientSettings.ProgramTestTimes(i).Days Or 16
            If chkFriday4.Checked = True Then m_oClientSettings.ProgramTestTimes(i).Days = m_oClientSettings.ProgramTestTimes(i).Days Or 32
            If chkSaturday4.Checked = True Then m_oClientSettings.ProgramTestTimes(i).Days = m_oClientSettings.ProgramTestTimes(i).Days Or 64
            ' The fifth slot uses the controls numbered 5 and writes index 4.
            i = 4
            m_oClientSettings.ProgramTestTimes(i).Enable = chkProgramTest5.Checked
            If chkProgramTest5.Checked Then
                m_oClientSettings.ProgramTestTimes(i).ProgramTime = dtProgTime5.Value
            Else
                m_oClientSettings.ProgramTestTimes(i).ProgramTime = New Date(1900, 1, 1, 0, 0, 0)
            End If
            m_oClientSettings.ProgramTestTimes(i).Window = CInt(txtWindow5.Text)
            m_oClientSettings.ProgramTestTimes(i).Days = 0
            If chkSunday5.Checked = True Then m_oClientSettings.ProgramTestTimes(i).Days = m_oClientSettings.ProgramTestTimes(i).Days Or 128
            If chkMonday5.Checked = True Then m_oClientSettings.ProgramTestTimes(i).Days = m_oClientSettings.ProgramTestTimes(i).Days Or 2
            If chkTuesday5.Checked = True Then m_oClientSettings.ProgramTestTimes(i).Days = m_oClientSettings.ProgramTestTimes(i).Days Or 4
            If chkWednesday5.Checked = True Then m_oClientSettings.ProgramTestTimes(i).Days = m_oClientSettings.ProgramTestTimes(i).Days Or 8
            If chkThursday5.Checked = True Then m_oClientSettings.ProgramTestTimes(i).Days = m_oClientSettings.ProgramTestTimes(i).Days Or 16
            If chkFriday5.Checked = True Then m_oClientSettings.ProgramTestTimes(i).Days = m_oClientSettings.ProgramTestTimes(i).Days Or 32
            If chkSaturday5.Checked = True Then m_oClientSettings.ProgramTestTimes(i).Days = m_oClientSettings.ProgramTestTimes(i).Days Or 64
            ' The sixth and last slot uses the controls numbered 6 and writes index 5, the highest
            ' index this method touches.
            i = 5
            m_oClientSettings.ProgramTestTimes(i).Enable = chkProgramTest6.Checked
            If chkProgramTest6.Checked Then
                m_oClientSettings.ProgramTestTimes(i).ProgramTime = dtProgTime6.Value
            Else
                m_oClientSettings.ProgramTestTimes(i).ProgramTime = New Date(1900, 1, 1, 0, 0, 0)
            End If
            m_oClientSettings.ProgramTestTimes(i).Window = CInt(txtWindow6.Text)
            m_oClientSettings.ProgramTestTimes(i).Days = 0
            If chkSunday6.Checked = True Then m_oClientSettings.ProgramTestTimes(i).Days = m_oClientSettings.ProgramTestTimes(i).Days Or 128
            If chkMonday6.Checked = True Then m_oClientSettings.ProgramTestTimes(i).Days = m_oClientSettings.ProgramTestTimes(i).Days Or 2
            If chkTuesday6.Checked = True Then m_oClientSettings.ProgramTestTimes(i).Days = m_oClientSettings.ProgramTestTimes(i).Days Or 4
            If chkWednesday6.Checked = True Then m_oClientSettings.ProgramTestTimes(i).Days = m_oClientSettings.ProgramTestTimes(i).Days Or 8
            If chkThursday6.Checked = True Then m_oClientSettings.ProgramTestTimes(i).Days = m_oClientSettings.ProgramTestTimes(i).Days Or 16
            If chkFriday6.Checked = True Then m_oClientSettings.ProgramTestTimes(i).Days = m_oClientSettings.ProgramTestTimes(i).Days Or 32
            If chkSaturday6.Checked = True Then m_oClientSettings.ProgramTestTimes(i).Days = m_oClientSettings.ProgramTestTimes(i).Days Or 64

            ' SetupDisplay is reached only if every conversion above succeeded. It runs after the
            ' text boxes of disabled violation groups have been cleared and all record fields have
            ' been assigned.
            SetupDisplay()
        End With
    End Sub 'BuildDataRecord

#End Region 'Methods

End Class
