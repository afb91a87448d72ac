Imports System.Threading
Imports DryGas_DLL_V2
Imports PlusClientData
Imports PlusDataTransfer
Imports PlusDeviceHandler
Imports PlusDeviceHandler.Device
Imports PlusDomain
Imports PlusResource
Imports SerDeviceComm
Imports LSA_DeviceCommon


Partial Public Class fServiceR
    Inherits Form

#Region " FC Device Utilities Code "


    '***************************************************************
    '* Name:  OnConnect
    '* Type:  Procedure
    '* Parameters: 
    '*
    '* Output: 
    '*
    '*
    '* Purpose: initialize and launch mobile service window
    '***************************************************************
    Private Function OnConnect(ByVal bNoComm As Boolean) As Boolean
        ' Only ObjectDisposedException is caught here. Any other exception goes to the caller.
        Try
            m_dtNSDStartFromDevice = m_oInterlock.ServiceDate

            '=====[ Check for dry gas level ]===================================================
            Dim gasLvl As DryGasControl.DryGasLevel = (New DryGasControl).GasLevelOk()

            ' The gas level never stops the connect. Only APPROACHING_EMPTY shows a message
            ' box.
            If (gasLvl = DryGasControl.DryGasLevel.APPROACHING_EMPTY) Then
                m_oClientData.WriteLLF("DBG - Legacy dry gas controller connected. " &
                                       "Gas is low.")
                m_oInterlock.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(ResTextClient.DryGas_Detected),
                                                 False)
                MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.DryGas_BottleLow))
            ElseIf (gasLvl = DryGasControl.DryGasLevel.ALERT_OK) Then
                m_oInterlock.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(ResTextClient.DryGas_Detected),
                                                 False)
                m_oClientData.WriteLLF("DBG - Legacy dry gas controller connected.")
            ElseIf (gasLvl = DryGasControl.DryGasLevel.NOTHING_NORMAL) Then
                m_oInterlock.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(ResTextClient.DryGas_Detected),
                                                 False)
                m_oClientData.WriteLLF("DBG - Bento Box dry gas connected and ok.")
            Else
                m_oClientData.WriteLLF("DBG - Legacy dry gas controller not connected.")
                'Nothing is connected
                m_oInterlock.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(ResTextClient.
                                                     DryGas_NotConnect),
                                                 False)
            End If
            '=============================================================================

            Dim sSerial As String = String.Empty
            ' With no comm, sSerial stays empty, so the serial prompt below always appears.
            If Not bNoComm Then
                sSerial = m_oInterlock.HandsetSerialNumber

                '=======[ Verify that the correct device is selected. ]=============================
                If m_fMainForm.cbxDeviceType.SelectedValue <> Device.eDeviceHandlerType.Undefined Then
                    'User is connecting to a device other than the default.
                    If (Not VerifySelectedDevice()) Then
                        'The wrong device is selected. Error message already 
                        'written to log by verifySelectedDevice()
                        MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.DlgErr_InvalidDevice))
                        ' The wrong device type disconnects the device before returning.
                        Disconnect(True)

                        Return False
                    End If
                End If
                '==================================================================================================================
            End If
            ' m_bNoComm is set only after the device type check. Everything below reads the
            ' field, not the parameter.
            m_bNoComm = bNoComm

            'Disable the select client button until the current client is unloaded or a new client is selected.
            tbutSelectClient.Enabled = False

            Dim bVehicleSerialChange As Boolean = False
            ' installedDevicesDR stays Nothing on the prompted-serial path unless a client is
            ' found by serial. The ready-to-connect check below handles that case.
            Dim installedDevicesDR As cServiceUnitInstallsDR = Nothing

            '=====[ Prompt user for serial number if bNocomm is checked ]======================================================================
            If m_bNoComm OrElse (String.IsNullOrWhiteSpace(sSerial)) Then
                Dim fSerial As New fSerial(m_oClientData)

                fSerial.ShowDialog(Me)
                ' Cancelling or leaving the serial blank ends the connect without
                ' disconnecting the device.
                If String.IsNullOrWhiteSpace(fSerial.Serial) Then
                    Return False

                Else
                    m_sSerialNumber = fSerial.Serial.ToUpper

                End If
                ' A typed serial gives no relay or camera serials, so both are cleared.
                m_sSerialRelay = ""
                m_sSerialCamera = ""
                'Blank out the client ID for a no comm connection
                m_iClientID = 0
                'There is no way to check for an install if the device can't be read.
            Else
                'Connect normally if ok to do so
                m_sSerialNumber = sSerial
                Me.CaptureSerialCache()
                ' A client ID of 0 from the device sends the code to the lookup by serial
                ' below.
                m_iClientID = m_oInterlock.ClientID
                installedDevicesDR = Me.CheckForInstall(m_sSerialNumber, m_oInterlock.RelaySerialNumber,
                                                        m_oInterlock.CameraSerialNumber)
                m_iInstallStatus = installedDevicesDR.ServiceVerifyInstallDR.Status
            End If
            '==================================================================================================================================

            m_iClientLocationID = m_oClientData.SettingsGeneral.LocationID

            '=====[ Attempt to get client ID by serial number if no ID is returned from the device ]============================================
            If m_iClientID = 0 Then
                ' This runs when the device reported client ID 0 or the serial was typed in. A
                ' hit sets bVehicleSerialChange, so the new-client message is shown later.
                m_iClientID = GetClientIDbySerial(m_sSerialNumber)
                If m_iClientID > 0 Then
                    bVehicleSerialChange = True
                    installedDevicesDR =
                        Me.CheckForInstall(m_sSerialNumber, m_oInterlock.RelaySerialNumber,
                                           m_oInterlock.CameraSerialNumber)
                    m_iInstallStatus = installedDevicesDR.ServiceVerifyInstallDR.Status
                End If
            End If
            '===================================================================================================================================

            '=====[ Check whether the device is flagged for a forced recall ]===================================================================
            If TypeOf m_oInterlock Is FC250 AndAlso CType(m_oInterlock, FC250).ForceRecall Then
                DebugPrint(m_oClientData.LangResource.GetTextC(ResTextClient.DebugOutput_ConnectAttemptRecall))
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.DlgErr_GetClientDeviceRecall),
                       MsgBoxStyle.OkOnly)
                Return False
            End If
            '=================================================================================================================================

            '=====[ Chech if device is ready to connect to the system. ]======================================================================
            If installedDevicesDR Is Nothing OrElse
               installedDevicesDR.ServiceVerifyInstallDR.Status = InstallStatusID.NotInstalled Then
                'Look up the client info by serial number. 
                'If the client id in the unit could not be found, this helps recover in some user error situations: 
                'if the ID on the unit is actually wrong.
                Dim iNewClientID = GetClientIDbySerial(m_sSerialNumber)
                ' This recovers only when the lookup finds a positive ID that differs from the
                ' current one. The same ID, or zero, ends the connect.
                If iNewClientID > 0 AndAlso Not iNewClientID = m_iClientID Then
                    'New ID was found.
                    bVehicleSerialChange = True
                    m_iClientID = iNewClientID

                    installedDevicesDR =
                        CheckForInstall(m_sSerialNumber, m_oInterlock.RelaySerialNumber,
                                        m_oInterlock.CameraSerialNumber)
                    ' Re-initializing the m_iInstallStatus.
                    m_iInstallStatus = installedDevicesDR.ServiceVerifyInstallDR.Status

                    ' m_bFlexFieldMismatch is set only on this recovery path, where the ID
                    ' stored on the unit did not match the server.
                    m_bFlexFieldMismatch = True
                Else
                    'Inform the user and exit
                    MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.DlgErr_CheckForInstall),
                           MsgBoxStyle.Exclamation)
                    Return False
                End If
            End If
            '=================================================================================================================================

            'If the serial number cannot be read from the device, but there
            'is a previously known serial number then alert the user that
            'the unit may not be compatible with current state.
            If m_bNoComm AndAlso ((installedDevicesDR.ServiceVerifyInstallDR.Status <> InstallStatusID.InInventory AndAlso
                                   installedDevicesDR.ServiceVerifyInstallDR.Status <> InstallStatusID.Installed) AndAlso
                                  installedDevicesDR.ServiceVerifyInstallDR.Status <> InstallStatusID.NotInstalled) Then
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.DlgErr_NoCommNoDevice),
                       MsgBoxStyle.OkOnly,
                       m_oClientData.LangResource.GetTextC(ResTextClient.MsgTitle_NoCommNoDevice))
                Return False
            End If
            '=================================================================================================================================

            '=======[ Check for device recall and unit installed ]=============================================================================
            If m_oClientData.IsOnline Then
                ' Or rather than OrElse, so every recall check runs even when an earlier one
                ' is already True. Camera and relay recalls are kept in separate flags and are
                ' queried only for an FC250 with that unit connected.
                m_bRecall = (CheckForVersionRecall() Or m_bMarkedForRecall)
                If TypeOf (m_oInterlock) Is FC250 AndAlso m_oInterlock.CameraConnected = True Then
                    m_bCameraRecall =
                        m_oClientData.LSWebService.QS_CheckForRecall(m_oClientData.DataWebSession,
                                                                     m_oClientData.GetJurisdictionID(),
                                                                     m_oInterlock.CameraSerialNumber)
                End If
                If TypeOf (m_oInterlock) Is FC250 AndAlso m_oInterlock.RelayConnected = True Then
                    m_bRelayRecall =
                        m_oClientData.LSWebService.QS_CheckForRecall(m_oClientData.DataWebSession,
                                                                     m_oClientData.GetJurisdictionID(),
                                                                     m_oInterlock.RelaySerialNumber)
                End If
            Else
                ' Offline, a recall can also come from the local device recall lookup by
                ' serial, which the online branch does not use.
                m_bRecall = CheckForDeviceRecall(m_sSerialNumber) Or CheckForVersionRecall() Or m_bMarkedForRecall
            End If

            'Now check if device is recall status and prevent from connect to infinitely.
            If m_bRecall Then
                If installedDevicesDR.ServiceVerifyInstallDR.Status = InstallStatusID.InInventory Then
                    MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.DlgErr_InvalidInstall),
                           MsgBoxStyle.Exclamation,
                           m_oClientData.LangResource.GetTextC(ResTextClient.MsgTitle_ServiceRInstallErr))
                ElseIf installedDevicesDR.ServiceVerifyInstallDR.Status = InstallStatusID.ReInstall Then
                    'Service is not allowed for a recalled device in this status
                    MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.DlgErr_InvInstallRecall),
                           MsgBoxStyle.Exclamation,
                           m_oClientData.LangResource.GetTextC(ResTextClient.MsgTitle_ServiceRInstallErr))
                    Return False
                End If
            End If
            '=================================================================================================================================

            '=====[ Check for Firmware Update in case of FC100 or FC200 ]=====================================================================
            Dim firmWareForced = eFirmwareUpdateResult.NotApplicable
            If Not m_bNoComm Then
                'If this is a c5x evaluate if a firmware update is required
                If TypeOf (m_oInterlock) Is FC100 OrElse TypeOf (m_oInterlock) Is FC200 Then
                    'The 500 series devices will use the request firmware update button to trigger the update
                    ' the code below will force an update sequence for units according to the information that they provide.
                    firmWareForced = UpdateFirmwareFromRepository()

                ElseIf TypeOf (m_oInterlock) Is FC250 Then
                    'Check for FC250 unit-based firmware updates.

                    'If firmWareForced = eFirmwareUpdateResult.NotApplicable Then a firmware update is not possible.
                    'Maintain the NotApplicable decition.
                    Dim FC250Device = CType(m_oInterlock, FC250)

                    'run the upgrade checks - a valid code section will have this check condition be false.
                    If bHSOnlyService = False Then
                        Dim lstForceFirmwareUpdateResults As New List(Of Boolean)

                        'The FC250Devices GetHandsetStatus() command may not test for the manufacturer ID of newer devices that may be self 
                        'upgrading to a SWE Debug release. These units may have an old version of the code that does not identify the 
                        'manufacturer ID correctly.
                        'Therefore check for manufacturer and version against the server.
                        'Foreach Subdevice that is present in the FC250Device object and is in bootloader mode
                        'run ForceFWUpdate on them and add the result to the list.

                        If FC250Device.HandsetConnected AndAlso FC250Device.IsHandsetBootloader Then
                            ' Each connected subunit that is in bootloader mode gets its own
                            ' forced update, and each result is added to the list.
                            lstForceFirmwareUpdateResults.Add(ForceFWUpdate(UnitTypeID.Handset))
                        End If
                        If FC250Device.RelayConnected AndAlso FC250Device.IsRelayBootloader Then
                            lstForceFirmwareUpdateResults.Add(ForceFWUpdate(UnitTypeID.Relay))
                        End If
                        If FC250Device.CameraConnected AndAlso FC250Device.IsCameraBootloader Then
                            lstForceFirmwareUpdateResults.Add(ForceFWUpdate(UnitTypeID.Camera))
                        End If
                        If FC250Device.HmbConnected AndAlso FC250Device.IsMmuBootloader Then
                            lstForceFirmwareUpdateResults.Add(ForceFWUpdate(UnitTypeID.MMU))
                        End If

                        ' An empty list means no subunit was in bootloader mode, so
                        ' firmWareForced stays NotApplicable. If every update returns True the
                        ' result is Success, and one False is enough for FailedDevicesExist.
                        ' For example, handset True and relay False gives FailedDevicesExist.
                        If lstForceFirmwareUpdateResults.Any Then
                            'Set the firmware update check flag.
                            m_fwUpdateCheck = True
                            'If any of the units failed initiate a fail state. This is to prevent
                            'the device from being checked out when one or more its units were incorrectly configured
                            'or did not allow a firmware update by itself.
                            firmWareForced =
                                If(lstForceFirmwareUpdateResults.All(Function(res) res),
                                   eFirmwareUpdateResult.Success, eFirmwareUpdateResult.FailedDevicesExist)
                        End If
                    End If
                End If

            End If
            ' ===================================================================================================================================

            If firmWareForced = eFirmwareUpdateResult.Failed OrElse firmWareForced = eFirmwareUpdateResult.FailedDevicesExist OrElse
               firmWareForced = eFirmwareUpdateResult.OutOfDate Then
                If firmWareForced = eFirmwareUpdateResult.Failed Then
                    m_oInterlock.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(ResTextClient.DlgErr_FwUpdateFail),
                                                     False)
                ElseIf firmWareForced = eFirmwareUpdateResult.FailedDevicesExist OrElse
                       firmWareForced = eFirmwareUpdateResult.OutOfDate Then
                    m_oInterlock.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(ResTextClient.DlgErr_DevOutOfDate),
                                                     False)
                End If

                ' Every blocking firmware result shows its message on the device first and
                ' then disconnects.
                m_oInterlock.Disconnect()
                Return False
            End If

            '=====[ if client ID was prompted, show the vehicle info ]========================================================================
            If bVehicleSerialChange Then
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.DlgMsg_NewClientAttached),
                       MsgBoxStyle.OkOnly,
                       m_oClientData.LangResource.GetTextC(ResTextClient.MsgTitle_NewClientAttached))
            End If
            '=================================================================================================================================

            '======[ Verify that the client is eligible for service. ]========================================================================
            Dim iVehicleID As Int64 = m_iClientID
            ' A client that fails verification still makes OnConnect return True. The device
            ' stays connected and the select client button is turned back on so another client
            ' can be chosen.
            If Not VerifyClientDlg(installedDevicesDR.ServiceVerifyInstallDR.InstalledVehicleID) Then

                'Re-enable the client select button 
                tbutSelectClient.Enabled = True

                'Verify client suspension status.
                CheckProgSuspendDate(m_iClientID)

                Return True
            End If

            Dim dataLocation As cDataLocation = m_oClientData.GetDataLocation(m_iClientLocationID, JurisdictionID.Undefined)

            ' The two differ only if one of them changed after m_iClientLocationID was read
            ' from settings. Only then does the device get the client's location and foreign
            ' data get refreshed.
            If m_oClientData.SettingsGeneral.LocationID <> m_iClientLocationID Then
                m_oInterlock.ClientLocationId = m_iClientLocationID

                If m_oClientData.IsOnline Then
                    m_oClientData.GetDataStatic().UpdateStaticData(m_iClientLocationID, False)
                    'Keep the snapshot up to date when the data location changes
                    dataLocation.UpdateSnapshotsForeign(m_iClientID)
                    ' m_iInstallStatus is not reset here. The Select Case below takes the
                    ' status from this refreshed result.
                    installedDevicesDR =
                        CheckForInstall(m_sSerialNumber, m_oInterlock.RelaySerialNumber,
                                        m_oInterlock.CameraSerialNumber)
                End If
            End If

            ' This brand check is made only online. A mismatch disconnects the device, closes
            ' the form and fails the connect.
            If m_oClientData.IsOnline AndAlso
               m_oClientData.LSWebService.QS_GetClientBrandID(m_oClientData.DataWebSession, m_iClientID,
                                                              m_oClientData.GetJurisdictionID()) <>
               m_oClientData.LoginDR.BrandId Then
                MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.DlgErr_WrongDevice))
                m_oInterlock.Disconnect()
                Close()
                Return False
            End If

            If m_oClientData.IsOnline AndAlso TypeOf m_oInterlock Is FC250 Then
                Dim brandId =
                    m_oClientData.LSWebService.QS_GetClientBrandID(m_oClientData.DataWebSession, m_iClientID,
                                                                   m_oClientData.GetJurisdictionID())


                ' Alremex requires the ALREMEX manufacturing config and CydeZo the CYDEZO one.
                ' Any other brand passes this check.
                If brandId = PlusDomain.BrandID.Alremex AndAlso CType(m_oInterlock, FC250).manufacturerID <> L250_DLL.Protocol.Engineering.ManufacturingConfig.ALREMEX Then
                    MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.DlgErr_WrongVsn_Draralio))
                    m_oInterlock.Disconnect()
                    Close()
                    Return False
                ElseIf brandId = PlusDomain.BrandID.CydeZo AndAlso CType(m_oInterlock, FC250).manufacturerID <> L250_DLL.Protocol.Engineering.ManufacturingConfig.CYDEZO Then
                    MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.DlgErr_WrongVsn_LSA))
                    m_oInterlock.Disconnect()
                    Close()
                    Return False
                End If
            End If

            Dim clientSnapshots As List(Of cOfflineSnapshotDR) = dataLocation.GetSnapshotsForClient(m_iClientID)

            ' Online, an empty snapshot list is refreshed from the server once and read again.
            ' If it is still empty the connect fails.
            If m_oClientData.IsOnline AndAlso clientSnapshots.Count <= 0 Then
                'If the device is connected to the internet attempt to update
                'the data at the upstream server.
                dataLocation.UpdateSnapshotsForeign(m_iClientID)

                clientSnapshots = dataLocation.GetSnapshotsForClient(m_iClientID)
                If clientSnapshots Is Nothing OrElse clientSnapshots.Count = 0 Then
                    MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.DlgErr_MissingRecord) & m_iClientID.ToString &
                           m_oClientData.LangResource.GetTextC(ResTextClient.DlgErr_MissingRecordCont),
                           MsgBoxStyle.OkOnly,
                           m_oClientData.LangResource.GetTextC(ResTextClient.DlgErr_MissingRecordTitle))
                    Return False
                End If

            ElseIf Not m_oClientData.IsOnline AndAlso clientSnapshots.Count <= 0 AndAlso
               m_oClientData.GetClientLocal(m_iClientID, m_iClientLocationID) Is Nothing Then
                'Exit if disconnected and the client data could not be read from the local database.
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.DlgErr_MissingRecord) & m_iClientID.ToString &
                       m_oClientData.LangResource.GetTextC(ResTextClient.DlgErr_MissingRecordCont),
                       MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.DlgErr_MissingRecordTitle))
                Return False
            End If

            UpdateVehicleSnapshot(m_oInterlock.HandsetSerialNumber)

            'The first snapshot is the most current in the list
            m_oClientSnapshot = clientSnapshots.FirstOrDefault

            m_iClientFeeGroupTypeID = clientSnapshots.First.FeeGroupTypeID
            'The camera is a required accessory in jurisdictions that require it.
            Dim bCameraRequired As Boolean = (m_oClientData.GetJurDO.CameraRequired OrElse
                                              m_iClientFeeGroupTypeID = FeeGroupTypeID.VID OrElse
                                              m_iClientFeeGroupTypeID = FeeGroupTypeID.VIDR OrElse
                                              m_iClientFeeGroupTypeID = FeeGroupTypeID.Special)

            '=====[ Direct pay check ]============================================================================================================
            If m_oClientData.IsOnline Then
                ' The direct pay result only shows a message and never blocks. Offline, the
                ' snapshot's ClientHasActiveCard flag is used instead.
                If m_oClientData.LSWebService.CheckForInvoiceDirectPay(m_oClientData.DataWebSession, m_iClientID,
                                                                       m_oClientData.GetJurisdictionID(),
                                                                       m_oClientData.LoginDR.WebUserID) = True Then
                    MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.DlgMsg_ServiceFeeRequired))
                End If
            ElseIf m_oClientSnapshot.ClientHasActiveCard Then
                MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.DlgMsg_ServiceFeeRequired))
            End If
            '=====================================================================================================================================

            If m_oClientData.GetJurisdictionID() = JurisdictionID.Washington Then
                ' Both answers are saved to the snapshot and, when online, to the server.
                ' Answering No therefore clears an earlier indigent status.
                Dim indigent As Windows.Forms.DialogResult = MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.DlgMsg_IndigentConfirm),
                                                                            m_oClientData.LangResource.GetTextC(ResTextClient.DlgErrTitle_IndigentConfirm),
                                                                            MessageBoxButtons.YesNo)
                If indigent = Windows.Forms.DialogResult.Yes Then
                    m_oClientSnapshot.Indigent = True
                    If m_oClientData.IsOnline Then
                        m_oClientData.LSWebService.SetClientIndigentStatus(m_oClientData.DataWebSession, m_iClientID, m_oClientData.GetJurisdictionID(), m_oClientData.LoginDR.WebUserID, True)
                    End If
                Else
                    m_oClientSnapshot.Indigent = False
                    If m_oClientData.IsOnline Then
                        m_oClientData.LSWebService.SetClientIndigentStatus(m_oClientData.DataWebSession, m_iClientID, m_oClientData.GetJurisdictionID(), m_oClientData.LoginDR.WebUserID, False)
                    End If
                End If

            End If

            ' bCameraRequired was worked out from the fee group before this reclassification,
            ' so switching to Special does not make a camera required on this connect. Because
            ' of the ElseIf, an SD client with a camera also skips the camera-required checks
            ' below.
            If m_iClientFeeGroupTypeID = FeeGroupTypeID.SD AndAlso m_oInterlock.CameraConnected Then
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.DlgErr_SpecialDCanNotConnectCamera))
                m_iClientFeeGroupTypeID = FeeGroupTypeID.Special
            ElseIf bCameraRequired Then
                '=====[ Camera required ]====================================================================================================

                'NOTE - Override for VID 800 device problem.
                'Clients are being attached to VID 800 devices in some jurisdictions.
                If TypeOf (m_oInterlock) Is FC250 Then
                    ' An FC250 needs the camera connected unless this is a handset-only
                    ' service.
                    If Not (bHSOnlyService OrElse m_oInterlock.CameraConnected) Then
                        MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.DlgErr_IncompleteService))
                        Return False
                    End If
                End If
                If TypeOf (m_oInterlock) Is FC100 Then
                    ' An FC100 passes only when its serial starts with "FI".
                    If Not m_sSerialNumber.StartsWith("FI") Then
                        MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.DlgErr_CamsNotConnectedInService))

                        Return False
                    End If
                End If
            End If
            '=====================================================================================================================================

            'This is necessary in case the client snapshot is updated in the data collection. that can occur between the
            'two calls to checkforinstall.  the first one must be made to verify the client is connected to the unit
            'therefore known at the server.
            If iVehicleID <> m_iClientID Or m_oClientData.IsOnline = False Then
                installedDevicesDR =
                    CheckForInstall(m_sSerialNumber, m_oInterlock.RelaySerialNumber, m_oInterlock.CameraSerialNumber)
                m_iInstallStatus = installedDevicesDR.ServiceVerifyInstallDR.Status
            End If

            '=====[ Show any system messages ]===================================================================================================
            m_fMainForm.ShowSystemMessages(m_iClientID, SystemMessageTypeID.Client, m_fMainForm,
                                           m_iClientLocationID, False)
            ' Vehicle messages use the vehicle ID from the latest install result.
            m_fMainForm.ShowSystemMessages(installedDevicesDR.ServiceVerifyInstallDR.InstalledVehicleID,
                                           SystemMessageTypeID.Vehicle,
                                           m_fMainForm, m_iClientLocationID, False)
            '===============================================================================================================================

            Select Case installedDevicesDR.ServiceVerifyInstallDR.Status
                Case InstallStatusID.Installed
                    m_iInstallStatus = InstallStatusID.Installed
                    'Valid in all cases - write to database.
                    'Set install status var.

                Case InstallStatusID.InInventory
                    m_iInstallStatus = InstallStatusID.InInventory
                    'Base logic here for a new or pre-used unit.
                    'Do nothing and begin service

                Case InstallStatusID.NotInstalled
                    MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.DlgErr_DeviceNotInstalled) & " " &
                           m_sSerialNumber & " " &
                           m_oClientData.LangResource.GetTextC(ResTextClient.DlgErr_DeviceNotInstalledEnd),
                           MsgBoxStyle.Exclamation, m_oClientData.LangResource.GetTextC(ResTextClient.MsgTitle_Install))
                    tbutSelectClient.Enabled = True
                    Return False

                Case InstallStatusID.RemovedFromInstalledVehicle 'Removed from this vehicle but still installed
                    If MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.DlgErr_DeviceNotInstalled) &
                              " " &
                              m_sSerialNumber &
                              " " &
                              m_oClientData.LangResource.GetTextC(ResTextClient.DlgErr_DeviceNotInstalledCont) & vbCrLf &
                              m_oClientData.LangResource.GetTextC(ResTextClient.DlgMsg_CreateServiceForUninstallDevice),
                              MsgBoxStyle.YesNo,
                              m_oClientData.LangResource.GetTextC(ResTextClient.MsgTitle_Install)) = MsgBoxResult.Yes Then
                        ' The log is downloaded and the device cleaned only when the device
                        ' holds a nonzero client ID.
                        If Not m_oInterlock.ClientID = 0 Then
                            DownloadLogAndCleanDevice(True)
                        End If

                        m_iInstallStatus = InstallStatusID.RemovedFromInstalledVehicle
                    Else
                        tbutSelectClient.Enabled = True
                        Return False
                    End If

                Case InstallStatusID.ReInstall
                    ' A ReInstall whose vehicle is among AvailableVehicleIDs goes ahead with
                    ' m_iInstallStatus left as it was. Any other vehicle gets the same prompt
                    ' as a unit removed from its vehicle.
                    If Not installedDevicesDR.ServiceVerifyInstallDR.AvailableVehicleIDs.Contains(m_iVehicleID) Then
                        If MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.DlgErr_DeviceNotInstalled) &
                                  " " &
                                  m_sSerialNumber &
                                  " " &
                                  m_oClientData.LangResource.GetTextC(ResTextClient.DlgErr_DeviceNotInstalledCont) &
                                  vbCrLf &
                                  m_oClientData.LangResource.GetTextC(ResTextClient.DlgMsg_CreateServiceForUninstallDevice),
                                  MsgBoxStyle.YesNo,
                                  m_oClientData.LangResource.GetTextC(ResTextClient.MsgTitle_Install)) = MsgBoxResult.Yes Then
                            If Not m_oInterlock.ClientID = 0 Then
                                DownloadLogAndCleanDevice(True)
                            End If

                            m_iInstallStatus = InstallStatusID.RemovedFromInstalledVehicle
                        Else
                            tbutSelectClient.Enabled = True
                            Return False
                        End If
                    End If
            End Select

            '===[ Camera recall check ]=================================================================================
            If m_oClientData.IsOnline AndAlso m_oInterlock.CameraConnected = False AndAlso
               m_oClientData.LSWebService.CheckInstalledCameraForRecall(m_oClientData.DataWebSession, m_iVehicleID) = True Then
                MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.DlgMsg_ReCallCameraNotConnected))
                m_oInterlock.Disconnect()
                Return False

            End If
            '===[ Relay recall check ]=================================================================================
            If m_oClientData.IsOnline AndAlso m_oInterlock.RelayConnected = False AndAlso
               m_oClientData.LSWebService.CheckInstalledRelayForRecall(m_oClientData.DataWebSession, m_iVehicleID) = True Then
                MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.DlgMsg_ReCallV850NotConnected))
                m_oInterlock.Disconnect()
                Return False

            End If
            '===================================================================================================================================

            If TypeOf (m_oInterlock) Is FC250 Then

                ' The server snapshot is refreshed, but clientSnapshots is not read again, so
                ' the list fetched earlier is still used below.
                If m_oClientData.IsOnline Then
                    dataLocation.UpdateSnapshotsForeign(m_iClientID)
                End If

                ' The device gets UnifiedOptionID from the last snapshot in the list, and the
                ' options file is checked against the first.
                m_oInterlock.UnifiedOptionId = clientSnapshots.Last.UnifiedOptionID
                m_oDeviceSettings = New BRIDEVEL_DeviceCommon.cDeviceOptionDR()
                'Device options file
                CheckUnifiedOptionFile(clientSnapshots.First.UnifiedOptionID)

                m_oInterlock.CameraRequired = bCameraRequired

                'If the vehicle ID has never been loaded then write the vehicle information to the unit.
                Dim iVID As Long = 0
                Dim clientInfoDR = m_oInterlock.GetClientInfo
                ' TryParse leaves iVID at 0 when VehicleID is empty or not numeric. Such a
                ' device is treated as never loaded, but client info is written only while the
                ' unit is InInventory.
                Long.TryParse(clientInfoDR.VehicleID, iVID)
                If iVID = 0 AndAlso m_iInstallStatus = InstallStatusID.InInventory Then
                    Dim cidr As New cClientInfoDR
                    cidr.FirstName = m_sClientFirstName
                    cidr.LastName = m_sClientLastName
                    cidr.MiddleName = m_sClientMiddleName
                    cidr.LocationID = CType(m_iClientLocationID, String)
                    cidr.Odometer = CType(m_iOdometer, String)
                    cidr.Suffix = m_sClientSuffix
                    cidr.VehicleID = CType(m_iVehicleID, String)

                    m_oInterlock.SetClientInfo(cidr)
                End If
            End If

            'set the name of the options file at the service level
            m_optionsFile = GetOptionFilePath(m_iClientID, m_iVehicleID)

            ' The handset must still report the serial this session was opened with, or the
            ' device is disconnected.
            If Not m_bNoComm AndAlso m_oInterlock.HandsetSerialNumber <> m_sSerialNumber Then
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.DlgErr_InvalidSerialNumber) & m_sSerialNumber,
                       MsgBoxStyle.OkOnly)
                Disconnect(True)

                Return False
            End If

            If Not bHSOnlyService Then
                ' Install verification uses this location's forced relay settings.
                ' Handset-only service skips it and shows the digital unit message instead.
                If Not m_oInterlock.VerifyInstallation(m_oLocationMe.StarterRelayForce,
                                                       m_oLocationMe.HornRelayForce,
                                                       m_oLocationMe.LightRelayForce) Then
                    m_oInterlock.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(ResTextClient.DlgErr_InstallVerificationFailed),
                                                     False)
                    Disconnect(True)
                    Return False
                End If
            Else
                m_oInterlock.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(ResTextClient.DlgMsg_digitalUnit),
                                                 False)
            End If

            'No photos for this conviction state
            If m_oClientSnapshot.ConvictionStateID = PlusDomain.RegionID.MA_STATE Then
                ' Photos are turned off in both places, so neither the form nor the device
                ' downloads them.
                m_bDownloadPhotos = False
                m_oInterlock.DownloadPhotos = False
            End If

            ' Run stability swap rule checks.
            m_oClientData.WriteLLF("DBG - Checking stability swap rules. Client conv. state: " &
                                   m_oClientSnapshot.ConvictionStateID)
            ' Or is not short-circuit, so every condition is evaluated. These rules only write
            ' to the log and never stop the connect. A count of 2 writes both log lines.
            If m_oClientData.IsOnline AndAlso (m_oClientData.GetJurisdictionID() = JurisdictionID.NorthCarolina _
                Or m_oClientSnapshot.ConvictionStateID = PlusDomain.RegionID.VA_STATE _
                Or m_oClientSnapshot.DLState = "VA") Then

                Dim iFailedStabilities As Integer = m_oClientData.LSWebService.FailedStabilitiesInLastSixMonths(m_oClientData.DataWebSession,
                                                            m_oInterlock.HandsetSerialNumber, m_oClientData.GetJurisdictionID)
                m_oClientData.WriteLLF("DBG - Num Failed Stabilities: " & iFailedStabilities)

                If iFailedStabilities >= 2 Then
                    m_oClientData.WriteLLF("VA rules would have causes a non-connect here.")
                End If
                If iFailedStabilities >= 1 Then
                    m_oClientData.WriteLLF("DBG - Failed stability would have cause a swap on the next failed stability.")
                End If

            End If

            ' Both IDs are set to the current location. This overwrites the client location
            ' that may have been assigned to the device above.
            m_oInterlock.LocationID = m_oClientData.GetLocationIDCur()
            m_oInterlock.ClientLocationId = m_oClientData.GetLocationIDCur()

            ' AndAlso keeps GetHandsetStatus from being called unless this is a handset-only
            ' FC250 at firmware 1115 or later. A last known camera serial of zero falls
            ' through to the server query below.
            If bHSOnlyService = True AndAlso TypeOf (m_oInterlock) Is FC250 AndAlso
                CType(m_oInterlock, FC250).HandsetFirmwareVersion >= 1115 AndAlso
                CType(m_oInterlock, FC250).GetHandsetStatus.lastKnownCameraSerialNumber <> 0 Then 'force uoid update from device; build 5771

                m_bHasCameraInstalled = True

                'bug 5661 if a 660 device is not locked down and a user connects it to FC250 connected with SRCAM
                'this device will be detect as digitalUnit type (InstallStatus=navy) but m_bHasCameraInstalled will be False
                'this is because the old fw (before fix) does not record the last known Cam serial number. hence the need to call QS_IsCameraInstalled
            ElseIf bHSOnlyService = True Then
                ' When the service is not handset-only, m_bHasCameraInstalled keeps whatever
                ' value it already had.
                m_bHasCameraInstalled = m_oClientData.LSWebService.IsCameraInstalled(m_oClientData.DataWebSession, m_oInterlock.VehicleID)
            End If

            If Not m_bNoComm Then
                If m_iInstallStatus = InstallStatusID.InInventory OrElse
                   m_iInstallStatus = InstallStatusID.Installed Then

                    ' This blocks the calling thread for 5 seconds (5000 ms) before the event
                    ' log is read.
                    Thread.Sleep(5000)
                    ' These device types, and C5X, call ViewEventlog with the last two flags
                    ' False. All other types pass True for both.
                    If m_oInterlock.DeviceType = eDeviceType.FC500 _
                        Or m_oInterlock.DeviceType = eDeviceType.HS420 _
                        Or m_oInterlock.DeviceType = eDeviceType.HS430 _
                        Or m_oInterlock.DeviceType = eDeviceType.HS425 Then

                        ' OnEventlogViewComplete runs here only when ViewEventlog returns
                        ' False.
                        If Not ViewEventlog(False, True, False, False) Then 'without photos or the last image
                            OnEventlogViewComplete()
                        End If

                    ElseIf m_oInterlock.DeviceType = eDeviceType.C5X Then
                        If Not ViewEventlog(False, True, False, False) Then 'without photos or the last image
                            OnEventlogViewComplete()
                        End If
                    Else
                        If Not ViewEventlog(False, True, True, True) Then
                            OnEventlogViewComplete()
                        End If
                    End If
                Else
                    ' Statuses other than InInventory and Installed skip the event log view.
                    OnEventlogViewComplete()
                End If
            Else 'No comm offline functionality - skip eventlog view
                OnEventlogViewComplete()
            End If

            'Verify client suspension status.
            CheckProgSuspendDate(m_iClientID)

            ' The region rules must be assigned before GetRule reads from them.
            m_oInterlock.RegionRules = m_oClientData.GetRegionRules(m_oClientSnapshot.ConvictionStateID,
                                                                    m_oClientSnapshot.ConvictionCountyID)

            Dim oRegionRule As RegionRuleDetailDR = m_oInterlock.GetRule(eRegionRuleID.CheckForCamera)

            ' With no CheckForCamera rule, m_bCameraTypeCheck keeps its earlier value.
            If Not oRegionRule Is Nothing Then
                m_bCameraTypeCheck = CBool(oRegionRule.Value)
            End If

        Catch ex As ObjectDisposedException
            ' A disposed object during the connect is reported and the connect fails.
            MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.DlgMsg_error))
            Return False
        End Try
        Return True
    End Function
    '***************************************************************
    '* End Sub OnConnect
    '***************************************************************


#End Region


End Class
