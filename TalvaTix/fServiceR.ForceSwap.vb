Imports BRIDEVEL_DeviceCommon
Imports PlusDomain
Imports System.Threading
Imports PlusClientData
Imports PlusClientHelper
Imports PlusResource

Partial Public Class fServiceR
    Inherits System.Windows.Forms.Form

#Region "Member Data Declarations"

    Private m_bVerboseCalibrationInfo As Boolean = False
    Private m_bEnableDLLDebugging As Boolean = False

    Private m_bConnected As Boolean = False


    Private m_dStartServiceDT As Date = Date.MinValue
    Private m_bNoComm As Boolean = False

    Public bHSOnlyService As Boolean = False

    ' These variables were pulled in from fservice for rerunwork
    Private m_bHandsetSerialExistsOnServer As Boolean = True
    Private m_bRelaySerialExistsOnServer As Boolean = True
    Private m_bCameraSerialExistsOnServer As Boolean = True

    Private m_bRecall As Boolean = False
    Private m_bCameraRecall As Boolean = False
    Private m_bRelayRecall As Boolean = False
    Private m_sEventLogPath As String = ""
    Private m_bFromSwapOut As Boolean = False 'flag for swap out dlg
    Private m_bSwapOutOnMonitor As Boolean = False ' has a swap out occured during monitor

    ' extracting variables around device data
    Private m_bDownloadPhotos As Boolean = True

    Private m_iClientLocationID As LocationID = -1
    Private m_iClientID As Long = -1 'record id for client table
    Private m_sClientFirstName As String = ""
    Private m_sClientMiddleName As String = ""
    Private m_sClientLastName As String = ""
    Private m_sClientSuffix As String = ""
    Private m_iClientTypeID As ClientTypeID = -1
    Private m_sHomePhone As String = ""
    Private m_bClientPhoneOK As Boolean = False
    Private m_sDLNUm As String = ""
    Private m_iClientFeeGroupTypeID As Integer = -1
    Private m_fwUpdateCheck As Boolean = False 'We have to check the client option file for all auto actions 
    Private m_bFailedStabilityCausesSwap As Boolean = False
    Private m_bFinalDownload As Boolean = False
    Private m_iVehicleID As Long = -1

    Private m_iOdometer As Integer = 0
    Private m_bOdometerOK As Boolean = False  'this flag is to restrict direct editing of the odometer field.  It is turned on by the WORK-Odometer menu
    Private m_bOdometerWarned As Boolean = False  'used to turn off warning message once and only once if permission is denied the the odometer request function
    Private m_iNewVehicleID As Long = -1 'record ID from VehicleInstall table
    Private m_iEventLogServiceID As EventLogServiceID = 9

    Private m_bFromVehicleSwap As Boolean = False

    Private m_oClientOption As New cClientOptionDR

    ' Save the device configuration settings from WebService in arraylist for printing on install of device to Vehicle
    Private m_arrDeviceSettingCommands As New ArrayList


    Private m_iCurrentCount As Integer = 0


    Private m_iOpenPrintJobs As Integer = 0
    Private m_bMarkedForRecall As Boolean = False


    'this buffer for stuff happens during printing (notes for now)
    Private m_bFlexFieldMismatch As Boolean = False
    Private m_FeeList As String = ""
    Private m_FeeTotal As String = ""
    Private m_ApptID As Long = 0
    Private m_sRelaySerialBeforeSwap As String = ""
    Private m_sSerialRelay As String = "" 'serial number of relay to install 
    Private m_sSerialCamera As String = "" 'serial number of camera to install 

    Private m_bHasCameraInstalled As Boolean = False
    ''' <summary>
    ''' 120000 ms is two minutes. A System.Timers.Timer starts disabled and raises Elapsed on a
    ''' thread-pool thread unless SynchronizingObject is set.
    ''' </summary>
    Private WithEvents printdocs_timer As New Timers.Timer(120000)
    Private m_bPrintDocsTimerElapsed As Boolean = False
    Private m_oRelayAndCameraInstallInfo As New List(Of PlusDataTransfer.cUnit_RelayCameraInstallInfoDR)
    Private m_bCameraTypeCheck As Boolean = False
#End Region

#Region "Properties"
#End Region

#Region "Functions"


#End Region


#Region "To be moved"

    ''' <summary>
    ''' Blocks until each recalled camera or relay has been physically replaced, then records the
    ''' removals and checks firmware. Returns True, or False after disconnecting when the firmware
    ''' is incompatible. It is declared As Object, so callers get a boxed Boolean.
    ''' </summary>
    Private Function ForceCameraOrRelaySwap() As Object

        If m_bCameraRecall Then
            Dim sInstalledCameraSerial As String = m_oInterlock.CameraSerialNumber
            Dim bCheckNewRecallStatus As Boolean = False
            Dim sNewCameraSerial As String = ""
            'Dont think we need this anymore but could use?
            Dim iNextWarn As Object = 1
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.C3461)) '"The camera is marked for recall.  Please connect a new camera.")
            If m_oClientData.IsOnline Then

                ' Online, the wait ends only when the camera serial has changed, the server does
                ' not report the new serial as recalled, and it is neither "00000-1" nor
                ' "0000000". The recall service is called in this condition and again in the body,
                ' so each 300 ms pass makes two web calls.
                Do While (m_oInterlock.CameraSerialNumber = sInstalledCameraSerial OrElse bCheckNewRecallStatus OrElse _
                    m_oClientData.LSWebService.QS_CheckForRecall(m_oClientData.DataWebSession, m_oClientData.GetJurisdictionID, m_oInterlock.CameraSerialNumber) = True OrElse _
                    m_oInterlock.CameraSerialNumber = "00000-1" OrElse m_oInterlock.CameraSerialNumber = "0000000")

                    ' The reminder shows on every tenth pass. At 300 ms per pass that is about
                    ' every 3 seconds, plus the time the web calls take.
                    If (iNextWarn Mod 10 = 0) Then
                        MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.C3720) _
                               & sInstalledCameraSerial _
                               & m_oClientData.LangResource.GetTextC(ResTextClient.C3721) _
                               & sNewCameraSerial _
                               & m_oClientData.LangResource.GetTextC(ResTextClient.C3722)) '& "-" & iNextWarn & ") Please swap camera and return to scan screen and press OK to Scan")
                    End If
                    iNextWarn += 1
                    Thread.Sleep(300)
                    sNewCameraSerial = m_oInterlock.CameraSerialNumber
                    If sInstalledCameraSerial <> sNewCameraSerial AndAlso m_oClientData.LSWebService.QS_CheckForRecall(m_oClientData.DataWebSession, m_oClientData.GetJurisdictionID, m_oInterlock.CameraSerialNumber) = True Then
                        MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.C3712) & sNewCameraSerial & m_oClientData.LangResource.GetTextC(ResTextClient.C3713)) '" is in recall, please swap this
                        ' Keeps the next pass waiting. It is cleared on any pass that does not
                        ' find a recalled replacement, including passes where the original camera
                        ' is still attached.
                        bCheckNewRecallStatus = True
                    Else
                        bCheckNewRecallStatus = False
                        'Saw something on the forum that states some devices need to be swappedout and swapped in, in order to recall flag to be reset
                        'Recall flag only serves a display purpose.....we will now allow device on recall due to lack of data... but will display the on recall information when found
                        'Why doesn't get sent to the protocol
                        If TypeOf (m_oInterlock) Is PlusDeviceHandler.FC250 Then
                            ' The FC250 flag is cleared on every pass that reaches this branch,
                            ' not only once a good replacement is seen.
                            m_oInterlock.CameraMustBeSwapped = False
                        End If

                    End If

                Loop
            Else

                ' Offline there is no recall lookup, so any serial different from the removed one
                ' ends the wait. Each pass shows a modal message, so the technician's OK paces the
                ' polling.
                Do While m_oInterlock.CameraSerialNumber = sInstalledCameraSerial
                    MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.C3720) & sInstalledCameraSerial & m_oClientData.LangResource.GetTextC(ResTextClient.C3721) & m_oInterlock.CameraSerialNumber & m_oClientData.LangResource.GetTextC(ResTextClient.C3722)) '& "-" & iNextWarn & ") Please swap camera and return to scan screen and press OK to Scan")  'Please swap camera and return to scan screen and press OK to Scan")
                Loop


            End If

            'Due to issues with losing recall flag in Relay or Camera during collection process we need to force free of charge recall reset when new camera swapped into FC250
            m_oInterlock.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(ResTextClient.C3723) & sInstalledCameraSerial, False) '"Free of Charge recall status is removed from old Camera Serial - " & sInstalledCameraSerial, False)

            m_oClientData.WriteLLF("DBG - Removed camera serial " & sInstalledCameraSerial & " installed camera serial " & m_oInterlock.CameraSerialNumber)

            If TypeOf m_oInterlock Is PlusDeviceHandler.FC250 Then
                CType(m_oInterlock, PlusDeviceHandler.FC250).UpdateCameraInFlexField(m_oInterlock.CameraSerialNumber)
            End If

            ' Records a deletion entry for the removed serial. The Long vehicle id goes into a
            ' String parameter and becomes its decimal text: 1234 becomes "1234".
            RemoveCameraInstallChange(m_iVehicleID, sInstalledCameraSerial)

            m_sSerialCamera = ""

        End If

        If m_bRelayRecall Then

            Dim sInstalledRelaySerial As String = m_oInterlock.RelaySerialNumber
            Dim bCheckNewRecallStatus As Boolean = False
            Dim sNewRelaySerial As String = ""
            'Dont think we need this anymore but could use?
            Dim iNextWarn As Object = 1
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.C3724)) '"The Relay is marked for recall.  Please connect a new Relay.")
            If m_oClientData.IsOnline Then

                Do While (m_oInterlock.RelaySerialNumber = sInstalledRelaySerial OrElse bCheckNewRecallStatus OrElse _
                    m_oClientData.LSWebService.QS_CheckForRecall(m_oClientData.DataWebSession, m_oClientData.GetJurisdictionID, m_oInterlock.RelaySerialNumber) = True OrElse _
                    m_oInterlock.RelaySerialNumber = "00000-1" OrElse m_oInterlock.RelaySerialNumber = "0000000")

                    If (iNextWarn Mod 10 = 0) Then
                        MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.C3725) _
                               & sInstalledRelaySerial _
                               & m_oClientData.LangResource.GetTextC(ResTextClient.C3726) _
                               & sNewRelaySerial _
                               & m_oClientData.LangResource.GetTextC(ResTextClient.C3727)) '& "-" & iNextWarn & ") Please swap Relay and return to scan screen and press OK to Scan")
                    End If
                    iNextWarn += 1
                    Thread.Sleep(300)
                    sNewRelaySerial = m_oInterlock.RelaySerialNumber
                    If sInstalledRelaySerial <> sNewRelaySerial AndAlso m_oClientData.LSWebService.QS_CheckForRecall(m_oClientData.DataWebSession, m_oClientData.GetJurisdictionID, m_oInterlock.RelaySerialNumber) = True Then
                        MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.C3728) & sNewRelaySerial & m_oClientData.LangResource.GetTextC(ResTextClient.C3729)) '" is in recall, please swap this
                        bCheckNewRecallStatus = True
                    Else
                        bCheckNewRecallStatus = False
                        'Saw something on the forum that states some devices need to be swappedout and swapped in, in order to recall flag to be reset
                        'Recall flag only serves a display purpose.....we will now allow device on recall due to lack of data... but will display the on recall information when found
                    End If

                Loop

            Else
                Do While m_oInterlock.RelaySerialNumber = sInstalledRelaySerial
                    MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.C3725) & sInstalledRelaySerial & m_oClientData.LangResource.GetTextC(ResTextClient.C3726) & m_oInterlock.RelaySerialNumber & m_oClientData.LangResource.GetTextC(ResTextClient.C3727)) '& "-" & iNextWarn & ") Please swap Relay and return to scan screen and press OK to Scan")  'Please swap camera and return to scan screen and press OK to Scan")
                Loop

            End If
            'Due to issues with losing recall flag in Relay or Relay during collection process we need to force free of charge recall reset when new Relay swapped into FC250

            m_oInterlock.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(ResTextClient.C3730) & sInstalledRelaySerial) '"Free of Charge recall status is removed from old Relay Serial - " & sInstalledRelaySerial)
            m_oClientData.WriteLLF("DBG - Removed Relay serial " & sInstalledRelaySerial & " installed Relay serial " & m_oInterlock.RelaySerialNumber)

            If TypeOf m_oInterlock Is PlusDeviceHandler.FC250 Then
                CType(m_oInterlock, PlusDeviceHandler.FC250).UpdateRelayInFlexField(m_oInterlock.RelaySerialNumber)
            End If

            RemoveCameraInstallChange(m_iVehicleID, sInstalledRelaySerial)
            m_sSerialRelay = ""

        End If

        ' Runs after both swap blocks, so it sees the replacement serials rather than the removed
        ' ones.
        CaptureSerialCache()

        Dim firmwareRepo As UnifiedBusiness.FirmwareRevision.FirmwareRevisionRepository = Nothing
        If UnifiedLocalRepository.UnifiedLocalRepositoryManager.GetFirmwareRevisionsFromRepository(firmwareRepo) Then
            ' From here on the handler is cast to FC250 with no type check. Any other handler type
            ' throws InvalidCastException, so this method suits FC250 sessions only. When a
            ' reconnect is needed, SelfTest runs before the compatibility check.
            If CType(m_oInterlock, PlusDeviceHandler.FC250).CheckForFirmwareUpdateFromRepository(firmwareRepo) = PlusDeviceHandler.Device.eFirmwareUpdateResult.aReconnectNeeded Then
                m_oInterlock.SelfTest()
            End If
        Else
            ' A missing local firmware store is only reported. The flow goes on and the
            ' compatibility check below still runs.
            m_oInterlock.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(ResTextClient.C2154))
        End If

        ' False from this check means incompatible. The session is closed, and False tells the
        ' caller to stop the install.
        If Not CType(m_oInterlock, PlusDeviceHandler.FC250).CheckForIncompatibleFW Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.C3731)) '"The firmware in the FC250 is incompatible with the current iXP version.  Please uppgrade your iXP and retry the install.")
            Disconnect(True)
            Return False
        End If

        Return True

    End Function

    Private Sub RemoveCameraInstallChange(ByVal vehicleId As String, ByVal cameraSerialToRemove As String)
        ' The DateTimeOffset is built from the raw ticks with a zero offset, so the local
        ' next-service time is kept unchanged and labelled UTC: 10:00 local becomes 10:00 +00:00.
        Dim oInstallChangeDR As New PlusDataTransfer.cInstallChangeDR With {.Action = PlusDataTransfer.eInstallChangeType.eDeleted, .dtChangeDate = DateTime.Now(), .dtNextServiceDate = New DateTimeOffset(GetNextServiceDate.Ticks, TimeSpan.Zero), .LocationID = m_oLocationMe.LocationID, .Serial = cameraSerialToRemove, .VehicleID = vehicleId, .WebUserID = m_oClientData.LoginDR.WebUserID}
        m_oClientData.GetManifestWork.SaveManifestObject(PlusBusi.ManifestItemType.GPSCamera, oInstallChangeDR, m_oClientData.LoginDR.WebUserID)
    End Sub

#End Region


    Public Sub LaunchPicture(ByVal sender As Object, ByVal ea As EventArgs) Handles m_oInterlock.LaunchPicture

        Dim fCameraDisplay As New fCamera(Nothing, m_oClientData)


        ' The camera dialog opens only when a camera is connected. Otherwise the event is ignored.
        If Not m_oInterlock.CameraConnected Then

        Else
            fCameraDisplay.ClientID = ClientID
            fCameraDisplay.SetDeviceObject(m_oInterlock)
            fCameraDisplay.ShowDialog()

        End If


    End Sub

    Public Sub CatchDebugPrint(ByVal sender As Object, ByVal ea As PlusDeviceHandler.Device.DebugPrintArgs) Handles m_oInterlock.DebugPrint
        DebugPrint(ea.Message)
    End Sub

    ''' <summary>
    ''' Writes only in debug mode, and creates the folder when the file does not exist yet. Every
    ''' exception is swallowed, so a logging failure never reaches the device event that triggered
    ''' it.
    ''' </summary>
    Private Sub DebugPrint(ByVal msg As String)

        Try

            If Not m_oClientData.IsDebugMode Then Exit Sub

            Dim oFileInfo = New IO.FileInfo(m_kDebugFile)
            If Not oFileInfo.Exists Then
                System.IO.Directory.CreateDirectory(oFileInfo.Directory.FullName)
            End If

            ' Date.Now is concatenated as text, so the timestamp follows the current culture's
            ' date format.
            IO.File.AppendAllText(m_kDebugFile, Date.Now & " - " & msg & Environment.NewLine)

        Catch ex As Exception
            Return
        End Try
    End Sub


    ''' <summary>
    ''' Checks that the attached hardware matches the model chosen in the main form. FC100 accepts
    ''' FC100 or FC110, FC200 accepts DeviceType 0, and FC250 accepts SL190. Any other selection
    ''' gives False. There is no As clause, so callers get a boxed Boolean.
    ''' </summary>
    Private Function VerifySelectedDevice()
        Dim i = m_fMainForm.cbxDeviceType.SelectedValue
        Select Case i
            Case PlusDeviceHandler.Device.eDeviceHandlerType.aFC100
                If (m_oInterlock.DeviceType = eDeviceType.FC100 Or m_oInterlock.DeviceType = eDeviceType.FC110) Then
                    Return True
                Else
                    Return False
                End If
            Case PlusDeviceHandler.Device.eDeviceHandlerType.aFC200
                If (m_oInterlock.DeviceType = 0) Then
                    Return True
                Else
                    Return False
                End If
            Case PlusDeviceHandler.Device.eDeviceHandlerType.aFC250
                If (m_oInterlock.DeviceType = eDeviceType.SL190) Then
                    Return True
                Else
                    Return False
                End If
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Creates the handler for the model chosen in the main form. Only the unknown-device path
    ''' checks for Nothing and disconnects. An unrecognised selection returns False without
    ''' disconnecting.
    ''' </summary>
    Private Function InitializeInterlock() As Boolean

        Dim i = m_fMainForm.cbxDeviceType.SelectedValue

        Select Case i
            Case PlusDeviceHandler.Device.eDeviceHandlerType.aFC100

                InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.C1932)) '"Instantiating FC100 Device.")
                m_oInterlock = PlusDeviceHandler.cDeviceFactory.GetFC100(m_oClientData)

            Case PlusDeviceHandler.Device.eDeviceHandlerType.aFC200
                InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.C1931)) '"Instantiating FC200 Device.")
                m_oInterlock = PlusDeviceHandler.cDeviceFactory.GetFC200(m_oClientData)


            Case PlusDeviceHandler.Device.eDeviceHandlerType.aFC250
                InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.C1930)) '"Instantiating FC250 Device.")
                'Force the use of the "generic" ValidSerialNumbers file. suitable for FC250 testing, but perhaps not for validating (HS/DMAC/CAM....) serial numbers
                m_oInterlock = PlusDeviceHandler.cDeviceFactory.GetFC250(m_oClientData, True)

            Case PlusDeviceHandler.Device.eDeviceHandlerType.aNone
                InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.C1929)) '"Instantiating Unknown Device.")

                'Added for the ECHO FC200 device.
                m_oInterlock = PlusDeviceHandler.cDeviceFactory.GetDeviceUnknown(m_oClientData)

                If m_oInterlock Is Nothing Then
                    InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.C1928)) '"Unable to create device type")
                    MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.C2691)) '"Unable to create device type. Returning to home screen.")
                    Disconnect(True)
                    Return False
                Else
                    InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.C3485) & m_oInterlock.GetType.ToString) '"Instantiated device type - " & m_oInterlock.GetType.ToString)
                End If

            Case Else
                InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.C3486)) '"Invalid Device Requested.")
                Return False
        End Select
        Return True
    End Function

    Sub New(ByVal oMdiParent As fMain, _
            ByVal oClientData As PlusClientData.IClientData)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.MdiParent = oMdiParent
        m_fMainForm = oMdiParent
        m_oClientData = oClientData

        ToggleToolbarButtons()

        AddHandler m_oClientData.SettingsGeneral.PropertyChanged, AddressOf m_oGenSettings_PropertyChanged

        AddHandler printdocs_timer.Elapsed, AddressOf ClosePrintFormsWindowEvent

        ' The presenter is created here, so it exists before the first UpdateProgress event
        ' reaches OnUpdateProgress.
        Dim oProgressBar As New fProgressBar
        oProgressBar.StartPosition = FormStartPosition.CenterScreen
        m_oPBPresenter = New ProgressPresenter(oProgressBar)

    End Sub


    Private Sub PrintVerboseCalibrationStateToolStripMenuItem_Click(ByVal sender As System.Object,
                                            ByVal e As System.EventArgs) Handles PrintVerboseCalibrationStateToolStripMenuItem.Click
        If m_bVerboseCalibrationInfo = False Then
            m_bVerboseCalibrationInfo = True
            Me.InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.C3487)) '"Setting Verbose Calibration Info flag - True.")
        Else
            m_bVerboseCalibrationInfo = False
            Me.InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.C3488)) '"Setting Verbose Calibration Info flag - False.")
        End If
    End Sub


    Private Sub OptionSimulatorToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptionSimulatorToolStripMenuItem.Click

        ' Connection and model are checked before the permission token, so an unconnected user
        ' sees the connection message first.
        If Not m_bConnected OrElse Not TypeOf m_oInterlock Is PlusDeviceHandler.FC250 Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.C2692)) '"The FC250 is not connected to the interlock application.")
            Return
        End If
        If Not m_oClientData.HasToken(SecTokID.eCanRunOptionSimulator) Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.C2693)) '"Option simulator requires FC250 authorization.")
            Return
        End If

        Dim f As New fOptionsSimulator(m_oInterlock, m_oClientData)
        f.ShowDialog()
    End Sub

    Private Sub RebuildEventlogToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RebuildEventlogToolStripMenuItem.Click

        Dim f As New fRebuildEventlogFromLLF(m_oClientData)
        f.ShowDialog(Me)

    End Sub

    Private Sub EnableDLLDebuggingToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EnableDLLDebuggingToolStripMenuItem.Click
        m_bEnableDLLDebugging = True
        Me.InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.C3489)) '"Setting Interlock DLL debug ability - True.  Prepare to attach debugger.")
    End Sub

    Private Sub SyncDeviceClockToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SyncDeviceClockToolStripMenuItem.Click
        Call m_oInterlock.SyncClock()
    End Sub

    Private Sub SwitchEngineRunTypeToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SwitchEngineRunTypeToolStripMenuItem.Click

        If TypeOf m_oInterlock Is PlusDeviceHandler.FC250 Then

            Dim engineRunTypeForm As New fEngineRunType(m_oClientData)
            Dim oPresenter As New EngineRunTypePresenter(engineRunTypeForm, m_oInterlock)
            oPresenter.ShowView()
        Else
            MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.C1942))
        End If
    End Sub

    ' Upload Default Option File to FC250
    Private Sub UploadDefaultOptionFileToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles UploadDefaultOptionFileToolStripMenuItem.Click
        ' Remembers whether the form already had a session, so only a connection opened here is
        ' closed at the end.
        Dim blnIsConnected As Boolean = True
        If (Not m_bConnected) Then
            blnIsConnected = False
            ' This replaces the form's handler, and the WithEvents bindings move to the new
            ' object.
            m_oInterlock = PlusDeviceHandler.cDeviceFactory.GetFC250(m_oClientData, True)
        ElseIf Not TypeOf m_oInterlock Is PlusDeviceHandler.FC250 Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.C2692)) '"The FC250 is not connected to the interlock application.")
            Return
        End If

        ' If the form counts as connected but the device has no link, this reconnects on the
        ' handset port. That link stays open afterwards, because blnIsConnected is still True.
        If (Not m_oInterlock.IsConnected) Then
            m_oInterlock.Connect(m_oClientData.SettingsGeneral.HandsetComm, "", False, True, True)
        End If

        m_oInterlock.UploadDeviceOptions()
        If (Not blnIsConnected) Then
            m_oInterlock.Disconnect()
        End If
    End Sub

    Private Sub ForceHandsetToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ForceHandsetFirmwareUpdateToolStripMenuItem.Click
        ForceFwUpdate(UnitTypeID.HandsetFW)
    End Sub

    Private Sub ForceRelayToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ForceRelayFirmwareUpdateToolStripMenuItem.Click
        ForceFwUpdate(UnitTypeID.RelayFW)
    End Sub

    Private Sub ForceCameraToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ForceCameraFirmwareUpdateToolStripMenuItem.Click
        ForceFwUpdate(UnitTypeID.CameraFW)
    End Sub

    ''' <summary>
    ''' Flashes the stored firmware for one unit type. If the form has no session, a new FC250 is
    ''' created and connected just for this call and disconnected afterwards. Returns False when the
    ''' store cannot be read, when no revision exists for the type, or when the type cannot be
    ''' flashed.
    ''' </summary>
    Private Function ForceFwUpdate(unitType As UnitTypeID) As Boolean
        Dim blnIsConnected As Boolean = True
        If (Not m_bConnected) Then
            blnIsConnected = False
            ' Assigning the WithEvents field moves the Handles bindings from the previous handler
            ' to this new one. Progress, debug and picture events then come from this device.
            m_oInterlock = PlusDeviceHandler.cDeviceFactory.GetFC250(m_oClientData, True)
        ElseIf Not TypeOf m_oInterlock Is PlusDeviceHandler.FC250 Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.C2692)) '"The FC250 is not connected to the interlock application.")
            Return False
        End If

        Dim oInterlock = CType(m_oInterlock, PlusDeviceHandler.FC250)
        If (Not oInterlock.IsConnected) Then
            oInterlock.Connect(m_oClientData.SettingsGeneral.HandsetComm, "", False, True, True)
        End If

        Dim updateSuccessful = False

        ' Get repo manually. The main form check does not apply here. 
        ' Using the update from main form code will delay pick up of updates.
        ' Indeed, it is normal in a manufacturing environment to offload an update on to a device.
        Dim firmwareRepo As UnifiedBusiness.FirmwareRevision.FirmwareRevisionRepository = Nothing
        If UnifiedLocalRepository.UnifiedLocalRepositoryManager.GetFirmwareRevisionsFromRepository(firmwareRepo) Then
            Dim firmware = From x In firmwareRepo.FirmwareRevisionItems Where x.UnitTypeID = unitType
            ' Takes the revision whose DeviceDisplayDescription sorts highest, with runs of digits
            ' compared by numeric value. The result is
            ' Nothing when the store has no entry for this unit type, and then nothing is flashed.
            Dim appVersion = firmware.OrderByDescending(Function(x) System.Text.RegularExpressions.Regex.Replace(If(x.DeviceDisplayDescription, ""), "\d+", Function(m) m.Value.PadLeft(20, "0"c))).FirstOrDefault
            ' The repository is handed to the device even when no revision matches.
            oInterlock.SetFirmwareRepository(firmwareRepo)
            If (Not appVersion Is Nothing) Then
                Dim firmwarePath As String = System.IO.Path.Combine(m_oClientData.SettingsGeneral.FirmwareDirAppData, appVersion.FileName)

                Select Case unitType
                    Case UnitTypeID.ServerUI
                        ' Not Applicable.
                    Case UnitTypeID.HandsetFW
                        updateSuccessful = oInterlock.UpdateHandsetFirmware(firmwarePath)
                    Case UnitTypeID.RelayFW
                        updateSuccessful = oInterlock.UpdateRelayFirmware(firmwarePath)
                    Case UnitTypeID.CameraFW
                        updateSuccessful = oInterlock.UpdateCameraFirmware(firmwarePath)
                    Case UnitTypeID.Protocol
                        ' Protocol is reported as success without writing anything.
                        updateSuccessful = True
                    Case Else
                        ' Not Applicable.
                End Select

            End If
        End If

        If (Not blnIsConnected) Then
            m_oInterlock.Disconnect()
        End If

        Return updateSuccessful
    End Function

    ''' <summary>
    ''' Checks the unified option file with unifiedOptionID and loads it into the UnifiedOptionsRepository, if it isn't already loaded.
    ''' </summary>
    ''' <param name="iUnifiedOptionID"></param>
    ''' <remarks>Can be tested with Service Recovery as required.</remarks>
    Private Sub CheckUnifiedOptionFile(ByVal iUnifiedOptionID As Integer)
        m_oClientData.WriteLLF("DBG - Checking for unified options id " & iUnifiedOptionID)
        If m_oClientData.IsOnline Then
            Dim loadedUnifiedOptionIDs As List(Of Integer) = UnifiedLocalRepository.Options.GetLoadedUnifiedOptionIds
            If Not loadedUnifiedOptionIDs.Contains(iUnifiedOptionID) Then
                m_oClientData.WriteLLF("DBG - Options repo does not contain file " & iUnifiedOptionID & ". Adding.")
                m_oClientData.WriteLLF("DBG - WebService path is " & UnifiedLocalRepository.UnifiedLocalRepositoryManager.k_sWebServicePath)

                ' The loader receives every id already loaded plus the new one, not the new id
                ' alone. While offline nothing is loaded, and each later online call checks again.
                loadedUnifiedOptionIDs.Add(iUnifiedOptionID)
                PlusClientData.cDataLocation.LoadOptionsRepository(loadedUnifiedOptionIDs.ToArray, m_oClientData.LSWebService)
                m_oClientData.WriteLLF("DBG - UnifiedLocalRepository now contains " & String.Join(", ", UnifiedLocalRepository.Options.GetLoadedUnifiedOptionIds))
            Else
                m_oClientData.WriteLLF("DBG - Options repo already contained id " & iUnifiedOptionID)
            End If
        Else
            m_oClientData.WriteLLF("DBG - PlusClient was offline so skipped check.")
        End If
    End Sub

    'Menu For FC250
    Private Sub ResetRecallFlagToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ResetRecallFlagToolStripMenuItem.Click

        ' Handlers other than FC250 are ignored without any message.
        If TypeOf m_oInterlock Is PlusDeviceHandler.FC250 Then
            CType(m_oInterlock, PlusDeviceHandler.FC250).ForceRecall = False
            Me.InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.C3490)) '"Resetting Camera Recall Flag.")
        End If
    End Sub

    ''' <summary>
    ''' Blink the Relay Lamp
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub LightsRelayToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LightsRelayToolStripMenuItem.Click
        ' Blinks twice (on, off, on, off) with one-second pauses, so this click handler takes
        ' about three seconds to return. Nothing happens when no handset is connected.
        If m_oInterlock.HandsetConnected Then
            Me.InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.C3491)) '"Lighting Relay LED.")
            m_oInterlock.LightRelay = True
            System.Threading.Thread.Sleep(1000)
            Me.InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.C3492)) '"Turning off Relay LED.")
            m_oInterlock.LightRelay = False
            System.Threading.Thread.Sleep(1000)
            Me.InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.C3491)) '"Lighting Relay LED.")
            m_oInterlock.LightRelay = True
            System.Threading.Thread.Sleep(1000)
            m_oInterlock.LightRelay = False
            Me.InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.C3492)) '"Turning off Relay LED.")
        End If
    End Sub


#Region "Set Client ID in Device"

    Private Sub SetClientIDInDeviceToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SetClientIDInDeviceToolStripMenuItem.Click

        ' Permission is checked before the device type, so a denied user gets this message even
        ' with no FC250 attached.
        If Not m_oClientData.HasToken(SecTokID.aUD_CanSendEngineFingerPrint) Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.C2694)) '"Access denied.  Please log out and log in with your own user credentials.")
            Return
        End If

        ' Handlers other than FC250 are ignored without any message.
        If TypeOf m_oInterlock Is PlusDeviceHandler.FC250 Then

            If m_oInterlock.IsConnected Then

                Dim f As New fSetClientID(m_oInterlock, m_oClientData, fSetClientID.eSetType.CLIENT)
                f.ShowDialog()

            Else
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.C2695)) '"Interlock must be connected to FC250 in order to set Client ID.")
            End If

        End If
    End Sub


#End Region

    Private Sub OnUpdateProgress(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles m_oInterlock.UpdateProgress
        m_oPBPresenter.UpdateProgress(Me, e)
    End Sub

End Class
