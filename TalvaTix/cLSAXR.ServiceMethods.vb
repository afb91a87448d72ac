Imports System.IO
Imports PlusDeviceHandler.cBRIDEVELDevice
Imports PlusDeviceHandler.cPlusDevice
Imports SerDeviceComm.cXDevice_Control.eControlState
Imports SerDeviceComm.cXDevice_Control.eCameraState
Imports SerDeviceComm.cSuperDevice_Control.eConnectionStatus
Imports ComponentGo.Rows
Imports PlusDomain
Imports PlusDataTransfer
Imports SerDeviceComm
Imports SerDeviceComm.cDevice_Control
Imports SerDeviceComm.cXDevice_Control

Partial Public Class cLSAXR

#Region " Member Vars "

#Region " Constants "

#End Region

#Region " Enums "

#End Region


#End Region

#Region " Firmware Methods "

    ''' <summary>
    ''' Returns "FAILED" only when a forced camera update fails and the retry is declined or also
    ''' fails. Every other outcome returns an empty string, including no update, a relay connection
    ''' failure and handset results. InstallRelay only aborts on "FAILED".
    ''' </summary>
    Public Function CheckForFirmwareUpdate(Optional ByVal oDeviceOptions As BRIDEVEL_DeviceCommon.cDeviceOptionDR = Nothing, Optional ByVal oClientOptions As BRIDEVEL_DeviceCommon.cClientOptionDR = Nothing, Optional ByRef sRelaySerial As String = Nothing) As String

        Dim bCameraUpdate As Boolean = False
        Dim mDataStatic = m_oClientData.GetDataStatic
        Dim mXRefList = mDataStatic.GetFirmwareRevisionXrefList(m_oClientData.SettingsGeneral.LocationID)

        ' With no cross-reference rows for this location, no component is updated and the result
        ' is an empty string.
        If mXRefList.Count = 0 Then Return String.Empty

        Dim eCurrentDeviceType As BRIDEVEL_DeviceCommon.eDeviceType = DeviceType

        Select Case eCurrentDeviceType

            Case BRIDEVEL_DeviceCommon.eDeviceType.A2LA
                Return String.Empty

            Case Else

                'Check if the camera has a new firmware update
                If CameraConnected Then
                    'Compare firmware
                    Dim iCameraRevisionID = GetCameraFirmwareRevisionID()
                    ' A cross-reference row applies when its NewFirmwareRevisionID equals the
                    ' revision the camera reports. Only the first matching row is read, and an
                    ' update runs only if its ForceUpdate flag is set. The same lookup is used for
                    ' the relay and the handset.
                    Dim mCameraXRef = (From FRDR As PlusDataTransfer.cFirmwareRevisionXREF_OfflineListDR In mXRefList Where FRDR.NewFirmwareRevisionID = iCameraRevisionID).ToList
                    If mCameraXRef.Count > 0 Then
                        If mCameraXRef(0).ForceUpdate Then
                            bCameraUpdate = UpdateCameraFirmware()
                            'If the camera firmware failed, display an option to run once more to try again
                            If Not bCameraUpdate Then
                                ' A failed camera update gets exactly one retry, and only if the
                                ' user answers Yes.
                                If MsgBoxResult.Yes = MsgBox("Camera Firmware Update failed. Would you like to attempt the update again?", MsgBoxStyle.YesNo, "Plus - Camera Firmware Update") Then
                                    bCameraUpdate = UpdateCameraFirmware()
                                    If Not bCameraUpdate Then
                                        Return "FAILED"
                                    End If
                                Else
                                    Return "FAILED"
                                End If
                            End If
                        End If
                    End If
                End If

                'Skip the relay and handset update in the app (To be done when the Plus SW is open)
                If Not bCameraUpdate And eCurrentDeviceType <> BRIDEVEL_DeviceCommon.eDeviceType.None Then Return String.Empty

                ' Reached only when the camera was updated or the device type is None. Any other
                ' type returns before this point, so its relay and handset are not checked here.
                ' The relay state is saved before switching so communications are switched back
                ' only when this method switched them.
                Dim oRelayConnected As Object = RelayConnected

                If Not oRelayConnected Then
                    If Not SwitchDeviceCommunications(True) Then
                        MsgBox("Could not connect to relay.", MsgBoxStyle.Critical, "Relay - Update Firmware")
                        Return String.Empty
                    End If
                End If

                Dim bUpdate As Boolean = False

                'Check if the relay has a new firmware update
                If RelayConnected Then
                    'Compare firmware
                    Dim iRelayRevisionID = GetRelayFirmwareRevisionID()
                    m_oDevice.DeviceStatus("Checking for relay update (Current firmware revision" & iRelayRevisionID & ")")
                    Dim mRelayXRef = (From FRDR As PlusDataTransfer.cFirmwareRevisionXREF_OfflineListDR In mXRefList Where FRDR.NewFirmwareRevisionID = iRelayRevisionID).ToList
                    If mRelayXRef.Count > 0 Then
                        If mRelayXRef(0).ForceUpdate Then
                            bUpdate = UpdateRelayFirmware()
                            ' Waits five seconds after every forced relay update attempt, whether
                            ' it succeeded or not.
                            Threading.Thread.Sleep(5000)
                        End If
                    End If
                End If

                ' Relay options are re-uploaded only after a successful relay update and when all
                ' three optional arguments were supplied. The parameterless call in InstallRelay
                ' never re-uploads them.
                If bUpdate AndAlso oDeviceOptions IsNot Nothing AndAlso oClientOptions IsNot Nothing AndAlso sRelaySerial IsNot Nothing Then
                    If Not UploadRelayOptionsFirmwareUpdate(oDeviceOptions, oClientOptions, sRelaySerial) Then
                        MsgBox("Error uploading relay options")
                    End If
                End If

                ' Switches back to the handset only if the relay was not already connected on
                ' entry. The handset check below needs that connection.
                If Not oRelayConnected Then
                    If Not SwitchDeviceCommunications(False) Then
                        MsgBox("Could not connect to handset.", MsgBoxStyle.Critical, "Relay - Update Firmware")
                        Return String.Empty
                    End If
                End If


                'Check if the handset has a new firmware update
                If HandsetConnected Then
                    'Compare firmware
                    Dim iHandsetRevisionID = GetHandsetFirmwareRevisionID()
                    Dim mHandsetXRef = (From FRDR As PlusDataTransfer.cFirmwareRevisionXREF_OfflineListDR In mXRefList Where FRDR.NewFirmwareRevisionID = iHandsetRevisionID).ToList
                    If mHandsetXRef.Count > 0 Then
                        If mHandsetXRef(0).ForceUpdate Then
                            ' The handset update result is not checked and does not affect the
                            ' return value.
                            UpdateHandsetFirmware()
                            Threading.Thread.Sleep(5000)
                        End If
                    End If
                End If

                Return String.Empty

        End Select


    End Function

#End Region


#Region " Install Methods "

    ''' <summary>
    ''' Performs the install on the device.  Relay and handset firmware updates are not installed directly during this method (a call is made to check whether the connected components firmware should be updated).  The dates, odometer, client name, etc. will be programmed into the device.
    ''' </summary>
    Public Function Install(ByVal bIncludeCalibration As Boolean, ByVal iClientID As Long,
                            ByVal dtNextServiceDate As DateTime,
                            ByVal iOdometer As Integer,
                            ByVal oDeviceOptions As BRIDEVEL_DeviceCommon.cDeviceOptionDR,
                            ByVal oClientOptions As BRIDEVEL_DeviceCommon.cClientOptionDR,
                            ByVal sFirstName As String, ByVal sMiddleName As String, ByVal sLastName As String,
                            ByVal sSuffixName As String,
                            ByRef sRelaySerial As String,
                            ByVal sSerialNumber As String,
                            ByVal iLocationID As Integer,
                            ByVal sPhoneNumber As String,
                            ByVal oCal As cCalibrationProperties,
                            ByVal bStarterTest As Boolean,
                            ByVal bHornTest As Boolean,
                            ByVal iVehicleID As Long) As eLSAXReturn

        ' A client ID other than "0" or empty means the device still holds a client. Its event log
        ' is downloaded before ClearClientInfo so that data is not lost. If the download fails,
        ' the install is cancelled and nothing is cleared.
        Dim sExistingID As String = m_oDevice.ClientID
        If Not (sExistingID = "0" Or sExistingID = String.Empty) Then
            m_oDevice.DeviceStatus("Device contains client information")

            'Download existing device settings to avoid message that we may be giving info to the wrong customer
            If DownloadEventLog(EventLogServiceID.GeneralService, True, False, False) Then
                m_oDevice.ClearClientInfo()
            Else
                m_oDevice.DeviceStatus("Unable to download existing client information")
                Return eLSAXReturn.Cancel
            End If
        End If

        'Install Relay first (and update the firmware)
        If Not InstallRelay(oDeviceOptions, oClientOptions, sRelaySerial) Then
            ' The relay step runs before any client fields are written. A failure here therefore
            ' leaves the device's existing state as it was.
            Return eLSAXReturn.Cancel
        End If

        'Check to see if customer changed devices midstream
        If m_oDevice.SerialNumber <> sSerialNumber Then 'Old serial number matches orig version
            'THIS DEVICE IS WRONG!
            m_oDevice.DeviceStatus("Failed to complete service with original device")
            ' The serial is checked after the relay step because that step switches communications
            ' to the relay and back. A different handset may be connected afterwards.
            Return eLSAXReturn.Cancel
        End If

        'Clear existing device settings because we're going to install the device in a clean state.
        If bIncludeCalibration Then
            ' Logs are cleared only when calibration is part of the install.
            m_oDevice.ClearEventLog()
            m_oDevice.ClearPhotoLog()
        End If

        ' Client fields are written before PlusInstall. From here on, every failure path calls
        ' ClearClientInfo so the device is not left partly assigned.
        m_oDevice.ClientID = iClientID
        m_oDevice.VehicleID = iVehicleID
        m_oDevice.LocationID = iLocationID
        m_oDevice.FirstName = sFirstName
        m_oDevice.MiddleName = sMiddleName
        m_oDevice.LastName = sLastName
        m_oDevice.SuffixName = sSuffixName
        m_oDevice.RelaySerialNumber = sRelaySerial
        m_oDevice.ProgramNumber = " "
        m_oDevice.Odometer = iOdometer

        If Not PlusInstall(oCal, bIncludeCalibration, sSerialNumber, bStarterTest, bHornTest) Then
            m_oDevice.DeviceStatus("Plus installation failed")
            m_oDevice.ClearClientInfo()
            Return eLSAXReturn.Cancel
        End If

        'Check to see if customer changed devices midstream
        If m_oDevice.SerialNumber <> sSerialNumber Then 'Old serial number matches orig version
            'THIS DEVICE IS WRONG!
            m_oDevice.DeviceStatus("Failed to complete service with original device")
            ' Unlike the check before client fields were written, this mismatch also clears the
            ' client info.
            m_oDevice.ClearClientInfo()
            Return eLSAXReturn.Cancel
        End If

        If m_oDevice.DeviceType = BRIDEVEL_DeviceCommon.eDeviceType.Plus And m_oDevice.CameraConnected Then
            SaveClientImage()
        End If

        ' The install event log is taken after calibration and before options are uploaded.
        If Not DownloadEventLog(EventLogServiceID.Install, False, False, False) Then
            m_oDevice.DeviceStatus("Plus installation failed")
            m_oDevice.ClearClientInfo()
            Return eLSAXReturn.Cancel
        End If

        ' oDeviceOptions must not be Nothing; its Settings are read here.
        m_oDevice.OptionFile = oDeviceOptions.Settings.OptionSettingID

        m_oDevice.DeviceStatus("Uploading Device Options...")
        If Not m_oDevice.SetDeviceOptions(oDeviceOptions) Then
            m_oDevice.DeviceStatus("Failed to upload device options")
            m_oDevice.ClearClientInfo()
            Return eLSAXReturn.Cancel
        End If

        'Save client options
        m_oDevice.DeviceStatus("Uploading Client Options...")
        If Not m_oDevice.SetClientOptions(oClientOptions) Then
            m_oDevice.DeviceStatus("Failed to upload client options")
            m_oDevice.ClearClientInfo()
            Return eLSAXReturn.Cancel
        End If

        If m_oDevice.DeviceType = BRIDEVEL_DeviceCommon.eDeviceType.Plus And m_oDevice.CameraConnected Then
            m_oDevice.DeviceStatus("Uploading Camera Options...")
            If Not m_oDevice.SetCameraSerialNumber(sSerialNumber) Then
                m_oDevice.DeviceStatus("Failed to upload camera options")
                m_oDevice.ClearClientInfo()
                Return eLSAXReturn.Cancel
            End If
        End If


        'Apply a sleep so that the Plus SW can catch up.  Currently SetCameraSerialNumber to the SerDevice which currently returns success immediately and then a delegate function is called to save off values in a different thread.
        'See SerDeviceComm.HandleDeviceEvent and eSuperDeviceEvent.ControlDataReady.
        'This seems to be an issue within the SerDevice Comm only
        Threading.Thread.Sleep(1000)


        Dim sAppFirmwareVersion As String = m_oDevice.FirmwareVersion

        ' The service date is written last. A failure clears the client info and cancels the whole
        ' install.
        If Not SetServiceDate(dtNextServiceDate) Then
            m_oDevice.DeviceStatus("Failed to set service date")
            m_oDevice.ClearClientInfo()
            Return eLSAXReturn.Cancel
        End If

        m_oDevice.DeviceStatus("Install Complete")
        Return eLSAXReturn.Success

    End Function

    Public Function InstallRelay(ByVal oDeviceOptions As BRIDEVEL_DeviceCommon.cDeviceOptionDR, ByVal oClientOptions As BRIDEVEL_DeviceCommon.cClientOptionDR, ByRef sRelaySerial As String) As Boolean

        ' A2LA devices skip relay setup. For None, only the firmware check runs and the relay
        ' serial is read back. All other types program the relay directly.
        Select Case m_oDevice.DeviceType

            Case BRIDEVEL_DeviceCommon.eDeviceType.A2LA
                Return True

            Case BRIDEVEL_DeviceCommon.eDeviceType.None

                CheckForFirmwareUpdate()
                sRelaySerial = m_oDevice.RelaySerialNumber

                Return True

            Case Else

                If Not SwitchDeviceCommunications(True) Then
                    MsgBox("Could not connect to relay.", MsgBoxStyle.Critical, "ERROR")
                    Return False
                End If

                ' Only a failed camera update aborts relay setup. Relay and handset update results
                ' do not.
                If CheckForFirmwareUpdate(oDeviceOptions, oClientOptions, sRelaySerial) = "FAILED" Then
                    SwitchDeviceCommunications(False)
                    Return False
                End If

                ' This runs while communications are switched to the relay.
                m_oDevice.ClearEventLog()

                ' oDeviceOptions is dereferenced here, so callers must pass a non-Nothing value.
                m_oDevice.OptionFile = oDeviceOptions.Settings.OptionSettingID

                m_oDevice.DeviceStatus("Uploading Options File...")
                Dim bSuccess As Boolean = True

                If Not IsNothing(oDeviceOptions) Then
                    bSuccess = m_oDevice.SetDeviceOptions(oDeviceOptions)
                End If

                ' Client options are uploaded only if the device options upload succeeded or was
                ' skipped.
                If bSuccess Then
                    m_oDevice.DeviceStatus("Uploading Client Options ...")
                    bSuccess = m_oDevice.SetClientOptions(oClientOptions)
                End If

                ' The clock is synced while communications are still on the relay.
                m_oDevice.SyncClock()

                ' sRelaySerial is refreshed from the device only when the caller passed a
                ' non-Nothing value.
                If Not IsNothing(sRelaySerial) Then
                    sRelaySerial = m_oDevice.RelaySerialNumber
                End If

                ' Communications must be returned to the handset before the caller continues with
                ' handset operations.
                If Not SwitchDeviceCommunications(False) Then
                    MsgBox("Could not connect to handset.", MsgBoxStyle.Critical, "ERROR")
                    Return False
                End If

                FixDisposedDevice()
                Return bSuccess

        End Select


    End Function

#End Region

#Region " Monitor Methods "

    ''' <summary>
    ''' Monitors the including calibration,next service date, odometer, device options, client options, and first/middle/last names.
    ''' </summary>
    Public Function Monitor(ByVal bIncludeCalibration As Boolean, ByVal dtNextServiceDate As DateTime,
                            ByVal iOdometer As Integer,
                            ByVal oClientOptions As BRIDEVEL_DeviceCommon.cClientOptionDR, ByVal iClientID As Long,
                            ByVal sFirstName As String, ByVal sMiddleName As String, ByVal sLastName As String,
                            ByVal sSuffixName As String,
                            ByVal oDeviceOptions As BRIDEVEL_DeviceCommon.cDeviceOptionDR,
                            ByVal sSerialNumber As String,
                            ByVal oCal As cCalibrationProperties,
                            ByVal bDualStability As Boolean,
                            ByVal bStarterTest As Boolean, ByVal bHornTest As Boolean, ByVal iVehicleID As Long, ByVal iLocationID As Integer, Optional ByVal bServiceRetry As Boolean = False) As eLSAXReturn

        Dim iReturn As eLSAXReturn

        'Monitor Calibration
        iReturn = PlusMonitor(oCal, bIncludeCalibration, bServiceRetry, sSerialNumber, bDualStability, bStarterTest, bHornTest)
        ' ForceSwapIn clears the client info and is returned unchanged so the caller can do the
        ' swap in and swap out. Any other non-success result is passed back as is.
        If iReturn = eLSAXReturn.ForceSwapIn Then
            'call swap in followed by a swap out.
            m_oDevice.ClearClientInfo()
            Return iReturn
        ElseIf iReturn = eLSAXReturn.Cancel Then
            m_oDevice.DeviceStatus("Failed to complete service with original device")
            Return iReturn
        ElseIf iReturn <> eLSAXReturn.Success Then
            Return iReturn
        End If

        'Check to see if customer changed devices midstream
        If m_oDevice.SerialNumber <> sSerialNumber Then 'Old serial number matches orig version
            'THIS DEVICE IS WRONG!
            m_oDevice.DeviceStatus("Failed to complete service with original device")
            ' In Monitor, a serial mismatch forces a swap out and returns ForceSwapIn. Install,
            ' SendMail and SwapIn return Cancel instead.
            PlusSwapOut(True, False, False)
            Return eLSAXReturn.ForceSwapIn
        End If

        ' The return value is ignored, so a failed camera update does not stop the monitor.
        CheckForFirmwareUpdate(oDeviceOptions, oClientOptions, RelaySerialNumber)

        'Update Current Odometer
        m_oDevice.Odometer = iOdometer

        'Upload Device Options
        m_oDevice.OptionFile = oDeviceOptions.Settings.OptionSettingID
        m_oDevice.DeviceStatus("Uploading Device Options...")
        ' Each upload failure from here on forces a swap out and returns ForceSwapIn.
        If Not m_oDevice.SetDeviceOptions(oDeviceOptions) Then
            m_oDevice.DeviceStatus("Failed to upload device options")
            PlusSwapOut(True, False, False)
            Return eLSAXReturn.ForceSwapIn
        End If

        'Save client options
        m_oDevice.DeviceStatus("Uploading Client Options...")
        If Not m_oDevice.SetClientOptions(oClientOptions) Then
            m_oDevice.DeviceStatus("Failed to upload client options")
            PlusSwapOut(True, False, False)
            Return eLSAXReturn.ForceSwapIn
        End If

        If m_oDevice.DeviceType = BRIDEVEL_DeviceCommon.eDeviceType.Plus And m_oDevice.CameraConnected Then
            m_oDevice.DeviceStatus("Uploading Camera Options...")
            If Not m_oDevice.SetCameraSerialNumber(sSerialNumber) Then
                m_oDevice.DeviceStatus("Failed to upload camera options")
                PlusSwapOut(True, False, False)
                Return eLSAXReturn.ForceSwapIn
            End If
        End If

        'Apply a sleep so that the Plus SW can catch up.  Currently SetCameraSerialNumber to the SerDevice which currently returns success immediately and then a delegate function is called to save off values in a different thread.
        'See SerDeviceComm.HandleDeviceEvent and eSuperDeviceEvent.ControlDataReady.
        'This seems to be an issue within the SerDevice Comm only
        Threading.Thread.Sleep(1000)

        Dim sAppFirmwareVersion As String = m_oDevice.FirmwareVersion

        'Set Client Name Info
        m_oDevice.ClientID = iClientID
        ' In Monitor, client fields are written after the options upload, not before the
        ' calibration step as in Install.
        m_oDevice.VehicleID = iVehicleID
        m_oDevice.LocationID = iLocationID
        m_oDevice.FirstName = sFirstName
        m_oDevice.MiddleName = sMiddleName
        m_oDevice.LastName = sLastName
        m_oDevice.SuffixName = sSuffixName
        If Not SetServiceDate(dtNextServiceDate) Then
            m_oDevice.DeviceStatus("Failed to set service date")
            PlusSwapOut(True, False, False)
            Return eLSAXReturn.ForceSwapIn
        End If

        m_oDevice.DeviceStatus("Monitor Complete")

        ' iReturn is always Success at this point; every other value returned earlier.
        Return iReturn
    End Function

#End Region

#Region " SendMail Methods "

    Public Function ReceiveMail(ByVal oCal As cCalibrationProperties, ByVal bIncludeStabilityTest As Boolean) As eLSAXReturn

        ' Client info is cleared only after PlusReceiveMail succeeds. On failure the device keeps
        ' it.
        If Not PlusReceiveMail(oCal, bIncludeStabilityTest) Then
            Return eLSAXReturn.Cancel
        End If

        ' Client info is cleared only after the receive-mail step succeeds.
        m_oDevice.ClearClientInfo()

        m_oDevice.DeviceStatus("Receive Mail Complete.")

        Return eLSAXReturn.Success

    End Function

    ''' <summary>
    ''' Modifies the device calibration information, client, device options, and relay serial number along with client name information but not the solenoid/relay options for the main portion 
    ''' </summary>
    Public Function SendMail(ByVal bIncludeCalibration As Boolean, ByVal iClientID As Long,
                             ByVal dtNextServiceDate As DateTime,
                             ByVal iOdometer As Integer,
                             ByVal oDeviceOptions As BRIDEVEL_DeviceCommon.cDeviceOptionDR,
                             ByVal oClientOptions As BRIDEVEL_DeviceCommon.cClientOptionDR,
                             ByVal sFirstName As String, ByVal sMiddleName As String, ByVal sLastName As String,
                             ByVal sSuffixName As String,
                             ByRef sRelaySerial As String,
                             ByVal oCal As cCalibrationProperties,
                             ByVal sSerialNumber As String,
                             ByVal bStarterTest As Boolean, ByVal bHornTest As Boolean,
                             ByVal iVehicleID As Long,
                             ByVal iLocationID As Integer) As eLSAXReturn

        ' This uses the same existing-client download as Install. The event log is saved before
        ' clearing, and a failed download cancels the operation.
        Dim sExistingID As String = m_oDevice.ClientID
        If Not (sExistingID = "0" Or sExistingID = String.Empty) Then
            m_oDevice.DeviceStatus("Device contains client information")

            'Download existing device settings to avoid message that we may be giving info to the wrong customer
            If DownloadEventLog(EventLogServiceID.GeneralService, True, False, False) Then
                m_oDevice.ClearClientInfo()
            Else
                m_oDevice.DeviceStatus("Unable to download existing client information")
                Return eLSAXReturn.Cancel
            End If
        End If

        ' Here client fields are written before PlusSendMail and the relay step. Failures below
        ' return Cancel without clearing them.
        m_oDevice.ClientID = iClientID
        m_oDevice.VehicleID = iVehicleID
        m_oDevice.LocationID = iLocationID
        m_oDevice.FirstName = sFirstName
        m_oDevice.MiddleName = sMiddleName
        m_oDevice.LastName = sLastName
        m_oDevice.SuffixName = sSuffixName
        m_oDevice.RelaySerialNumber = sRelaySerial
        m_oDevice.ProgramNumber = " "
        m_oDevice.Odometer = iOdometer

        If Not PlusSendMail(oCal, bIncludeCalibration, sSerialNumber, bStarterTest, bHornTest) Then
            Return eLSAXReturn.Cancel
        End If

        'Check to see if customer changed devices midstream
        If m_oDevice.SerialNumber <> sSerialNumber Then 'Old serial number matches orig version
            'THIS DEVICE IS WRONG!
            m_oDevice.DeviceStatus("Failed to complete service with original device")
            Return eLSAXReturn.Cancel
        End If

        'Download Event Log Info
        If Not DownloadEventLog(EventLogServiceID.SendMail, False, False, False) Then
            Return eLSAXReturn.Cancel
        End If

        'Install Relay
        If Not InstallRelay(oDeviceOptions, oClientOptions, sRelaySerial) Then
            Return eLSAXReturn.Cancel
        End If

        'Save device options
        m_oDevice.OptionFile = oDeviceOptions.Settings.OptionSettingID
        m_oDevice.DeviceStatus("Uploading Device Options...")
        If Not m_oDevice.SetDeviceOptions(oDeviceOptions) Then
            m_oDevice.DeviceStatus("Failed to upload device options")
            Return eLSAXReturn.Cancel
        End If

        'Save client options
        m_oDevice.DeviceStatus("Uploading Client Options...")
        If Not m_oDevice.SetClientOptions(oClientOptions) Then
            m_oDevice.DeviceStatus("Failed to upload client options")
            Return eLSAXReturn.Cancel
        End If
        ' The relay serial is written again because InstallRelay may have refreshed sRelaySerial
        ' from the relay.
        m_oDevice.RelaySerialNumber = sRelaySerial

        If m_oDevice.DeviceType = BRIDEVEL_DeviceCommon.eDeviceType.Plus And m_oDevice.CameraConnected Then
            m_oDevice.DeviceStatus("Uploading Camera Options...")
            If Not m_oDevice.SetCameraSerialNumber(sSerialNumber) Then
                m_oDevice.DeviceStatus("Failed to upload camera options")
                Return eLSAXReturn.Cancel
            End If
        End If

        'Apply a sleep so that the Plus SW can catch up.  Currently SetCameraSerialNumber to the SerDevice which currently returns success immediately and then a delegate function is called to save off values in a different thread.
        'See SerDeviceComm.HandleDeviceEvent and eSuperDeviceEvent.ControlDataReady.
        'This seems to be an issue within the SerDevice Comm only
        Threading.Thread.Sleep(1000)

        Dim sAppFirmwareVersion As String = m_oDevice.FirmwareVersion

        If Not SetServiceDate(dtNextServiceDate) Then
            m_oDevice.DeviceStatus("Failed to set service date")
            m_oDevice.ClearClientInfo()
            Return eLSAXReturn.Cancel
        End If

        m_oDevice.DeviceStatus("SendMail Complete")
        Return eLSAXReturn.Success

    End Function

#End Region

#Region " SwapOut Methods "

    Public Function SwapOut(ByVal bForceSwap As Boolean, Optional ByVal bServiceRetry As Boolean = False) As eLSAXReturn
        ' The third argument is always False from this entry point.
        If Not PlusSwapOut(bForceSwap, bServiceRetry, False) Then
            Return eLSAXReturn.Cancel
        End If

        m_oDevice.DeviceStatus("SwapOut Complete")

        Return eLSAXReturn.Success
    End Function

#End Region

#Region " SwapIn Methods "

    Public Function SwapIn(ByVal iClientID As Long, ByVal dtNextServiceDate As DateTime,
                           ByVal iOdometer As Integer,
                           ByVal oDeviceOptions As BRIDEVEL_DeviceCommon.cDeviceOptionDR,
                           ByVal oClientOptions As BRIDEVEL_DeviceCommon.cClientOptionDR,
                           ByVal sFirstName As String, ByVal sMiddleName As String, ByVal sLastName As String,
                           ByVal sSuffixName As String,
                           ByRef sRelaySerial As String,
                           ByVal bIncludeCalibration As Boolean,
                           ByVal oCal As cCalibrationProperties,
                           ByVal sSerialNumber As String,
                           ByVal bStarterTest As Boolean, ByVal bHornTest As Boolean,
                           ByVal iVehicleID As Long,
                           ByVal iLocationID As Integer) As eLSAXReturn

        ' This uses the same existing-client download as Install. The event log is saved before
        ' clearing, and a failed download cancels the operation.
        Dim sExistingID As String = m_oDevice.ClientID
        If Not (sExistingID = "0" Or sExistingID = String.Empty) Then
            m_oDevice.DeviceStatus("Device contains client information")

            'Download existing device settings to avoid message that we may be giving info to the wrong customer
            If DownloadEventLog(EventLogServiceID.GeneralService, True, False, False) Then
                m_oDevice.ClearClientInfo()
            Else
                m_oDevice.DeviceStatus("Unable to download existing client information")
                Return eLSAXReturn.Cancel
            End If
        End If

        'Install Relay first (and update the firmware)
        If Not InstallRelay(oDeviceOptions, oClientOptions, sRelaySerial) Then
            Return eLSAXReturn.Cancel
        End If

        m_oDevice.ClientID = iClientID
        m_oDevice.VehicleID = iVehicleID
        m_oDevice.LocationID = iLocationID
        m_oDevice.FirstName = sFirstName
        m_oDevice.MiddleName = sMiddleName
        m_oDevice.LastName = sLastName
        m_oDevice.SuffixName = sSuffixName
        m_oDevice.RelaySerialNumber = sRelaySerial
        m_oDevice.ProgramNumber = " "
        m_oDevice.Odometer = iOdometer

        ' Client info written just above is cleared if the swap-in step fails.
        If Not PlusSwapIn(oCal, bIncludeCalibration, sSerialNumber, bStarterTest, bHornTest) Then
            m_oDevice.ClearClientInfo()
            Return eLSAXReturn.Cancel
        End If

        'Check to see if customer changed devices midstream
        If m_oDevice.SerialNumber <> sSerialNumber Then 'Old serial number matches orig version
            'THIS DEVICE IS WRONG!
            m_oDevice.DeviceStatus("Failed to complete service with original device")
            Return eLSAXReturn.Cancel
        End If

        If m_oDevice.DeviceType = BRIDEVEL_DeviceCommon.eDeviceType.Plus And m_oDevice.CameraConnected Then
            SaveClientImage()
        End If

        ' The swap-in event log is taken after calibration and before options are uploaded.
        If Not DownloadEventLog(EventLogServiceID.SwapIn, False, False, False) Then
            m_oDevice.DeviceStatus("Plus installation failed")
            m_oDevice.ClearClientInfo()
            Return eLSAXReturn.Cancel
        End If

        m_oDevice.DeviceStatus("Uploading Device Options...")
        If Not m_oDevice.SetDeviceOptions(oDeviceOptions) Then
            m_oDevice.DeviceStatus("Failed to upload device options")
            m_oDevice.ClearClientInfo()
            Return eLSAXReturn.Cancel
        End If

        'Save client options
        m_oDevice.DeviceStatus("Uploading Client Options...")
        If Not m_oDevice.SetClientOptions(oClientOptions) Then
            m_oDevice.DeviceStatus("Failed to upload client options")
            m_oDevice.ClearClientInfo()
            Return eLSAXReturn.Cancel
        End If

        If m_oDevice.DeviceType = BRIDEVEL_DeviceCommon.eDeviceType.Plus And m_oDevice.CameraConnected Then
            m_oDevice.DeviceStatus("Uploading Camera Options...")
            If Not m_oDevice.SetCameraSerialNumber(sSerialNumber) Then
                m_oDevice.DeviceStatus("Failed to upload camera options")
                m_oDevice.ClearClientInfo()
                Return eLSAXReturn.Cancel
            End If
        End If

        'Apply a sleep so that the Plus SW can catch up.  Currently SetCameraSerialNumber to the SerDevice which currently returns success immediately and then a delegate function is called to save off values in a different thread.
        'See SerDeviceComm.HandleDeviceEvent and eSuperDeviceEvent.ControlDataReady.
        'This seems to be an issue within the SerDevice Comm only
        Threading.Thread.Sleep(1000)

        Dim sAppFirmwareVersion As String = m_oDevice.FirmwareVersion

        If Not SetServiceDate(dtNextServiceDate) Then
            m_oDevice.DeviceStatus("Failed to set service date")
            m_oDevice.ClearClientInfo()
            Return eLSAXReturn.Cancel
        End If

        m_oDevice.DeviceStatus("SwapIn Complete")
        Return eLSAXReturn.Success

    End Function

#End Region

#Region " UnInstall Methods "

    Public Function UnInstall(ByVal oCal As cCalibrationProperties, ByVal bIncludeStabilityTest As Boolean, Optional ByVal bServiceRetry As Boolean = False) As eLSAXReturn

        ' Client info is cleared only after PlusDeInstall succeeds. On failure the device keeps
        ' it.
        If Not PlusDeInstall(oCal, bIncludeStabilityTest, bServiceRetry) Then
            Return eLSAXReturn.Cancel
        End If

        m_oDevice.ClearClientInfo()

        m_oDevice.DeviceStatus("DeInstall Complete")

        Return eLSAXReturn.Success

    End Function

#End Region

End Class
