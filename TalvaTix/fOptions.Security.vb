' Applies edit permission to the options form, uploads the edited options to the device, and
' prints them. ProcessSecurity copies the single flag m_bAllowEdit into the Enabled state of the
' form's option controls, so that one field decides whether the settings can be changed. Uploading
' and printing start the same way: ValidateData must return True, and BuildDataRecord is called,
' before m_oDeviceSettings and m_oClientSettings go to m_oDevice or the print job starts. Two
' helpers turn program-test checkboxes and random-test day masks into short day lists such as "Mon
' Wed ", and PrintString draws one title/value row on a printed page.
Imports System.Drawing.Printing

Partial Public Class fOptions
    Inherits System.Windows.Forms.Form


#Region " Member Functions "


#Region "Process Security/Role"
    ''' <summary>
    ''' Sets the Enabled state of each option control to m_bAllowEdit and changes nothing else, so
    ''' it must run after m_bAllowEdit holds its final value and can be called again whenever that
    ''' value changes. A control added to the form but not listed here keeps the Enabled state it
    ''' already had. The Close, Print and Upload toolbar buttons are not touched, so upload and
    ''' print stay reachable whatever the flag holds.
    ''' </summary>
    Public Sub ProcessSecurity()
        ' Controls are grouped by option area, so a new control belongs next to the others of its
        ' group.
        chkHighBracVio.Enabled = m_bAllowEdit
        chkLockoutViolation.Enabled = m_bAllowEdit
        txtStallProtect.Enabled = m_bAllowEdit

        chkVtcStartEnable.Enabled = m_bAllowEdit
        chkVtcRetestEnable.Enabled = m_bAllowEdit
        txtValidTest.Enabled = m_bAllowEdit
        txtValidRetest.Enabled = m_bAllowEdit

        txtBreathVolume.Enabled = m_bAllowEdit

        txtBlowWaitTime.Enabled = m_bAllowEdit
        txtStartWaitTime.Enabled = m_bAllowEdit

        txtWarnLevel.Enabled = m_bAllowEdit

        txtFailLevel.Enabled = m_bAllowEdit

        txtRetestFailLevel.Enabled = m_bAllowEdit

        txtHighBracLevel.Enabled = m_bAllowEdit

        txtStartLouderToneTimeRetest.Enabled = m_bAllowEdit

        txtStartHornBlowTimeRetest.Enabled = m_bAllowEdit

        txtStartViolationRecordTimeRetest.Enabled = m_bAllowEdit

        ' First, second and subsequent retest From/To boxes are gated as three pairs, together
        ' with the repeated-retest checkbox that follows them.
        txt1stRetestFrom.Enabled = m_bAllowEdit

        txt1stRetestTo.Enabled = m_bAllowEdit

        txt2ndRetestFrom.Enabled = m_bAllowEdit

        txt2ndRetestTo.Enabled = m_bAllowEdit
        txtSubsequentRetestFrom.Enabled = m_bAllowEdit

        txtSubsequentRetestTo.Enabled = m_bAllowEdit
        chkRepeatedRetest.Enabled = m_bAllowEdit

        txtLouderToneTimeRetest.Enabled = m_bAllowEdit
        txtHornBlowTimeRetest.Enabled = m_bAllowEdit
        txtViolationRecordTimeRetest.Enabled = m_bAllowEdit
        txtRetestAttemptViolation.Enabled = m_bAllowEdit

        chkHighBracLockout.Enabled = m_bAllowEdit
        txtHighBracLockoutTime.Enabled = m_bAllowEdit
        txtMaxHighBracs.Enabled = m_bAllowEdit

        txtMaxLockouts.Enabled = m_bAllowEdit
        txtMaxAttempts.Enabled = m_bAllowEdit
        txtMaxAborts.Enabled = m_bAllowEdit
        txtWaitTimeAfterMaxAborts.Enabled = m_bAllowEdit

        txtWaitTimeAfterInitialAbort.Enabled = m_bAllowEdit
        txtWaitTimeAfterInitialFail.Enabled = m_bAllowEdit
        txtWaitTimeAfterRetestFail.Enabled = m_bAllowEdit

        ' Lockout durations for the first, second, third and subsequent lockouts, plus the
        ' subsequent reset time, form one group.
        txtFirstLockoutTime.Enabled = m_bAllowEdit
        txtSecondLockoutTime.Enabled = m_bAllowEdit
        txtThirdLockoutTime.Enabled = m_bAllowEdit

        txtSubsequentLockoutTime.Enabled = m_bAllowEdit
        txtSubsequentLockoutResetTime.Enabled = m_bAllowEdit
        txtMaxCameraAttempts.Enabled = m_bAllowEdit

        txtHighBracCount.Enabled = m_bAllowEdit
        txtHighBracTime.Enabled = m_bAllowEdit
        txtFailBracCount.Enabled = m_bAllowEdit
        txtFailBracTime.Enabled = m_bAllowEdit
        txtMaxViolations.Enabled = m_bAllowEdit
        txtMaxViolationGrace.Enabled = m_bAllowEdit
        ' From here each rule uses the same four controls: an enable checkbox, a recall checkbox,
        ' a count box and a grace box. A new rule of this kind needs all four lines added.
        chkMaxHighBracsEarlyRecall.Enabled = m_bAllowEdit
        chkMaxHighBracsRecall.Enabled = m_bAllowEdit
        txtMaxHighBracsEarlyRecall.Enabled = m_bAllowEdit
        txtMaxHighBracsEarlyRecallGrace.Enabled = m_bAllowEdit

        chkMaxStartupViolations.Enabled = m_bAllowEdit
        chkMaxStartupRecall.Enabled = m_bAllowEdit
        txtMaxStartupViolations.Enabled = m_bAllowEdit
        txtMaxStartupViolationsGrace.Enabled = m_bAllowEdit

        chkRetestFailedViolation.Enabled = m_bAllowEdit
        chkRetestFailedRecall.Enabled = m_bAllowEdit
        txtRetestFailedViolation.Enabled = m_bAllowEdit
        txtRetestFailedViolationGrace.Enabled = m_bAllowEdit

        chkRetestRefusedViolation.Enabled = m_bAllowEdit
        chkRetestRefusedRecall.Enabled = m_bAllowEdit
        txtRetestRefusedViolation.Enabled = m_bAllowEdit
        txtRetestRefusedViolationGrace.Enabled = m_bAllowEdit

        chkMaxRunningRetestViolations.Enabled = m_bAllowEdit
        chkMaxRunningRetestRecall.Enabled = m_bAllowEdit
        txtMaxRunningRetestViolations.Enabled = m_bAllowEdit
        txtMaxRunningRetestViolationsGrace.Enabled = m_bAllowEdit

        chkMaxLockoutsViolations.Enabled = m_bAllowEdit
        chkMaxLockoutsRecall.Enabled = m_bAllowEdit
        txtMaxLockoutsViolations.Enabled = m_bAllowEdit
        txtMaxLockoutsViolationsGrace.Enabled = m_bAllowEdit

        chkMaxDisconnects.Enabled = m_bAllowEdit
        chkMaxDisconnectsRecall.Enabled = m_bAllowEdit
        txtMaxDisconnects.Enabled = m_bAllowEdit
        txtMaxDisconnectsGrace.Enabled = m_bAllowEdit

        chkTooManyFails.Enabled = m_bAllowEdit
        chkTooManyFailsRecall.Enabled = m_bAllowEdit
        txtTooManyFails.Enabled = m_bAllowEdit
        txtTooManyFailsGrace.Enabled = m_bAllowEdit

        chkMaxSubsequentLockouts.Enabled = m_bAllowEdit
        chkMaxSubsequentLockoutsRecall.Enabled = m_bAllowEdit
        txtMaxSubsequentLockouts.Enabled = m_bAllowEdit
        txtMaxSubsequentLockoutsGrace.Enabled = m_bAllowEdit

        chkStartupTestRefused.Enabled = m_bAllowEdit
        chkStartupTestRefusedRecall.Enabled = m_bAllowEdit
        txtStartupTestRefused.Enabled = m_bAllowEdit
        txtStartupTestRefusedGrace.Enabled = m_bAllowEdit

        chkStartupTestFailed.Enabled = m_bAllowEdit
        chkStartupTestFailedRecall.Enabled = m_bAllowEdit
        txtStartupTestFailed.Enabled = m_bAllowEdit
        txtStartupTestFailedGrace.Enabled = m_bAllowEdit

        chkCameraPowerDisconnectViolation.Enabled = m_bAllowEdit
        chkCameraPowerDisconnectRecall.Enabled = m_bAllowEdit
        txtCameraPowerDisconnectViolation.Enabled = m_bAllowEdit
        txtCameraPowerDisconnectViolationGrace.Enabled = m_bAllowEdit

        chkRefusedProgramTestViolation.Enabled = m_bAllowEdit
        chkRefusedProgramTestRecall.Enabled = m_bAllowEdit
        txtRefusedProgramTestViolation.Enabled = m_bAllowEdit
        txtRefusedProgramTestViolationGrace.Enabled = m_bAllowEdit

        chkFailedProgramTestViolation.Enabled = m_bAllowEdit
        chkFailedProgramTestRecall.Enabled = m_bAllowEdit
        txtFailedProgramTestViolation.Enabled = m_bAllowEdit
        txtFailedProgramTestViolationGrace.Enabled = m_bAllowEdit

        chkRefusedRandomTestViolation.Enabled = m_bAllowEdit
        chkRefusedRandomTestRecall.Enabled = m_bAllowEdit
        txtRefusedRandomTestViolation.Enabled = m_bAllowEdit
        txtRefusedRandomTestViolationGrace.Enabled = m_bAllowEdit

        chkFailedRandomTestViolation.Enabled = m_bAllowEdit
        chkFailedRandomTestRecall.Enabled = m_bAllowEdit
        txtFailedRandomTestViolation.Enabled = m_bAllowEdit
        txtFailedRandomTestViolationGrace.Enabled = m_bAllowEdit

        chkRetestEngineOffViolation.Enabled = m_bAllowEdit
        chkRetestEngineOffRecall.Enabled = m_bAllowEdit
        txtRetestEngineOffViolation.Enabled = m_bAllowEdit
        txtRetestEngineOffViolationGrace.Enabled = m_bAllowEdit

        chkTimedFailViolation.Enabled = m_bAllowEdit
        chkTimedFailRecall.Enabled = m_bAllowEdit
        txtTimedFailViolations.Enabled = m_bAllowEdit
        txtTimedFailGrace.Enabled = m_bAllowEdit

        chkTimedHighBracViolation.Enabled = m_bAllowEdit
        chkTimedHighBracRecall.Enabled = m_bAllowEdit
        txtTimedHighBracViolations.Enabled = m_bAllowEdit
        txtTimedHighBracGrace.Enabled = m_bAllowEdit

        ' Service-date, malfunction and event-log thresholds are plain text boxes with no checkbox
        ' of their own.
        txtBeforeServiceDate.Enabled = m_bAllowEdit
        txtAfterServiceDate.Enabled = m_bAllowEdit
        txtAfterDeviceMalfunction.Enabled = m_bAllowEdit

        txtEventsLogNinetyFull.Enabled = m_bAllowEdit

        chkViolationDisablesStallProtect.Enabled = m_bAllowEdit
        chkEngineOffViolationAfterRunningRetest.Enabled = m_bAllowEdit
        chkBracFailHornEnable.Enabled = m_bAllowEdit
        chkBracFailEngineOffHornOff.Enabled = m_bAllowEdit
        chkCountAborts.Enabled = m_bAllowEdit
        chkLockoutAfterRetest.Enabled = m_bAllowEdit
        chkNoReattemptsUntilRetest.Enabled = m_bAllowEdit

        txtOverrideSeed.Enabled = m_bAllowEdit
        txtMaxDailyAttempts.Enabled = m_bAllowEdit
        ' The DST checkbox and its four date and time pickers are gated together, so a read-only
        ' user cannot change the start or the end alone.
        chkDstEnabled.Enabled = m_bAllowEdit
        dtDstStartDate.Enabled = m_bAllowEdit
        dtDstStartTime.Enabled = m_bAllowEdit
        dtDstEndDate.Enabled = m_bAllowEdit
        dtDstEndTime.Enabled = m_bAllowEdit

        txtRetestBrACWaitTime.Enabled = m_bAllowEdit
        chkHum.Enabled = m_bAllowEdit
        chkHorn.Enabled = m_bAllowEdit
        chkRunningRetest.Enabled = m_bAllowEdit
        chkStandingRetest.Enabled = m_bAllowEdit

        cbxBypass.Enabled = m_bAllowEdit
        txtStarts.Enabled = m_bAllowEdit
        txtLength.Enabled = m_bAllowEdit
        txtGracePeriod.Enabled = m_bAllowEdit

        chkDisplayPassBrac.Enabled = m_bAllowEdit
        chkDisplayWarnBrac.Enabled = m_bAllowEdit
        chkDisplayFailBrac.Enabled = m_bAllowEdit

        ' The three warm-up enable checkboxes come first, followed by the matching dtWarmup1 to
        ' dtWarmup3 pickers.
        chkEnable1st.Enabled = m_bAllowEdit
        chkEnable2nd.Enabled = m_bAllowEdit
        chkEnable3rd.Enabled = m_bAllowEdit

        dtWarmup1.Enabled = m_bAllowEdit
        dtWarmup2.Enabled = m_bAllowEdit
        dtWarmup3.Enabled = m_bAllowEdit

        chkImmobilization.Enabled = m_bAllowEdit
        dtImmoCal.Enabled = m_bAllowEdit
        dtImmoTime.Enabled = m_bAllowEdit

        ' Restricted driving uses two rows of seven day checkboxes (suffix 1 and 2) and six
        ' From/To time pairs.
        chkRestrictedDriving.Enabled = m_bAllowEdit
        chkRestSunday1.Enabled = m_bAllowEdit
        chkRestMonday1.Enabled = m_bAllowEdit
        chkRestTuesday1.Enabled = m_bAllowEdit
        chkRestWednesday1.Enabled = m_bAllowEdit
        chkRestThursday1.Enabled = m_bAllowEdit
        chkRestFriday1.Enabled = m_bAllowEdit
        chkRestSaturday1.Enabled = m_bAllowEdit
        chkRestSunday2.Enabled = m_bAllowEdit
        chkRestMonday2.Enabled = m_bAllowEdit
        chkRestTuesday2.Enabled = m_bAllowEdit
        chkRestWednesday2.Enabled = m_bAllowEdit
        chkRestThursday2.Enabled = m_bAllowEdit
        chkRestFriday2.Enabled = m_bAllowEdit
        chkRestSaturday2.Enabled = m_bAllowEdit

        dtAllowTimesFrom1.Enabled = m_bAllowEdit
        dtAllowTimesFrom2.Enabled = m_bAllowEdit
        dtAllowTimesFrom3.Enabled = m_bAllowEdit
        dtAllowTimesFrom4.Enabled = m_bAllowEdit
        dtAllowTimesFrom5.Enabled = m_bAllowEdit
        dtAllowTimesFrom6.Enabled = m_bAllowEdit

        dtAllowTimesTo1.Enabled = m_bAllowEdit
        dtAllowTimesTo2.Enabled = m_bAllowEdit
        dtAllowTimesTo3.Enabled = m_bAllowEdit
        dtAllowTimesTo4.Enabled = m_bAllowEdit
        dtAllowTimesTo5.Enabled = m_bAllowEdit
        dtAllowTimesTo6.Enabled = m_bAllowEdit
        txtAllowTimeBeforeAfterService.Enabled = m_bAllowEdit
        chkSpeaker.Enabled = m_bAllowEdit
        txtMaxHandsetDisconnectTime.Enabled = m_bAllowEdit
        chkSanctionTone.Enabled = m_bAllowEdit
        chkSanctionHorn.Enabled = m_bAllowEdit
        chkSanctionViolation.Enabled = m_bAllowEdit
        txtRelaySanctionTone.Enabled = m_bAllowEdit
        txtRelaySanctionHorn.Enabled = m_bAllowEdit
        txtRelaySanctionViolation.Enabled = m_bAllowEdit
        chkIdleProtect.Enabled = m_bAllowEdit
        chkItemTimeProtect.Enabled = m_bAllowEdit
        txtIdleProtectTime.Enabled = m_bAllowEdit
        cbxRunDetect.Enabled = m_bAllowEdit
        txtMinTachFreq.Enabled = m_bAllowEdit
        txtRunLevel.Enabled = m_bAllowEdit
        txtRunRise.Enabled = m_bAllowEdit
        txtMaxRunLevel.Enabled = m_bAllowEdit
        chkTrackStartup.Enabled = m_bAllowEdit
        chkTrackRetest.Enabled = m_bAllowEdit
        chkRrtRequestImage.Enabled = m_bAllowEdit


        ' Six program-test slots follow, each with an enable checkbox, a time picker, a window box
        ' and seven day checkboxes. PrintProgramDays reads these same day checkboxes, so renaming
        ' one means changing both methods.
        chkProgramTest1.Enabled = m_bAllowEdit
        dtProgTime1.Enabled = m_bAllowEdit
        txtWindow1.Enabled = m_bAllowEdit
        chkSunday1.Enabled = m_bAllowEdit
        chkMonday1.Enabled = m_bAllowEdit
        chkTuesday1.Enabled = m_bAllowEdit
        chkWednesday1.Enabled = m_bAllowEdit
        chkThursday1.Enabled = m_bAllowEdit
        chkFriday1.Enabled = m_bAllowEdit
        chkSaturday1.Enabled = m_bAllowEdit


        chkProgramTest2.Enabled = m_bAllowEdit
        dtProgTime2.Enabled = m_bAllowEdit
        txtWindow2.Enabled = m_bAllowEdit
        chkSunday2.Enabled = m_bAllowEdit
        chkMonday2.Enabled = m_bAllowEdit
        chkTuesday2.Enabled = m_bAllowEdit
        chkWednesday2.Enabled = m_bAllowEdit
        chkThursday2.Enabled = m_bAllowEdit
        chkFriday2.Enabled = m_bAllowEdit
        chkSaturday2.Enabled = m_bAllowEdit


        chkProgramTest3.Enabled = m_bAllowEdit
        dtProgTime3.Enabled = m_bAllowEdit
        txtWindow3.Enabled = m_bAllowEdit
        chkSunday3.Enabled = m_bAllowEdit
        chkMonday3.Enabled = m_bAllowEdit
        chkTuesday3.Enabled = m_bAllowEdit
        chkWednesday3.Enabled = m_bAllowEdit
        chkThursday3.Enabled = m_bAllowEdit
        chkFriday3.Enabled = m_bAllowEdit
        chkSaturday3.Enabled = m_bAllowEdit


        chkProgramTest4.Enabled = m_bAllowEdit
        dtProgTime4.Enabled = m_bAllowEdit
        txtWindow4.Enabled = m_bAllowEdit
        chkSunday4.Enabled = m_bAllowEdit
        chkMonday4.Enabled = m_bAllowEdit
        chkTuesday4.Enabled = m_bAllowEdit
        chkWednesday4.Enabled = m_bAllowEdit
        chkThursday4.Enabled = m_bAllowEdit
        chkFriday4.Enabled = m_bAllowEdit
        chkSaturday4.Enabled = m_bAllowEdit
        chkProgramTest5.Enabled = m_bAllowEdit
        dtProgTime5.Enabled = m_bAllowEdit
        txtWindow5.Enabled = m_bAllowEdit
        chkSunday5.Enabled = m_bAllowEdit
        chkMonday5.Enabled = m_bAllowEdit
        chkTuesday5.Enabled = m_bAllowEdit
        chkWednesday5.Enabled = m_bAllowEdit
        chkThursday5.Enabled = m_bAllowEdit
        chkFriday5.Enabled = m_bAllowEdit
        chkSaturday5.Enabled = m_bAllowEdit
        chkProgramTest6.Enabled = m_bAllowEdit
        dtProgTime6.Enabled = m_bAllowEdit
        txtWindow6.Enabled = m_bAllowEdit
        chkSunday6.Enabled = m_bAllowEdit
        chkMonday6.Enabled = m_bAllowEdit
        chkTuesday6.Enabled = m_bAllowEdit
        chkWednesday6.Enabled = m_bAllowEdit
        chkThursday6.Enabled = m_bAllowEdit
        chkFriday6.Enabled = m_bAllowEdit
        chkSaturday6.Enabled = m_bAllowEdit


        ' Random-test editing covers the list, its start and end times, the window, the no-prompt
        ' option and the day checkboxes.
        lstRandomTimes.Enabled = m_bAllowEdit
        dtRtStartTime.Enabled = m_bAllowEdit
        dtRtEndTime.Enabled = m_bAllowEdit
        txtRTWindow.Enabled = m_bAllowEdit
        chkNoPromptRRT.Enabled = m_bAllowEdit
        chkRTMonday.Enabled = m_bAllowEdit
        chkRTTuesday.Enabled = m_bAllowEdit
        chkRTWednesday.Enabled = m_bAllowEdit
        chkRTThursday.Enabled = m_bAllowEdit
        chkRTFriday.Enabled = m_bAllowEdit
        chkRTSaturday.Enabled = m_bAllowEdit
        chkRTSunday.Enabled = m_bAllowEdit

        ' The toolbar Add and Delete buttons follow the same flag, so a read-only user cannot
        ' change the random-time list through them.
        tbtnAdd.Enabled = m_bAllowEdit
        tbtnDelete.Enabled = m_bAllowEdit

    End Sub
#End Region

#End Region

#Region " Events "

    ''' <summary>
    ''' Closes the form with no validation and no upload, so edits that were not uploaded are not
    ''' sent to the device by this handler.
    ''' </summary>
    Private Sub tbutClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbutClose.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' Uploads in a fixed order: device options, then client options, then relay options only for
    ''' Plus and Plus-E devices and only after the user answers Yes. Progress moves 25, 50, 75 and
    ''' then 100. Any failure shows a message, restores the cursor, sets Progress to 100 and stops,
    ''' so later stages are not attempted.
    ''' </summary>
    Private Sub tbutUploadOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbutUploadOptions.Click
        ' The wait cursor is set before validation, so each exit path below must put
        ' Cursors.Default back.
        Me.Cursor = Cursors.WaitCursor

        ' When validation fails, only the cursor is restored. Progress is not changed and nothing
        ' is sent to the device.
        If Not ValidateData() Then
            Cursor = Cursors.Default
            Return
        End If

        ' Runs before any upload call so the settings objects passed below are built from the
        ' current form contents.
        BuildDataRecord()

        Progress = 25
        ' Device settings go first. If this fails, client and relay settings are not sent.
        If Not m_oDevice.UploadDeviceOptions(m_oDeviceSettings) Then
            MsgBox(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.ErrorReadingDevice), MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.PLUSClient))
            Me.Cursor = Cursors.Default
            Progress = 100
            Exit Sub
        End If

        Progress = 50
        ' Client settings are sent only after the device upload has returned True.
        If Not m_oDevice.UploadClientOptions(m_oClientSettings) Then
            MsgBox(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.ErrorReadingDevice), MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.PLUSClient))
            Me.Cursor = Cursors.Default
            Progress = 100
            Exit Sub
        End If

        'If Plus or Plus-E then ask to upload relay options
        Progress = 75
        ' Other device types skip the relay prompt entirely and go straight to the completion
        ' message.
        If m_oDevice.DeviceType = BRIDEVEL_DeviceCommon.eDeviceType.eMDRI_Plus OrElse m_oDevice.DeviceType = BRIDEVEL_DeviceCommon.eDeviceType.eMDRI_Plus_E Then
            ' The prompt text is two localized resource strings joined by a line break.
            Dim sString As String = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.OptionsMessageRelay50)
            sString = sString & vbCrLf & m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.OptionsMessageRelay51)
            If MsgBox(sString, MsgBoxStyle.YesNo, m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.PLUSClient)) = MsgBoxResult.Yes Then
                Dim nonusedstring As String = String.Empty
                ' The relay upload takes both settings objects. The string passed last is never
                ' read after the call.
                If Not m_oDevice.UploadRelayOptions(m_oDeviceSettings, m_oClientSettings, nonusedstring) Then
                    MsgBox(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.ErrorReadingDevice), MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.PLUSClient))
                    Me.Cursor = Cursors.Default
                    Progress = 100
                    Exit Sub
                End If
            End If
        End If

        ' Reached only when every upload attempted above returned True, including the case where
        ' the user declined the relay upload.
        Me.Cursor = Cursors.Default
        Progress = 100
        MsgBox(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.UploadComplete), MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.PlusOptions))
        ' Progress returns to 0 only after the user closes the completion message box.
        Progress = 0

    End Sub
    ''' <summary>
    ''' Builds the day list for program-test slot id (1 to 6) from that slot's checkboxes, in
    ''' Monday-to-Sunday order, each followed by one space. For example, id 3 with Monday3 and
    ''' Friday3 checked gives "Mon Fri ". An id outside 1 to 6 matches no Case and returns "". The
    ''' trailing space is kept, so callers that need exact text must trim it.
    ''' </summary>
    Private Function PrintProgramDays(ByVal id As Integer) As String

        Dim sTemp As String = ""

        Select Case id
            Case 1
                If chkMonday1.Checked Then
                    sTemp = sTemp + "Mon "
                End If
                If chkTuesday1.Checked Then
                    sTemp = sTemp + "Tue "
                End If
                If chkWednesday1.Checked Then
                    sTemp = sTemp + "Wed "
                End If
                If chkThursday1.Checked Then
                    sTemp = sTemp + "Thu "
                End If
                If chkFriday1.Checked Then
                    sTemp = sTemp + "Fri "
                End If
                If chkSaturday1.Checked Then
                    sTemp = sTemp + "Sat "
                End If
                If chkSunday1.Checked Then
                    sTemp = sTemp + "Sun "
                End If
            Case 2
                If chkMonday2.Checked Then
                    sTemp = sTemp + "Mon "
                End If
                If chkTuesday2.Checked Then
                    sTemp = sTemp + "Tue "
                End If
                If chkWednesday2.Checked Then
                    sTemp = sTemp + "Wed "
                End If
                If chkThursday2.Checked Then
                    sTemp = sTemp + "Thu "
                End If
                If chkFriday2.Checked Then
                    sTemp = sTemp + "Fri "
                End If
                If chkSaturday2.Checked Then
                    sTemp = sTemp + "Sat "
                End If
                If chkSunday2.Checked Then
                    sTemp = sTemp + "Sun "
                End If
            Case 3
                If chkMonday3.Checked Then
                    sTemp = sTemp + "Mon "
                End If
                If chkTuesday3.Checked Then
                    sTemp = sTemp + "Tue "
                End If
                If chkWednesday3.Checked Then
                    sTemp = sTemp + "Wed "
                End If
                If chkThursday3.Checked Then
                    sTemp = sTemp + "Thu "
                End If
                If chkFriday3.Checked Then
                    sTemp = sTemp + "Fri "
                End If
                If chkSaturday3.Checked Then
                    sTemp = sTemp + "Sat "
                End If
                If chkSunday3.Checked Then
                    sTemp = sTemp + "Sun "
                End If
            Case 4
                If chkMonday4.Checked Then
                    sTemp = sTemp + "Mon "
                End If
                If chkTuesday4.Checked Then
                    sTemp = sTemp + "Tue "
                End If
                If chkWednesday4.Checked Then
                    sTemp = sTemp + "Wed "
                End If
                If chkThursday4.Checked Then
                    sTemp = sTemp + "Thu "
                End If
                If chkFriday4.Checked Then
                    sTemp = sTemp + "Fri "
                End If
                If chkSaturday4.Checked Then
                    sTemp = sTemp + "Sat "
                End If
                If chkSunday4.Checked Then
                    sTemp = sTemp + "Sun "
                End If
            Case 5
                If chkMonday5.Checked Then
                    sTemp = sTemp + "Mon "
                End If
                If chkTuesday5.Checked Then
                    sTemp = sTemp + "Tue "
                End If
                If chkWednesday5.Checked Then
                    sTemp = sTemp + "Wed "
                End If
                If chkThursday5.Checked Then
                    sTemp = sTemp + "Thu "
                End If
                If chkFriday5.Checked Then
                    sTemp = sTemp + "Fri "
                End If
                If chkSaturday5.Checked Then
                    sTemp = sTemp + "Sat "
                End If
                If chkSunday5.Checked Then
                    sTemp = sTemp + "Sun "
                End If
            Case 6
                If chkMonday6.Checked Then
                    sTemp = sTemp + "Mon "
                End If
                If chkTuesday6.Checked Then
                    sTemp = sTemp + "Tue "
                End If
                If chkWednesday6.Checked Then
                    sTemp = sTemp + "Wed "
                End If
                If chkThursday6.Checked Then
                    sTemp = sTemp + "Thu "
                End If
                If chkFriday6.Checked Then
                    sTemp = sTemp + "Fri "
                End If
                If chkSaturday6.Checked Then
                    sTemp = sTemp + "Sat "
                End If
                If chkSunday6.Checked Then
                    sTemp = sTemp + "Sun "
                End If

        End Select

        ' Assigning to the function name sets its return value. With no box checked the result is
        ' "".
        PrintProgramDays = sTemp

    End Function

    ''' <summary>
    ''' Decodes RandomTestTimes(id).Days as a bit mask: Sunday is 128, and Monday through Saturday
    ''' are 2, 4, 8, 16, 32 and 64. Sunday is tested first, so Days = 130 (128 + 2) gives "Sun Mon
    ''' ", and Days = 20 (4 + 16) gives "Tue Thu ". Bit value 1 is not tested, so Days = 1 alone
    ''' returns "". The id is used directly as the index into RandomTestTimes.
    ''' </summary>
    Private Function PrintRandomDays(ByVal id As Integer) As String

        Dim sTemp As String = ""

        ' Each test ANDs Days with a single bit, so any mix of days can be set and each one adds
        ' its abbreviation independently.
        If (m_oClientSettings.RandomTestTimes(id).Days And 128) <> 0 Then
            sTemp = sTemp + "Sun "
        End If
        If (m_oClientSettings.RandomTestTimes(id).Days And 2) <> 0 Then
            sTemp = sTemp + "Mon "
        End If
        If (m_oClientSettings.RandomTestTimes(id).Days And 4) <> 0 Then
            sTemp = sTemp + "Tue "
        End If
        If (m_oClientSettings.RandomTestTimes(id).Days And 8) <> 0 Then
            sTemp = sTemp + "Wed "
        End If
        If (m_oClientSettings.RandomTestTimes(id).Days And 16) <> 0 Then
            sTemp = sTemp + "Thu "
        End If
        If (m_oClientSettings.RandomTestTimes(id).Days And 32) <> 0 Then
            sTemp = sTemp + "Fri "
        End If
        If (m_oClientSettings.RandomTestTimes(id).Days And 64) <> 0 Then
            sTemp = sTemp + "Sat "
        End If

        ' As in PrintProgramDays, every entry ends in a space, and an empty mask returns "".
        PrintRandomDays = sTemp

    End Function

#End Region

#Region " Printing "


    ''' <summary>
    ''' Printing validates and rebuilds the settings only after the user accepts the print dialog.
    ''' Cancelling the dialog does nothing. A failed validation also prints nothing, and this
    ''' handler shows no message for it.
    ''' </summary>
    Private Sub tbutPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbutPrint.Click

        ' These options are set before ShowDialog so the dialog offers the current-page, selection
        ' and page-range choices.
        PrintDialog1.AllowCurrentPage = True
        PrintDialog1.AllowSelection = True
        PrintDialog1.AllowSomePages = True

        If PrintDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then

            If ValidateData() = True Then
                BuildDataRecord()
                ' Print runs only after BuildDataRecord, in the same order the upload handler
                ' uses.
                PrintDocument1.Print()
            End If
        End If
    End Sub


    ''' <summary>
    ''' Draws one row: title at (x1, y1) and msg at (x2, y2), both with the same font and brush.
    ''' Only y2 is advanced afterwards, even though y1 is also passed ByRef. A caller that passes
    ''' the same variable for both gets both columns moved to the next row.
    ''' </summary>
    Private Sub PrintString(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByVal title As String, ByVal msg As String, ByVal font As System.Drawing.Font, _
                         ByVal brush As System.Drawing.Brush, ByVal x1 As Integer, ByRef y1 As Integer, ByVal x2 As Integer, ByRef y2 As Integer)


        e.Graphics.DrawString(title, font, brush, x1, y1)
        e.Graphics.DrawString(msg, font, brush, x2, y2)
        ' Each row moves down a fixed 15 Graphics units, whatever the font size. For example, y2 =
        ' 100 draws this row at 100, and the next call draws at 115.
        y2 = y2 + 15

    End Sub

#End Region

End Class
