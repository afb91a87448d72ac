' Lets the debug form connect to an interlock device, check the serials of its components and show
' what it reports. Connect keeps trying to connect until it succeeds or the user cancels. It then
' enables toolbar tools by security token and checks each component serial, on the web service
' when online. It reads recall state from the server or from local offline data, checks serial
' formats on the device, and hands off to OnConnect. OnConnect works out the client ID, install
' status and unit type, then fills the display fields. The methods share the form-level interlock,
' connection, serial, no-comm and recall fields. Disconnect ends the session and by default closes
' the form.
Option Explicit On
Option Infer On

Imports LSA_DeviceCommon
Imports LSA_DeviceCommon.cLSAX
Imports TalvaTix.basGeneral
Imports PlusBusi
Imports PlusClientData
Imports PlusDataTransfer
Imports PlusDeviceHandler
Imports PlusDeviceHandler.Device
Imports PlusDomain
Imports PlusResource
Imports UnifiedBusiness.FirmwareRevision
Imports UnifiedLocalRepository

Partial Public Class fDebug
    Inherits Form

#Region "DECLARATIONS"

#Region "Module Level Variables"
#End Region

#End Region

#Region "Debug Routines"
    ''' <summary>
    ''' Every failure after a successful connection goes through Disconnect(), which closes the
    ''' form. A failed InitializeInterlock or a Cancel at the retry prompt returns without
    ''' disconnecting, so the form stays open.
    ''' </summary>
    Private Sub Connect()
        ' The start time is set once, before the loop, so retries do not move it.
        m_dStartServiceDT = Now
        ' Each pass initializes the interlock again and reloads the firmware repository. The loop
        ' only repeats when a non-fc250 connection fails and the user picks Retry.
        While (True)
            grpDeviceMsg.Visible = True
            If Not InitializeInterlock() Then Return
            Dim repositoryIn As FirmwareRevisionRepository = Nothing
            UnifiedLocalRepositoryManager.GetFirmwareRevisionsFromRepository(repositoryIn)
            ' The repository goes to the device before Connect is called, and only when the device
            ' is an fc250.
            If TypeOf m_oInterlock Is fc250 Then CType(m_oInterlock, fc250).SetFirmwareRepository(repositoryIn)
            m_oInterlock.Simulate = m_oClientData.IsConfigDeviceDebugMode
            Showhourglass(m_fMainForm, True)
            ' The serial is cleared before each attempt. After the loop it is overwritten from
            ' HandsetSerialNumber in any case.
            m_sSerialNumber = ""
            m_bConnected = m_oInterlock.Connect(m_oClientData.SettingsGeneral.HandsetComm, m_sSerialNumber, False, True, True, False)
            Showhourglass(m_fMainForm, False)
            ' For an fc250 a failure is final and no retry is offered. If the connection failed,
            ' or neither a handset nor a sampler board answered, the user sees a message and the
            ' form disconnects and closes. Other device types fall through to the retry prompt
            ' below.
            If TypeOf m_oInterlock Is fc250 Then
                If Not m_bConnected Then
                    MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.ERROR_CONNECTING_TO_UNIT))
                    Disconnect()
                    Exit Sub
                ElseIf Not m_oInterlock.HandsetConnected AndAlso Not m_oInterlock.SamplerBoardConnected Then
                    MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.NO_UNIT_FOUND))
                    Disconnect()
                    Exit Sub
                Else
                    ' The fc250 is given this form as its parent only after the connection and at
                    ' least one component have been confirmed.
                    CType(m_oInterlock, fc250).ParentForm = Me
                End If
            End If
            ' The connect button is shown only while disconnected, and the toolbar is refreshed to
            ' match m_bConnected.
            EnableShowButton(butConnect, Not m_bConnected)
            ToggleToolbarButtons()
            ' The prompt text joins the unable-to-connect text, the configured comm setting and
            ' the cancel-or-retry text. Cancel leaves the sub with the device unconnected; Retry
            ' goes round the loop again.
            If Not m_bConnected Then
                Dim lr As MsgBoxResult
                lr = CType(MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.UNABLE_TO_CONNECT_TO_UNIT) &
                                  m_oClientData.SettingsGeneral.HandsetComm &
                                  m_oClientData.LangResource.GetTextC(ResTextClient.CANCEL_OR_RETRY),
                                  MsgBoxStyle.RetryCancel, m_oClientData.LangResource.GetTextC(
                                               ResTextClient.CONNECTION_FAILED)), MsgBoxResult)
                If lr = MsgBoxResult.Cancel Then
                    Exit Sub
                End If
            Else
                Exit While
            End If
        End While

        ' Each tool button depends on the matching security token, read after the connection
        ' succeeds. PAM is always enabled.
        tbutCleanDevice.Enabled = m_oClientData.HasToken(SecTokID.CleanDevice)
        tbutOption.Enabled = m_oClientData.HasToken(SecTokID.SetOption)
        tbutUpdateFirmware.Enabled = m_oClientData.HasToken(SecTokID.UpdateFirmware)
        tbutWarmupTimes.Enabled = m_oClientData.HasToken(SecTokID.WarmupTimes)
        tbutRestrictedDriveTimes.Enabled = m_oClientData.HasToken(SecTokID.WarmupTimes)
        tbutPAM.Enabled = True
        m_oInterlock.Elevation = m_oLocationMe.Elevation

        ' Serials are taken from the device's own properties. This replaces whatever the Connect
        ' call left in m_sSerialNumber.
        m_sSerialNumber = m_oInterlock.HandsetSerialNumber
        m_sSamplerSerialNumber = m_oInterlock.PAMV3SamplerBoardSerialNumber


        ' Photo relay handsets are rejected before any server lookup or validation.
        If IsSerialPhotoRelay(m_sSerialNumber) Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.PHOTO_RELAY_NOT_SUPPORTED), MsgBoxStyle.OkOnly)
            Disconnect()
            Exit Sub
        End If
        If m_oInterlock.SupportsDryGas Then DryGasToolStripMenuItem.Enabled = True
        ' When online, each serial is looked up on the server for the current jurisdiction. A
        ' lookup exception switches the client offline but does not stop the checks, and the flag
        ' for that component keeps its previous value. For non-fc250 devices only the handset is
        ' looked up; the other four flags keep whatever values they already held.
        If m_oClientData.IsOnline Then
            With m_oClientData.LSWebService
                Try
                    m_bHandsetSerialExistsOnServer = m_oClientData.LSWebService.IID_VerifyUnit_Exists(
                        m_oClientData.DataWebSession, m_sSerialNumber, m_oClientData.GetJurisdictionID)
                Catch ex As Exception
                    m_oClientData.SetOnlineStateOff()
                End Try
                ' On an fc250 the handset is looked up only if it is connected. Without one, the
                ' handset flag is set True, so a unit with only a sampler board does not fail on
                ' its handset serial.
                If TypeOf m_oInterlock Is fc250 Then
                    If m_oInterlock.HandsetConnected Then
                        Try
                            m_bHandsetSerialExistsOnServer = m_oClientData.LSWebService.IID_VerifyUnit_Exists(
                                m_oClientData.DataWebSession, m_sSerialNumber, m_oClientData.GetJurisdictionID)
                        Catch ex As Exception
                            m_oClientData.SetOnlineStateOff()
                        End Try
                    Else
                        m_bHandsetSerialExistsOnServer = True
                    End If
                    If m_oInterlock.RelayConnected Then
                        Try
                            m_bRelaySerialExistsOnServer = m_oClientData.LSWebService.IID_VerifyUnit_Exists(
                                m_oClientData.DataWebSession, m_oInterlock.RelaySerialNumber,
                                m_oClientData.GetJurisdictionID)
                        Catch ex As Exception
                            m_oClientData.SetOnlineStateOff()
                        End Try
                    End If
                    If m_oInterlock.CameraConnected Then
                        Try
                            m_bCameraSerialExistsOnServer = m_oClientData.LSWebService.IID_VerifyUnit_Exists(
                                m_oClientData.DataWebSession, m_oInterlock.CameraSerialNumber,
                                m_oClientData.GetJurisdictionID)
                        Catch ex As Exception
                            m_oClientData.SetOnlineStateOff()
                        End Try
                    End If
                    ' The sampler and controller lookups share one Try. If the sampler call
                    ' throws, the controller lookup is skipped and its flag is left unchanged.
                    If m_oInterlock.SamplerBoardConnected Then
                        Try
                            m_bSamplerSerialExistsOnServer = m_oClientData.LSWebService.IID_VerifyUnit_Exists(
                                m_oClientData.DataWebSession, m_sSamplerSerialNumber,
                                m_oClientData.GetJurisdictionID)
                            m_bControllerSerialExistsOnServer = m_oClientData.LSWebService.IID_VerifyUnit_Exists(
                                m_oClientData.DataWebSession, m_oInterlock.MMUBaseSerialNumber,
                                m_oClientData.GetJurisdictionID)
                        Catch ex As Exception
                            m_oClientData.SetOnlineStateOff()
                        End Try
                    End If
                End If
                ' Builds a comma-separated list of the serials the server did not find, in the
                ' order handset, relay, camera, sampler, controller. For example, a found handset
                ' with relay R1 and camera C1 missing gives "R1, C1".
                Dim sSerialList As String = ""
                If Not m_bHandsetSerialExistsOnServer Then sSerialList = sSerialList & m_oInterlock.HandsetSerialNumber
                If Not m_bRelaySerialExistsOnServer Then
                    If sSerialList.Length > 0 Then
                        sSerialList = sSerialList & ", " & m_oInterlock.RelaySerialNumber
                    Else
                        sSerialList = sSerialList & m_oInterlock.RelaySerialNumber
                    End If
                End If

                If Not m_bCameraSerialExistsOnServer Then
                    If sSerialList.Length > 0 Then
                        sSerialList = sSerialList & ", " & m_oInterlock.CameraSerialNumber
                    Else
                        sSerialList = sSerialList & m_oInterlock.CameraSerialNumber
                    End If
                End If

                If Not m_bSamplerSerialExistsOnServer Then
                    If sSerialList.Length > 0 Then
                        sSerialList = sSerialList & ", " & m_oInterlock.PAMV3SamplerBoardSerialNumber
                    Else
                        sSerialList = sSerialList & m_oInterlock.PAMV3SamplerBoardSerialNumber
                    End If
                End If

                If Not m_bControllerSerialExistsOnServer Then
                    If sSerialList.Length > 0 Then
                        sSerialList = sSerialList & ", " & m_oInterlock.MMUBaseSerialNumber
                    Else
                        sSerialList = sSerialList & m_oInterlock.MMUBaseSerialNumber
                    End If
                End If

                ' If any one flag is False, the list is shown in an information box and the form
                ' disconnects and closes.
                If Not m_bHandsetSerialExistsOnServer OrElse Not m_bRelaySerialExistsOnServer OrElse
                   Not m_bCameraSerialExistsOnServer OrElse Not m_bSamplerSerialExistsOnServer OrElse
                   Not m_bControllerSerialExistsOnServer Then
                    MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.SERIAL_NUMBER) & sSerialList &
                           m_oClientData.LangResource.GetTextC(
                                ResTextClient.NOT_A_VALID_SERIAL_NUMBER_AT_THIS_JURISDICTION),
                           MsgBoxStyle.Information,
                           m_oClientData.LangResource.GetTextC(ResTextClient.SERIAL_NUMBER_NOT_FOUND))
                    Disconnect()
                    Exit Sub
                End If
            End With
        End If
        ' The device's own handset serial check runs whether the client is online or offline.
        If Not m_oInterlock.ValidateHandsetSerial(m_sSerialNumber) Then
            MsgBox(Chr(34) & m_sSerialNumber & m_oClientData.LangResource.GetTextC(ResTextClient.INVALID_HANDSET),
                   MsgBoxStyle.OkOnly)
            Disconnect()
            Exit Sub
        End If
        ' Online, the server recall query runs for each connected fc250 component, or only the
        ' handset for other devices. Any positive answer sets m_bMarkedForRecall, which this
        ' method never resets to False. Exceptions from these calls are not caught here.
        If m_oClientData.IsOnline Then
            If TypeOf m_oInterlock Is fc250 Then
                If m_oInterlock.HandsetConnected Then
                    If _
                            m_oClientData.LSWebService.QS_CheckForRecall(m_oClientData.DataWebSession,
                                                                         m_oClientData.GetJurisdictionID,
                                                                         m_oInterlock.HandsetSerialNumber) Then
                        m_bMarkedForRecall = True
                    End If
                End If
                If m_oInterlock.RelayConnected Then
                    If _
                            m_oClientData.LSWebService.QS_CheckForRecall(m_oClientData.DataWebSession,
                                                                         m_oClientData.GetJurisdictionID,
                                                                         m_oInterlock.RelaySerialNumber) Then
                        m_bMarkedForRecall = True
                    End If
                End If
                If m_oInterlock.CameraConnected Then
                    If _
                            m_oClientData.LSWebService.QS_CheckForRecall(m_oClientData.DataWebSession,
                                                                         m_oClientData.GetJurisdictionID,
                                                                         m_oInterlock.CameraSerialNumber) Then
                        m_bMarkedForRecall = True
                    End If
                End If
                If m_oInterlock.SamplerBoardConnected Then
                    If _
                            m_oClientData.LSWebService.QS_CheckForRecall(m_oClientData.DataWebSession,
                                                                         m_oClientData.GetJurisdictionID,
                                                                         m_oInterlock.PAMV3SamplerBoardSerialNumber) _
                            Then m_bMarkedForRecall = True
                    If _
                            m_oClientData.LSWebService.QS_CheckForRecall(m_oClientData.DataWebSession,
                                                                         m_oClientData.GetJurisdictionID,
                                                                         m_oInterlock.MMUBaseSerialNumber) Then _
                        m_bMarkedForRecall = True
                End If
            Else
                If _
                        m_oClientData.LSWebService.QS_CheckForRecall(m_oClientData.DataWebSession,
                                                                     m_oClientData.GetJurisdictionID,
                                                                     m_oInterlock.HandsetSerialNumber) Then _
                    m_bMarkedForRecall = True
            End If
        Else
            ' Offline, recall state comes from local data. The first snapshot for the device's
            ' client ID gives a UnitID, which is matched in the static unit list for the
            ' configured location. With no snapshot or no matching unit, the flag is left
            ' unchanged.
            Dim siteDAT As cDataLocation
            Dim offlineSS As cOfflineSnapshotDR
            Dim oUnit As cUnit_ListDR = Nothing

            siteDAT = m_oClientData.GetDataLocation(m_oClientData.SettingsGeneral.LocationID, Nothing)
            offlineSS = siteDAT.GetSnapshotsForClient(m_oInterlock.ClientID).FirstOrDefault
            If offlineSS IsNot Nothing Then _
                oUnit = _
                    m_oClientData.GetDataStatic().GetUnitsByLocation(m_oClientData.SettingsGeneral.LocationID) _
                        .Where(Function(u) u.UnitID = CLng(offlineSS.UnitID)).FirstOrDefault
            If oUnit IsNot Nothing AndAlso oUnit.Recall Then m_bMarkedForRecall = True
        End If

        ' Each connected component must pass the device's serial format check. Any failure shows
        ' the serial in quotes, then disconnects and closes.
        If m_oInterlock.RelayConnected Then
            Dim sSer As String = m_oInterlock.RelaySerialNumber
            If m_oInterlock.ValidateRelaySerial(sSer) = False Then
                MsgBox(Chr(34) & sSer & m_oClientData.LangResource.GetTextC(ResTextClient.INVALID_RELAY),
                       MsgBoxStyle.OkOnly)
                Disconnect()
                Exit Sub
            End If
        End If

        If m_oInterlock.CameraConnected Then
            Dim sSer As String = m_oInterlock.CameraSerialNumber
            If m_oInterlock.ValidateCameraSerial(sSer) = False Then
                MsgBox(Chr(34) & sSer & m_oClientData.LangResource.GetTextC(ResTextClient.INVALID_CAMERA),
                       MsgBoxStyle.OkOnly)
                Disconnect()
                Exit Sub
            End If
            ' Camera diagnostics become available only after the camera serial has passed its
            ' check.
            CameraDiagnosticsToolStripMenuItem.Enabled = True
        End If

        ' The sampler serial and the controller serial both go through ValidateRelaySerial. Each
        ' has its own error text.
        If m_oInterlock.SamplerBoardConnected Then
            Dim sSer As String = m_oInterlock.PAMV3SamplerBoardSerialNumber
            Dim sControllerSer As String = m_oInterlock.MMUBaseSerialNumber

            If m_oInterlock.ValidateRelaySerial(sSer) = False Then
                MsgBox(Chr(34) & sSer & m_oClientData.LangResource.GetTextC(ResTextClient.INVALID_SAMPLER),
                       MsgBoxStyle.OkOnly)
                Disconnect()
                Exit Sub
            End If
            If m_oInterlock.ValidateRelaySerial(sControllerSer) = False Then
                MsgBox(Chr(34) & sControllerSer & m_oClientData.LangResource.GetTextC(ResTextClient.INVALID_CONTROLLER),
                       MsgBoxStyle.OkOnly)
                Disconnect()
                Exit Sub
            End If
        End If
        ' OnConnect runs in communication mode; its Boolean result is not used here.
        OnConnect(False)

    End Sub

    ''' <summary>
    ''' Since closeForm defaults to True, every plain Disconnect() call in this file also closes the
    ''' form. Exceptions from the device disconnect or toolbar refresh are swallowed, so the close
    ''' still happens.
    ''' </summary>
    Private Sub Disconnect(Optional closeForm As Boolean = True)
        Try
            Showhourglass(Me, True)
            m_oInterlock.Disconnect()
            m_bConnected = False
            ToggleToolbarButtons()

            Showhourglass(Me, False)
        Catch ex As Exception
        End Try
        If closeForm Then
            Close()
        End If
    End Sub

    ''' <summary>
    ''' No message is shown in no-comm mode. Otherwise the text depends on whether the print-docs
    ''' timer has already fired. If it has not, the timer is stopped and disposed first so it cannot
    ''' fire after the disconnect. Every path ends in Disconnect, which closes the form.
    ''' </summary>
    Private Sub DisconnectWithMsgBox()
        If Not m_bNoComm Then
            If m_bPrintDocsTimerElapsed Then
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.UNABLE_TO_CONNECT_TO_DEVICE),
                       MsgBoxStyle.Information, Nothing)
            Else
                printdocs_timer.Stop()
                printdocs_timer.Dispose()
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.DEVICE_DISCONNECTED), MsgBoxStyle.Information,
                       m_oClientData.LangResource.GetTextC(ResTextClient.ERROR_COMMUNICATING_WITH_UNIT))
            End If
        End If
        Disconnect()
    End Sub

    ''' <summary>
    ''' With bNoComm True there is no live device and the user types the handset serial. Returns
    ''' False on an invalid device type, an empty serial entry or a disposed object, and True once
    ''' the display has been filled.
    ''' </summary>
    Private Function OnConnect(bNoComm As Boolean) As Boolean

        Try
            Dim sHandsetSerial As String = String.Empty
            Dim sRelaySerial As String = String.Empty
            Dim sCameraSerial As String = String.Empty
            Dim sSamplerSerial As String = String.Empty
            Dim sControllerSerial As String = String.Empty

            ' Serials are read from the device only in communication mode. For non-fc250 devices
            ' only the handset serial is read, and the others stay empty.
            If bNoComm = False Then
                sHandsetSerial = m_oInterlock.HandsetSerialNumber
                If TypeOf m_oInterlock Is fc250 Then
                    sRelaySerial = m_oInterlock.RelaySerialNumber
                    sCameraSerial = m_oInterlock.CameraSerialNumber
                    sSamplerSerial = m_oInterlock.PAMV3SamplerBoardSerialNumber
                    sControllerSerial = m_oInterlock.MMUBaseSerialNumber
                End If
                ' The device check is skipped when no device type is selected on the main form
                ' (Undefined).
                If m_fMainForm.cbxDeviceType.SelectedValue <> eDeviceHandlerType.Undefined Then
                    If Not VerifySelectedDevice() Then
                        MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.INVALID_DEVICE_TYPE_SELECTED),
                               MsgBoxStyle.OkOnly)
                        Disconnect()
                        Return False
                    End If
                End If
            End If

            ' m_bNoComm is stored here; CheckForVersionRecall and DisconnectWithMsgBox read it
            ' later.
            m_bNoComm = bNoComm
            Dim svcvif As cServiceUnitInstallsDR = Nothing

            ' Manual entry is also used when a connected device reports a blank handset serial. A
            ' blank entry aborts with False. The serial is upper-cased, and a client ID of 0
            ' forces the serial-based lookup below.
            If m_bNoComm OrElse String.IsNullOrWhiteSpace(sHandsetSerial) Then
                Dim fNewSerial As New fSerial(m_oClientData)
                fNewSerial.ShowDialog(Me)
                If String.IsNullOrWhiteSpace(fNewSerial.Serial) Then Return False
                m_sSerialNumber = fNewSerial.Serial.ToUpper
                m_iClientID = 0
            Else
                m_sSerialNumber = sHandsetSerial
                m_iClientID = m_oInterlock.ClientID
                ' The install check is given the handset serial plus the relay and camera serials
                ' from the device, and keeps the status of the returned record.
                svcvif = CheckForInstall(m_sSerialNumber, m_oInterlock.RelaySerialNumber,
                                         m_oInterlock.CameraSerialNumber)
                m_iInstallStatus = svcvif.ServiceVerifyInstallDR.Status
            End If

            m_iClientLocationID = m_oClientData.SettingsGeneral.LocationID

            ' Example: a typed serial sets m_iClientID to 0, so GetClientIDbySerial is called.
            ' Only a result above 0 triggers the install check; otherwise m_iInstallStatus keeps
            ' its previous value.
            If m_iClientID = 0 Then
                m_iClientID = GetClientIDbySerial(m_sSerialNumber)
                If m_iClientID > 0 Then
                    svcvif = CheckForInstall(m_sSerialNumber, m_oInterlock.RelaySerialNumber,
                                             m_oInterlock.CameraSerialNumber)
                    m_iInstallStatus = svcvif.ServiceVerifyInstallDR.Status
                End If
            End If
            ' The unit type comes from the web service only when online, connected and on an
            ' fc250. If the call throws, three brand IDs each get their own fixed fallback, and
            ' any other brand keeps 0. The Finally block applies the value in every case,
            ' including 0.
            If m_oClientData.IsOnline AndAlso m_bConnected AndAlso TypeOf m_oInterlock Is fc250 Then
                Dim intUnitType As Object = 0
                Try
                    intUnitType = m_oClientData.LSWebService.IID_GetUnitType(m_oInterlock.HandsetSerialNumber,
                                                                             m_oClientData.GetJurisdictionID)
                Catch ex As Exception
                    If m_oClientData.LoginDR.BrandId = BrandID.Guardian Then
                        intUnitType = 50
                        m_oClientData.WriteLLF("DBG - Failed to retrieve unit type from webservice - defaulting to Guardian")
                    End If
                    If m_oClientData.LoginDR.BrandId = BrandID.CydeZo Then
                        intUnitType = 46
                        m_oClientData.WriteLLF("DBG - Failed to retrieve unit type from webservice - defaulting to CydeZo")
                    End If
                    If m_oClientData.LoginDR.BrandId = BrandID.Alremex Then
                        intUnitType = 56
                        m_oClientData.WriteLLF("DBG - Failed to retrieve unit type from webservice - defaulting to Alremex")
                    End If
                Finally
                    CType(m_oInterlock, fc250).SetManufacturerConfigFromUnitType(CInt(intUnitType))
                End Try
            End If

            ' LocationID is given the integer form of the current location, while ClientLocationId
            ' gets the value unconverted.
            m_oInterlock.LocationID = CInt(m_oClientData.GetLocationIDCur)
            m_oInterlock.ClientLocationId = m_oClientData.GetLocationIDCur
            ' The suspend-date check and snapshot update run before the fields are filled, because
            ' txtNSD reads m_oVehicleSnapshot afterwards.
            CheckProgSuspendDate(m_iClientID)
            UpdateVehicleSnapshot(m_oInterlock.HandsetSerialNumber)

            txtClientID.Text = CStr(m_oInterlock.ClientID)
            chkForcedRecall.Checked = m_oInterlock.ForceRecall
            txtLastCalibration.Text = m_oInterlock.LastCalibrationDate.ToShortDateString
            txtNSD.Text = m_oVehicleSnapshot.NextServiceDate.ToShortDateString

            ' An fc250 can run without a handset, so its firmware field may show "Not Connected".
            ' Other device types always show the handset version.
            If TypeOf m_oInterlock Is fc250 Then
                If m_oInterlock.HandsetConnected Then
                    txtHSFW.Text = m_oInterlock.HandsetVersion
                Else
                    txtHSFW.Text = "Not Connected"
                End If
            Else
                txtHSFW.Text = m_oInterlock.HandsetVersion
            End If

            ' txtSerials is appended to and not cleared here, so calling this again adds duplicate
            ' lines. The camera and PAM lines end without a newline.
            If TypeOf m_oInterlock Is fc250 Then
                If m_oInterlock.HandsetConnected Then
                    txtSerials.Text &= "Handset: " & m_oInterlock.HandsetSerialNumber & Environment.NewLine
                End If
            Else
                txtSerials.Text &= "Handset: " & m_oInterlock.HandsetSerialNumber & Environment.NewLine
            End If

            If m_oInterlock.RelayConnected Then
                txtRelayFW.Text = m_oInterlock.RelayVersion
                txtSerials.Text &= "Relay: " & m_oInterlock.RelaySerialNumber & Environment.NewLine
                ' Camera details are shown only when the relay is connected. A camera reported
                ' without a relay shows "Not Connected".
                If m_oInterlock.CameraConnected Then
                    txtCameraFW.Text = m_oInterlock.CameraVersion
                    txtSerials.Text &= "Camera: " & m_oInterlock.CameraSerialNumber
                Else
                    txtCameraFW.Text = "Not Connected"
                End If
            Else
                txtRelayFW.Text = "Not Connected"
                txtCameraFW.Text = "Not Connected"
            End If

            If m_oInterlock.SamplerBoardConnected Then
                txtSamplerFW.Text = m_oInterlock.PAMV3SamplerBoardFirmwareVersion
                txtSerials.Text &=
                    "PAMv3 Sampler: " & m_oInterlock.PAMV3SamplerBoardSerialNumber & Environment.NewLine
                txtControllerFW.Text = m_oInterlock.MMUBaseFirmwareVersion
                txtSerials.Text &= "PAMv3 Controller: " & m_oInterlock.MMUBaseSerialNumber & Environment.NewLine
            Else
                txtSamplerFW.Text = "Not Connected"
                txtControllerFW.Text = "Not Connected"
            End If

            ' Cell app details are shown only for an fc250 whose cell app is connected. The PAM
            ' serial is then appended to txtSerials.
            If TypeOf m_oInterlock Is fc250 AndAlso m_oInterlock.CellAppConnected Then
                chkConnected.Checked = True
                txtCellAppVersion.Text = CType(m_oInterlock, fc250).CellAppVersion()
                txtSerials.Text &= "PAM: " & CType(m_oInterlock, fc250).PAMSerialNumber
            Else
                chkConnected.Checked = False
                txtCellAppVersion.Text = "Not Connected"
            End If

            butDisconnect.Visible = True
            butDisconnect.Enabled = True
            butExitDebug.Enabled = True

        Catch ex As ObjectDisposedException
            butExitDebug.Enabled = True
            MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.DEVICE_CONNECTION_CLOSED))
            Return False
        End Try
        Return True
    End Function


    ''' <summary>
    ''' Runs at most once per form. m_fwUpdateCheck is set before the check, so later calls return
    ''' Complete at once, even if the first call found no repository. When no repository loads, a
    ''' status message is posted to the device and Complete is returned.
    ''' </summary>
    Private Function UpdateFirmwareFromRepository() As eFirmwareUpdateResult
        If m_fwUpdateCheck Then Return eFirmwareUpdateResult.Complete
        m_fwUpdateCheck = True
        Dim repositoryIn As FirmwareRevisionRepository = Nothing
        If UnifiedLocalRepositoryManager.GetFirmwareRevisionsFromRepository(repositoryIn) Then
            Return m_oInterlock.CheckForFirmwareUpdateFromRepository(repositoryIn)
        Else
            m_oInterlock.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(ResTextClient.DEBUG_MSG_NO_FW), False)
            Return eFirmwareUpdateResult.Complete
        End If
    End Function

    ''' <summary>
    ''' Handles the device's FirmwareVersionRead event. It copies the unit ID, serial and firmware
    ''' revision from the event into a new cUnit, logs them, and saves the unit as a UnitFirmware
    ''' manifest item. Any exception is swallowed so the event cannot break the device session.
    ''' </summary>
    Private Sub UpdateFirmwareRevisions(sender As Object, e As Device.FirmwareVersionReadArgs) _
        Handles m_oInterlock.FirmwareVersionRead

        Try
            Dim oUnit As cUnit = cPlusBusiBase.Create(Of cUnit)(m_oClientData.GetJurInfo, Nothing)
            oUnit.UnitID = e.UnitID
            oUnit.Serial = e.Serial
            oUnit.FirmwareRevisionID = e.FirmwareRevisionID
            DebugPrint(m_oClientData.LangResource.GetTextC(ResTextClient.FW_REV_READ) & oUnit.UnitID & " FWRID " & oUnit.FirmwareRevisionID)
            m_oClientData.GetManifestWork.SaveManifestObject(ManifestItemType.UnitFirmware, oUnit, Nothing)
        Catch ex As Exception
        End Try
    End Sub

    Private Function CheckForDeviceRecall(sSerial As String) As Boolean
        Dim oUnits As List(Of cUnit_ListDR) = m_oClientData.GetDataStatic.GetUnitsByLocation(
                                                                                  m_oClientData.SettingsGeneral.LocationID)
        ' A unit matches when its prefix and serial joined together equal sSerial. For example,
        ' prefix "AB" and serial "123" match "AB123". The first match's Recall flag is returned,
        ' or False when none match.
        oUnits = oUnits.Where(Function(u) u.Serial_Prefix & u.Serial = sSerial).ToList
        If oUnits.Count > 0 Then
            Return oUnits(0).Recall
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns True when any connected handset, relay or camera runs a firmware revision whose
    ''' first matching local cross-reference row has ForceRecall set. No-comm mode always returns
    ''' False.
    ''' </summary>
    Private Function CheckForVersionRecall() As Boolean
        Dim oFirmwares As List(Of cFirmwareRevisionXREF_OfflineListDR) = _
            m_oClientData.GetDataStatic.GetFirmwareRevisionXrefList(m_oClientData.SettingsGeneral.LocationID)
        Dim bRet As Boolean = False

        ' The cross-reference list above is loaded even when this early return follows.
        If m_bNoComm Then Return False

        ' Revision IDs are read from the device for every component but are used only for the
        ' components that are connected.
        Dim iHandsetFW As Integer = m_oInterlock.GetHandsetFirmwareRevisionID
        If m_oInterlock.HandsetConnected Then
            Dim rgList As List(Of cFirmwareRevisionXREF_OfflineListDR) = _
                oFirmwares.Where(Function(f) f.FirmwareRevisionID = iHandsetFW).ToList
            If rgList.Count > 0 AndAlso rgList(0).ForceRecall Then bRet = True
        End If

        Dim iRelayFW As Integer = m_oInterlock.GetRelayFirmwareRevisionID
        If m_oInterlock.RelayConnected Then
            Dim rgList As List(Of cFirmwareRevisionXREF_OfflineListDR) = _
                oFirmwares.Where(Function(f) f.FirmwareRevisionID = iRelayFW).ToList
            If rgList.Count > 0 AndAlso rgList(0).ForceRecall Then bRet = True
        End If

        Dim iCameraFW As Integer = m_oInterlock.GetCameraFirmwareRevisionID
        If m_oInterlock.CameraConnected Then
            Dim rgList As List(Of cFirmwareRevisionXREF_OfflineListDR) = _
                oFirmwares.Where(Function(f) f.FirmwareRevisionID = iCameraFW).ToList
            If rgList.Count > 0 AndAlso rgList(0).ForceRecall Then bRet = True
        End If

        Return bRet
    End Function
#End Region

End Class
