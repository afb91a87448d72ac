' Handles the debug console's side of an interlock device session. It reacts to events raised by
' m_oInterlock and to toolbar clicks, and it localizes the form's captions. The option buttons
' move device, client and, for UnifyIII and UnifyIV units, relay options between the device and
' either an options dialog or the m_oDeviceSettings and m_oClientOption fields. The progress
' events all write into the shared lblLogCount label, while status messages are marshalled onto
' the UI thread and passed to PrintDeviceMsg. Calibration results, device failures and changed
' client options are each wrapped in a business object, validated and saved through the manifest
' work. Client lookup and the program end and suspend warnings rely on the vehicle snapshot that
' UpdateVehicleSnapshot refreshes into m_oVehicleSnapshot.
Imports BRIDEVEL_DeviceCommon
Imports PlusBusi
Imports PlusClientData.cClientData
Imports PlusCommon
Imports PlusDataTransfer
Imports PlusDeviceHandler
Imports PlusDomain
Imports PlusResource

Partial Public Class fDebug
    Inherits Form

    Private Sub tbutDownloadOptions_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tbutDownloadOptions.Click
        ' HMU2 units take a different path: their options come back as a flat sorted name/value
        ' set shown in a grid. Every other device type gets the typed option records and the
        ' editable options dialog.
        If m_oInterlock.DeviceType <> eDeviceType.HMU2 Then
            ' The device and client option records are downloaded first, because the relay
            ' download below fills the same two objects.
            Dim oDeviceOptionDR As cDeviceOptionDR = m_oInterlock.DownloadDeviceOptions()
            Dim oClientOptionDR As cClientOptionDR = m_oInterlock.DownloadClientOptions()
            '05/08/17 Requirement 105080 need to download Relay Options too
            If (m_oInterlock.DeviceType = eDeviceType.UnifyIII) Or (m_oInterlock.DeviceType = eDeviceType.UnifyIV) Then
                ' Relay options are merged into the already-downloaded device and client records
                ' rather than returned separately, so the options dialog sees a single combined
                ' set.
                m_oInterlock.DownloadRelayOptions(oDeviceOptionDR, oClientOptionDR)
            End If

            Dim oOptionForm As New fOptions(m_oClientData)
            oOptionForm.DeviceOptions = oDeviceOptionDR
            oOptionForm.ClientOptions = oClientOptionDR
            oOptionForm.SetDeviceObject(m_oInterlock)
            ' The dialog opens for every user, but it only allows edits when the user holds the
            ' SetOption security token.
            oOptionForm.AllowEdit = m_oClientData.HasToken(SecTokID.SetOption)
            oOptionForm.ShowDialog(Me)
        Else
            ' SortedDictionary enumerates in key order, so the grid lists the options
            ' alphabetically by name.
            Dim options As SortedDictionary(Of String, Object) = m_oInterlock.GetDeviceOptions()
            Dim optionBindingSource As New BindingSource
            For Each opt As KeyValuePair(Of String, Object) In options
                ' Each KeyValuePair is added as a whole, so the grid binds to the pair's Key and
                ' Value properties.
                optionBindingSource.Add(opt)
            Next
            Dim fdgv As New fDataGridView(m_fMainForm)
            fdgv.dgvOptions = optionBindingSource
            fdgv.ShowDialog()
        End If
    End Sub

    Private Sub tbutUploadOption_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tbutUploadOption.Click
        ' Without a connection the click does nothing and shows no message.
        If m_bConnected Then
            Dim iClientID As Long

            'GET CLIENT ID-----------------------------------------------
            iClientID = GetClientIDbySerial(m_oInterlock.HandsetSerialNumber)
            ' A client ID of 0 means GetClientIDbySerial found no snapshot for the handset serial,
            ' or the serial was blank.
            If iClientID = 0 Then
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.NoClientAssignedToVehicle))
                Exit Sub
            ElseIf iClientID <= 10000000000L Then
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.AppointmentNotScheduledForDevice))
                Exit Sub
            End If

            'construct the option file in the directory
            Dim sHWOptionFile As String = GetOptionFilePath(iClientID, m_iVehicleID)
            ' An empty path stops the upload. Otherwise the options that are sent come from
            ' m_oDeviceSettings and m_oClientOption, not from reading this path.
            If sHWOptionFile = "" Then
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.NoOptionsForTheClient))
                Exit Sub
            Else
                'construct the option object
                If Not m_oInterlock.UploadDeviceOptions(Me.m_oDeviceSettings) Then
                    MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.ErrorUploadingOption))
                    Exit Sub
                End If
                If Not m_oInterlock.UploadClientOptions(Me.m_oClientOption) Then
                    MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.ErrorUploadingOption))
                    Exit Sub
                End If
                '05/08/17 Upload Relay Options for update installations
                If (m_oInterlock.DeviceType = eDeviceType.UnifyIII) Or (m_oInterlock.DeviceType = eDeviceType.UnifyIV) Then
                    Dim sHandSetFirmware As String = ""
                    ' The firmware string passed here starts out empty. The success message below
                    ' is reached only when every applicable stage has returned True.
                    If Not m_oInterlock.UploadRelayOptions(m_oDeviceSettings, m_oClientOption, sHandSetFirmware) Then
                        MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.ErrorUploadingOption))
                        Exit Sub
                    End If
                End If
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.OptionSuccessfullyUploaded))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Moves the caret to the end of the device message box and scrolls to it, so the newest device
    ''' output stays in view.
    ''' </summary>
    Private Sub m_oInterlock_Peak() Handles m_oInterlock.Peak
        ' Any exception is swallowed, so a display problem never propagates back into the device
        ' event that raised Peak.
        Try
            txtDeviceMessage.Focus()
            txtDeviceMessage.SelectionStart = txtDeviceMessage.TextLength + 1     ' place cursor at end of stream of characters
            txtDeviceMessage.SelectionLength = 0
            txtDeviceMessage.ScrollToCaret()
            ' DoEvents lets the scroll repaint while the device work keeps the UI thread busy.
            Application.DoEvents()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub m_oInterlock_CalibrateBlow() Handles m_oInterlock.CalibrateBlow
        Try
            ' Failures are logged rather than rethrown, so a save error does not break the
            ' calibration flow that raised the event.
            m_oClientData.SettingsGeneral.SaveSolutionBlows()
        Catch ex As Exception
            m_oClientData.LogException(ex, False)
        End Try

    End Sub

    Private Sub m_oInterlock_CountDownTime(ByVal sender As Object, ByVal ea As Device.CountDownTimeArgs) Handles m_oInterlock.CountDownTime
        ' Only a positive count shows the countdown. Zero or a negative value hides both labels,
        ' although the count is still written into lblCountDown's text.
        If ea.iCount > 0 Then
            lblCountDown.Visible = True
        Else
            lblCountDown.Visible = False
        End If
        ' The caption label follows the countdown label, so the two always appear and disappear
        ' together.
        lblTimeTillBlow.Visible = lblCountDown.Visible
        lblCountDown.Text = ea.iCount
        Application.DoEvents()
    End Sub

    Private Sub m_oInterlock_PhotoLogCount(ByVal sender As Object, ByVal ea As Device.PhotoLogArgs) Handles m_oInterlock.PhotoLogCount
        ' For the photo log, only -1 clears the label. A count of 0 is still shown, for example as
        ' the localized prefix followed by 0.
        If ea.iImage = -1 Then
            lblLogCount.Text = ""
        Else
            lblLogCount.Text = m_oClientData.LangResource.GetTextC(ResTextClient.PhotoLogCount) & ea.iImage
        End If
        Application.DoEvents()
    End Sub

    Private Sub m_oInterlock_EventLogCount(ByVal sender As Object, ByVal ea As Device.EventLogArgs) Handles m_oInterlock.EventLogCount
        ' Unlike the photo log, any event count of zero or less clears the label.
        If ea.iEvent <= 0 Then
            lblLogCount.Text = ""
        Else
            lblLogCount.Text = m_oClientData.LangResource.GetTextC(ResTextClient.EventLogCount) & ea.iEvent
        End If
        Application.DoEvents()
    End Sub

    Private Sub m_oInterlock_OptionsUploadCount(ByVal sender As Object, ByVal ea As Device.OptionsUploadArgs) Handles m_oInterlock.OptionsUploadCount
        ' A value of -1 clears the shared label. Any other value is shown between the localized
        ' prefix and suffix; 45, for example, produces the progress text, then 45, then the
        ' percent-complete text.
        If ea.iPercentComplete = -1 Then
            lblLogCount.Text = ""
        Else
            lblLogCount.Text = m_oClientData.LangResource.GetTextC(ResTextClient.OptionUploadProgress) & ea.iPercentComplete & m_oClientData.LangResource.GetTextC(ResTextClient.PercComplete)
        End If
        Application.DoEvents()
    End Sub

    Private Sub m_oInterlock_OptionsDownloadCount(ByVal sender As Object, ByVal ea As Device.OptionsDownloadArgs) Handles m_oInterlock.OptionsDownloadCount
        ' The same -1 rule as the upload handler applies. The download, firmware and info progress
        ' handlers all write to lblLogCount, so whichever event fires last determines the text
        ' shown.
        If ea.iPercentComplete = -1 Then
            lblLogCount.Text = ""
        Else
            lblLogCount.Text = m_oClientData.LangResource.GetTextC(ResTextClient.DownloadOptionsProgress) & ea.iPercentComplete & m_oClientData.LangResource.GetTextC(ResTextClient.PercComplete)
        End If
        Application.DoEvents()
    End Sub

    Private Sub m_oInterlock_FirmwareUpdateCount(ByVal sender As Object, ByVal ea As Device.FirmwareUpdateArgs) Handles m_oInterlock.FirmwareUpdateCount
        If ea.iPercentComplete = -1 Then
            lblLogCount.Text = ""
        Else
            lblLogCount.Text = m_oClientData.LangResource.GetTextC(ResTextClient.FirmwareUpdateProgress) & ea.iPercentComplete & m_oClientData.LangResource.GetTextC(ResTextClient.PercComplete)
        End If
        ' DoEvents repaints the label between progress events, which arrive while a long transfer
        ' is running.
        Application.DoEvents()
    End Sub

    Private Sub m_oInterlock_InfoDownloadCount(ByVal sender As Object, ByVal ea As Device.InfoDownloadArgs) Handles m_oInterlock.InfoDownloadCount
        If ea.iPercentComplete = -1 Then
            lblLogCount.Text = ""
        Else
            lblLogCount.Text = m_oClientData.LangResource.GetTextC(ResTextClient.TransferDeviceInfoProgress) & ea.iPercentComplete & m_oClientData.LangResource.GetTextC(ResTextClient.PercComplete)
        End If
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Wraps a plain string in event args so both paths share one handler.
    ''' </summary>
    Private Sub InterlockStatus(ByVal sMessage As String)
        Dim args As New PlusDeviceHandler.Device.StatusMessageEventArgs
        args.sMessage = sMessage
        ' Me is passed as the sender. The event handler never reads its sender, so locally
        ' generated and device-raised messages behave the same way.
        Call InterlockStatus(Me, args)
    End Sub

    Private Sub InterlockStatus(ByVal sender As Object, ByVal ea As PlusDeviceHandler.Device.StatusMessageEventArgs) Handles m_oInterlock.StatusMessage

        ' The event args and the form are copied into locals that the lambda captures, and
        ' PrintDeviceMsg runs later against these copies.
        Dim rr = ea
        Dim rs = Me

        Dim act As New Action(Sub()
                                  rs.PrintDeviceMsg(rr.sMessage)
                              End Sub)
        ' Off the UI thread, BeginInvoke queues the print without blocking the device thread that
        ' raised the event. On the UI thread, Invoke runs the print immediately.
        If Me.InvokeRequired Then
            'debug 5898: must be Begininvoke because this sub can be invoked on several system threads
            Me.BeginInvoke(act)
        Else
            Me.Invoke(act)
        End If

        ' Pumping messages here lets a print queued by BeginInvoke run and paint promptly.
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Only the most recent swapout is kept; a later ForceSwapout event replaces an earlier one in
    ''' m_SwapOutArgs.
    ''' </summary>
    Private Sub m_oInterlock_ForceSwapout(ByVal sender As Object, ByVal ea As PlusDeviceHandler.Device.ForceSwapoutArgs) Handles m_oInterlock.ForceSwapout
        ' save the swapout instructions so we can do it after we've closed the connection
        m_SwapOutArgs = ea
    End Sub

    Private Sub m_oInterlock_DeviceFailure(ByVal sender As System.Object, ByVal ea As PlusDeviceHandler.Device.DeviceFailureArgs) Handles m_oInterlock.DeviceFailure
        'current known failure messages:
        '1) UpdateInfo failure: ShipToPartner, DealerID, 
        '2)RestrictedDriveEnd
        '3)WarmupEnd
        '4) fail to reset device options after interlock and after option update needing to rest device options after leaving options active mode

        Try
            Dim oDeviceFailureDR As New PlusBusi.cDeviceFailureDR
            With oDeviceFailureDR
                .DeviceFailureID = 0
                ' Without a current service item, the failure is recorded with AppointmentID 0.
                If (Not (m_oInvServiceItem Is Nothing)) Then
                    .AppointmentID = m_oInvServiceItem.AppointmentID
                Else
                    .AppointmentID = 0
                End If
                .SerialNumber = m_sSerialNumber
                ' The detail is appended only when it has visible text. For example, message
                ' WarmupEnd with detail "timeout" becomes "WarmupEnd: timeout", while a blank
                ' detail leaves just "WarmupEnd".
                .Message = ea.message & If(String.IsNullOrWhiteSpace(ea.detail), "", ": " & ea.detail)
                ' The timestamp is local time at the moment the event is handled, not a time
                ' reported by the device.
                .DeviceFailureDT = Date.Now
                .LocationID = m_oClientData.SettingsGeneral.LocationID
            End With
            ' Any exception while building or saving is logged and not rethrown, so failure logging
            ' never interrupts the device session.
            SaveDeviceFailure(oDeviceFailureDR)
        Catch Exs As Exception
            m_oClientData.LogException(Exs, False)
        End Try
    End Sub

    Private Sub m_oInterlock_LogDownload(ByVal sender As Object, ByVal ea As Device.LogDownloadArgs) Handles m_oInterlock.LogDownload
        DebugPrint("Service form caught log download for " & ea.sFile)

        'finalize the downloaded file by changing the .evt extension to the _locationid
        Try
            ' VB Replace changes every ".evt" in the path. For example, C:\logs\A123.evt with
            ' LocationID 12 becomes C:\logs\A123_12.evt. A path without ".evt" is left unchanged,
            ' so the old and new names are the same.
            Dim sNewFileName As String = Replace(ea.sFile, ".evt", "_" & CStr(m_oClientData.SettingsGeneral.LocationID) & ".evt")
            PlusCommon.FileUtil.FileReplace(ea.sFile, sNewFileName, True)

            'b. Reassign the new filename for validating against the .PDF report
            m_sEventLogPath = sNewFileName

            'also, check whether getting a event log file automatically
            If (ea.lastImage IsNot Nothing) AndAlso (ea.bShowLastImage = True) Then
                ' The last captured image is shown modally, but only when the args carry an image
                ' and also ask for it to be shown.
                Dim oPictureDisplay As fPictureDisplay = New fPictureDisplay(ea.lastImage)
                oPictureDisplay.ShowDialog()
            End If

        Catch ex As Exception
            DebugPrint("Log download exception " & ex.Message)
            m_oClientData.LogException(ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the client's required fields validate. Otherwise it lists the errors,
    ''' opens the client editor, and returns whatever the editor reports in Updated.
    ''' </summary>
    Private Function CheckClientServiceRequired(ByVal iClientID As Long) As Boolean
        Dim bResult As Boolean

        Dim aFieldList As New List(Of String)
        ' DLNum, CountyID and DLStatusTypeID are checked for every client type.
        aFieldList.Add("DLNum")
        aFieldList.Add("CountyID")
        aFieldList.Add("DLStatusTypeID")
        ' For court-ordered clients the list becomes DLNum, CountyID, DLStatusTypeID, DLState,
        ' DLNumReq and UnifiedOptionID. The Contains guards keep DLNum from being added twice.
        If m_iClientTypeID = PlusDomain.ClientTypeID.CourtOrdered Then
            If Not aFieldList.Contains("DLState") Then aFieldList.Add("DLState")
            If Not aFieldList.Contains("DLNum") Then aFieldList.Add("DLNum")
            If Not aFieldList.Contains("DLNumReq") Then aFieldList.Add("DLNumReq")
        End If
        'added 29 May 2014 for Client Option
        aFieldList.Add("UnifiedOptionID")
        Dim oClient As cClient = m_oClientData.GetClientLocal(iClientID, m_iClientLocationID)
        ' The required-field definitions are loaded before ValidateClient runs against the field
        ' list.
        oClient.LoadRequiredServiceClientFields()
        Dim aValidationErrors As List(Of cValidationError) = oClient.ValidateClient(aFieldList)
        If aValidationErrors.Count = 0 Then
            'no further need for any more client service required checking
            bResult = True
        Else
            MsgBox(cValidationError.ToStringCollection(aValidationErrors), MsgBoxStyle.Exclamation, m_oClientData.LangResource.GetTextC(ResTextClient.ClientDataMissing))
            Dim oClientEdit As New fClientEdit(m_fMainForm, m_oClientData, m_iClientLocationID, iClientID)
            oClientEdit.ShowDialog(Me)
            ' Closing the editor without changes yields the editor's Updated value, which lets the
            ' caller tell whether the missing data was supplied.
            bResult = oClientEdit.Updated
        End If

        Return bResult
    End Function

    Private Function VerifyClientPhone() As Boolean
        Dim oVerifyPhone As New fVerifyPhone(m_fMainForm, m_oClientData, m_sHomePhone)
        oVerifyPhone.ShowDialog(Me)

        ' Check-in is attempted only after the phone is confirmed. A failed check-in is logged,
        ' but the method still returns True.
        If oVerifyPhone.Correct Then
            'also, check this client in to the remaining appts for the day
            Try
                m_oClientData.CheckInToClientAppointment(ClientID)
            Catch Ex As Exception
                m_oClientData.LogException(Ex, True)
            End Try
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Sets every caption from the language resource, so the form shows the user's language. It
    ''' also enables the L250 switch only for users holding the SwitchToL250 token.
    ''' </summary>
    Private Sub SetupDisplay()
        Me.Text = m_oClientData.LangResource.GetTextC(ResTextClient.TestConsole)
        lblTimeTillBlow.Text = m_oClientData.LangResource.GetTextC(ResTextClient.TimeTillBlowColon)

        lblCountDown.Text = m_oClientData.LangResource.GetTextC(ResTextClient.CountDown)
        lblCurrentBlowsLabel.Text = m_oClientData.LangResource.GetTextC(ResTextClient.CurrentTotal)

        'fConnected form
        butConnect.Text = m_oClientData.LangResource.GetTextC(ResTextClient.Connect)

        'FrameDevice
        grpDeviceMsg.Text = m_oClientData.LangResource.GetTextC(ResTextClient.DeviceMessages)
        tbutDebug.Text = m_oClientData.LangResource.GetTextC(ResTextClient.Debug) ' "&Debug"
        tbutUploadOption.Text = m_oClientData.LangResource.GetTextC(ResTextClient.UploadOption)
        tbutOption.Text = m_oClientData.LangResource.GetTextC(ResTextClient.Options) ' "&PDF Options"

        'menu: "debug" renamed Diagnostic
        DiagnosticToolStripMenuItem.Text = m_oClientData.LangResource.GetTextC(ResTextClient.Diagnostic)

        FC250ToolStripMenuItem.Text = m_oClientData.LangResource.GetTextC(ResTextClient.FC250)
        OptionSimulatorToolStripMenuItem.Text = m_oClientData.LangResource.GetTextC(ResTextClient.OptionSimulator)
        RebuildEventlogToolStripMenuItem.Text = m_oClientData.LangResource.GetTextC(ResTextClient.RebuildEventlog)
        EnableDLLDebuggingToolStripMenuItem.Text = m_oClientData.LangResource.GetTextC(ResTextClient.EnableDLLDebugging)
        SwitchEngineRunTypeToolStripMenuItem.Text = m_oClientData.LangResource.GetTextC(ResTextClient.SwitchEngineRunType)
        ResetRecallFlagToolStripMenuItem.Text = m_oClientData.LangResource.GetTextC(ResTextClient.ResetRecallFlag)
        SetClientIDInDeviceToolStripMenuItem.Text = m_oClientData.LangResource.GetTextC(ResTextClient.SetClientIDInDevice)
        tbutDebugCalibration.Text = m_oClientData.LangResource.GetTextC(ResTextClient.DebugCalibration)
        tsmiDebugCalibration_Calibrate.Text = m_oClientData.LangResource.GetTextC(ResTextClient.Calibrate)
        tsmiDebugCalibration_UpdateBottle.Text = m_oClientData.LangResource.GetTextC(ResTextClient.UpdateBottle)
        PrintVerboseCalibrationStateToolStripMenuItem.Text = m_oClientData.LangResource.GetTextC(ResTextClient.PrintVerboseCalibrationStateViaLogAll)

        tbutDebugSelfTest.Text = m_oClientData.LangResource.GetTextC(ResTextClient.RunSelftest)
        tbutDebugIgnitionRelay.Text = m_oClientData.LangResource.GetTextC(ResTextClient.TurnIgnitionRelayOnOff)
        tbutDebugHornRelay.Text = m_oClientData.LangResource.GetTextC(ResTextClient.TurnHornRelayOnOff)
        LightsRelayToolStripMenuItem.Text = m_oClientData.LangResource.GetTextC(ResTextClient.TurnLightsRelayOnOff)
        tbutDebugIgnitionSwitch.Text = m_oClientData.LangResource.GetTextC(ResTextClient.ReadIgnitionSwitch)
        tbutDebugTachometer.Text = m_oClientData.LangResource.GetTextC(ResTextClient.ReadTachometer)
        tbutDebugAlternator.Text = m_oClientData.LangResource.GetTextC(ResTextClient.ReadAlternator)
        tbutDebugCarBattery.Text = m_oClientData.LangResource.GetTextC(ResTextClient.ReadCarBattery)
        tbutDebugOverrideSwitch.Text = m_oClientData.LangResource.GetTextC(ResTextClient.ReadOverrideSwitch)
        tbutDebugDisplay.Text = m_oClientData.LangResource.GetTextC(ResTextClient.FlushDisplay)
        tbutDebugSpeaker.Text = m_oClientData.LangResource.GetTextC(ResTextClient.FlushSpeaker)
        tbutDebugPump.Text = m_oClientData.LangResource.GetTextC(ResTextClient.FlushPump)
        tbutDebugBackupBattery.Text = m_oClientData.LangResource.GetTextC(ResTextClient.TestBackupBattery)
        tbutDebugFlow.Text = m_oClientData.LangResource.GetTextC(ResTextClient.TestFlow)
        tbutChangeIgnitionSwitchMode.Text = m_oClientData.LangResource.GetTextC(ResTextClient.ChangeIgnitionSwitchMode)
        tbutChangeAlternatorSwitchMode.Text = m_oClientData.LangResource.GetTextC(ResTextClient.ChangeAlternatorSwitchMode)

        SpecialToolStripMenuItem.Text = m_oClientData.LangResource.GetTextC(ResTextClient.Special)
        SpecialAutoModesToolStripMenuItem.Text = m_oClientData.LangResource.GetTextC(ResTextClient.AutoModes)
        tbutUnOverride.Text = m_oClientData.LangResource.GetTextC(ResTextClient.SetUnpowUOR)
        tbutDDPService.Text = m_oClientData.LangResource.GetTextC(ResTextClient.ServiceModeSetDDP)
        tbutFix710.Text = m_oClientData.LangResource.GetTextC(ResTextClient.Fix710)
        tbutWarmupTimes.Text = m_oClientData.LangResource.GetTextC(ResTextClient.WarmupTimes)
        tbutRestrictedDriveTimes.Text = m_oClientData.LangResource.GetTextC(ResTextClient.RestrictedDriveTimes)

        UploadDefaultOptionFileToolStripMenuItem.Text = m_oClientData.LangResource.GetTextC(ResTextClient.UploadDefaultOptionFile)
        ForceHandsetFirmwareUpdateToolStripMenuItem.Text = m_oClientData.LangResource.GetTextC(ResTextClient.ForceHandsetFirmwareUpdate)
        ForceRelayFirmwareUpdateToolStripMenuItem.Text = m_oClientData.LangResource.GetTextC(ResTextClient.ForceRelayFirmwareUpdate)
        ForceCameraFirmwareUpdateToolStripMenuItem.Text = m_oClientData.LangResource.GetTextC(ResTextClient.ForceCameraFirmwareUpdate)

        tbutCheckIgnitionHookup.Text = m_oClientData.LangResource.GetTextC(ResTextClient.CheckIgnitionHookup)
        tbutUpdateFirmware.Text = m_oClientData.LangResource.GetTextC(ResTextClient.UpdateFirmware)
        SyncDeviceClockToolStripMenuItem.Text = m_oClientData.LangResource.GetTextC(ResTextClient.SyncDevice) '"Sync device clock"
        UnitInformationToolStripMenuItem.Text = m_oClientData.LangResource.GetTextC(ResTextClient.UnitInformation)
        tbutVersion.Text = m_oClientData.LangResource.GetTextC(ResTextClient.Version)
        tbutTime.Text = m_oClientData.LangResource.GetTextC(ResTextClient.Time)
        tbutSerialNumber.Text = m_oClientData.LangResource.GetTextC(ResTextClient.SerialNumber)
        tbutServiceProvider.Text = m_oClientData.LangResource.GetTextC(ResTextClient.ServiceProvider)
        tbutClientInformation.Text = m_oClientData.LangResource.GetTextC(ResTextClient.ClientInformation)
        tbutCleanDevice.Text = m_oClientData.LangResource.GetTextC(ResTextClient.CleanDevice)
        tbutDownloadDates.Text = m_oClientData.LangResource.GetTextC(ResTextClient.DownloadDatesAppStore)
        tbutEnterSleepMode.Text = m_oClientData.LangResource.GetTextC(ResTextClient.EnterSleepMode)

        'Camera Diagnostic
        CameraDiagnosticsToolStripMenuItem.Text = m_oClientData.LangResource.GetTextC(ResTextClient.CameraDiagnostics) '"Camera Diagnostics"
        tbutDetectCamera.Text = m_oClientData.LangResource.GetTextC(ResTextClient.DetectCamera) '"Detect Camera"
        tbutCameraLEDTest.Text = m_oClientData.LangResource.GetTextC(ResTextClient.CameraLEDTest)
        tbutCameraSelfTest.Text = m_oClientData.LangResource.GetTextC(ResTextClient.CameraSelfTest) '"Camera Self-Test"
        tbutCaptureClientImage.Text = m_oClientData.LangResource.GetTextC(ResTextClient.CaptureClientImage) '"Capture Client Image"
        tbutUploadClientImage.Text = m_oClientData.LangResource.GetTextC(ResTextClient.UploadClientImage)
        tbutCameraDisplaySettings.Text = m_oClientData.LangResource.GetTextC(ResTextClient.DisplayCameraSettings) '"Display Camera Settings"
        tbutCameraUpdateSettings.Text = m_oClientData.LangResource.GetTextC(ResTextClient.UpdateCameraSettings) '"Update Camera Settings"

        'DryGas
        DryGasToolStripMenuItem.Text = m_oClientData.LangResource.GetTextC(ResTextClient.DryGas) '"Dry Gas"
        tbutDetectDryGas.Text = m_oClientData.LangResource.GetTextC(ResTextClient.DetectDryGas)  '"Detect Dry-Gas System"
        tbutPurgeSystem.Text = m_oClientData.LangResource.GetTextC(ResTextClient.PurgeSystem)  '"Purge System"

        'Eventlog
        tbutEventlog.Text = m_oClientData.LangResource.GetTextC(ResTextClient.Eventlog)
        tbutOpenEventlog.Text = m_oClientData.LangResource.GetTextC(ResTextClient.OpenEventlog)  '"Open Eventlog"
        tbutDownloadEventlog.Text = m_oClientData.LangResource.GetTextC(ResTextClient.DownloadEventlog)

        'Options
        tbutUploadOption.Text = m_oClientData.LangResource.GetTextC(ResTextClient.UploadOptions)  '"Upload Options"
        tbutDownloadOptions.Text = m_oClientData.LangResource.GetTextC(ResTextClient.DLOptions) '"Download Options"

        tbutCableTest.Text = m_oClientData.LangResource.GetTextC(ResTextClient.TestContinuity) 'added 27 Jan 2014
        tbutCommandWindow.Text = m_oClientData.LangResource.GetTextC(ResTextClient.CommandWindow)
        ' The L250 button's enabled state is the only permission applied here; every other line
        ' only sets caption text.
        tbutL250.Enabled = m_oClientData.HasToken(SecTokID.SwitchToL250)
    End Sub

    ''' <summary>
    ''' Saves each calibration result the device reports, filled as QSService does it.
    ''' </summary>
    Private Sub m_oInterlock_CalibrateResult(ByVal sender As Object, ByVal ea As Device.CalibrateResultArgs) Handles m_oInterlock.CalibrateResult
        ' Builds a calibration record from the event args together with the device's current
        ' Baseline, Rise, VehicleID and serial number, read at the moment the event is handled.
        Dim oCalibration As New cCalibrationDR
        oCalibration.VehicleID = m_oInterlock.VehicleID
        oCalibration.LocationID = m_oClientData.SettingsGeneral.LocationID
        oCalibration.CalibrationTypeID = ea.iTestType
        oCalibration.Base = m_oInterlock.Baseline
        oCalibration.Rise = m_oInterlock.Rise
        ' For example, a dBrValue of 0.082 is stored as 82.
        oCalibration.Result = ea.dBrValue * 1000 'must be in milli BR for the web service
        oCalibration.Serial = m_oInterlock.HandsetSerialNumber
        oCalibration.CalibrationDT = DateTime.Now
        ' The solution value uses the same scaling, so 0.080 becomes 80.
        oCalibration.SolutionValue = ea.dSolutionValue * 1000
        oCalibration.Temperature = ea.dTestTemp
        oCalibration.GainFC = ea.GainFC
        oCalibration.IsPass = ea.IsPass
        oCalibration.SolutionID = m_oClientData.SettingsGeneral.SolutionID
        SaveCalibrationInfo(oCalibration)
    End Sub

    Private Sub SaveCalibrationInfo(ByVal oCalibrationDR As cCalibrationDR)

        ' Validation goes through a business object created for the current jurisdiction; the
        ' record itself is what gets saved.
        Dim oCalibration As cCalibration = cPlusBusiBase.Create(Of cCalibration)(m_oClientData.GetJurInfo())

        oCalibration.SetCalibrationDR(oCalibrationDR)
        Dim asValidateField As New List(Of String)

        ' An empty field list is passed to ValidateCalibration.
        Dim alCalibrationValidationErrors As List(Of cValidationError) = oCalibration.ValidateCalibration(asValidateField)
        If alCalibrationValidationErrors.Count > 0 Then
            Dim sAllErrorDescriptions As String = cValidationError.ToStringCollection(alCalibrationValidationErrors)
            ' On validation errors nothing is saved. A message appears only if the combined error
            ' text is not blank, but the method exits either way.
            If Not String.IsNullOrWhiteSpace(sAllErrorDescriptions) Then MsgBox(sAllErrorDescriptions, MsgBoxStyle.Exclamation, m_oClientData.LangResource.GetTextC(ResTextClient.CouldNotSaveCalibration))
            Exit Sub
        Else
            DebugPrint(m_oClientData.LangResource.GetTextC(ResTextClient.CalibrationToCheckingManifest) & oCalibrationDR.Serial & m_oClientData.LangResource.GetTextC(ResTextClient.CalibrationType) & oCalibrationDR.CalibrationTypeID)
            ' Calibrations are queued as manifest objects of type Calibration instead of being
            ' written directly.
            m_oClientData.GetManifestWork().SaveManifestObject(ManifestItemType.Calibration, oCalibrationDR)
        End If

    End Sub

    Private Sub SaveDeviceFailure(ByVal oDeviceFailureDR As cDeviceFailureDR)

        ' Follows the same create, validate and save-to-manifest steps as SaveCalibrationInfo,
        ' using the DeviceFailure manifest type.
        Dim oDeviceFailure As cDeviceFailure = cPlusBusiBase.Create(Of cDeviceFailure)(m_oClientData.GetJurInfo())

        oDeviceFailure.SetDeviceFailureDR(oDeviceFailureDR)
        Dim asValidateField As New List(Of String)

        Dim oDeviceFailureValidationErrors As List(Of cValidationError) = oDeviceFailure.ValidateDeviceFailure(asValidateField)
        ' Unlike the calibration path, the error box is shown whenever any validation error
        ' exists, even if its text is blank.
        If oDeviceFailureValidationErrors.Count > 0 Then
            MsgBox(cValidationError.ToStringCollection(oDeviceFailureValidationErrors), MsgBoxStyle.Exclamation, m_oClientData.LangResource.GetTextC(ResTextClient.CouldNotSaveCalibration))
            Exit Sub
        Else
            DebugPrint(m_oClientData.LangResource.GetTextC(ResTextClient.DeviceFailureToCheckingManifest) & oDeviceFailureDR.SerialNumber & " - " & oDeviceFailureDR.Message)
            m_oClientData.GetManifestWork().SaveManifestObject(ManifestItemType.DeviceFailure, oDeviceFailureDR)
        End If
    End Sub

    Private Sub SaveClientOption()
        ' Client options are never saved from an HMU device.
        If Not m_oInterlock.IsHmu Then 'if not mobile development
            ' m_oClientOptionPrev holds a serialized copy of the earlier options. Saving happens
            ' only when the current options differ from that copy, so an unchanged set writes
            ' nothing.
            If Not m_oClientOption.EqualsPrivate(PlusBusiCommon.cObject.FromSerial(Of BRIDEVEL_DeviceCommon.cClientOptionDR)(m_oClientOptionPrev)) Then
                Dim oClientOption As cClientOption = cPlusBusiBase.Create(Of cClientOption)(m_oClientData.GetJurInfo())
                oClientOption.LoadClientOptionDR(m_oClientOption)
                Dim asValidateFields As New List(Of String)
                Dim lClientOptionValidationErrors As List(Of cValidationError) = oClientOption.ValidateClientOption(asValidateFields)
                If lClientOptionValidationErrors.Count > 0 Then
                    MsgBox(cValidationError.ToStringCollection(lClientOptionValidationErrors), MsgBoxStyle.Exclamation, m_oClientData.LangResource.GetTextC(ResTextClient.CouldNotSaveCalibration))
                    Exit Sub
                Else
                    ' The client ID is stamped onto the options only after validation passes,
                    ' right before they are queued in the manifest.
                    m_oClientOption.ClientID = m_iClientID
                    m_oClientData.GetManifestWork().SaveManifestObject(ManifestItemType.ClientOption, m_oClientOption)
                End If
            End If
        End If
    End Sub

    'duplicated function in portable
    Private Function GetClientIDbySerial(ByVal sSerial As String) As Long
        ' A blank serial returns 0 without touching the snapshot. A failed UpdateVehicleSnapshot
        ' also returns 0, which callers treat as having no client.
        If Not String.IsNullOrWhiteSpace(sSerial) AndAlso UpdateVehicleSnapshot(sSerial) Then
            Return m_oVehicleSnapshot.ClientID
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Warns, but does not block, when the vehicle's program end date is already in the past.
    ''' </summary>
    Private Sub CheckProgEndDate(ByVal iClientID As Long)
        'after connecting to a device , try to update the latest vehicle snapshot to check whether prog end date
        If Not (iClientID = 0) Then
            ' The update's result is ignored, so if the refresh fails, m_oVehicleSnapshot keeps
            ' whatever snapshot it last held.
            UpdateVehicleSnapshot(m_sSerialNumber)
            Dim dProgEndDate As Date = m_oVehicleSnapshot.ProgEndDate
            ' Only the date parts are compared. An end date of today does not warn, while
            ' yesterday's does.
            If Not (IsNothing(dProgEndDate)) AndAlso (Not (cNull.IsNullVal(dProgEndDate))) AndAlso (dProgEndDate.Date < Date.Today) Then
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.ProgEndDateAtWas) & dProgEndDate.ToString & m_oClientData.LangResource.GetTextC(ResTextClient.NoAdditionalOptions),
                       MsgBoxStyle.Exclamation, m_oClientData.LangResource.GetTextC(ResTextClient.ProgEndDate))
            End If
        End If
    End Sub


    '20150217 iProgSuspendDate should be from main location of this device
    Private Sub CheckProgSuspendDate(ByVal iClientID As Long)
        'after connecting to a device , try to get the snapshot for this stored to the clientid from the device
        Dim dProgSuspendDate As Date = Nothing
        ' Snapshots come from the data location of the current LocationID setting.
        Dim oDataLocation As PlusClientData.cDataLocation = m_oClientData.GetDataLocation(m_oClientData.SettingsGeneral.LocationID)
        ' A zero or negative ID falls back to the client ID stored in the device.
        If (iClientID <= 0) Then iClientID = m_oInterlock.ClientID
        ' Only the first snapshot for the client is used; with none, no date is set and no warning
        ' appears.
        Dim oSnapshotDR As cOfflineSnapshotDR = oDataLocation.GetSnapshotsForClient(iClientID).FirstOrDefault()
        dProgSuspendDate = Nothing
        If (Not (oSnapshotDR Is Nothing)) Then dProgSuspendDate = oSnapshotDR.ProgSuspendDate
        ' Unlike the end-date check, this compares full timestamps. A suspend time of 08:00 today
        ' therefore warns once it is 09:00, even though the date is today.
        If Not (IsNothing(dProgSuspendDate)) AndAlso (Not (cNull.IsNullVal(dProgSuspendDate))) AndAlso (dProgSuspendDate < Date.Now) Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.ProgSuspendDateAtWas) & dProgSuspendDate.ToString & m_oClientData.LangResource.GetTextC(ResTextClient.NoAdditionalOptions),
                   MsgBoxStyle.Exclamation, m_oClientData.LangResource.GetTextC(ResTextClient.ProgSuspendDate))
        End If
    End Sub

End Class
