' Builds the quick-service selection form. The constructor connects to the interlock device and
' runs a fixed chain of checks: online state, device readiness, dry gas, serial repository, recall
' and current installs. It then decides which service buttons the technician may use. Most failed
' checks show a message, disconnect the device, set the public bDisconnected flag and leave the
' constructor early, so each later step can assume the earlier ones passed. Data from the device
' and from the QuickService start response is collected into m_oServiceItems for the later service
' steps, and UploadQSLog sends log entries as JSON along the way.
Imports BRIDEVEL_DeviceCommon
Imports PlusBusi.cQuickService
Imports SharedBusi
Imports PlusResource
Imports PlusDomain
Imports PlusDataTransfer
Imports PlusDomain.eRegionRuleID
Imports PlusClientData.GalvoNia
Imports PlusClientData
Imports PlusDeviceHandler
Imports PlusDeviceHandler.Device
Imports ComponentGo.Calendars.DateControl
Imports Newtonsoft.Json.Linq
Imports PlusBusi
Imports PlusBusiCommon
Imports PlusCommon
Imports PlusClientHelper
Imports PlusDeviceHandler.Utils
Imports PlusDeviceHandler.cDeviceFactory
Imports PlusDataTransfer.DR_Enums

Partial Public Class fQS_ServiceSelect
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Replaced in the constructor by the location record for the current location ID, so the New
    ''' instance here only lasts until then.
    ''' </summary>
    Private m_oLocationMe As New PlusDataTransfer.cLocationDR
    ''' <summary>
    ''' Open installs (no removal date) whose serial matches the connected handset; the button logic
    ''' below keys on whether this list is empty.
    ''' </summary>
    Private m_oCurrentInstallsForHandset As New List(Of PlusDataTransfer.cInstallDR)
    ''' <summary>
    ''' Starts empty and is only filled when the handset firmware is 1115 or later and the response
    ''' carries installs, so Count stays 0 otherwise.
    ''' </summary>
    Private m_oCurrentInstallsForRelay As New List(Of PlusDataTransfer.cInstallDR)
    ''' <summary>
    ''' Filled like the relay list; the camera-not-connected branch below reads Item(0) only when it
    ''' holds exactly one install.
    ''' </summary>
    Private m_oCurrentInstallsForCamera As New List(Of PlusDataTransfer.cInstallDR)
    Private m_oTamperingInformation As New cTamperingCommentsDR
    Public QSInvoiceItems As New cQuickService.QSInvoiceItems
    ''' <summary>
    ''' Set only through the prompt offered to web user 1, then copied into
    ''' m_oServiceItems.SkipCalibration.
    ''' </summary>
    Private m_bSkipCalibration As Boolean = False
    ''' <summary>
    ''' Public so code that creates the form can tell, once the constructor returns, whether setup
    ''' was abandoned part-way.
    ''' </summary>
    Public bDisconnected As Boolean = False
    Public m_bInCameraFeeGroup As Boolean = False
    Private m_bCloseWithoutStartingService As Boolean = False
    ''' <summary>
    ''' Filled from the QuickService_VerifyBacteriaSuppressorStartup region rule; stays False when
    ''' that rule is absent.
    ''' </summary>
    Private m_bCameraTypeCheck As Boolean = False

    ''' <summary>
    ''' Steps run in a strict order: offline check, event log, device connect, readiness, dry gas,
    ''' optional calibration skip, flex-field read, serial checks, start request, recall checks and
    ''' button selection, then the handset option and diagnostic reads. Every web or device call
    ''' goes through WSUtils.WSRetry or Retry, and a False result from either is treated as failure.
    ''' </summary>
    Public Sub New(ClientData As cClientData, WebService As GalvoNia.ILSWebService, oMainForm As fMain)
        InitializeComponent()
        ' Full height for the normal layout; the restricted branches below shrink the form to 298
        ' and hide the tampering panel.
        Me.Height = 305
        MaximizeBox = False
        MinimizeBox = False
        FormBorderStyle = Windows.Forms.FormBorderStyle.FixedSingle
        m_oClientData = ClientData
        m_oWebService = WebService
        m_oServiceItems = New QuickServiceArgs
        m_fMain = oMainForm
        m_iWebUserID = m_oClientData.LoginDR.WebUserID
        m_iJurisdictionID = CInt(m_oClientData.GetJurisdictionID)
        m_iLocationID = CInt(m_oClientData.GetLocationIDCur)
        m_oLocationMe = m_oClientData.GetLocationDR(CType(m_iLocationID, LocationID))
        ' Cleared first because the recall notice further down is built by appending to this
        ' label.
        lblRecall.Text = ""
        Dim oQSRequest As New cQuickService.QuickServiceStartRequest
        ' Nothing is sent or connected while offline, so the flag is set before the device is
        ' touched.
        If Not m_oClientData.IsOnline Then
            MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.Quickservice_DoWhilOffline))
            bDisconnected = True
            Exit Sub
        End If
        ' The event log must succeed before the device is connected; when WSRetry reports failure
        ' the form is flagged and abandoned with no message.
        If (Not WSUtils.WSRetry(Sub() m_oWebService.QS_LogEvent(m_oClientData.DataWebSession, "ClientSelect"), 3, 3000)) Then bDisconnected = True : Exit Sub
        m_oDevice = cDeviceFactory.GetFC250(m_oClientData, False)
        Dim oFirmwareRepos = m_oClientData.LoginDR.FWRepo
        m_oDevice.SetFirmwareRepository(oFirmwareRepos)
        ' The firmware repository is set before Connect, so the connection can use it.
        m_oDevice.Connect("", "", False, True, True, False)

        ' The readiness result is kept but not acted on until after the cell-app check, so a
        ' mobile unit is rejected even if it also failed to respond.
        Dim bDeviceReady As Boolean = Retry(AddressOf IsDeviceReady, 3, 1000)

        m_oClientData.WriteLLF("DBG - Checking for cell app")

        ' Uses Or, not OrElse, so CellAppConnected is read even when IsHmu is already True.
        If (m_oDevice.IsHmu() Or m_oDevice.CellAppConnected) Then
            m_oDevice.Disconnect()
            MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.QuickService_MobileCantBeUsed_Disconn))
            bDisconnected = True
            m_oDevice.Disconnect()
            Me.Close()
            Exit Sub
        End If
        m_oClientData.WriteLLF("DBG - No cell app found. Continuing")

        If Not bDeviceReady Then
            MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.DeviceNotResponding_PlsPlugItinOff))
            bDisconnected = True
            m_oDevice.Disconnect()
            Exit Sub
        End If

        ' The dry-gas read on the device comes before a new DryGasControl is asked for its level.
        Retry(AddressOf m_oDevice.GetDryGas, 3, 500)

        Dim oDryGasControl As New DryGas_DLL_V2.DryGasControl
        ' Of the four outcomes, low, unknown-legacy and ok all show Yes on the label; only the low
        ' level also shows a warning, and anything else shows No.
        Dim gasLevel = oDryGasControl.GasLevelOk()
        If gasLevel = DryGas_DLL_V2.DryGasControl.DryGasLevel.DryGasLevelLow_ClosedLoop Then
            m_oClientData.WriteLLF("DBG - Legacy dry gas controller connected. Gas is low.")
            lblDryGasConnected.Text = m_oClientData.LangResource.GetTextC(ResTextClient.Yes)
            MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.DryGasIsLow))
        ElseIf gasLevel = DryGas_DLL_V2.DryGasControl.DryGasLevel.UnknownLegacy Then
            ' Legacy dry gas - ignore this for now.
            m_oClientData.WriteLLF("DBG - Legacy dry gas controller connected.")
            lblDryGasConnected.Text = m_oClientData.LangResource.GetTextC(ResTextClient.Yes)
        ElseIf gasLevel = DryGas_DLL_V2.DryGasControl.DryGasLevel.GasLevelOk Then
            ' Bento Box is connected and dry gas has been observed.
            m_oClientData.WriteLLF("DBG - Bento Box dry gas connected and ok.")
            lblDryGasConnected.Text = m_oClientData.LangResource.GetTextC(ResTextClient.Yes)
        Else
            ' The dry gas isn't connected
            m_oClientData.WriteLLF("DBG - Legacy dry gas controller not connected.")
            lblDryGasConnected.Text = m_oClientData.LangResource.GetTextC(ResTextClient.No)
        End If

        ' skip log enable button available only for Super Tech
        If m_oClientData.LoginDR.WebUserID = CType(1, WebUserID) Then
            ' Only the user whose WebUserID is 1 is asked; answering Yes skips calibration for the
            ' whole service session.
            If MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.SkipLogEnable), m_oClientData.LangResource.GetTextC(ResTextClient.SkipLogEnable), MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                m_bSkipCalibration = True
            End If
        End If
        ' The flex field is refreshed before the serials, versions and ForceRecall are read, so
        ' these reflect the unit as it is now.
        m_oDevice.RefreshFlexField()
        ' Each box shows serial and version, e.g. serial 1234567 with version 12 gives "1234567
        ' v12".
        Me.txtHandsetSerial.Text = m_oDevice.HandsetSerialNumber & " v" & m_oDevice.HandsetVersion
        Me.txtRelaySerial.Text = m_oDevice.RelaySerialNumber & " v" & m_oDevice.RelayVersion
        Me.txtCameraSerial.Text = m_oDevice.CameraSerialNumber & " v" & m_oDevice.CameraVersion
        Dim oLogItem As New cQuickService.QuickServiceLogItem
        oLogItem.AppointmentID = 0
        oLogItem.ClientID = m_oDevice.ClientID
        oLogItem.QSServiceStepID = Nothing
        oLogItem.QSServiceStepResultDetails = "Device connected to QuickService. Relay serial:" & m_oDevice.RelaySerialNumber & " CameraSerial:" & m_oDevice.CameraSerialNumber
        oLogItem.QSServiceStepResultID = Nothing
        oLogItem.Serial = m_oDevice.HandsetSerialNumber
        ' UploadQSLog overwrites Serial, jurisdiction, user and time, so the Serial set just above
        ' is replaced by the same handset serial.
        UploadQSLog(oLogItem)
        ' A forced recall ends the session after logging why, before any serial or install work is
        ' done.
        If m_oDevice.ForceRecall = True Then
            oLogItem = New cQuickService.QuickServiceLogItem
            oLogItem.AppointmentID = 0
            oLogItem.ClientID = m_oDevice.ClientID
            oLogItem.QSServiceStepID = Nothing
            oLogItem.QSServiceStepResultDetails = "Disconnecting unit due to force recall in flex field."
            oLogItem.QSServiceStepResultID = Nothing
            oLogItem.Serial = m_oDevice.HandsetSerialNumber
            UploadQSLog(oLogItem)
            MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.ForceRecall_DisconnectDevice))
            m_oDevice.Disconnect()
            bDisconnected = True
            Exit Sub
        End If

        ' All three start True, so a relay or camera that is not connected is treated as present
        ' in the serial file and never reported.
        Dim bHandsetInSRFile As Boolean = True
        Dim bCameraInSRFile As Boolean = True
        Dim bRelayInSRFile As Boolean = True

        ' look up serials in rep storage
        Dim oSerialRepository As New PlusClientData.Repositories.SerialRepository
        Dim RemoteAccess = New Repositories.RemoteAccess(m_oClientData)

        ' GetSerialFile both answers whether the serial is in the file and loads entries into
        ' oSerialRepository, which the local check below reads.
        If Not WSUtils.WSRetry(Sub() bHandsetInSRFile = RemoteAccess.GetSerialFile(m_oClientData.DataWebSession, oSerialRepository, m_oDevice.HandsetSerialNumber), 3, 3000) Then
            m_oDevice.Disconnect()
            bDisconnected = True
            Exit Sub
        End If

        If m_oDevice.RelayConnected Then
            If Not WSUtils.WSRetry(Sub() bRelayInSRFile = RemoteAccess.GetSerialFile(m_oClientData.DataWebSession, oSerialRepository, m_oDevice.RelaySerialNumber), 3, 3000) Then
                m_oDevice.Disconnect()
                bDisconnected = True
                Exit Sub
            End If
        End If

        If m_oDevice.CameraConnected Then
            If Not WSUtils.WSRetry(Sub() bCameraInSRFile = RemoteAccess.GetSerialFile(m_oClientData.DataWebSession, oSerialRepository, m_oDevice.CameraSerialNumber), 3, 3000) Then
                m_oDevice.Disconnect()
                bDisconnected = True
                Exit Sub
            End If
        End If

        ' Collects the missing serials as a comma-separated list; e.g. handset present, relay
        ' 0000111 and camera 0000222 missing gives "0000111, 0000222".
        Dim sMessage = ""

        If Not bHandsetInSRFile Then sMessage = sMessage & m_oDevice.HandsetSerialNumber

        If Not bRelayInSRFile Then
            If sMessage.Length > 0 Then
                sMessage = sMessage & ", " & m_oDevice.RelaySerialNumber
            Else
                sMessage = sMessage & m_oDevice.RelaySerialNumber
            End If
        End If
        If Not bCameraInSRFile Then
            If sMessage.Length > 0 Then
                sMessage = sMessage & ", " & m_oDevice.CameraSerialNumber
            Else
                sMessage = sMessage & m_oDevice.CameraSerialNumber
            End If
        End If

        ' One message names all missing serials at once, framed by the two resource texts.
        If (Not bHandsetInSRFile) OrElse (Not bRelayInSRFile) OrElse (Not bCameraInSRFile) Then
            MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.SerialRepFileDoesNotExist) & sMessage & m_oClientData.LangResource.GetTextC(ResTextClient.DisconnectAndSRSP))
            m_oDevice.Disconnect()
            bDisconnected = True
            Exit Sub
        End If

        Dim bSerialRepCheckPassed As Boolean
        ' Checks the device against the repository loaded above, so it must run after the
        ' GetSerialFile calls.
        If Not WSUtils.WSRetry(Sub() bSerialRepCheckPassed = m_oDevice.CheckSerialAgainstLocalSerialRep(oSerialRepository), 3, 3000) Then
            m_oDevice.Disconnect()
            bDisconnected = True
            Exit Sub
        End If

        ' A failed repository check only blocks the unit when its ClientID is above 0; a unit with
        ' ClientID 0 continues.
        If Not bSerialRepCheckPassed AndAlso m_oDevice.ClientID > 0 Then
            ' do not run an install on a unit in the serial repository
            MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.UnitPresentInSerialRepartiorydisconnecting))
            m_oDevice.Disconnect()
            bDisconnected = True
            Exit Sub
        End If

        oQSRequest.ClientID = m_oDevice.ClientID
        oQSRequest.JurisdictionID = m_iJurisdictionID
        oQSRequest.LocationID = CInt(m_oClientData.GetLocationIDCur)
        oQSRequest.WebUserID = m_oClientData.LoginDR.WebUserID
        oQSRequest.CameraFWVersion = m_oDevice.CameraFirmwareversion
        oQSRequest.CameraSerial = m_oDevice.CameraSerialNumber
        oQSRequest.HandsetFWVersion = m_oDevice.HandsetFirmwareVersion
        oQSRequest.HandsetSerial = m_oDevice.HandsetSerialNumber
        oQSRequest.RelayFWVersion = m_oDevice.RelayFirmwareVersion
        oQSRequest.RelaySerial = m_oDevice.RelaySerialNumber
        oQSRequest.IsHandsetOnlyService = m_oDevice.OnlyHandsetConnected
        ' Warmup times are read from the device while the request is built, so they go out with
        ' the serials and firmware versions.
        oQSRequest.WarmupTimes = m_oDevice.GetWarmupTimesFromDevice()

        ' A new response object is made here; QS_StartRequest is given it to fill, and every later
        ' use of m_oQSWSResponse reads that result.
        m_oQSWSResponse = New QuickServiceStartResponse

        If Not WSUtils.WSRetry(Sub() m_oWebService.QS_StartRequest(m_oClientData.DataWebSession, m_oQSWSResponse, oQSRequest), 3, 3000) Then
            MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.QSStartRequestFailed_disconnecting))
            m_oDevice.Disconnect()
            bDisconnected = True
            Exit Sub
        End If

        If m_oQSWSResponse.Installs IsNot Nothing Then
            ' Only installs with no removal date count as current; the handset list ignores
            ' vehicle, unlike the relay and camera lists.
            m_oCurrentInstallsForHandset = (From x In m_oQSWSResponse.Installs Where x.Serial = m_oDevice.HandsetSerialNumber And IsNothing(x.RemDate)).ToList
        End If
        ' Handset firmware 1115 or later is required before the last-known relay and camera
        ' serials are read from the handset status.
        If m_oDevice.HandsetFirmwareVersion >= 1115 Then
            ' Adds relay installs for the currently connected relay to m_oCurrentInstallsForRelay
            If m_oQSWSResponse.Installs IsNot Nothing Then
                ' The last-known serial is padded to seven characters with leading zeros to match
                ' install serials, e.g. 4521 becomes "0004521", and must also match the device's
                ' vehicle. The And operators do not short-circuit, so every part is evaluated for
                ' each install.
                m_oCurrentInstallsForRelay = (From x In m_oQSWSResponse.Installs
                                        Where x.Serial = m_oDevice.GetHandsetStatus.lastKnownRelaySerialNumber.ToString.PadLeft(7, "0") _
                                        And IsNothing(x.RemDate) _
                                        And x.VehicleID = m_oDevice.VehicleID).ToList
            End If

            ' Adds camera installs for the currently connected camera to m_oCurrentInstallsForCamera
            If m_oQSWSResponse.Installs IsNot Nothing Then
                m_oCurrentInstallsForCamera = (From x In m_oQSWSResponse.Installs
                                        Where x.Serial = m_oDevice.GetHandsetStatus.lastKnownCameraSerialNumber.ToString.PadLeft(7, "0") _
                                        And IsNothing(x.RemDate) _
                                        And x.VehicleID = m_oDevice.VehicleID).ToList
            End If
        End If

        Dim bHandsetWasRecalledFirmware As Boolean = False
        Dim bRelayWasRecalledFirmware As Boolean = False
        Dim bCameraWasRecalledFirmware As Boolean = False

        ' Each recall flag is only set by a check for a connected component; for a part that is
        ' not connected, its flag stays False.
        If m_oDevice.HandsetConnected Then
            If Not WSUtils.WSRetry(Sub() m_oDevice.CheckHandsetRecall(bHandsetWasRecalledFirmware), 3, 3000) Then
                bDisconnected = True
                Exit Sub
            End If
        End If

        If m_oDevice.RelayConnected Then
            If Not WSUtils.WSRetry(Sub() m_oDevice.CheckRelayRecall(bRelayWasRecalledFirmware), 3, 3000) Then
                bDisconnected = True
                Exit Sub
            End If
        End If

        If m_oDevice.CameraConnected Then
            If Not WSUtils.WSRetry(Sub() m_oDevice.CheckCameraRecall(bCameraWasRecalledFirmware), 3, 3000) Then
                bDisconnected = True
                Exit Sub
            End If
        End If

        ' For firmware 1115 or later, a handset-only session checks the handset's own relay and
        ' camera serials; a full system without a camera checks the camera from the install list
        ' instead.
        If m_oDevice.HandsetFirmwareVersion >= 1115 Then
            If m_oDevice.OnlyHandsetConnected Then
                If Not WSUtils.WSRetry(Sub() m_oClientData.DataWebSession.Check4HandsetRelay(m_oDevice.RelaySerialNumber), 3, 3000) Then
                    bDisconnected = True
                    Exit Sub
                End If

                If Not WSUtils.WSRetry(Sub() m_oClientData.DataWebSession.Check4HandsetCamera(m_oDevice.CameraSerialNumber), 3, 3000) Then
                    bDisconnected = True
                    Exit Sub
                End If
            Else
                If Not m_oDevice.CameraConnected Then
                    ' Only a single matching camera install is used; with none or several, no
                    ' camera check is made.
                    If m_oCurrentInstallsForCamera.Count = 1 Then
                        If Not WSUtils.WSRetry(Sub() m_oClientData.DataWebSession.Check4HandsetCamera(m_oCurrentInstallsForCamera.Item(0).Serial), 3, 3000) Then
                            bDisconnected = True
                            Exit Sub
                        End If
                    End If
                End If
            End If
        End If

        ' if recall of any unit has been identified, notify user
        If bHandsetWasRecalledFirmware OrElse bRelayWasRecalledFirmware OrElse bCameraWasRecalledFirmware Then
            ' The text is appended in order, so if only the relay is recalled the label starts
            ' with a space: " The relay is marked for recall."
            If bHandsetWasRecalledFirmware Then
                lblRecall.Text = "The handset is marked for recall."
            End If
            If bRelayWasRecalledFirmware Then
                lblRecall.Text = lblRecall.Text & " The relay is marked for recall."
            End If
            If bCameraWasRecalledFirmware Then
                lblRecall.Text = lblRecall.Text & " The camera is marked for recall."
            End If
        End If

        ' logic for showing the right buttons
        If m_oCurrentInstallsForHandset.Count = 0 Then
            ' there are no current installs for the handset
            If m_oDevice.OnlyHandsetConnected Then
                ' No installs found and only the handset is connected.
                btnDeinstall.Enabled = False
                btnMonitor.Enabled = False
                btnEarlyRecall.Enabled = False
                btnInterlockExchange.Enabled = False
                Me.Height = 298
                pnlTampering.Enabled = False
                pnlTampering.Visible = False
                btnMonitor.Enabled = False
                btnEarlyRecall.Enabled = False
                lblAssignedName.Text = "Handset Only detected. (Connect a full system)"
            ElseIf bHandsetWasRecalledFirmware Or bRelayWasRecalledFirmware Or bCameraWasRecalledFirmware Then ''the device is recalled completely from firmware, notify the user
                btnDeinstall.Enabled = False
                btnMonitor.Enabled = False
                btnEarlyRecall.Enabled = False
                btnInterlockExchange.Enabled = False
                Me.Height = 298
                pnlTampering.Enabled = False
                pnlTampering.Visible = False
                btnMonitor.Enabled = False
                btnEarlyRecall.Enabled = False
                lblAssignedName.Text = "Unit recalled. Pick different unit."
            Else ''unit is available for an install
                btnDeinstall.Enabled = False
                btnInterlockExchange.Enabled = False
                btnInstall.Enabled = True
                lblAssignedName.Text = "Nobody. (Unit available for install)"
                pnlTampering.Enabled = False
                pnlTampering.Visible = False
                lblTampering.Enabled = False
                lblTampering.Visible = False
            End If
        ElseIf m_oDevice.OnlyHandsetConnected AndAlso (bHandsetWasRecalledFirmware Or bRelayWasRecalledFirmware Or bCameraWasRecalledFirmware) Then  'handset only, has recall
            btnDeinstall.Enabled = False
            btnMonitor.Enabled = False
            btnEarlyRecall.Enabled = False
            btnInterlockExchange.Enabled = False
            Me.Height = 298
            pnlTampering.Enabled = False
            pnlTampering.Visible = False
            btnMonitor.Enabled = False
            btnEarlyRecall.Enabled = False
            ' These three blocked branches read the client name from m_oServiceItems before it is
            ' filled below. They also set bDisconnected without leaving, so the rest of the
            ' constructor still runs.
            lblAssignedName.Text = m_oServiceItems.ClientFirstName & " " & m_oServiceItems.ClientLastName & " (" & m_oServiceItems.ClientID & ") "
            MessageBox.Show("Client has a recalled device. Please connect whole system.")
            bDisconnected = True
        ElseIf bRelayWasRecalledFirmware AndAlso Not m_oDevice.RelayConnected Then
            'Client's relay has been marked for recall, but the relay is not connected.
            btnDeinstall.Enabled = False
            btnMonitor.Enabled = False
            btnEarlyRecall.Enabled = False
            btnInterlockExchange.Enabled = False
            Me.Height = 298
            pnlTampering.Enabled = False
            pnlTampering.Visible = False
            btnMonitor.Enabled = False
            btnEarlyRecall.Enabled = False
            lblAssignedName.Text = m_oServiceItems.ClientFirstName & " " & m_oServiceItems.ClientLastName & " (" & m_oServiceItems.ClientID & ") "
            MessageBox.Show("Client has a recalled device. Please connect whole system.")
            bDisconnected = True
        ElseIf bCameraWasRecalledFirmware AndAlso Not m_oDevice.CameraConnected Then
            'Client's camera has been marked for a recall, but the camera is not connected.
            btnDeinstall.Enabled = False
            btnMonitor.Enabled = False
            btnEarlyRecall.Enabled = False
            btnInterlockExchange.Enabled = False
            Me.Height = 298
            pnlTampering.Enabled = False
            pnlTampering.Visible = False
            btnMonitor.Enabled = False
            btnEarlyRecall.Enabled = False
            lblAssignedName.Text = m_oServiceItems.ClientFirstName & " " & m_oServiceItems.ClientLastName & " (" & m_oServiceItems.ClientID & ") "
            MessageBox.Show("Client has a recalled device. Please connect whole system.")
            bDisconnected = True
        Else
            ' In the normal case the client details come from the start response; the block after
            ' this If replaces ID and name with the device's values.
            m_oServiceItems.StateOfConvictionID = m_oQSWSResponse.oClient.ConvictionStateID
            m_oServiceItems.ClientFirstName = m_oQSWSResponse.oClient.FirstName
            m_oServiceItems.ClientLastName = m_oQSWSResponse.oClient.LastName
            m_oServiceItems.ClientID = m_oQSWSResponse.oClient.ClientID

            lblAssignedName.Text = m_oServiceItems.ClientFirstName & " " & m_oServiceItems.ClientLastName & " (" & m_oServiceItems.ClientID & ") "
            lblCurNSD.Visible = True
            lblCurNSD.Text = "Current Next Service Date: " & m_oDevice.ServiceDate.ToShortDateString
            ' Reached only when the handset has a current install and no recall blocks service.
            EnableButtons()
        End If

        ' Runs for every branch above, so the service arguments always carry the device's client
        ' ID and name, even when the response's values were shown on the label.
        m_oServiceItems.ClientID = m_oDevice.ClientID
        m_oServiceItems.ClientFirstName = m_oDevice.FirstName
        m_oServiceItems.ClientLastName = m_oDevice.LastName
        m_oServiceItems.JurisdictionID = m_iJurisdictionID
        m_oServiceItems.LocationID = CInt(m_oClientData.GetLocationIDCur)
        m_oServiceItems.WebUserID = m_oClientData.LoginDR.WebUserID
        m_oServiceItems.CameraSerial = m_oDevice.CameraSerialNumber
        m_oServiceItems.HandsetSerial = m_oDevice.HandsetSerialNumber
        m_oServiceItems.RelaySerial = m_oDevice.RelaySerialNumber
        m_oServiceItems.IsHandsetOnlyService = m_oDevice.OnlyHandsetConnected
        m_oServiceItems.CalibrationInfo = GetCalibrationSettings()
        m_oServiceItems.SkipCalibration = m_bSkipCalibration
        m_oServiceItems.location_address1 = m_oQSWSResponse.oLocationInfo.Address1
        m_oServiceItems.location_address2 = m_oQSWSResponse.oLocationInfo.Address2
        ' Joined as city, comma, state, space, zip, e.g. "Springfield, IL 62701".
        m_oServiceItems.location_cityStateZip = m_oQSWSResponse.oLocationInfo.City & ", " & m_oQSWSResponse.oLocationInfo.State & " " & m_oQSWSResponse.oLocationInfo.Zip
        m_oServiceItems.location_phone = m_oQSWSResponse.oLocationInfo.Phone2
        m_oServiceItems.ClientBrandID = m_oQSWSResponse.oClient.BrandID

        m_oServiceItems.FirmwareRepo = oFirmwareRepos
        m_oServiceItems.ClientOptions = m_oQSWSResponse.ClientsOptions
        m_oServiceItems.LocationMonitorInterval = m_oQSWSResponse.oLocationInfo.MonitorInterval
        m_oServiceItems.bDoHornTest = m_oQSWSResponse.oLocationInfo.HornRelayForce
        m_oServiceItems.bDoLightTest = m_oQSWSResponse.oLocationInfo.LightRelayForce
        m_oServiceItems.bDoIgnitionTest = m_oQSWSResponse.oLocationInfo.StarterRelayForce
        m_oServiceItems.InCameraFeeGroupType = m_oWebService.QS_CheckForCameraFeeGroup(m_oClientData.DataWebSession, m_oServiceItems.ClientID, m_iWebUserID, m_iJurisdictionID)
        ' The region rules from the response are loaded before GetRule is called, so both rule
        ' lookups below read this session's rules.
        m_oDevice.RegionRules = m_oQSWSResponse.RegionRules
        Dim oTmpRuleDet As RegionRuleDetailDR
        Dim bVerifyPressurePrompt As Boolean

        oTmpRuleDet = m_oDevice.GetRule(eRegionRuleID.QuickService_VerifyPressurePrompt)
        If oTmpRuleDet IsNot Nothing Then
            bVerifyPressurePrompt = CBool(oTmpRuleDet.Value)
        End If

        oTmpRuleDet = m_oDevice.GetRule(eRegionRuleID.QuickService_VerifyBacteriaSuppressorStartup)
        If oTmpRuleDet IsNot Nothing Then
            ' CBool converts the rule value; a missing rule leaves the field at its default of
            ' False.
            m_bCameraTypeCheck = CBool(oTmpRuleDet.Value)
        End If

        ' The ID options are read through WSRetry after the region rules and before the client
        ' options; failure is reported and the device is disconnected.
        If (Not WSUtils.WSRetry(Sub() GetIDoptionsFromDev(), 3, 3000)) Then
            MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.ClientIDOptionsRetrieveFail))
            m_oDevice.Disconnect()
            bDisconnected = True
            Exit Sub
        End If
        'the following options will come from the Handset. Retrieve them now.
        If (Not WSUtils.WSRetry(Sub() GetClientOptionsFromDev(), 3, 3000)) Then
            MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.Quickservice_FailedToRetrieveClientOptions))
            m_oDevice.Disconnect()
            bDisconnected = True
            Exit Sub
        End If

        ' Unlike the steps above, a failed diagnostic read sets the flag and leaves without a
        ' message or Disconnect.
        If (Not WSUtils.WSRetry(Sub() GetDiagnosticStatusFromDev(), 3, 3000)) Then
            bDisconnected = True
            Exit Sub
        End If
        ' Relay and camera diagnostics are only read for parts that are connected.
        If m_oDevice.RelayConnected Then
            If Not WSUtils.WSRetry(Sub() GetDiagnosticRelayStatusFromDev(), 3, 3000) Then
                bDisconnected = True
                Exit Sub
            End If

        End If

        If m_oDevice.CameraConnected Then
            If Not WSUtils.WSRetry(Sub() GetDiagnosticCameraStatusFromDev(), 3, 3000) Then
                bDisconnected = True
                Exit Sub
            End If

        End If

        ' background progress form Initiate
        Dim oPBForm As New fProgressBar

        ' The progress form is centred and wrapped in a presenter kept in m_oPBPresenter; nothing
        ' is shown here.
        oPBForm.StartPosition = FormStartPosition.CenterScreen
        m_oPBPresenter = New ProgressPresenter(oPBForm)

    End Sub

    ''' <summary>
    ''' Fills the stamp fields on the caller's log item and posts it as JSON to QS_LogMessage. Any
    ''' exception from serializing or sending is swallowed, so a failed log never stops the service
    ''' flow, and the item is changed in place.
    ''' </summary>
    Public Function UploadQSLog(ByVal logItem As cQuickService.QuickServiceLogItem)
        logItem.JurisdictionID = m_iJurisdictionID
        ' Always replaced with the connected handset's serial, so whatever the caller put in
        ' Serial is overwritten.
        logItem.Serial = m_oDevice.HandsetSerialNumber
        logItem.AddBy = m_iWebUserID
        ' Uses local time from Date.Now when the log is sent, not when the event happened.
        logItem.AddDT = Date.Now
        Try
            ' The item is sent as one JSON string; nothing is retried and the result is not
            ' checked.
            m_oWebService.QS_LogMessage(m_oClientData.DataWebSession, Newtonsoft.Json.JsonConvert.SerializeObject(logItem))
        Catch ex As Exception
            ' Do nothing for now.
        End Try
    End Function

End Class
