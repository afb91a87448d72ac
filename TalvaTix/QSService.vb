' Runs a quick service on a connected FC250 unit. The Steps property asks the web service which
' steps apply to the service type, jurisdiction and location, and binds each one to a step method
' here. RunService then runs those steps in order, logs every start and outcome through
' UploadQSLog, and reports progress through events. Each step method first loops until the serials
' recorded in the service items are connected again, then works with the device and the web
' service and returns a ServiceStepResult that RunService turns into continue, skip, retry or
' abort. Steps share state through fields: Stability sets m_stabilityFailed, and FirmwareUpdate
' and ReplaceDevice set ForceCalibration, which Calibration reads, so the server's step order
' decides whether calibration happens; the swap and replace steps rewrite the serials that later
' steps compare against. Once every step finishes, the appointment is marked kept on the server
' and the device is disconnected.
Imports PlusDataTransfer
Imports PlusDeviceHandler

''' <summary>
''' Overrides Steps and Name from ServiceBase. RunService walks its list as QSServiceStep items,
''' which is the type Steps builds, so lists handed to it must hold only that type.
''' </summary>
Public Class QSService
    Inherits ServiceBase

#Region "New Definitions"
    ''' <summary>
    ''' Owner window for the System.Windows.Forms.MessageBox dialogs and the parent of the camera
    ''' form. The MsgBox prompts used by the reconnect and swap loops do not take an owner, so they
    ''' ignore it.
    ''' </summary>
    Public m_oParentForm As Form
#End Region

#Region "Global Variables"
    ''' <summary>
    ''' The unit every step talks to. It is declared WithEvents, yet the constructor attaches its
    ''' three handlers explicitly with AddHandler instead of Handles clauses.
    ''' </summary>
    Protected WithEvents m_oDevice As FC250
    ''' <summary>
    ''' Supplies the web session, language resources, settings, login data and the local log writer
    ''' that every step uses.
    ''' </summary>
    Protected m_oClientData As PlusClientData.IClientData
    ''' <summary>
    ''' Appointment data for this run: expected handset, relay and camera serials, IDs, options and
    ''' flags. Steps both read and write it. The swap steps replace serials and FirmwareUpdate and
    ''' ReplaceDevice set ForceCalibration, so later steps and later original-device checks see the
    ''' changes made by earlier steps.
    ''' </summary>
    Protected m_oServiceItems As Device.QuickServiceArgs
    ''' <summary>
    ''' Set only by Stability, when the stability test ends neither PASS_ALL nor UNSTABLE.
    ''' Calibration runs its calibrations only when this flag or ForceCalibration is True, so a
    ''' failed stability test triggers calibration only if the stability step comes before it.
    ''' </summary>
    Protected m_stabilityFailed As Boolean = False
    ''' <summary>
    ''' Copy of the constructor's service type that no step reassigns. EmptyDeviceCheck reads it, so
    ''' it keeps seeing the original type even after ReplaceDevice switches m_oServiceTypeID to
    ''' Install.
    ''' </summary>
    Protected m_ServiceType As PlusDomain.QSServiceID
    Protected m_oWebService As PlusClientData.GalvoNia.ILSWebService
    ''' <summary>
    ''' The service type used by Steps, Name, RunService's failure cleanup and InstallChange.
    ''' ReplaceDevice rewrites it to Install. That changes the header text, the cleanup rule and the
    ''' steps that a later read of Steps would request.
    ''' </summary>
    Protected m_oServiceTypeID As PlusDomain.QSServiceID
    ''' <summary>
    ''' Used only when requesting the step list from the server; the other web calls take the
    ''' jurisdiction from the service items or the client data.
    ''' </summary>
    Protected m_iJurisdictionID As Integer
    ''' <summary>
    ''' Outcome flag for callers. It becomes True only after every step has run and the appointment
    ''' has been marked kept, and each failure path in RunService sets it to False.
    ''' </summary>
    Public serviceSuccess As Boolean = False
    Public calibrationProperties As SerDeviceComm.cCalibrationProperties
    ''' <summary>
    ''' Copied from the service items at construction. When True, Stability and Calibration both
    ''' return Success without touching the device.
    ''' </summary>
    Private m_bSkipCalibration As Boolean = False
    ''' <summary>
    ''' Path of an event log already downloaded by DownloadEventLog. While it is non-empty, a rerun
    ''' of that step reuses the file instead of downloading again. It is reset to empty after each
    ''' upload attempt, whether the upload worked or not.
    ''' </summary>
    Private m_sDownloadedLogPath As String = ""
    ''' <summary>
    ''' When False, RunService holds before each step until ExecuteSingleStep is set. The field is
    ''' stored As Object and converted to Boolean wherever it is read or assigned.
    ''' </summary>
    Private m_bAutoExecuteSteps As Object = True
    ''' <summary>
    ''' One-shot permission to run the next step while auto-execution is off. RunService clears it
    ''' once its wait loop ends, so each set releases a single step.
    ''' </summary>
    Private m_bExecuteSingleStep As Object = False
    ''' <summary>
    ''' Technician, client and tampering comments that DownloadEventLog copies into the cached event
    ''' log before rewriting and uploading it.
    ''' </summary>
    Private m_oTamperingInformation As PlusDataTransfer.cTamperingCommentsDR
    Private m_sOldSerialFromSwap As String = ""   'protect against this changing when the state of the service needs it to stay the same
    ''' <summary>
    ''' Abort request. The owner sets it through ExitServiceimmediately, Calibration sets it when
    ''' region rules put the unit into recall, and RunService sets it when the calibration-attempt
    ''' limit is exceeded. RunService and the reconnect prompt loops test it between actions.
    ''' </summary>
    Private m_bExitServiceimmediately As Boolean = False
    ''' <summary>
    ''' True from the start of RunService until it returns through one of the paths that reset it.
    ''' </summary>
    Private m_bServiceRunning As Boolean = False
    ''' <summary>
    ''' Handset-only mode from the constructor. It sets the device's HandsetOnlyState, selects the
    ''' single-serial path in CheckNewSerials and ReplaceDevice, and turns on the camera-version
    ''' rule in UploadOptions.
    ''' </summary>
    Private m_bIsHandsetOnly As Boolean = False
    ''' <summary>
    ''' Camera serial the appointment started with, captured once in the constructor.
    ''' ForceCameraSwap and CheckForBadCamera compare the connected camera against it, and later
    ''' changes to the service items' camera serial do not alter it.
    ''' </summary>
    Private m_sOldCameraSerial As String
    ''' <summary>
    ''' Recall results filled by ReplaceHandsetCheck and ReplaceRelayCheck. A check that is skipped
    ''' because the part is not connected, or whose web call fails, leaves the previous value, False
    ''' at first.
    ''' </summary>
    Private bHSRecall As Boolean = False
    Private bRelayRecall As Boolean = False
    ''' <summary>
    ''' Serials shown in the swap prompts and sent as the uninstalled serial in the swap install
    ''' changes. The recall checks store them, and ForceHandsetSwap overwrites the handset value
    ''' with the handset connected when it starts.
    ''' </summary>
    Private sHsOldSerial As String = ""
    Private sRelayOldSerial As String = ""
    Private replaceHandsetOrRelay As Boolean
    Private Const k_MAX_CALIBRATION_RETRIES As Integer = 3
    Private Const k_MIN_NUM_IMAGES As Integer = 10
#End Region

#Region "Friend Classes"
    ''' <summary>
    ''' Carries one localized text for the status, message box, failure and finish events.
    ''' </summary>
    Public Class ServiceStatusArgs
        Inherits EventArgs
        Public Property message As String
        Public Sub New(s As String)
            message = s
        End Sub
    End Class

    ''' <summary>
    ''' Progress payload: a percentage, the step name (empty for progress reported inside a step),
    ''' the step state, and whether the listener should advance its step counter.
    ''' </summary>
    Public Class ServiceProgressArgs
        Inherits EventArgs
        Public Property progress As Int16
        Public Property name As String
        Public Property result As eServiceStepResult
        Public Property incrementStep As Boolean

        ''' <summary>
        ''' bIncrementResult defaults to True. RunService passes False only when it reports a hard
        ''' step failure, just before it aborts the run.
        ''' </summary>
        Public Sub New(progress_in As Int16, name_in As String, result_in As eServiceStepResult, Optional bIncrementResult As Boolean = True)
            progress = progress_in
            name = name_in
            result = result_in
            incrementStep = bIncrementResult
        End Sub
    End Class
#End Region

#Region "New Properties & Events"

    Public Property ServiceIsRunning As Boolean
        Get
            Return m_bServiceRunning
        End Get
        Set(ByVal value As Boolean)
            m_bServiceRunning = value
        End Set
    End Property

    ''' <summary>
    ''' Read by RunService before each step, inside the manual-step wait and at the start of each
    ''' attempt, and by the reconnect loops in the step methods, so setting it stops the run at the
    ''' next of those checks.
    ''' </summary>
    Public Property ExitServiceimmediately() As Boolean
        Get
            Return m_bExitServiceimmediately
        End Get
        Set(value As Boolean)
            m_bExitServiceimmediately = value
        End Set
    End Property
    Public Property AutoExecuteSteps() As Boolean
        Get
            Return m_bAutoExecuteSteps
        End Get
        Set(value As Boolean)
            m_bAutoExecuteSteps = value
        End Set
    End Property
    ''' <summary>
    ''' Write-only. The owner sets it True to release the next step in manual mode, and RunService
    ''' sets it back to False itself.
    ''' </summary>
    Public WriteOnly Property ExecuteSingleStep() As Boolean
        Set(ByVal value As Boolean)
            m_bExecuteSingleStep = value
        End Set
    End Property

    Private Property HSRecall As Boolean
        Get
            Return bHSRecall
        End Get
        Set(value As Boolean)
            bHSRecall = value
        End Set
    End Property
    Private Property RelayRecall As Boolean
        Get
            Return bRelayRecall
        End Get
        Set(value As Boolean)
            bRelayRecall = value
        End Set
    End Property
    Private Property HSOldSerial As String
        Get
            Return sHsOldSerial
        End Get
        Set(value As String)
            sHsOldSerial = value
        End Set
    End Property
    Private Property RelayOldSerial As String
        Get
            Return sRelayOldSerial
        End Get
        Set(value As String)
            sRelayOldSerial = value
        End Set
    End Property
    ''' <summary>
    ''' Set True by each successful camera, relay or handset swap.
    ''' </summary>
    Private bUnitSwapped As Boolean = False
    ''' <summary>
    ''' Result of the last ForceHandsetSwap. SwapDevice reads it to decide whether to go on to the
    ''' relay swap when both parts are recalled.
    ''' </summary>
    Private ssrReturn As Boolean = False
    Public ReadOnly Property ServiceItems() As Device.QuickServiceArgs
        Get
            Return m_oServiceItems
        End Get
    End Property

    Public Property ParentForm() As Form
        Get
            Return m_oParentForm
        End Get

        Set(value As Form)
            m_oParentForm = value
        End Set
    End Property

    ''' <summary>
    ''' Each read calls the web service and rebuilds the list, so two reads can differ. The recall
    ''' lookups, the camera check and the region check, which writes a log entry, also run again on
    ''' every read. When WSRetry, called with 3 and 3000, reports failure, an empty list is
    ''' returned.
    ''' </summary>
    Public Overrides ReadOnly Property Steps() As System.Collections.Generic.List(Of ServiceStep)
        Get
            Dim rSteps As List(Of PlusDataTransfer.cQSServiceStepDR)

            If (PlusClientData.WSUtils.WSRetry(Sub()
                                                   rSteps = Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of PlusDataTransfer.cQSServiceStepDR))(m_oWebService.QS_GetStepsForService(m_oClientData.DataWebSession, m_oServiceTypeID, m_iJurisdictionID, m_oClientData.GetLocationIDCur))
                                               End Sub, 3, 3000) = False) Then
                Return New List(Of ServiceStep)
            End If

            ' Server step IDs with no case below are dropped, as are conditional steps whose
            ' hardware test fails at the moment of the read. The list keeps the server's order.
            Dim rServiceSteps As New List(Of ServiceStep)

            Dim bContainsSwapSteps As Boolean = False
            For Each oStep As cQSServiceStepDR In rSteps

                Select Case oStep.QSServiceStepID
                    Case PlusDomain.QSServiceStepID.FIRMWARE_UPDATE

                        ' Each QSServiceStep pairs a step method with its server record, which
                        ' RunService later reads for the step ID it writes to every log entry.
                        rServiceSteps.Add(New QSServiceStep(oStep.Name, AddressOf FirmwareUpdate, oStep))

                    Case PlusDomain.QSServiceStepID.DOWNLOAD_EVENTLOG
                        rServiceSteps.Add(New QSServiceStep(oStep.Name, AddressOf DownloadEventLog, oStep))

                    Case PlusDomain.QSServiceStepID.STABILITY_TEST
                        rServiceSteps.Add(New QSServiceStep(oStep.Name, AddressOf Stability, oStep))

                    Case PlusDomain.QSServiceStepID.CALIBRATION
                        rServiceSteps.Add(New QSServiceStep(oStep.Name, AddressOf Calibration, oStep))

                    Case PlusDomain.QSServiceStepID.UPLOAD_OPTIONS
                        rServiceSteps.Add(New QSServiceStep(oStep.Name, AddressOf UploadOptions, oStep))

                    Case PlusDomain.QSServiceStepID.CLIENT_IMAGE
                        ' The client image step is offered only when a camera is connected at the
                        ' moment Steps is read.
                        If (m_oDevice.CameraConnected) Then
                            rServiceSteps.Add(New QSServiceStep(oStep.Name, AddressOf ClientImage, oStep))
                        End If

                    Case PlusDomain.QSServiceStepID.CLOCK_SYNC
                        rServiceSteps.Add(New QSServiceStep(oStep.Name, AddressOf ClockSync, oStep))

                    Case PlusDomain.QSServiceStepID.SELF_TEST
                        rServiceSteps.Add(New QSServiceStep(oStep.Name, AddressOf SelfTest, oStep))

                    Case PlusDomain.QSServiceStepID.SET_SERVICE_DATE
                        rServiceSteps.Add(New QSServiceStep(oStep.Name, AddressOf SetServiceDate, oStep))

                    Case PlusDomain.QSServiceStepID.CLEAR_CLIENT_INFO
                        rServiceSteps.Add(New QSServiceStep(oStep.Name, AddressOf ClearClientInfo, oStep))

                    Case PlusDomain.QSServiceStepID.CLEAR_EVENTLOG
                        rServiceSteps.Add(New QSServiceStep(oStep.Name, AddressOf ClearEventLog, oStep))

                    Case PlusDomain.QSServiceStepID.EMPTY_DEVICE_CHECK
                        rServiceSteps.Add(New QSServiceStep(oStep.Name, AddressOf EmptyDeviceCheck, oStep))

                    Case PlusDomain.QSServiceStepID.STORE_CLIENT_INFO
                        rServiceSteps.Add(New QSServiceStep(oStep.Name, AddressOf StoreClientInfo, oStep))

                    Case PlusDomain.QSServiceStepID.WIRELESS_DATA_CHECK
                        ' AndAlso short-circuits, so ClientLocationIsAustralia, which logs a
                        ' message each time it is called, runs only after the camera,
                        ' wireless-support and IP-address checks have passed.
                        If (m_oDevice.CameraConnected AndAlso m_oDevice.SupportsWireless AndAlso m_oDevice.CameraHasIpAddress AndAlso ClientLocationIsAustralia() = False) Then
                            rServiceSteps.Add(New QSServiceStep(oStep.Name, AddressOf WirelessDataCheck, oStep))
                        End If

                    Case PlusDomain.QSServiceStepID.INSTALL_CHANGE
                        ' REPLACE_DEVICE only adds ReplaceDevice when INSTALL_CHANGE came earlier in the
                        ' server's list. The order of the returned steps therefore decides
                        ' whether a replace step exists.
                        bContainsSwapSteps = True
                        rServiceSteps.Add(New QSServiceStep(oStep.Name, AddressOf InstallChange, oStep))

                    Case PlusDomain.QSServiceStepID.REPLACE_DEVICE
                        ' Or does not short-circuit, so both recall lookups run on every read.
                        ' Because '=' binds tighter than Or, this is ReplaceHandsetCheck() Or
                        ' (ReplaceRelayCheck() = True). A recall on either part selects
                        ' SwapDevice. Otherwise ReplaceDevice is offered, and only after an
                        ' INSTALL_CHANGE entry.
                        If ReplaceHandsetCheck() Or ReplaceRelayCheck() = True Then
                            rServiceSteps.Add(New QSServiceStep(oStep.Name, AddressOf SwapDevice, oStep))

                        ElseIf bContainsSwapSteps = True Then
                            Me.replaceHandsetOrRelay = False 'protect against this being set to true if swap device fails
                            rServiceSteps.Add(New QSServiceStep(oStep.Name, AddressOf ReplaceDevice, oStep))

                        End If

                    Case PlusDomain.QSServiceStepID.INSTALLATION_CHECK
                        rServiceSteps.Add(New QSServiceStep(oStep.Name, AddressOf InstallationCheck, oStep))
                    Case PlusDomain.QSServiceStepID.FORCE_CAMERA_SWAP
                        ' CheckForBadCamera updates the bCameraBad field. When no camera is
                        ' connected it is not called, and the field keeps whatever an earlier read
                        ' left, which is False at first.
                        If (m_oDevice.CameraConnected = True) Then
                            CheckForBadCamera()
                        End If
                        If (bCameraBad = True) Then
                            rServiceSteps.Add(New QSServiceStep(oStep.Name, AddressOf ForceCameraSwap, oStep))
                        End If
                End Select
            Next

            Return rServiceSteps
        End Get
    End Property

    ''' <summary>
    ''' Header text used in status and message-box strings. Only six service types have their own
    ''' text; every other type falls back to "Service".
    ''' </summary>
    Public Overrides ReadOnly Property Name() As String
        Get
            Dim sHeaderText As String
            Select Case m_oServiceTypeID
                Case PlusDomain.QSServiceID.Install ' install
                    sHeaderText = "Install"

                Case PlusDomain.QSServiceID.FleetInstall
                    sHeaderText = "Fleet Install"

                Case PlusDomain.QSServiceID.Monitor ' monitor
                    sHeaderText = "Monitor"

                Case PlusDomain.QSServiceID.FleetMonitor
                    sHeaderText = "Fleet Monitor"

                Case PlusDomain.QSServiceID.FleetDeInstall
                    sHeaderText = "Fleet De-install"

                Case PlusDomain.QSServiceID.DeInstall
                    sHeaderText = "De-Install"

                Case Else
                    sHeaderText = "Service"

            End Select

            Return sHeaderText
        End Get
    End Property

    ''' <summary>
    ''' RunService raises these for UI status text, per-step progress (device progress is forwarded
    ''' through UpdateProgress too), a lost web endpoint (RestartService), and completion.
    ''' ServiceFailed also comes from ServiceFailureActions and from the empty-device and event-log
    ''' steps.
    ''' </summary>
    Public Event ServiceStatusMessage(sender As Object, e As ServiceStatusArgs)
    Public Event UpdateProgress(sender As Object, e As ServiceProgressArgs)
    Public Event MessageBox(sender As Object, e As ServiceStatusArgs)
    Public Event RestartService(sender As Object, e As EventArgs)
    Public Event ServiceFailed(sender As Object, e As ServiceStatusArgs)
    Public Event DeviceFailed(sender As Object, e As ServiceStatusArgs)
    Public Event ServiceFinishSuccess(sender As Object, e As ServiceStatusArgs)

#End Region

#Region "ServiceBase Implementation"
    ''' <summary>
    ''' Stores the appointment data in fields and prepares the device before any step runs.
    ''' serviceItems also supplies the skip-calibration flag, the calibration settings and the
    ''' starting camera serial.
    ''' </summary>
    Public Sub New(device As FC250, clientData As PlusClientData.IClientData, serviceItems As Device.QuickServiceArgs, serviceID As PlusDomain.QSServiceID,
                   webservice As PlusClientData.GalvoNia.ILSWebService, jurID As Integer, tamperingInformation As PlusDataTransfer.cTamperingCommentsDR,
                   bIsHandsetOnly As Boolean, Optional bCameraTypeCheck As Boolean = False)
        m_oDevice = device
        m_oClientData = clientData
        m_oServiceItems = serviceItems
        m_oWebService = webservice
        m_oServiceTypeID = serviceID
        m_ServiceType = serviceID
        m_iJurisdictionID = jurID
        m_bSkipCalibration = serviceItems.SkipCalibration
        calibrationProperties = serviceItems.CalibrationInfo
        m_oTamperingInformation = tamperingInformation
        m_bIsHandsetOnly = bIsHandsetOnly
        m_sOldCameraSerial = serviceItems.CameraSerial
        m_bCameraTypeCheck = bCameraTypeCheck

        'something below needs this to be set to false. If the device is in handset only mode and you don't set this. things break.
        If (m_bIsHandsetOnly) Then
            m_oDevice.HandsetOnlyState = True
        Else
            m_oDevice.HandsetOnlyState = False
        End If

        ' Only FleetInstallChange and FleetInstallSwap capture the handset connected now. After a
        ' hard step failure, RunService clears client info only if the handset connected at that
        ' point differs from this one.
        If m_oServiceTypeID = PlusDomain.QSServiceID.FleetInstallChange Or m_oServiceTypeID = PlusDomain.QSServiceID.FleetInstallSwap Then
            m_sOldSerialFromSwap = m_oDevice.HandsetSerialNumber
        End If


        ' For a unit not in handset-only mode, with handset firmware 11180 or newer and no camera
        ' attached, the device's last-known information is cleared. ForceHandsetSwap applies the
        ' same rule after fitting a new handset.
        If (m_oDevice.HandsetOnlyState = False) Then
            If (m_oDevice.HandsetFirmwareVersion >= 11180 AndAlso m_oDevice.CameraConnected = False) Then
                m_oDevice.ClearLastKnownInfo()
            End If
        End If

        'Hook up new events
        AddHandler m_oDevice.DeviceFailure, AddressOf m_oDevice_DeviceFailure
        ' Device failures and calibration results are sent to the server, and device progress is
        ' re-raised as this class's UpdateProgress.
        AddHandler m_oDevice.CalibrateResult, AddressOf m_oDevice_CalibrateResult
        AddHandler m_oDevice.UpdateProgress, AddressOf m_oDevice_UpdateProgress

        m_stabilityFailed = False
    End Sub

    ''' <summary>
    ''' Asks the server whether the connected handset is recalled and remembers its serial for the
    ''' swap prompts. When no handset is connected, or the retried call fails, the stored result
    ''' from before is returned unchanged.
    ''' </summary>
    Private Function ReplaceHandsetCheck() As Boolean
        If (m_oDevice.HandsetConnected) Then
            If m_oDevice.HandsetConnected = True Then

                PlusClientData.WSUtils.WSRetry(Sub()
                                                   bHSRecall = m_oWebService.QS_CheckForRecall(m_oClientData.DataWebSession, m_oClientData.GetJurisdictionID(), m_oDevice.HandsetSerialNumber)
                                                   HSOldSerial = m_oDevice.HandsetSerialNumber
                                               End Sub, 3, 3000)
            End If
        End If
        Return HSRecall
    End Function

    ''' <summary>
    ''' Relay counterpart of ReplaceHandsetCheck. It stores the recall result and serial only when a
    ''' relay is connected and the web call succeeds.
    ''' </summary>
    Private Function ReplaceRelayCheck() As Boolean
        If (m_oDevice.RelayConnected) Then
            PlusClientData.WSUtils.WSRetry(Sub()
                                               bRelayRecall = m_oWebService.QS_CheckForRecall(m_oClientData.DataWebSession, m_oClientData.GetJurisdictionID, m_oDevice.RelaySerialNumber)
                                               RelayOldSerial = m_oDevice.RelaySerialNumber
                                           End Sub, 3, 3000)
        End If

        Return RelayRecall
    End Function

    ''' <summary>
    ''' Writes an informational log entry with no result ID. UploadQSLog replaces the serial passed
    ''' in here with the service's handset serial.
    ''' </summary>
    Private Sub QSDebugLog(lClientID As Long, sDetails As String, sSerial As String, iApptID As Integer, Optional iServiceStepID As Integer = 0)
        Dim oLogItem As New PlusBusi.cQuickService.QuickServiceLogItem
        oLogItem.AppointmentID = iApptID
        oLogItem.ClientID = lClientID
        oLogItem.QSServiceStepID = iServiceStepID
        oLogItem.QSServiceStepResultDetails = sDetails
        oLogItem.QSServiceStepResultID = New Nullable(Of Integer)
        oLogItem.Serial = sSerial

        UploadQSLog(oLogItem)
    End Sub

    ''' <summary>
    ''' Runs the given steps in order. It returns SUCCESSFUL only after every step has completed and
    ''' the appointment has been marked kept. For each step it waits for manual release if
    ''' auto-execution is off, refreshes the device status, runs the step and acts on the result:
    ''' success, skip and fail-with-continue move on; a hard failure or a cancelled dialog ends the
    ''' run with COMMAND_FAILED.
    ''' </summary>
    Public Function RunService(ByRef oServiceSteps As List(Of ServiceStep), bSingleStep As Boolean) As Device.eDeviceReturnValue
        If m_oDevice.IsConnected = False Then
            ' Connects only when needed, with the same arguments the step methods use when they
            ' reconnect.
            m_oDevice.Connect("", "", False, True, True, False)
        End If

        m_bServiceRunning = True

        m_oDevice.PowerDownUnit()

        ' The start message appears only when the first step has no result yet, that is, when it
        ' has not run before in this list.
        If (oServiceSteps.Item(0).Result Is Nothing) Then
            RaiseEvent ServiceStatusMessage(Me, New ServiceStatusArgs(String.Format(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.qsServiceHasStarted), Name)))
        End If
        ' DoEvents lets queued UI messages be handled while this long loop runs, including a click
        ' that sets ExitServiceimmediately.
        System.Windows.Forms.Application.DoEvents()

        For Each oStepItem As QSServiceStep In oServiceSteps

            If (ExitServiceimmediately = True) Then
                m_bServiceRunning = False
                Return Device.eDeviceReturnValue.COMMAND_FAILED
            End If

            ' Manual mode: polls every 250 ms, pumping UI messages, until the owner sets
            ' ExecuteSingleStep or turns auto-execution back on. An exit request during this wait
            ' is logged against the waiting step before returning.
            While (Not m_bAutoExecuteSteps AndAlso m_bExecuteSingleStep = False)
                If (ExitServiceimmediately = True) Then
                    m_bServiceRunning = False
                    Dim oLogItem As New PlusBusi.cQuickService.QuickServiceLogItem
                    oLogItem.AppointmentID = m_oServiceItems.AppointmentID
                    oLogItem.ClientID = m_oServiceItems.ClientID
                    oLogItem.QSServiceStepID = oStepItem.QSServiceStepDR.QSServiceStepID
                    oLogItem.QSServiceStepResultDetails = "Quick Service closed with (x) while executing"
                    oLogItem.QSServiceStepResultID = 0
                    oLogItem.Serial = m_oServiceItems.HandsetSerial

                    UploadQSLog(oLogItem)

                    Return Device.eDeviceReturnValue.COMMAND_FAILED
                End If

                Threading.Thread.Sleep(250)

                System.Windows.Forms.Application.DoEvents()
            End While
            ' Consumed here, so the next step waits again unless the owner sets it once more.
            m_bExecuteSingleStep = False

            'Step is about to run
            m_oDevice.DeviceStatusMessage(String.Format(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.executingStep), Name, oStepItem.Name), False)
            RaiseEvent UpdateProgress(Me, New ServiceProgressArgs(0, oStepItem.Name, eServiceStepResult.InProcess))

            ' bShouldRestart and bStepComplete drive the retry loop: the step runs again while it
            ' is not complete and a restart is still allowed. Each Retry choice below uses
            ' Continue While with both flags unchanged.
            Dim bShouldRestart As Boolean = True
            Dim bStepComplete As Boolean = False
            While bStepComplete = False AndAlso bShouldRestart <> False
                Try

                    If m_bExitServiceimmediately Then
                        Return Device.eDeviceReturnValue.COMMAND_FAILED
                    End If

                    ' Each attempt, retries included, logs its own "Started" entry.
                    Dim sLogMessage As New PlusBusi.cQuickService.QuickServiceLogItem
                    sLogMessage.AppointmentID = m_oServiceItems.AppointmentID
                    sLogMessage.ClientID = m_oServiceItems.ClientID
                    sLogMessage.QSServiceStepID = oStepItem.QSServiceStepDR.QSServiceStepID

                    sLogMessage.QSServiceStepResultDetails = "Quick Service " & oStepItem.Name & " - Started"
                    sLogMessage.QSServiceStepResultID = New Nullable(Of Integer)
                    sLogMessage.Serial = m_oServiceItems.HandsetSerial

                    UploadQSLog(sLogMessage)

                    Dim oStepResult As ServiceStepResult

                    ' Refreshes the status with the expected relay and camera serials before the
                    ' step runs. If the refresh fails, Retry loops back without running the step,
                    ' and Cancel ends the whole run.
                    If (m_oDevice.RefreshStatusPacket(m_oServiceItems.RelaySerial, m_oServiceItems.CameraSerial) = True) Then
                        oStepItem.Run()
                        oStepResult = oStepItem.Result
                    Else
                        If (System.Windows.Forms.MessageBox.Show(ParentForm, String.Format(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.checkCradleConnectionStep), oStepItem.Name), m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.problemIdentified), System.Windows.Forms.MessageBoxButtons.RetryCancel) = DialogResult.Retry) Then
                            'Retry
                            bShouldRestart = True
                            Continue While
                        End If
                        RaiseEvent MessageBox(Me, New ServiceStatusArgs(String.Format(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.qsfailedCradleConnection), Name)))
                        serviceSuccess = False

                        m_bServiceRunning = False
                        Return Device.eDeviceReturnValue.COMMAND_FAILED
                    End If

                    ' A result equal to False is a hard failure. It is logged, and every branch
                    ' below it returns COMMAND_FAILED, so the run never continues past a hard
                    ' failure.
                    If oStepResult.Result = False Then
                        serviceSuccess = False
                        bStepComplete = False

                        RaiseEvent UpdateProgress(Me, New ServiceProgressArgs(0, oStepItem.Name, eServiceStepResult.Fail, False))

                        sLogMessage = New PlusBusi.cQuickService.QuickServiceLogItem
                        sLogMessage.AppointmentID = m_oServiceItems.AppointmentID
                        sLogMessage.ClientID = m_oServiceItems.ClientID
                        sLogMessage.QSServiceStepID = oStepItem.QSServiceStepDR.QSServiceStepID

                        sLogMessage.QSServiceStepResultDetails = "Quick Service " & oStepItem.Name & " - Failed - " & oStepResult.Result.ToString

                        sLogMessage.QSServiceStepResultID = 0
                        sLogMessage.Serial = m_oDevice.HandsetSerialNumber

                        UploadQSLog(sLogMessage)

                        m_oDevice.DeviceStatusMessage(String.Format(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.stepFailed), Name, oStepItem.Name), False)

                        ' The two calibration steps are the ones where the calibration-attempt limit
                        ' applies. The limit flag is read from the FC250 type itself, not from
                        ' this device instance.
                        If (oStepItem.QSServiceStepDR.QSServiceStepID = PlusDomain.QSServiceStepID.CALIBRATION OrElse oStepItem.QSServiceStepDR.QSServiceStepID = PlusDomain.QSServiceStepID.CALIBRATION_CONFIRMATION) Then
                            ' Setting m_bExitServiceimmediately here sends control into the abort
                            ' branch just below, with its own log entry.
                            If FC250.m_bMaxCalibrationTriesExceeded Then
                                RaiseEvent ServiceStatusMessage(Me, New ServiceStatusArgs(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.quickServiceExceedCalAttempts)))
                                System.Windows.Forms.MessageBox.Show(ParentForm, String.Format(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.quickServiceAbortingDueToExitImmediate), Name))

                                sLogMessage = New PlusBusi.cQuickService.QuickServiceLogItem
                                sLogMessage.AppointmentID = m_oServiceItems.AppointmentID
                                sLogMessage.ClientID = m_oServiceItems.ClientID
                                sLogMessage.QSServiceStepID = oStepItem.QSServiceStepDR.QSServiceStepID

                                sLogMessage.QSServiceStepResultDetails = "Quick Service aborting step due to fail / exit immediately."

                                sLogMessage.QSServiceStepResultID = 0
                                sLogMessage.Serial = m_oServiceItems.HandsetSerial

                                UploadQSLog(sLogMessage)

                                m_bExitServiceimmediately = True
                                bShouldRestart = False
                                serviceSuccess = False
                            End If
                        End If

                        ' Reached on any hard failure once an abort has been requested, whether by
                        ' the owner, by Calibration's recall, or by the limit check above.
                        If (m_bExitServiceimmediately) Then
                            'As a result of the step aborting... exit the service dialog.
                            bShouldRestart = False
                            serviceSuccess = False

                            m_bServiceRunning = False

                            sLogMessage = New PlusBusi.cQuickService.QuickServiceLogItem
                            sLogMessage.AppointmentID = m_oServiceItems.AppointmentID
                            sLogMessage.ClientID = m_oServiceItems.ClientID
                            sLogMessage.QSServiceStepID = oStepItem.QSServiceStepDR.QSServiceStepID

                            sLogMessage.QSServiceStepResultDetails = "Quick Service aborting step due to fail / exit immediately."

                            sLogMessage.QSServiceStepResultID = 0
                            sLogMessage.Serial = m_oServiceItems.HandsetSerial

                            UploadQSLog(sLogMessage)

                            Return Device.eDeviceReturnValue.COMMAND_FAILED
                        End If

                        ' Ordinary hard failure: the user is told the service failed, then
                        ' install-related device data is cleaned up.
                        RaiseEvent MessageBox(Me, New ServiceStatusArgs(String.Format(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.qsfailed), Name)))
                        serviceSuccess = False

                        m_bServiceRunning = False

                        'if an unregistered device we need to clear it
                        If (m_oServiceTypeID = PlusDomain.QSServiceID.FleetInstall Or m_oServiceTypeID = PlusDomain.QSServiceID.Install) Then
                            ' ClearClientInfo is the same method the step uses, so it first runs
                            ' the reconnect prompt loop if the original devices are not connected.
                            Me.ClearClientInfo()
                        End If

                        ' For a fleet install change or swap, client info is cleared only when the
                        ' handset connected now is not the one captured in the constructor, so the
                        ' original handset keeps its data.
                        If (m_oServiceTypeID = PlusDomain.QSServiceID.FleetInstallChange Or m_oServiceTypeID = PlusDomain.QSServiceID.FleetInstallSwap) Then
                            If (m_oDevice.HandsetSerialNumber <> m_sOldSerialFromSwap) Then
                                ClearClientInfo()
                            End If
                        End If

                        Return Device.eDeviceReturnValue.COMMAND_FAILED
                    End If

                    'Show failed step
                    If (oStepResult.Result = eServiceStepResult.FailWithContinue) Then
                        ' FailWithContinue counts as complete, so the run moves on. The step's own
                        ' result value is logged as the result ID.
                        bStepComplete = True

                        RaiseEvent UpdateProgress(Me, New ServiceProgressArgs(0, oStepItem.Name, eServiceStepResult.FailWithContinue))

                        m_oDevice.DeviceStatusMessage(String.Format(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.step_continue), Name, oStepItem.Name), False)

                        sLogMessage = New PlusBusi.cQuickService.QuickServiceLogItem
                        sLogMessage.AppointmentID = m_oServiceItems.AppointmentID
                        sLogMessage.ClientID = m_oServiceItems.ClientID
                        sLogMessage.QSServiceStepID = oStepItem.QSServiceStepDR.QSServiceStepID

                        sLogMessage.QSServiceStepResultDetails = "Quick Service " & oStepItem.Name & " - fail with continue - " & oStepResult.Result.ToString

                        sLogMessage.QSServiceStepResultID = oStepItem.Result.Result
                        sLogMessage.Serial = m_oDevice.HandsetSerialNumber

                        UploadQSLog(sLogMessage)

                    ElseIf oStepResult.Result = eServiceStepResult.Skip Then
                        ' A skipped step is also complete. Calibration returns Skip when no
                        ' calibration is needed.
                        bStepComplete = True

                        RaiseEvent UpdateProgress(Me, New ServiceProgressArgs(0, oStepItem.Name, eServiceStepResult.Skip))

                        m_oDevice.DeviceStatusMessage(String.Format(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.skippingStep), Name, oStepItem.Name), False)

                        sLogMessage = New PlusBusi.cQuickService.QuickServiceLogItem
                        sLogMessage.AppointmentID = m_oServiceItems.AppointmentID
                        sLogMessage.ClientID = m_oServiceItems.ClientID
                        sLogMessage.QSServiceStepID = oStepItem.QSServiceStepDR.QSServiceStepID

                        sLogMessage.QSServiceStepResultDetails = "Quick Service " & oStepItem.Name & " - Skipped - " & oStepResult.Result.ToString

                        sLogMessage.QSServiceStepResultID = oStepItem.Result.Result
                        sLogMessage.Serial = m_oDevice.HandsetSerialNumber

                        UploadQSLog(sLogMessage)

                    ElseIf oStepResult.Result = eServiceStepResult.Success Then
                        ' Success reports 100 percent for the step; the other outcomes report 0.
                        bStepComplete = True

                        RaiseEvent UpdateProgress(Me, New ServiceProgressArgs(100, oStepItem.Name, eServiceStepResult.Success))

                        m_oDevice.DeviceStatusMessage(String.Format(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.stepSuccess), Name, oStepItem.Name), False)

                        sLogMessage = New PlusBusi.cQuickService.QuickServiceLogItem
                        sLogMessage.AppointmentID = m_oServiceItems.AppointmentID
                        sLogMessage.ClientID = m_oServiceItems.ClientID
                        sLogMessage.QSServiceStepID = oStepItem.QSServiceStepDR.QSServiceStepID

                        sLogMessage.QSServiceStepResultDetails = "Quick Service " & oStepItem.Name & " - Complete - " & oStepResult.Result.ToString

                        sLogMessage.QSServiceStepResultID = oStepItem.Result.Result
                        sLogMessage.Serial = m_oDevice.HandsetSerialNumber

                        UploadQSLog(sLogMessage)
                    End If

                    ' Any result that is none of False, FailWithContinue, Skip or Success leaves
                    ' bStepComplete False. Exit For then ends the step loop, and control goes on
                    ' to mark the appointment kept.
                    If (bStepComplete = False) Then
                        Exit For
                    End If

                Catch ex As ServiceModel.EndpointNotFoundException
                    'Reconnect and exit quickservice without uploading data.
                    RaiseEvent RestartService(Me, New EventArgs())
                Catch ex As Exception
                    ' An EndpointNotFoundException, caught above, only raises RestartService;
                    ' because neither loop flag changed, the same step then runs again. Any other
                    ' exception is logged here with its message and stack trace.
                    Dim oStepResult As Object = New ServiceStepResult(False, New List(Of String) From {ex.ToString})

                    Dim oLogMessage = New PlusBusi.cQuickService.QuickServiceLogItem
                    oLogMessage.AppointmentID = m_oServiceItems.AppointmentID
                    oLogMessage.ClientID = m_oServiceItems.ClientID
                    oLogMessage.QSServiceStepID = oStepItem.QSServiceStepDR.QSServiceStepID

                    oLogMessage.QSServiceStepResultDetails = "Quick Service " & oStepItem.Name & " - Failed - " & oStepResult.Result.ToString
                    oLogMessage.QSServiceStepResultDetails += ex.Message & " - " & ex.StackTrace

                    oLogMessage.QSServiceStepResultID = 0
                    oLogMessage.Serial = m_oDevice.HandsetSerialNumber

                    UploadQSLog(oLogMessage)

                    m_oDevice.DeviceStatusMessage(String.Format(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.stepFailed), Name, oStepItem.Name), False)

                    ' An abort requested during the step takes precedence over the retry dialog.
                    If (m_bExitServiceimmediately = True) Then
                        bShouldRestart = False
                        serviceSuccess = False

                        m_bServiceRunning = False

                        Dim oLogItem As New PlusBusi.cQuickService.QuickServiceLogItem
                        oLogItem.AppointmentID = m_oServiceItems.AppointmentID
                        oLogItem.ClientID = m_oServiceItems.ClientID
                        oLogItem.QSServiceStepID = oStepItem.QSServiceStepDR.QSServiceStepID
                        oLogItem.QSServiceStepResultDetails = "Quick Service aborting step due to fail / exit immediately."
                        oLogItem.QSServiceStepResultID = 0
                        oLogItem.Serial = m_oServiceItems.HandsetSerial

                        UploadQSLog(oLogItem)

                        Return Device.eDeviceReturnValue.COMMAND_FAILED
                    End If

                    ' Retry logs a "User restarted" entry and runs the step again. Cancel raises
                    ' ServiceFailed through ServiceFailureActions and powers the device down
                    ' before returning.
                    If (System.Windows.Forms.MessageBox.Show(ParentForm, String.Format(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.botchedStep), oStepItem.Name), m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.problemIdentified), System.Windows.Forms.MessageBoxButtons.RetryCancel) = DialogResult.Retry) Then
                        'Retry
                        Dim oLogItem As New PlusBusi.cQuickService.QuickServiceLogItem
                        oLogItem.AppointmentID = m_oServiceItems.AppointmentID
                        oLogItem.ClientID = m_oServiceItems.ClientID
                        oLogItem.QSServiceStepID = oStepItem.QSServiceStepDR.QSServiceStepID
                        oLogItem.QSServiceStepResultDetails = "User restarted: " & oStepItem.Name
                        oLogItem.QSServiceStepResultID = 0
                        oLogItem.Serial = m_oDevice.HandsetSerialNumber
                        UploadQSLog(oLogItem)

                        bShouldRestart = True
                        Continue While
                    Else
                        ServiceFailureActions()
                        Me.m_oDevice.PowerDown()

                        Return Device.eDeviceReturnValue.COMMAND_FAILED
                    End If
                End Try
            End While
        Next

        ' All steps are done, and the appointment types for this vehicle are now marked kept.
        RaiseEvent ServiceStatusMessage(Me, New ServiceStatusArgs(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.qsMarkingAppointments)))

        Dim rApptTypes As New List(Of Integer)

        ' ServiceID here is the appointment's service ID from the service items, not the
        ' quick-service type. A FleetInstall also marks Reinstall appointments, and the service ID
        ' itself is always sent as an appointment type.
        If m_oServiceItems.ServiceID = PlusDomain.ServiceID.FleetInstall Then
            rApptTypes.Add(PlusDomain.ApptTypeID.Reinstall)
        End If
        rApptTypes.Add(m_oServiceItems.ServiceID)

        ' If the call still fails after retries, the run fails even though every device step
        ' succeeded. The device stays connected, because the disconnect below happens only on
        ' success.
        If (PlusClientData.WSUtils.WSRetry(Sub()
                                               m_oWebService.MarkAppointmentsKeptForDate2(m_oClientData.DataWebSession,
                                                                                          m_oServiceItems.JurisdictionID,
                                                                                          "vehicle",
                                                                                          m_oServiceItems.VehicleID,
                                                                                          rApptTypes,
                                                                                          m_oServiceItems.AppointmentID)
                                           End Sub, 3, 3000) = False) Then

            Dim oLogMessage = New PlusBusi.cQuickService.QuickServiceLogItem
            oLogMessage.AppointmentID = m_oServiceItems.AppointmentID
            oLogMessage.ClientID = m_oServiceItems.ClientID
            oLogMessage.QSServiceStepID = Nothing
            oLogMessage.QSServiceStepResultDetails = "Quick Service - failed to mark appointments kept"
            oLogMessage.QSServiceStepResultID = Nothing
            oLogMessage.Serial = m_oServiceItems.HandsetSerial

            UploadQSLog(oLogMessage)

            Return Device.eDeviceReturnValue.COMMAND_FAILED
        Else
            RaiseEvent MessageBox(Me, New ServiceStatusArgs(String.Format(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.qscomplete), Name)))
            serviceSuccess = True

            RaiseEvent ServiceFinishSuccess(Me, New ServiceStatusArgs(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.successfully_completed)))

            m_bServiceRunning = False

            Me.m_oDevice.Disconnect()

            Return Device.eDeviceReturnValue.SUCCESSFUL
        End If
    End Function
    ''' <summary>
    ''' Records each failure the device reports, with the current time and location. Message and
    ''' detail are joined with " - " when detail is present, so "X" and "Y" give "X - Y". If the
    ''' server call throws, the same text goes to the local log instead.
    ''' </summary>
    Private Sub m_oDevice_DeviceFailure(sender As Object, e As Device.DeviceFailureArgs)
        Try
            Dim oDeviceFailure As New PlusBusi.cDeviceFailureDR

            oDeviceFailure.DeviceFailureDT = DateTime.Now

            'Note the next line of code is dependent on the Vehicle being downloaded to the device
            oDeviceFailure.AppointmentID = 0
            oDeviceFailure.LocationID = m_oClientData.GetLocationIDCur

            Dim combineMessage As String = e.message
            If Not String.IsNullOrEmpty(e.detail) Then
                combineMessage &= " - " & e.detail
            End If
            oDeviceFailure.Message = combineMessage
            oDeviceFailure.SerialNumber = e.FailedDeviceSerial

            m_oClientData.LSWebService.RecordDeviceFailure(m_oClientData.DataWebSession, m_oClientData.GetJurisdictionID, oDeviceFailure, m_oClientData.LoginDR.WebUserID)
        Catch ex As Exception

            Dim combineMessage As String = e.message
            If Not String.IsNullOrEmpty(e.detail) Then
                combineMessage &= " - " & e.detail
            End If

            m_oClientData.WriteLLF("Failed to record the device failure due to the user being offline. - " + combineMessage)
        End Try

    End Sub
    ''' <summary>
    ''' Uploads every calibration reading the device reports, pass or fail. The result and solution
    ''' values are multiplied by 1000, so a reading of 0.082 is sent as 82. An upload failure is
    ''' only written to the local log and does not affect the step.
    ''' </summary>
    Private Sub m_oDevice_CalibrateResult(sender As Object, e As Device.CalibrateResultArgs)

        Dim oCalibration As New PlusDataTransfer.cCalibrationDR

        Try
            oCalibration.VehicleID = m_oDevice.VehicleID
            oCalibration.LocationID = m_oClientData.SettingsGeneral.LocationID
            oCalibration.CalibrationTypeID = e.iTestType 'this needs to be set to zero when not in calibration
            oCalibration.Base = m_oDevice.Baseline
            oCalibration.Rise = m_oDevice.Rise
            oCalibration.Result = e.dBrValue * 1000 'must be in milli BR for the web service
            oCalibration.Serial = m_oDevice.HandsetSerialNumber
            oCalibration.CalibrationDT = DateTime.Now
            oCalibration.SolutionValue = e.dSolutionValue * 1000
            oCalibration.Temperature = e.dTestTemp
            oCalibration.GainFC = e.GainFC
            oCalibration.IsPass = e.IsPass
            oCalibration.SolutionID = m_oClientData.SettingsGeneral.SolutionID

            m_oClientData.LSWebService.RecordCalibration(m_oClientData.DataWebSession, m_oClientData.GetJurisdictionID(), oCalibration, m_oClientData.LoginDR.WebUserID)
        Catch ex As Exception
            m_oClientData.WriteLLF("Failed to record the calibration result.")
            m_oClientData.WriteLLF(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Forwards device progress with an empty step name and the InProcess state.
    ''' </summary>
    Public Sub m_oDevice_UpdateProgress(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs)
        RaiseEvent UpdateProgress(Me, New ServiceProgressArgs(e.ProgressPercentage, "", eServiceStepResult.InProcess))
    End Sub

    ''' <summary>
    ''' Overridable hook run when the user cancels after a step threw. The base version only raises
    ''' ServiceFailed.
    ''' </summary>
    Protected Overridable Sub ServiceFailureActions()
        RaiseEvent ServiceFailed(Me, New ServiceStatusArgs(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.qsFailReturnToAppointments) & vbNewLine))
    End Sub

    ''' <summary>
    ''' Stamps the item with the jurisdiction, the service's handset serial (replacing any Serial
    ''' the caller set), the web user and the current time, then sends it as JSON. Any exception is
    ''' swallowed, so a logging failure never fails the service. The function always returns
    ''' Nothing.
    ''' </summary>
    Public Function UploadQSLog(ByVal logItem As PlusBusi.cQuickService.QuickServiceLogItem)
        logItem.JurisdictionID = m_oServiceItems.JurisdictionID
        logItem.Serial = m_oServiceItems.HandsetSerial
        logItem.AddBy = m_oServiceItems.WebUserID
        logItem.AddDT = System.DateTime.Now

        Try 'if this fail i don't want the qs failing.
            m_oWebService.QS_LogMessage(m_oClientData.DataWebSession, Newtonsoft.Json.JsonConvert.SerializeObject(logItem))

        Catch ex As Exception
            Dim sTest As String = ex.Message
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Works in two phases: upload the log file over SFTP using connection settings from the
    ''' application config, then move the local file into the archive2 folder. A failure in either
    ''' phase is logged and returns False. True means the upload succeeded and the archive phase ran
    ''' without an exception.
    ''' </summary>
    Private Function UploadEventLogToServer(sEventLogPath As String, oServiceStepID As PlusDomain.QSServiceStepID) As Boolean
        Dim sFTPUserName As String = System.Configuration.ConfigurationManager.AppSettings("QS_SFTPUser")
        ' The password setting is stored encrypted and decrypted with cCrypt before use.
        Dim sFTPPassword As String = PlusCommon.cCrypt.Decrypt(System.Configuration.ConfigurationManager.AppSettings("QS_SFTPPassword"))
        Dim sFTPPort As String = System.Configuration.ConfigurationManager.AppSettings("QS_SFTPPort")
        Dim sFTPServer As String = System.Configuration.ConfigurationManager.AppSettings("QS_SFTPAddress")

        ' The port setting is converted with CInt before the Try block, so a conversion error is
        ' not caught here and reaches the calling step.
        Dim sftp As Renci.SshNet.SftpClient = New Renci.SshNet.SftpClient(sFTPServer, CInt(sFTPPort), sFTPUserName, sFTPPassword)

        Try
            sftp.Connect()
            If (sftp.IsConnected = False) Then
                Return False
            End If
            ' The remote file name is the local file's name without its folder. FileMode.Open
            ' needs the file to exist; a missing file is handled by the Catch below.
            Using fsStreamFromFile As System.IO.FileStream = New IO.FileStream(sEventLogPath, System.IO.FileMode.Open)
                sftp.BufferSize = 4096 'Set this value to optimize the upload
                sftp.UploadFile(fsStreamFromFile, System.IO.Path.GetFileName(sEventLogPath))
            End Using


            sftp.Disconnect()
            sftp.Dispose()
            Dim md5 As String = GetFileHash(sEventLogPath)

        Catch ex As Exception
            Dim sLogMessage = New PlusBusi.cQuickService.QuickServiceLogItem
            sLogMessage.AppointmentID = m_oServiceItems.AppointmentID
            sLogMessage.ClientID = m_oServiceItems.ClientID
            sLogMessage.QSServiceStepID = oServiceStepID
            sLogMessage.QSServiceStepResultDetails = "There was an error trying to upload the eventlog to the server for processing."
            sLogMessage.QSServiceStepResultID = Nothing
            sLogMessage.Serial = m_oServiceItems.HandsetSerial
            UploadQSLog(sLogMessage)
            Return False
        End Try

        Try
            ' The archive file name comes from the device's event log cache, not from
            ' sEventLogPath.
            Dim sArchiveLogPath As String = IO.Path.Combine(New PlusBusi.cManifestDir(m_oClientData.GetJurInfo, m_oClientData.GetOfflineDir).GetManifestItemPath("archive2\\"), m_oDevice.m_oEventLogCache.FileName)

            If (IO.Directory.Exists(IO.Path.GetDirectoryName(sArchiveLogPath)) = False) Then
                IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(sArchiveLogPath))
            End If
            If (IO.File.Exists(sEventLogPath)) Then
                ' An existing archive file with the same name is not overwritten. bLogMoved only
                ' tests that the archive path exists, so an earlier archive file with that name
                ' also reports as saved.
                If Not IO.File.Exists(sArchiveLogPath) Then
                    IO.File.Move(sEventLogPath, sArchiveLogPath)
                End If
            End If


            Dim bLogMoved As Boolean = IO.File.Exists(sArchiveLogPath)
            Dim sLogMessage = New PlusBusi.cQuickService.QuickServiceLogItem
            sLogMessage.AppointmentID = m_oServiceItems.AppointmentID
            sLogMessage.ClientID = m_oServiceItems.ClientID
            sLogMessage.QSServiceStepID = oServiceStepID
            sLogMessage.QSServiceStepResultDetails = If(bLogMoved, "The eventlog was saved to the archive successfully", "The eventlog did not successfully save to the archive")
            sLogMessage.QSServiceStepResultID = Nothing
            sLogMessage.Serial = m_oServiceItems.HandsetSerial
            UploadQSLog(sLogMessage)
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ParentForm, m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.failed_to_save_))

            Dim oLogMessage = New PlusBusi.cQuickService.QuickServiceLogItem
            oLogMessage.AppointmentID = m_oServiceItems.AppointmentID
            oLogMessage.ClientID = m_oServiceItems.ClientID
            oLogMessage.QSServiceStepID = oServiceStepID

            oLogMessage.QSServiceStepResultDetails = "There was an error trying to save the eventlog to the archive"
            oLogMessage.QSServiceStepResultID = Nothing
            oLogMessage.Serial = m_oServiceItems.HandsetSerial

            UploadQSLog(oLogMessage)

            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Calibrates only when needed. After the reconnect loop it returns Success at once when
    ''' calibration is skipped, Skip when stability passed and nothing forces calibration, and
    ''' otherwise runs calibrations through Utils.Retry. A passing calibration still fails the step
    ''' if the server online check afterward fails.
    ''' </summary>
    Public Function Calibration() As ServiceStepResult
        Try
            Dim iRetries As Object = 0

            ' Reconnect loop shared by the step methods: while the connected serials do not match
            ' the appointment's, it disconnects, asks the technician to place the listed devices,
            ' reconnects and refreshes. iRetries takes the values 0, 1, 2 and 3 inside the loop,
            ' so the prompt can appear four times before the check below gives up.
            While Not CheckForOriginalDevices() AndAlso iRetries <= 3 AndAlso Not m_bExitServiceimmediately
                m_oDevice.Disconnect()
                MsgBox(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.placeHandset1s2sAndCamera3sDeviceListed1) & m_oServiceItems.HandsetSerial & m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.placeHandset1s2sAndCamera3sDeviceListed2) & m_oServiceItems.RelaySerial & m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.placeHandset1s2sAndCamera3sDeviceListed3) & m_oServiceItems.CameraSerial & ".", MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.wrongDevice))
                If (m_bExitServiceimmediately) Then
                    Exit Function
                End If
                m_oDevice.Connect("", "", False, True, True, False)
                m_oDevice.RefreshStatusPacket(m_oServiceItems.RelaySerial, m_oServiceItems.CameraSerial)
                iRetries += 1
            End While

            If Not CheckForOriginalDevices() Then
                Return New ServiceStepResult(False, Nothing)
            End If

            Dim iCalAttemts As Integer = 0

            ' Skip-calibration comes first, so it wins even when ForceCalibration is set.
            If (m_bSkipCalibration = True) Then
                Return New ServiceStepResult(eServiceStepResult.Success, Nothing)
            End If

            ' Example: stability passed (m_stabilityFailed is False) and firmware did not change
            ' (ForceCalibration is False), so the step is skipped. If FirmwareUpdate changed a
            ' version, ForceCalibration is True and calibration runs.
            If (m_stabilityFailed = False AndAlso m_oServiceItems.ForceCalibration = False) Then
                Return New ServiceStepResult(eServiceStepResult.Skip, Nothing)
            End If

            'Try to calibrate three times.
            Dim bCalResult As Boolean = Utils.Retry(Function(attemptsleft)
                                                        ' Each attempt first honours an abort and re-checks
                                                        ' the connected serials. It then calls Calibrate
                                                        ' with the appointment's calibration settings, and
                                                        ' only PASS_ALL counts as a pass.
                                                        If (Me.m_bExitServiceimmediately) Then
                                                            Exit Function
                                                        End If

                                                        If Not CheckForOriginalDevices() Then
                                                            RaiseEvent ServiceStatusMessage(Me, New ServiceStatusArgs(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.calServiceOnWrongDevice)))
                                                            Return False
                                                        End If

                                                        Dim eCalResult As Device.eCalibrationResult

                                                        eCalResult = m_oDevice.Calibrate(m_oServiceItems.CalibrationInfo)

                                                        If (eCalResult <> Device.eCalibrationResult.PASS_ALL) Then
                                                            'Calibration failed
                                                            If (attemptsleft > 0) Then
                                                                iCalAttemts = iCalAttemts + 1
                                                                ' Region rule for allowed calibration failures,
                                                                ' where -1 or a missing rule means no limit. Example
                                                                ' with a rule value of 2: the first counted failure
                                                                ' makes iCalAttemts 1 and asks for a device reset;
                                                                ' the second makes it 2, which meets the limit, so
                                                                ' the unit is put into recall, shows the recall
                                                                ' message, and the abort flag stops the service.
                                                                Dim oCalRetries As Object = m_oDevice.GetRuleFromID(PlusDomain.eRegionRuleID.NAL250V1CalFailRetries)
                                                                If Not oCalRetries Is Nothing Then
                                                                    If CDbl(oCalRetries.Value) <> -1 AndAlso iCalAttemts >= CDbl(oCalRetries.Value) Then
                                                                        Dim oLogMessage = New PlusBusi.cQuickService.QuickServiceLogItem
                                                                        oLogMessage.AppointmentID = m_oServiceItems.AppointmentID
                                                                        oLogMessage.ClientID = m_oServiceItems.ClientID
                                                                        oLogMessage.QSServiceStepID = PlusDomain.QSServiceStepID.Calibration
                                                                        oLogMessage.QSServiceStepResultDetails = "Putting unit into recall as a result from too many calibration failures per the region rules."
                                                                        oLogMessage.QSServiceStepResultID = 0
                                                                        oLogMessage.Serial = m_oDevice.HandsetSerialNumber
                                                                        UploadQSLog(oLogMessage)
                                                                        m_oDevice.SetDeviceToRecall()
                                                                        m_oDevice.SetDeviceFailureMessage(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.qsDeviceToBeRecalledToFailCalibration))
                                                                        m_bExitServiceimmediately = True
                                                                        Return False
                                                                    End If
                                                                End If

                                                                RaiseEvent ServiceStatusMessage(Me, New ServiceStatusArgs(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.calibrationFailResetDevice) & ", " & m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.pleaseReconnectDevice)))
                                                            End If
                                                            ' Every failed attempt powers the device down, and
                                                            ' the status message raised just above asks the
                                                            ' technician to reconnect.
                                                            m_oDevice.PowerDown()
                                                            Return False
                                                        End If

                                                        Return True
                                                    End Function, 3, 0)


            ' Online check after the attempts. If it fails, the result cannot be confirmed live,
            ' so the step fails whatever bCalResult holds.
            If (Not PlusClientData.WSUtils.WSRetry(Sub()
                                                       m_oClientData.LSWebService.OnlineCheck()
                                                   End Sub, 3, 3000)) Then

                m_oDevice.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.waitingconfirmationlivecalibration), False)

                Return New ServiceStepResult(eServiceStepResult.Fail, Nothing)
            End If

            Return New ServiceStepResult(bCalResult, Nothing)
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ParentForm, m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.calService) + ex.Message)
            Return New ServiceStepResult(False, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Wipes client info from the device after confirming the original devices are connected.
    ''' RunService also calls it directly to undo an install whose step failed.
    ''' </summary>
    Public Function ClearClientInfo() As ServiceStepResult
        Dim iRetries As Object = 0

        While Not CheckForOriginalDevices() AndAlso iRetries <= 3 AndAlso Not m_bExitServiceimmediately
            m_oDevice.Disconnect()
            MsgBox(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.placeHandset1s2sAndCamera3sDeviceListed1) & m_oServiceItems.HandsetSerial & m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.placeHandset1s2sAndCamera3sDeviceListed2) & m_oServiceItems.RelaySerial & m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.placeHandset1s2sAndCamera3sDeviceListed3) & m_oServiceItems.CameraSerial & ".", MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.wrongDevice))
            If (m_bExitServiceimmediately) Then
                Exit Function
            End If
            m_oDevice.Connect("", "", False, True, True, False)
            m_oDevice.RefreshStatusPacket(m_oServiceItems.RelaySerial, m_oServiceItems.CameraSerial)
            iRetries += 1
        End While

        If Not CheckForOriginalDevices() Then
            Return New ServiceStepResult(False, Nothing)
        ElseIf m_oDevice.ClearClientInfo() Then
            RaiseEvent ServiceStatusMessage(Me, New ServiceStatusArgs(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.clientInfoCleared)))
            Return New ServiceStepResult(eServiceStepResult.Success, Nothing)
        Else
            Return New ServiceStepResult(eServiceStepResult.Fail, Nothing)
        End If
    End Function

    ''' <summary>
    ''' Written by CheckForBadCamera and read by Steps when it decides whether to add the forced
    ''' camera swap.
    ''' </summary>
    Private bCameraBad As Boolean
    ''' <summary>
    ''' Clears the device's event log once the original devices are confirmed. The device call's
    ''' Boolean result decides Success or Fail.
    ''' </summary>
    Public Function ClearEventLog() As ServiceStepResult
        Dim iRetries As Object = 0

        ' Same four-prompt reconnect loop as Calibration.
        While Not CheckForOriginalDevices() AndAlso iRetries <= 3 AndAlso Not m_bExitServiceimmediately
            m_oDevice.Disconnect()
            MsgBox(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.placeHandset1s2sAndCamera3sDeviceListed1) & m_oServiceItems.HandsetSerial & m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.placeHandset1s2sAndCamera3sDeviceListed2) & m_oServiceItems.RelaySerial & m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.placeHandset1s2sAndCamera3sDeviceListed3) & m_oServiceItems.CameraSerial & ".", MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.wrongDevice))
            If (m_bExitServiceimmediately) Then
                Exit Function
            End If
            m_oDevice.Connect("", "", False, True, True, False)
            m_oDevice.RefreshStatusPacket(m_oServiceItems.RelaySerial, m_oServiceItems.CameraSerial)
            iRetries += 1
        End While

        If (Not CheckForOriginalDevices()) Then
            Return New ServiceStepResult(False, Nothing)

        ElseIf (m_oDevice.ClearEventLog = True) Then
            RaiseEvent ServiceStatusMessage(Me, New ServiceStatusArgs(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.logCleared)))
            Return New ServiceStepResult(eServiceStepResult.Success, Nothing)

        Else
            Return New ServiceStepResult(eServiceStepResult.Fail, Nothing)
        End If
    End Function

    ''' <summary>
    ''' Opens the camera form as a modal dialog, retried through Utils.Retry with 3 and 0, until a
    ''' photo is saved. Progress goes to 25 before the dialog and 50 after a saved photo. Running
    ''' out of attempts or an exception shows a message and fails the step.
    ''' </summary>
    Public Function ClientImage() As ServiceStepResult
        Dim iRetries As Object = 0

        While Not CheckForOriginalDevices() AndAlso iRetries <= 3 AndAlso Not m_bExitServiceimmediately
            m_oDevice.Disconnect()
            MsgBox(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.placeHandset1s2sAndCamera3sDeviceListed1) & m_oServiceItems.HandsetSerial & m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.placeHandset1s2sAndCamera3sDeviceListed2) & m_oServiceItems.RelaySerial & m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.placeHandset1s2sAndCamera3sDeviceListed3) & m_oServiceItems.CameraSerial & ".", MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.wrongDevice))
            If (m_bExitServiceimmediately) Then
                Exit Function
            End If
            m_oDevice.Connect("", "", False, True, True, False)
            m_oDevice.RefreshStatusPacket(m_oServiceItems.RelaySerial, m_oServiceItems.CameraSerial)
            iRetries += 1
        End While

        If (Not CheckForOriginalDevices()) Then
            Return New ServiceStepResult(False, Nothing)
        Else
            Try
                If (Utils.Retry(Function(iCameraRetries As Short)
                                    Dim oCameraForm As New fCamera(Nothing, m_oClientData)
                                    ' The dialog appears only if a camera or the Hmb unit is
                                    ' connected. In both cases PhotoSaved decides whether the
                                    ' attempt counts.
                                    If (m_oDevice.CameraConnected Or m_oDevice.HmbConnected) Then
                                        RaiseEvent UpdateProgress(Me, New ServiceProgressArgs(25, "", eServiceStepResult.InProcess))
                                        oCameraForm.Parent = ParentForm
                                        oCameraForm.ClientID = m_oServiceItems.ClientID
                                        oCameraForm.SetDeviceObject(m_oDevice)
                                        oCameraForm.TopMost = True
                                        oCameraForm.ShowDialog()
                                    End If

                                    If (oCameraForm.PhotoSaved = False) Then
                                        Return False
                                    End If

                                    RaiseEvent UpdateProgress(Me, New ServiceProgressArgs(50, "", eServiceStepResult.InProcess))
                                    Return True
                                End Function, 3, 0) = False) Then
                    System.Windows.Forms.MessageBox.Show(ParentForm, m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.notTakingClientImage))
                    Return New ServiceStepResult(eServiceStepResult.Fail, Nothing)
                End If
            Catch ex As Exception
                System.Windows.Forms.MessageBox.Show(ParentForm, m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.takePICError))
                Return New ServiceStepResult(eServiceStepResult.Fail, Nothing)
            End Try

            Return New ServiceStepResult(eServiceStepResult.Success, Nothing)
        End If
    End Function

    ''' <summary>
    ''' Sets the device clock through SyncClock, whose Boolean result alone decides the step's
    ''' outcome.
    ''' </summary>
    Public Function ClockSync() As ServiceStepResult
        Dim iRetries As Object = 0

        While Not CheckForOriginalDevices() AndAlso iRetries <= 3 AndAlso Not m_bExitServiceimmediately
            m_oDevice.Disconnect()
            MsgBox(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.placeHandset1s2sAndCamera3sDeviceListed1) & m_oServiceItems.HandsetSerial & m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.placeHandset1s2sAndCamera3sDeviceListed2) & m_oServiceItems.RelaySerial & m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.placeHandset1s2sAndCamera3sDeviceListed3) & m_oServiceItems.CameraSerial & ".", MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.wrongDevice))
            If (m_bExitServiceimmediately) Then
                Exit Function
            End If
            m_oDevice.Connect("", "", False, True, True, False)
            m_oDevice.RefreshStatusPacket(m_oServiceItems.RelaySerial, m_oServiceItems.CameraSerial)
            iRetries += 1
        End While

        If (Not CheckForOriginalDevices()) Then
            Return New ServiceStepResult(False, Nothing)
        Else
            If (m_oDevice.SyncClock() = True) Then
                RaiseEvent ServiceStatusMessage(Me, New ServiceStatusArgs(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.clockSynchronized)))
                Return New ServiceStepResult(eServiceStepResult.Success, Nothing)
            Else
                Return New ServiceStepResult(eServiceStepResult.Fail, Nothing)
            End If
        End If
    End Function

    ''' <summary>
    ''' Makes sure the unit carries no earlier client's data. A nonzero ClientID means leftover
    ''' data: the log is downloaded first, then client info, device info, event log and image are
    ''' cleared and the log is uploaded. An empty unit only has its event log cleared.
    ''' </summary>
    Public Function EmptyDeviceCheck() As ServiceStepResult
        Dim iRetries As Object = 0

        While Not CheckForOriginalDevices() AndAlso iRetries <= 3 AndAlso Not m_bExitServiceimmediately
            m_oDevice.Disconnect()
            MsgBox(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.placeHandset1s2sAndCamera3sDeviceListed1) & m_oServiceItems.HandsetSerial & m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.placeHandset1s2sAndCamera3sDeviceListed2) & m_oServiceItems.RelaySerial & m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.placeHandset1s2sAndCamera3sDeviceListed3) & m_oServiceItems.CameraSerial & ".", MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.wrongDevice))
            If (m_bExitServiceimmediately) Then
                Exit Function
            End If
            m_oDevice.Connect("", "", False, True, True, False)
            m_oDevice.RefreshStatusPacket(m_oServiceItems.RelaySerial, m_oServiceItems.CameraSerial)
            iRetries += 1
        End While

        If (Not CheckForOriginalDevices()) Then 'not required but i don't know if they want the rest of the qs to continue
            Return New ServiceStepResult(False, Nothing)
        Else
            If (m_oDevice.ClientID <> 0) Then
                m_oDevice.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.deviceHasCustomerInfo), False)

                QSDebugLog(m_oServiceItems.ClientID, "Found client info on device (Vehicle ID " & m_oDevice.VehicleID & "), downloading log" & m_oServiceItems.HandsetSerial, m_oServiceItems.HandsetSerial, m_oServiceItems.AppointmentID)

                Dim sLogLocation As String

                ' The download must report Successful before anything is erased, so data is never
                ' cleared without a downloaded copy. The upload result below is not checked, and
                ' the step succeeds either way.
                If (m_oDevice.DownloadEventLog(m_oServiceItems.EventLogServiceID, True, sLogLocation, False, True, False, False, Nothing, IsCameraAttached, m_oServiceItems.InCameraFeeGroupType, False).result = Device.eEventLogDownloadResult.Successful) Then
                    RaiseEvent UpdateProgress(Me, New ServiceProgressArgs(25, "Empty Device Check", eServiceStepResult.InProcess))
                    'Clear out the device info when successful
                    m_oDevice.ClearClientInfo()
                    m_oDevice.ClearDeviceInfo()
                    m_oDevice.ClearEventLog()
                    m_oDevice.ClearClientImage()

                    RaiseEvent UpdateProgress(Me, New ServiceProgressArgs(50, "Empty Device Check", eServiceStepResult.InProcess))

                    UploadEventLogToServer(sLogLocation, PlusDomain.QSServiceStepID.EmptyDeviceCheck)
                Else
                    ' A failed download raises ServiceFailed and fails the step with the device
                    ' data untouched.
                    RaiseEvent ServiceFailed(Me, New ServiceStatusArgs(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.clearClientInfoEmptyDevice)))
                    Return New ServiceStepResult(eServiceStepResult.Fail, Nothing)
                End If
            Else
                QSDebugLog(m_oServiceItems.ClientID, "Device was empty, clearing log" & m_oServiceItems.HandsetSerial, m_oServiceItems.HandsetSerial, m_oServiceItems.AppointmentID)

                m_oDevice.ClearEventLog()
            End If

            ' For an Install, judged by the original type in m_ServiceType, the time zone is set
            ' using the handset and PamV3 options read back from the device.
            If m_ServiceType = PlusDomain.QSServiceID.Install Then
                Dim oHandsetOptions As L250_DLL.Protocol.HandsetOptions = m_oDevice.GetHandsetOptions()
                Dim oPamV3Options As L250_DLL.Protocol.PamV3Options = m_oDevice.GetPamV3Options()

                m_oDevice.SetTimeZoneForInstallLikeServices(oHandsetOptions, oPamV3Options)
            End If

            Return New ServiceStepResult(eServiceStepResult.Success, Nothing)
        End If
    End Function

    ''' <summary>
    ''' Applies any firmware found in the repository, then reports the new version of each connected
    ''' part to the server. Any report that fails after retries fails the step.
    ''' </summary>
    Public Function FirmwareUpdate() As ServiceStepResult
        Dim iRetries As Object = 0

        While Not CheckForOriginalDevices() AndAlso iRetries <= 3 AndAlso Not m_bExitServiceimmediately
            m_oDevice.Disconnect()
            MsgBox(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.placeHandset1s2sAndCamera3sDeviceListed1) & m_oServiceItems.HandsetSerial & m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.placeHandset1s2sAndCamera3sDeviceListed2) & m_oServiceItems.RelaySerial & m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.placeHandset1s2sAndCamera3sDeviceListed3) & m_oServiceItems.CameraSerial & ".", MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.wrongDevice))
            If (m_bExitServiceimmediately) Then
                Exit Function
            End If
            m_oDevice.Connect("", "", False, True, True, False)
            m_oDevice.RefreshStatusPacket(m_oServiceItems.RelaySerial, m_oServiceItems.CameraSerial)
            iRetries += 1
        End While

        If (Not CheckForOriginalDevices()) Then
            Return New ServiceStepResult(False, Nothing)
        Else

            ' Versions before the update, compared at the end to decide whether to force
            ' calibration.
            Dim iPreviousHandsetFirmware As Integer = m_oDevice.HandsetFirmwareVersion
            Dim iPreviousRelayFirmware As Integer = m_oDevice.RelayFirmwareVersion

            ' Any result other than NOT_STARTED is treated as an update having taken place.
            ' NOT_STARTED shows "no update" and fails the step.
            If Not m_oDevice.CheckForFirmwareUpdateFromRepository(m_oServiceItems.FirmwareRepo) = Device.eFirmwareUpdateResult.NOT_STARTED Then

                If (PlusClientData.WSUtils.WSRetry(Sub()
                                                       m_oClientData.LSWebService.QS_UpdateFirmwareForUnit(m_oClientData.DataWebSession, m_oServiceItems.JurisdictionID, m_oServiceItems.HandsetSerial, 0, m_oDevice.HandsetFirmwareVersion, m_oServiceItems.WebUserID)
                                                   End Sub, 3, 3000) = False) Then

                    m_oDevice.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.waitingconfirmationliveupdateprocess), False)

                    Return New ServiceStepResult(eServiceStepResult.Fail, Nothing)

                Else
                    QSDebugLog(m_oServiceItems.ClientID, "Updated firmware for handset - " & m_oServiceItems.HandsetSerial, m_oServiceItems.HandsetSerial, m_oServiceItems.AppointmentID)

                    If m_oDevice.RelayConnected = True Then
                        If (PlusClientData.WSUtils.WSRetry(Sub()
                                                               m_oClientData.LSWebService.QS_UpdateFirmwareForUnit(m_oClientData.DataWebSession, m_oServiceItems.JurisdictionID, m_oServiceItems.RelaySerial, 0, m_oDevice.RelayFirmwareVersion, m_oServiceItems.WebUserID)
                                                           End Sub, 3, 3000) = False) Then

                            m_oDevice.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.waitingconfirmationliveupdateprocess), False)

                            Return New ServiceStepResult(eServiceStepResult.Fail, Nothing)
                        Else

                            QSDebugLog(m_oServiceItems.ClientID, "Updated firmware for relay - " & m_oServiceItems.RelaySerial, m_oServiceItems.RelaySerial, m_oServiceItems.AppointmentID)

                        End If
                    End If

                    If m_oDevice.CameraConnected = True Then
                        ' Half-second pause before the camera firmware version is read for the
                        ' report.
                        Threading.Thread.Sleep(500)
                        If (PlusClientData.WSUtils.WSRetry(Sub()
                                                               m_oClientData.LSWebService.QS_UpdateFirmwareForUnit(m_oClientData.DataWebSession, m_oServiceItems.JurisdictionID, m_oServiceItems.CameraSerial, 0, m_oDevice.CameraFirmwareversion, m_oServiceItems.WebUserID)
                                                           End Sub, 3, 3000) = False) Then

                            m_oDevice.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.waitingconfirmationliveupdateprocess), False)

                            Return New ServiceStepResult(eServiceStepResult.Fail, Nothing)
                        Else

                            QSDebugLog(m_oServiceItems.ClientID, "Updated firmware for camera  - " & m_oDevice.CameraFirmwareversion.ToString & " " & m_oServiceItems.CameraSerial, m_oServiceItems.CameraSerial, m_oServiceItems.AppointmentID)

                        End If

                    End If

                    'Must calibrate if firmware was upgraded or new relay installed
                    If (iPreviousHandsetFirmware <> m_oDevice.HandsetFirmwareVersion OrElse iPreviousRelayFirmware <> m_oDevice.RelayFirmwareVersion) Then
                        ' Example: handset firmware 1100 before and 1120 after sets
                        ' ForceCalibration, so Calibration runs later even though stability
                        ' passed. A change in camera firmware alone does not.
                        m_oServiceItems.ForceCalibration = True
                    End If

                    Return New ServiceStepResult(eServiceStepResult.Success, Nothing)
                End If

            Else
                m_oDevice.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.noUpdate), False)
                Return New ServiceStepResult(eServiceStepResult.Fail, Nothing)
            End If
        End If
    End Function

    ''' <summary>
    ''' Only confirms the original devices are connected and posts the self-test status message. No
    ''' test command is sent to the device.
    ''' </summary>
    Public Function SelfTest() As ServiceStepResult
        Dim iRetries As Object = 0

        While Not CheckForOriginalDevices() AndAlso iRetries <= 3 AndAlso Not m_bExitServiceimmediately
            m_oDevice.Disconnect()
            MsgBox(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.placeHandset1s2sAndCamera3sDeviceListed1) & m_oServiceItems.HandsetSerial & m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.placeHandset1s2sAndCamera3sDeviceListed2) & m_oServiceItems.RelaySerial & m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.placeHandset1s2sAndCamera3sDeviceListed3) & m_oServiceItems.CameraSerial & ".", MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.wrongDevice))
            If (m_bExitServiceimmediately) Then
                Exit Function
            End If
            m_oDevice.Connect("", "", False, True, True, False)
            m_oDevice.RefreshStatusPacket(m_oServiceItems.RelaySerial, m_oServiceItems.CameraSerial)
            iRetries += 1
        End While

        If (Not CheckForOriginalDevices()) Then
            Return New ServiceStepResult(False, Nothing)
        Else
            RaiseEvent ServiceStatusMessage(Me, New ServiceStatusArgs(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.selfTest)))
            Return New ServiceStepResult(eServiceStepResult.Success, Nothing)
        End If
    End Function

    ''' <summary>
    ''' Resets the grace state and writes the appointment's next service date to the device. An
    ''' unusable date, or an exception while setting it, fails the step with the out-of-range
    ''' message.
    ''' </summary>
    Public Function SetServiceDate() As ServiceStepResult
        Dim iRetries As Object = 0

        While Not CheckForOriginalDevices() AndAlso iRetries <= 3 AndAlso Not m_bExitServiceimmediately
            m_oDevice.Disconnect()
            MsgBox(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.placeHandset1s2sAndCamera3sDeviceListed1) & m_oServiceItems.HandsetSerial & m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.placeHandset1s2sAndCamera3sDeviceListed2) & m_oServiceItems.RelaySerial & m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.placeHandset1s2sAndCamera3sDeviceListed3) & m_oServiceItems.CameraSerial & ".", MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.wrongDevice))
            If (m_bExitServiceimmediately) Then
                Exit Function
            End If
            m_oDevice.Connect("", "", False, True, True, False)
            m_oDevice.RefreshStatusPacket(m_oServiceItems.RelaySerial, m_oServiceItems.CameraSerial)
            iRetries += 1
        End While

        If (Not CheckForOriginalDevices()) Then 'not required but i don't know if they want the rest of the qs to continue
            Return New ServiceStepResult(False, Nothing)
        Else
            RaiseEvent ServiceStatusMessage(Me, New ServiceStatusArgs(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.settingServiceDate)))
            ' ResetGrace runs before the date is checked, so it takes effect even when the step
            ' then fails.
            m_oDevice.ResetGrace()
            Try
                'Only set the next service date when it holds a real value

                If (m_oServiceItems.NextServiceDate <> DateTime.MinValue AndAlso m_oServiceItems.NextServiceDate <> "#1/1/0001 11:59:00 PM#") Then

                    Me.m_oDevice.SetServiceDate(m_oServiceItems.NextServiceDate)
                    RaiseEvent ServiceStatusMessage(Me, New ServiceStatusArgs(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.nextServiceDateSetTo) & CStr(m_oServiceItems.NextServiceDate)))
                Else
                    RaiseEvent ServiceStatusMessage(Me, New ServiceStatusArgs(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.couldNotSetNextServiceDateOutOfRange)))
                    Return New ServiceStepResult(eServiceStepResult.Fail, Nothing)
                End If
                Return New ServiceStepResult(eServiceStepResult.Success, Nothing)

            Catch ex As Exception
                RaiseEvent ServiceStatusMessage(Me, New ServiceStatusArgs(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.couldNotSetNextServiceDateOutOfRange)))
                Return New ServiceStepResult(eServiceStepResult.Fail, Nothing)
            End Try
        End If
    End Function

    ''' <summary>
    ''' Writes the service provider block (brand name and location contact lines), then the client
    ''' record. If either write fails, the step fails.
    ''' </summary>
    Public Function StoreClientInfo() As ServiceStepResult
        Dim iRetries As Object = 0

        While Not CheckForOriginalDevices() AndAlso iRetries <= 3 AndAlso Not m_bExitServiceimmediately
            m_oDevice.Disconnect()
            MsgBox(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.placeHandset1s2sAndCamera3sDeviceListed1) & m_oServiceItems.HandsetSerial & m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.placeHandset1s2sAndCamera3sDeviceListed2) & m_oServiceItems.RelaySerial & m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.placeHandset1s2sAndCamera3sDeviceListed3) & m_oServiceItems.CameraSerial & ".", MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.wrongDevice))
            If (m_bExitServiceimmediately) Then
                Exit Function
            End If
            m_oDevice.Connect("", "", False, True, True, False)
            m_oDevice.RefreshStatusPacket(m_oServiceItems.RelaySerial, m_oServiceItems.CameraSerial)
            iRetries += 1
        End While

        If (Not CheckForOriginalDevices()) Then
            Return New ServiceStepResult(False, Nothing)
        Else
            Dim sp As New L250_DLL.Protocol.ServiceProvider
            ' The provider name is whatever SetBrandName returns for the appointment's brand ID.
            sp.name = m_oDevice.SetBrandName(m_oServiceItems.ClientBrandID)
            sp.contact1 = m_oServiceItems.location_address1
            sp.contact2 = m_oServiceItems.location_address2
            sp.contact3 = m_oServiceItems.location_cityStateZip
            sp.phoneNumber = m_oServiceItems.location_phone

            If Not m_oDevice.SetServiceProvider(sp) Then
                Return New ServiceStepResult(eServiceStepResult.Fail, Nothing)
            End If

            RaiseEvent UpdateProgress(Me, New ServiceProgressArgs(50, "Store Client Info", eServiceStepResult.InProcess))
            Dim oClientInfo As New SerDeviceComm.cClientInfoDR()
            oClientInfo.FirstName = m_oServiceItems.ClientFirstName
            oClientInfo.LastName = m_oServiceItems.ClientLastName
            oClientInfo.LocationID = m_oServiceItems.LocationID

            If (m_oServiceItems.IsVehicleSwap) Then
                'This is needed to deal with Future Firmware where serial Number information is critical.
                oClientInfo.VehicleID = m_oServiceItems.SwapToVehicleID
                oClientInfo.Odometer = m_oServiceItems.SwapToOdometer
            Else
                oClientInfo.VehicleID = m_oServiceItems.VehicleID
                oClientInfo.Odometer = m_oServiceItems.Odometer
            End If
            oClientInfo.FirmwareRevisionID = m_oDevice.GetHandsetFirmwareRevisionID 'Necessary for post v811 firmware.


            ' Relay and camera serials go into the record only for parts connected now. The values
            ' come from the service items, which earlier swap steps may have replaced.
            If (m_oDevice.RelayConnected) Then
                oClientInfo.SerialNumberRelay = m_oServiceItems.RelaySerial
            End If

            If (m_oDevice.CameraConnected) Then
                oClientInfo.SerialNumberCamera = m_oServiceItems.CameraSerial
            End If

            If (m_oDevice.SetClientInfo(oClientInfo) = False) Then
                Return New ServiceStepResult(eServiceStepResult.Fail, Nothing)
            End If

            Return New ServiceStepResult(eServiceStepResult.Success, Nothing)
        End If
    End Function

    ''' <summary>
    ''' Writes the option set to the device. The version, unit type and engine run type come from
    ''' several lookups, and de-install types only clear the client part of the options.
    ''' </summary>
    Public Function UploadOptions() As ServiceStepResult
        Dim iRetries As Object = 0

        ' Same reconnect loop as the other steps.
        While Not CheckForOriginalDevices() AndAlso iRetries <= 3 AndAlso Not m_bExitServiceimmediately
            m_oDevice.Disconnect()
            MsgBox(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.placeHandset1s2sAndCamera3sDeviceListed1) & m_oServiceItems.HandsetSerial & m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.placeHandset1s2sAndCamera3sDeviceListed2) & m_oServiceItems.RelaySerial & m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.placeHandset1s2sAndCamera3sDeviceListed3) & m_oServiceItems.CameraSerial & ".", MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.wrongDevice))
            If (m_bExitServiceimmediately) Then
                Exit Function
            End If
            m_oDevice.Connect("", "", False, True, True, False)
            m_oDevice.RefreshStatusPacket(m_oServiceItems.RelaySerial, m_oServiceItems.CameraSerial)
            iRetries += 1

        End While

        ' Marks the service as run on the device before the original-device check, so the flag is
        ' set even if the wrong devices stay connected.
        m_oDevice.SetServiceRan(True)

        If (Not CheckForOriginalDevices()) Then
            Return New ServiceStepResult(False, Nothing)
        Else
            ' now call webserver set option.
            If (m_oServiceItems.ServiceID = PlusDomain.ServiceID.FleetInstall) Then
                PlusClientData.WSUtils.WSRetry(Sub()
                                                   m_oServiceItems.ClientOptions = Newtonsoft.Json.JsonConvert.DeserializeObject(Of LSA_DeviceCommon.cClientOptionDR)(m_oClientData.LSWebService.QS_GetClientOptionsForInstall(m_oClientData.DataWebSession, m_oServiceItems.ClientID, m_oServiceItems.JurisdictionID, m_oClientData.LoginDR.WebUserID))
                                               End Sub, 3, 3000)
            End If

            'Handle installs differently than fleet installs
            If m_oServiceTypeID = PlusDomain.QSServiceID.DeInstall Or m_oServiceTypeID = PlusDomain.QSServiceID.FleetDeInstall Then
                ' De-install types only clear the client data held in the options and return. The
                ' version and engine-run-type work below is skipped.
                If m_oDevice.QS_ClearClientInfoFromOptions() = True Then
                    Return New ServiceStepResult(eServiceStepResult.Success, Nothing)
                Else
                    Return New ServiceStepResult(eServiceStepResult.Fail, Nothing)
                End If
            End If

            ' Camera fee group membership defaults to True and stays True if the lookup fails.
            Dim bCameraFeeGroup As Boolean = True
            If Not PlusClientData.WSUtils.WSRetry(Sub()
                                                      bCameraFeeGroup = m_oWebService.QS_CheckForCameraFeeGroup(m_oClientData.DataWebSession, m_oServiceItems.ClientID, m_oClientData.LoginDR.WebUserID, m_oServiceItems.JurisdictionID)
                                                  End Sub, 3, 3000) Then
                'Check for error unless offline, then it will be catched below
                bCameraFeeGroup = True
            End If

            Dim iUnitType As Integer = -1
            ' The unit type stays -1 if the lookup fails, and that value is still passed to
            ' SetManufacturerConfigFromUnitType below.
            PlusClientData.WSUtils.WSRetry(Sub()
                                               iUnitType = m_oWebService.IID_GetUnitType(m_oServiceItems.HandsetSerial, m_oServiceItems.JurisdictionID)
                                           End Sub, 3, 3000)

            ' Options version: 5 inside a camera fee group, 2 outside it. For a handset-only unit,
            ' firmware 1115 or newer with a nonzero last-known camera serial gives 5. Otherwise
            ' the server is asked whether the vehicle has a camera installed, and a yes also gives
            ' 5.
            Dim iNewVersion As Integer = 5

            If bCameraFeeGroup = False Then
                iNewVersion = 2
            Else
                iNewVersion = 5
            End If

            'Check here if there is at least one camera in the service appointment
            If m_bIsHandsetOnly = True Then
                If (m_oDevice.HandsetFirmwareVersion >= 1115 AndAlso m_oDevice.GetHandsetStatus.lastKnownCameraSerialNumber <> 0) Then
                    iNewVersion = 5
                Else
                    'Check for cameras only if older version. If camera is not attached in older versions, the last known information  will be 0'
                    Dim bIsJobHasCamera As Boolean = False
                    PlusClientData.WSUtils.WSRetry(Sub()
                                                       bIsJobHasCamera = m_oWebService.IsCameraInstalled(m_oClientData.DataWebSession, m_oServiceItems.VehicleID)
                                                   End Sub, 3, 3000)

                    If bIsJobHasCamera = True Then
                        iNewVersion = 5
                    End If
                End If
            End If


            Dim eEngineRunType As PlusDomain.EngineRunTypeID

            ' A missing or invalid engine run type fails the step before any options are written.
            If Not TryGetVehicleEngineRunType(eEngineRunType) Then
                Return New ServiceStepResult(eServiceStepResult.Fail, Nothing)
            End If

            If (m_oDevice.QS_SetOptions(iNewVersion, m_oServiceItems.JurisdictionID, m_oServiceItems.VehicleID, eEngineRunType, m_oServiceItems.Options, m_oServiceItems.ClientOptions) = True) Then

                ' The unit type is set in the UpdatePacketFlags method of the device.
                m_oDevice.WriteLLF("Setting the manufacturing config from the following UnitTypeID: " & iUnitType.ToString, True)
                m_oDevice.SetManufacturerConfigFromUnitType(iUnitType) ' get the unit type id from the web service.

                Return New ServiceStepResult(eServiceStepResult.Success, Nothing)
            Else
                Return New ServiceStepResult(eServiceStepResult.Fail, Nothing)
            End If
        End If
    End Function

    ''' <summary>
    ''' Reads the vehicle record and accepts its EngineRun only if the record belongs to the
    ''' appointment's vehicle and the value is a defined EngineRunTypeID. On any failure the device
    ''' shows a message, eEngineRunType keeps its incoming value and False is returned.
    ''' </summary>
    Private Function TryGetVehicleEngineRunType(ByRef eEngineRunType As PlusDomain.EngineRunTypeID) As Boolean
        Dim oVehicleForEdit As PlusDataTransfer.cVehicleForVehicleEdit = Nothing

        If Not PlusClientData.WSUtils.WSRetry(
            Sub()
                oVehicleForEdit = Newtonsoft.Json.JsonConvert.DeserializeObject(Of PlusDataTransfer.cVehicleForVehicleEdit)(m_oWebService.QS_GetVehicleForVehicleEdit(m_oClientData.DataWebSession, m_oServiceItems.VehicleID, m_oServiceItems.JurisdictionID))
            End Sub, 3, 3000
        ) Then
            m_oDevice.DeviceStatusMessage("Unable to retrieve the engine run type for the selected vehicle.", False)
            Return False
        ElseIf (oVehicleForEdit Is Nothing OrElse oVehicleForEdit.VehicleID <> m_oServiceItems.VehicleID OrElse Not System.Enum.IsDefined(GetType(PlusDomain.EngineRunTypeID), oVehicleForEdit.EngineRun)) Then
            m_oDevice.DeviceStatusMessage("The selected vehicle does not have a valid engine run type.", False)
            Return False
        Else
            eEngineRunType = oVehicleForEdit.EngineRun
            m_oDevice.WriteLLF("DBG - Setting engine run type from vehicle account: " & eEngineRunType.ToString(), True)
            Return True
        End If
    End Function

    ''' <summary>
    ''' Runs the stability test unless calibration is skipped. PASS_ALL gives Success, UNSTABLE
    ''' gives a hard Fail, and any other result sets m_stabilityFailed and returns FailWithContinue
    ''' so Calibration will run. Each outcome first needs the server online check, and a failed
    ''' check always returns Fail.
    ''' </summary>
    Protected Function Stability() As ServiceStepResult

        Try
            Dim iRetries As Object = 0
            While Not CheckForOriginalDevices() AndAlso iRetries <= 3 AndAlso Not m_bExitServiceimmediately
                m_oDevice.Disconnect()
                MsgBox(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.placeHandset1s2sAndCamera3sDeviceListed1) & m_oServiceItems.HandsetSerial & m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.placeHandset1s2sAndCamera3sDeviceListed2) & m_oServiceItems.RelaySerial & m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.placeHandset1s2sAndCamera3sDeviceListed3) & m_oServiceItems.CameraSerial & ".", MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.wrongDevice))
                If (m_bExitServiceimmediately) Then
                    Exit Function
                End If

                m_oDevice.Connect("", "", False, True, True, False)
                m_oDevice.RefreshStatusPacket(m_oServiceItems.RelaySerial, m_oServiceItems.CameraSerial)
                iRetries += 1
            End While
            If Not CheckForOriginalDevices() Then
                Return New ServiceStepResult(False, Nothing)
            Else

                If (m_bSkipCalibration = True) Then
                    Return New ServiceStepResult(eServiceStepResult.Success, Nothing)
                End If

                Dim iStabilityResult As Device.eCalibrationResult
                iStabilityResult = m_oDevice.StabilityTest(m_oServiceItems.CalibrationInfo)

                If (iStabilityResult = Device.eCalibrationResult.PASS_ALL) Then
                    If (PlusClientData.WSUtils.WSRetry(Sub()
                                                           m_oClientData.LSWebService.OnlineCheck()
                                                       End Sub, 3, 3000) = False) Then
                        m_oDevice.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.waitingconfirmationlivestability), False)

                        Return New ServiceStepResult(eServiceStepResult.Fail, Nothing)
                    End If
                    Return New ServiceStepResult(eServiceStepResult.Success, Nothing)

                ElseIf (iStabilityResult = Device.eCalibrationResult.UNSTABLE) Then
                    If (PlusClientData.WSUtils.WSRetry(Sub()
                                                           m_oClientData.LSWebService.OnlineCheck()
                                                       End Sub, 3, 3000) = False) Then
                        m_oDevice.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.waitingconfirmationlivestability), False)
                        'Retries
                        Return New ServiceStepResult(eServiceStepResult.Fail, Nothing)
                    End If

                    Return New ServiceStepResult(eServiceStepResult.Fail, Nothing)
                Else
                    'Failed Stability
                    m_stabilityFailed = True
                    If (PlusClientData.WSUtils.WSRetry(Sub()
                                                           m_oClientData.LSWebService.OnlineCheck()
                                                       End Sub, 3, 3000) = False) Then
                        m_oDevice.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.waitingconfirmationlivestability), False)
                        'Retries
                        Return New ServiceStepResult(eServiceStepResult.Fail, Nothing)
                    End If

                    Return New ServiceStepResult(eServiceStepResult.FailWithContinue, Nothing)
                End If
            End If
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ParentForm, m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.calService) + ex.Message)
            ' An exception also returns FailWithContinue, but without setting m_stabilityFailed,
            ' so Calibration can still skip unless calibration is forced.
            Return New ServiceStepResult(eServiceStepResult.FailWithContinue, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Downloads the event log once, adds appointment and tampering details to the device's cached
    ''' copy, rewrites it encrypted to the same path and uploads it.
    ''' </summary>
    Public Function DownloadEventLog() As ServiceStepResult
        Dim iRetries As Object = 0

        While Not CheckForOriginalDevices() AndAlso iRetries <= 3 AndAlso Not m_bExitServiceimmediately
            m_oDevice.Disconnect()

            MsgBox(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.placeHandset1s2sAndCamera3sDeviceListed1) & m_oServiceItems.HandsetSerial & m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.placeHandset1s2sAndCamera3sDeviceListed2) & m_oServiceItems.RelaySerial & m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.placeHandset1s2sAndCamera3sDeviceListed3) & m_oServiceItems.CameraSerial & ".", MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.wrongDevice))
            If (m_bExitServiceimmediately) Then
                Exit Function
            End If

            m_oDevice.Connect("", "", False, True, True, False)
            m_oDevice.RefreshStatusPacket(m_oServiceItems.RelaySerial, m_oServiceItems.CameraSerial)
            iRetries += 1
        End While

        If (Not CheckForOriginalDevices()) Then
            Return New ServiceStepResult(False, Nothing)
        Else
            Dim sDownloadedLogPath As String

            If m_sDownloadedLogPath = "" Then
                'Attempt to download the log if it hasn't been downloaded.
                sDownloadedLogPath = ""
                ' Only a Full download result is accepted. Anything else raises a status message
                ' and ServiceFailed and fails the step without caching a path.
                If (m_oDevice.DownloadEventLog(m_oServiceItems.EventLogServiceID, False, sDownloadedLogPath, False, True, True, False, Nothing, IsCameraAttached, m_oServiceItems.InCameraFeeGroupType, True).result <> Device.eEventLogDownloadResult.Full) Then
                    RaiseEvent ServiceStatusMessage(Me, New ServiceStatusArgs(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.errorDownloadingDevicePlacedOnQuickServiceQueue)))
                    RaiseEvent ServiceFailed(Me, New ServiceStatusArgs(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.errorDownloadingDevicePlacedOnQuickServiceQueue)))
                    Return New ServiceStepResult(False, Nothing)
                Else
                    m_sDownloadedLogPath = sDownloadedLogPath
                End If
            End If

            ' m_oEventLogCache is the device's in-memory log filled by the download, and the
            ' fields set here travel with the rewritten file.
            Dim oEventLogSerializable = m_oDevice.m_oEventLogCache
            With oEventLogSerializable
                .TechnicianComments = m_oTamperingInformation.TechnicianComments
                .ClientComments = m_oTamperingInformation.ClientComments
                .Tampering = m_oTamperingInformation.Tampering
                .TamperComments = m_oTamperingInformation.TamperingComments
                .AppointmentID = m_oServiceItems.AppointmentID

                'Set odometer
                If (m_oServiceItems.SwapToOdometer > 0 AndAlso m_oServiceItems.SwapToVehicleID = .VehicleID) Then
                    ' The swap odometer is used only when one was given and the cached log's
                    ' vehicle is the swap target. SwapToOdometer 5000 with a matching vehicle
                    ' writes 5000; otherwise the appointment's odometer is written.
                    .Odometer = m_oServiceItems.SwapToOdometer
                Else
                    .Odometer = m_oServiceItems.Odometer
                End If

                .JurisdictionID = m_oServiceItems.JurisdictionID
                .ServiceType = m_oServiceItems.EventLogServiceID
            End With

            ' The downloaded file is deleted and replaced by the encrypted, updated copy at the
            ' same path.
            If System.IO.File.Exists(m_sDownloadedLogPath) Then
                System.IO.File.Delete(m_sDownloadedLogPath)
            End If

            LSA_DeviceCommon.cEventLogSerializable.EncryptEventlog(oEventLogSerializable, m_sDownloadedLogPath)
            RaiseEvent UpdateProgress(Me, New ServiceProgressArgs(50, "Download Eventlog", eServiceStepResult.InProcess))
            ' A failed upload does not end the run: the step returns FailWithContinue and clears
            ' the cached path, so running the step again downloads again. The path is also cleared
            ' after a good upload.
            If (UploadEventLogToServer(m_sDownloadedLogPath, PlusDomain.QSServiceStepID.DownloadEventLog) = False) Then
                QSDebugLog(m_oServiceItems.ClientID, "Eventlog failed to upload to server. Leaving in logs folder.", m_oServiceItems.HandsetSerial, m_oServiceItems.AppointmentID)
                m_oDevice.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.elFailedUploadToServer), False)
                m_sDownloadedLogPath = ""
                Return New ServiceStepResult(eServiceStepResult.FailWithContinue, Nothing)
            End If
            m_sDownloadedLogPath = ""
        End If

        Return New ServiceStepResult(True, Nothing)
    End Function

    ''' <summary>
    ''' Decided by the application config mode, not by the client's address. Every call writes a
    ''' log entry against the wireless data check step.
    ''' </summary>
    Public Function ClientLocationIsAustralia() As Boolean
        If (m_oClientData.m_oAppConfig.isConfigModeAUSProd OrElse m_oClientData.m_oAppConfig.isConfigModeAUSTest) Then
            QSDebugLog(m_oDevice.ClientID, "Client is in Australia - Skip Wireless data check", m_oDevice.HandsetSerialNumber, m_oServiceItems.AppointmentID, PlusDomain.QSServiceStepID.WIRELESS_DATA_CHECK)
            Return True
        Else
            QSDebugLog(m_oDevice.ClientID, "Client is not in Australia - Run wireless data check", m_oDevice.HandsetSerialNumber, m_oServiceItems.AppointmentID, PlusDomain.QSServiceStepID.WIRELESS_DATA_CHECK)
            Return False
        End If
    End Function
    ''' <summary>
    ''' Asks the server whether wireless data has arrived from the connected camera. For camera
    ''' firmware 1090 and newer, the IMEI record is updated in the same retried call. No camera
    ''' counts as Success, and a camera without data gives FailWithContinue.
    ''' </summary>
    Public Function WirelessDataCheck() As ServiceStepResult
        Dim iRetries As Object = 0

        While Not CheckForOriginalDevices() AndAlso iRetries <= 3 AndAlso Not m_bExitServiceimmediately
            m_oDevice.Disconnect()

            MsgBox(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.placeHandset1s2sAndCamera3sDeviceListed1) & m_oServiceItems.HandsetSerial & m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.placeHandset1s2sAndCamera3sDeviceListed2) & m_oServiceItems.RelaySerial & m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.placeHandset1s2sAndCamera3sDeviceListed3) & m_oServiceItems.CameraSerial & ".", MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.wrongDevice))
            If (m_bExitServiceimmediately) Then
                Exit Function
            End If

            m_oDevice.Connect("", "", False, True, True, False)
            m_oDevice.RefreshStatusPacket(m_oServiceItems.RelaySerial, m_oServiceItems.CameraSerial)
            iRetries += 1
        End While

        If (Not CheckForOriginalDevices()) Then
            Return New ServiceStepResult(False, Nothing)
        Else
            ' Check the camera fee group. If it is an old camera fee group or the client ID of the current camera
            ' fee group doesn't match the client id then return false (skip the step).  If false ...
            ' Then perform the step of checking for wireless data. 
            If m_oDevice.CameraConnected = True Then
                Dim bHasWireless As Boolean
                If (PlusClientData.WSUtils.WSRetry(Sub()
                                                       bHasWireless = m_oClientData.LSWebService.CheckForWirelessData(m_oClientData.DataWebSession, CType(m_oClientData.GetJurisdictionID(), Integer), m_oDevice.CameraSerialNumber, 5, "IID")
                                                       ' The IMEI update sits inside the retried lambda, so
                                                       ' a retry after a failure repeats both calls.
                                                       If m_oDevice.CameraFirmwareversion >= 1090 Then
                                                           m_oClientData.LSWebService.UpdateIMEINumber(m_oClientData.DataWebSession, m_oDevice.GetIMEINumber, m_oDevice.CameraSerialNumber, bHasWireless, m_oClientData.LoginDR.WebUserID, m_oClientData.GetLocationIDCur, m_oClientData.GetJurisdictionID)
                                                       End If
                                                   End Sub, 3, 3000) = True) Then

                    If (bHasWireless = True) Then

                        QSDebugLog(m_oDevice.ClientID, "Wireless Data Check - Success", m_oDevice.HandsetSerialNumber, m_oServiceItems.AppointmentID, PlusDomain.QSServiceStepID.WIRELESS_DATA_CHECK)
                        Return New ServiceStepResult(eServiceStepResult.Success, Nothing)
                    Else

                        QSDebugLog(m_oDevice.ClientID, "Wireless Data Check - Fail", m_oDevice.HandsetSerialNumber, m_oServiceItems.AppointmentID, PlusDomain.QSServiceStepID.WIRELESS_DATA_CHECK)

                        Return New ServiceStepResult(eServiceStepResult.FailWithContinue, Nothing)
                    End If
                End If
            Else
                QSDebugLog(m_oServiceItems.ClientID, "No Camera is detected for the Wireless Data Check.", m_oServiceItems.HandsetSerial, m_oServiceItems.AppointmentID)

                Return New ServiceStepResult(eServiceStepResult.Success, Nothing)
            End If
        End If
    End Function

    ''' <summary>
    ''' Records on the server how the connected parts change state for this service. One record is
    ''' built per connected handset, relay and camera, its action is chosen by service type, and all
    ''' records are sent as JSON in one batch.
    ''' </summary>
    Public Function InstallChange() As ServiceStepResult
        Dim iRetries As Object = 0

        While Not CheckForOriginalDevices() AndAlso iRetries <= 3 AndAlso Not m_bExitServiceimmediately
            m_oDevice.Disconnect()
            MsgBox(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.placeHandset1s2sAndCamera3sDeviceListed1) & m_oServiceItems.HandsetSerial & m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.placeHandset1s2sAndCamera3sDeviceListed2) & m_oServiceItems.RelaySerial & m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.placeHandset1s2sAndCamera3sDeviceListed3) & m_oServiceItems.CameraSerial & ".", MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.wrongDevice))
            If (m_bExitServiceimmediately) Then
                Exit Function
            End If
            m_oDevice.Connect("", "", False, True, True, False)
            m_oDevice.RefreshStatusPacket(m_oServiceItems.RelaySerial, m_oServiceItems.CameraSerial)
            iRetries += 1
        End While

        If Not CheckForOriginalDevices() Then
            Return New ServiceStepResult(False, Nothing)
        Else
            Dim oInstallChanges As New List(Of PlusDataTransfer.cInstallChangeDR)

            ' Each record carries the appointment's serial for that part, not the serial read from
            ' the device, and the next service date is logged first for each part.
            If m_oDevice.HandsetConnected Then
                Dim sLogMessage = New PlusBusi.cQuickService.QuickServiceLogItem
                sLogMessage.AppointmentID = m_oServiceItems.AppointmentID
                sLogMessage.ClientID = m_oServiceItems.ClientID
                sLogMessage.QSServiceStepResultDetails = "The NextServiceDate when saving the handset's install change is:" & m_oServiceItems.NextServiceDate.ToString
                sLogMessage.QSServiceStepResultID = Nothing
                sLogMessage.Serial = m_oServiceItems.HandsetSerial

                UploadQSLog(sLogMessage)

                Dim ohandsetInstallChange As New PlusDataTransfer.cInstallChangeDR()
                ohandsetInstallChange.Action = PlusDataTransfer.eInstallChangeType.None
                ohandsetInstallChange.dtChangeDate = DateTime.Now
                ohandsetInstallChange.dtNextServiceDate = Me.m_oServiceItems.NextServiceDate
                ohandsetInstallChange.LocationID = Me.m_oServiceItems.LocationID
                ohandsetInstallChange.Serial = Me.m_oServiceItems.HandsetSerial
                ohandsetInstallChange.VehicleID = Me.m_oServiceItems.VehicleID
                ohandsetInstallChange.WebUserID = Me.m_oServiceItems.WebUserID

                oInstallChanges.Add(ohandsetInstallChange)
            End If

            If m_oDevice.RelayConnected Then
                Dim sLogMessage = New PlusBusi.cQuickService.QuickServiceLogItem
                sLogMessage.AppointmentID = m_oServiceItems.AppointmentID
                sLogMessage.ClientID = m_oServiceItems.ClientID
                sLogMessage.QSServiceStepResultDetails = "The NextServiceDate when saving the relay's install change is:" & m_oServiceItems.NextServiceDate.ToString
                sLogMessage.QSServiceStepResultID = Nothing
                sLogMessage.Serial = m_oServiceItems.RelaySerial

                UploadQSLog(sLogMessage)

                Dim oRelayInstallChange As New PlusDataTransfer.cInstallChangeDR()

                oRelayInstallChange.Action = PlusDataTransfer.eInstallChangeType.None
                oRelayInstallChange.dtChangeDate = DateTime.Now
                oRelayInstallChange.dtNextServiceDate = m_oServiceItems.NextServiceDate
                oRelayInstallChange.LocationID = Me.m_oServiceItems.LocationID
                oRelayInstallChange.Serial = Me.m_oServiceItems.RelaySerial
                oRelayInstallChange.VehicleID = Me.m_oServiceItems.VehicleID
                oRelayInstallChange.WebUserID = Me.m_oServiceItems.WebUserID

                oInstallChanges.Add(oRelayInstallChange)
            End If

            If m_oDevice.CameraConnected Then
                Dim sLogMessage = New PlusBusi.cQuickService.QuickServiceLogItem
                sLogMessage.AppointmentID = m_oServiceItems.AppointmentID
                sLogMessage.ClientID = m_oServiceItems.ClientID
                sLogMessage.QSServiceStepResultDetails = "The NextServiceDate when saving the camera's install change is:" & m_oServiceItems.NextServiceDate.ToString
                sLogMessage.QSServiceStepResultID = Nothing
                sLogMessage.Serial = m_oServiceItems.CameraSerial

                UploadQSLog(sLogMessage)

                Dim oCameraInstallChange As New PlusDataTransfer.cInstallChangeDR()

                oCameraInstallChange.Action = PlusDataTransfer.eInstallChangeType.None
                oCameraInstallChange.dtChangeDate = DateTime.Now
                oCameraInstallChange.dtNextServiceDate = Me.m_oServiceItems.NextServiceDate
                oCameraInstallChange.LocationID = Me.m_oServiceItems.LocationID
                oCameraInstallChange.Serial = Me.m_oServiceItems.CameraSerial
                oCameraInstallChange.VehicleID = Me.m_oServiceItems.VehicleID
                oCameraInstallChange.WebUserID = Me.m_oServiceItems.WebUserID

                oInstallChanges.Add(oCameraInstallChange)
            End If

            RaiseEvent UpdateProgress(Me, New ServiceProgressArgs(50, m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.deactivatingInstalls), eServiceStepResult.InProcess))


            ' Actions by type: the install types and Reinstall install; Monitor and the transfer
            ' types suspend; Removal, de-install, fleet change or swap and swap types uninstall. A
            ' type with no case sends its records with Action None.
            Select Case m_oServiceTypeID
                Case PlusDomain.QSServiceID.Install, PlusDomain.QSServiceID.FleetInstall

                    'Check for the Swap of the old Handset
                    If Me.m_oServiceItems.ServiceID = PlusDomain.ServiceID.FleetSwap AndAlso Me.m_sOldSerialFromSwap = "" Then

                        Dim oFinalInstallChanges As New List(Of PlusDataTransfer.cInstallChangeDR)

                        For Each InstallChangeDR As PlusDataTransfer.cInstallChangeDR In oInstallChanges
                            If (Me.m_oServiceItems.RelaySerial <> InstallChangeDR.Serial AndAlso Me.m_oServiceItems.CameraSerial <> InstallChangeDR.Serial) Then
                                InstallChangeDR.Action = PlusDataTransfer.eInstallChangeType.ComponentInstall
                                oFinalInstallChanges.Add(InstallChangeDR)
                            End If
                        Next
                        oInstallChanges = oFinalInstallChanges
                    Else
                        For Each InstallChangeDR As PlusDataTransfer.cInstallChangeDR In oInstallChanges
                            InstallChangeDR.Action = PlusDataTransfer.eInstallChangeType.ComponentInstall
                        Next
                    End If

                Case PlusDomain.QSServiceID.Reinstall
                    For Each InstallChangeDR As PlusDataTransfer.cInstallChangeDR In oInstallChanges
                        InstallChangeDR.Action = PlusDataTransfer.eInstallChangeType.ComponentInstall
                    Next

                Case PlusDomain.QSServiceID.Removal
                    For Each InstallChangeDR As PlusDataTransfer.cInstallChangeDR In oInstallChanges
                        InstallChangeDR.Action = PlusDataTransfer.eInstallChangeType.ComponentUninstall
                    Next

                Case PlusDomain.QSServiceID.Monitor, PlusDomain.QSServiceID.FleetMonitor
                    For Each InstallChangeDR As PlusDataTransfer.cInstallChangeDR In oInstallChanges
                        InstallChangeDR.Action = PlusDataTransfer.eInstallChangeType.SuspendInstall
                    Next

                Case PlusDomain.QSServiceID.TransferVehicle, PlusDomain.QSServiceID.FleetTransferVehicle
                    For Each InstallChangeDR As PlusDataTransfer.cInstallChangeDR In oInstallChanges
                        InstallChangeDR.Action = PlusDataTransfer.eInstallChangeType.SuspendInstall
                    Next

                Case PlusDomain.QSServiceID.DeInstall, PlusDomain.QSServiceID.FleetDeInstall
                    For Each InstallChangeDR As PlusDataTransfer.cInstallChangeDR In oInstallChanges
                        InstallChangeDR.Action = PlusDataTransfer.eInstallChangeType.ComponentUninstall
                    Next

                Case PlusDomain.QSServiceID.FleetInstallChange, PlusDomain.QSServiceID.FleetInstallSwap
                    For Each InstallChangeDR As PlusDataTransfer.cInstallChangeDR In oInstallChanges
                        InstallChangeDR.Action = PlusDataTransfer.eInstallChangeType.ComponentUninstall
                    Next

                Case PlusDomain.QSServiceID.Swap, PlusDomain.QSServiceID.FleetSwap
                    For Each InstallChangeDR As PlusDataTransfer.cInstallChangeDR In oInstallChanges
                        InstallChangeDR.Action = PlusDataTransfer.eInstallChangeType.ComponentUninstall
                    Next

                    ' Swap with only a handset connected: the exchange records are also updated,
                    ' using the first record's next service date. This call's result is not
                    ' checked.
                    If (m_oDevice.RelayConnected = False) AndAlso (m_oDevice.CameraConnected = False) Then
                        PlusClientData.WSUtils.WSRetry(Sub()
                                                           m_oClientData.LSWebService.QS_UpdateHSOnlyInterlockExchangeRecords(m_oClientData.DataWebSession, m_oServiceItems.VehicleID, m_oDevice.HandsetSerialNumber, m_oClientData.GetJurisdictionID, m_oServiceItems.SwapToVehicleID, oInstallChanges.First().dtNextServiceDate.DateTime, m_oClientData.LoginDR.WebUserID)
                                                       End Sub, 3, 3000)

                    End If

            End Select

            ' The first batch must be accepted, otherwise the step fails.
            If Not PlusClientData.WSUtils.WSRetry(Function() m_oWebService.QS_ProcessInstallChanges(m_oClientData.DataWebSession, Newtonsoft.Json.JsonConvert.SerializeObject(oInstallChanges), m_oServiceItems.JurisdictionID), 3, 3000) Then
                Return New ServiceStepResult(False, Nothing)
            Else

                'If is fleet swap or if its an install swap then lets deal with what happens to the vehicles.
                'Technically, since the old handset is receiving the uninstall, & samething happening for the new handset , there is no need to worry about the vehicles.

                If (m_oServiceTypeID = PlusDomain.QSServiceID.Swap Or m_oServiceTypeID = PlusDomain.QSServiceID.FleetSwap) Then

                    ' Swap types then resend the same records as installs on the swap-to vehicle
                    ' and move the appointments there. Either failure fails the step after the
                    ' uninstalls have already been saved.
                    For Each oInstallChange As PlusDataTransfer.cInstallChangeDR In oInstallChanges
                        oInstallChange.Action = PlusDataTransfer.eInstallChangeType.ComponentInstall
                        oInstallChange.VehicleID = Me.m_oServiceItems.SwapToVehicleID
                    Next

                    If Not PlusClientData.WSUtils.WSRetry(Function() m_oWebService.QS_ProcessInstallChanges(m_oClientData.DataWebSession, Newtonsoft.Json.JsonConvert.SerializeObject(oInstallChanges), m_oServiceItems.JurisdictionID), 3, 3000) Then
                        Return New ServiceStepResult(False, Nothing)
                    End If

                    If Not PlusClientData.WSUtils.WSRetry(Sub()
                                                              m_oClientData.LSWebService.MoveAppointmentsToNewVehicle(m_oClientData.DataWebSession, m_oServiceItems.VehicleID, m_oServiceItems.SwapToVehicleID, m_oServiceItems.LocationID, m_oServiceItems.JurisdictionID, Date.Now)
                                                          End Sub, 3, 3000) Then
                        Return New ServiceStepResult(False, Nothing)
                    End If

                End If

                ' For install types a failed contract-end-date update fails the step. In every
                ' other case, including a successful install update, the ElseIf runs, so each path
                ' that gets this far also saves the device's engine run type for the vehicle.
                If (m_oServiceTypeID = PlusDomain.QSServiceID.Install Or m_oServiceTypeID = PlusDomain.QSServiceID.FleetInstall) AndAlso
                    Not PlusClientData.WSUtils.WSRetry(Sub()
                                                           m_oClientData.LSWebService.UpdateClientContractEndDate(m_oClientData.DataWebSession, m_oServiceItems.ClientID, m_oClientData.GetJurisdictionID, m_oClientData.LoginDR.WebUserID)
                                                       End Sub, 3, 3000) Then
                    Return New ServiceStepResult(False, Nothing)
                ElseIf Not PlusClientData.WSUtils.WSRetry(Sub()
                                                              m_oClientData.LSWebService.SaveEngineRunType(m_oClientData.DataWebSession, m_oServiceItems.VehicleID, m_oDevice.EngineRunType, m_oClientData.GetJurisdictionID())
                                                          End Sub, 3, 3000) Then
                    Return New ServiceStepResult(False, Nothing)
                Else
                    Return New ServiceStepResult(True, Nothing)
                End If

            End If

        End If
    End Function

    ''' <summary>
    ''' Runs the device's installation verification with the appointment's ignition, horn and light
    ''' test flags. Its Boolean becomes the step result.
    ''' </summary>
    Public Function InstallationCheck() As ServiceStepResult
        Return New ServiceStepResult(m_oDevice.VerifyInstallation(m_oServiceItems.bDoIgnitionTest, m_oServiceItems.bDoHornTest, m_oServiceItems.bDoLightTest), Nothing)
    End Function

    ''' <summary>
    ''' Lets the technician exchange the whole unit. It waits until new, not-yet-installed parts are
    ''' connected, then turns the rest of the run into an Install for those serials, with
    ''' calibration forced.
    ''' </summary>
    Public Function ReplaceDevice() As ServiceStepResult
        Dim eCurEngineRunType As PlusDeviceHandler.FC250.eEngineRunType

        ' The engine run type is remembered only while the appointment's own handset is still
        ' connected.
        If m_oDevice.HandsetSerialNumber = m_oServiceItems.HandsetSerial Then
            ' This code is being used to maintain the current/previous engine run type for the handset 
            ' It was added to support the serial switch feature of showing the currently connected devices serial information.
            ' When we add a serial switch for the engine run type, that code should be moved and placed here.
            eCurEngineRunType = m_oDevice.EngineRunType
        End If

        ' if there is a camera,relay and handset.
        Dim bHasCamera As Boolean = m_oDevice.CameraConnected
        m_oDevice.WriteLLF("DBG - Camera connected? - " & bHasCamera, True)

        ' The branch depends on what is connected: a camera means all three parts must be new,
        ' handset-only mode only the handset, and otherwise handset and relay.
        If bHasCamera = True Then

            Dim iRetries As Object = 0
            ' Same four-prompt limit as the reconnect loops, but the condition is reversed: the
            ' loop waits for serials that differ from the appointment's and are not installed
            ' anywhere.
            While Not CheckNewSerials(m_oServiceItems.HandsetSerial, m_oServiceItems.RelaySerial, m_oServiceItems.CameraSerial) AndAlso iRetries <= 3 AndAlso Not m_bExitServiceimmediately
                m_oDevice.Disconnect()
                MsgBox("An uninstalled handset, camera, and relay needs to be connected.", MsgBoxStyle.OkOnly, "Hook Up New Device(s)")
                If (m_bExitServiceimmediately) Then
                    Exit Function
                End If
                m_oDevice.Connect("", "", False, True, True, False)
                iRetries += 1
            End While

            If Not CheckNewSerials(m_oServiceItems.HandsetSerial, m_oServiceItems.RelaySerial, m_oServiceItems.CameraSerial) Then
                Return New ServiceStepResult(False, Nothing)
            End If

        ElseIf (m_bIsHandsetOnly = True) Then
            m_oDevice.DeviceStatusMessage("Handset only mode detected.", False)

            Dim iRetries As Object = 0
            While Not CheckNewSerials(m_oServiceItems.HandsetSerial, "", "") AndAlso iRetries <= 3 AndAlso Not m_bExitServiceimmediately
                m_oDevice.Disconnect()
                MsgBox("An uninstalled handset needs to be connected.", MsgBoxStyle.OkOnly, "Hook Up New Device(s)")
                If (m_bExitServiceimmediately) Then
                    Exit Function
                End If
                m_oDevice.Connect("", "", False, True, True, False)
                iRetries += 1
            End While

            If Not CheckNewSerials(m_oServiceItems.HandsetSerial, "", "") Then
                Return New ServiceStepResult(False, Nothing)
            End If

        Else
            ' only if there is a relay and handset.
            ' since it is the most common. 

            m_oDevice.DeviceStatusMessage("Handset only mode not detected.", False)

            Dim iRetries As Object = 0
            While Not CheckNewSerials(m_oServiceItems.HandsetSerial, m_oServiceItems.RelaySerial, "") AndAlso iRetries <= 3 AndAlso Not m_bExitServiceimmediately
                m_oDevice.Disconnect()

                MsgBox("An uninstalled handset and relay needs to be connected.", MsgBoxStyle.OkOnly, "Hook Up New Device(s)")
                If (m_bExitServiceimmediately) Then
                    Exit Function
                End If
                m_oDevice.Connect("", "", False, True, True, False)
                iRetries += 1
            End While

            If Not CheckNewSerials(m_oServiceItems.HandsetSerial, m_oServiceItems.RelaySerial, "") Then
                Return New ServiceStepResult(False, Nothing)
            End If

        End If

        ' From here on the run treats the new parts as the appointment's. Later original-device
        ' checks compare against these serials, Name reports Install, and RunService's failure
        ' cleanup clears client info.
        m_oServiceTypeID = PlusDomain.QSServiceID.Install
        m_oServiceItems.HandsetSerial = m_oDevice.HandsetSerialNumber
        m_oServiceItems.RelaySerial = m_oDevice.RelaySerialNumber
        m_oServiceItems.CameraSerial = m_oDevice.CameraSerialNumber
        m_oServiceItems.ForceCalibration = True
        m_oServiceItems.EventLogServiceID = 5

        'Set the engine run type
        'Check to see if the clientLicenseDR has a value to determine if the device has to be put into QS only mode.
        If (eCurEngineRunType <> m_oDevice.EngineRunType) Then
            m_oDevice.DeviceStatusMessage("Changing the Engine Run Type to match that of the previously connected device.", False)
            m_oDevice.EngineRunType = eCurEngineRunType
        End If

        Return New ServiceStepResult(True, Nothing)
    End Function

    ''' <summary>
    ''' Chooses which recalled part to swap, and each check call repeats its server lookup. With
    ''' both parts recalled, the handset is swapped first and the relay only if that succeeded
    ''' (ssrReturn); the step's result is then the relay swap's.
    ''' </summary>
    Private Function SwapDevice() As ServiceStepResult
        ' And does not short-circuit, so both lookups run here even when the handset is not
        ' recalled.
        If Me.ReplaceHandsetCheck = True And Me.ReplaceRelayCheck = True Then
            m_oDevice.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.relayAndHandsetSwap), False)
            Me.ForceHandsetSwap()

            If Me.ssrReturn = True Then
                Return Me.ForceRelaySwap()
            End If
            Return New ServiceStepResult(False, Nothing)

        ElseIf Me.ReplaceHandsetCheck = True Then

            m_oDevice.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.handsetSwap), False)
            Return Me.ForceHandsetSwap()

        ElseIf Me.ReplaceRelayCheck = True Then
            m_oDevice.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.relaySwap), False)
            Return Me.ForceRelaySwap()
        End If
        Return New ServiceStepResult(False, Nothing)
    End Function

    ''' <summary>
    ''' Hashes the file with MD5 and returns the 16 bytes as 32 uppercase hex characters, so a byte
    ''' of 0x0A becomes "0A". The file is opened read-only with read sharing.
    ''' </summary>
    Public Function GetFileHash(ByVal filename As String) As String
        Using md5Hasher As New System.Security.Cryptography.MD5CryptoServiceProvider()
        Using fs As New System.IO.FileStream(filename, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read, 8192)
        md5Hasher.ComputeHash(CType(fs, System.IO.Stream))
        Dim md5Hash() As Byte = md5Hasher.Hash()
        Dim sBuilder As New System.Text.StringBuilder()
        ' Convert each byte of the computed Hash to Hex Format
        For Each byteValue As Byte In md5Hash
            sBuilder.Append(String.Format("{0:X2}", byteValue))
        Next
        fs.Close()
        Return sBuilder.ToString()
        End Using
        End Using
    End Function

    ''' <summary>
    ''' Confirms the connected parts are new: the server must not report any of them installed, and
    ''' each must differ from the serial passed in, which is the appointment's. A function returning
    ''' Boolean that falls off its end returns False, so unmatched cases and unrecognised part
    ''' combinations fail.
    ''' </summary>
    Public Function CheckNewSerials(ByVal sHandsetSerial As String, Optional ByVal sRelaySerial As String = "", Optional ByVal sCameraSerial As String = "") As Boolean
        m_oClientData.WriteLLF("INFO - Checking serial numbers for device swap")

        ' Handset-only mode checks just the connected handset, whatever else is attached.
        If (m_bIsHandsetOnly = True) Then

            Dim currentHSSerial As String = Nothing
            m_oClientData.WriteLLF("INFO - Handset only mode detected")
            currentHSSerial = m_oDevice.HandsetSerialNumber

            'Check to see if the camera is already installed in the system
            Dim oCurrentInstalledUnitList As New List(Of String)
            oCurrentInstalledUnitList.Add(currentHSSerial)

            Dim bCurrentInstall As Boolean = False

            Dim sJSONUnitList As String = PlusBusiCommon.cObject.ToJSON(oCurrentInstalledUnitList)

            ' If the lookup fails after retries, bCurrentInstall stays False and only the serial
            ' comparison decides.
            PlusClientData.WSUtils.WSRetry(Sub()
                                               bCurrentInstall = m_oWebService.QS_CheckForUnitInstalls(m_oClientData.DataWebSession,
                                                                                                  sJSONUnitList,
                                                                                                  m_oClientData.GetJurisdictionID())
                                           End Sub, 3, 3000)


            If (bCurrentInstall = True) Then
                m_oClientData.WriteLLF("INFO - HS Only Swap in serial is already installed. Failing.")
                Return False
            End If

            m_oClientData.WriteLLF("INFO - HS Only swap in serial ok")
            If currentHSSerial = sHandsetSerial Then
                m_oClientData.WriteLLF("INFO - HS Only swaped device serial has not changed. Failing serial check")
                Return False
            End If

            m_oClientData.WriteLLF("INFO - HS Only serial check successful.")
            Return True

        End If

        If (m_oDevice.CameraConnected AndAlso m_oDevice.RelayConnected AndAlso m_oDevice.HandsetConnected) Then
            Dim currentHSSerial As String = m_oDevice.HandsetSerialNumber
            Dim currentRelaySerial As String = m_oDevice.RelaySerialNumber
            Dim currentCamSerial As String = m_oDevice.CameraSerialNumber

            'Check to see if the camera is already installed in the system
            Dim oCurrentInstalledUnitList As New List(Of String)

            oCurrentInstalledUnitList.Add(currentHSSerial)
            oCurrentInstalledUnitList.Add(currentRelaySerial)

            ' The camera is included in the installed-check only when a camera serial was passed
            ' in.
            If (sCameraSerial <> "") Then
                oCurrentInstalledUnitList.Add(currentCamSerial)
            End If

            Dim bCurrentInstall As Boolean = False

            Dim sJSONUnitList As String = PlusBusiCommon.cObject.ToJSON(oCurrentInstalledUnitList)

            PlusClientData.WSUtils.WSRetry(Sub()
                                               bCurrentInstall = m_oWebService.QS_CheckForUnitInstalls(m_oClientData.DataWebSession,
                                                                                                  sJSONUnitList,
                                                                                                  m_oClientData.GetJurisdictionID())
                                           End Sub, 3, 3000)

            If (bCurrentInstall = True) Then
                Return False
            End If

            If sCameraSerial <> "" Then
                ' Every part must change. Example: expected handset A, relay B and camera C, with
                ' D, B and E connected, fails because the relay is still B.
                If sHandsetSerial <> currentHSSerial AndAlso sRelaySerial <> currentRelaySerial AndAlso sCameraSerial <> currentCamSerial Then
                    Return True
                End If
            Else
                If (m_bIsHandsetOnly = False) Then
                    If sHandsetSerial <> currentHSSerial AndAlso sRelaySerial <> currentRelaySerial Then
                        Return True
                    End If
                Else
                    If (sHandsetSerial <> currentHSSerial) Then
                        Return True
                    End If
                End If
            End If

        ElseIf m_oDevice.HandsetConnected AndAlso m_oDevice.RelayConnected Then 'If handset only mode changes by accident, this will help the function work
            Dim currentHSSerial As String = m_oDevice.HandsetSerialNumber
            Dim currentRelaySerial As String = m_oDevice.RelaySerialNumber

            'Check to see if the camera is already installed in the system
            Dim oCurrentInstalledUnitList As New List(Of String)

            oCurrentInstalledUnitList.Add(currentHSSerial)
            oCurrentInstalledUnitList.Add(currentRelaySerial)

            Dim bCurrentInstall As Boolean = False

            Dim sJSONUnitList As String = PlusBusiCommon.cObject.ToJSON(oCurrentInstalledUnitList)

            PlusClientData.WSUtils.WSRetry(Sub()
                                               bCurrentInstall = m_oWebService.QS_CheckForUnitInstalls(m_oClientData.DataWebSession,
                                                                                                  sJSONUnitList,
                                                                                                  m_oClientData.GetJurisdictionID())
                                           End Sub, 3, 3000)

            If (bCurrentInstall = True) Then
                Return False
            End If

            If sHandsetSerial <> currentHSSerial AndAlso sRelaySerial <> currentRelaySerial Then
                Return True
            End If
        Else
            Return False
        End If
    End Function

    'Check to see if the original devices are connected.
    Public Function CheckForOriginalDevices()

        Select Case (m_oServiceItems.CameraSerial)
            Case "0000000"
                Return CheckForOriginalDevicesWithNoCamera()
            Case "00000-1"
                Return CheckForOriginalDevicesWithNoCamera()
            Case Else
                Return CheckForOriginalDevicesWithCameraConnected()
        End Select

    End Function

    ''' <summary>
    ''' The camera must match first. Then a handset-only service compares the handset alone, and any
    ''' other service compares both relay and handset.
    ''' </summary>
    Private Function CheckForOriginalDevicesWithCameraConnected() As Boolean

        If m_oDevice.CameraSerialNumber <> m_oServiceItems.CameraSerial Then
            Return False
        End If

        If m_oServiceItems.IsHandsetOnlyService Then
            If m_oDevice.HandsetSerialNumber <> m_oServiceItems.HandsetSerial Then
                Return False
            End If
        Else
            If (m_oDevice.RelaySerialNumber <> m_oServiceItems.RelaySerial OrElse m_oDevice.HandsetSerialNumber <> m_oServiceItems.HandsetSerial) Then
                Return False
            End If
        End If

        Return True

    End Function

    ''' <summary>
    ''' Any connected camera fails the check when the appointment expects none.
    ''' </summary>
    Private Function CheckForOriginalDevicesWithNoCamera() As Boolean
        If m_oDevice.CameraConnected Then
            Return False
        End If

        If m_oServiceItems.IsHandsetOnlyService Then
            If m_oDevice.HandsetSerialNumber <> m_oServiceItems.HandsetSerial Then
                Return False
            End If
        Else
            If (m_oDevice.RelaySerialNumber <> m_oServiceItems.RelaySerial OrElse m_oDevice.HandsetSerialNumber <> m_oServiceItems.HandsetSerial) Then
                Return False
            End If
        End If

        Return True

    End Function

    ''' <summary>
    ''' Guides the technician through replacing a camera that CheckForBadCamera flagged, then
    ''' records the old camera's uninstall and the new one's install. Each OK re-reads the connected
    ''' serial and rejects the two literal serials, the unchanged old camera, a camera the device
    ''' says must be swapped, and a recalled one. Cancel ends the step without the retry offer.
    ''' </summary>
    Private Function ForceCameraSwap() As ServiceStepResult

        Try

            Dim newSerialNumber As Object = m_oDevice.CameraSerialNumber
            Dim bLoop As Boolean = True

            While bLoop = True

                Dim sDisplay As String = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.cameraSwapMessage1) & Me.m_sOldCameraSerial & m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.cameraSwapMessage2) & m_oDevice.CameraSerialNumber & m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.cameraSwapMessage3)

                If (Me.m_sOldCameraSerial = newSerialNumber) Then 'because uart & lrc converts serials to uppercase
                    sDisplay = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.cameraSwapMessage1) & Me.m_sOldCameraSerial & m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.swapMessageToNewDevice) & m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.cameraSwapMessage3)
                End If

                Dim dialogResult As MsgBoxResult = MsgBox(sDisplay, MsgBoxStyle.OkCancel)

                If (dialogResult = MsgBoxResult.Ok) Then

                    If (m_oDevice.CameraSerialNumber = "0000000" OrElse _
                        m_oDevice.CameraSerialNumber = "00000-1") Then
                        MsgBox("Camera with invalid serial number installed. " & m_oDevice.CameraSerialNumber)
                        bLoop = True
                        Continue While
                    End If
                    If (Me.m_sOldCameraSerial = m_oDevice.CameraSerialNumber) Then
                        MsgBox(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.selected_replacement_c) & m_oDevice.CameraSerialNumber & m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.cameraReplacedWith))
                        bLoop = True
                        Continue While
                    End If
                    ' MustSwapCamera is asked with the appointment's camera fee group type.
                    If (m_oDevice.MustSwapCamera(m_oServiceItems.InCameraFeeGroupType)) Then
                        MsgBox("The camera serial: " & m_oDevice.CameraSerialNumber & " has been tested and must be swapped.")
                        bLoop = True
                        Continue While
                    End If

                    If (Me.m_sOldCameraSerial <> m_oDevice.CameraSerialNumber) Then
                        If (m_oDevice.CameraSerialNumber = "0000000" OrElse _
                            m_oDevice.CameraSerialNumber = "00000-1") Then
                            MsgBox("Camera with invalid serial number installed. " & m_oDevice.CameraSerialNumber)
                            bLoop = True
                            Continue While
                        End If

                        ' A recalled replacement just prompts again, with no message explaining
                        ' why.
                        Dim bRecallResult As Boolean = m_oClientData.LSWebService.QS_CheckForRecall(m_oClientData.DataWebSession, m_oServiceItems.JurisdictionID, m_oDevice.CameraSerialNumber)

                        If (bRecallResult = False) Then

                            bLoop = False
                            'Display a message on the device as to what was swapped out
                            m_oDevice.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.cameraSwapped) + m_sOldCameraSerial, False)

                            m_oClientData.WriteLLF("DBG - Removed camera serial " + m_sOldCameraSerial + " installed camera serial " + m_oDevice.CameraSerialNumber)

                        Else
                            bLoop = True
                        End If

                    End If
                Else
                    bLoop = True
                    MsgBox("Camera swap aborted.")

                    Return New ServiceStepResult(False, Nothing)
                End If

            End While

            ' When the constructor's camera type check is on, the new camera's unit type must be
            ' listed for the jurisdiction. The error lists the camera descriptions that
            ' CameraTypeCheck has just loaded.
            If (m_oDevice.CameraConnected = True AndAlso m_bCameraTypeCheck = True) Then
                If (CameraTypeCheck(m_oDevice.CameraSerialNumber) = False) Then
                    Dim sErrorMessageText As String = "Camera must be one of the following types for Install service:" & Environment.NewLine
                    For Each oServiceableDeviceTypeDR In Me.m_oServiceableDeviceTypes
                        If oServiceableDeviceTypeDR.IsCamera Then
                            sErrorMessageText &= oServiceableDeviceTypeDR.Description & Environment.NewLine
                        End If
                    Next

                    MsgBox(sErrorMessageText)
                    Return New ServiceStepResult(False, Nothing)
                End If
            End If

            If Not bLoop Then

                Dim oInstallChanges As New List(Of PlusDataTransfer.cInstallChangeDR)
                newSerialNumber = m_oDevice.CameraSerialNumber

                Dim oOldCameraInstallchange As New PlusDataTransfer.cInstallChangeDR With {.Action = PlusDataTransfer.eInstallChangeType.ComponentUninstall, .dtChangeDate = DateTime.Now, .LocationID = m_oServiceItems.LocationID,
                                            .Serial = m_sOldCameraSerial, .VehicleID = m_oServiceItems.VehicleID, .WebUserID = m_oServiceItems.WebUserID}

                oInstallChanges.Add(oOldCameraInstallchange)
                'create a install change record for the new camera.
                Dim oNewCameraInstallChange = New PlusDataTransfer.cInstallChangeDR With {.Action = PlusDataTransfer.eInstallChangeType.ComponentInstall, .dtChangeDate = DateTime.Now, .LocationID = m_oServiceItems.LocationID, .dtNextServiceDate = m_oServiceItems.NextServiceDate, _
                                                                               .Serial = newSerialNumber, .VehicleID = m_oServiceItems.VehicleID, .WebUserID = m_oServiceItems.WebUserID}

                oInstallChanges.Add(oNewCameraInstallChange)

                'Send to the web server new install changes
                m_oWebService.QS_ProcessInstallChanges(m_oClientData.DataWebSession, Newtonsoft.Json.JsonConvert.SerializeObject(oInstallChanges), m_oServiceItems.JurisdictionID)

                ' set the clientinfo camera serial number to the new serial number.
                m_oServiceItems.CameraSerial = newSerialNumber
                ' The new serial replaces the appointment's, so later original-device checks
                ' expect the new camera. The device's flex field and cached serial are updated to
                ' match. The server call just above is not checked for its result.
                m_oDevice.UpdateCameraInFlexField(newSerialNumber)
                m_oDevice.CameraSerialNumber = newSerialNumber

                'the camera swap must be done before the camera downloads
                ForceCameraSwap = New ServiceStepResult(True, Nothing)
                bUnitSwapped = True
            Else
                ForceCameraSwap = New ServiceStepResult(False, Nothing)
            End If

        Catch ex As Exception
            m_oDevice.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.failedTotake) + ex.ToString, False)
            ForceCameraSwap = New ServiceStepResult(False, Nothing)
        End Try

        ' This point is reached with a failed result only after an exception was caught, because
        ' Cancel and the type check return earlier. The retry calls this method again recursively.
        If (ForceCameraSwap.Result = False AndAlso
            MsgBox("Camera swap Failed. Retry?", MsgBoxStyle.YesNo, "Swap failed. Retry?") = MsgBoxResult.Yes) Then
            m_oDevice.DeviceStatusMessage("Retrying camera swap.", False)
            ForceCameraSwap = ForceCameraSwap()
        End If

        Return ForceCameraSwap
    End Function

    ''' <summary>
    ''' Relay counterpart of the camera swap: it prompts until a different, valid, non-recalled
    ''' relay is connected, then records the uninstall and install. There is no must-swap check and
    ''' no retry offer.
    ''' </summary>
    Private Function ForceRelaySwap() As ServiceStepResult

        Try

            Dim newSerialNumber As Object = m_oDevice.RelaySerialNumber
            Dim bLoop As Boolean = True
            While bLoop = True

                Dim sDisplay As String = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.relaySwapMessage1) & Me.RelayOldSerial & m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.relaySwapMessage2) & m_oDevice.RelaySerialNumber & m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.relaySwapMessage3)

                If (Me.RelayOldSerial = newSerialNumber) Then 'because uart & lrc converts serials to uppercase
                    sDisplay = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.relaySwapMessage1) & Me.RelayOldSerial & m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.swapMessageToNewDevice) & m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.relaySwapMessage3)
                End If

                Dim dialogResult As MsgBoxResult = MsgBox(sDisplay, MsgBoxStyle.OkCancel)

                If (dialogResult = MsgBoxResult.Ok) Then
                    If (m_oDevice.RelaySerialNumber = "0000000" OrElse _
                        m_oDevice.RelaySerialNumber = "00000-1") Then
                        MsgBox("Relay with invalid serial number installed. " & m_oDevice.RelaySerialNumber)
                        bLoop = True
                        Continue While
                    End If
                    If (Me.RelayOldSerial = m_oDevice.RelaySerialNumber) Then
                        MsgBox(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.selected_replacement_r) & m_oDevice.RelaySerialNumber & m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.relayReplaceWith), MsgBoxStyle.OkOnly)
                        bLoop = True
                        Continue While
                    End If

                    If (Me.RelayOldSerial <> m_oDevice.RelaySerialNumber) Then
                        If (m_oDevice.RelaySerialNumber = "0000000" OrElse _
                           m_oDevice.RelaySerialNumber = "00000-1") Then
                            MsgBox("Relay with invalid serial number installed. " & m_oDevice.RelaySerialNumber)
                            bLoop = True
                            Continue While
                        End If
                        ' A recalled relay just prompts again, with no message.
                        Dim bRecallResult As Boolean = m_oClientData.LSWebService.QS_CheckForRecall(m_oClientData.DataWebSession, m_oServiceItems.JurisdictionID, m_oDevice.RelaySerialNumber)

                        If (bRecallResult = False) Then
                            bLoop = False

                            m_oDevice.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.relaySwapped) & Me.RelayOldSerial, False)

                            m_oClientData.WriteLLF("DBG - Removed relay serial " + Me.RelayOldSerial + " installed relay serial " + m_oDevice.RelaySerialNumber)
                        Else
                            bLoop = True
                        End If
                    End If
                Else
                    bLoop = True
                    MsgBox("Relay swap aborted.")
                    Return New ServiceStepResult(False, Nothing)
                End If

            End While

            If Not bLoop Then

                Dim oInstallChanges As New List(Of PlusDataTransfer.cInstallChangeDR)

                newSerialNumber = m_oDevice.RelaySerialNumber

                Dim oOldRelayInstallchange As New PlusDataTransfer.cInstallChangeDR With {.Action = PlusDataTransfer.eInstallChangeType.ComponentUninstall, .dtChangeDate = DateTime.Now, .LocationID = m_oServiceItems.LocationID,
                                                                    .Serial = Me.RelayOldSerial, .VehicleID = m_oServiceItems.VehicleID, .WebUserID = m_oServiceItems.WebUserID}

                oInstallChanges.Add(oOldRelayInstallchange)

                'create a install change record for the new relay.
                Dim oNewRelayInstallChange = New PlusDataTransfer.cInstallChangeDR With {.Action = PlusDataTransfer.eInstallChangeType.ComponentInstall, .dtChangeDate = DateTime.Now, .LocationID = m_oServiceItems.LocationID, .dtNextServiceDate = m_oServiceItems.NextServiceDate, _
                                                                               .Serial = newSerialNumber, .VehicleID = m_oServiceItems.VehicleID, .WebUserID = m_oServiceItems.WebUserID}

                oInstallChanges.Add(oNewRelayInstallChange)

                'Send to the web server new install changes
                m_oWebService.QS_ProcessInstallChanges(m_oClientData.DataWebSession, Newtonsoft.Json.JsonConvert.SerializeObject(oInstallChanges), m_oServiceItems.JurisdictionID)

                ' set the clientinfo relay serial number to the new serial number.
                m_oServiceItems.RelaySerial = newSerialNumber
                ' The new relay serial replaces the appointment's and is written to the device's
                ' flex field and cached serial.
                m_oDevice.UpdateRelayInFlexField(newSerialNumber)
                m_oDevice.RelaySerialNumber = newSerialNumber
                Me.bUnitSwapped = True

                Return New ServiceStepResult(True, Nothing)
            Else
                Return New ServiceStepResult(False, Nothing)
            End If

        Catch ex As Exception
            m_oDevice.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.failedTotake) + ex.ToString, False)
            Return New ServiceStepResult(False, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Overwrites HSOldSerial with the handset connected on entry, and that serial is recorded as
    ''' uninstalled. ssrReturn tells SwapDevice whether the swap worked.
    ''' </summary>
    Private Function ForceHandsetSwap() As ServiceStepResult
        HSOldSerial = Me.m_oDevice.HandsetSerialNumber

        Try

            Dim newSerialNumber As Object = m_oDevice.HandsetSerialNumber
            Dim bLoop As Boolean = True

            While bLoop = True

                Dim sDisplay As String = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.handsetSwapMessage1) & Me.HSOldSerial & m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.handsetSwapMessage2) & m_oDevice.HandsetSerialNumber & m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.handsetSwapMessage3)

                If (HSOldSerial = newSerialNumber) Then 'because uart & lrc converts serials to uppercase
                    sDisplay = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.handsetSwapMessage1) & Me.HSOldSerial & m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.swapMessageToNewDevice) & m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.handsetSwapMessage3)
                End If

                Dim dialogResult As MsgBoxResult = MsgBox(sDisplay, MsgBoxStyle.OkCancel)

                If (dialogResult = MsgBoxResult.Ok) Then

                    If (m_oDevice.HandsetSerialNumber = "0000000" OrElse _
                        m_oDevice.HandsetSerialNumber = "00000-1") Then
                        MsgBox("Handset with invalid serial number installed. " & m_oDevice.HandsetSerialNumber)
                        bLoop = True
                        Continue While
                    End If
                    If (HSOldSerial = m_oDevice.HandsetSerialNumber) Then
                        MsgBox(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.selected_replacement_h) & m_oDevice.HandsetSerialNumber & m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.handsetReplacedWith), MsgBoxStyle.OkOnly)
                        bLoop = True
                        Continue While
                    End If

                    If (HSOldSerial <> m_oDevice.HandsetSerialNumber) Then
                        If (m_oDevice.HandsetSerialNumber = "0000000" OrElse _
                          m_oDevice.HandsetSerialNumber = "00000-1") Then
                            MsgBox("Handset with invalid serial number installed. " & m_oDevice.HandsetSerialNumber)
                            bLoop = True
                            Continue While

                        End If
                        ' A recalled handset just prompts again, with no message.
                        Dim bRecallResult As Boolean = m_oClientData.LSWebService.QS_CheckForRecall(m_oClientData.DataWebSession, m_oServiceItems.JurisdictionID, m_oDevice.HandsetSerialNumber)
                        If (bRecallResult = False) Then
                            bLoop = False

                            m_oDevice.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.handsetSwapped) & HSOldSerial, False)

                            m_oClientData.WriteLLF("DBG - Removed handset serial " + Me.HSOldSerial + " installed handset serial " + m_oDevice.HandsetSerialNumber)
                        Else
                            bLoop = True
                        End If
                    End If
                Else
                    bLoop = True
                    MsgBox("HAndset swap aborted.")
                    Me.ssrReturn = False
                    Return New ServiceStepResult(False, Nothing)
                End If

            End While

            If Not bLoop Then

                Dim oInstallChanges As New List(Of PlusDataTransfer.cInstallChangeDR)
                newSerialNumber = m_oDevice.HandsetSerialNumber

                Dim oOldHandsetInstallchange As New PlusDataTransfer.cInstallChangeDR With {.Action = PlusDataTransfer.eInstallChangeType.ComponentUninstall, .dtChangeDate = DateTime.Now, .LocationID = m_oServiceItems.LocationID,
                                                                    .Serial = Me.HSOldSerial, .VehicleID = m_oServiceItems.VehicleID, .WebUserID = m_oServiceItems.WebUserID}

                oInstallChanges.Add(oOldHandsetInstallchange)

                'create a install change record for the new handset.
                Dim oNewHandsetInstallChange = New PlusDataTransfer.cInstallChangeDR With {.Action = PlusDataTransfer.eInstallChangeType.ComponentInstall, .dtChangeDate = DateTime.Now, .LocationID = m_oServiceItems.LocationID, .dtNextServiceDate = m_oServiceItems.NextServiceDate, _
                                                                               .Serial = newSerialNumber, .VehicleID = m_oServiceItems.VehicleID, .WebUserID = m_oServiceItems.WebUserID}

                oInstallChanges.Add(oNewHandsetInstallChange)

                'Send to the web server new install changes
                m_oWebService.QS_ProcessInstallChanges(m_oClientData.DataWebSession, Newtonsoft.Json.JsonConvert.SerializeObject(oInstallChanges), m_oServiceItems.JurisdictionID)

                ' set the clientinfo handset serial number to the new serial number.
                m_oServiceItems.HandsetSerial = newSerialNumber
                ' The new handset serial replaces the appointment's and is written to the device's
                ' flex field and cached serial.
                m_oDevice.UpdateHandsetInFlexField(newSerialNumber)
                m_oDevice.HandsetSerialNumber = newSerialNumber
                Me.ssrReturn = True
                ForceHandsetSwap = New ServiceStepResult(True, Nothing)
                Me.bUnitSwapped = True

                ' Same last-known-information rule as the constructor, applied to the newly fitted
                ' handset.
                If (m_oDevice.HandsetOnlyState = False) Then
                    If (m_oDevice.HandsetFirmwareVersion >= 11180 AndAlso m_oDevice.CameraConnected = False) Then
                        m_oDevice.ClearLastKnownInfo()
                    End If
                End If

                Return ForceHandsetSwap
            Else
                Me.ssrReturn = False
                Return New ServiceStepResult(False, Nothing)
            End If

        Catch ex As Exception
            m_oDevice.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.failedTotake) + ex.ToString, False)
            Me.ssrReturn = False
            Return New ServiceStepResult(False, Nothing)
        End Try

    End Function

    ''' <summary>
    ''' Reports whether the client is in a camera fee group. Either of the two literal camera
    ''' serials gives False without asking, and a failed lookup also gives False. DownloadEventLog
    ''' and MustSwapCamera receive this value.
    ''' </summary>
    Private Function IsCameraAttached() As Boolean
        Dim bInCameraFeeGroup As Boolean = False
        If (m_oServiceItems.CameraSerial = "00000-1" OrElse m_oServiceItems.CameraSerial = "0000000") Then
            Return False
        End If

        PlusClientData.WSUtils.WSRetry(Sub()
                                           bInCameraFeeGroup = m_oWebService.QS_CheckForCameraFeeGroup(m_oClientData.DataWebSession, m_oServiceItems.ClientID, m_oClientData.LoginDR.WebUserID, m_oServiceItems.JurisdictionID)
                                       End Sub, 3, 3000)
        Return bInCameraFeeGroup
    End Function

    ''' <summary>
    ''' Decides after a one-second pause whether the connected camera must be replaced. The camera
    ''' is bad when the device says it must be swapped, given the fee group result, or when the
    ''' server reports it recalled. Steps reads the bCameraBad field rather than this return value.
    ''' </summary>
    Private Function CheckForBadCamera() As Boolean

        'attempt to swap or do a recall

        'Check for recall

        'Do cam must for new camera before download. Must put this somewhere else for a change.
        Dim aInstallChanges = New List(Of PlusDataTransfer.cInstallChangeDR)
        System.Threading.Thread.Sleep(1000)
        bCameraBad = False

        If (m_oDevice.MustSwapCamera(IsCameraAttached) = True) Then 'Done to handle older camera fee groups
            bCameraBad = True

        ElseIf (m_oClientData.LSWebService.QS_CheckForRecall(m_oClientData.DataWebSession, m_oServiceItems.JurisdictionID, m_oDevice.CameraSerialNumber)) Then

            bCameraBad = True

        ElseIf (Me.m_sOldCameraSerial = m_oDevice.CameraSerialNumber AndAlso _
                m_oClientData.LSWebService.QS_CheckForRecall(m_oClientData.DataWebSession, m_oServiceItems.JurisdictionID, m_oDevice.CameraSerialNumber)) Then

            bCameraBad = True

        Else
            If (Me.m_sOldCameraSerial <> m_oDevice.CameraSerialNumber AndAlso m_oDevice.MustSwapCamera(IsCameraAttached) = False) Then
                'We need to clear out the last swap after the installchange
                m_oClientData.WriteLLF("DBG - Removed camera serial " + Me.m_sOldCameraSerial + " installed camera serial " + m_oDevice.CameraSerialNumber)
                bCameraBad = False
            End If

            Return bCameraBad
        End If
    End Function


    ''' <summary>
    ''' Uses the local business layer rather than the web service. Returns True when any current
    ''' install on the device's vehicle, meaning one with no removal date, is of a camera unit type.
    ''' </summary>
    Public Function IsCameraInstalled() As Boolean

        Dim oBusUnit As New PlusBusi.cUnit(m_oClientData.GetJurInfo(), m_oClientData.m_oAppConfig)

        Dim lCameraInstallList As List(Of PlusDataTransfer.cInstallDR) = (From device In New PlusBusi.cInstall(m_oClientData.GetJurInfo(), m_oClientData.m_oAppConfig).GetAllVehicleInstalls(m_oDevice.VehicleID)
                                                                          Where Not device.RemDate.HasValue
                                                                          Select device).ToList()


        For Each oInstallDR In lCameraInstallList
            If (oBusUnit.GetUnitTypeByUnitTypeID(oInstallDR.UnitID, m_oClientData.LoginDR.WebUserID).IsCamera()) Then
                Return True
            End If
        Next
        Return False
    End Function


    ' Check the unit type of the device and only let installable devices be installed. 
    Private m_bCameraTypeCheck As Boolean = False
    ''' <summary>
    ''' Filled by CameraTypeCheck and read by ForceCameraSwap's error message; it is Nothing until
    ''' the first check.
    ''' </summary>
    Private m_oServiceableDeviceTypes As List(Of cUnit_RegionUnitTypeBrandServiceXrefDR) = Nothing

    ''' <summary>
    ''' Reloads the jurisdiction's serviceable unit types on every call, then looks up the serial's
    ''' unit type. Returns True when any listed entry has that ID, whether or not the entry is a
    ''' camera.
    ''' </summary>
    Public Function CameraTypeCheck(sSerialNumber As String) As Boolean
        m_oServiceableDeviceTypes = Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of PlusDataTransfer.cUnit_RegionUnitTypeBrandServiceXrefDR))(m_oClientData.LSWebService.GetUnitTypesForJurisdiction(m_oClientData.DataWebSession, m_oClientData.GetJurisdictionID()))

        Dim iUnitType As Integer = m_oClientData.LSWebService.IID_GetUnitType(sSerialNumber, m_oClientData.GetJurisdictionID())
        For Each oServiceableDeviceTypeDR In Me.m_oServiceableDeviceTypes
            If oServiceableDeviceTypeDR.UnitTypeID = iUnitType Then
                Return True
            End If
        Next
        Return False
    End Function

#End Region

End Class
