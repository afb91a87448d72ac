''' <summary>
''' Runs the selection step of a device service. The constructor connects the handset, turns away
''' units that fail its checks, and loads server data into m_oQSWSResponse and m_oServiceItems. Each
''' button then picks a service type, and the handlers follow one order: online and program-type
''' checks, then SetTamperingInformation, then a vehicle confirmation that produces an instant
''' appointment, then region rules and the client's option file. Last, each builds a QSService,
''' hosts it in an fFLT_Service child of m_fMain, and closes this form. m_oDevice, m_oServiceItems
''' and m_oTamperingInformation are shared with that service and are filled in before it is built.
''' Failures set bDisconnected, and closing the form disconnects the device.
''' </summary>
Public Class fFLT_ServiceSelect
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Client session that supplies login data, jurisdiction, location, logging and the
    ''' LSWebService object. The constructor and every handler read it, and it is passed on to
    ''' QSService, fFLT_Service and the picker dialogs.
    ''' </summary>
    Private m_oClientData As PlusClientData.cClientData
    ''' <summary>
    ''' Web service used for the QS_ calls. The same instance goes to every QSService and
    ''' fFLT_Service that this form creates, so server state seen here and in the service comes from
    ''' one client.
    ''' </summary>
    Private m_oWebService As PlusClientData.GalvoNia.ILSWebService
    ''' <summary>
    ''' Device connection opened in the constructor. It stays Nothing when the constructor exits at
    ''' the online or firmware-repository check, which is why the close handlers, StopLLFWriter and
    ''' CloseAllConnections test it first. The same object is handed to every service form and to
    ''' the engine run type presenter.
    ''' </summary>
    Private m_oDevice As PlusDeviceHandler.FC250
    ''' <summary>
    ''' Argument bag that the constructor and the handlers fill step by step before it reaches
    ''' QSService: serials, client, vehicle, appointment, service IDs, options, calibration and
    ''' location data. Handlers overwrite ServiceID, AppointmentID, VehicleID and ClientID in place
    ''' rather than starting from a fresh object, so values from an earlier aborted click can
    ''' remain.
    ''' </summary>
    Private m_oServiceItems As PlusDeviceHandler.Device.QuickServiceArgs

    ''' <summary>
    ''' Main window. It becomes the MDI parent of each launched service form and shows the client
    ''' and vehicle system messages before a service starts.
    ''' </summary>
    Private m_fMain As fMain
    ''' <summary>
    ''' These three IDs are copied once in the constructor. Several later calls read
    ''' GetJurisdictionID, GetLocationIDCur or LoginDR.WebUserID again instead of these copies.
    ''' </summary>
    Private m_iWebUserID As Integer
    Private m_iJurisdictionID As Integer
    Private m_iLocationID As Integer
    ''' <summary>
    ''' Record for the current location, replaced in the constructor. GetCalibrationSettings reads
    ''' its tolerance, dry-gas times, elevation, dry-gas flag and stability setting.
    ''' </summary>
    Private m_oLocationMe As New PlusDataTransfer.cLocationDR
    ''' <summary>
    ''' Parsed reply of QS_GetServiceStart, holding the install list, client, location info, client
    ''' options, region rules and program type. The handlers search its Installs list for the
    ''' vehicle lookups instead of asking the server again, so that data is as old as the
    ''' constructor run.
    ''' </summary>
    Private m_oQSWSResponse As PlusBusi.cQuickService.QuickServiceStartResponse
    ''' <summary>
    ''' Open installs (no RemDate) of the connected handset. An empty list makes the constructor
    ''' show the uninstalled-unit button layout instead of calling EnableButtons.
    ''' </summary>
    Private m_oCurrentInstallsForHandset As New List(Of PlusDataTransfer.cInstallDR)
    ''' <summary>
    ''' Tampering snapshot that SetTamperingInformation fills just before each service launch. It is
    ''' passed into every QSService.
    ''' </summary>
    Private m_oTamperingInformation As New PlusDataTransfer.cTamperingCommentsDR
    ''' <summary>
    ''' Public invoice collection handed to every fFLT_Service launched from this form.
    ''' </summary>
    Public QSInvoiceItems As New PlusBusi.cQuickService.QSInvoiceItems

    'setting this to true will skip the long calibration to speed development. The next service date may also get thrown off by skipping this in production.
    Private m_bSkipCalibration As Boolean = False

    ''' <summary>
    ''' Signature Handle_CloseServiceForm uses to wrap itself so Invoke can run it again on the
    ''' sender's UI thread.
    ''' </summary>
    Public Delegate Sub CloseServiceForm_Handler_Callback(ByVal sender As Object)
    ''' <summary>
    ''' Public flag set whenever setup or a later web call fails. A constructor can't return a
    ''' result, so this flag is the only record that setup stopped partway.
    ''' </summary>
    Public bDisconnected As Boolean = False

    Public m_bInCameraFeeGroup As Boolean = False

    ''' <summary>
    ''' Setup runs in a fixed order: online check, then firmware repository, then device connection
    ''' and type checks. Dry gas, serial display, force recall, unit existence and the jurisdiction
    ''' check follow. The service start data, recall flags and button layout come next, then
    ''' m_oServiceItems is filled and firmware versions are reported. Each failing gate shows a
    ''' message or sets bDisconnected and leaves with Exit Sub, so the form object still exists with
    ''' only the earlier steps done.
    ''' </summary>
    Public Sub New(ByVal ClientData As PlusClientData.cClientData, ByVal WebService As PlusClientData.GalvoNia.ILSWebService, _
                   ByVal oMainForm As fMain)
        InitializeComponent()

        'This form is not user optimized, so it is a smaller fixed size.
        Me.Height = 305
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedSingle
        m_oClientData = ClientData
        m_oWebService = WebService
        m_oServiceItems = New PlusDeviceHandler.Device.QuickServiceArgs
        m_fMain = oMainForm
        m_iWebUserID = m_oClientData.LoginDR.WebUserID
        m_iJurisdictionID = m_oClientData.GetJurisdictionID
        m_iLocationID = m_oClientData.GetLocationIDCur

        m_oLocationMe = m_oClientData.GetLocationDR(m_iLocationID)

        ' Cleared so the recall sentences appended with &= further down start from empty text.
        lblRecall.Text = ""

        Dim oStartData As New PlusBusi.cQuickService.QuickServiceStartRequest
        Dim oFirmwareRepo As UnifiedBusiness.FirmwareRevision.FirmwareRevisionRepository

        'First, we check if we are online (shouldn't be able to get here, but to be safe) 
        'then connect to the device with data going upstream since we already know the relay and camera serials need to be checked.
        If Not m_oClientData.IsOnline Then
            MessageBox.Show("You must be online to use Fleet Service.")
            bDisconnected = True
            Exit Sub
        Else
            ' The firmware repository is fetched before the device exists because
            ' SetFirmwareRepository is called right after the device is created. The JSON text
            ' from QS_GetFirmwareRepository is parsed with Newtonsoft.Json into the local
            ' oFirmwareRepo, assigned inside the lambda. When WSRetry returns False, setup stops
            ' with no device created.
            If Not PlusClientData.WSUtils.WSRetry(Sub()
                                                      oFirmwareRepo = Newtonsoft.Json.JsonConvert.DeserializeObject(Of UnifiedBusiness.FirmwareRevision.FirmwareRevisionRepository) _
                                                                        (m_oWebService.QS_GetFirmwareRepository(m_oClientData.LoginDR.WebUserID, m_oClientData.GetJurisdictionID))
                                                  End Sub, 3, 3000) Then
                bDisconnected = True
                Exit Sub
            End If
        End If

        m_oDevice = PlusDeviceHandler.cDeviceFactory.GetFC250(m_oClientData, False)
        m_oDevice.SetFirmwareRepository(oFirmwareRepo)

        m_oDevice.Connect("", "", False, True, True, False)

        'This causes the FC250 to determine if it really is a handset.  This can take almost 30 seconds since we have to 
        'watch everything going back and forth for awhile to make sure it's a really handset or not.  More than a few seconds,
        'and we just say to heck with it.
        Dim bHandsetFound As Boolean = PlusDeviceHandler.Utils.Retry(Function(iTryNum) m_oDevice.HandsetConnected Or m_oDevice.IsHmu, 3, 1000)
        m_oClientData.WriteLLF("DBG - Checking for cell app")
        ' Checked after the handset probe above. A unit reporting IsHmu or CellAppConnected is
        ' turned away, and only this exit also calls Me.Close.
        If m_oDevice.IsHmu Or m_oDevice.CellAppConnected Then
            m_oDevice.Disconnect()
            MessageBox.Show("QuickService is only for IIDs. Please select the ""PAM Service"" tab to service a PAM.")
            bDisconnected = True
            m_oDevice.Disconnect()
            Me.Close()
            Exit Sub
        End If
        m_oClientData.WriteLLF("DBG - No cell app found. Continuing")

        ' Reached when neither HandsetConnected nor IsHmu became True within Retry's 3 and 1000
        ' arguments. The tech is asked whether another service already holds the device.
        If bHandsetFound = False Then
            MessageBox.Show("Unable to detect a 250 series handset.  Are you already running another service?")
            bDisconnected = True
            m_oDevice.Disconnect()
            Exit Sub
        End If

        ' Polls RelayConnected through Retry with 3 and 500. The steps below test
        ' m_oDevice.RelayConnected directly each time they need it.
        Dim bRelayFound As Boolean = PlusDeviceHandler.Utils.Retry(Function(iTryNum) m_oDevice.RelayConnected, 3, 500)

        'Dry gas check.
        Dim oDryGasControl As New DryGas_DLL_V2.DryGasControl
        ' Only reports the dry gas state. A low canister shows a warning but does not stop setup,
        ' and an enum value not listed here falls through with no log line.
        Select Case oDryGasControl.GasLevelOk

            Case DryGas_DLL_V2.DryGasControl.DryGasLevel.GasLow
                m_oClientData.WriteLLF("DBG - Legacy dry gas controller connected. Gas is low.")
                MessageBox.Show("Your connected dry gas canister is below the required pressure. Please replace the canister before servicing.")

            Case DryGas_DLL_V2.DryGasControl.DryGasLevel.LegacyController
                'Not a ton to do here, but the logging could help.
                m_oClientData.WriteLLF("DBG - Legacy dry gas controller connected.")

            Case DryGas_DLL_V2.DryGasControl.DryGasLevel.GasOk
                'Does nothing, but logging could help.
                m_oClientData.WriteLLF("DBG - Bento Box dry gas connected and ok.")
        End Select

        ' Only the login whose WebUserID is 1 sees this prompt. A Yes sets m_bSkipCalibration,
        ' which is copied into m_oServiceItems.SkipCalibration further down.
        If m_oClientData.LoginDR.WebUserID = 1 Then
            If MessageBox.Show("Skip Calibration?", "Skip Calibration?", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                m_bSkipCalibration = True
            End If
        End If


        ' Refreshed before the serials are shown and before ForceRecall is read. The force-recall
        ' log text below names the flex field as the source of that flag.
        m_oDevice.RefreshFlexField()

        ' Each box shows the serial, then " v", then the version, so a serial S1 at version 4
        ' reads "S1 v4".
        txtHandsetSerial.Text = m_oDevice.HandsetSerialNumber & " v" & m_oDevice.HandsetVersion
        txtRelaySerial.Text = m_oDevice.RelaySerialNumber & " v" & m_oDevice.RelayVersion
        txtCameraSerial.Text = m_oDevice.CameraSerialNumber & " v" & m_oDevice.CameraVersion

        ' First log entry of the session. AppointmentID is 0 because no appointment exists yet,
        ' and UploadQSLog fills in the jurisdiction, serial, user and time.
        Dim oLogItem As New PlusBusi.cQuickService.QuickServiceLogItem
        oLogItem.AppointmentID = 0
        oLogItem.ClientID = m_oDevice.ClientID
        oLogItem.QSServiceStepID = Nothing
        oLogItem.QSServiceStepResultDetails = "Device connected to QuickService. Relay serial:" & m_oDevice.RelaySerialNumber & " CameraSerial:" & m_oDevice.CameraSerialNumber
        oLogItem.QSServiceStepResultID = Nothing
        oLogItem.Serial = m_oDevice.HandsetSerialNumber
        UploadQSLog(oLogItem)


        ' A unit flagged for force recall is logged, the tech is told to return it, and the device
        ' is disconnected before any server checks run.
        If m_oDevice.ForceRecall Then
            oLogItem = New PlusBusi.cQuickService.QuickServiceLogItem
            oLogItem.AppointmentID = 0
            oLogItem.ClientID = m_oDevice.ClientID
            oLogItem.QSServiceStepID = Nothing
            oLogItem.QSServiceStepResultDetails = "Disconnecting unit due to force recall in flex field."
            oLogItem.QSServiceStepResultID = Nothing
            oLogItem.Serial = m_oDevice.HandsetSerialNumber
            UploadQSLog(oLogItem)

            MessageBox.Show("This unit has been flagged needing to be recalled due to an active eventlog.  Please return the unit to Cydezo.")
            m_oDevice.Disconnect()
            bDisconnected = True
            Exit Sub
        End If

        ' Defaults to True so that a relay or camera that isn't connected, and is therefore never
        ' queried, never counts as missing.
        Dim bHandsetExists As Boolean = True
        Dim bRelayExists As Boolean = True
        Dim bCameraExists As Boolean = True

        ' The handset's existence is always checked; the relay and camera are checked only when
        ' connected. Any web failure in these three checks disconnects the device and stops setup.
        If Not PlusClientData.WSUtils.WSRetry(Sub()
                                                  bHandsetExists = m_oClientData.LSWebService.IID_VerifyUnit_Exists(m_oClientData.DataWebSession, _
                                                                                                                    m_oDevice.HandsetSerialNumber, m_oClientData.GetJurisdictionID)
                                              End Sub, 3, 3000) Then
            m_oDevice.Disconnect()
            bDisconnected = True
            Exit Sub
        End If
        If m_oDevice.RelayConnected Then
            If Not PlusClientData.WSUtils.WSRetry(Sub()
                                                      bRelayExists = m_oClientData.LSWebService.IID_VerifyUnit_Exists(m_oClientData.DataWebSession, _
                                                                                                                       m_oDevice.RelaySerialNumber, m_oClientData.GetJurisdictionID)
                                                  End Sub, 3, 3000) Then
                m_oDevice.Disconnect()
                bDisconnected = True
                Exit Sub
            End If
        End If
        If m_oDevice.CameraConnected Then
            If Not PlusClientData.WSUtils.WSRetry(Sub()
                                                      bCameraExists = m_oClientData.LSWebService.IID_VerifyUnit_Exists(m_oClientData.DataWebSession, _
                                                                                                                    m_oDevice.CameraSerialNumber, m_oClientData.GetJurisdictionID)
                                                  End Sub, 3, 3000) Then
                m_oDevice.Disconnect()
                bDisconnected = True
                Exit Sub
            End If
        End If

        ' Builds a comma-separated list of unknown serials. For example, with the handset known
        ' and relay R1 and camera C1 unknown, the list is "R1, C1", placed between the two
        ' localized text pieces of the message below.
        Dim sDevicesNotExisting As String = ""
        If bHandsetExists = False Then
            sDevicesNotExisting = sDevicesNotExisting & m_oDevice.HandsetSerialNumber
        End If
        If bRelayExists = False Then
            If sDevicesNotExisting.Length > 0 Then
                sDevicesNotExisting = sDevicesNotExisting & ", " & m_oDevice.RelaySerialNumber
            Else
                sDevicesNotExisting = sDevicesNotExisting & m_oDevice.RelaySerialNumber
            End If
        End If
        If bCameraExists = False Then
            If sDevicesNotExisting.Length > 0 Then
                sDevicesNotExisting = sDevicesNotExisting & ", " & m_oDevice.CameraSerialNumber
            Else
                sDevicesNotExisting = sDevicesNotExisting & m_oDevice.CameraSerialNumber
            End If
        End If

        ' Any unknown unit stops setup after the message, so the unit must be registered before it
        ' can be serviced here.
        If bHandsetExists = False OrElse bRelayExists = False OrElse bCameraExists = False Then
            MessageBox.Show(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.QSDevices_Dont_Exist) & sDevicesNotExisting _
                            & m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.QSPlease_Connect_Exist))
            m_oDevice.Disconnect()
            bDisconnected = True
            Exit Sub
        End If

        'Lets just see if the unit doesn't have a client and if so, setup up the website
        'to remember this with a client_id called 0
        Dim ClientInJur As Boolean = False
        If Not PlusClientData.WSUtils.WSRetry(Sub()
                                                  ClientInJur = m_oClientData.LSWebService.QS_ClientIDInThisJur(m_oClientData.DataWebSession, _
                                                                                                         m_oDevice.ClientID, _
                                                                                                         m_oClientData.GetJurisdictionID)
                                              End Sub, 3, 3000) Then
            m_oDevice.Disconnect()
            bDisconnected = True
            Exit Sub
        End If

        ' A ClientID of 0 passes even when ClientInJur is False, so an unassigned unit continues.
        ' Only a unit assigned to a client outside this jurisdiction is stopped, and this exit
        ' also stops the device's LLF writer.
        If ClientInJur = False AndAlso m_oDevice.ClientID > 0 Then
            'Bail out, we are already associated with a client in a different jurisdiction.  This device can not
            'be serviced here.  It needs to go back to the shop to get reset.

            m_oDevice.Disconnect()
            StopLLFWriter()

            MessageBox.Show("The client on this device is not in this jurisdiction.")
            bDisconnected = True
            Exit Sub
        End If

        ' The start request carries each unit's serial and firmware version, the handset-only flag
        ' and the device's warmup times. It is serialized to JSON and sent through
        ' QS_GetServiceStart.
        With oStartData
            .ClientID = m_oDevice.ClientID
            .JurisdictionID = m_iJurisdictionID
            .LocationID = m_oClientData.GetLocationIDCur
            .WebUserID = m_oClientData.LoginDR.WebUserID
            .CameraFWVersion = m_oDevice.CameraFirmwareversion
            .CameraSerial = m_oDevice.CameraSerialNumber
            .HandsetFWVersion = m_oDevice.HandsetFirmwareVersion
            .HandsetSerial = m_oDevice.HandsetSerialNumber
            .RelayFWVersion = m_oDevice.RelayFirmwareVersion
            .RelaySerial = m_oDevice.RelaySerialNumber
            .IsHandsetOnlyService = m_oDevice.OnlyHandsetConnected
            .WarmupTimes = m_oDevice.GetWarmupTimesFromDevice
        End With

        ' Pre-created so the field holds an object before the call. A successful call replaces it
        ' with the parsed response; a failed one shows a message and disconnects.
        m_oQSWSResponse = New PlusBusi.cQuickService.QuickServiceStartResponse
        If Not PlusClientData.WSUtils.WSRetry(Sub()
                                                  m_oQSWSResponse = Newtonsoft.Json.JsonConvert.DeserializeObject(Of PlusBusi.cQuickService.QuickServiceStartResponse) _
                                                                                               (m_oWebService.QS_GetServiceStart(m_oClientData.DataWebSession, _
                                                                                                                    Newtonsoft.Json.JsonConvert.SerializeObject(oStartData)))
                                              End Sub, 3, 3000) Then
            MessageBox.Show("Unable to contact remote server for QuickService information.")
            m_oDevice.Disconnect()
            bDisconnected = True
            Exit Sub
        End If

        ' Keeps only installs for this handset that have no RemDate. When the response has no
        ' Installs, the list stays the empty one from the field initializer, and the layout below
        ' treats the unit as uninstalled.
        If Not m_oQSWSResponse.Installs Is Nothing Then
            m_oCurrentInstallsForHandset = (From x In m_oQSWSResponse.Installs Where x.Serial = m_oDevice.HandsetSerialNumber _
                                               And IsNothing(x.RemDate) Select x).ToList
        End If

        ' Each flag stays False for a unit that isn't connected. A failed lookup sets
        ' bDisconnected and exits without disconnecting the device.
        Dim HandsetNeedsRecall As Boolean = False
        Dim RelayNeedsRecall As Boolean = False
        Dim CameraNeedsRecall As Boolean = False

        If m_oDevice.HandsetConnected Then
            If Not PlusClientData.WSUtils.WSRetry(Sub()
                                                      HandsetNeedsRecall = m_oWebService.QS_CheckForRecall(m_oClientData.DataWebSession, m_oClientData.GetJurisdictionID, m_oDevice.HandsetSerialNumber)

                                                  End Sub, 3, 3000) Then
                bDisconnected = True
                Exit Sub
            End If
        End If

        If m_oDevice.RelayConnected Then
            If Not PlusClientData.WSUtils.WSRetry(Sub()

                                                      RelayNeedsRecall = m_oWebService.QS_CheckForRecall(m_oClientData.DataWebSession, m_oClientData.GetJurisdictionID, m_oDevice.RelaySerialNumber)
                                                  End Sub, 3, 3000) Then
                bDisconnected = True
                Exit Sub
            End If
        End If

        If m_oDevice.CameraConnected Then
            If Not PlusClientData.WSUtils.WSRetry(Sub()

                                                      CameraNeedsRecall = m_oWebService.QS_CheckForRecall(m_oClientData.DataWebSession, m_oClientData.GetJurisdictionID, m_oDevice.CameraSerialNumber)
                                                  End Sub, 3, 3000) Then
                bDisconnected = True
                Exit Sub
            End If
        End If

        ' Appends one sentence per recalled unit. A recalled handset and camera give "The handset
        ' is marked for recall. The camera is marked for recall."; a relay-only recall starts with
        ' a space.
        If HandsetNeedsRecall OrElse RelayNeedsRecall OrElse CameraNeedsRecall Then
            If HandsetNeedsRecall Then
                lblRecall.Text = "The handset is marked for recall."
            End If
            If RelayNeedsRecall Then
                lblRecall.Text &= " The relay is marked for recall."
            End If
            If CameraNeedsRecall Then
                lblRecall.Text &= " The camera is marked for recall."
            End If
        End If

        ' With no open install, any recall leaves Deinstall and Receive Mail enabled and hides the
        ' tampering panel at height 298. Otherwise Install and Send Mail are enabled for a fresh
        ' install. Buttons not named in a branch keep their designer state.
        If m_oCurrentInstallsForHandset.Count = 0 Then
            'no installs for this handset.  Show the install button only if the 
            'handset isn't marked as recalled
            If HandsetNeedsRecall = True Or RelayNeedsRecall = True Or CameraNeedsRecall = True Then
                btnDeinstall.Enabled = True
                btnMonitor.Enabled = False
                btnEarlyRecall.Enabled = False
                btnInterlockExchange.Enabled = False
                btnReceiveMail.Enabled = True
                Me.Height = 298
                pnlTampering.Enabled = False
                pnlTampering.Visible = False
                btnMonitor.Enabled = False
                btnEarlyRecall.Enabled = False
                lblAssignedName.Text = "Unit recalled. Pick different unit."
            Else
                btnDeinstall.Enabled = False
                btnInterlockExchange.Enabled = False
                btnInstall.Enabled = True
                btnSendMail.Enabled = True
                btnReceiveMail.Enabled = False
                lblAssignedName.Text = "Nobody. (Unit available for install)"
                pnlTampering.Enabled = False
                pnlTampering.Visible = False
                lblTampering.Enabled = False
                lblTampering.Visible = False
            End If
        Else
            ' For an installed handset, the client comes from the start response and the label
            ' shows the name plus the ID in parentheses. EnableButtons then repeats the recall
            ' lookups and, unless a handset or relay recall stops it, rewrites the label without
            ' the ID.
            m_oServiceItems.StateOfConvictionID = m_oQSWSResponse.oClient.ConvictionStateID
            m_oServiceItems.ClientFirstName = m_oQSWSResponse.oClient.FirstName
            m_oServiceItems.ClientLastName = m_oQSWSResponse.oClient.LastName
            m_oServiceItems.ClientID = m_oQSWSResponse.oClient.ClientID

            lblAssignedName.Text = m_oServiceItems.ClientFirstName & " " & m_oServiceItems.ClientLastName & " (" & m_oServiceItems.ClientID & ") "
            lblCurNSD.Visible = True
            lblCurNSD.Text = "Current Next Service Date: " & m_oDevice.ServiceDate.ToShortDateString
            Call EnableButtons()
        End If

        ' These lines run on every path, so the client ID and names taken from the start response
        ' above are replaced by the values stored on the device. InCameraFeeGroupType below is
        ' queried with this device ClientID.
        m_oServiceItems.ClientID = m_oDevice.ClientID
        m_oServiceItems.ClientFirstName = m_oDevice.FirstName
        m_oServiceItems.ClientLastName = m_oDevice.LastName
        m_oServiceItems.JurisdictionID = m_iJurisdictionID
        m_oServiceItems.LocationID = m_oClientData.GetLocationIDCur
        m_oServiceItems.WebUserID = m_oClientData.LoginDR.WebUserID
        m_oServiceItems.CameraSerial = m_oDevice.CameraSerialNumber
        m_oServiceItems.HandsetSerial = m_oDevice.HandsetSerialNumber
        m_oServiceItems.RelaySerial = m_oDevice.RelaySerialNumber
        m_oServiceItems.IsHandsetOnlyService = m_oDevice.OnlyHandsetConnected

        ' Calibration settings are built once here from the location record; the handlers later
        ' change only ForceCalibration.
        m_oServiceItems.CalibrationInfo = GetCalibrationSettings()
        m_oServiceItems.SkipCalibration = m_bSkipCalibration

        ' Address, phone, brand, firmware repository, client options, monitor interval and the
        ' horn, light and starter test flags all come from the start response. cityStateZip is
        ' City, then a comma and space, State, a space, and Zip.
        m_oServiceItems.location_address1 = m_oQSWSResponse.oLocationInfo.Address1
        m_oServiceItems.location_address2 = m_oQSWSResponse.oLocationInfo.Address2
        m_oServiceItems.location_cityStateZip = m_oQSWSResponse.oLocationInfo.City & ", " & m_oQSWSResponse.oLocationInfo.State & " " & m_oQSWSResponse.oLocationInfo.Zip
        m_oServiceItems.location_phone = m_oQSWSResponse.oLocationInfo.Phone2
        m_oServiceItems.ClientBrandID = m_oQSWSResponse.oClient.BrandID
        m_oServiceItems.FirmwareRepo = oFirmwareRepo
        m_oServiceItems.ClientOptions = m_oQSWSResponse.ClientsOptions
        m_oServiceItems.LocationMonitorInterval = m_oQSWSResponse.oLocationInfo.MonitorInterval
        m_oServiceItems.bDoHornTest = m_oQSWSResponse.oLocationInfo.HornRelayForce
        m_oServiceItems.bDoLightTest = m_oQSWSResponse.oLocationInfo.LightRelayForce
        m_oServiceItems.bDoIgnitionTest = m_oQSWSResponse.oLocationInfo.StarterRelayForce
        ' Stores the server's camera fee group answer for the device's client, user and
        ' jurisdiction in the service arguments.
        m_oServiceItems.InCameraFeeGroupType = m_oWebService.QS_CheckForCameraFeeGroup(m_oClientData.DataWebSession, m_oServiceItems.ClientID, m_iWebUserID, m_iJurisdictionID)

        ' Region rules from the start response. The handlers fetch them again only when this list
        ' is empty.
        m_oDevice.RegionRules = m_oQSWSResponse.RegionRules

        m_oServiceItems.Odometer = 1
        m_oServiceItems.clientProgramType = m_oQSWSResponse.ProgramTypeID
        ' bForceCameraSwap holds the recall result for the camera serial. Unlike the recall checks
        ' above, this one runs even when no camera is connected.
        If Not PlusClientData.WSUtils.WSRetry(Sub()
                                                  m_oServiceItems.bForceCameraSwap = m_oWebService.QS_CheckForRecall(m_oClientData.DataWebSession, m_oClientData.GetJurisdictionID, m_oDevice.CameraSerialNumber)
                                              End Sub, 3, 3000) Then
            MessageBox.Show("Unable to contact remote server for camera recall information.")
            m_oDevice.Disconnect()
            bDisconnected = True
            Exit Sub
        End If
        ' Reports each unit's current firmware version to the server: the handset always, the
        ' relay and camera only when connected. A failure here sets bDisconnected but leaves the
        ' device connected.
        If Not PlusClientData.WSUtils.WSRetry(Sub()
                                                  m_oClientData.LSWebService.QS_UpdateFirmwareForUnit(m_oClientData.DataWebSession, m_oServiceItems.JurisdictionID, m_oServiceItems.HandsetSerial, 0, m_oDevice.HandsetFirmwareVersion, m_oServiceItems.WebUserID)
                                              End Sub, 3, 3000) Then
            bDisconnected = True
            Exit Sub
        End If
        If m_oDevice.RelayConnected Then
            If Not PlusClientData.WSUtils.WSRetry(Sub()
                                                      m_oClientData.LSWebService.QS_UpdateFirmwareForUnit(m_oClientData.DataWebSession, m_oServiceItems.JurisdictionID, m_oServiceItems.RelaySerial, 0, m_oDevice.RelayFirmwareVersion, m_oServiceItems.WebUserID)
                                                  End Sub, 3, 3000) Then
                bDisconnected = True
                Exit Sub
            End If
        End If
        If m_oDevice.CameraConnected Then
            If Not PlusClientData.WSUtils.WSRetry(Sub()
                                                      m_oClientData.LSWebService.QS_UpdateFirmwareForUnit(m_oClientData.DataWebSession, m_oServiceItems.JurisdictionID, m_oServiceItems.CameraSerial, 0, m_oDevice.CameraFirmwareversion, m_oServiceItems.WebUserID)
                                                  End Sub, 3, 3000) Then
                bDisconnected = True
                Exit Sub
            End If
        End If


    End Sub


    ''' <summary>
    ''' Fills JurisdictionID, Serial, AddBy and AddDT on every entry, so any Serial a caller set is
    ''' replaced by the handset serial. The item is sent as JSON to QS_LogMessage. Exceptions are
    ''' caught and dropped, so a failed log never stops a service and nothing reports the failure.
    ''' m_oDevice must exist before this is called.
    ''' </summary>
    Public Function UploadQSLog(logItem As PlusBusi.cQuickService.QuickServiceLogItem)
        logItem.JurisdictionID = Me.m_iJurisdictionID
        logItem.Serial = Me.m_oDevice.HandsetSerialNumber
        logItem.AddBy = Me.m_iWebUserID
        logItem.AddDT = Date.Now

        Try
            Me.m_oWebService.QS_LogMessage(Me.m_oClientData.DataWebSession, Newtonsoft.Json.JsonConvert.SerializeObject(logItem))
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Starts a routine service on an installed unit. After the online and program checks and the
    ''' tampering snapshot, CreateAppointmentForMonitorOrRecall confirms the vehicle and creates an
    ''' appointment. The camera recall check, system messages, region rules and options follow. Then
    ''' either RunVehicleSwap or a ServiceRoutine QSService is launched.
    ''' </summary>
    Private Sub btnMonitor_Click(sender As Object, e As EventArgs) Handles btnMonitor.Click
        Dim oLogItem As New PlusBusi.cQuickService.QuickServiceLogItem

        ' When OnlineCheck fails, the device is disconnected and bDisconnected set, but the form
        ' stays open.
        If Not m_oClientData.OnlineCheck Then
            MessageBox.Show("You must be online to use QuickService.")
            If Not m_oDevice Is Nothing Then
                m_oDevice.Disconnect()
            End If
            bDisconnected = True
            Return
        End If

        'Check whether the client is in the right program type to use quickservice
        If Not (m_oServiceItems.clientProgramType = PlusDomain.ProgramTypeID.FLT _
                                        Or m_oServiceItems.clientProgramType = PlusDomain.ProgramTypeID.FLT_CAM) Then
            ' Only program types FLT and FLT_CAM may continue. The program type was stored from
            ' the start response in the constructor.
            MessageBox.Show("This client isn't enrolled in fleet servicing.  Please run the service using the correct button at the top of the screen.")
            m_oDevice.Disconnect()
            bDisconnected = True
            Exit Sub
        End If

        'Set Tampering Information
        SetTamperingInformation()

        ' ServiceID must be LampReplace before the appointment step, because
        ' CreateAppointmentForMonitorOrRecall creates a LampReplace appointment only when it finds
        ' that value and an EarlyRecall one otherwise. ForceCalibration is False for this path.
        m_oServiceItems.ServiceID = PlusDomain.ServiceID.LampReplace
        m_oServiceItems.EventLogServiceID = PlusDomain.EventLogServiceID.Service
        m_oServiceItems.ForceCalibration = False
        m_oServiceItems.VehicleID = m_oDevice.VehicleID

        ' On False the handler ends without a message of its own; the helper has already told the
        ' tech why.
        If CreateAppointmentForMonitorOrRecall(PlusDomain.EventLogServiceID.Service) Then
            If m_oClientData.IsOnline Then
                ' With no camera attached, the server is asked whether the camera on the vehicle's
                ' install record is recalled. If it is, the tech must connect that camera first,
                ' and the click ends before any service starts.
                If Not m_oDevice.CameraConnected Then
                    If m_oClientData.LSWebService.CheckInstalledCameraForRecall(m_oClientData.DataWebSession, m_oServiceItems.VehicleID) Then
                        MessageBox.Show("The camera on this vehicle's install record must be swapped. Please connect the client's current camera and proceed with the service. The data will be downloaded and the camera will be swapped during the service.")
                        Exit Sub
                    End If
                End If
            End If

            'Client or vehicle systemMessages
            m_fMain.ShowSystemMessages(m_oServiceItems.ClientID, PlusDomain.SystemMessageTypeID.Alert_Client, m_fMain, m_oServiceItems.LocationID, True)
            m_fMain.ShowSystemMessages(m_oServiceItems.VehicleID, PlusDomain.SystemMessageTypeID.Alert_Vehicle, m_fMain, m_oServiceItems.LocationID, True)

            ' Region rules are fetched only when the start response gave none. The parsed JSON
            ' list replaces m_oDevice.RegionRules, and a failed call sets bDisconnected.
            If m_oDevice.RegionRules.Count = 0 Then
                If Not PlusClientData.WSUtils.WSRetry(Sub()
                                                          m_oDevice.RegionRules = Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of PlusDataTransfer.RegionRuleDetailDR)) _
                                                    (m_oWebService.QS_GetRegionRules(m_oServiceItems.ClientID, m_oServiceItems.JurisdictionID, m_oClientData.LoginDR.WebUserID))
                                                      End Sub, 3, 3000) Then
                    bDisconnected = True
                    Exit Sub
                End If
            End If

            ' The option file is first read as raw text just to test for emptiness. An empty
            ' string logs the reason, warns and closes the form.
            Dim sOptions As String = ""
            If Not PlusClientData.WSUtils.WSRetry(Sub()
                                                      sOptions = m_oWebService.QS_GetUnifiedOptionFileForClient(m_oClientData.DataWebSession, m_oServiceItems.ClientID, m_oServiceItems.JurisdictionID)
                                                  End Sub, 3, 3000) Then
                bDisconnected = True
                Exit Sub
            End If
            If sOptions = "" Then
                'Client had no options, can't install
                oLogItem = New PlusBusi.cQuickService.QuickServiceLogItem
                oLogItem.AppointmentID = m_oServiceItems.AppointmentID
                oLogItem.ClientID = m_oDevice.ClientID
                oLogItem.QSServiceStepID = Nothing
                oLogItem.QSServiceStepResultDetails = "Client had no unified options available for install."
                oLogItem.QSServiceStepResultID = Nothing
                oLogItem.Serial = m_oDevice.HandsetSerialNumber
                UploadQSLog(oLogItem)
                MessageBox.Show("Client did Not have options, cannot install")
                Me.Close()

                Exit Sub
            End If
            ' The options are requested a second time, and that reply is parsed into a
            ' SortedDictionary with string keys. QSService therefore receives them ordered by key.
            m_oServiceItems.Options = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Collections.Generic.SortedDictionary(Of String, Object)) _
                (m_oWebService.QS_GetUnifiedOptionFileForClient(m_oClientData.DataWebSession, m_oServiceItems.ClientID, m_oServiceItems.JurisdictionID))

            ' A set IsVehicleSwap flag on the service arguments hands off to RunVehicleSwap, which
            ' builds its own service.
            If m_oServiceItems.IsVehicleSwap Then
                oLogItem = New PlusBusi.cQuickService.QuickServiceLogItem
                oLogItem.AppointmentID = m_oServiceItems.AppointmentID
                oLogItem.ClientID = m_oDevice.ClientID
                oLogItem.QSServiceStepID = Nothing
                oLogItem.QSServiceStepResultDetails = "Vehicle swap appointment selected. switching service types."
                oLogItem.QSServiceStepResultID = Nothing
                oLogItem.Serial = m_oDevice.HandsetSerialNumber
                UploadQSLog(oLogItem)


                RunVehicleSwap()
            Else
                oLogItem = New PlusBusi.cQuickService.QuickServiceLogItem
                oLogItem.AppointmentID = 0
                oLogItem.ClientID = m_oDevice.ClientID
                oLogItem.QSServiceStepID = Nothing
                oLogItem.QSServiceStepResultDetails = "Quick Service Monitor selected. Relay serial:" & m_oDevice.RelaySerialNumber & " CameraSerial:" & m_oDevice.CameraSerialNumber
                oLogItem.QSServiceStepResultID = Nothing
                oLogItem.Serial = m_oDevice.HandsetSerialNumber
                UploadQSLog(oLogItem)

                Dim lSvceTypes As New List(Of Integer)
                lSvceTypes.Add(PlusDomain.ServiceID.LampReplace)
                lSvceTypes.Add(105)
                lSvceTypes.Add(3)
                lSvceTypes.Add(PlusDomain.ServiceID.EarlyRecall)

                ' The next service date is today plus the fleet monitoring interval in days, cut
                ' to the short date and suffixed " 11:59pm". An interval of 30 gives the date 30
                ' days from today followed by " 11:59pm", with the date part in the current
                ' culture's short format.
                m_oServiceItems.NextServiceDate = Date.Now.AddDays(m_oWebService.GetClientMonitoringIntvl_fleet(m_oClientData.DataWebSession, m_oServiceItems.ClientID, m_iJurisdictionID)).ToShortDateString & " 11:59pm"
                m_oClientData.WriteLLF("DBG - AppointmentID: " & m_oServiceItems.AppointmentID.ToString)
                ' QSService receives the shared device, the filled service arguments, the
                ' tampering snapshot and the handset-only flag; the form built next hosts it.
                Dim oSvceRoutine As New QSService(m_oDevice, m_oClientData, m_oServiceItems, PlusDomain.QSServiceID.ServiceRoutine, m_oWebService, m_iJurisdictionID, m_oTamperingInformation, m_oServiceItems.IsHandsetOnlyService, False)
                Dim oFrm As New fFLT_Service(m_oClientData, m_oWebService, m_oDevice, oSvceRoutine, fMain, QSInvoiceItems)
                ' When the new form reports ExitService, it is never shown, and this form sets
                ' bDisconnected and stops the writer instead. Otherwise it becomes an MDI child of
                ' m_fMain, and its CloseServiceForm event is routed to Handle_CloseServiceForm.
                If oFrm.ExitService = False Then
                    oFrm.MdiParent = m_fMain
                    AddHandler oFrm.CloseServiceForm, AddressOf Me.Handle_CloseServiceForm
                    oFrm.Show()
                Else
                    bDisconnected = True
                    StopLLFWriter()
                End If

                ' This form closes on both outcomes. Closing raises FormClosing and FormClosed,
                ' and both call Disconnect and StopLLFWriter on m_oDevice.
                Me.Hide()
                Me.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Launch path for a vehicle-swap appointment. It reads the vehicle's paid-to date as a JSON
    ''' date, sets the next service date the same way the monitor path does, and starts a
    ''' SwapVehicleService QSService in an fFLT_Service child. A failed paid-to-date lookup sets
    ''' bDisconnected and returns without closing the form.
    ''' </summary>
    Private Sub RunVehicleSwap()
        Dim dPaidToDate As Date
        If Not PlusClientData.WSUtils.WSRetry(Sub()
                                                  dPaidToDate = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Date) _
                                                        (m_oClientData.LSWebService.GetVehiclePaidToDate(m_oClientData.DataWebSession, m_oServiceItems.VehicleID, m_oClientData.GetLocationIDCur, m_oClientData.GetJurisdictionID))
                                              End Sub, 3, 3000) Then
            bDisconnected = True
            Exit Sub
        End If

        m_oServiceItems.NextServiceDate = Date.Now.AddDays(m_oWebService.GetClientMonitoringIntvl_fleet(m_oClientData.DataWebSession, m_oServiceItems.ClientID, m_iJurisdictionID)).ToShortDateString & " 11:59pm"

        Dim lSvceTypes As New List(Of Integer)
        lSvceTypes.Add(28)

        Dim oSvceQS As New QSService(m_oDevice, m_oClientData, m_oServiceItems, PlusDomain.QSServiceID.SwapVehicleService, m_oWebService, m_iJurisdictionID, m_oTamperingInformation, m_oServiceItems.IsHandsetOnlyService, False)
        Dim oFrm As New fFLT_Service(m_oClientData, m_oWebService, m_oDevice, oSvceQS, fMain, QSInvoiceItems)
        If oFrm.ExitService = False Then
            oFrm.MdiParent = m_fMain
            AddHandler oFrm.CloseServiceForm, AddressOf Me.Handle_CloseServiceForm
            oFrm.Show()
        Else
            bDisconnected = True
            StopLLFWriter()
        End If

        Me.Hide()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs after FormClosing on every close, so the device receives these calls a second time.
    ''' </summary>
    Private Sub fFLT_ServiceSelect_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        If Not m_oDevice Is Nothing Then
            m_oDevice.Disconnect()
            m_oDevice.StopLLFWriter()
        End If

    End Sub

    ''' <summary>
    ''' Runs on every Close in this class, including the ones right after a service form is given
    ''' m_oDevice. The Nothing test covers a constructor that stopped at the online or firmware
    ''' check before the device was created.
    ''' </summary>
    Private Sub fFLT_ServiceSelect_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If Not m_oDevice Is Nothing Then
            m_oDevice.Disconnect()
            m_oDevice.StopLLFWriter()
        End If
    End Sub

    ''' <summary>
    ''' Public hook that stops the device's LLF writer and does nothing when no device was created.
    ''' </summary>
    Public Sub StopLLFWriter()
        If Not (m_oDevice Is Nothing) Then
            m_oDevice.StopLLFWriter()
        End If
    End Sub

    ''' <summary>
    ''' Public hook that disconnects the device without stopping its writer, unlike the close
    ''' handlers.
    ''' </summary>
    Public Sub CloseAllConnections()
        If Not m_oDevice Is Nothing Then
            m_oDevice.Disconnect()
        End If
    End Sub

    ''' <summary>
    ''' Solution is SolutionValue divided by 1000, so a stored 820 becomes 0.82. AdjustedSolution
    ''' passes that same quotient and the location's Elevation to getAltitudeAdjustedSolutionValue.
    ''' Tolerance falls back to 0.005 when the location has none. The rise, baseline, temperature
    ''' and interval limits are fixed here for every location, while dry gas and stability settings
    ''' follow the location record.
    ''' </summary>
    Private Function GetCalibrationSettings() As SerDeviceComm.cCalibrationProperties
        Dim newCalSettings As New SerDeviceComm.cCalibrationProperties
        With newCalSettings
            .Solution = m_oClientData.SettingsGeneral.SolutionValue / 1000
            If IsNothing(m_oLocationMe.CalTolerance) Then
                .Tolerance = 0.005D
            Else
                .Tolerance = m_oLocationMe.CalTolerance
            End If
            .DryGasBlowTime = m_oLocationMe.DryGasBlowTime
            .DryGasPurgeTime = m_oLocationMe.DryGasPurgeTime
            .AdjustedSolution = (PlusDeviceHandler.Device.getAltitudeAdjustedSolutionValue(m_oLocationMe.Elevation, m_oClientData.SettingsGeneral.SolutionValue / 1000))
            .DryGasEnable = m_oLocationMe.DryGas
            .Altitude = m_oLocationMe.Elevation

            .MinRise = 25
            .MaxRise = 170
            .MinBaseline = 5
            .MaxBaseline = 75
            .MinTemperature = 20
            .MaxTemperature = 50
            .TestInterval = 45
            .VerboseCalibrationInfo = False
            .DualStability = m_oLocationMe.DualStability
        End With

        Return newCalSettings
    End Function

    ''' <summary>
    ''' Installs the connected units for a client the tech picks. It refuses units already installed
    ''' elsewhere, asks for client and vehicle, may relabel the service as SwapCamera, creates an
    ''' appointment and launches an Install QSService. Unlike Monitor, there is no program-type
    ''' check, and the offline exit does not set bDisconnected.
    ''' </summary>
    Private Sub btnInstall_Click(sender As Object, e As EventArgs) Handles btnInstall.Click
        If Not m_oClientData.OnlineCheck Then
            MessageBox.Show("You must be online to use Fleet Service.")
            If Not m_oDevice Is Nothing Then
                m_oDevice.Disconnect()
            End If
            Exit Sub
        End If

        'Set Tampering Information
        SetTamperingInformation()


        Dim oLogItem As New PlusBusi.cQuickService.QuickServiceLogItem
        oLogItem.AppointmentID = 0
        oLogItem.ClientID = m_oDevice.ClientID
        oLogItem.QSServiceStepID = Nothing
        oLogItem.QSServiceStepResultDetails = "Fleet Service Install selected. Relay serial:" & m_oDevice.RelaySerialNumber & " CameraSerial:" & m_oDevice.CameraSerialNumber
        oLogItem.QSServiceStepResultID = Nothing
        oLogItem.Serial = m_oDevice.HandsetSerialNumber
        UploadQSLog(oLogItem)

        ' CheckForInstalledDevices resets ForceCalibration to False, so the True assigned below
        ' must come after this call.
        If CheckForInstalledDevices() Then

            m_oServiceItems.ServiceID = PlusDomain.ServiceID.FleetInstall
            m_oServiceItems.EventLogServiceID = PlusDomain.EventLogServiceID.Install
            m_oServiceItems.ForceCalibration = True

            oLogItem = New PlusBusi.cQuickService.QuickServiceLogItem
            oLogItem.AppointmentID = m_oServiceItems.AppointmentID
            oLogItem.ClientID = m_oDevice.ClientID
            oLogItem.QSServiceStepID = Nothing
            oLogItem.QSServiceStepResultDetails = "Fleet install - no appointment - prompting for client info"
            oLogItem.QSServiceStepResultID = Nothing
            oLogItem.Serial = m_oDevice.HandsetSerialNumber
            UploadQSLog(oLogItem)

            'This will return a look up (or only look up if only one type is set in the config, hint is in the
            'options field
            Dim oFleetClients As New fFleetClientSelection(m_fMain, m_oClientData, 0, PlusDomain.ClientSelectionType.AnyClient, m_oWebService)
            oFleetClients.ShowDialog()
            oFleetClients.BringToFront()
            ' Aborts only when both parts hold: the picker has no window handle and its ClientID
            ' is 0. In every other case the ClientID is copied, even a 0.
            If Not oFleetClients.IsHandleCreated And oFleetClients.ClientID = 0 Then
                MessageBox.Show("A client must be selected to continue Fleet Service.")
                Me.Close()
                Exit Sub
            Else
                m_oServiceItems.ClientID = oFleetClients.ClientID
            End If

            ' The vehicle picker opens for the chosen client with an empty serial and -1 where a
            ' known vehicle ID would go.
            Dim ofrmVehicleVerify As New fClientVehicleVerify(m_fMain, m_oClientData, "", oFleetClients.ClientID, -1, PlusDomain.ClientSelectionType.AnyClient)
            ofrmVehicleVerify.BringToFront()
            ofrmVehicleVerify.Focus()
            ofrmVehicleVerify.ShowDialog()
            ' The same two-part test: no handle, plus either a missing or empty ClientName or an
            ' unconfirmed choice.
            If Not ofrmVehicleVerify.IsHandleCreated And (ofrmVehicleVerify.ClientName Is Nothing Or ofrmVehicleVerify.ClientName = "" Or ofrmVehicleVerify.Correct = False) Then
                MessageBox.Show("A client must be selected to continue Fleet Service.")
                Me.Close()
                Exit Sub
            End If

            Dim lInstalls As List(Of PlusDataTransfer.cInstallDR) = Nothing
            ' Install records for the chosen vehicle. A failed lookup sets bDisconnected and ends
            ' the click with no message.
            If Not PlusClientData.WSUtils.WSRetry(Sub()
                                                      lInstalls = Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of PlusDataTransfer.cInstallDR)) _
                                                            (m_oWebService.QS_GetInstallsForVehicle(m_oClientData.DataWebSession, ofrmVehicleVerify.VehicleID, m_iJurisdictionID))
                                                  End Sub, 3, 3000) Then
                bDisconnected = True
                Exit Sub
            End If

            ' An install with no RemDate means the vehicle already has a unit. If the tech
            ' continues, ServiceID becomes SwapCamera, and that ID is used for the appointment
            ' below.
            If lInstalls.Where(Function(x) Not x.RemDate.HasValue).Count > 0 Then
                If Windows.Forms.DialogResult.No = MessageBox.Show("This vehicle already has another unit installed. Continue anyway?", "", MessageBoxButtons.YesNo) Then
                    Exit Sub
                End If
                'Lets call this a camera swap instead of install.
                m_oServiceItems.ServiceID = PlusDomain.ServiceID.SwapCamera
            End If

            m_oServiceItems.VehicleID = ofrmVehicleVerify.VehicleID
            m_oServiceItems.ClientFirstName = ofrmVehicleVerify.FirstName
            m_oServiceItems.ClientLastName = ofrmVehicleVerify.LastName

            If m_oClientData.IsOnline Then
                If Not m_oDevice.CameraConnected Then
                    If m_oClientData.LSWebService.CheckInstalledCameraForRecall(m_oClientData.DataWebSession, m_oServiceItems.VehicleID) Then
                        MessageBox.Show("The camera on this vehicle's install record must be swapped. Please connect the client's current camera and proceed with the service. The data will be downloaded and the camera will be swapped during the service.")
                        Exit Sub
                    Else
                        'everything is clean. move on.
                    End If
                End If
            End If

            ' CreateAppointment returns 0 when the web call fails. A value not above 0 ends the
            ' handler with the form open and no message.
            m_oServiceItems.AppointmentID = CreateAppointment(m_oServiceItems.VehicleID, m_oServiceItems.ServiceID)

            If m_oServiceItems.AppointmentID > 0 Then

                oLogItem = New PlusBusi.cQuickService.QuickServiceLogItem
                oLogItem.AppointmentID = m_oServiceItems.AppointmentID
                oLogItem.ClientID = m_oServiceItems.ClientID
                oLogItem.QSServiceStepID = Nothing
                oLogItem.QSServiceStepResultDetails = "Fleet Service - Skipping client and phone verification."
                oLogItem.QSServiceStepResultID = Nothing
                oLogItem.Serial = m_oServiceItems.HandsetSerial
                UploadQSLog(oLogItem)

                'Client or vehicle systemMessages
                m_fMain.ShowSystemMessages(m_oServiceItems.ClientID, PlusDomain.SystemMessageTypeID.Alert_Client, m_fMain, m_oServiceItems.LocationID, True)
                m_fMain.ShowSystemMessages(m_oServiceItems.VehicleID, PlusDomain.SystemMessageTypeID.Alert_Vehicle, m_fMain, m_oServiceItems.LocationID, True)

                ' Unlike the Monitor path, this test also refetches when RegionRules is Nothing.
                If m_oDevice.RegionRules Is Nothing OrElse m_oDevice.RegionRules.Count = 0 Then
                    If Not PlusClientData.WSUtils.WSRetry(Sub()
                                                              m_oDevice.RegionRules = Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of PlusDataTransfer.RegionRuleDetailDR)) _
                                                        (m_oWebService.QS_GetRegionRules(m_oServiceItems.ClientID, m_oServiceItems.JurisdictionID, m_oClientData.LoginDR.WebUserID))
                                                          End Sub, 3, 3000) Then
                        bDisconnected = True
                        Exit Sub
                    End If
                End If



                Dim sOptions As String = ""
                If Not PlusClientData.WSUtils.WSRetry(Sub()
                                                          sOptions = m_oWebService.QS_GetUnifiedOptionFileForClient(m_oClientData.DataWebSession, m_oServiceItems.ClientID, m_oServiceItems.JurisdictionID)
                                                      End Sub, 3, 3000) Then
                    bDisconnected = True
                    Exit Sub
                End If
                If sOptions = "" Then
                    'Client had no options, can't install
                    oLogItem = New PlusBusi.cQuickService.QuickServiceLogItem
                    oLogItem.AppointmentID = m_oServiceItems.AppointmentID
                    oLogItem.ClientID = m_oDevice.ClientID
                    oLogItem.QSServiceStepID = Nothing
                    oLogItem.QSServiceStepResultDetails = "Client had no unified options available for install."
                    oLogItem.QSServiceStepResultID = Nothing
                    oLogItem.Serial = m_oDevice.HandsetSerialNumber
                    UploadQSLog(oLogItem)
                    MessageBox.Show("Client did Not have options, cannot install")
                    Me.Close()

                    Exit Sub
                End If
                m_oServiceItems.Options = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Collections.Generic.SortedDictionary(Of String, Object)) _
                    (m_oWebService.QS_GetUnifiedOptionFileForClient(m_oClientData.DataWebSession, m_oServiceItems.ClientID, m_oServiceItems.JurisdictionID))


                Dim lSvceTypes As New List(Of Integer)
                lSvceTypes.Add(PlusDomain.ServiceID.FleetInstall)
                lSvceTypes.Add(PlusDomain.ServiceID.Monitor)
                lSvceTypes.Add(PlusDomain.ServiceID.SwapCamera)

                m_oServiceItems.NextServiceDate = Date.Now.AddDays(m_oWebService.GetClientMonitoringIntvl_fleet(m_oClientData.DataWebSession, m_oServiceItems.ClientID, m_iJurisdictionID)).ToShortDateString & " 11:59pm"
                m_oClientData.WriteLLF("DBG - AppointmentID: " & m_oServiceItems.AppointmentID.ToString)
                Dim oSvceInstall As New QSService(m_oDevice, m_oClientData, m_oServiceItems, PlusDomain.QSServiceID.Install, _
                                                  m_oWebService, m_iJurisdictionID, m_oTamperingInformation, m_oServiceItems.IsHandsetOnlyService, False)
                Dim oFrm As New fFLT_Service(m_oClientData, m_oWebService, m_oDevice, oSvceInstall, fMain, QSInvoiceItems)
                If oFrm.ExitService = False Then
                    oFrm.MdiParent = m_fMain
                    AddHandler oFrm.CloseServiceForm, AddressOf Me.Handle_CloseServiceForm
                    oFrm.Show()
                Else
                    bDisconnected = True
                    StopLLFWriter()
                End If

                Me.Hide()
                Me.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Finds the handset's newest open install in the cached start response and asks the tech to
    ''' confirm its vehicle. A confirmed, matching vehicle gets an instant appointment (LampReplace
    ''' when ServiceID already holds LampReplace, EarlyRecall otherwise), and the service arguments
    ''' take that vehicle and client. Returns True only for an appointment ID above 0. No install,
    ''' or a different vehicle, shows a message and returns False.
    ''' </summary>
    Private Function CreateAppointmentForMonitorOrRecall(ByVal iServiceType As PlusDomain.EventLogServiceID) As Boolean
        Dim oLogItem As New PlusBusi.cQuickService.QuickServiceLogItem

        oLogItem = New PlusBusi.cQuickService.QuickServiceLogItem
        oLogItem.AppointmentID = 0
        oLogItem.ClientID = m_oDevice.ClientID
        oLogItem.QSServiceStepID = Nothing
        oLogItem.QSServiceStepResultDetails = "Fleet service - no appointment for monitor. Attempting lookup by serial."
        oLogItem.QSServiceStepResultID = Nothing
        oLogItem.Serial = m_oDevice.HandsetSerialNumber
        UploadQSLog(oLogItem)

        Dim ComboLinq = From x In Me.m_oQSWSResponse.Installs
                        Where x.Serial = m_oDevice.HandsetSerialNumber And Not x.RemDate.HasValue
        ' With two open installs for the serial, the one with the later InstDate is chosen.
        ' FirstOrDefault gives Nothing when there are none, which leads to the no-install branch.
        Dim MaxInstallRecord = (From x In ComboLinq Order By x.InstDate Descending).FirstOrDefault

        If Not (MaxInstallRecord Is Nothing) Then

            oLogItem = New PlusBusi.cQuickService.QuickServiceLogItem
            oLogItem.AppointmentID = 0
            oLogItem.ClientID = m_oDevice.ClientID
            oLogItem.QSServiceStepID = Nothing
            oLogItem.QSServiceStepResultDetails = "Serial " & m_oDevice.HandsetSerialNumber & " has an install record in vehicle " & MaxInstallRecord.VehicleID & ". Prompting tech to confirm"
            oLogItem.QSServiceStepResultID = Nothing
            oLogItem.Serial = m_oDevice.HandsetSerialNumber
            UploadQSLog(oLogItem)

            ' The dialog is prefilled with the handset serial, VehicleID divided by 100, and the
            ' VehicleID itself.
            Dim ofrmVehicleVerify As New fClientVehicleVerify(m_fMain, m_oClientData, m_oServiceItems.HandsetSerial, _
                                                                        MaxInstallRecord.VehicleID / 100, MaxInstallRecord.VehicleID, PlusDomain.ClientSelectionType.AnyClient)
            ofrmVehicleVerify.BringToFront()
            ofrmVehicleVerify.Focus()
            ofrmVehicleVerify.ShowDialog()

            ' Both must hold: the tech confirmed, and the dialog's VehicleID still equals the
            ' install's. VB's And evaluates both sides, and choosing another vehicle counts as a
            ' mismatch.
            If (ofrmVehicleVerify.Correct And ofrmVehicleVerify.VehicleID = MaxInstallRecord.VehicleID) Then

                oLogItem = New PlusBusi.cQuickService.QuickServiceLogItem
                oLogItem.AppointmentID = 0
                oLogItem.ClientID = m_oDevice.ClientID
                oLogItem.QSServiceStepID = Nothing
                oLogItem.QSServiceStepResultDetails = "Technician verified vehicle " & MaxInstallRecord.VehicleID & " as having device " & m_oDevice.HandsetSerialNumber
                oLogItem.QSServiceStepResultID = Nothing
                oLogItem.Serial = m_oDevice.HandsetSerialNumber
                UploadQSLog(oLogItem)

                If m_oServiceItems.ServiceID = PlusDomain.ServiceID.LampReplace Then
                    m_oServiceItems.AppointmentID = CreateAppointment(ofrmVehicleVerify.VehicleID, PlusDomain.ServiceID.LampReplace)
                Else
                    m_oServiceItems.AppointmentID = CreateAppointment(ofrmVehicleVerify.VehicleID, PlusDomain.ServiceID.EarlyRecall)
                End If

                ' VehicleID and ClientID are stored even when appointment creation returned 0.
                m_oServiceItems.VehicleID = ofrmVehicleVerify.VehicleID
                m_oServiceItems.ClientID = ofrmVehicleVerify.ClientID

                If m_oServiceItems.AppointmentID > 0 Then
                    Return True
                Else
                    Return False
                End If
            Else
                oLogItem = New PlusBusi.cQuickService.QuickServiceLogItem
                oLogItem.AppointmentID = 0
                oLogItem.ClientID = m_oDevice.ClientID
                oLogItem.QSServiceStepID = Nothing
                oLogItem.QSServiceStepResultDetails = "Device installed to " & MaxInstallRecord.VehicleID & " but tech selected vehicle " & ofrmVehicleVerify.VehicleID & ".  Recommending a deinstall."
                oLogItem.QSServiceStepResultID = Nothing
                oLogItem.Serial = m_oDevice.HandsetSerialNumber
                UploadQSLog(oLogItem)
                MessageBox.Show("Sorry, this device is installed to vehicleID " & MaxInstallRecord.VehicleID & ".  Please run a deinstall first.")
                Return False
            End If
        Else
            oLogItem = New PlusBusi.cQuickService.QuickServiceLogItem
            oLogItem.AppointmentID = 0
            oLogItem.ClientID = m_oDevice.ClientID
            oLogItem.QSServiceStepID = Nothing
            oLogItem.QSServiceStepResultDetails = "No install found for this serial, requesting tech runs an install instead of a monitor."
            oLogItem.QSServiceStepResultID = Nothing
            oLogItem.Serial = m_oDevice.HandsetSerialNumber
            UploadQSLog(oLogItem)

            MessageBox.Show("Sorry, no install was found for this serial. Please run an install service.")
            Return False
        End If
    End Function

    ''' <summary>
    ''' Uses the same lookup and confirmation as the monitor helper, but forces ServiceID to
    ''' SwapCamera first. When the service arguments already hold an appointment above 0, it is kept
    ''' and VehicleID and ClientID stay unchanged. Otherwise a SwapCamera appointment is created and
    ''' the vehicle and client are stored. Returns True for a kept or new appointment.
    ''' </summary>
    Private Function CreateAppointmentForInterlockExchange() As Boolean
        Dim oLogItem As New PlusBusi.cQuickService.QuickServiceLogItem

        m_oServiceItems.ServiceID = PlusDomain.ServiceID.SwapCamera

        oLogItem = New PlusBusi.cQuickService.QuickServiceLogItem
        oLogItem.AppointmentID = 0
        oLogItem.ClientID = m_oDevice.ClientID
        oLogItem.QSServiceStepID = Nothing
        oLogItem.QSServiceStepResultDetails = "Fleet service  - no appointments for interlock exchange lookup -  Attempting lookup by serial."
        oLogItem.QSServiceStepResultID = Nothing
        oLogItem.Serial = m_oDevice.HandsetSerialNumber
        UploadQSLog(oLogItem)

        Dim lMatchingInstalls = From x In m_oQSWSResponse.Installs
                    Where x.Serial = m_oDevice.HandsetSerialNumber And Not x.RemDate.HasValue
        Dim MaxInstallRecord = (From x In lMatchingInstalls Order By x.InstDate Descending).FirstOrDefault

        If Not (MaxInstallRecord Is Nothing) Then

            oLogItem = New PlusBusi.cQuickService.QuickServiceLogItem
            oLogItem.AppointmentID = 0
            oLogItem.ClientID = m_oDevice.ClientID
            oLogItem.QSServiceStepID = Nothing
            oLogItem.QSServiceStepResultDetails = "Serial " & m_oDevice.HandsetSerialNumber & " has an install record in vehicle " & MaxInstallRecord.VehicleID & ". Prompting tech to confirm"
            oLogItem.QSServiceStepResultID = Nothing
            oLogItem.Serial = m_oDevice.HandsetSerialNumber
            UploadQSLog(oLogItem)


            Dim ofrmVehicleVerify As New fClientVehicleVerify(m_fMain, m_oClientData, m_oServiceItems.HandsetSerial, MaxInstallRecord.VehicleID / 100, _
                                                MaxInstallRecord.VehicleID, PlusDomain.ClientSelectionType.AnyClient)
            ofrmVehicleVerify.BringToFront()
            ofrmVehicleVerify.Focus()
            ofrmVehicleVerify.ShowDialog()


            If (ofrmVehicleVerify.Correct And ofrmVehicleVerify.VehicleID = MaxInstallRecord.VehicleID) Then

                oLogItem = New PlusBusi.cQuickService.QuickServiceLogItem
                oLogItem.AppointmentID = 0
                oLogItem.ClientID = m_oDevice.ClientID
                oLogItem.QSServiceStepID = Nothing
                oLogItem.QSServiceStepResultDetails = "Technician verified vehicle " & MaxInstallRecord.VehicleID & " as having device " & m_oDevice.HandsetSerialNumber
                oLogItem.QSServiceStepResultID = Nothing
                oLogItem.Serial = m_oDevice.HandsetSerialNumber
                UploadQSLog(oLogItem)
                ' An existing appointment ID is reused as is, so nothing is created in that case.
                If m_oServiceItems.AppointmentID > 0 Then
                Else
                    m_oServiceItems.AppointmentID = CreateAppointment(ofrmVehicleVerify.VehicleID, PlusDomain.ServiceID.SwapCamera)
                    m_oServiceItems.VehicleID = ofrmVehicleVerify.VehicleID
                    m_oServiceItems.ClientID = ofrmVehicleVerify.ClientID
                    If m_oServiceItems.AppointmentID <= 0 Then
                        Return False
                    End If
                End If
            Else
                oLogItem = New PlusBusi.cQuickService.QuickServiceLogItem
                oLogItem.AppointmentID = 0
                oLogItem.ClientID = m_oDevice.ClientID
                oLogItem.QSServiceStepID = Nothing
                oLogItem.QSServiceStepResultDetails = "Device installed to " & MaxInstallRecord.VehicleID & " but tech selected vehicle " & ofrmVehicleVerify.VehicleID & ".  Recommending a deinstall."
                oLogItem.QSServiceStepResultID = Nothing
                oLogItem.Serial = m_oDevice.HandsetSerialNumber
                UploadQSLog(oLogItem)
                MessageBox.Show("Sorry, this device is installed to vehicleID " & MaxInstallRecord.VehicleID & ".  Please run a deinstall first.")
                Return False
            End If
        Else
            oLogItem = New PlusBusi.cQuickService.QuickServiceLogItem
            oLogItem.AppointmentID = 0
            oLogItem.ClientID = m_oDevice.ClientID
            oLogItem.QSServiceStepID = Nothing
            oLogItem.QSServiceStepResultDetails = "No install found for this serial, requesting tech runs an install instead of an Interlock Exchange."
            oLogItem.QSServiceStepResultID = Nothing
            oLogItem.Serial = m_oDevice.HandsetSerialNumber
            UploadQSLog(oLogItem)

            MessageBox.Show("Sorry, no install was found for this serial. Please run an install service.")
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Logs the request, asks QS_CreateInstantAppointment for an appointment for the vehicle and
    ''' service type at the stored location and user, logs the result and returns the new ID. A
    ''' failed WSRetry returns 0, and every caller tests for a value above 0. The log item is typed
    ''' Object, so its properties are set through late binding.
    ''' </summary>
    Private Function CreateAppointment(ByVal iVehicleID As Long, ByVal iServiceType As Integer) As Integer
        Dim oLogItem As Object = New PlusBusi.cQuickService.QuickServiceLogItem
        oLogItem.AppointmentID = 0
        oLogItem.ClientID = m_oServiceItems.ClientID
        oLogItem.QSServiceStepID = Nothing
        oLogItem.QSServiceStepResultDetails = "Creating instant appointment for vehicle " & iVehicleID & " ServiceID " & iServiceType & "."
        oLogItem.QSServiceStepResultID = Nothing
        oLogItem.Serial = m_oServiceItems.HandsetSerial
        UploadQSLog(oLogItem)

        Dim iApptID As Integer = -1
        If Not PlusClientData.WSUtils.WSRetry(Sub()
                                                  iApptID = m_oWebService.QS_CreateInstantAppointment(m_oClientData.DataWebSession, m_oServiceItems.JurisdictionID, _
                                                                    iVehicleID, Nothing, iServiceType, m_oServiceItems.LocationID, m_oServiceItems.WebUserID)

                                              End Sub, 3, 3000) Then
            Return 0
        Else
            oLogItem = New PlusBusi.cQuickService.QuickServiceLogItem
            oLogItem.AppointmentID = iApptID
            oLogItem.ClientID = m_oServiceItems.ClientID
            oLogItem.QSServiceStepID = Nothing
            oLogItem.QSServiceStepResultDetails = "Instant appointment creation result for vehicleid " & iVehicleID & " ServiceID " & iServiceType & "."
            oLogItem.QSServiceStepResultID = Nothing
            oLogItem.Serial = m_oServiceItems.HandsetSerial
            UploadQSLog(oLogItem)
            Return iApptID
        End If
    End Function

    ''' <summary>
    ''' For each connected unit (relay, then camera, then handset), asks QS_CheckInstallStatus for
    ''' install records of its serial; any record adds a line to one warning and blocks the install.
    ''' With relay R1 and handset H1 both installed, the message lists R1 and then H1, each as a
    ''' unit type and serial joined by a tab, before the closing request. A web failure returns
    ''' False with no message. ForceCalibration is reset to False first.
    ''' </summary>
    Private Function CheckForInstalledDevices() As Boolean
        Dim oLogItem As New PlusBusi.cQuickService.QuickServiceLogItem

        Dim sAlreadyInstalledString As String = "This install can not continue. The following unit(s) are currently marked as installed in other vehicles and can not be installed in this vehicle:"
        Dim bCouldNotContinue As Boolean = False

        m_oServiceItems.ForceCalibration = False
        If m_oDevice.RelayConnected Then
            Dim oRelayInstalls As List(Of PlusDataTransfer.cInstallDR) = New List(Of PlusDataTransfer.cInstallDR)
            If Not PlusClientData.WSUtils.WSRetry(Sub()
                                                      oRelayInstalls = Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of PlusDataTransfer.cInstallDR)) _
                                                            (m_oWebService.QS_CheckInstallStatus(m_oClientData.DataWebSession, m_oClientData.GetJurisdictionID, m_oServiceItems.RelaySerial, m_oClientData.LoginDR.WebUserID))
                                                  End Sub, 3, 3000) Then
                Return False
            End If
            If oRelayInstalls.Count > 0 Then
                oLogItem = New PlusBusi.cQuickService.QuickServiceLogItem
                oLogItem.AppointmentID = 0
                oLogItem.ClientID = m_oDevice.ClientID
                oLogItem.QSServiceStepID = Nothing
                ' Only the first record's vehicle goes into the log text. The relay serial set as
                ' Serial here is replaced by the handset serial inside UploadQSLog.
                oLogItem.QSServiceStepResultDetails = "This relay can not be installed. It is installed to vehicle: " & oRelayInstalls.FirstOrDefault.VehicleID.ToString
                oLogItem.QSServiceStepResultID = Nothing
                oLogItem.Serial = m_oDevice.RelaySerialNumber
                UploadQSLog(oLogItem)

                sAlreadyInstalledString &= vbCrLf & "Unit Type: Relay" & vbTab & "Serial: " & m_oServiceItems.RelaySerial
                bCouldNotContinue = True
            End If
        End If

        If m_oDevice.CameraConnected Then
            Dim oCameraInstalls As List(Of PlusDataTransfer.cInstallDR) = New List(Of PlusDataTransfer.cInstallDR)
            If Not PlusClientData.WSUtils.WSRetry(Sub()
                                                      oCameraInstalls = Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of PlusDataTransfer.cInstallDR)) _
                                                            (m_oWebService.QS_CheckInstallStatus(m_oClientData.DataWebSession, m_oClientData.GetJurisdictionID, m_oServiceItems.CameraSerial, m_oClientData.LoginDR.WebUserID))
                                                  End Sub, 3, 3000) Then
                Return False
            End If
            If oCameraInstalls.Count > 0 Then
                oLogItem = New PlusBusi.cQuickService.QuickServiceLogItem
                oLogItem.AppointmentID = 0
                oLogItem.ClientID = m_oDevice.ClientID
                oLogItem.QSServiceStepID = Nothing
                oLogItem.QSServiceStepResultDetails = "This camera can not be installed. It is installed to vehicle: " & oCameraInstalls.FirstOrDefault.VehicleID.ToString
                oLogItem.QSServiceStepResultID = Nothing
                oLogItem.Serial = m_oDevice.CameraSerialNumber
                UploadQSLog(oLogItem)

                bCouldNotContinue = True
                sAlreadyInstalledString &= vbCrLf & "Unit Type: Camera" & vbTab & "Serial: " & m_oServiceItems.CameraSerial
            End If
        End If

        If m_oDevice.HandsetConnected Then
            Dim oHandsetInstalls As List(Of PlusDataTransfer.cInstallDR) = New List(Of PlusDataTransfer.cInstallDR)
            If Not PlusClientData.WSUtils.WSRetry(Sub()
                                                      oHandsetInstalls = Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of PlusDataTransfer.cInstallDR)) _
                                                            (m_oWebService.QS_CheckInstallStatus(m_oClientData.DataWebSession, m_oClientData.GetJurisdictionID, m_oServiceItems.HandsetSerial, m_oClientData.LoginDR.WebUserID))
                                                  End Sub, 3, 3000) Then
                Return False
            End If
            If oHandsetInstalls.Count > 0 Then
                oLogItem = New PlusBusi.cQuickService.QuickServiceLogItem
                oLogItem.AppointmentID = 0
                oLogItem.ClientID = m_oDevice.ClientID
                oLogItem.QSServiceStepID = Nothing
                oLogItem.QSServiceStepResultDetails = "This handset can not be installed. It is installed to vehicle: " & oHandsetInstalls.FirstOrDefault.VehicleID.ToString
                oLogItem.QSServiceStepResultID = Nothing
                oLogItem.Serial = m_oDevice.HandsetSerialNumber
                UploadQSLog(oLogItem)

                bCouldNotContinue = True
                sAlreadyInstalledString &= vbCrLf & "Unit Type: Handset" & vbTab & "Serial: " & m_oServiceItems.HandsetSerial
            End If
        End If

        If bCouldNotContinue Then
            sAlreadyInstalledString &= vbCrLf & "Please connect units that are not marked as installed."
            MessageBox.Show(sAlreadyInstalledString, "Units Are Already Installed", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Follows the Monitor flow, with EarlyRecall service and event IDs and a MonitorQSService, but
    ''' has no vehicle-swap branch. The next service date is computed before the empty-options
    ''' check.
    ''' </summary>
    Private Sub btnEarlyRecall_Click(sender As Object, e As EventArgs) Handles btnEarlyRecall.Click
        If Not m_oClientData.OnlineCheck Then
            MessageBox.Show("You must be online to use QuickService.")
            If Not m_oDevice Is Nothing Then
                m_oDevice.Disconnect()
            End If
            bDisconnected = True
            Return
        End If

        'Check whether the client is in the right program type to use quickservice
        If Not (m_oServiceItems.clientProgramType = PlusDomain.ProgramTypeID.FLT _
                                        Or m_oServiceItems.clientProgramType = PlusDomain.ProgramTypeID.FLT_CAM) Then
            MessageBox.Show("This client isn't enrolled in fleet servicing.  Please run the service using the correct button at the top of the screen.")
            m_oDevice.Disconnect()
            bDisconnected = True
            Exit Sub
        End If

        'Set Tampering Information
        SetTamperingInformation()


        Dim oLogItem As New PlusBusi.cQuickService.QuickServiceLogItem
        oLogItem.AppointmentID = m_oServiceItems.AppointmentID
        oLogItem.ClientID = m_oDevice.ClientID
        oLogItem.QSServiceStepID = Nothing
        oLogItem.QSServiceStepResultDetails = "Fleet Service Early Recall selected. Relay serial:" & m_oDevice.RelaySerialNumber & " CameraSerial:" & m_oDevice.CameraSerialNumber
        oLogItem.QSServiceStepResultID = Nothing
        oLogItem.Serial = m_oDevice.HandsetSerialNumber
        UploadQSLog(oLogItem)

        ' Must be set before the helper call so that the helper creates an EarlyRecall appointment
        ' rather than a LampReplace one.
        m_oServiceItems.ServiceID = PlusDomain.ServiceID.EarlyRecall 'ID for early recall service in lsp
        m_oServiceItems.EventLogServiceID = PlusDomain.EventLogServiceID.EarlyRecall
        ' On False the helper has already shown its own message, and this one follows it.
        If Not CreateAppointmentForMonitorOrRecall(PlusDomain.EventLogServiceID.EarlyRecall) Then
            MessageBox.Show("No appointment found and could not create one. Unable to monitor.")
        Else
            'If the camera to be installed in this service is already installed elsewhere, report this as a recall/install and don't start this monitor.
            If m_oClientData.IsOnline Then
                If Not m_oDevice.CameraConnected Then
                    If m_oClientData.LSWebService.CheckInstalledCameraForRecall(m_oClientData.DataWebSession, m_oServiceItems.VehicleID) Then
                        MessageBox.Show("The camera on this vehicle's install record must be swapped. Please connect the client's current camera and proceed with the service. The data will be downloaded and the camera will be swapped during the service.")
                        Exit Sub
                    End If
                End If
            End If

            'Client or vehicle systemMessages
            m_fMain.ShowSystemMessages(m_oServiceItems.ClientID, PlusDomain.SystemMessageTypeID.Alert_Client, m_fMain, m_oServiceItems.LocationID, True)
            m_fMain.ShowSystemMessages(m_oServiceItems.VehicleID, PlusDomain.SystemMessageTypeID.Alert_Vehicle, m_fMain, m_oServiceItems.LocationID, True)

            If m_oDevice.RegionRules.Count = 0 Then
                If Not PlusClientData.WSUtils.WSRetry(Sub()
                                                          m_oDevice.RegionRules = Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of PlusDataTransfer.RegionRuleDetailDR)) _
                                                    (m_oWebService.QS_GetRegionRules(m_oServiceItems.ClientID, m_oServiceItems.JurisdictionID, m_oClientData.LoginDR.WebUserID))
                                                      End Sub, 3, 3000) Then
                    bDisconnected = True
                    Exit Sub
                End If
            End If

            Dim sOptions As String = ""
            If Not PlusClientData.WSUtils.WSRetry(Sub()
                                                      sOptions = m_oWebService.QS_GetUnifiedOptionFileForClient(m_oClientData.DataWebSession, m_oServiceItems.ClientID, m_oServiceItems.JurisdictionID)
                                                  End Sub, 3, 3000) Then
                bDisconnected = True
                Exit Sub
            End If

            ' The next service date is computed here, before the options test, so even a run that
            ' stops on empty options has already stored it.
            m_oServiceItems.NextServiceDate = Date.Now.AddDays(m_oWebService.GetClientMonitoringIntvl_fleet(m_oClientData.DataWebSession, m_oServiceItems.ClientID, m_iJurisdictionID)).ToShortDateString & " 11:59pm"
            If sOptions = "" Then
                'Client had no options, can't install
                oLogItem = New PlusBusi.cQuickService.QuickServiceLogItem
                oLogItem.AppointmentID = m_oServiceItems.AppointmentID
                oLogItem.ClientID = m_oDevice.ClientID
                oLogItem.QSServiceStepID = Nothing
                oLogItem.QSServiceStepResultDetails = "Client had no unified options available for install."
                oLogItem.QSServiceStepResultID = Nothing
                oLogItem.Serial = m_oDevice.HandsetSerialNumber
                UploadQSLog(oLogItem)
                MessageBox.Show("Client did Not have options, cannot install")
                Me.Close()
                Exit Sub
            End If

            m_oServiceItems.Options = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Collections.Generic.SortedDictionary(Of String, Object)) _
                            (m_oWebService.QS_GetUnifiedOptionFileForClient(m_oClientData.DataWebSession, m_oServiceItems.ClientID, m_oServiceItems.JurisdictionID))

            m_oClientData.WriteLLF("DBG - AppointmentID: " & m_oServiceItems.AppointmentID.ToString)

            Dim oSvceMonitor As New QSService(m_oDevice, m_oClientData, m_oServiceItems, PlusDomain.QSServiceID.MonitorQSService, _
                                                  m_oWebService, m_iJurisdictionID, m_oTamperingInformation, m_oServiceItems.IsHandsetOnlyService, False)
            Dim oFrm As New fFLT_Service(m_oClientData, m_oWebService, m_oDevice, oSvceMonitor, fMain, QSInvoiceItems)
            If oFrm.ExitService = False Then
                oFrm.MdiParent = m_fMain
                AddHandler oFrm.CloseServiceForm, AddressOf Me.Handle_CloseServiceForm
                oFrm.Show()
            Else
                bDisconnected = True
                StopLLFWriter()
            End If

            Me.Hide()
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Removes an installed unit. It needs a relay or camera attached besides the handset, confirms
    ''' the vehicle of the handset's newest open install, creates a Deinstall appointment, loads
    ''' rules and options, and launches a Deinstall QSService.
    ''' </summary>
    Private Sub btnDeinstall_Click(sender As Object, e As EventArgs) Handles btnDeinstall.Click
        If Not m_oClientData.OnlineCheck Then
            MessageBox.Show("You must be online to use QuickService.")
            If Not m_oDevice Is Nothing Then
                m_oDevice.Disconnect()
            End If
            Exit Sub
        End If

        'Check whether the client is in the right program type to use quickservice
        If Not (m_oServiceItems.clientProgramType = PlusDomain.ProgramTypeID.FLT _
                                        Or m_oServiceItems.clientProgramType = PlusDomain.ProgramTypeID.FLT_CAM) Then
            MessageBox.Show("This client isn't enrolled in fleet servicing.  Please run the service using the correct button at the top of the screen.")
            m_oDevice.Disconnect()
            bDisconnected = True
            Exit Sub

        End If

        ' A handset alone can't be deinstalled; at least a camera or relay must be connected,
        ' otherwise the device is disconnected and the click ends.
        If m_oDevice.CameraConnected = False AndAlso m_oDevice.RelayConnected = False Then
            MessageBox.Show("Handset only Deinstall services are not allowed. Additional units needs to be connected to perform a deinstall.")
            If Not m_oDevice Is Nothing Then
                m_oDevice.Disconnect()
            End If
            Exit Sub


        End If
        'Set Tampering Information
        SetTamperingInformation()


        Dim oLogItem As New PlusBusi.cQuickService.QuickServiceLogItem
        oLogItem.AppointmentID = m_oServiceItems.AppointmentID
        oLogItem.ClientID = m_oDevice.ClientID
        oLogItem.QSServiceStepID = Nothing
        oLogItem.QSServiceStepResultDetails = "Fleet Service Deinstall selected. Relay serial:" & m_oDevice.RelaySerialNumber & " CameraSerial:" & m_oDevice.CameraSerialNumber
        oLogItem.QSServiceStepResultID = Nothing
        oLogItem.Serial = m_oDevice.HandsetSerialNumber
        UploadQSLog(oLogItem)

        ' A failed appointment lookup for the location sets bDisconnected and ends the click
        ' before any vehicle prompt.
        Dim lAppointments As List(Of PlusDataTransfer.cAppointmentDR) = Nothing
        If Not PlusClientData.WSUtils.WSRetry(Sub()
                                                  lAppointments = Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of PlusDataTransfer.cAppointmentDR)) _
                                                        (m_oWebService.QS_GetAppointmentsForLocation(m_oClientData.DataWebSession, m_iLocationID, m_iJurisdictionID))
                                              End Sub, 3, 3000) Then
            bDisconnected = True
            Exit Sub
        End If

        Dim ComboLinq1 = (From x In m_oQSWSResponse.Installs
                        Where x.Serial = m_oDevice.HandsetSerialNumber And IsNothing(x.RemDate)
                        Select x).ToList

        m_oServiceItems.ServiceID = PlusDomain.ServiceID.Deinstall
        m_oServiceItems.EventLogServiceID = PlusDomain.EventLogServiceID.Deinstall
        ' Picks the newest open install for the handset from the cached start response. The dialog
        ' below is prefilled with its vehicle so the tech can confirm it.
        Dim ComboLinq = From x In Me.m_oQSWSResponse.Installs
                        Where x.Serial = m_oDevice.HandsetSerialNumber And Not x.RemDate.HasValue
        Dim MaxInstallRecord = (From x In ComboLinq Order By x.InstDate Descending).FirstOrDefault

        'Prompt tech for vehicle since multiple installs may be present
        Dim ofrmVehicleVerify As New fClientVehicleVerify(m_fMain, m_oClientData, m_oServiceItems.HandsetSerial, MaxInstallRecord.VehicleID / 100, _
                                                MaxInstallRecord.VehicleID, PlusDomain.ClientSelectionType.AnyClient)
        ofrmVehicleVerify.BringToFront()
        ofrmVehicleVerify.Focus()
        ofrmVehicleVerify.ShowDialog()
        ' Only a confirmed choice of that same vehicle proceeds to a Deinstall appointment. Any
        ' other choice is logged, and the tech is sent to the vehicle on record.
        If (ofrmVehicleVerify.Correct And ofrmVehicleVerify.VehicleID = MaxInstallRecord.VehicleID) Then

            oLogItem = New PlusBusi.cQuickService.QuickServiceLogItem
            oLogItem.AppointmentID = 0
            oLogItem.ClientID = m_oDevice.ClientID
            oLogItem.QSServiceStepID = Nothing
            oLogItem.QSServiceStepResultDetails = "Technician verified vehicle " & MaxInstallRecord.VehicleID & " as having device " & m_oDevice.HandsetSerialNumber
            oLogItem.QSServiceStepResultID = Nothing
            oLogItem.Serial = m_oDevice.HandsetSerialNumber
            UploadQSLog(oLogItem)

            m_oServiceItems.AppointmentID = CreateAppointment(ofrmVehicleVerify.VehicleID, PlusDomain.ServiceID.Deinstall)
            m_oServiceItems.VehicleID = ofrmVehicleVerify.VehicleID
            m_oServiceItems.ClientID = ofrmVehicleVerify.ClientID
            If m_oServiceItems.AppointmentID <= 0 Then
                Exit Sub
            End If
        Else

            oLogItem = New PlusBusi.cQuickService.QuickServiceLogItem
            oLogItem.AppointmentID = 0
            oLogItem.ClientID = m_oDevice.ClientID
            oLogItem.QSServiceStepID = Nothing
            oLogItem.QSServiceStepResultDetails = "Deinstall service - Device installed to " & MaxInstallRecord.VehicleID & " but tech selected vehicle " & ofrmVehicleVerify.VehicleID & ".  Recommending a deinstall."
            oLogItem.QSServiceStepResultID = Nothing
            oLogItem.Serial = m_oDevice.HandsetSerialNumber
            UploadQSLog(oLogItem)
            MessageBox.Show("Sorry, this device is installed to vehicleID " & MaxInstallRecord.VehicleID & ".  Please run a deinstall on that vehicle.")
            Exit Sub
        End If

        'Client or vehicle systemMessages
        m_fMain.ShowSystemMessages(m_oServiceItems.ClientID, PlusDomain.SystemMessageTypeID.Alert_Client, m_fMain, m_oServiceItems.LocationID, True)
        m_fMain.ShowSystemMessages(m_oServiceItems.VehicleID, PlusDomain.SystemMessageTypeID.Alert_Vehicle, m_fMain, m_oServiceItems.LocationID, True)

        If m_oDevice.RegionRules.Count = 0 Then
            If Not PlusClientData.WSUtils.WSRetry(Sub()
                                                      m_oDevice.RegionRules = Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of PlusDataTransfer.RegionRuleDetailDR)) _
                                                (m_oWebService.QS_GetRegionRules(m_oServiceItems.ClientID, m_oServiceItems.JurisdictionID, m_oClientData.LoginDR.WebUserID))
                                                  End Sub, 3, 3000) Then
                bDisconnected = True
                Exit Sub
            End If
        End If

        Dim sOptions As String = ""
        If Not PlusClientData.WSUtils.WSRetry(Sub()
                                                  sOptions = m_oWebService.QS_GetUnifiedOptionFileForClient(m_oClientData.DataWebSession, m_oServiceItems.ClientID, m_oServiceItems.JurisdictionID)
                                              End Sub, 3, 3000) Then
            bDisconnected = True
            Exit Sub
        End If
        If sOptions = "" Then
            'Client had no options, can't install
            oLogItem = New PlusBusi.cQuickService.QuickServiceLogItem
            oLogItem.AppointmentID = m_oServiceItems.AppointmentID
            oLogItem.ClientID = m_oDevice.ClientID
            oLogItem.QSServiceStepID = Nothing
            oLogItem.QSServiceStepResultDetails = "Client had no unified options available for install."
            oLogItem.QSServiceStepResultID = Nothing
            oLogItem.Serial = m_oDevice.HandsetSerialNumber
            UploadQSLog(oLogItem)
            MessageBox.Show("Client did Not have options, cannot install")
            Me.Close()
            Exit Sub
        End If

        m_oServiceItems.Options = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Collections.Generic.SortedDictionary(Of String, Object)) _
            (m_oWebService.QS_GetUnifiedOptionFileForClient(m_oClientData.DataWebSession, m_oServiceItems.ClientID, m_oServiceItems.JurisdictionID))

        ' The next service date is a fixed date literal here, not derived from the fleet
        ' monitoring interval.
        m_oServiceItems.NextServiceDate = #1/1/2000#
        Dim lSvceTypes As New List(Of Integer)
        lSvceTypes.Add(PlusDomain.ServiceID.Deinstall)

        m_oClientData.WriteLLF("DBG - AppointmentID: " & m_oServiceItems.AppointmentID.ToString)
        Dim oSvceDeinstall As New QSService(m_oDevice, m_oClientData, m_oServiceItems, PlusDomain.QSServiceID.Deinstall, _
                                          m_oWebService, m_iJurisdictionID, m_oTamperingInformation, m_oServiceItems.IsHandsetOnlyService, False)
        Dim oFrm As New fFLT_Service(m_oClientData, m_oWebService, m_oDevice, oSvceDeinstall, fMain, QSInvoiceItems)
        If oFrm.ExitService = False Then
            oFrm.MdiParent = m_fMain
            AddHandler oFrm.CloseServiceForm, AddressOf Me.Handle_CloseServiceForm
            oFrm.Show()
        Else
            bDisconnected = True
            StopLLFWriter()
        End If

        Me.Hide()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Exchanges hardware on an installed vehicle. CreateAppointmentForInterlockExchange sets
    ''' SwapCamera and confirms or reuses an appointment, then the shared checks and loads run and a
    ''' CameraSwap QSService launches.
    ''' </summary>
    Private Sub btnInterlockExchange_Click(sender As Object, e As EventArgs) Handles btnInterlockExchange.Click
        If Not m_oClientData.OnlineCheck Then
            MessageBox.Show("You must be online to use Fleet Service.")
            If Not m_oDevice Is Nothing Then
                m_oDevice.Disconnect()
            End If
            bDisconnected = True
            Return
        End If

        'Check whether the client is in the right program type to use quickservice
        If Not (m_oServiceItems.clientProgramType = PlusDomain.ProgramTypeID.FLT _
                                        Or m_oServiceItems.clientProgramType = PlusDomain.ProgramTypeID.FLT_CAM) Then
            MessageBox.Show("This client isn't enrolled in fleet servicing.  Please run the service using the correct button at the top of the screen.")
            m_oDevice.Disconnect()
            bDisconnected = True
            Exit Sub

        End If

        SetTamperingInformation()

        Dim oLogItem As New PlusBusi.cQuickService.QuickServiceLogItem
        oLogItem.AppointmentID = m_oServiceItems.AppointmentID
        oLogItem.ClientID = m_oDevice.ClientID
        oLogItem.QSServiceStepID = Nothing
        oLogItem.QSServiceStepResultDetails = "Fleet Service Interlock Exchange selected. Relay serial:" & m_oDevice.RelaySerialNumber & " CameraSerial:" & m_oDevice.CameraSerialNumber
        oLogItem.QSServiceStepResultID = Nothing
        oLogItem.Serial = m_oDevice.HandsetSerialNumber
        UploadQSLog(oLogItem)

        If CreateAppointmentForInterlockExchange() Then
            'If the camera to be installed in this service is already installed elsewhere, report this as a recall/install and don't start this monitor.
            If m_oClientData.IsOnline Then
                If Not m_oDevice.CameraConnected Then
                    If m_oClientData.LSWebService.CheckInstalledCameraForRecall(m_oClientData.DataWebSession, m_oServiceItems.VehicleID) Then
                        MessageBox.Show("The camera on this vehicle's install record must be swapped. Please connect the client's current camera and proceed with the service. The data will be downloaded and the camera will be swapped during the service.")
                        Exit Sub
                    End If
                End If
            End If

            'Client or vehicle systemMessages
            m_fMain.ShowSystemMessages(m_oServiceItems.ClientID, PlusDomain.SystemMessageTypeID.Alert_Client, m_fMain, m_oServiceItems.LocationID, True)
            m_fMain.ShowSystemMessages(m_oServiceItems.VehicleID, PlusDomain.SystemMessageTypeID.Alert_Vehicle, m_fMain, m_oServiceItems.LocationID, True)

            If m_oDevice.RegionRules.Count = 0 Then
                If Not PlusClientData.WSUtils.WSRetry(Sub()
                                                          m_oDevice.RegionRules = Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of PlusDataTransfer.RegionRuleDetailDR)) _
                                                    (m_oWebService.QS_GetRegionRules(m_oServiceItems.ClientID, m_oServiceItems.JurisdictionID, m_oClientData.LoginDR.WebUserID))
                                                      End Sub, 3, 3000) Then
                    bDisconnected = True
                    Exit Sub
                End If
            End If

            Dim sOptions As String = ""
            If Not PlusClientData.WSUtils.WSRetry(Sub()
                                                      sOptions = m_oWebService.QS_GetUnifiedOptionFileForClient(m_oClientData.DataWebSession, m_oServiceItems.ClientID, m_oServiceItems.JurisdictionID)
                                                  End Sub, 3, 3000) Then
                bDisconnected = True
                Exit Sub
            End If
            If sOptions = "" Then
                'Client had no options, can't install
                oLogItem = New PlusBusi.cQuickService.QuickServiceLogItem
                oLogItem.AppointmentID = m_oServiceItems.AppointmentID
                oLogItem.ClientID = m_oDevice.ClientID
                oLogItem.QSServiceStepID = Nothing
                oLogItem.QSServiceStepResultDetails = "Client had no unified options available for install."
                oLogItem.QSServiceStepResultID = Nothing
                oLogItem.Serial = m_oDevice.HandsetSerialNumber
                UploadQSLog(oLogItem)
                MessageBox.Show("Client did Not have options, cannot install")
                Me.Close()

                Exit Sub
            End If
            m_oServiceItems.Options = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Collections.Generic.SortedDictionary(Of String, Object)) _
                (m_oWebService.QS_GetUnifiedOptionFileForClient(m_oClientData.DataWebSession, m_oServiceItems.ClientID, m_oServiceItems.JurisdictionID))

            Dim lSvceTypes As New List(Of Integer)
            lSvceTypes.Add(PlusDomain.ServiceID.SwapCamera)
            ' EventLogServiceID is set only after the options load, so a click that stops earlier
            ' leaves the previous value in place.
            m_oServiceItems.EventLogServiceID = PlusDomain.EventLogServiceID.InterlockExchange
            m_oServiceItems.NextServiceDate = Date.Now.AddDays(m_oWebService.GetClientMonitoringIntvl_fleet(m_oClientData.DataWebSession, m_oServiceItems.ClientID, m_iJurisdictionID)).ToShortDateString & " 11:59pm"
            m_oClientData.WriteLLF("DBG - AppointmentID: " & m_oServiceItems.AppointmentID.ToString)
            Dim oSvceRoutine As New QSService(m_oDevice, m_oClientData, m_oServiceItems, PlusDomain.QSServiceID.CameraSwap, m_oWebService, m_iJurisdictionID, m_oTamperingInformation, m_oServiceItems.IsHandsetOnlyService, False)
            Dim oFrm As New fFLT_Service(m_oClientData, m_oWebService, m_oDevice, oSvceRoutine, fMain, QSInvoiceItems)
            If oFrm.ExitService = False Then
                oFrm.MdiParent = m_fMain
                AddHandler oFrm.CloseServiceForm, AddressOf Me.Handle_CloseServiceForm
                oFrm.Show()
            Else
                bDisconnected = True
                StopLLFWriter()
            End If


            Me.Hide()
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Repeats the recall lookups for each connected unit. A recalled handset or relay leaves
    ''' Deinstall and Receive Mail enabled and turns off Monitor, Early Recall and Interlock
    ''' Exchange; a camera recall alone does not block. Otherwise it enables the service buttons,
    ''' disables Install, and shows the start-response client's name and the device's service date.
    ''' A failed lookup sets bDisconnected and returns with the buttons unchanged.
    ''' </summary>
    Private Sub EnableButtons()
        Dim HandsetNeedsRecall As Boolean = False
        Dim RelayNeedsRecall As Boolean = False
        Dim CameraNeedsRecall As Boolean = False

        If m_oDevice.HandsetConnected Then
            If m_oDevice.HandsetConnected Then
                If Not PlusClientData.WSUtils.WSRetry(Sub()
                                                          HandsetNeedsRecall = m_oWebService.QS_CheckForRecall(m_oClientData.DataWebSession, m_oClientData.GetJurisdictionID, m_oDevice.HandsetSerialNumber)
                                                      End Sub, 3, 3000) Then
                    bDisconnected = True
                    Exit Sub
                End If
            End If

        End If
        If m_oDevice.RelayConnected Then
            If Not PlusClientData.WSUtils.WSRetry(Sub()
                                                      RelayNeedsRecall = m_oWebService.QS_CheckForRecall(m_oClientData.DataWebSession, m_oClientData.GetJurisdictionID, m_oDevice.RelaySerialNumber)
                                                  End Sub, 3, 3000) Then
                bDisconnected = True
                Exit Sub
            End If
        End If
        If m_oDevice.CameraConnected Then
            If Not PlusClientData.WSUtils.WSRetry(Sub()
                                                      CameraNeedsRecall = m_oWebService.QS_CheckForRecall(m_oClientData.DataWebSession, m_oClientData.GetJurisdictionID, m_oDevice.CameraSerialNumber)
                                                  End Sub, 3, 3000) Then
                bDisconnected = True
                Exit Sub
            End If
        End If

        ' Only the handset and relay results decide this branch; CameraNeedsRecall is collected
        ' but not part of the test.
        If HandsetNeedsRecall OrElse RelayNeedsRecall Then
            'This device is recalled, don't service it


            lblAssignedName.Text = "The handset or relay are marked for recall"

            btnDeinstall.Enabled = True
            btnReceiveMail.Enabled = True
            btnMonitor.Enabled = False
            btnEarlyRecall.Enabled = False
            btnInterlockExchange.Enabled = False
            Exit Sub
        End If

        m_oServiceItems.ClientFirstName = m_oQSWSResponse.oClient.FirstName
        m_oServiceItems.ClientLastName = m_oQSWSResponse.oClient.LastName

        btnMonitor.Enabled = True
        btnEarlyRecall.Enabled = True
        btnDeinstall.Enabled = True
        btnInterlockExchange.Enabled = True
        btnInstall.Enabled = False
        btnSendMail.Enabled = True
        btnReceiveMail.Enabled = True

        lblAssignedName.Text = m_oServiceItems.ClientFirstName & " " & m_oServiceItems.ClientLastName

        lblCurNSD.Visible = True
        lblCurNSD.Text = "Current Next Service Date: " & m_oDevice.ServiceDate.ToShortDateString

    End Sub

    ''' <summary>
    ''' Selecting Yes runs EnableButtons, with its web lookups, again. It grows the form to 516 from
    ''' the 298 used without tampering details.
    ''' </summary>
    Private Sub optYes_CheckedChanged(sender As Object, e As EventArgs) Handles optYes.CheckedChanged
        EnableButtons()
        Me.Height = 516
    End Sub

    ''' <summary>
    ''' The Nothing check skips the work when the event fires before the constructor has created the
    ''' device. Otherwise it refreshes the buttons and shrinks the form back to 298.
    ''' </summary>
    Private Sub optNo_CheckedChanged(sender As Object, e As EventArgs) Handles optNo.CheckedChanged
        If Not m_oDevice Is Nothing Then
            EnableButtons()
            Me.Height = 298
        End If
    End Sub

    ''' <summary>
    ''' Copies the radio choice and the three comment boxes into m_oTamperingInformation. Choosing
    ''' No clears them to empty strings, so text typed earlier does not reach the service. Every
    ''' launch handler calls this before QSService is built.
    ''' </summary>
    Private Sub SetTamperingInformation()
        If optYes.Checked = True Then
            m_oTamperingInformation.Tampering = True
            m_oTamperingInformation.ClientComments = txtClientComments.Text
            m_oTamperingInformation.TamperingComments = txtTamperingComments.Text
            m_oTamperingInformation.TechnicianComments = txtTechnicianComments.Text
        Else
            m_oTamperingInformation.Tampering = False
            m_oTamperingInformation.ClientComments = ""
            m_oTamperingInformation.TamperingComments = ""
            m_oTamperingInformation.TechnicianComments = ""
        End If
    End Sub

    ''' <summary>
    ''' Handles a service form's CloseServiceForm event, with sender late bound. When raised from
    ''' another thread, it wraps itself in the callback delegate, and Invoke runs it again on the
    ''' sender's UI thread, where the second pass hides and closes the form.
    ''' </summary>
    Private Sub Handle_CloseServiceForm(ByVal sender As Object)
        If sender.InvokeRequired Then
            Dim oStartCallback As New CloseServiceForm_Handler_Callback(AddressOf Handle_CloseServiceForm)
            sender.Invoke(oStartCallback, New Object() {sender})
        Else
            sender.Hide()
            sender.Close()
        End If
    End Sub

    ''' <summary>
    ''' Opens the engine run type view through its presenter, which receives the live device
    ''' connection.
    ''' </summary>
    Private Sub butChangeEngineRunType_Click(sender As Object, e As EventArgs) Handles butChangeEngineRunType.Click
        Dim oEngineRunTypeView As New fEngineRunType(Me.m_oClientData)
        Dim oEngineRunTypePresenter As New PlusClientHelper.EngineRunTypePresenter(oEngineRunTypeView, Me.m_oDevice)
        oEngineRunTypePresenter.ShowView()
    End Sub

    ''' <summary>
    ''' Maps a service ID to a payment ID through a fixed table; Deinstall returns 2 and SwapCamera
    ''' returns 4. An ID not listed falls out of the Select Case, and a VB Function that reaches its
    ''' end without Return gives the Integer default 0.
    ''' </summary>
    Private Function ServiceIDToServicePaymentID(ByVal iServiceID As Integer) As Integer
        Select Case iServiceID
            Case PlusDomain.ServiceID.FleetInstall
                Return 3
            Case 3
                Return 1
            Case PlusDomain.ServiceID.LampReplace
                Return 1
            Case 18
                Return 1
            Case 105
                Return 1
            Case 28
                Return 9
            Case PlusDomain.ServiceID.SwapCamera
                Return 4
            Case PlusDomain.ServiceID.EarlyRecall
                Return 8
            Case PlusDomain.ServiceID.Deinstall
                Return 2
        End Select
    End Function

    ''' <summary>
    ''' Closes the browser form that raised the event when the event is BrowserCloseFromUser. CStr
    ''' on the enum value yields its numeric text, so sEvent must carry that number. All other
    ''' events are ignored.
    ''' </summary>
    Private Sub Handle_ServerEvent(ByVal sEvent As String, ByVal sEventArgs As System.Array, oSendingBrowser As fWebBrowser)
        If sEvent = CStr(PlusDataTransfer.WebBrowserEvent.BrowserCloseFromUser) Then
            oSendingBrowser.Hide()
            oSendingBrowser.Close()
        End If
    End Sub

    ''' <summary>
    ''' Follows the Deinstall flow but launches a ReceiveMail QSService and does not require an
    ''' attached camera or relay. The service and event IDs are set as plain numbers.
    ''' </summary>
    Private Sub btnReceiveMail_Click(sender As Object, e As EventArgs) Handles btnReceiveMail.Click
        If Not m_oClientData.OnlineCheck Then
            MessageBox.Show("You must be online to use QuickService.")
            If Not m_oDevice Is Nothing Then
                m_oDevice.Disconnect()
            End If
            Exit Sub
        End If

        'Check whether the client is in the right program type to use quickservice
        If Not (m_oServiceItems.clientProgramType = PlusDomain.ProgramTypeID.FLT _
                                        Or m_oServiceItems.clientProgramType = PlusDomain.ProgramTypeID.FLT_CAM) Then
            MessageBox.Show("This client isn't enrolled in fleet servicing.  Please run the service using the correct button at the top of the screen.")
            m_oDevice.Disconnect()
            bDisconnected = True
            Exit Sub
        End If

        'Set Tampering Information
        SetTamperingInformation()


        Dim oLogItem As New PlusBusi.cQuickService.QuickServiceLogItem
        oLogItem.AppointmentID = m_oServiceItems.AppointmentID
        oLogItem.ClientID = m_oDevice.ClientID
        oLogItem.QSServiceStepID = Nothing
        oLogItem.QSServiceStepResultDetails = "Fleet Service Receive Mail selected. Relay serial:" & m_oDevice.RelaySerialNumber & " CameraSerial:" & m_oDevice.CameraSerialNumber
        oLogItem.QSServiceStepResultID = Nothing
        oLogItem.Serial = m_oDevice.HandsetSerialNumber
        UploadQSLog(oLogItem)

        Dim ComboLinq1 = (From x In Me.m_oQSWSResponse.Installs
                        Where x.Serial = m_oDevice.HandsetSerialNumber And IsNothing(x.RemDate)
                        Select x).ToList

        ' These IDs are set before the vehicle confirmation and stay on the service arguments even
        ' if the click ends early.
        m_oServiceItems.ServiceID = 999
        m_oServiceItems.EventLogServiceID = 6

        Dim ComboLinq = From x In Me.m_oQSWSResponse.Installs
                        Where x.Serial = m_oDevice.HandsetSerialNumber And Not x.RemDate.HasValue
        Dim MaxInstallRecord = (From x In ComboLinq Order By x.InstDate Descending).FirstOrDefault

        'Prompt tech for vehicle since multiple installs may be present
        Dim ofrmVehicleVerify As New fClientVehicleVerify(m_fMain, m_oClientData, m_oServiceItems.HandsetSerial, MaxInstallRecord.VehicleID / 100, _
                                                MaxInstallRecord.VehicleID, PlusDomain.ClientSelectionType.AnyClient)
        ofrmVehicleVerify.BringToFront()
        ofrmVehicleVerify.Focus()
        ofrmVehicleVerify.ShowDialog()
        If (ofrmVehicleVerify.Correct And ofrmVehicleVerify.VehicleID = MaxInstallRecord.VehicleID) Then
            oLogItem = New PlusBusi.cQuickService.QuickServiceLogItem
            oLogItem.AppointmentID = 0
            oLogItem.ClientID = m_oDevice.ClientID
            oLogItem.QSServiceStepID = Nothing
            oLogItem.QSServiceStepResultDetails = "Technician verified vehicle " & MaxInstallRecord.VehicleID & " as having device " & m_oDevice.HandsetSerialNumber
            oLogItem.QSServiceStepResultID = Nothing
            oLogItem.Serial = m_oDevice.HandsetSerialNumber
            UploadQSLog(oLogItem)

            ' The appointment is requested with the Deinstall service ID while ServiceID keeps
            ' 999. A value not above 0 ends the click with no message.
            m_oServiceItems.AppointmentID = CreateAppointment(ofrmVehicleVerify.VehicleID, PlusDomain.ServiceID.Deinstall)
            m_oServiceItems.VehicleID = ofrmVehicleVerify.VehicleID
            m_oServiceItems.ClientID = ofrmVehicleVerify.ClientID
            If m_oServiceItems.AppointmentID <= 0 Then
                Exit Sub
            End If
        Else

            oLogItem = New PlusBusi.cQuickService.QuickServiceLogItem
            oLogItem.AppointmentID = 0
            oLogItem.ClientID = m_oDevice.ClientID
            oLogItem.QSServiceStepID = Nothing
            oLogItem.QSServiceStepResultDetails = "Deinstall service - Device installed to " & MaxInstallRecord.VehicleID & " but tech selected vehicle " & ofrmVehicleVerify.VehicleID & ".  Recommending a deinstall."
            oLogItem.QSServiceStepResultID = Nothing
            oLogItem.Serial = m_oDevice.HandsetSerialNumber
            UploadQSLog(oLogItem)

            MessageBox.Show("Sorry, this device is installed to vehicleID " & MaxInstallRecord.VehicleID & ".  Please run a deinstall on that vehicle.")
            Exit Sub
        End If

        'Client or vehicle systemMessages
        m_fMain.ShowSystemMessages(m_oServiceItems.ClientID, PlusDomain.SystemMessageTypeID.Alert_Client, m_fMain, m_oServiceItems.LocationID, True)
        m_fMain.ShowSystemMessages(m_oServiceItems.VehicleID, PlusDomain.SystemMessageTypeID.Alert_Vehicle, m_fMain, m_oServiceItems.LocationID, True)

        If m_oDevice.RegionRules.Count = 0 Then
            If Not PlusClientData.WSUtils.WSRetry(Sub()
                                                      m_oDevice.RegionRules = Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of PlusDataTransfer.RegionRuleDetailDR)) _
                                                (m_oWebService.QS_GetRegionRules(m_oServiceItems.ClientID, m_oServiceItems.JurisdictionID, m_oClientData.LoginDR.WebUserID))
                                                  End Sub, 3, 3000) Then
                bDisconnected = True
                Exit Sub
            End If
        End If


        Dim sOptions As String = ""
        If Not PlusClientData.WSUtils.WSRetry(Sub()
                                                  sOptions = m_oWebService.QS_GetUnifiedOptionFileForClient(m_oClientData.DataWebSession, m_oServiceItems.ClientID, m_oServiceItems.JurisdictionID)
                                              End Sub, 3, 3000) Then
            bDisconnected = True
            Exit Sub
        End If
        If sOptions = "" Then
            'Client had no options, can't install
            oLogItem = New PlusBusi.cQuickService.QuickServiceLogItem
            oLogItem.AppointmentID = m_oServiceItems.AppointmentID
            oLogItem.ClientID = m_oDevice.ClientID
            oLogItem.QSServiceStepID = Nothing
            oLogItem.QSServiceStepResultDetails = "Client had no unified options available for install."
            oLogItem.QSServiceStepResultID = Nothing
            oLogItem.Serial = m_oDevice.HandsetSerialNumber
            UploadQSLog(oLogItem)
            MessageBox.Show("Client did Not have options, cannot install")
            Me.Close()

            Exit Sub
        End If

        m_oServiceItems.Options = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Collections.Generic.SortedDictionary(Of String, Object)) _
            (m_oWebService.QS_GetUnifiedOptionFileForClient(m_oClientData.DataWebSession, m_oServiceItems.ClientID, m_oServiceItems.JurisdictionID))


        m_oServiceItems.NextServiceDate = #1/1/2000#
        Dim lSvceTypes As New List(Of Integer)
        lSvceTypes.Add(999)

        m_oClientData.WriteLLF("DBG - AppointmentID: " & m_oServiceItems.AppointmentID.ToString)
        Dim oSvceDeinstall As New QSService(m_oDevice, m_oClientData, m_oServiceItems, PlusDomain.QSServiceID.ReceiveMail, _
                                          m_oWebService, m_iJurisdictionID, m_oTamperingInformation, m_oServiceItems.IsHandsetOnlyService, False)
        Dim oFrm As New fFLT_Service(m_oClientData, m_oWebService, m_oDevice, oSvceDeinstall, fMain, QSInvoiceItems)
        If oFrm.ExitService = False Then
            oFrm.MdiParent = m_fMain
            AddHandler oFrm.CloseServiceForm, AddressOf Me.Handle_CloseServiceForm
            oFrm.Show()
        Else
            bDisconnected = True
            StopLLFWriter()
        End If

        Me.Hide()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Mirrors Install, with the same installed-unit check, client and vehicle pickers, SwapCamera
    ''' relabel and appointment step. It sets ServiceID and EventLogServiceID as plain numbers and
    ''' launches a ReInstall QSService.
    ''' </summary>
    Private Sub btnSendMail_Click(sender As Object, e As EventArgs) Handles btnSendMail.Click
        If Not m_oClientData.OnlineCheck Then
            MessageBox.Show("You must be online to use Fleet Service.")
            If Not m_oDevice Is Nothing Then
                m_oDevice.Disconnect()
            End If
            Exit Sub
        End If

        'Set Tampering Information
        SetTamperingInformation()


        Dim oLogItem As New PlusBusi.cQuickService.QuickServiceLogItem
        oLogItem.AppointmentID = 0
        oLogItem.ClientID = m_oDevice.ClientID
        oLogItem.QSServiceStepID = Nothing
        oLogItem.QSServiceStepResultDetails = "Fleet Service Send Mail selected. Relay serial:" & m_oDevice.RelaySerialNumber & " CameraSerial:" & m_oDevice.CameraSerialNumber
        oLogItem.QSServiceStepResultID = Nothing
        oLogItem.Serial = m_oDevice.HandsetSerialNumber
        UploadQSLog(oLogItem)

        If CheckForInstalledDevices() Then

            ' Assigned after CheckForInstalledDevices, which resets ForceCalibration to False, so
            ' the True here is what the service sees.
            m_oServiceItems.ServiceID = 127
            m_oServiceItems.EventLogServiceID = 7
            m_oServiceItems.ForceCalibration = True

            oLogItem = New PlusBusi.cQuickService.QuickServiceLogItem
            oLogItem.AppointmentID = m_oServiceItems.AppointmentID
            oLogItem.ClientID = m_oDevice.ClientID
            oLogItem.QSServiceStepID = Nothing
            oLogItem.QSServiceStepResultDetails = "Fleet install - no appointment - prompting for client info"
            oLogItem.QSServiceStepResultID = Nothing
            oLogItem.Serial = m_oDevice.HandsetSerialNumber
            UploadQSLog(oLogItem)

            'This will return a look up (or only look up if only one type is set in the config, hint is in the
            'options field
            Dim oFleetClients As New fFleetClientSelection(m_fMain, m_oClientData, 0, PlusDomain.ClientSelectionType.AnyClient, m_oWebService)
            oFleetClients.ShowDialog()
            oFleetClients.BringToFront()
            If Not oFleetClients.IsHandleCreated And oFleetClients.ClientID = 0 Then
                MessageBox.Show("A client must be selected to continue Fleet Service.")
                Me.Close()
                Exit Sub
            Else
                m_oServiceItems.ClientID = oFleetClients.ClientID
            End If

            Dim ofrmVehicleVerify As New fClientVehicleVerify(m_fMain, m_oClientData, "", oFleetClients.ClientID, -1, PlusDomain.ClientSelectionType.AnyClient)
            ofrmVehicleVerify.BringToFront()
            ofrmVehicleVerify.Focus()
            ofrmVehicleVerify.ShowDialog()
            If Not ofrmVehicleVerify.IsHandleCreated And (ofrmVehicleVerify.ClientName Is Nothing Or ofrmVehicleVerify.ClientName = "" Or ofrmVehicleVerify.Correct = False) Then
                MessageBox.Show("A client must be selected to continue Fleet Service.")
                Me.Close()
                Exit Sub
            End If

            Dim lInstalls As List(Of PlusDataTransfer.cInstallDR) = Nothing
            If Not PlusClientData.WSUtils.WSRetry(Sub()
                                                      lInstalls = Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of PlusDataTransfer.cInstallDR)) _
                                                            (m_oWebService.QS_GetInstallsForVehicle(m_oClientData.DataWebSession, ofrmVehicleVerify.VehicleID, m_iJurisdictionID))
                                                  End Sub, 3, 3000) Then
                bDisconnected = True
                Exit Sub
            End If

            ' As in Install, an open install on the vehicle turns ServiceID into SwapCamera,
            ' replacing 127 for both the appointment and the service.
            If lInstalls.Where(Function(x) Not x.RemDate.HasValue).Count > 0 Then
                If Windows.Forms.DialogResult.No = MessageBox.Show("This vehicle already has another unit installed. Continue anyway?", "", MessageBoxButtons.YesNo) Then
                    Exit Sub
                End If
                'Lets call this a camera swap instead of install.
                m_oServiceItems.ServiceID = PlusDomain.ServiceID.SwapCamera
            End If

            m_oServiceItems.VehicleID = ofrmVehicleVerify.VehicleID
            m_oServiceItems.ClientFirstName = ofrmVehicleVerify.FirstName
            m_oServiceItems.ClientLastName = ofrmVehicleVerify.LastName

            If m_oClientData.IsOnline Then
                If Not m_oDevice.CameraConnected Then
                    If m_oClientData.LSWebService.CheckInstalledCameraForRecall(m_oClientData.DataWebSession, m_oServiceItems.VehicleID) Then
                        MessageBox.Show("The camera on this vehicle's install record must be swapped. Please connect the client's current camera and proceed with the service. The data will be downloaded and the camera will be swapped during the service.")
                        Exit Sub
                    Else
                        'everything is clean. move on.
                    End If
                End If
            End If

            m_oServiceItems.AppointmentID = CreateAppointment(m_oServiceItems.VehicleID, m_oServiceItems.ServiceID)

            If m_oServiceItems.AppointmentID > 0 Then

                oLogItem = New PlusBusi.cQuickService.QuickServiceLogItem
                oLogItem.AppointmentID = m_oServiceItems.AppointmentID
                oLogItem.ClientID = m_oServiceItems.ClientID
                oLogItem.QSServiceStepID = Nothing
                oLogItem.QSServiceStepResultDetails = "Fleet Service - Skipping client and phone verification."
                oLogItem.QSServiceStepResultID = Nothing
                oLogItem.Serial = m_oServiceItems.HandsetSerial
                UploadQSLog(oLogItem)

                'Client or vehicle systemMessages
                m_fMain.ShowSystemMessages(m_oServiceItems.ClientID, PlusDomain.SystemMessageTypeID.Alert_Client, m_fMain, m_oServiceItems.LocationID, True)
                m_fMain.ShowSystemMessages(m_oServiceItems.VehicleID, PlusDomain.SystemMessageTypeID.Alert_Vehicle, m_fMain, m_oServiceItems.LocationID, True)

                If m_oDevice.RegionRules Is Nothing OrElse m_oDevice.RegionRules.Count = 0 Then
                    If Not PlusClientData.WSUtils.WSRetry(Sub()
                                                              m_oDevice.RegionRules = Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of PlusDataTransfer.RegionRuleDetailDR)) _
                                                        (m_oWebService.QS_GetRegionRules(m_oServiceItems.ClientID, m_oServiceItems.JurisdictionID, m_oClientData.LoginDR.WebUserID))
                                                          End Sub, 3, 3000) Then
                        bDisconnected = True
                        Exit Sub
                    End If
                End If



                Dim sOptions As String = ""
                If Not PlusClientData.WSUtils.WSRetry(Sub()
                                                          sOptions = m_oWebService.QS_GetUnifiedOptionFileForClient(m_oClientData.DataWebSession, m_oServiceItems.ClientID, m_oServiceItems.JurisdictionID)
                                                      End Sub, 3, 3000) Then
                    bDisconnected = True
                    Exit Sub
                End If
                If sOptions = "" Then
                    'Client had no options, can't install
                    oLogItem = New PlusBusi.cQuickService.QuickServiceLogItem
                    oLogItem.AppointmentID = m_oServiceItems.AppointmentID
                    oLogItem.ClientID = m_oDevice.ClientID
                    oLogItem.QSServiceStepID = Nothing
                    oLogItem.QSServiceStepResultDetails = "Client had no unified options available for install."
                    oLogItem.QSServiceStepResultID = Nothing
                    oLogItem.Serial = m_oDevice.HandsetSerialNumber
                    UploadQSLog(oLogItem)
                    MessageBox.Show("Client did Not have options, cannot install")
                    Me.Close()

                    Exit Sub
                End If
                m_oServiceItems.Options = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Collections.Generic.SortedDictionary(Of String, Object)) _
                    (m_oWebService.QS_GetUnifiedOptionFileForClient(m_oClientData.DataWebSession, m_oServiceItems.ClientID, m_oServiceItems.JurisdictionID))


                Dim lSvceTypes As New List(Of Integer)
                lSvceTypes.Add(PlusDomain.ServiceID.FleetInstall)
                lSvceTypes.Add(PlusDomain.ServiceID.Monitor)
                lSvceTypes.Add(PlusDomain.ServiceID.SwapCamera)

                m_oServiceItems.NextServiceDate = Date.Now.AddDays(m_oWebService.GetClientMonitoringIntvl_fleet(m_oClientData.DataWebSession, m_oServiceItems.ClientID, m_iJurisdictionID)).ToShortDateString & " 11:59pm"
                m_oClientData.WriteLLF("DBG - AppointmentID: " & m_oServiceItems.AppointmentID.ToString)
                Dim oSvceInstall As New QSService(m_oDevice, m_oClientData, m_oServiceItems, PlusDomain.QSServiceID.ReInstall, _
                                                  m_oWebService, m_iJurisdictionID, m_oTamperingInformation, m_oServiceItems.IsHandsetOnlyService, False)
                Dim oFrm As New fFLT_Service(m_oClientData, m_oWebService, m_oDevice, oSvceInstall, fMain, QSInvoiceItems)
                If oFrm.ExitService = False Then
                    oFrm.MdiParent = m_fMain
                    AddHandler oFrm.CloseServiceForm, AddressOf Me.Handle_CloseServiceForm
                    oFrm.Show()
                Else
                    bDisconnected = True
                    StopLLFWriter()
                End If

                Me.Hide()
                Me.Close()
            End If
        End If
    End Sub

    Private Sub btnMonitor_ClientSizeChanged(sender As Object, e As EventArgs) Handles btnMonitor.ClientSizeChanged

    End Sub

End Class
