Option Explicit On
Imports PlusDataTransfer
Imports PlusBusi
Imports LSA_DeviceCommon
Imports PlusResource
Imports PlusDeviceHandler
Imports System.IO
Imports PlusDomain
Imports PlusClientHelper
Imports TalvaTix.basGeneral
Imports MelmeVan
Imports PlusCommon
Imports PlusClientData
Imports PlusBusiCommon
Imports PlusBusiCommon.StaticFunctions
Imports UnifiedBusiness
Imports System.Threading
Imports PlusWebCommon.WebCommon
Imports Newtonsoft.Json
Imports Omu.ValueInjecter

Partial Public Class fDebug
    Inherits System.Windows.Forms.Form

#Region "Variables"

    '' the eventlog service

    '' Billing

    '' Used to detect if any client options changed

#End Region

#Region "Private Functions/Subs"

    ''' <summary>
    ''' Update the cOfflineSnapshot object for the specified vehicle serial number
    ''' </summary>
    ''' <param name="sSerialNumber">vehicle serial number</param>
    ''' <returns>True when the snapshot object is available for the specified vehicle</returns>
    Private Function UpdateVehicleSnapshot(ByVal sSerialNumber As String) As Boolean

        ' Reuses the snapshot from the previous scan without a new lookup when the serial number
        ' matches. This path returns True whatever the cached ClientID is.
        If (Not (m_oVehicleSnapshot Is Nothing) AndAlso Not String.IsNullOrWhiteSpace(sSerialNumber) AndAlso sSerialNumber = m_oVehicleSnapshot.Serial) Then
            '' Using the same serial number as the previous reading scan
            Return True
        End If

        If (Not (String.IsNullOrWhiteSpace(sSerialNumber))) Then
            ' Overwrites the cached snapshot even when the lookup finds nothing, so a failed
            ' lookup also drops the previous snapshot. Only a snapshot with ClientID > 0 counts as
            ' found.
            m_oVehicleSnapshot = m_oClientData.GetVehicleSnapshotBySerial(sSerialNumber, m_iClientLocationID)
            If Not m_oVehicleSnapshot Is Nothing AndAlso m_oVehicleSnapshot.ClientID > 0 Then
                Return True
            End If
        End If

        '' no snapshot for the specified vehicle
        Return False

    End Function

    ''' <summary>
    ''' Check if the specified serial number can be erased by comparing serial number to the latest database snapshot.
    ''' References the database.
    ''' </summary>
    ''' <param name="sHandsetSerial">handset serial number</param>
    ''' <param name="sRelaySerial">relay serial</param>
    ''' <param name="sCameraSerial">camera serial number</param>
    ''' <returns>vehicle ID when the serial number can be erased</returns>
    Private Function CheckForInstall(ByVal sHandsetSerial As String, ByVal sRelaySerial As String, ByVal sCameraSerial As String) As cServiceUnitInstallsDR
        Dim oDR As New cServiceUnitInstallsDR
        'NOTE: this routine is called only on upload, when devices are checked for eventlogs to upload
        UpdateVehicleSnapshot(sHandsetSerial)
        If m_oClientData.IsOnline() Then

            Try
                Dim iSkipSerial As New List(Of String)
                ' Relay and camera serials are sent as serials to skip only when the device is an
                ' FC250 with that unit connected.
                If (TypeOf m_oInterlock Is FC250 AndAlso m_oInterlock.RelayConnected) Then
                    iSkipSerial.Add(sRelaySerial)
                End If
                If (TypeOf m_oInterlock Is FC250 AndAlso m_oInterlock.CameraConnected) Then
                    iSkipSerial.Add(sCameraSerial)
                End If

                Dim ws = m_oClientData.LSWebService

                oDR = cObject.FromSerial(Of cServiceUnitInstallsDR)(m_oClientData.LSWebService.IID_GetServiceVerifyInstall(m_oClientData.DataWebSession,
                                                                                                                               m_iClientID,
                                                                                                                               sHandsetSerial,
                                                                                                                               iSkipSerial,
                                                                                                                               m_oClientData.GetJurisdictionID()))

                If Not (oDR Is Nothing) Then
                    m_oRelayAndCameraInstallInfo = oDR.RelayAndCameraInstalls
                    Return oDR
                End If
                oDR = New cServiceUnitInstallsDR
            Catch
                ' Any failure of the web call switches the client to offline mode and falls
                ' through to the local snapshot check below.
                m_oClientData.SetOnlineStateOff()
            End Try


        End If

        ' Offline path. InstalledVehicleID stays -1 until a vehicle is found for this client.
        oDR.ServiceVerifyInstallDR = New cServiceVerifyInstallDR With
            {
                .ClientID = m_iClientID,
                .Serial = sHandsetSerial,
                .InstalledVehicleID = -1
            }

        Dim dloc As cDataLocation = m_oClientData.GetDataLocation(m_iClientLocationID)


        If Not (m_oVehicleSnapshot Is Nothing) AndAlso m_oVehicleSnapshot.ClientID > 0 Then
            '' dealing with an installed device
            oDR.ServiceVerifyInstallDR.ClientID = m_oVehicleSnapshot.ClientID
            oDR.ServiceVerifyInstallDR.InstalledVehicleID = m_oVehicleSnapshot.VehicleID
            oDR.ServiceVerifyInstallDR.Serial = m_oVehicleSnapshot.Serial

            ' The snapshot client is compared with the client open on this screen. A mismatch
            ' means another client holds the device.
            If m_iClientID = m_oVehicleSnapshot.ClientID Then

                ' Only snapshots with Installed status for the same vehicle are counted. A single
                ' one, or none, means the device is being put back on its own vehicle.
                Dim oSnapshotLst As List(Of cOfflineSnapshotDR) = dloc.GetSnapshotsForClient(m_iClientID).Where(Function(x) x.VehicleID = m_oVehicleSnapshot.VehicleID AndAlso x.ClientStatusID = ClientStatusID.Installed).ToList ' bug #2847
                If oSnapshotLst.Count <= 1 Then
                    oDR.ServiceVerifyInstallDR.Status = InstallStatusID.ReInstall
                Else
                    '' more than one active snapshot for the same vehicle & client.
                    oDR.ServiceVerifyInstallDR.Status = InstallStatusID.AlreadyInstalled
                End If
            Else
                '' different client is currently using this device
                oDR.ServiceVerifyInstallDR.Status = InstallStatusID.DiffClient
            End If

            Return oDR
        End If

        '' dealing with a new install
        oDR.ServiceVerifyInstallDR.InstalledVehicleID = m_oClientData.GetVehicleIDForInstall(m_iClientID, dloc)
        '' verify if the serial nubmer  is available

        If oDR.ServiceVerifyInstallDR.InstalledVehicleID > 0 Then
            oDR.ServiceVerifyInstallDR.Status = InstallStatusID.ToBeInstalled
            ' The only available vehicle offered is the one just picked for the install.
            oDR.ServiceVerifyInstallDR.AvailableVehicleIDs = New List(Of Long) From {oDR.ServiceVerifyInstallDR.InstalledVehicleID}
        Else
            '' no available slot for the currently connected device.
            oDR.ServiceVerifyInstallDR.Status = InstallStatusID.NoSpot
            ' An empty list rather than Nothing, so callers can enumerate AvailableVehicleIDs in
            ' either case.
            oDR.ServiceVerifyInstallDR.AvailableVehicleIDs = New List(Of Long)
        End If

        Return oDR

    End Function

    Private Function DownloadLogAndCleanDevice(ByVal bForceClean As Boolean) As Boolean

        ' Cleared first so that the check below only acts on a path set during this download, not
        ' on one left over from an earlier call.
        m_sEventLogPath = ""
        Showhourglass(Me, True)
        Dim sMsg As String
        Dim oResult = m_oInterlock.DownloadEventLog(EventLogServiceID.Clean, True, sMsg, False, True, True, False, Nothing, False, False, False)
        If oResult.result <> Device.eEventLogDownloadResult.Complete Then
            If Not bForceClean Then
                Return False
            End If
        Else
            If Not String.IsNullOrWhiteSpace(m_sEventLogPath) Then
                ProcessEventLog(m_sEventLogPath, True)
            End If
        End If

        ' Reached after a complete download, and also after a failed one when bForceClean is True.
        ' A forced clean therefore clears the device's client info even when no log was saved.
        m_oInterlock.ClearClientInfo()
        '*** Tech will disconnect after clean if no upload

        Dim ioArgs As New Device.StatusMessageEventArgs

        ioArgs.sMessage = m_oClientData.LangResource.GetTextC(2158)
        InterlockStatus(Me, ioArgs)

        Showhourglass(Me, False)
        Return True

    End Function

    Private Sub OnEventlogViewComplete()

        ' In no-comm mode the serial cannot be read, so this check is skipped. Otherwise a handset
        ' other than the one first read ends the session.
        If Not m_bNoComm AndAlso Not (m_oInterlock.HandsetSerialNumber = m_sSerialNumber) Then
            MsgBox(m_oClientData.LangResource.GetTextC(2754), MsgBoxStyle.OkOnly)
            Disconnect(True)
            Exit Sub
        End If
        '' Prompt to install and skip payment if unit has been verified we'll assign some things based on reading.
        If m_iInstallStatus = InstallStatusID.AlreadyInstalled Then
            m_oInvServiceItem = New cInvoiceServiceInfoDR
            m_oInvServiceItem.ServiceID = 999
            ' Without a found snapshot the invoice item keeps only its ServiceID, and the dates
            ' fall back to defaults in GetNextServiceDate.
            If (UpdateVehicleSnapshot(m_sSerialNumber)) Then
                With m_oInvServiceItem
                    .ClientID = m_oVehicleSnapshot.ClientID
                    .VehicleID = m_oVehicleSnapshot.VehicleID
                    .PaidToDate = m_oVehicleSnapshot.PaidToDT
                    .NextMonitorDate = m_oVehicleSnapshot.PaidToDT
                    .NextServiceDate = m_oVehicleSnapshot.NextServiceDate
                End With
            End If

        End If

    End Sub

    ''' <summary>
    ''' Restrict calibration service to service only the device without calibration data.
    ''' </summary>
    ''' <param name="installStatus">installation status</param>
    ''' <param name="service">service option. Will come from invoice payment screen.</param>
    ''' <returns>true when the specified service is valid with the given install status</returns>
    Private Function ValidateServiceType(ByVal installStatus As InstallStatusID, ByVal service As Integer) As Boolean

        Dim lInstallStatsServ As New List(Of ServiceID) From {ServiceID.Installation, ServiceID.CableLocationChange, ServiceID.NonCommunication, ServiceID.FC250Calibration}

        ' A re-install may not use an install-type service. Any other status requires one of these
        ' services or RemoveFromDevice. For example, ReInstall with Installation is rejected, and
        ' AlreadyInstalled with RemoveFromDevice is accepted.
        If installStatus = InstallStatusID.ReInstall AndAlso lInstallStatsServ.Contains(CType(service, ServiceID)) Then
            MessageBox.Show(m_oClientData.LangResource.GetTextC(2760))
            Return False
        ElseIf installStatus <> InstallStatusID.ReInstall AndAlso Not lInstallStatsServ.Contains(CType(service, ServiceID)) AndAlso service <> ServiceID.RemoveFromDevice Then
            MessageBox.Show(m_oClientData.LangResource.GetTextC(1492))
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Get the relay serial number enrolled to the given vehicle.
    ''' </summary>
    ''' <param name="iVehicleID">vehicle ID</param>
    ''' <returns>relay serial number</returns>
    Private Function GetVehicleRelay(ByVal iVehicleID As Long) As String

        ' The relay comes from the snapshot of the serial currently read. The result is an empty
        ' string when there is no snapshot or no relay.
        If UpdateVehicleSnapshot(m_sSerialNumber) Then
            If Not IsNothing(m_oVehicleSnapshot.RelaySerial) Then
                Return m_oVehicleSnapshot.RelaySerial.ToString
            End If
        End If

        Return ""

    End Function

    ''' <summary>
    ''' Calculates the next service date based on invoice print.
    ''' </summary>
    ''' <returns>Next service date</returns>
    ''' <remarks>In the event log header, the client is asked to set the time.  This sets in the eventlog.</remarks>
    Private Function GetNextServiceDate() As Date
        ' With no invoice item the minimum SQL small date is returned as the "no date" value.
        If m_oInvServiceItem Is Nothing Then
            Return SQLHelper.SqlSmallDateTimeMin
        End If

        Dim dtNextSetDate As Date = m_oInvServiceItem.NextServiceDate
        If cNull.IsNullVal(dtNextSetDate) Then
            ' Takes the earlier of the paid-to and next monitor dates, or the paid-to date when no
            ' monitor date is set. For example, paid to day 10 and monitor on day 20 gives day 10.
            If m_oInvServiceItem.PaidToDate < m_oInvServiceItem.NextMonitorDate Or m_oInvServiceItem.NextMonitorDate = Nothing Then
                dtNextSetDate = m_oInvServiceItem.PaidToDate
            Else
                dtNextSetDate = m_oInvServiceItem.NextMonitorDate
            End If
        End If
        If Not cNull.IsNullVal(dtNextSetDate) Then
            ' Moves the time to 23:59 so the due date covers the whole day. The string is parsed
            ' with the current culture's date format.
            dtNextSetDate = CDate(dtNextSetDate.ToShortDateString & " 11:59pm")
        End If
        Return dtNextSetDate

    End Function

    ''' <summary>
    ''' Review device options and let the tech decide whether to change anything.
    ''' </summary>
    Private Sub ReviewClientOptions()

        '' Get the current client options, store this. Before applying, we will check to see if they made changes
        ''#4376, Saving the current Client option to new client option object to track the changes 
        m_oClientOptionPrev = cObject.ToJSON(m_oClientOption)

        '' Check that the client is not a pooled vehicle type and the device is not an FC250.
        If m_iClientTypeID <> ClientTypeID.PooledVehicle AndAlso
            m_oInterlock.GetType() IsNot GetType(FC250) Then
            '' Only users with the re-install token see the option screen.
            If m_oClientData.HasToken(SecTokID.ReInstall) Then
                Dim oForm As New fWarmup(m_fMainForm, m_oClientData, m_oClientOption, m_oInterlock)
                oForm.AllowSave = False
                oForm.ShowDialog(Me)
                ' Whatever the dialog returns replaces the stored client options.
                ' m_oClientOptionPrev holds the JSON taken before the dialog, for change
                ' detection.
                m_oClientOption = oForm.ClientOption
                oForm = Nothing
            End If
        End If

    End Sub

    ''' <summary>
    ''' Retrieve the option set for the specified client & vehicle Id found in the call log tab.
    ''' And make the option file to download to the device.
    ''' </summary>
    ''' <param name="iClientID">client ID</param>
    ''' <param name="iVehicleID">vehicle ID</param>
    ''' <returns>The location of the option file</returns>
    Private Function GetOptionFilePath(ByVal iClientID As Long, ByVal iVehicleID As Long) As String

        Dim oDeviceOpt As cDeviceOptionDR = Nothing
        Dim strOptionFilePath As String = ""
        Dim iOptionID As Integer = 0

        Dim selectedClient = m_oClientData.GetClientLocal(iClientID, m_iClientLocationID)

        If (selectedClient IsNot Nothing) Then
            iOptionID = selectedClient.OptionSettingID
        End If

        Dim oOptionSet As OptionSetting = Nothing

        Dim optionSetList As New List(Of OptionSetting)

        ' Nothing for an Integer is 0, so this reads as iOptionID <> 0. The ID is 0 when the
        ' client is not found locally.
        If Not iOptionID = Nothing Then

            optionSetList = m_oClientData.GetDataStatic().GetOptionSettingsForLocation(m_iClientLocationID)

            oOptionSet = optionSetList.FirstOrDefault(Function(x) x.OptionSettingID = iOptionID)

            ' Falls back to a lookup by ID for option sets that are not linked to this location.
            If oOptionSet Is Nothing Then
                '' check if the option set is not linked to location
                oOptionSet = m_oClientData.GetOptionSettingById(iOptionID)
            End If

        End If

        ' Use default option file
        If oOptionSet Is Nothing Then
            ' optionSetList is loaded only when iOptionID is non-zero. With no option set on the
            ' client, this default search finds nothing and an empty path is returned.
            oOptionSet = optionSetList.FirstOrDefault(Function(x) x.LocationID = m_iClientLocationID AndAlso x.DefaultSetting)
        End If

        oDeviceOpt = New BRIDEVEL_DeviceCommon.cDeviceOptionDR

        If Not oOptionSet Is Nothing Then
            Dim oveh As cVehicle = m_oClientData.GetVehicleLocal(iVehicleID, m_iClientLocationID)
            If Not oveh Is Nothing Then
                oDeviceOpt.EngineRun = oveh.Engine_Run
                oDeviceOpt.MinTachFreq = oveh.MinTachFreq
                oDeviceOpt.RunLevel = oveh.VoltRunLevel
                oDeviceOpt.RunRise = oveh.VoltRunRise
            End If

            ' ValueInjecter copies the OptionSetting properties that match by the cObjectInjection
            ' convention onto the device settings.
            oDeviceOpt.Settings.InjectFrom(Of cObjectInjection)(oOptionSet)

            ' record client options for comparing later
            m_oClientOption = m_oClientData.GetClientOptionLocal(iClientID, m_iClientLocationID)

            strOptionFilePath = m_oClientData.GetPath(k_sOptionFileName)
            ' An empty cClientOptionDR is passed, so client options are not written into this
            ' file. m_oClientOption is kept above only for comparison.
            PlusDeviceHandler.Device.BuildOptionsFile(strOptionFilePath, oDeviceOpt, New cClientOptionDR)

            m_oDeviceSettings = oDeviceOpt
        End If

        ' Empty string when no option set was found; callers must check for it before sending a
        ' file.
        Return strOptionFilePath

    End Function

    ''' <summary>
    ''' Retrieve the option set associated to the given location and vehicle ID and create the option file.
    ''' </summary>
    ''' <param name="iLocationID">location ID</param>
    ''' <param name="iVehicleID">vehicle ID</param>
    ''' <returns>The location of the option file</returns>
    Private Function GetOptionFilePathLocationDefault_NOTUSED(ByVal iLocationID As LocationID, ByVal iVehicleID As Long) As String

        Dim stroptionsfilepath As String
        Dim oOptionSet As OptionSetting = Nothing
        Dim optionSetList As List(Of OptionSetting)

        optionSetList = m_oClientData.GetDataStatic().GetOptionSettingsForLocation(m_iClientLocationID)
        oOptionSet = optionSetList.FirstOrDefault(Function(x) x.DefaultSetting)


        Dim oDeviceOpt As cDeviceOptionDR = Nothing
        If Not oOptionSet Is Nothing Then
            Dim oveh As cVehicle = m_oClientData.GetVehicleLocal(m_iVehicleID, m_iClientLocationID)
            If Not oveh Is Nothing Then
                oDeviceOpt.EngineRun = oveh.Engine_Run
                oDeviceOpt.RunLevel = oveh.VoltRunLevel
                oDeviceOpt.RunRise = oveh.VoltRunRise
            End If
        End If

        If oDeviceOpt Is Nothing Then
            stroptionsfilepath = ""
        Else
            stroptionsfilepath = m_oClientData.GetPath(k_sOptionFileName)
            PlusDeviceHandler.Device.BuildOptionsFile(stroptionsfilepath, oDeviceOpt, New cClientOptionDR)
            m_oDeviceSettings = oDeviceOpt
        End If

        Return stroptionsfilepath

    End Function

    ''' <summary>
    ''' hide all buttons
    ''' </summary>
    Private Sub HideAllButtons()
        butConnect.Visible = False
    End Sub

    ''' <summary>
    ''' Enable all buttons
    ''' </summary>
    Private Sub EnableAllButtons()
        butConnect.Enabled = True
        tbutDownloadEventlog.Enabled = True
        tbutDebug.Enabled = True
        ' The option menu also needs the client debug options token, even when enabled with the
        ' rest.
        tbutOption.Enabled = m_oClientData.HasToken(SecTokID.ClientDebugOptions)
        tbutPAM.Enabled = True
    End Sub

    ''' <summary>
    ''' Disable all buttons
    ''' </summary>
    Private Sub DisableAllButtons()
        butConnect.Enabled = False
        tbutDownloadEventlog.Enabled = False
        tbutDebug.Enabled = False
        tbutOption.Enabled = False
        tbutPAM.Enabled = False
    End Sub

    ''' <summary>
    ''' Only places at the top a button that is to be displayed
    ''' </summary>
    Private Sub SetButtonPosition()

        '' None Connected                  - Connect
        MoveButton(butConnect, True)

    End Sub

    ''' <summary>
    ''' Enables a button, makes it visible (or not), and moves it to the desired position.
    ''' Also disables other toolbar buttons depending on whether there is a connection
    ''' </summary>
    ''' <param name="oButton">Button</param>
    ''' <param name="bEnableShow">Set to True to show the button, else False</param>
    Private Sub EnableShowButton(ByVal oButton As Button, ByVal bEnableShow As Boolean)

        oButton.Enabled = bEnableShow
        oButton.Visible = bEnableShow

        SetButtonPosition()

        '' Disable other buttons when anyone of the following buttons is clicked, expect 'close' button
        If bEnableShow And m_bConnected Then
            '' Do not allow client debug option except 'close' button is clicked.
            tbutEventlog.Enabled = False
            tbutDebug.Enabled = True
            tbutOption.Enabled = m_oClientData.HasToken(SecTokID.ClientDebugOptions)
            tbutPAM.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Moves the specified button to the next position
    ''' </summary>
    ''' <param name="oButton">Control button to move</param>
    ''' <param name="bReset">bReset ignores the previous button, and sets this button to the top position.
    ''' This is usefull for the first button in the series.</param>
    Private Sub MoveButton(ByVal oButton As Button, Optional ByVal bReset As Boolean = False)

        ' Static, so the position survives between calls on this form. bReset restarts at the top,
        ' and hidden buttons take no slot.
        Static iPos As Integer = 1
        If bReset Then iPos = 1

        If oButton.Visible Then
            ' Slots are 25 pixels apart: the first visible button sits at 25, the next at 50.
            oButton.Top = iPos * 25
            iPos += 1
        End If

    End Sub

    ''' <summary>
    ''' sets whether the various toolstrip buttons are enabled depending on whether a communication link is present
    ''' </summary>
    Private Sub ToggleToolbarButtons()
        ' The cable test is offered only while no device is connected; the device tools only while
        ' one is.
        tbutCableTest.Enabled = Not m_bConnected
        tbutDebug.Enabled = m_bConnected
        tbutDownloadEventlog.Enabled = m_bConnected
        tbutOption.Enabled = m_bConnected
        tbutPAM.Enabled = m_bConnected

        ' Only these two brands get renamed labels; others keep the designer text.
        If (m_oClientData.LoginDR.BrandId = BrandID.Blueline) Then tbutL250.Text = "Fix AMS2500"
        If (m_oClientData.LoginDR.BrandId = BrandID.SOS) Then tbutL250.Text = "Fix QT2"
        'Added below code for the Tool strip Menu Item.
        If (m_oClientData.LoginDR.BrandId = BrandID.Blueline) Then FC250ToolStripMenuItem.Text = "AMS2500"
        If (m_oClientData.LoginDR.BrandId = BrandID.SOS) Then FC250ToolStripMenuItem.Text = "QT2"
    End Sub

    ''' <summary>
    ''' Get an event log header
    ''' </summary>
    ''' <returns>An Event log DR</returns>
    Private Function GetEventLogHeader(Optional ByVal fileName As String = "") As cEventLogDR

        ' Service and appointment stay 0 when there is no invoice item.
        Dim iServiceID As EventLogServiceID = 0
        Dim iAppointmentID As Integer = 0
        If Not (m_oInvServiceItem Is Nothing) Then
            iServiceID = m_iEventLogServiceID
            iAppointmentID = m_oInvServiceItem.AppointmentID
        End If

        Dim eventLogDR As New cEventLogDR
        With eventLogDR
            ''Mileage should be populated from readings mileage or snapshot odometer.
            .LocationID = m_oClientData.GetLocationIDCur()
            .SerialNumber = m_sSerialNumber
            .VehicleID = m_iVehicleID
            .Mileage = m_iOdometer
            .Technician = m_oClientData.LoginDR.UserName
            .TechNum = m_oClientData.LoginDR.TechNumber
            .Client_FName = m_sClientFirstName
            .Client_LName = m_sClientLastName
            .NextServiceDate = GetNextServiceDate()
            .EventlogServiceID = iServiceID
            .AppointmentID = iAppointmentID
        End With

        ' Values read from the file override the serial number and service ID set above. FileName,
        ' RelayNum and CameraSerial are set only when a file name is given.
        If (fileName <> String.Empty) Then
            Dim mEventLog As New cEventlogFileDR
            mEventLog.Read_EventLog(fileName, m_oClientData.GetLogPhotosDir, Nothing)
            If Not IsNothing(mEventLog) Then
                eventLogDR.FileName = Path.GetFileName(fileName)
                eventLogDR.EventlogServiceID = mEventLog.EventLogServiceID
                eventLogDR.SerialNumber = mEventLog.SerialNumber
                eventLogDR.RelayNum = mEventLog.RelayNumber
                eventLogDR.CameraSerial = mEventLog.CameraSerial
            End If
        End If

        Return eventLogDR

    End Function

    ''' <summary>
    ''' Parses the event log into a cEventlog object and writes off the event to the manifest.
    ''' Does Nothing to the event except save a manifest.
    ''' </summary>
    ''' <param name="sEventLogPath">Path to the event log or serialized eventlog on disk.</param>
    Private Sub ProcessEventLog(ByVal sEventLogPath As String, bDifferentClient As Boolean)

        ' In device debug mode no manifest entry is written, and a .sevt file is left unchanged.
        If m_oClientData.IsConfigDeviceDebugMode() Then Exit Sub

        If (sEventLogPath.ToLower.EndsWith(".sevt")) Then
            ' Files ending in .sevt hold an encrypted serialized log, which is rewritten here with
            ' the current technician, odometer and due date. Any other path is read as a plain
            ' event log file and only gets a manifest header.
            Dim eSerEventlog As cEventLogSerializable
            If m_oInterlock.SupportsEventlogCaching Then
                ' DirectCast throws InvalidCastException if a device that is not an FC250 reports
                ' that it supports caching. For caching devices the in-memory log is used and the
                ' file on disk is never read.
                eSerEventlog = DirectCast(m_oInterlock, FC250).m_oEventLogCache
            Else
                eSerEventlog = JsonConvert.DeserializeObject(Of cEventLogSerializable)(PlusCommon.cCrypt.Decrypt(File.ReadAllText(sEventLogPath)))
            End If

            With eSerEventlog
                .Odometer = m_iOdometer
                .TechnicianName = m_oClientData.LoginDR.UserName
                .TechnicianNumber = m_oClientData.LoginDR.TechNumber
                .NextServiceDate = GetNextServiceDate()
                .JurisdictionID = m_oClientData.GetJurisdictionID()
                ''if wipe will allow print, then set VehicleID
                If m_oInvServiceItem IsNot Nothing AndAlso m_oInvServiceItem.ServiceID = ServiceID.CableRepositioning Then ''Clean
                    .VehicleID = m_iVehicleID
                End If
                If Not (m_oInvServiceItem Is Nothing) Then
                    .AppointmentID = m_oInvServiceItem.AppointmentID
                Else
                    .AppointmentID = 0
                End If
            End With

            If File.Exists(sEventLogPath) Then
                File.Delete(sEventLogPath)
            End If

            ' The rewritten log goes to m_sEventLogPath, not to sEventLogPath. The two are the
            ' same file only when the caller passes m_sEventLogPath, as DownloadLogAndCleanDevice
            ' does. Otherwise the file just deleted is not recreated.
            LSA_DeviceCommon.cEventLogSerializable.EncryptEventlog(eSerEventlog, m_sEventLogPath)

            DebugPrint(m_oClientData.LangResource.GetTextC(3341) & eSerEventlog.FileName & m_oClientData.LangResource.GetTextC(3342) & CInt(eSerEventlog.ServiceType))

            ' An ArgumentException here is swallowed, so the encrypted log stays on disk with no
            ' manifest entry. Any other exception still propagates to the caller.
            Try
                Dim cEventlogheader As New cEventLogSerializable
                cEventlogheader = cEventlogheader.GetEventlogHeader(eSerEventlog)
                m_oClientData.GetManifestWork().SaveManifestObject(ManifestItemType.Eventlog, cEventlogheader, m_oClientData.LoginDR.WebUserID)
            Catch ex As ArgumentException
                'no need to throw error
            End Try

        Else
            Dim oEventLogDR As cEventLogDR = GetEventLogHeader(sEventLogPath)
            If m_bNoComm Then
                With oEventLogDR
                    ' Today's date with the current time in hours and minutes, parsed with the
                    ' current culture's date format.
                    .ServiceDate = CDate(Date.Now.Date & " " & Now.ToString("HH:mm"))
                    Select Case oEventLogDR.EventlogServiceID
                        Case EventLogServiceID.NoCommDeInstall
                            .TransactionType = "No Comm Deinstall"
                        Case EventLogServiceID.NoCommSwapOut
                            .TransactionType = "No Comm Swap Out"
                        Case Else
                            .TransactionType = "No Comm"
                    End Select
                    .SPCode = "999999"
                    .ReportType = "Full Report"
                    .NoComm = True
                    .IncludeSwapOut = False
                End With
            Else
                ' The different-client and swap-out flags are set only when the device was
                ' reached.
                oEventLogDR.DifferentClient = bDifferentClient
                oEventLogDR.NoComm = False
                oEventLogDR.IncludeSwapOut = m_bSwapOutOnMonitor
            End If

            DebugPrint(m_oClientData.LangResource.GetTextC(3341) & oEventLogDR.FileName & m_oClientData.LangResource.GetTextC(3342) & oEventLogDR.EventlogServiceID)
            m_oClientData.GetManifestWork.SaveManifestObject(ManifestItemType.Eventlog, oEventLogDR, m_oClientData.LoginDR.WebUserID)
        End If
    End Sub


    ''' <summary>
    ''' Handles the event log viewing and payment process in a service setting
    ''' </summary>
    ''' <param name="bClearFromDevice">Delete the event log from the device</param>
    ''' <param name="bServicePreviewMode">Service screen appears, and client details are editable</param>
    ''' <param name="bDownloadPhotos">Displays photos stored on the device/ cRDLCReport object downloads photos from the device 
    ''' specified in the Snapshot and displays them.</param>
    Private Function ViewEventlog(ByVal bClearFromDevice As Boolean,
                                  ByVal bServicePreviewMode As Boolean,
                                  ByVal bDownloadPhotos As Boolean) As Boolean

        If Not m_oClientData.HasToken(SecTokID.ViewEventLog) Then
            m_fMainForm.ShowStatus(m_oClientData.LangResource.GetTextC(3343))
            Return False
        End If

        '' set ignore returns
        Dim ioRet As Boolean = False

        Dim sMsg As String
        '' Download eventlogs
        Dim oResult = m_oInterlock.DownloadEventLog(EventLogServiceID.None, bClearFromDevice, sMsg, bServicePreviewMode, True, True, False, Nothing, False, False, False)
        If oResult.result <> Device.eEventLogDownloadResult.Complete Then
            ioRet = False
        Else
            ioRet = True
        End If



        If String.IsNullOrWhiteSpace(m_sEventLogPath) Then
            ' A single 5 second pause, after which the path is checked once more. It blocks the
            ' calling thread.
            Thread.Sleep(5000)
        End If

        If ioRet AndAlso Not String.IsNullOrWhiteSpace(m_sEventLogPath) Then '' The file should be sitting there
            ' A missing or unreadable report definition is only logged, and the report viewer is
            ' still opened.
            If Not File.Exists(Path.Combine(m_oClientData.GetSSRSDir, "Eventlog_Summary_Offline.rdl")) Then
                m_oClientData.WriteLLF(Path.Combine(m_oClientData.GetSSRSDir, "Eventlog_Summary_Offline.rdl") & " was not found.")
            Else
                Try
                    ' Opened and disposed straight away only to test that the file can be read.
                    File.Open(Path.Combine(m_oClientData.GetSSRSDir, "Eventlog_Summary_Offline.rdl"), FileMode.Open, FileAccess.Read).Dispose()
                    m_oClientData.WriteLLF(Path.Combine(m_oClientData.GetSSRSDir, "Eventlog_Summary_Offline.rdl") & " can be open and read.")
                Catch ex As Exception
                    m_oClientData.WriteLLF(Path.Combine(m_oClientData.GetSSRSDir, "Eventlog_Summary_Offline.rdl") & " cannot be opened. Unable to display the invoice.")
                End Try
            End If

            '' build / download the report
            '' creates the SSRS report
            Dim frmRpt As fSSRS_ReportViewer
            If bDownloadPhotos Then
                frmRpt = New fSSRS_ReportViewer(True, True)
            Else
                frmRpt = New fSSRS_ReportViewer(True, False)
            End If

            With frmRpt
                .ClientFirstName = m_sClientFirstName
                .ClientLastName = m_sClientLastName
                .client = m_oClientData

                If m_oInterlock.SupportsEventlogCaching Then
                    .eventlog = DirectCast(m_oInterlock, FC250).m_oEventLogCache
                Else
                    .eventlog = JsonConvert.DeserializeObject(Of cEventLogSerializable)(PlusCommon.cCrypt.Decrypt(File.ReadAllText(m_sEventLogPath)))
                End If

                .odometer = m_oInterlock.Odometer
            End With

            '' download the photos
            frmRpt.ShowDialog(Me)
            '' remove the cached photos
            For Each oPic In frmRpt.images
                If File.Exists(oPic.FilePath) Then
                    File.Delete(oPic.FilePath)
                End If
            Next

            '' remove the client signature file
            If Not frmRpt.ClientImageFileName = "" Then
                If File.Exists(frmRpt.ClientImageFileName) Then
                    File.Delete(frmRpt.ClientImageFileName)
                End If
            End If
            frmRpt.Dispose()

            ' The local log file is kept when it was cleared from the device. Otherwise it is
            ' deleted and the path reset.
            If Not bClearFromDevice Then
                FileUtil.FileDelete(m_sEventLogPath)
                m_sEventLogPath = ""
            End If

            '' eventlog viewing is successful
            If bServicePreviewMode Then
                OnEventlogViewComplete()
            End If
        Else
            If bServicePreviewMode Then
                ' Yes continues the service flow without a log, and No ends the session.
                If MsgBox(m_oClientData.LangResource.GetTextC(2727),
                          MsgBoxStyle.YesNo,
                          m_oClientData.LangResource.GetTextC(2728)) = MsgBoxResult.Yes Then
                    m_sEventLogPath = ""
                    OnEventlogViewComplete()
                Else
                    Disconnect(True)
                End If
            Else
                MessageBox.Show(m_oClientData.LangResource.GetTextC(3503), m_oClientData.LangResource.GetTextC(3504), MessageBoxButtons.OK)
            End If
        End If

        ' Past the token check this returns True whatever the download result. Failures reach the
        ' user only through the dialogs above.
        Return True
    End Function

#End Region

    Private Sub fService_FormClosed(sender As System.Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        If Not m_oInterlock Is Nothing Then
            m_oInterlock.Disconnect()        '' Disconnect from the device
            ' Setting the WithEvents field to Nothing also unhooks its event handlers.
            m_oInterlock = Nothing
        End If
        Me.Dispose(True)

    End Sub

    Private Sub fDebug_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Try
            ' Failures are logged and not rethrown, so the form still closes.
            RemoveHandler m_oClientData.SettingsGeneral.PropertyChanged, AddressOf m_oGenSettings_PropertyChanged
        Catch ex As Exception
            m_oClientData.LogException(ex, False)
        End Try

    End Sub

End Class
