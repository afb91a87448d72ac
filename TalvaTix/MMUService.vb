' Runs a maintenance service on a connected FC250 device as an ordered list of steps, and reports
' each step's progress and outcome to an IMMUServiceView. When the view raises ServiceStarted,
' RunService powers the unit down, then runs every step in order and stops at the first one whose
' result is Fail. The protected and public step functions each return a ServiceStepResult, and
' they share state through the device object, the service arguments in m_oServiceItems and the
' m_sDownloadedLogPath field. Device events for failures, calibration results and progress are
' forwarded to the web service or to the view. The event log steps encrypt the device's log cache,
' send it over SFTP, move it to an archive folder and record each outcome as a quick-service log
' item.
Imports System.ComponentModel
Imports System.Text
Imports System.IO
Imports System.Drawing.Imaging
Imports PlusDeviceHandler.Device
Imports PlusDeviceHandler.Device.eLineNumber
Imports PlusClientData
Imports System.ServiceModel
Imports PlusBusi.cManifestDir
Imports LSA_DeviceCommon
Imports MelmeVan
Imports ComponentGo.Reporting
Imports System.Threading
Imports PlusCommon
Imports SerDeviceComm

Partial Public MustInherit Class MMUService
    Inherits ServiceBase

    ''' <summary>
    ''' Gets and sets an FC250 device for this class
    ''' </summary>
    Protected WithEvents m_oDevice As PlusDeviceHandler.FC250
    ''' <summary>
    ''' Receives step names, progress, state text and message boxes, and raises ServiceStarted,
    ''' which starts the whole run.
    ''' </summary>
    Protected WithEvents m_view As IMMUServiceView
    Protected m_oClientData As PlusClientData.IClientData
    ''' <summary>
    ''' Used only by UploadQSLog; every other web call goes through m_oClientData.LSWebService.
    ''' </summary>
    Protected m_oWebService As PlusClientData.GalvoNia.ILSWebService
    ''' <summary>
    ''' Holds the client, location, appointment and serial values the steps read; ConnectNewDevice
    ''' overwrites its serials when a replacement unit is accepted, so later steps read the new
    ''' serials.
    ''' </summary>
    Protected m_oServiceItems As PlusDeviceHandler.Device.MMUServiceArgs

    ''' <summary>
    ''' Path of the downloaded event log that the DownloadEventLog* steps share; empty means the
    ''' next such step must download from the device, and each of them resets it to empty after its
    ''' upload attempt.
    ''' </summary>
    Private m_sDownloadedLogPath As String = ""

    ''' <summary>
    ''' Set to True by ReferencePhoto once a photo step succeeds; nothing in this class sets it back
    ''' to False.
    ''' </summary>
    Public photoSuccess As Boolean = False
    ''' <summary>
    ''' Backing value for NextServiceDate; assigning Nothing to a Date gives Date.MinValue, not a
    ''' null.
    ''' </summary>
    Public dtNSD As Date = Nothing
    ''' <summary>
    ''' Set only after every step has passed, just after ServiceFinishSuccess is raised.
    ''' </summary>
    Public serviceSuccess As Boolean = False

    Public Property NextServiceDate As Date
        Get
            Return dtNSD
        End Get
        Set(value As Date)
            dtNSD = value
        End Set
    End Property

    ''' <summary>
    ''' Public field that backs ParentForm, so callers can also set it directly without the
    ''' property.
    ''' </summary>
    Public m_oParentForm As System.Windows.Forms.Form
    Public Property ParentForm As System.Windows.Forms.Form
        Get
            Return m_oParentForm
        End Get
        Set(value As System.Windows.Forms.Form)
            m_oParentForm = value
        End Set
    End Property

    ''' <summary>
    ''' The device fills sSelfTestErrors with its messages, and on a failed test they become the
    ''' result details that RunService prints, one per line, in its failure message box.
    ''' </summary>
    Protected Function SelfTest() As ServiceStepResult
        Dim sSelfTestErrors As List(Of String) = New List(Of String)
        Dim bSelfTestResult As Boolean = m_oDevice.SelfTest(False, sSelfTestErrors)

        If bSelfTestResult Then
            Return New ServiceStepResult(eServiceStepResult.Success, Nothing)
        Else
            Return New ServiceStepResult(eServiceStepResult.Fail, sSelfTestErrors)
        End If
    End Function

    ''' <summary>
    ''' Captures the sampler's firmware version and revision before and after the repository update
    ''' so it can tell whether firmware was actually written, then reports the current versions to
    ''' the web service whatever the update result was.
    ''' </summary>
    Protected Function FirmwareUpdateCheck() As ServiceStepResult
        Dim bRes As Boolean = True
        Dim oRev As UnifiedBusiness.FirmwareRevision.FirmwareRevisionRepository = Nothing

        Dim iSamplerRevBeforeUpdate As Integer = 0
        Dim iSamplerFWBeforeUpdate As Integer = 0

        Dim iSamplerRevAftUpdate As Integer = 0
        Dim iSamplerFWAftUpdate As Integer = 0

        ' Without a sampler board both the before and after values stay 0, so the event log clear
        ' below never runs for a handset-only unit.
        If m_oDevice.SamplerBoardConnected Then
            iSamplerFWBeforeUpdate = m_oDevice.PAMV3SamplerBoardFirmwareVersion
            iSamplerRevBeforeUpdate = m_oDevice.GetPAMv3ControllerFirmwareRevisionID
        End If

        Dim fwUpdateResult As PlusDeviceHandler.Device.eFirmwareUpdateResult
        ' If the repository of firmware revisions can't be loaded, the step fails without trying
        ' an update; any update result other than Failed, such as no update needed, counts as
        ' success.
        If UnifiedLocalRepository.UnifiedLocalRepositoryManager.GetFirmwareRevisionsFromRepository(oRev) Then
            fwUpdateResult = m_oDevice.CheckForFirmwareUpdateFromRepository(oRev)
            bRes = fwUpdateResult <> PlusDeviceHandler.Device.eFirmwareUpdateResult.Failed
        Else
            bRes = False
        End If

        If m_oDevice.SamplerBoardConnected Then
            iSamplerFWAftUpdate = m_oDevice.PAMV3SamplerBoardFirmwareVersion
            iSamplerRevAftUpdate = m_oDevice.GetPAMv3ControllerFirmwareRevisionID
        End If

        'Clear Event Log if transferred firmware version
        If (iSamplerFWAftUpdate <> iSamplerFWBeforeUpdate) OrElse (iSamplerRevAftUpdate <> iSamplerRevBeforeUpdate) Then
            ' For example, a sampler that reports version 12 before and 13 after gets its event
            ' log cleared; if both numbers are unchanged, the log is kept.
            m_oDevice.ClearEventLog()
        End If

        ' A sampler-equipped unit reports its sampler and base as PAMv3 device types; otherwise
        ' the handset and base are reported as MMU types, each with its own serial and version.
        If m_oDevice.SamplerBoardConnected Then
            m_oClientData.LSWebService.UpdateFirmwareVersion(m_oClientData.DataWebSession, m_oClientData.GetJurisdictionID, m_oDevice.PAMV3SamplerBoardSerialNumber, cFirmwareUpdateDR.eWebDeviceType.PAMv3Sampler, m_oDevice.PAMV3SamplerBoardFirmwareVersion.ToString)
            m_oClientData.LSWebService.UpdateFirmwareVersion(m_oClientData.DataWebSession, m_oClientData.GetJurisdictionID, m_oDevice.MMUBaseSerialNumber, cFirmwareUpdateDR.eWebDeviceType.PAMv3Base, m_oDevice.MMUBaseFirmwareVersion.ToString)
        Else
            m_oClientData.LSWebService.UpdateFirmwareVersion(m_oClientData.DataWebSession, m_oClientData.GetJurisdictionID, m_oDevice.HandsetSerialNumber, cFirmwareUpdateDR.eWebDeviceType.MMUHandset, m_oDevice.HandsetFirmwareVersion.ToString)
            m_oClientData.LSWebService.UpdateFirmwareVersion(m_oClientData.DataWebSession, m_oClientData.GetJurisdictionID, m_oDevice.MMUBaseSerialNumber, cFirmwareUpdateDR.eWebDeviceType.MMUBase, m_oDevice.MMUBaseFirmwareVersion.ToString)
        End If

        If bRes Then
            Return New ServiceStepResult(True, Nothing)
        Else
            Return New ServiceStepResult(False, Nothing)
        End If
    End Function

    ''' <summary>
    ''' Has no declared return type, so it returns Object, though every path returns a
    ''' ServiceStepResult. With a cell app connected it waits five seconds, starts the options
    ''' transfer and checks the result; the firmware-failure flag is cleared only when that check
    ''' passes, or straight away when no cell app is connected.
    ''' </summary>
    Protected Function PAMVerifyOptions()
        If m_oDevice.CellAppConnected Then
            Threading.Thread.Sleep(5000)
            m_oDevice.StartPamV2OptionsTransfer()
            If Not m_oDevice.PAMVerifyOptions Then Return New ServiceStepResult(False, Nothing)
            m_oDevice.V2FWUpdateFailureClear()
            Return New ServiceStepResult(True, Nothing)
        Else
            m_oDevice.V2FWUpdateFailureClear()
            Return New ServiceStepResult(True, Nothing)
        End If
    End Function

    ''' <summary>
    ''' Runs only when the web service enables the wireless check for this location and
    ''' jurisdiction; otherwise it shows a status message and returns Skip, which RunService treats
    ''' as a pass and continues.
    ''' </summary>
    Protected Function WirelessDataCheck() As ServiceStepResult
        If m_oClientData.LSWebService.GetEnableWirelessCheckMMU(m_oClientData.DataWebSession, m_oServiceItems.LocationID, m_oClientData.GetJurisdictionID) Then
            ' The data-check dialog is shown only for wireless-capable devices whose connection is
            ' not OFF, but the server query below runs even when the dialog was not shown.
            If m_oDevice.SupportsWireless Then
                If Not m_oDevice.GetWirelessConnectionState() = L250_DLL.L250.WirelessConnectionState.OFF Then
                    Dim fDataCheck As New fMMUWirelessDataCheck(m_oDevice)
                    fDataCheck.ShowDialog()
                End If
            End If

            Dim hasWirelessData As Boolean
            ' A cell-app device is looked up by its base serial under "PAMV2", and any other
            ' device by its PAM serial under "MMU"; the step's result is whatever the server query
            ' returns.
            If m_oDevice.CellAppConnected Then
                hasWirelessData = m_oClientData.LSWebService.CheckForWirelessData(m_oClientData.DataWebSession, m_oClientData.GetJurisdictionID, m_oDevice.MMUBaseSerialNumber, 30, "PAMV2")
            Else
                hasWirelessData = m_oClientData.LSWebService.CheckForWirelessData(m_oClientData.DataWebSession, m_oClientData.GetJurisdictionID, m_oDevice.PAMSerialNumber, 30, "MMU")
            End If

            Return New ServiceStepResult(hasWirelessData, Nothing)
        Else
            m_oDevice.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.textPamServiceNoWirelessCheck), False)
            Return New ServiceStepResult(eServiceStepResult.Skip, Nothing)
        End If
    End Function

    ''' <summary>
    ''' Records two install changes that share one record object: the first uses the sampler or
    ''' handset serial, and the second reuses the record with the base serial. Only the second
    ''' call's result is returned; the serviceItems argument is not read.
    ''' </summary>
    Protected Function SendInstallChange(serviceItems As PlusDeviceHandler.Device.MMUServiceArgs, installChangeType As PlusDataTransfer.eInstallChangeType) As Boolean
        'record install change in db
        Dim installChange As New PlusDataTransfer.cInstallChangeDR

        installChange.Action = installChangeType
        installChange.ClientID = m_oServiceItems.ClientID
        installChange.dtChangeDate = DateTime.Now
        ' Gives the last second of the day 30 days ahead; for example, at 14:00 on day N, adding
        ' 31 days, truncating to midnight and subtracting one second gives 23:59:59 on day N+30.
        installChange.dtNextServiceDate = DateTime.Now.AddDays(31).Date.AddSeconds(-1)
        installChange.LocationID = m_oServiceItems.LocationID
        'install change MMUHS when MMU, PV3S when PAMv3. Base serial sent with a second install change below.
        installChange.Serial = IIf(m_oDevice.SamplerBoardConnected, m_oDevice.PAMV3SamplerBoardSerialNumber, m_oDevice.HandsetSerialNumber)
        installChange.VehicleID = "0"
        installChange.WebUserID = m_oClientData.LoginDR.WebUserID

        ' The result of this first call is not checked; only the base serial record below decides
        ' the return value.
        m_oClientData.LSWebService.RecordInstallChange(m_oClientData.DataWebSession, m_oClientData.GetJurisdictionID, installChange)
        'Send Base Serial
        installChange.Serial = m_oDevice.MMUBaseSerialNumber
        Return m_oClientData.LSWebService.RecordInstallChange(m_oClientData.DataWebSession, m_oClientData.GetJurisdictionID, installChange)

    End Function

    ''' <summary>
    ''' Prefers the cell-app camera. If the cell app is not connected, the status is refreshed once
    ''' and checked again, and only if it is still missing does the step fall back to the older
    ''' camera dialog inside a retry. Any exception shows a message and fails the step.
    ''' </summary>
    Protected Function ReferencePhoto() As ServiceStepResult
        Try
            If Not m_oDevice.CellAppConnected Then
                m_oDevice.ForceNewCellAppStatus()
            End If
            ' On the cell-app path the step succeeds once the dialog closes; whether a photo was
            ' saved is not checked here.
            If m_oDevice.CellAppConnected Then
                Dim fCam As New fCameraV2(Nothing, m_oClientData)
                If m_oDevice.CellAppConnected Then
                    fCam.ClientID = m_oServiceItems.ClientID
                    fCam.SetDeviceObject(m_oDevice)
                    fCam.ShowDialog()
                End If
                photoSuccess = True
                Return New ServiceStepResult(eServiceStepResult.Success, Nothing)
            Else
                'if original attempt fails, retry 2 more times, otherwise, fail out
                If Not PlusDeviceHandler.Utils.Retry(Function(iRetries As Short) As Boolean
                                                         ' Each attempt opens a new camera form, which is
                                                         ' shown only when a camera or HMB is connected; an
                                                         ' attempt fails unless a photo was saved, and for
                                                         ' sampler-equipped units it also fails unless
                                                         ' ProcessUploadImage succeeds.
                                                         Dim oCamera As New fCamera(Nothing, m_oClientData)
                                                         If m_oDevice.CameraConnected Or m_oDevice.HmbConnected Then
                                                             oCamera.ClientID = m_oServiceItems.ClientID
                                                             oCamera.SetDeviceObject(m_oDevice)
                                                             oCamera.ShowDialog()
                                                         End If
                                                         If Not oCamera.PhotoSaved Then Return False
                                                         ' Moves the view halfway, 50 percent, between taking
                                                         ' the photo and uploading it.
                                                         m_view.UpdateProgress(50, "", eServiceStepResult.InProcess)
                                                         Return If(m_oDevice.SamplerBoardConnected, ProcessUploadImage(), True)
                                                     End Function, 3, 0) Then
                    ' Reached only after every attempt allowed by Retry has returned False.
                    MessageBox.Show(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.textServicePictureFailed))
                    Return New ServiceStepResult(eServiceStepResult.Fail, Nothing)
                Else
                    photoSuccess = True
                    Return New ServiceStepResult(eServiceStepResult.Success, Nothing)
                End If
            End If
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.textMMUReferencePhotoProblem))
            Return New ServiceStepResult(eServiceStepResult.Fail, Nothing)
        End Try

    End Function

    ''' <summary>
    ''' Any exception from setting the port or starting the connection becomes a plain failed result
    ''' with no details, so RunService shows its no-details failure message.
    ''' </summary>
    Protected Function StartWdmsConnection() As ServiceStepResult
        Try
            'Set wdms server port number
            m_oDevice.MMU_SetServerPort()

            'Start an MMU internet connection to WDMS server http://<domain>:<port#>
            m_oDevice.MMU_StartWdmsConnection()
            Return New ServiceStepResult(True, Nothing)
        Catch ex As Exception
            Return New ServiceStepResult(False, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Marks the appointments kept for this client for today's date using the fixed task list
    ''' below; exceptions are swallowed, so this step never fails.
    ''' </summary>
    Protected Function MarkAppointmentsKept() As ServiceStepResult
        Try
            Dim tasks As New List(Of Integer) From {290, 291, 292, 293}
            m_oClientData.LSWebService.MarkAppointmentsKeptForDate(m_oClientData.DataWebSession, m_oClientData.GetJurisdictionID, "client", m_oServiceItems.ClientID, tasks, DateTime.Now)
        Catch ex As Exception

        End Try

        Return New ServiceStepResult(True, Nothing)
    End Function

    ''' <summary>
    ''' The device's clock sync Boolean is passed straight through as the step result.
    ''' </summary>
    Protected Function SyncClock() As ServiceStepResult
        Return New ServiceStepResult(m_oDevice.SyncClock, Nothing)
    End Function

    ''' <summary>
    ''' Reads the current picture from the device, encodes it as JPEG in memory and uploads the
    ''' bytes as the client's reference image. It returns False if there is no picture or if every
    ''' upload attempt fails, and in that case it shows a message that matches the last failure.
    ''' </summary>
    Private Function ProcessUploadImage() As Boolean
        m_oDevice.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.textUploadImage))
        Dim oImage As Drawing.Image = m_oDevice.GetPicture
        If oImage Is Nothing Then Return False
        Dim oMemStream As New MemoryStream()
        oImage.Save(oMemStream, ImageFormat.Jpeg)

        ' Starts as Success and is overwritten by each attempt inside the lambda, so after the
        ' retries it holds the last attempt's result, which the Select below uses to pick the
        ' message.
        Dim iResult As PlusDomain.MMUReferenceImageUploadResult = PlusDomain.MMUReferenceImageUploadResult.Success

        'if original attempt fails, retry 2 more times, otherwise, fail out
        If Not PlusDeviceHandler.Utils.Retry(Function(iRetries As Short) As Boolean
                                                 ' The same in-memory JPEG bytes are sent on every
                                                 ' attempt; ToArray returns the whole stream,
                                                 ' whatever its position.
                                                 iResult = m_oClientData.LSWebService.UploadReferenceImage(m_oClientData.DataWebSession, m_oClientData.GetJurisdictionID, m_oServiceItems.ClientID, oMemStream.ToArray())
                                                 Return iResult = PlusDomain.MMUReferenceImageUploadResult.Success
                                             End Function) Then
            Select Case iResult
                Case PlusDomain.MMUReferenceImageUploadResult.PhotoTooLarge
                    MessageBox.Show(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.textMMUReferencePhotoTooLarge))
                Case PlusDomain.MMUReferenceImageUploadResult.JurisdictionDisabled
                    MessageBox.Show(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.textMMUReferencePhotoDisabled))
                Case PlusDomain.MMUReferenceImageUploadResult.IncorrectFormat
                    MessageBox.Show(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.textMMUReferencePhotoBadFormat))
                Case Else
                    MessageBox.Show(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.textMMUReferencePhotoUploadFail))
            End Select

            Return False
        End If
        Return True

    End Function

    ''' <summary>
    ''' Raised only when every step has passed, before the web service is told the service is
    ''' complete.
    ''' </summary>
    Public Event ServiceFinishSuccess(sender As Object)
    ''' <summary>
    ''' Connects if needed, powers the unit down, then runs the steps in order. A step with no run
    ''' method counts as a failure. Any result other than Fail, including Skip and FailWithContinue,
    ''' lets the loop go on. The first Fail runs ServiceFailureActions, shows the collected details,
    ''' powers down and returns FAILED. Success shows a message, writes to the device log, raises
    ''' ServiceFinishSuccess and, when online, records the service as complete.
    ''' </summary>
    Private Function RunService() As eDeviceReturnValue

        If Not m_oDevice.IsConnected Then
            m_oDevice.Connect("", "", False, True, True, False)
        End If

        m_oDevice.PowerDownUnit() 'ensure device is disconnected
        m_view.SetDeviceStateText(String.Format(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.textMMUServiceInitializing), Me.Name))
        ' Lets the form repaint the initializing text, because the steps run on this same thread.
        Application.DoEvents()

' Jump target for the endpoint-not-found retry: going back here restarts the loop from the first
' step, so steps that already ran will run again.
startService:

        For Each [step] In Steps
            m_oDevice.DeviceStatusMessage(String.Format(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.textRunningServiceStep), Me.Name, [step].Name), False)
            ' The step's Description is shown when it has one, and its Name otherwise.
            m_view.SetDeviceStateText(If([step].Description Is Nothing, [step].Name, [step].Description))
            m_view.UpdateProgress(0, [step].Name, eServiceStepResult.InProcess)

            Dim result As ServiceStepResult
            If [step].RunMethod IsNot Nothing Then
                Try
                    [step].Run()
                    result = [step].Result
                Catch ex As ServiceModel.EndpointNotFoundException
                    ' A missing WCF endpoint gets its own handling: Yes reruns every step, and No
                    ' leaves the function at once, without the failure handling, power-down or
                    ' disconnect below.
                    If DialogResult.Yes = MessageBox.Show(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.textServiceManagerNotRunning), m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.textServiceManagerNotRunningTitle), MessageBoxButtons.YesNo) Then
                        GoTo startService 're-run ALL the steps
                    Else
                        result = New ServiceStepResult(False, Nothing)
                        Exit Function
                    End If
                Catch ex As Exception
                    ' Any other exception is turned into a failed result whose single detail is
                    ' the full exception text, so it reaches the failure message box.
                    result = New ServiceStepResult(False, New List(Of String) From {ex.ToString()})
                End Try
            Else
                result = New ServiceStepResult(False, Nothing)
            End If

            m_view.UpdateProgress(100, [step].Name, result.Result)

            If result.Result = PlusDeviceHandler.Device.eServiceStepResult.Fail Then
                'for failures, log level and details, and show details.  For success, just log level.
                m_view.SetDeviceStateText(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.textServiceStepFailure))

                Dim sb As New StringBuilder()
                ' A failure with no details, either Nothing or an empty list, gets a one-line
                ' message naming the step; otherwise a header line is followed by one line for
                ' each detail.
                If result.Details Is Nothing OrElse Not result.Details.Any Then
                    sb.AppendLine(String.Format(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.textServiceStepNoDetailsFailure), [step].Name))
                Else
                    sb.AppendLine(String.Format(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.textServiceStepFailureMessageBoxHeader), [step].Name))
                    For Each detail In result.Details
                        sb.AppendLine(detail)
                    Next
                End If

                'if any steps fail, run the service failure actions
                ServiceFailureActions()

                'show the failure to the user
                m_view.ShowMessageBox(sb.ToString)
                ' The unit is powered down, not disconnected, on the failure path; only the
                ' success path calls Disconnect here.
                m_oDevice.PowerDown()
                Return eDeviceReturnValue.FAILED
            End If
        Next

        'notify user of success by updating the log, and show a message to the user
        m_view.SetDeviceStateText(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.textServiceCompleteSuccess))
        m_view.ShowMessageBox(String.Format(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.textServiceCompleteSuccessMessage), Me.Name))
        m_oDevice.WriteLLF(Me.Name & " Complete", True)
        RaiseEvent ServiceFinishSuccess(Me)
        serviceSuccess = True
        ' The completion record is sent only when the client reports being online; offline runs
        ' still count as a success.
        If m_oClientData.IsOnline Then
            'update installation status
            m_oClientData.LSWebService.UpdateVehicleLastServiceComplete(m_oClientData.DataWebSession, m_oServiceItems.ClientID, DateTime.Now, m_oServiceItems.LocationID, m_oServiceItems.ServiceID, m_oClientData.LoginDR.WebUserID, m_oClientData.GetJurisdictionID)
        End If

        m_oDevice.Disconnect()

        Return eDeviceReturnValue.SUCCESS

    End Function

    ''' <summary>
    ''' Asks the technician to swap in a replacement unit and reconnects, repeating until the
    ''' connected unit's serials differ from the recorded ones and the server reports it as
    ''' deinstalled. If the server returns no install status, an exception is thrown, which
    ''' RunService turns into a failure carrying the exception text.
    ''' </summary>
    Protected Function ConnectNewDevice() As ServiceStepResult
        Dim iRetries As Object = 0
        ' The loop continues while the sampler serial (or handset serial) still equals the
        ' recorded one, or while the base serial equals the recorded one and iRetries is at most
        ' 3; the count is compared only in that second part of the condition.
        While IIf(m_oDevice.SamplerBoardConnected, m_oDevice.PAMV3SamplerBoardSerialNumber = m_oServiceItems.PAMV3_SamplerBoardSerial, m_oDevice.HandsetSerialNumber = m_oServiceItems.MMU_HandsetSerial) Or (m_oDevice.MMUBaseSerialNumber = m_oServiceItems.MMU_BaseSerial And iRetries <= 3)
            m_oDevice.Disconnect()
            m_view.ShowMessageBox(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.textConnectNewMMUDevice))
            m_oDevice.Connect("", "", False, True, True, False)

            ' Queries the server with the newly connected unit's sampler or handset serial, its
            ' base serial and its PAM serial.
            Dim oInstallStatus As PlusDataTransfer.ClientMMUInstallDR = m_oClientData.LSWebService.GetMMUInstallStatus(m_oClientData.DataWebSession, m_oClientData.GetJurisdictionID, IIf(m_oDevice.SamplerBoardConnected, m_oDevice.PAMV3SamplerBoardSerialNumber, m_oDevice.HandsetSerialNumber), m_oDevice.MMUBaseSerialNumber, m_oDevice.PAMSerialNumber)

            If oInstallStatus Is Nothing Then Throw New Exception("Web service did not return an install status.")

            'Verify the connected device's serials differ from the current unit and that a deinstall has been recorded.
            If Not IIf(m_oDevice.SamplerBoardConnected, m_oDevice.PAMV3SamplerBoardSerialNumber = m_oServiceItems.PAMV3_SamplerBoardSerial, m_oDevice.HandsetSerialNumber = m_oServiceItems.MMU_HandsetSerial) And m_oDevice.MMUBaseSerialNumber <> m_oServiceItems.MMU_BaseSerial And oInstallStatus.InstallStatus = PlusDomain.InstallStatusID.Deinstall Then
                ' Accepted only when the sampler or handset serial and the base serial both differ
                ' from the recorded ones and the status is Deinstall; the recorded serials then
                ' take the new unit's values, so later steps that read m_oServiceItems see the
                ' replacement.
                If m_oDevice.SamplerBoardConnected Then
                    m_oServiceItems.MMU_BaseSerial = m_oDevice.MMUBaseSerialNumber
                    m_oServiceItems.PAMV3_SamplerBoardSerial = m_oDevice.PAMV3SamplerBoardSerialNumber
                Else
                    m_oServiceItems.MMU_BaseSerial = m_oDevice.MMUBaseSerialNumber
                    m_oServiceItems.MMU_HandsetSerial = m_oDevice.HandsetSerialNumber
                End If
                Return New ServiceStepResult(True, Nothing)
            End If

            ' Reached when the unit is not accepted; for example, if the same base serial stays
            ' connected, passes with iRetries 0 to 3 run, and the fifth check ends the loop with a
            ' failed result.
            iRetries += 1
        End While
        Return New ServiceStepResult(False, Nothing)
    End Function

    ''' <summary>
    ''' Calibrates with the service's calibration info through Retry; the step passes only when an
    ''' attempt returns Success.
    ''' </summary>
    Protected Function Calibration() As ServiceStepResult
        Dim bCalDevice As Boolean

        bCalDevice = PlusDeviceHandler.Utils.Retry(Function(attemptsLeft)
                                                       Dim calibrationResult As eCalibrationResult = m_oDevice.Calibrate(m_oServiceItems.CalibrationInfo)
                                                       Select Case calibrationResult
                                                           Case eCalibrationResult.Success
                                                               Return True

                                                           ' A full-scale blank gas failure returns False like
                                                           ' any other failure; the comment below explains why
                                                           ' it is kept as a separate case.
                                                           Case eCalibrationResult.FullScaleBlankGasFailure
                                                               ' in this situation, the unit must be factory serviced.
                                                               attemptsLeft = 0
                                                               Return False

                                                           ' The retrying text is shown only while attemptsLeft
                                                           ' is above zero, so the last failed attempt does not
                                                           ' claim another retry is coming.
                                                           Case Else
                                                               'if last attempt and fail occurred, do NOT allow user to proceed with other service elements!
                                                               If attemptsLeft > 0 Then
                                                                   m_view.SetDeviceStateText(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.textCalibrationFail) & ". " & m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.textRetryingDeviceAction))
                                                               End If
                                                               Return False
                                                       End Select
                                                   End Function, 3, 0)

        Return New ServiceStepResult(bCalDevice, Nothing)
    End Function

    ''' <summary>
    ''' Records each device failure on the web service with appointment 0 and the current location;
    ''' if recording throws, the user sees a message box and the exception goes no further.
    ''' </summary>
    Private Sub m_oDevice_DeviceFailure(sender As Object, e As PlusDeviceHandler.Device.DeviceFailureArgs)
        Try
            Dim oDeviceFailureDR As New PlusBusi.cDeviceFailureDR
            oDeviceFailureDR.DeviceFailureDT = Date.Now
            oDeviceFailureDR.AppointmentID = 0
            oDeviceFailureDR.LocationID = m_oClientData.GetLocationIDCur
            Dim sDeviceFailureMsg As String = e.message
            ' The detail is appended only when present; for example, message "X" with detail "Y"
            ' is stored as "X - Y", and with an empty detail as "X".
            If Not String.IsNullOrEmpty(e.detail) Then
                sDeviceFailureMsg &= " - " & e.detail
            End If
            oDeviceFailureDR.Message = sDeviceFailureMsg

            oDeviceFailureDR.SerialNumber = e.FailedDeviceSerial
            m_oClientData.LSWebService.RecordDeviceFailure(m_oClientData.DataWebSession, m_oClientData.GetJurisdictionID, oDeviceFailureDR, m_oClientData.LoginDR.WebUserID)
        Catch ex As Exception
            MessageBox.Show(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.textMMUServiceDeviceFailureException))
        End Try

    End Sub

    ''' <summary>
    ''' Records each calibration result the device reports, as QSService does it.
    ''' </summary>
    Private Sub m_oDevice_CalibrateResult(sender As Object, e As PlusDeviceHandler.Device.CalibrateResultArgs)
        ' The record is filled from the event arguments and from the device's current Baseline and
        ' Rise, and it always uses the handset serial. Any exception is written to the client log
        ' and not rethrown, so the device's event is not interrupted.
        Dim oCalibration As New PlusDataTransfer.cCalibrationDR
        Try
            oCalibration.VehicleID = m_oDevice.VehicleID
            oCalibration.LocationID = m_oClientData.SettingsGeneral.LocationID
            oCalibration.CalibrationTypeID = e.iTestType
            oCalibration.Base = m_oDevice.Baseline
            oCalibration.Rise = m_oDevice.Rise
            oCalibration.Result = e.dBrValue * 1000 'must be in milli BR for the web service
            oCalibration.Serial = m_oDevice.HandsetSerialNumber
            oCalibration.CalibrationDT = DateTime.Now
            ' Scaled by 1000 like Result, so a solution value of 0.020 is stored as 20.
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
    ''' Forwards device progress to the view as an in-process update with no step name; the event
    ''' log steps also call it directly to show 50 percent.
    ''' </summary>
    Private Sub m_oDevice_UpdateProgress(sender As Object, e As ProgressChangedEventArgs)
        m_view.UpdateProgress(e.ProgressPercentage, "", eServiceStepResult.InProcess)
    End Sub

    ''' <summary>
    ''' Runs the whole service synchronously in the view's event handler, then reports the handset
    ''' and base firmware versions whatever the outcome was. A failure in that report is shown as a
    ''' device status message, and the device is disconnected at the end on either path.
    ''' </summary>
    Private Sub m_view_ServiceStarted(sender As Object, e As EventArgs)
        Dim oResult As eDeviceReturnValue = RunService()

        Try
            m_oClientData.LSWebService.UpdateFirmwareVersion(m_oClientData.DataWebSession, m_oClientData.GetJurisdictionID, m_oDevice.HandsetSerialNumber, cFirmwareUpdateDR.eWebDeviceType.MMUHandset, m_oDevice.HandsetFirmwareVersion.ToString)
            m_oClientData.LSWebService.UpdateFirmwareVersion(m_oClientData.DataWebSession, m_oClientData.GetJurisdictionID, m_oDevice.MMUBaseSerialNumber, cFirmwareUpdateDR.eWebDeviceType.MMUBase, m_oDevice.MMUBaseFirmwareVersion.ToString)
        Catch ex As Exception
            m_oDevice.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.textMMUServiceUpdateFirmwareVersionException) & ex.ToString, False)
        End Try

        m_oDevice.Disconnect()
    End Sub

    ''' <summary>
    ''' Stores the collaborators, sets up the view and binds the step names, then attaches the
    ''' device and view handlers.
    ''' </summary>
    Protected Sub New(device As PlusDeviceHandler.FC250, view As IMMUServiceView, clientData As PlusClientData.IClientData, serviceItems As PlusDeviceHandler.Device.MMUServiceArgs, ByVal webService As PlusClientData.GalvoNia.ILSWebService)
        m_oDevice = device
        m_view = view
        m_oClientData = clientData
        m_oServiceItems = serviceItems
        m_oWebService = webService

        m_view.SetupDisplay(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.textMMUServicesTitle))
        ' GetStepNames is called while this base constructor runs, so it runs before the body of a
        ' derived class's constructor.
        m_view.BindSteps(GetStepNames)

        ' Handlers are attached to the objects passed in here; assigning m_oDevice or m_view a
        ' different object later would not move these AddHandler subscriptions to it.
        AddHandler m_oDevice.DeviceFailure, AddressOf m_oDevice_DeviceFailure
        AddHandler m_oDevice.CalibrateResult, AddressOf m_oDevice_CalibrateResult
        AddHandler m_oDevice.UpdateProgress, AddressOf m_oDevice_UpdateProgress
        AddHandler m_view.ServiceStarted, AddressOf m_view_ServiceStarted
    End Sub

    ''' <summary>
    ''' The device's Boolean from applying the service provider info becomes the step result, with
    ''' no details on failure.
    ''' </summary>
    Protected Function SetServiceProvider() As ServiceStepResult
        If m_oDevice.SetServiceProvider(m_oServiceItems.ServiceProviderInfo) Then
            Return New ServiceStepResult(True, Nothing)
        Else
            Return New ServiceStepResult(False, Nothing)
        End If
    End Function

    ''' <summary>
    ''' Hook that RunService calls after the first failed step and before the failure message and
    ''' power-down; here it does nothing, and derived classes can override it.
    ''' </summary>
    Protected Overridable Sub ServiceFailureActions()

    End Sub

    ''' <summary>
    ''' Downloads the event log unless a path is already held, stamps the device's log cache with
    ''' the client and appointment data and the MMU service type, and writes the encrypted cache
    ''' over the downloaded file. The file is then uploaded and archived. A failed download returns
    ''' Fail and stops the run, while a failed upload returns FailWithContinue, which RunService
    ''' lets continue.
    ''' </summary>
    Public Function DownloadEventLog() As ServiceStepResult
        If m_sDownloadedLogPath = "" Then
            Dim sPath As String = ""
            ' sPath is filled in by the device download, and a download result other than Success
            ' ends the step before the cache is touched.
            If m_oDevice.DownloadEventLog(m_oServiceItems.ServiceID, False, sPath, False, True, True, False, Nothing, False, False, False).result <> PlusDeviceHandler.Device.eEventLogDownloadResult.Success Then Return New ServiceStepResult(False)
            m_sDownloadedLogPath = sPath
        End If

        'setup log object
        With m_oDevice.m_oEventLogCache
            ' The cache belongs to the device object, so these values stay on it after the step
            ' and are read again by UploadEventLogToServer for the archive file name.
            .ClientFirstName = m_oServiceItems.ClientFirstName
            .ClientMiddleName = m_oServiceItems.ClientMiddleName
            .ClientLastName = m_oServiceItems.ClientLastName
            .ClientID = CStr(m_oServiceItems.ClientID)
            .VehicleID = CStr(m_oServiceItems.VehicleID)
            .TechnicianComments = ""
            .ClientComments = ""
            .Tampering = False
            .TamperComments = ""
            ' The odometer is set to 1 and the tamper and comment fields are blanked, since this
            ' step has no technician input.
            .Odometer = 1
            .JurisdictionID = m_oServiceItems.JurisdictionID
            .isPamLog = True
            .AppointmentID = m_oServiceItems.AppointmentID

            .PAMV3ControllerSerialNumber = m_oDevice.PAMSerialNumber
            .PAMV3SamplerSerialNumber = m_oDevice.PAMV3SamplerBoardSerialNumber
            .ServiceType = eSvcType.MMU
        End With

        ' The downloaded file is deleted so that the encrypted cache can be written to the same
        ' path below.
        If File.Exists(m_sDownloadedLogPath) Then File.Delete(m_sDownloadedLogPath)

        ' From here on the path holds the encrypted log, and that is the file sent over SFTP.
        cEventLogSerializable.EncryptEventlog(m_oDevice.m_oEventLogCache, m_sDownloadedLogPath)

        m_oDevice_UpdateProgress(Me, New ProgressChangedEventArgs(50, eServiceStepResult.InProcess))

        ' The path is cleared on both branches, so a later DownloadEventLog* step downloads again
        ' from the device.
        If Not UploadEventLogToServer(m_sDownloadedLogPath, PlusDomain.QSServiceStepID.ExportPAMEventlog) Then
            QSDebugLog(m_oServiceItems.ClientID, "PAM eventlog failed to upload to server. Leaving in logs folder.", m_oServiceItems.PAMV3_SamplerBoardSerial, m_oServiceItems.AppointmentID)
            m_oDevice.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.textMMUServiceSavePamEventLogFailure), False) 'LS13
            m_sDownloadedLogPath = ""
            Return New ServiceStepResult(eServiceStepResult.FailWithContinue)
        Else
            m_sDownloadedLogPath = "" 'reset 
            Return New ServiceStepResult(True)
        End If
    End Function

#Region " Event Log Download "
    ''' <summary>
    ''' Same flow as DownloadEventLog, but the cache is tagged with the MMUInstall service type; a
    ''' path already held is reused without a new download.
    ''' </summary>
    Public Function DownloadEventLogInstall() As ServiceStepResult

        'return existing eventlog if it was loaded in by a reset
        If m_sDownloadedLogPath = "" Then
            Dim sPath As String = ""
            If m_oDevice.DownloadEventLog(m_oServiceItems.ServiceID, False, sPath, False, True, True, False, Nothing, False, False, False).result <> PlusDeviceHandler.Device.eEventLogDownloadResult.Success Then Return New ServiceStepResult(False)
            m_sDownloadedLogPath = sPath
        End If

        'setup log object
        With m_oDevice.m_oEventLogCache
            .ClientFirstName = m_oServiceItems.ClientFirstName
            .ClientMiddleName = m_oServiceItems.ClientMiddleName
            .ClientLastName = m_oServiceItems.ClientLastName
            .ClientID = CStr(m_oServiceItems.ClientID)
            .VehicleID = CStr(m_oServiceItems.VehicleID)
            .TechnicianComments = ""
            .ClientComments = ""
            .Tampering = False
            .TamperComments = ""
            .Odometer = 1
            .JurisdictionID = m_oServiceItems.JurisdictionID
            .isPamLog = True
            .AppointmentID = m_oServiceItems.AppointmentID

            .PAMV3ControllerSerialNumber = m_oDevice.PAMSerialNumber
            .PAMV3SamplerSerialNumber = m_oDevice.PAMV3SamplerBoardSerialNumber
            .ServiceType = eSvcType.MMUInstall
        End With

        If File.Exists(m_sDownloadedLogPath) Then File.Delete(m_sDownloadedLogPath)

        cEventLogSerializable.EncryptEventlog(m_oDevice.m_oEventLogCache, m_sDownloadedLogPath)

        m_oDevice_UpdateProgress(Me, New ProgressChangedEventArgs(50, eServiceStepResult.InProcess))

        If Not UploadEventLogToServer(m_sDownloadedLogPath, PlusDomain.QSServiceStepID.ExportPAMEventlog) Then
            QSDebugLog(m_oServiceItems.ClientID, "PAM eventlog failed to upload to server. Leaving in logs folder.", m_oServiceItems.PAMV3_SamplerBoardSerial, m_oServiceItems.AppointmentID)
            m_oDevice.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.textMMUServiceSavePamEventLogFailure), False) 'LS13
            m_sDownloadedLogPath = ""
            Return New ServiceStepResult(eServiceStepResult.FailWithContinue)
        Else
            m_sDownloadedLogPath = "" 'reset 
            Return New ServiceStepResult(True)
        End If
    End Function

    ''' <summary>
    ''' Same flow as DownloadEventLog, but the cache is tagged with the MMUMonitor service type.
    ''' </summary>
    Public Function DownloadEventLogMonitor() As ServiceStepResult

        'return existing eventlog if it was loaded in by a reset
        If m_sDownloadedLogPath = "" Then
            Dim sPath As String = ""
            If m_oDevice.DownloadEventLog(m_oServiceItems.ServiceID, False, sPath, False, True, True, False, Nothing, False, False, False).result <> PlusDeviceHandler.Device.eEventLogDownloadResult.Success Then Return New ServiceStepResult(False)
            m_sDownloadedLogPath = sPath
        End If

        'setup log object
        With m_oDevice.m_oEventLogCache
            .ClientFirstName = m_oServiceItems.ClientFirstName
            .ClientMiddleName = m_oServiceItems.ClientMiddleName
            .ClientLastName = m_oServiceItems.ClientLastName
            .ClientID = CStr(m_oServiceItems.ClientID)
            .VehicleID = CStr(m_oServiceItems.VehicleID)
            .TechnicianComments = ""
            .ClientComments = ""
            .Tampering = False
            .TamperComments = ""
            .Odometer = 1
            .JurisdictionID = m_oServiceItems.JurisdictionID
            .isPamLog = True
            .AppointmentID = m_oServiceItems.AppointmentID

            .PAMV3ControllerSerialNumber = m_oDevice.PAMSerialNumber
            .PAMV3SamplerSerialNumber = m_oDevice.PAMV3SamplerBoardSerialNumber
            .ServiceType = eSvcType.MMUMonitor
        End With

        If File.Exists(m_sDownloadedLogPath) Then File.Delete(m_sDownloadedLogPath)

        cEventLogSerializable.EncryptEventlog(m_oDevice.m_oEventLogCache, m_sDownloadedLogPath)

        m_oDevice_UpdateProgress(Me, New ProgressChangedEventArgs(50, eServiceStepResult.InProcess))

        If Not UploadEventLogToServer(m_sDownloadedLogPath, PlusDomain.QSServiceStepID.ExportPAMEventlog) Then
            QSDebugLog(m_oServiceItems.ClientID, "PAM eventlog failed to upload to server. Leaving in logs folder.", m_oServiceItems.PAMV3_SamplerBoardSerial, m_oServiceItems.AppointmentID)
            m_oDevice.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.textMMUServiceSavePamEventLogFailure), False) 'LS13
            m_sDownloadedLogPath = ""
            Return New ServiceStepResult(eServiceStepResult.FailWithContinue)
        Else
            m_sDownloadedLogPath = "" 'reset 
            Return New ServiceStepResult(True)
        End If
    End Function

    ''' <summary>
    ''' Same flow as DownloadEventLog, but the cache is tagged with the SecurityRecall service type.
    ''' </summary>
    Public Function DownloadEventLogEarlyRecallReset() As ServiceStepResult

        'return existing eventlog if it was loaded in by a reset
        If m_sDownloadedLogPath = "" Then
            Dim sPath As String = ""
            If m_oDevice.DownloadEventLog(m_oServiceItems.ServiceID, False, sPath, False, True, True, False, Nothing, False, False, False).result <> PlusDeviceHandler.Device.eEventLogDownloadResult.Success Then Return New ServiceStepResult(False)
            m_sDownloadedLogPath = sPath
        End If

        'setup log object
        With m_oDevice.m_oEventLogCache
            .ClientFirstName = m_oServiceItems.ClientFirstName
            .ClientMiddleName = m_oServiceItems.ClientMiddleName
            .ClientLastName = m_oServiceItems.ClientLastName
            .ClientID = CStr(m_oServiceItems.ClientID)
            .VehicleID = CStr(m_oServiceItems.VehicleID)
            .TechnicianComments = ""
            .ClientComments = ""
            .Tampering = False
            .TamperComments = ""
            .Odometer = 1
            .JurisdictionID = m_oServiceItems.JurisdictionID
            .isPamLog = True
            .AppointmentID = m_oServiceItems.AppointmentID

            .PAMV3ControllerSerialNumber = m_oDevice.PAMSerialNumber
            .PAMV3SamplerSerialNumber = m_oDevice.PAMV3SamplerBoardSerialNumber
            .ServiceType = eSvcType.SecurityRecall
        End With

        If File.Exists(m_sDownloadedLogPath) Then File.Delete(m_sDownloadedLogPath)

        cEventLogSerializable.EncryptEventlog(m_oDevice.m_oEventLogCache, m_sDownloadedLogPath)

        m_oDevice_UpdateProgress(Me, New ProgressChangedEventArgs(50, eServiceStepResult.InProcess))

        If Not UploadEventLogToServer(m_sDownloadedLogPath, PlusDomain.QSServiceStepID.ExportPAMEventlog) Then
            QSDebugLog(m_oServiceItems.ClientID, "PAM eventlog failed to upload to server. Leaving in logs folder.", m_oServiceItems.PAMV3_SamplerBoardSerial, m_oServiceItems.AppointmentID)
            m_oDevice.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.textMMUServiceSavePamEventLogFailure), False) 'LS13
            m_sDownloadedLogPath = ""
            Return New ServiceStepResult(eServiceStepResult.FailWithContinue)
        Else
            m_sDownloadedLogPath = "" 'reset 
            Return New ServiceStepResult(True)
        End If
    End Function

    ''' <summary>
    ''' Same flow as DownloadEventLog, but the cache is tagged with the Interlock_Ex service type.
    ''' </summary>
    Public Function DownloadEventLogInterlockExchange() As ServiceStepResult

        'return existing eventlog if it was loaded in by a reset
        If m_sDownloadedLogPath = "" Then
            Dim sPath As String = ""
            If m_oDevice.DownloadEventLog(m_oServiceItems.ServiceID, False, sPath, False, True, True, False, Nothing, False, False, False).result <> PlusDeviceHandler.Device.eEventLogDownloadResult.Success Then Return New ServiceStepResult(False)
            m_sDownloadedLogPath = sPath
        End If

        'setup log object
        With m_oDevice.m_oEventLogCache
            .ClientFirstName = m_oServiceItems.ClientFirstName
            .ClientMiddleName = m_oServiceItems.ClientMiddleName
            .ClientLastName = m_oServiceItems.ClientLastName
            .ClientID = CStr(m_oServiceItems.ClientID)
            .VehicleID = CStr(m_oServiceItems.VehicleID)
            .TechnicianComments = ""
            .ClientComments = ""
            .Tampering = False
            .TamperComments = ""
            .Odometer = 1
            .JurisdictionID = m_oServiceItems.JurisdictionID
            .isPamLog = True
            .AppointmentID = m_oServiceItems.AppointmentID

            .PAMV3ControllerSerialNumber = m_oDevice.PAMSerialNumber
            .PAMV3SamplerSerialNumber = m_oDevice.PAMV3SamplerBoardSerialNumber
            .ServiceType = eSvcType.Interlock_Ex
        End With

        If File.Exists(m_sDownloadedLogPath) Then File.Delete(m_sDownloadedLogPath)

        cEventLogSerializable.EncryptEventlog(m_oDevice.m_oEventLogCache, m_sDownloadedLogPath)

        m_oDevice_UpdateProgress(Me, New ProgressChangedEventArgs(50, eServiceStepResult.InProcess))

        If Not UploadEventLogToServer(m_sDownloadedLogPath, PlusDomain.QSServiceStepID.ExportPAMEventlog) Then
            QSDebugLog(m_oServiceItems.ClientID, "PAM eventlog failed to upload to server. Leaving in logs folder.", m_oServiceItems.PAMV3_SamplerBoardSerial, m_oServiceItems.AppointmentID)
            m_oDevice.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.textMMUServiceSavePamEventLogFailure), False) 'LS13
            m_sDownloadedLogPath = ""
            Return New ServiceStepResult(eServiceStepResult.FailWithContinue)
        Else
            m_sDownloadedLogPath = "" 'reset 
            Return New ServiceStepResult(True)
        End If
    End Function

    ''' <summary>
    ''' Same flow as DownloadEventLog, but the cache is tagged with the MMUDeInstall service type.
    ''' </summary>
    Public Function DownloadEventLogDeInstall() As ServiceStepResult

        'return existing eventlog if it was loaded in by a reset
        If m_sDownloadedLogPath = "" Then
            Dim sPath As String = ""
            If m_oDevice.DownloadEventLog(m_oServiceItems.ServiceID, False, sPath, False, True, True, False, Nothing, False, False, False).result <> PlusDeviceHandler.Device.eEventLogDownloadResult.Success Then Return New ServiceStepResult(False)
            m_sDownloadedLogPath = sPath
        End If

        'setup log object
        With m_oDevice.m_oEventLogCache
            .ClientFirstName = m_oServiceItems.ClientFirstName
            .ClientMiddleName = m_oServiceItems.ClientMiddleName
            .ClientLastName = m_oServiceItems.ClientLastName
            .ClientID = CStr(m_oServiceItems.ClientID)
            .VehicleID = CStr(m_oServiceItems.VehicleID)
            .TechnicianComments = ""
            .ClientComments = ""
            .Tampering = False
            .TamperComments = ""
            .Odometer = 1
            .JurisdictionID = m_oServiceItems.JurisdictionID
            .isPamLog = True
            .AppointmentID = m_oServiceItems.AppointmentID

            .PAMV3ControllerSerialNumber = m_oDevice.PAMSerialNumber
            .PAMV3SamplerSerialNumber = m_oDevice.PAMV3SamplerBoardSerialNumber
            .ServiceType = eSvcType.MMUDeInstall
        End With

        If File.Exists(m_sDownloadedLogPath) Then File.Delete(m_sDownloadedLogPath)

        cEventLogSerializable.EncryptEventlog(m_oDevice.m_oEventLogCache, m_sDownloadedLogPath)

        m_oDevice_UpdateProgress(Me, New ProgressChangedEventArgs(50, eServiceStepResult.InProcess))

        If Not UploadEventLogToServer(m_sDownloadedLogPath, PlusDomain.QSServiceStepID.ExportPAMEventlog) Then
            QSDebugLog(m_oServiceItems.ClientID, "PAM eventlog failed to upload to server. Leaving in logs folder.", m_oServiceItems.PAMV3_SamplerBoardSerial, m_oServiceItems.AppointmentID)
            m_oDevice.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.textMMUServiceSavePamEventLogFailure), False) 'LS13
            m_sDownloadedLogPath = ""
            Return New ServiceStepResult(eServiceStepResult.FailWithContinue)
        Else
            m_sDownloadedLogPath = "" 'reset 
            Return New ServiceStepResult(True)
        End If
    End Function

    ''' <summary>
    ''' Sends the file at sEventLogPath to the SFTP server named in the application settings, then
    ''' moves it into the offline archive folder and sends a quick-service log item for each
    ''' outcome. It returns False when the upload or the archive move throws, or when the connection
    ''' does not come up. A file left out of the archive without an exception is reported only in
    ''' the log item, and the function still returns True.
    ''' </summary>
    Private Function UploadEventLogToServer(ByVal sEventLogPath As String, ByVal oServiceStepID As PlusDomain.QSServiceStepID) As Boolean
        ' All four SFTP values come from the application settings; the password setting is passed
        ' through cCrypt.Decrypt first, and the port must parse as an Integer or CInt throws
        ' before the Try below.
        Dim sshUser As String = System.Configuration.ConfigurationManager.AppSettings.Item("QS_SFTPUser")
        Dim sshPassword As String = cCrypt.Decrypt(System.Configuration.ConfigurationManager.AppSettings.Item("QS_SFTPPassword"))
        Dim sftpPort As String = System.Configuration.ConfigurationManager.AppSettings.Item("QS_SFTPPort")
        Dim sftpHost As String = System.Configuration.ConfigurationManager.AppSettings.Item("QS_SFTPAddress")

        Dim sftp As New Renci.SshNet.SftpClient(sftpHost, CInt(sftpPort), sshUser, sshPassword)

        Try

            Dim LogHash As String

            sftp.Connect()

            If Not sftp.IsConnected Then
                Return False
            End If

            'Upload log to SFTP server
            Using fs = New FileStream(sEventLogPath, FileMode.Open)
                ' The file is uploaded under its bare file name, in 4 KB chunks, to the default
                ' directory of the SFTP account.
                sftp.BufferSize = 4 * 1024    ' set buffer size
                sftp.UploadFile(fs, Path.GetFileName(sEventLogPath))
            End Using

            sftp.Disconnect()
            sftp.Dispose()

            ' The hash is computed after the upload and is not used further in this method.
            LogHash = GetFileHash(sEventLogPath)

        Catch ex As Exception
            ' Any SFTP or file error is reported as an upload failure; the log item's serial set
            ' here is replaced in UploadQSLog.
            Dim qsLogItem As New PlusBusi.cQuickService.QuickServiceLogItem
            qsLogItem.AppointmentID = m_oServiceItems.AppointmentID
            qsLogItem.ClientID = m_oServiceItems.ClientID
            qsLogItem.QSServiceStepID = oServiceStepID
            qsLogItem.QSServiceStepResultDetails = "There was an error trying to upload the PAM eventlog to the server for processing."
            qsLogItem.QSServiceStepResultID = Nothing
            qsLogItem.Serial = m_oServiceItems.MMU_BaseSerial
            UploadQSLog(qsLogItem)

            Return False
        End Try


        Try
            ' Get the archive directory for eventlogs
            Dim manifestDir As New PlusBusi.cManifestDir(m_oClientData.GetJurInfo, m_oClientData.GetOfflineDir)
            ' The archive folder comes from the jurisdiction's manifest under the offline
            ' directory, and the file keeps the name held in the device's event log cache.
            Dim archivedLogDir As String = manifestDir.GetManifestItemPath("archive2\\")

            ' Move log to correct archive directory
            Dim finalDestination As String = Path.Combine(archivedLogDir, m_oDevice.m_oEventLogCache.FileName)
            If Not Directory.Exists(Path.GetDirectoryName(finalDestination)) Then Directory.CreateDirectory(Path.GetDirectoryName(finalDestination))
            ' The move happens only if the source still exists and the destination does not, so an
            ' existing archived file with the same name is never overwritten and the source file
            ' then stays where it was.
            If IO.File.Exists(sEventLogPath) AndAlso Not File.Exists(finalDestination) Then File.Move(sEventLogPath, finalDestination)

            ' Success is judged by whether the destination exists, so a file that was already
            ' archived under that name also counts as saved.
            Dim QSLogSuccess As Boolean = IO.File.Exists(finalDestination)
            Dim qsLogItem As New PlusBusi.cQuickService.QuickServiceLogItem
            qsLogItem.AppointmentID = m_oServiceItems.AppointmentID
            qsLogItem.ClientID = m_oServiceItems.ClientID
            qsLogItem.QSServiceStepID = oServiceStepID
            qsLogItem.QSServiceStepResultDetails = If(QSLogSuccess, "The PAM eventlog was saved to the archive successfully", "The PAM eventlog did not successfully save to the archive")
            qsLogItem.QSServiceStepResultID = Nothing
            qsLogItem.Serial = m_oServiceItems.MMU_BaseSerial
            UploadQSLog(qsLogItem)

        Catch ex As Exception
            ' An error during the archive move is shown to the user and logged, and it makes the
            ' whole upload report False even though the SFTP transfer finished.
            MessageBox.Show(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.textMMUServicesMoveToArchive))

            Dim qsLogItem As New PlusBusi.cQuickService.QuickServiceLogItem
            qsLogItem.AppointmentID = m_oServiceItems.AppointmentID
            qsLogItem.ClientID = m_oServiceItems.ClientID
            qsLogItem.QSServiceStepID = oServiceStepID
            qsLogItem.QSServiceStepResultDetails = "There was an error trying to save the PAM eventlog to the archive"
            qsLogItem.QSServiceStepResultID = Nothing
            qsLogItem.Serial = m_oServiceItems.MMU_BaseSerial
            UploadQSLog(qsLogItem)
            Return False
        End Try

        Return True
    End Function
#End Region

#Region " Service Date Methods "
    ''' <summary>
    ''' Writes the next service date from the service arguments to the device through Retry; any
    ''' exception becomes a status message and a failed step.
    ''' </summary>
    Public Function SetServiceDateMonitor() As ServiceStepResult 'Added to align with "Device Services"
        Try
            'Set the date for end of service.

            If PlusDeviceHandler.Utils.Retry(Function(iRetries As Short) m_oDevice.SetServiceDate(m_oServiceItems.MMU_NextServiceDate), 3, 0) Then
                Return New ServiceStepResult(eServiceStepResult.Success, Nothing)
            Else
                Return New ServiceStepResult(eServiceStepResult.Fail, Nothing)
            End If

        Catch ex As Exception
            m_oDevice.DeviceStatusMessage("Setting the service date was not successful.", False)
            Return New ServiceStepResult(eServiceStepResult.Fail, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Sets the device's service date to one minute before midnight seven days ago; for example,
    ''' run on day N, midnight of day N-7 minus one minute gives 23:59 on day N-8. Any exception
    ''' becomes a status message and a failed step.
    ''' </summary>
    Public Function SetServiceDateDeinstall() As ServiceStepResult 'Added to align with "Device Services"
        Try
            'Set the date for end of service.

            If PlusDeviceHandler.Utils.Retry(Function(iRetries As Short) m_oDevice.SetServiceDate(DateTime.Now.Date.AddDays(-7).AddMinutes(-1)), 3, 0) Then
                Return New ServiceStepResult(eServiceStepResult.Success, Nothing)
            Else
                Return New ServiceStepResult(eServiceStepResult.Fail, Nothing)
            End If

        Catch ex As Exception
            m_oDevice.DeviceStatusMessage("Setting the service date was not successful.", False)
            Return New ServiceStepResult(eServiceStepResult.Fail, Nothing)
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Returns the MD5 of the file's contents as uppercase hex, two characters per byte, so 16
    ''' bytes give 32 characters; for example, byte 10 becomes "0A". The file is opened read-only
    ''' with shared read access.
    ''' </summary>
    Public Function GetFileHash(filename As String) As String
        Using md5 = New System.Security.Cryptography.MD5CryptoServiceProvider()
        Using strm As FileStream = New FileStream(filename, _
                        FileMode.Open, FileAccess.Read, FileShare.Read, _
                        8192)
        ' ComputeHash reads the stream to the end and stores the digest in md5.Hash, which the
        ' loop below formats.
        md5.ComputeHash(strm)
        Dim hash = md5.Hash
        Dim sb = New StringBuilder()
        For Each b In hash
            sb.Append(String.Format("{0:X2}", b))
        Next
        strm.Close()
        Return sb.ToString()
        End Using
        End Using
    End Function

    ''' <summary>
    ''' Has no declared return type and returns nothing. It stamps the item with jurisdiction,
    ''' serial, user and time, sends it as JSON and swallows any exception, so a logging failure
    ''' never breaks a step.
    ''' </summary>
    Public Function UploadQSLog(ByVal logItem As PlusBusi.cQuickService.QuickServiceLogItem)
        logItem.JurisdictionID = m_oServiceItems.JurisdictionID
        ' This replaces any serial set by the caller, so every quick-service log item carries the
        ' sampler board serial from the service arguments.
        logItem.Serial = m_oServiceItems.PAMV3_SamplerBoardSerial
        logItem.AddBy = m_oServiceItems.WebUserID
        logItem.AddDT = Date.Now

        Try
            Me.m_oWebService.QS_LogMessage(m_oClientData.DataWebSession, Newtonsoft.Json.JsonConvert.SerializeObject(logItem))
        Catch ex As Exception
            Dim exType As String = ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Builds a quick-service log item for a free-text debug message, with step ID 0 unless one is
    ''' given, and sends it through UploadQSLog, which then replaces the serial passed in.
    ''' </summary>
    Private Sub QSDebugLog(lClientID As Long, sDetails As String, sSerial As String, iApptID As Integer, Optional ByVal iServiceStepID As Integer = 0)
        Dim logItem As New PlusBusi.cQuickService.QuickServiceLogItem
        logItem.AppointmentID = iApptID
        logItem.ClientID = lClientID
        logItem.QSServiceStepID = iServiceStepID
        logItem.QSServiceStepResultDetails = sDetails
        logItem.QSServiceStepResultID = Nothing
        logItem.Serial = sSerial

        UploadQSLog(logItem)
    End Sub

End Class
