Imports System.Threading

Imports PlusDeviceHandler
Imports PlusDataTransfer
Imports BRIDEVEL_DeviceCommon
Imports PlusCommon
Imports PlusDomain
Imports PlusBusi
Imports PlusResource

Imports PlusClientData
Imports PlusWebCommon.cManifestWebUploader


Partial Public Class fServiceR
    Inherits System.Windows.Forms.Form

#Region " Interlock events "

    ''' <summary>
    ''' Exceptions are logged and not rethrown, so a failed save does not interrupt the calibration
    ''' sequence.
    ''' </summary>
    Private Sub m_oInterlock_CalibrateBlow() Handles m_oInterlock.CalibrateBlow
        Try
            m_oClientData.SettingsGeneral.SaveSolutionBlows()
        Catch Ex As Exception
            m_oClientData.LogException(Ex, False)
        End Try
    End Sub

    Private Sub m_oInterlock_CountDownTime(ByVal sender As Object, ByVal ea As Device.CountDownTimeArgs) Handles m_oInterlock.CountDownTime
        'NOT A STANDARD STRING
        If ea.iCount > 0 Then
            lblCountDown.Visible = True
        Else
            lblCountDown.Visible = False
        End If
        lblTimeTillBlow.Visible = lblCountDown.Visible
        lblCountDown.Text = CStr(ea.iCount)
        ' These progress handlers run while the device transfer holds the UI thread. DoEvents lets
        ' the labels repaint between updates.
        Application.DoEvents()
    End Sub

    Private Sub m_oInterlock_PhotoLogCount(ByVal sender As Object, ByVal ea As Device.PhotoLogArgs) Handles m_oInterlock.PhotoLogCount
        'NOT A STANDARD STRING
        If ea.iImage = -1 Then
            lblLogCount.Text = ""
        Else
            lblLogCount.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtLogCount_PhotoLog) & ea.iImage
        End If
        Application.DoEvents()
    End Sub

    Private Sub m_oInterlock_EventLogCount(ByVal sender As Object, ByVal ea As Device.EventLogArgs) Handles m_oInterlock.EventLogCount
        'NOT A STANDARD STRING
        If ea.iEvent <= 0 Then
            lblLogCount.Text = ""
        Else
            lblLogCount.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtLogCount_EventLog) & ea.iEvent
        End If
        Application.DoEvents()
    End Sub

    Private Sub m_oInterlock_OptionsUploadCount(ByVal sender As Object, ByVal ea As Device.OptionsUploadArgs) Handles m_oInterlock.OptionsUploadCount
        'NOT A STANDARD STRING
        If ea.iPercentComplete = -1 Then
            lblLogCount.Text = ""
        Else
            lblLogCount.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtLogCount_OptionsUpload) & CStr(ea.iPercentComplete) & m_oClientData.LangResource.GetTextC(ResTextClient.rtLogCount_OptionsPercent)
        End If
        Application.DoEvents()
    End Sub

    Private Sub m_oInterlock_OptionsDownloadCount(ByVal sender As Object, ByVal ea As Device.OptionsDownloadArgs) Handles m_oInterlock.OptionsDownloadCount
        'NOT A STANDARD STRING
        If ea.iPercentComplete = -1 Then
            lblLogCount.Text = ""
        Else
            lblLogCount.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtLogCount_OptionsDownload) & CStr(ea.iPercentComplete) & m_oClientData.LangResource.GetTextC(ResTextClient.rtLogCount_OptionsPercent)
        End If
        Application.DoEvents()
    End Sub

    Private Sub m_oInterlock_FirmwareUpdateCount(ByVal sender As Object, ByVal ea As Device.FirmwareUpdateArgs) Handles m_oInterlock.FirmwareUpdateCount
        'NOT A STANDARD STRING
        If ea.iPercentComplete = -1 Then
            lblLogCount.Text = ""
        Else
            lblLogCount.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtLogCount_UpdateFW) & CStr(ea.iPercentComplete) & m_oClientData.LangResource.GetTextC(ResTextClient.rtLogCount_OptionsPercent)
        End If
        Application.DoEvents()
    End Sub

    Private Sub m_oInterlock_InfoDownloadCount(ByVal sender As Object, ByVal ea As Device.InfoDownloadArgs) Handles m_oInterlock.InfoDownloadCount
        'NOT A STANDARD STRING
        If ea.iPercentComplete = -1 Then
            lblLogCount.Text = ""
        Else
            lblLogCount.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtLogCount_InfoDownload) & CStr(ea.iPercentComplete) & m_oClientData.LangResource.GetTextC(ResTextClient.rtLogCount_OptionsPercent)
        End If
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' A plain string is wrapped in StatusMessageEventArgs so both overloads share one
    ''' thread-aware update.
    ''' </summary>
    Private Sub InterlockStatus(ByVal sMessage As String)
        Dim ea As New Device.StatusMessageEventArgs
        ea.sMessage = sMessage
        InterlockStatus(Me, ea)
    End Sub

    Private Sub InterlockStatus(ByVal sender As Object, ByVal ea As Device.StatusMessageEventArgs) Handles m_oInterlock.StatusMessage
        Dim myDelegate As New Action(
            Sub()
                Dim sMessage As String = ea.sMessage
                'NOT A STANDARD STRING
                If sMessage.Length > 50 Then
                    ' Substring(0, 50) keeps the first 50 characters, so a 70-character
                    ' message shows only its first 50 characters. A message of 50 characters or
                    ' fewer is shown whole.
                    sMessage = sMessage.Substring(0, 50)
                End If
                Me.lblUnitStatus.Text = sMessage
            End Sub)

        ' From another thread the update is queued with BeginInvoke, so the device thread does not
        ' wait for the UI. On the UI thread, Invoke runs the delegate at once.
        If InvokeRequired Then
            BeginInvoke(myDelegate)
        Else
            Invoke(myDelegate)
        End If
        ' DoEvents pumps the message queue so the label repaints during device work. Any other
        ' queued UI events also run here, so handlers on this form can be entered again before
        ' this call returns.
        Application.DoEvents()
    End Sub

    Private Sub m_oInterlock_ForceSwapout(ByVal sender As Object, ByVal ea As PlusDeviceHandler.Device.ForceSwapoutArgs) Handles m_oInterlock.ForceSwapout
        ' Only the latest args are stored, and a later event overwrites an earlier one. Nothing in
        ' this handler acts on them.
        m_SwapOutArgs = ea
    End Sub

    Private Sub m_oInterlock_DeviceFailure(ByVal sender As Object, ByVal ea As PlusDeviceHandler.Device.DeviceFailureArgs) Handles m_oInterlock.DeviceFailure
        Try
            Dim oDeviceFailure As New cDeviceFailureDR
            With oDeviceFailure
                .DeviceFailureID = 0
                If m_oInvServiceItem IsNot Nothing Then
                    ' Without a loaded service item the failure is stored with AppointmentID 0.
                    .AppointmentID = m_oInvServiceItem.AppointmentID
                Else
                    .AppointmentID = 0
                End If
                .SerialNumber = m_sSerialNumber
                ' A blank or whitespace detail gives just the message. Otherwise it becomes
                ' "message: detail", for example "Pump fault: timeout".
                .Message = ea.message & If(String.IsNullOrWhiteSpace(ea.detail), "", ": " & ea.detail)
                .DeviceFailureDT = Date.Now
                .LocationID = m_oClientData.SettingsGeneral.LocationID
            End With
            ' A validation problem shows a message box and skips the save. Any exception is
            ' logged below and not rethrown, so a failure record never stops the device run.
            SaveDeviceFailure(oDeviceFailure)
        Catch Ex As Exception
            'Not much we can do but log it and carry on...
            m_oClientData.LogException(Ex, False)
        End Try
    End Sub

    Private Sub m_oInterlock_LogDownload(ByVal sender As Object, ByVal ea As PlusDeviceHandler.Device.LogDownloadArgs) Handles m_oInterlock.LogDownload
        DebugPrint("Service form caught log download for " & ea.sFile)
        Try
            Dim sEventToFile As String
            'NOT A STANDARD STRING
            sEventToFile = Replace(ea.sFile, ".evt", "_" & m_oClientData.SettingsGeneral.LocationID & ".evt")
            PlusCommon.FileUtil.FileReplace(ea.sFile, sEventToFile, True)
            ' The path is recorded only after FileReplace returns. If it throws, m_sEventLogPath
            ' keeps its previous value.
            m_sEventLogPath = sEventToFile

            ' The last image is shown only for service types other than the gas sensor check and
            ' the two calibrations, and only when the args carry an image and ask for it.
            ' ShowDialog blocks this handler until the picture is closed.
            If m_iEventLogServiceID <> PlusDomain.EventLogServiceID.eGasSensorCheck And
                m_iEventLogServiceID <> PlusDomain.EventLogServiceID.eSensorCalibration And
                m_iEventLogServiceID <> PlusDomain.EventLogServiceID.ePonsse54Calibration Then
                If ea.lastImage IsNot Nothing Then
                    If ea.bShowLastImage Then
                        Dim oPictureForm As New fPictureDisplay(ea.lastImage)
                        oPictureForm.ShowDialog()
                    End If
                End If
            End If
        Catch Ex As Exception
            DebugPrint("Log download exception " & Ex.Message)
            m_oClientData.LogException(Ex, False)
        End Try
    End Sub

    Private Sub cboRelay_Leave(sender As System.Object, e As System.EventArgs) Handles cboRelay.Leave
        If Not String.IsNullOrWhiteSpace(cboRelay.Text) Then
            ' A blank entry is accepted. A non-blank value that fails IsSerialRelay shows a
            ' message and puts focus back on the box.
            If Not cLSAX.IsSerialRelay(cboRelay.Text) Then
                'NOT A STANDARD STRING
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.rtRelaySerialNumInvalid), MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.rtRelaySerialNumInvalidCaption))
                cboRelay.Focus()
            End If
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Returns False when the vehicle is not in local data for this client location. Otherwise the
    ''' result depends on the VIN verification setting below.
    ''' </summary>
    Private Function CheckVehicleServiceRequired(ByVal iVehicleID As Long, ByVal iClientID As Long) As Boolean
        Dim oVehicle As PlusBusi.cVehicle = m_oClientData.GetVehicleLocal(iVehicleID, m_iClientLocationID)
        If oVehicle Is Nothing Then
            Return False
        End If

        oVehicle.LoadRequiredVehicleServiceFields()
        Dim sUnusedColNames As New List(Of String)
        Dim aVehicleValidationErrors As List(Of cValidationError) = oVehicle.ValidateVehicle(sUnusedColNames)
        Dim bIsOnline As Boolean = False
        Dim bVinVerificationEnabled As Boolean = False
        ' A failure while checking online status or reading the web setting leaves verification
        ' off, so an offline client is never blocked here.
        Try
            bIsOnline = m_oClientData.IsOnline()
            If bIsOnline Then
                bVinVerificationEnabled = m_oClientData.LSWebService.GetVinVerificationEnabled(m_oClientData.GetLocationIDCur())
            End If
        Catch ex As Exception
            bVinVerificationEnabled = False
        End Try
        ' With verification on, any error from ValidateVehicle or the VIN format check sends the
        ' user to the edit dialog. With it off, those validation errors are not used, and only a
        ' blank VIN prompts an edit.
        If (bVinVerificationEnabled) Then
            Dim sVINErrorMsg As String = String.Empty
            oVehicle.Validate_VIN_Format(oVehicle.VIN, oVehicle.VehYear, sVINErrorMsg)
            ' An empty sVINErrorMsg after the call counts as a valid VIN.
            If sVINErrorMsg <> String.Empty Then
                aVehicleValidationErrors.Add(New cValidationError("Invalid VIN", sVINErrorMsg))
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.rtVINValidationFailed) & sVINErrorMsg)
            End If
            If aVehicleValidationErrors.Count = 0 Then
                Return True
            Else
                Dim oVehicleEditForm As New fVehicleEdit(m_fMainForm, m_oClientData, iClientID, m_iClientLocationID, True, Me)
                oVehicleEditForm.VehicleID = iVehicleID
                oVehicleEditForm.FromService = True
                oVehicleEditForm.ShowDialog(Me)
                ' The vehicle is not validated again after the dialog. The dialog's Updated flag
                ' alone decides the result.
                Return oVehicleEditForm.Updated
            End If
        Else
            If oVehicle.VIN Is Nothing Or oVehicle.VIN = "" Then
                'NOT A STANDARD STRING
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.rtChangeVehicleVINIfAvailable))
                Dim oVehicleEditForm As New fVehicleEdit(m_fMainForm, m_oClientData, iClientID, m_iClientLocationID, False, Me)
                oVehicleEditForm.VehicleID = iVehicleID
                oVehicleEditForm.FromService = True
                oVehicleEditForm.ShowDialog(Me)
            End If
            ' This branch always allows service, whether or not the VIN was filled in.
            Return True
        End If
    End Function

    Private Function CheckClientServiceRequired(ByVal iClientID As Long) As Boolean
        Dim sUnusedColNames As New List(Of String)
        sUnusedColNames.Add("DLNum")
        sUnusedColNames.Add("CountyID")
        sUnusedColNames.Add("PhoneCountryCode")
        sUnusedColNames.Add("DLStatusTypeID")

        If m_iClientTypeID = ClientTypeID.eIIDClient Then
            ' The Contains guards keep each name in the list once. DLNum is already added above,
            ' so that guard never adds it again.
            If Not sUnusedColNames.Contains("DLState") Then sUnusedColNames.Add("DLState")
            If Not sUnusedColNames.Contains("DLNum") Then sUnusedColNames.Add("DLNum")
            If Not sUnusedColNames.Contains("DLNumReq") Then sUnusedColNames.Add("DLNumReq")
        End If
        sUnusedColNames.Add("UnifiedOptionID")

        Dim oClient As PlusBusi.cClient = m_oClientData.GetClientLocal(iClientID, m_iClientLocationID)
        oClient.LoadRequiredServiceClientFields()
        ' The names collected above are passed to ValidateClient, and only its returned errors
        ' decide the outcome.
        Dim aClientValidationErrors As List(Of cValidationError) = oClient.ValidateClient(sUnusedColNames)

        If aClientValidationErrors.Count = 0 Then
            Return True
        Else
            'NOT A STANDARD STRING
            MsgBox(cValidationError.ToStringCollection(aClientValidationErrors, vbCrLf), MsgBoxStyle.Exclamation, m_oClientData.LangResource.GetTextC(ResTextClient.rtMissingClientInfo))
            Dim oClientEditForm As New fClientEdit(m_fMainForm, m_oClientData, m_iClientLocationID, iClientID)
            oClientEditForm.ShowDialog(Me)
            ' The client is not validated again after the dialog. The dialog's Updated flag is
            ' returned as is.
            Return oClientEditForm.Updated
        End If
    End Function

    ''' <summary>
    ''' Check-in happens only after the phone is confirmed. A check-in exception is logged but still
    ''' returns True, so service goes on.
    ''' </summary>
    Private Function VerifyClientPhone() As Boolean
        Dim oVerifyPhoneForm As New fVerifyPhone(m_fMainForm, m_oClientData, m_sHomePhone)
        oVerifyPhoneForm.ShowDialog(Me)
        If oVerifyPhoneForm.Correct Then
            Try
                m_oClientData.CheckInToClientAppointment(ClientID)
            Catch ex As Exception
                m_oClientData.LogException(ex, True)
            End Try
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub SetupDisplay()
        ' Every caption comes from LangResource so the form follows the selected language.
        ' tbutUploadOption is assigned twice, and the later rtUploadOptionFile text is the one
        ' shown. lblCountDown starts with the rtLabelSec text until the first CountDownTime event
        ' replaces it with a number.
        Me.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtTitleServicing)
        'NOT A STANDARD STRING
        lblClient.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtLabelClientLabel)
        'NOT A STANDARD STRING
        lblVehicle.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtLabelVehicle)
        'NOT A STANDARD STRING
        lblLastCalibration.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtLabelLastCalibration)
        'NOT A STANDARD STRING
        lblNextDate.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtLabelNextDate)
        'NOT A STANDARD STRING
        lblPaidToDate.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtLabelPaidToDate)
        'NOT A STANDARD STRING
        lblEOPEligibleDate.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtLabelEOPEligibleDate)
        'NOT A STANDARD STRING
        lblRelay.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtRelay)
        'NOT A STANDARD STRING
        lblMonitorList.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtMonitorList)
        'NOT A STANDARD STRING
        lblClientComments.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtClientRestrictionsLabel)
        'NOT A STANDARD STRING
        lblTampComments.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtTamperingPrevMonitoring)
        'NOT A STANDARD STRING
        lblTechComments.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtLabelTechComments)
        'NOT A STANDARD STRING
        lblTimeTillBlow.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtLabelTimeTillBlow)
        'Countdown Timer
        'NOT A STANDARD STRING
        lblCountDown.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtLabelSec)
        'NOT A STANDARD STRING
        lblCurrentBlowsLabel.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtLabelCurrentBlows)
        'NOT A STANDARD STRING
        butConnect.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtConnectBT)
        'NOT A STANDARD STRING
        butContinue.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtContinue)
        'NOT A STANDARD STRING
        butDeinstall.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtDeinstall)
        'NOT A STANDARD STRING
        butEarlyRecall.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtEarlyRecall)
        'NOT A STANDARD STRING
        butInstall.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtInstall)
        'NOT A STANDARD STRING
        butInstallRelay.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtInstallRelay)
        'NOT A STANDARD STRING
        butMonitor.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtMonitor)
        'NOT A STANDARD STRING
        butReceiveMail.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtReceiveMail)
        'NOT A STANDARD STRING
        butSendMail.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtSendMail)
        'NOT A STANDARD STRING
        butSwapin.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtSwapin)
        'NOT A STANDARD STRING
        butSwapout.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtSwapout)
        'NOT A STANDARD STRING
        butReinstate.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtButReinstate)
        'NOT A STANDARD STRING
        butVehicleSwap.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtButVehicleSwap)
        'NOT A STANDARD STRING
        grpAction.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtTheAction)
        'NOT A STANDARD STRING
        grpComments.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtComments)
        'NOT A STANDARD STRING
        grpDeviceMsg.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtDeviceMessages)
        'NOT A STANDARD STRING
        grpGeneral.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtGeneral)
        'NOT A STANDARD STRING
        tbutConnect.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtConnect)
        'NOT A STANDARD STRING
        tbutDisconnect.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtDisconnect)
        'NOT A STANDARD STRING
        tbutDebug.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtDebug)
        'NOT A STANDARD STRING
        tbutUploadOption.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtUploadOption)
        'NOT A STANDARD STRING
        tbutOption.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtOption)
        'Disable FC250 calibration stuff if you don't have security tokens
        tbutNoCommSwapDeinstall.Enabled = m_oClientData.HasToken(PlusDomain.SecTokID.tFC250Calibration)
        'Monitor Calibration Checkboxes
        'NOT A STANDARD STRING
        chkMonitorCalibration.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtMonitorCalibration)
        'NOT A STANDARD STRING
        chkTampering.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtTampering)
        'Debugging Menu Items 
        'NOT A STANDARD STRING
        DiagnosticToolStripMenuItem.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtDiagnosticToolstrip)
        'NOT A STANDARD STRING
        FC250ToolStripMenuItem.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtFC250)
        'NOT A STANDARD STRING
        OptionSimulatorToolStripMenuItem.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtOptionSimulatorToolStrip)
        'NOT A STANDARD STRING
        RebuildEventlogToolStripMenuItem.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtRebuildEventlogToolStrip)
        'NOT A STANDARD STRING
        EnableDLLDebuggingToolStripMenuItem.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtEnableDLLDebuggingToolStrip)
        'NOT A STANDARD STRING
        SwitchEngineRunTypeToolStripMenuItem.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtSwitchEngineRunTypeToolStrip)
        'NOT A STANDARD STRING
        ResetRecallFlagToolStripMenuItem.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtResetRecallFlagToolStrip)
        'NOT A STANDARD STRING
        SetClientIDInDeviceToolStripMenuItem.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtSetClientIDInDeviceToolStrip)
        'NOT A STANDARD STRING
        tbutDebugCalibration.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtCalibration)
        'NOT A STANDARD STRING
        tsmiDebugCalibration_Calibrate.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtCalibrateToolStrip)
        'NOT A STANDARD STRING
        tsmiDebugCalibration_UpdateBottle.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtUpdateBottleToolStrip)
        'NOT A STANDARD STRING
        PrintVerboseCalibrationStateToolStripMenuItem.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtPrintVerboseCalibrationStateToolStrip)
        'NOT A STANDARD STRING
        tbutDebugSelfTest.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtSelfTest)
        'NOT A STANDARD STRING
        tbutDebugIgnitionRelay.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtSwitchRelay)
        'NOT A STANDARD STRING
        tbutDebugHornRelay.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtHornRelay)
        'NOT A STANDARD STRING
        LightsRelayToolStripMenuItem.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtLightsRelay)
        'NOT A STANDARD STRING
        tbutDebugIgnitionSwitch.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtIgnitionSwitch)
        'NOT A STANDARD STRING
        tbutDebugTachometer.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtTachometer)
        'NOT A STANDARD STRING
        tbutDebugAlternator.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtAlternator)
        'NOT A STANDARD STRING
        tbutDebugCarBattery.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtCarBattery)
        'NOT A STANDARD STRING
        tbutDebugOverrideSwitch.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtGetOverrideSwitchInfoToolStrip)
        'NOT A STANDARD STRING
        tbutDebugDisplay.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtDisplay)
        'NOT A STANDARD STRING
        tbutDebugSpeaker.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtSpeaker)
        'NOT A STANDARD STRING
        tbutDebugPump.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtPump)
        'NOT A STANDARD STRING
        tbutDebugBackupBattery.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtBackupBattery)
        'NOT A STANDARD STRING
        tbutDebugFlow.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtFlow)
        'NOT A STANDARD STRING
        tbutChangeIgnitionSwitchMode.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtChangeIgnitionSwitchMode)
        'NOT A STANDARD STRING
        tbutChangeAlternatorSwitchMode.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtChangeAlternatorSwitchMode)
        'NOT A STANDARD STRING
        SpecialToolStripMenuItem.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtSpecialToolStrip)
        'NOT A STANDARD STRING
        SpecialAutoModesToolStripMenuItem.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtSpecialAutoModesToolStrip)
        'NOT A STANDARD STRING
        tbutUnOverride.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtUnoverride)
        'NOT A STANDARD STRING
        tbutDDPService.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtDDPService)
        'NOT A STANDARD STRING
        tbutFix710.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtFix710)
        'NOT A STANDARD STRING
        tbutWarmupTimes.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtWarmupTimes)
        'NOT A STANDARD STRING
        tbutRestrictedDriveTimes.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtRestrictedDriveTimes)
        'NOT A STANDARD STRING
        UploadDefaultOptionFileToolStripMenuItem.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtUploadDefaultOptionFileToolStrip)
        'NOT A STANDARD STRING
        ForceHandsetFirmwareUpdateToolStripMenuItem.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtForceHandsetFirwareUpdateToolStrip)
        'NOT A STANDARD STRING
        ForceRelayFirmwareUpdateToolStripMenuItem.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtForceRelayFirmwareUpdateToolStrip)
        'NOT A STANDARD STRING
        ForceCameraFirmwareUpdateToolStripMenuItem.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtForceCameraFirmwareUpdateToolStrip)
        'NOT A STANDARD STRING
        tbutCheckIgnitionHookup.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtCheckIgnitionHookup)
        'NOT A STANDARD STRING
        tbutUpdateFirmware.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtUpdateFirmware)
        'NOT A STANDARD STRING
        SyncDeviceClockToolStripMenuItem.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtSyncDeviceClockToolStrip)
        'NOT A STANDARD STRING
        UnitInformationToolStripMenuItem.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtUnitInformationToolStrip)
        'NOT A STANDARD STRING
        tbutVersion.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtVersion)
        'NOT A STANDARD STRING
        tbutTime.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtTime)
        'NOT A STANDARD STRING
        tbutSerialNumber.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtSerial)
        'NOT A STANDARD STRING
        tbutServiceProvider.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtServiceProvider)
        'NOT A STANDARD STRING
        tbutClientInformation.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtClientInformationToolStrip)
        'NOT A STANDARD STRING
        tbutCleanDevice.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtCleanDevice)
        'NOT A STANDARD STRING
        tbutDownloadDates.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtDownloadDates)
        'NOT A STANDARD STRING
        tbutEnterSleepMode.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtEnterSleepMode)
        'Camera
        'NOT A STANDARD STRING
        CameraDiagnosticsToolStripMenuItem.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtCameraDiagnosticsToolStrip)
        'NOT A STANDARD STRING
        tbutDetectCamera.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtDetectCamera)
        'NOT A STANDARD STRING
        tbutCameraLEDTest.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtCameraLedTest)
        'NOT A STANDARD STRING
        tbutCameraSelfTest.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtCameraSelfTest)
        'NOT A STANDARD STRING
        tbutCaptureClientImage.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtCaptureClientImage)
        'NOT A STANDARD STRING
        tbutUploadClientImage.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtUploadPhoto)
        'NOT A STANDARD STRING
        tbutCameraDisplaySettings.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtCameraDisplaySettings)
        'NOT A STANDARD STRING
        tbutCameraUpdateSettings.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtCameraUpdateSettings)
        'DryGas
        'NOT A STANDARD STRING
        DryGasToolStripMenuItem.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtDryGasToolStrip)
        'NOT A STANDARD STRING
        tbutDetectDryGas.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtDryGasDetect)
        'NOT A STANDARD STRING
        tbutPurgeSystem.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtPurgeSystem)
        'NOT A STANDARD STRING
        tbutSelectClient.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtSelectClient)
        'NOT A STANDARD STRING
        tbutEventlog.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtEventlog)
        'NOT A STANDARD STRING
        tbutOpenEventlog.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtOpenEventlog)
        'NOT A STANDARD STRING
        tbutDownloadEventlog.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtDownloadEventlog)
        'NOT A STANDARD STRING
        tbutNoCommSwapDeinstall.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtManualCalDeInstall)
        'NOT A STANDARD STRING
        tbutUploadOption.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtUploadOptionFile)
        'NOT A STANDARD STRING
        tbutDownloadOptions.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtDownloadOptionFile)
        'NOT A STANDARD STRING
        tbutSolution.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtSolutionOptionCalc)
        'NOT A STANDARD STRING
        tbutTraining.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtTrainingOption)
        'NOT A STANDARD STRING
        tbutCableTest.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtCableTest)
        'NOT A STANDARD STRING
        tbutCommandWindow.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtCommandWindow)
        ' Like tbutNoCommSwapDeinstall above, this item is enabled only when the matching security
        ' token is held.
        tbutL250.Enabled = m_oClientData.HasToken(PlusDomain.SecTokID.eServiceL250)
    End Sub

    Private Function GetRelayValue() As String
        Dim sRelay As String
        ' Control.Visible reports effective visibility and is False while the form itself is
        ' hidden. Called before the form is shown, this reads txtRelay even when cboRelay is the
        ' intended input.
        If cboRelay.Visible Then
            sRelay = cboRelay.Text
        Else
            sRelay = txtRelay.Text
        End If
        Return sRelay
    End Function

    ''' <summary>
    ''' The value goes to whichever relay control is visible, following the same rule as
    ''' GetRelayValue.
    ''' </summary>
    Private Sub SetRelayValue(ByVal sRelaySerial As String)
        If cboRelay.Visible Then
            cboRelay.Text = sRelaySerial
        Else
            txtRelay.Text = sRelaySerial
        End If
    End Sub

    ''' <summary>
    ''' Nothing changes when the jurisdiction does not use relays, and both controls keep their
    ''' designer state. Otherwise only one of txtRelay and cboRelay is left visible, which
    ''' GetRelayValue and SetRelayValue depend on.
    ''' </summary>
    Private Sub SetupRelayDisplay()
        If m_oClientData.GetJurDO.UseRelays Then
            Dim sRelaySerial As String = GetVehicleRelay(m_iVehicleID)
            If Not String.IsNullOrWhiteSpace(sRelaySerial) Then
                txtRelay.Text = sRelaySerial
                txtRelay.Visible = True
                cboRelay.Visible = False
                lblRelay.Visible = True
            Else
                ' An R250 or R500 without a stored relay gets an empty text box instead of the
                ' relay list.
                If m_oInterlock.DeviceType <> eDeviceType.R250 AndAlso m_oInterlock.DeviceType <> eDeviceType.R500 Then
                    LoadRelayList()
                    lblRelay.Visible = True
                    txtRelay.Visible = False
                    cboRelay.Visible = True
                Else
                    txtRelay.Text = ""
                    txtRelay.Visible = True
                    cboRelay.Visible = False
                    'We don't want to offer a relay list if
                    'an R250 was used without a relay
                    lblRelay.Visible = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Saves each calibration result the device reports, filled as QSService does it.
    ''' </summary>
    Private Sub m_oInterlock_CalibrateResult(ByVal sender As Object, ByVal ea As Device.CalibrateResultArgs) Handles m_oInterlock.CalibrateResult
        Dim oCalibration As New PlusDataTransfer.cCalibrationDR
        oCalibration.VehicleID = m_oInterlock.VehicleID
        oCalibration.LocationID = m_oClientData.SettingsGeneral.LocationID
        oCalibration.CalibrationTypeID = ea.iTestType
        oCalibration.Base = m_oInterlock.Baseline
        oCalibration.Rise = m_oInterlock.Rise
        oCalibration.Result = ea.dBrValue * 1000 'must be in milli BR for the web service
        oCalibration.Serial = m_oInterlock.HandsetSerialNumber
        oCalibration.CalibrationDT = DateTime.Now
        oCalibration.SolutionValue = ea.dSolutionValue * 1000
        oCalibration.Temperature = ea.dTestTemp
        oCalibration.GainFC = ea.GainFC
        oCalibration.IsPass = ea.IsPass
        oCalibration.SolutionID = m_oClientData.SettingsGeneral.SolutionID
        SaveCalibrationInfo(oCalibration)
    End Sub

    Private Sub SaveCalibrationInfo(ByVal oCalibrationDR As PlusDataTransfer.cCalibrationDR)
        ' The calibration is wrapped in a business object only to run ValidateCalibration. The
        ' data record itself is what gets saved.
        Dim oCalibration As PlusBusi.cCalibration = PlusBusi.cPlusBusiBase.Create(Of PlusBusi.cCalibration)(m_oClientData.GetJurInfo, Nothing)
        oCalibration.SetCalibrationDR(oCalibrationDR)
        Dim sValidationErrorCollection As String
        Dim aValidationErrors As List(Of cValidationError)
        Dim sUnusedColIDs As New List(Of String)
        aValidationErrors = oCalibration.ValidateCalibration(sUnusedColIDs)
        If aValidationErrors.Count > 0 Then
            sValidationErrorCollection = cValidationError.ToStringCollection(aValidationErrors, vbCrLf)
            ' If errors exist but format to blank text, the method returns with no message and
            ' nothing saved, because the Else branch is skipped.
            If Not String.IsNullOrWhiteSpace(sValidationErrorCollection) Then
                MsgBox(sValidationErrorCollection, vbExclamation, m_oClientData.LangResource.GetTextC(ResTextClient.rtError))
                Return
            End If
        Else
            DebugPrint(m_oClientData.LangResource.GetTextC(ResTextClient.rtProcessingCalibrationForDevice) & oCalibrationDR.Serial & m_oClientData.LangResource.GetTextC(ResTextClient.rtWithCalibrationTypeID) & oCalibrationDR.CalibrationTypeID)
            ' The calibration is queued through the manifest as eServiceCalibration only when
            ' validation reports no errors.
            m_oClientData.GetManifestWork.SaveManifestObject(ManifestItemType.eServiceCalibration, oCalibrationDR, Nothing)
        End If
    End Sub

    Private Sub SaveDeviceFailure(ByVal oDeviceFailureDR As PlusBusi.cDeviceFailureDR)
        Dim oDeviceFailure As PlusBusi.cDeviceFailure = PlusBusi.cPlusBusiBase.Create(Of PlusBusi.cDeviceFailure)(m_oClientData.GetJurInfo, Nothing)
        oDeviceFailure.SetDeviceFailureDR(oDeviceFailureDR)
        Dim aValidationErrors As List(Of cValidationError)
        Dim sUnusedColIDs As New List(Of String)
        aValidationErrors = oDeviceFailure.ValidateDeviceFailure(sUnusedColIDs)
        ' Validation errors are shown to the user and the failure is not queued.
        If aValidationErrors.Count > 0 Then
            'NOT A STANDARD STRING
            MsgBox(cValidationError.ToStringCollection(aValidationErrors, vbCrLf), MsgBoxStyle.Exclamation, m_oClientData.LangResource.GetTextC(ResTextClient.rtError))
            Return
        End If
        DebugPrint(m_oClientData.LangResource.GetTextC(ResTextClient.rtSavingFailureLog) & oDeviceFailureDR.SerialNumber & " - " & oDeviceFailureDR.Message)
        ' The failure is queued through the manifest as eDeviceFailure.
        m_oClientData.GetManifestWork.SaveManifestObject(ManifestItemType.eDeviceFailure, oDeviceFailureDR, Nothing)
    End Sub

End Class
