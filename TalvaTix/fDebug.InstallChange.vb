' Records device install changes as manifest items, forces a camera swap, and handles the debug
' menu's actions against the interlock handler held in m_oInterlock. RecordInstallChange collects
' the serials of the connected units and saves one cInstallChangeDR per serial. ForceCameraSwap
' blocks until a different camera is read, then records the old camera's removal through
' RemoveCameraInstallChange. The option-upload and firmware menu actions create an FC250 handler
' when the form is not connected, and disconnect it afterwards. The constructor must run first,
' since it sets m_oClientData and the progress presenter that OnUpdateProgress forwards device
' progress to.
Imports System.ComponentModel
Imports System.IO
Imports System.Linq
Imports System.Threading
Imports LSA_DeviceCommon
Imports PlusBusi
Imports PlusClientData
Imports PlusClientHelper
Imports PlusDataTransfer
Imports PlusDeviceHandler
Imports PlusDomain
Imports PlusResource
Imports UnifiedBusiness.FirmwareRevision
Imports UnifiedLocalRepository
Partial Public Class fDebug
    Inherits Form

#Region "Variables"
    ''' <summary>
    ''' Flipped on and off by the Print Verbose Calibration State menu handler, which reports each
    ''' new value in the status area.
    ''' </summary>
    Private m_bVerboseCalibrationInfo As Boolean = False
    ''' <summary>
    ''' Set to True by the Enable DLL Debugging menu handler; no handler in this file sets it back
    ''' to False.
    ''' </summary>
    Private m_bEnableDLLDebugging As Boolean = False


    Private m_bConnected As Boolean = False
    Private m_dStartServiceDT As Date = Date.MinValue
    Private m_bNoComm As Boolean = False
    Public bHSOnlyService As Boolean = False

    Private m_bHandsetSerialExistsOnServer As Boolean = True
    Private m_bRelaySerialExistsOnServer As Boolean = True
    Private m_bCameraSerialExistsOnServer As Boolean = True
    Private m_bSamplerSerialExistsOnServer As Boolean = True
    Private m_bControllerSerialExistsOnServer As Boolean = True
    Private m_bRecall As Boolean = False
    Private m_bCameraRecall As Boolean = False
    Private m_sEventLogPath As String = "" 'path and filename used to print events received from download to text file.

    '-- swap units made thru GUI 
    Private m_bFromSwapOut As Boolean = False
    Public m_bSwapOutOnMonitor As Boolean = False

    ' These should not be used anywhere else.
    ' These are used in the client download from when a client is selected until the operators has clicked "Enable Monitoring"
    ' These are used in the client download form ( oID = client info from QuickSearch)
    Private m_bDownloadPhotos As Boolean = True
    Private m_iClientLocationID As LocationID = -1
    Private m_iClientID As Int64 = -1
    Private m_sClientFirstName As String = ""
    Private m_sClientMiddleName As String = ""
    Private m_sClientLastName As String = ""
    Private m_sClientSuffix As String = ""
    Private m_iClientTypeID As ClientTypeID = -1
    Private m_sHomePhone As String = ""
    Private m_bClientPhoneOK As Boolean = False
    Private m_sDLNUm As String = ""
    ''' <summary>
    ''' A Nullable created with New holds no value, so this stays unknown (HasValue is False) until
    ''' something assigns True or False.
    ''' </summary>
    Private m_bIndigent As New Nullable(Of Boolean)
    Private m_iClientFeeGroupTypeID As Integer = -1
    Private m_fwUpdateCheck As Boolean = False
    Private m_bFailedStabilityCausesSwap As Boolean = False
    '-- Flag used to set final download file names if needed
    Private m_bFinalDownload As Boolean = False
    Private m_iVehicleID As Int64 = -1
    Private m_iOdometer As Integer = 0
    Private m_bOdometerOK As Boolean = False
    Private m_bOdometerWarned As Boolean = False
    Private m_iNewVehicleID As Int64 = -1
    ''' <summary>
    ''' Starts as NO_SERVICE.
    ''' </summary>
    Private m_iEventLogServiceID As EventLogServiceID = EventLogServiceID.NO_SERVICE
    Private m_bFromVehicleSwap As Boolean = False
    Private m_oClientOption As cClientOptionDR = New cClientOptionDR
    Private m_arrDeviceSettingCommands As New ArrayList
    Private m_iCurrentCount As Integer = 0
    Private m_iOpenPrintJobs As Integer = 0
    Private m_bMarkedForRecall As Boolean = False
    Private m_bFlexFieldMismatch As Boolean = False
    Private m_FeeList As String = ""
    Private m_FeeTotal As String = ""
    Private m_ApptID As String = ""

#End Region

#Region "Methods..."
    '-- record 1 install change for the camera, 1 for the relay, and 1 for the handset (2 for FC100 if relay is second gen primary, so that primary's serial is removed from FC200 for second gen never authorized LSAT)

    Public Sub RecordInstallChange(ByVal changeType As eInstallChangeType, ByVal vehicleId As String)
        ' Stays "" unless the device is an FC100 with a readable handset serial; the loop below
        ' compares each serial to it by value to find the FC100 relay entries.
        Dim relay100serial As String = ""
        Dim installChangeSerials As List(Of String) = New List(Of String)
        ' Upper-cased so the "ERROR" test below matches the text in any letter case.
        Dim hsSerial As String = m_oInterlock.HandsetSerialNumber.ToUpper()
        ' An FC100 whose handset serial is empty or reads as an error records only the form's own
        ' m_sSerialNumber, with no relay or camera entries.
        If TypeOf (m_oInterlock) Is FC100 And (hsSerial.Contains("ERROR") Or hsSerial.Equals("")) Then
            installChangeSerials.Add(Me.m_sSerialNumber)
        Else
            installChangeSerials.Add(m_oInterlock.HandsetSerialNumber)
            ' Any device with a connected relay adds its relay serial here, so for an FC100 the
            ' same relay serial can be added again below.
            If (m_oInterlock.RelayConnected) Then
                installChangeSerials.Add(m_oInterlock.RelaySerialNumber)
            End If
            If TypeOf (m_oInterlock) Is FC100 Then
                relay100serial = m_oInterlock.RelaySerialNumber
                ' When the relay reports either of these two serials, the serial captured before a
                ' swap is used instead if one was kept; otherwise no FC100 relay entry is added
                ' and the skip is logged.
                If Not String.Equals(relay100serial, "IF999999", StringComparison.OrdinalIgnoreCase) AndAlso Not String.Equals(relay100serial, "FR999999", StringComparison.OrdinalIgnoreCase) Then
                    Me.m_oClientData.WriteLLF("DBG - 100 relay - installing serial " + relay100serial)
                    installChangeSerials.Add(relay100serial)
                Else
                    'Relay can be of type 2099 (a relay from AT 2000), in this case
                    'This will prevent overwriting the relay serial with IF999999 or FR999999
                    'Which would lead to automatic swap out
                    If m_sRelaySerialBeforeSwap <> "" Then
                        relay100serial = m_sRelaySerialBeforeSwap
                        installChangeSerials.Add(relay100serial)
                    Else
                        Me.m_oClientData.WriteLLF("DBG - Skipping 100 relay install, found serial " + relay100serial)
                    End If
                End If
            End If
            ' Cameras are recorded only when connected and never for an FC100.
            If m_oInterlock.CameraConnected And Not TypeOf (m_oInterlock) Is FC100 Then installChangeSerials.Add(m_oInterlock.CameraSerialNumber)
        End If
        ' Every record from this call shares one change time and one next-service date.
        Dim currentLocDT As DateTime = Date.Now
        Dim nextServiceDT As DateTime = GetNextServiceDate()
        ' The local wall-clock value is used with a zero offset and no conversion, so a next
        ' service at 9:00 local becomes 9:00 +00:00.
        Dim nextServiceDTO As DateTimeOffset = New DateTimeOffset(nextServiceDT.Ticks, TimeSpan.Zero)
        Dim iWebUserID As Integer = m_oClientData.LoginDR.WebUserID

        ' One record per collected serial; a serial collected twice produces two records.
        For Each serial As String In installChangeSerials
            Dim oDR As cInstallChangeDR = New cInstallChangeDR() With {.Action = changeType, .dtChangeDate = currentLocDT, _
                .dtNextServiceDate = nextServiceDTO, .LocationID = Me.m_oLocationMe.LocationID, _
                .Serial = serial, .VehicleID = vehicleId, .WebUserID = iWebUserID}
            ' For INSTALL_AUTHORIZE_LSAT, any entry equal to the FC100 relay serial is sent as
            ' INSTALL_REMOVE_SELECT_HS instead, following the note above the method.
            If serial = relay100serial AndAlso changeType = eInstallChangeType.INSTALL_AUTHORIZE_LSAT Then
                oDR.Action = eInstallChangeType.INSTALL_REMOVE_SELECT_HS
            End If
            ' For a local swap, the vehicle on record becomes the source and the vehicleId
            ' argument becomes the target of the swap.
            If changeType = eInstallChangeType.INSTALL_64_SWAP_LOCAL_64 Then
                oDR.VehicleID = m_iVehicleID
                oDR.SwapToVehicleID = vehicleId
            End If
            ' Runs after the relay rewrite, so when the flex field mismatches, every action except
            ' INSTALL_REMOVE_REPLACED ends up as INSTALL_REMOVE_SELECT_HS.
            If m_bFlexFieldMismatch AndAlso Not (changeType = eInstallChangeType.INSTALL_REMOVE_REPLACED) Then
                m_oClientData.WriteLLF("Flexfield mismatch with the install table. Sending an INSTALL_REMOVE_OTHERS install change.")
                oDR.Action = eInstallChangeType.INSTALL_REMOVE_SELECT_HS
            End If
            ' Each record is saved separately as an InstallChange manifest item under the
            ' logged-in web user.
            m_oClientData.GetManifestWork.SaveManifestObject(ManifestItemType.InstallChange, oDR, m_oClientData.LoginDR.WebUserID)
        Next
        ' Cleared after the loop, so a stored pre-swap relay serial is used by at most one call.
        m_sRelaySerialBeforeSwap = ""
    End Sub

    ''' <summary>
    ''' Blocks the calling thread until a camera with a different serial is read (and, when online,
    ''' one with no outstanding recall), then records the old camera's removal.
    ''' </summary>
    Private Sub ForceCameraSwap()
        Dim sOldCameraSerial As String = m_oInterlock.CameraSerialNumber
        Dim bRecall As Boolean = False
        Dim sCamSerial As String = ""
        Dim iCount As Object = 1

        ' The operator is told to swap the camera before the wait begins.
        MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.MsgBodyForceSwapCamera), MsgBoxStyle.OkOnly)

        If m_oClientData.IsOnline() Then
            ' Leaves only when the serial differs from the old one, the previous pass found no
            ' recall, and a fresh recall query also returns False, so a recalled replacement keeps
            ' the loop running.
            Do Until (m_oInterlock.CameraSerialNumber <> sOldCameraSerial AndAlso bRecall = False AndAlso m_oClientData.LSWebService.QS_CheckForRecall(m_oClientData.DataWebSession, m_oClientData.GetJurisdictionID, m_oInterlock.CameraSerialNumber) = False)
                ' iCount starts at 1 and grows after this test, so the reminder first shows on
                ' pass 10 and then every 10th pass, about every 3 seconds plus the web call time;
                ' by then sCamSerial holds the last serial read.
                If iCount Mod 10 = 0 Then
                    MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.CantFindCameraWithSerialWasStill) & sOldCameraSerial & m_oClientData.LangResource.GetTextC(ResTextClient.MsgBodyForceSwapCamera2) & sCamSerial & m_oClientData.LangResource.GetTextC(ResTextClient.MsgBodyForceSwapCamera3), MsgBoxStyle.OkOnly)
                End If
                iCount += 1
                Thread.Sleep(300)
                sCamSerial = m_oInterlock.CameraSerialNumber
                ' The recall query runs only once the serial has changed; its result feeds bRecall
                ' for the loop condition.
                If (sOldCameraSerial <> sCamSerial AndAlso m_oClientData.LSWebService.QS_CheckForRecall(m_oClientData.DataWebSession, m_oClientData.GetJurisdictionID, m_oInterlock.CameraSerialNumber) = True) Then
                    MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.CameraWasSwitchedButHasAnOutstan) & sCamSerial & m_oClientData.LangResource.GetTextC(ResTextClient.MsgBodyForceSwapCamera5), MsgBoxStyle.OkOnly)
                    bRecall = True
                Else
                    bRecall = False
                End If
            Loop
        Else
            ' Offline there is no recall check and no sleep; each pass waits on a modal message
            ' until the operator dismisses it, then reads the serial again.
            While m_oInterlock.CameraSerialNumber = sOldCameraSerial
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.CantFindCameraWithSerialWasStill) & sOldCameraSerial & m_oClientData.LangResource.GetTextC(ResTextClient.MsgBodyForceSwapCamera2) & m_oInterlock.CameraSerialNumber & m_oClientData.LangResource.GetTextC(ResTextClient.MsgBodyForceSwapCamera3), MsgBoxStyle.OkOnly)
            End While
        End If

        m_oInterlock.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(ResTextClient.RemovedCameraSerialInstalled) & sOldCameraSerial, False)
        Me.m_oClientData.WriteLLF("DBG - Removed camera serial " & sOldCameraSerial & " installed camera serial " & Me.m_oInterlock.CameraSerialNumber)
        ' An FC250 also stores the new camera serial in its flex field.
        If TypeOf Me.m_oInterlock Is FC250 Then
            CType(Me.m_oInterlock, FC250).UpdateCameraInFlexField(Me.m_oInterlock.CameraSerialNumber)
        End If
        ' Only the removal of the old camera is recorded here; m_iVehicleID is passed as text.
        RemoveCameraInstallChange(CStr(Me.m_iVehicleID), sOldCameraSerial)

    End Sub

    ''' <summary>
    ''' Saves a single INSTALL_REMOVE_REPLACED record for the given serial, using the same time and
    ''' next-service scheme as RecordInstallChange. It does not look at the flex-field mismatch
    ''' flag.
    ''' </summary>
    Private Sub RemoveCameraInstallChange(ByVal vehicleId As String, ByVal cameraSerialToRemove As String)
        Dim currentLocDT As DateTime = Date.Now
        Dim nextServiceDT As DateTime = GetNextServiceDate()
        Dim nextServiceDTO As DateTimeOffset = New DateTimeOffset(nextServiceDT.Ticks, TimeSpan.Zero)
        Dim iWebUserID As Integer = m_oClientData.LoginDR.WebUserID
        Dim oDR As cInstallChangeDR = New cInstallChangeDR() With {.Action = eInstallChangeType.INSTALL_REMOVE_REPLACED, .dtChangeDate = currentLocDT,
            .dtNextServiceDate = nextServiceDTO, .LocationID = Me.m_oLocationMe.LocationID, _
            .Serial = cameraSerialToRemove, .VehicleID = vehicleId, .WebUserID = iWebUserID}
        m_oClientData.GetManifestWork.SaveManifestObject(ManifestItemType.InstallChange, oDR, m_oClientData.LoginDR.WebUserID)
    End Sub

#End Region

#Region "Event Handlers..."

    ''' <summary>
    ''' Raised by the device; the camera form is built every time but shown modally only when a
    ''' camera is connected.
    ''' </summary>
    Public Sub LaunchPicture(ByVal sender As Object, ByVal ea As EventArgs) Handles m_oInterlock.LaunchPicture
        Dim oForm As New fCamera(Nothing, Me.m_oClientData)
        If m_oInterlock.CameraConnected Then
            oForm.ClientID = Me.ClientID
            oForm.SetDeviceObject(m_oInterlock)
            oForm.ShowDialog()
        End If
    End Sub

    Public Sub CatchDebugPrint(ByVal sender As Object, ByVal ea As Device.DebugPrintArgs) Handles m_oInterlock.DebugPrint
        DebugPrint(ea.Message)
    End Sub

    ''' <summary>
    ''' Writes only in debug mode. It creates the folder when the file does not exist yet, and
    ''' appends one timestamped line per message. Any exception is swallowed, so a logging failure
    ''' never reaches the device event that called it.
    ''' </summary>
    Private Sub DebugPrint(ByVal msg As String)
        Try
            If Me.m_oClientData.IsDebugMode Then
                Dim fi As System.IO.FileInfo = New System.IO.FileInfo(m_kDebugFile)
                If fi.Exists = False Then System.IO.Directory.CreateDirectory(fi.Directory.FullName)
                File.AppendAllText(m_kDebugFile, DateTime.Now + " - " + msg + Environment.NewLine)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Declared without a return type, so callers receive the Boolean as an Object.
    ''' </summary>
    Private Function VerifySelectedDevice()
        Select Case m_fMainForm.cbxDeviceType.SelectedValue
            ' Accepted pairs: LSA100 with FC100, LSA200 with FC200 or TX500, LSA250 with FC250;
            ' any other selection returns False.
            Case Device.eDeviceHandlerType.LSA100 : Return IIf(m_oInterlock.DeviceType = eDeviceType.FC100, True, False)
            Case Device.eDeviceHandlerType.LSA200 : Return IIf(m_oInterlock.DeviceType = eDeviceType.FC200 Or m_oInterlock.DeviceType = eDeviceType.TX500, True, False)
            Case Device.eDeviceHandlerType.LSA250 : Return IIf(m_oInterlock.DeviceType = eDeviceType.FC250, True, False)
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Replaces m_oInterlock with a handler matching the device type chosen in the main form.
    ''' UNKNOWN asks the factory to detect the device; if it finds none, the form disconnects and
    ''' returns False. Any other selection returns False with m_oInterlock left as it was. The three
    ''' fixed types return True without checking what the factory returned.
    ''' </summary>
    Private Function InitializeInterlock() As Boolean
        Select Case m_fMainForm.cbxDeviceType.SelectedValue
            Case PlusDeviceHandler.Device.eDeviceHandlerType.LSA100
                InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.SettingHandlerToFC100Device))
                m_oInterlock = PlusDeviceHandler.cDeviceFactory.GetFC100(m_oClientData)
            Case PlusDeviceHandler.Device.eDeviceHandlerType.LSA200
                InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.SettingHandlerToFC200Device))
                m_oInterlock = cDeviceFactory.GetFC200(m_oClientData)
            Case PlusDeviceHandler.Device.eDeviceHandlerType.LSA250
                InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.SettingHandlerToFC250Device))
                m_oInterlock = cDeviceFactory.GetFC250(m_oClientData, True)
            Case PlusDeviceHandler.Device.eDeviceHandlerType.UNKNOWN
                InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.SettingDevicehandlerToAuto))
                m_oInterlock = cDeviceFactory.GetDeviceUnknown(m_oClientData, "")
                If IsNothing(m_oInterlock) Then
                    InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.NoValidDeviceFound))
                    MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.MsgBodyNoDeviceFoundCheckCon), MsgBoxStyle.OkOnly)
                    Disconnect(True)
                    Return False
                Else
                    InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.FoundDevicetypeUsingHandler) & m_oInterlock.GetType.ToString())
                End If
            Case Else
                InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.InvalidDevicetypeSelectedPlease))
                Return False
        End Select
        Return True
    End Function

    Private Sub PrintVerboseCalibrationStateToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintVerboseCalibrationStateToolStripMenuItem.Click

        If Me.m_bVerboseCalibrationInfo = False Then
            Me.m_bVerboseCalibrationInfo = True
            InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.VerboseCalibrationInfoIsToTrue))
        Else
            Me.m_bVerboseCalibrationInfo = False
            InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.VerboseCalibrationInfoIsToFalse))
        End If

    End Sub

    ''' <summary>
    ''' Needs a connected FC250 and the option-simulator token; the simulator form gets the handler
    ''' cast to FC250.
    ''' </summary>
    Private Sub OptionSimulatorToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptionSimulatorToolStripMenuItem.Click
        If Me.m_bConnected AndAlso TypeOf Me.m_oInterlock Is FC250 Then
            If m_oClientData.HasToken(SecTokID.IsAllowedToOpenOptionSimulator) = False Then
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.MsgOnlyAdminsCanRunOptionSim))
            Else
                Dim optionSimForm As fOptionsSimulator = New fOptionsSimulator(CType(m_oInterlock, FC250), m_oClientData)
                optionSimForm.ShowDialog()
            End If
        Else
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.MsgSelectFC250ForThisOption))
        End If
    End Sub

    Private Sub RebuildEventlogToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RebuildEventlogToolStripMenuItem.Click
        Dim rocform As fRebuildEventlogFromLLF = New fRebuildEventlogFromLLF(m_oClientData)
        rocform.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' One-way switch; the status line confirms it.
    ''' </summary>
    Private Sub EnableDLLDebuggingToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EnableDLLDebuggingToolStripMenuItem.Click
        Me.m_bEnableDLLDebugging = True
        InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.DLLDebuggingEnabled))
    End Sub

    ''' <summary>
    ''' Calls the current handler directly, with no check of the connection state.
    ''' </summary>
    Private Sub SyncDeviceClockToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SyncDeviceClockToolStripMenuItem.Click
        m_oInterlock.SyncClock()
    End Sub

    ''' <summary>
    ''' Only an FC250 opens the engine run type view, through its presenter; other devices get an
    ''' error message.
    ''' </summary>
    Private Sub SwitchEngineRunTypeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SwitchEngineRunTypeToolStripMenuItem.Click
        If TypeOf Me.m_oInterlock Is FC250 Then
            Dim view As fEngineRunType = New fEngineRunType(Me.m_oClientData)
            Dim prst As New PlusClientHelper.EngineRunTypePresenter(view, Me.m_oInterlock)
            prst.ShowView()
        Else

            MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.SwitchEngineRunTypeErrorMessage))
        End If
    End Sub

    ''' <summary>
    ''' When the form is not connected, a new FC250 handler replaces m_oInterlock, is connected on
    ''' the handset comm port for the upload, and is disconnected afterwards. It stays assigned to
    ''' m_oInterlock.
    ''' </summary>
    Private Sub UploadDefaultOptionFileToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UploadDefaultOptionFileToolStripMenuItem.Click
        Dim wasPreviouslyConnected As Boolean = True
        'Comm port connected/disconnected
        If Not Me.m_bConnected Then
            wasPreviouslyConnected = False
            Me.m_oInterlock = cDeviceFactory.GetFC250(Me.m_oClientData, True)
        Else
            If Not TypeOf Me.m_oInterlock Is FC250 Then
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.MsgSelectFC250ForThisOption))
                Exit Sub
            End If
        End If

        ' Connects only if the handler is not already connected, so an existing session is reused.
        If Not (Me.m_oInterlock.IsConnected) Then Me.m_oInterlock.Connect(Me.m_oClientData.SettingsGeneral.HandsetComm, "", False, True, True, False)

        Me.m_oInterlock.UploadDeviceOptions(Nothing)

        If Not wasPreviouslyConnected Then
            Me.m_oInterlock.Disconnect()
        End If

    End Sub

    ''' <summary>
    ''' The three Force... Firmware Update handlers differ only in the unit type passed on, and they
    ''' ignore the Boolean that ForceFwUpdate returns.
    ''' </summary>
    Private Sub ForceHandsetToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles ForceHandsetFirmwareUpdateToolStripMenuItem.Click
        ForceFwUpdate(UnitTypeID.Handset)
    End Sub

    Private Sub ForceRelayToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles ForceRelayFirmwareUpdateToolStripMenuItem.Click
        ForceFwUpdate(UnitTypeID.Relay)
    End Sub

    Private Sub ForceCameraToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles ForceCameraFirmwareUpdateToolStripMenuItem.Click
        ForceFwUpdate(UnitTypeID.Camera)

    End Sub

    ''' <summary>
    ''' Uses the same connect and disconnect pattern as the option upload. It picks one firmware
    ''' file for the unit type from the local repository and flashes it. It returns False when the
    ''' repository cannot be read, when no file matches, or when the device is connected but is not
    ''' an FC250.
    ''' </summary>
    Private Function ForceFwUpdate(ByVal unitType As UnitTypeID) As Boolean

        Dim wasPreviouslyConnected As Boolean = True
        'Comm port connected/disconnected
        If Not Me.m_bConnected Then
            wasPreviouslyConnected = False
            Me.m_oInterlock = cDeviceFactory.GetFC250(Me.m_oClientData, True)
        Else
            If Not TypeOf Me.m_oInterlock Is FC250 Then
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.MsgSelectFC250ForThisOption))
                Return False
            End If
        End If

        Dim oInterlock = CType(Me.m_oInterlock, FC250)

        If Not (oInterlock.IsConnected) Then oInterlock.Connect(Me.m_oClientData.SettingsGeneral.HandsetComm, "", False, True, True, False)

        Dim success As Boolean = False

        ' get the right FW file base on the unit type
        Dim repo As FirmwareRevisionRepository = Nothing

        ' repo is filled by this call and is used only when the call reports success.
        If UnifiedLocalRepositoryManager.GetFirmwareRevisionsFromRepository(repo) Then

            ' Only file-category entries with LoadID 0 for the requested unit type are candidates.
            Dim Query = From fats In repo.FirmwareRevisionItems Where fats.LoadID = 0 AndAlso fats.UnitType = unitType AndAlso fats.Category = FirmwareCategory.File

            ' The first entry in descending order of DeviceDisplayDescription wins, with runs of
            ' digits compared by numeric value, so "B10" ranks above "B2".
            Dim FWItem As FirmwareRevisionItem = Query.OrderByDescending(Function(x) System.Text.RegularExpressions.Regex.Replace(If(x.DeviceDisplayDescription, ""), "\d+", Function(m) m.Value.PadLeft(20, "0"c))).FirstOrDefault

            ' The handler is given the repository even when no matching file is found.
            oInterlock.SetFirmwareRepository(repo)

            If Not FWItem Is Nothing Then

                ' The file is expected in the app-data firmware directory under the item's
                ' FileName.
                Dim fwFullName = IO.Path.Combine(Me.m_oClientData.SettingsGeneral.FirmwareDirAppData, FWItem.FileName)

                Select Case unitType
                    Case UnitTypeID.Relay
                        success = oInterlock.UpdateRelayFirmware(fwFullName)
                    Case UnitTypeID.Handset
                        success = oInterlock.UpdateHandsetFirmware(fwFullName)
                    Case UnitTypeID.Camera
                        success = oInterlock.UpdateCameraFirmware(fwFullName)
                    ' A sampler is reported as successful without any firmware being sent.
                    Case UnitTypeID.Sampler
                        success = True
                End Select

            End If
        End If

        ' Only a handler created by this call is disconnected; a session that was open before
        ' stays open.
        If Not wasPreviouslyConnected Then
            Me.m_oInterlock.Disconnect()
        End If

        Return success

    End Function

    ''' <summary>
    ''' When online and the id is not loaded yet, reloads the options repository with the loaded ids
    ''' plus this one. For example, with {3, 7} loaded and id 5 requested, LoadOptionsRepository
    ''' receives {3, 7, 5}. Offline, it only logs.
    ''' </summary>
    Private Sub CheckUnifiedOptionFile(ByVal iUnifiedOptionID As Integer)

        m_oClientData.WriteLLF("DBG - Checking for unified options id " & iUnifiedOptionID)
        If (m_oClientData.IsOnline) Then

            Dim LoadedOptions = Options.GetLoadedUnifiedOptionIds()

            If Not LoadedOptions.Contains(iUnifiedOptionID) Then

                m_oClientData.WriteLLF("DBG - Options repo does not contain file " & iUnifiedOptionID & ". Adding.")
                m_oClientData.WriteLLF("DBG - WebService path is " & UnifiedLocalRepositoryManager.k_sWebServicePath)


                LoadedOptions.Add(iUnifiedOptionID)

                ' The whole repository is reloaded from the full id list, not just the new id.
                Options.LoadOptionsRepository(LoadedOptions.ToArray)

                m_oClientData.WriteLLF("DBG - UnifiedLocalRepository now contains " & String.Join(", ", Options.GetLoadedUnifiedOptionIds))

            Else
                m_oClientData.WriteLLF("DBG - Options repo already contained id " & iUnifiedOptionID)
            End If
        Else
            m_oClientData.WriteLLF("DBG - PlusClient was offline so skipped check.")
        End If

    End Sub

    ''' <summary>
    ''' Clears the FC250 ForceRecall flag; any other device is left alone with no message.
    ''' </summary>
    Private Sub ResetRecallFlagToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResetRecallFlagToolStripMenuItem.Click
        If TypeOf Me.m_oInterlock Is FC250 Then
            CType(Me.m_oInterlock, FC250).ForceRecall = False
            InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.ForceRecallSetToFalse))
        End If
    End Sub

    ''' <summary>
    ''' Blinks the relay light on, off, on, off with one-second sleeps on the calling thread, about
    ''' three seconds in all, and only while a handset is connected.
    ''' </summary>
    Private Sub LightsRelayToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LightsRelayToolStripMenuItem.Click
        If Me.m_oInterlock.HandsetConnected Then
            InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.RALLIGHTON))
            Me.m_oInterlock.LightRelay = True
            System.Threading.Thread.Sleep(1000)
            InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.RALLIGHTOFF))
            Me.m_oInterlock.LightRelay = False
            System.Threading.Thread.Sleep(1000)
            InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.RALLIGHTON))
            Me.m_oInterlock.LightRelay = True
            System.Threading.Thread.Sleep(1000)
            Me.m_oInterlock.LightRelay = False
            InterlockStatus(m_oClientData.LangResource.GetTextC(ResTextClient.RALLIGHTOFF))
        End If
    End Sub

    ''' <summary>
    ''' Needs the SetClientInForm token, then an FC250 whose connection is open, before the set-ID
    ''' dialog opens in client mode. Other devices get no message.
    ''' </summary>
    Private Sub SetClientIDInDeviceToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetClientIDInDeviceToolStripMenuItem.Click
        If Me.m_oClientData.HasToken(SecTokID.SetClientInForm) = False Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.YouAreNotAuthorizedForTh))
            Exit Sub
        End If
        If TypeOf Me.m_oInterlock Is FC250 Then
            If m_oInterlock.IsConnected Then
                Dim _fSetID As New fSetClientID(Me.m_oInterlock, Me.m_oClientData, fSetClientID.eSetType.CLIENT)
                _fSetID.ShowDialog()
            Else
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.NotConnectedToTheLsaDevice))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Created in the constructor; OnUpdateProgress passes every device progress event to it.
    ''' </summary>
    Private WithEvents m_oPBPresenter As ProgressPresenter

    Private Sub OnUpdateProgress(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles m_oInterlock.UpdateProgress
        m_oPBPresenter.UpdateProgress(Me, e)
    End Sub

    ''' <summary>
    ''' Uses the same token as the client-ID action, but checks that the handset is connected rather
    ''' than the connection itself, and opens the dialog in vehicle mode.
    ''' </summary>
    Private Sub SetVehicleIDInDeviceToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetVehicleIDInDeviceToolStripMenuItem.Click
        If Me.m_oClientData.HasToken(SecTokID.SetClientInForm) = False Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.YouAreNotAuthorizedForTh1))
            Exit Sub
        End If
        If TypeOf Me.m_oInterlock Is FC250 Then
            If m_oInterlock.HandsetConnected Then
                Dim _fSetID As New fSetClientID(Me.m_oInterlock, Me.m_oClientData, fSetClientID.eSetType.VEHICLE)
                _fSetID.ShowDialog()
            Else
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.NotConnectedToTheLsaDevice))
            End If
        End If
    End Sub

    ''' <summary>
    ''' The flex field comes back as a SortedDictionary, so its key/value pairs reach the grid
    ''' ordered by key.
    ''' </summary>
    Private Sub ViewFlexFieldToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewFlexFieldToolStripMenuItem.Click
        If TypeOf Me.m_oInterlock Is FC250 Then
            If m_oInterlock.HandsetConnected Then
                Dim keyList As SortedDictionary(Of String, Object) = m_oInterlock.ViewFlexField()
                Dim bs As New BindingSource()
                For Each kvp In keyList
                    bs.Add(kvp)
                Next
                Dim _fFlexFieldView As fFlexFieldView = New fFlexFieldView(Me.m_fMainForm)
                _fFlexFieldView.dgvFlexFieldSource = bs
                _fFlexFieldView.MinimizeBox = False
                _fFlexFieldView.MaximizeBox = False
                _fFlexFieldView.ShowDialog()
            Else
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.NotConnectedToTheLsaDevice))
            End If
        End If
    End Sub

#End Region

#Region "Class Variables"
    Private WithEvents m_fInvoice As fInvoiceVoidLabor = Nothing
    Dim m_bPrintDocsTimerElapsed As Boolean = False

    'Array to store relay and camera serial numbers for reload after printing invoices in-case the
    'devices are removed and the user is prompted to reinserti them even after they are shown as connected
    Private m_oRelayAndCameraInstallInfo As New List(Of cUnit_RelayCameraInstallInfoDR)
    ''' <summary>
    ''' Declared without As, so its type is Object; it starts empty and RecordInstallChange clears
    ''' it after use.
    ''' </summary>
    Private m_sRelaySerialBeforeSwap = ""

    ''' <summary>
    ''' InitializeComponent runs first so the controls exist. The main form and client data are
    ''' stored before ToggleToolbarButtons runs. The handler is attached to the general settings'
    ''' PropertyChanged event. The progress bar form is centered on screen and wrapped in the
    ''' presenter that device progress events use.
    ''' </summary>
    Public Sub New(ByVal oMdiParent As fMain, ByVal oClientData As IClientData)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        MdiParent = oMdiParent
        m_fMainForm = oMdiParent
        m_oClientData = oClientData
        ToggleToolbarButtons()
        AddHandler m_oClientData.SettingsGeneral.PropertyChanged, AddressOf m_oGenSettings_PropertyChanged

        Dim fpb As fProgressBar = New fProgressBar()
        fpb.StartPosition = FormStartPosition.CenterScreen
        Me.m_oPBPresenter = New PlusClientHelper.ProgressPresenter(fpb)

    End Sub

#End Region

End Class
