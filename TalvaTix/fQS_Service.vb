' Runs one quick service for a client on a connected device and shows its progress in a form. The
' constructor binds the service's steps into a grid. When the form is shown, the step list runs on
' a BackgroundWorker while the UI thread pumps messages until the run ends. Events from the
' service and the device are marshalled back to the UI thread, where they update the grid's
' current row and the message box. A successful finish leads to e-signing, optional contractor
' invoicing and printing through web browser dialogs, and a debug menu lets token holders run
' calibration, firmware, diagnostic and event-log tasks directly on the device.
Imports System.Threading
Imports Newtonsoft.Json
Imports PlusClientData
Imports PlusDataTransfer
Imports PlusDeviceHandler
Imports PlusResource
Imports PlusWebCommon
Imports LSA_DeviceCommon
Imports PlusDomain
Public Class fQS_Service
Implements iQSServiceView

    ' Objects
    Private m_oClientData As cClientData
    Private m_oWebService As PlusClientData.GalvoNia.ILSWebService

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below receive StatusMessage, LogDownload and
    ''' ShowMessageBox. The constructor casts the passed Device with DirectCast, so anything other
    ''' than an FC250 throws InvalidCastException there.
    ''' </summary>
    Private WithEvents m_oDevice As FC250
    ''' <summary>
    ''' Raises ServiceStatusMessage, ServiceFailed, DeviceFailed, UpdateProgress and
    ''' ServiceFinishSuccess, all handled below. Its ExitServiceimmediately flag is the shared stop
    ''' signal, set by the constructor, by ServiceStarted and by form closing.
    ''' </summary>
    Private WithEvents m_oService As QSService
    ''' <summary>
    ''' The same list object as the service's Steps. Its order fixes the order of the grid rows, and
    ''' this list is what RunService receives.
    ''' </summary>
    Private m_oSteps As List(Of ServiceStep)
    ''' <summary>
    ''' Created in the constructor only when there is at least one step. Its DoWork handler runs the
    ''' whole service off the UI thread.
    ''' </summary>
    Private WithEvents StepWorker As System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' Main form, used to create browser dialogs and to hide its progress bar while printing.
    ''' </summary>
    Dim m_fMain As fMain

    ''' <summary>
    ''' Invoice data passed in by the caller. Handle_PrintDocuments reads its FeeGroupID and
    ''' Indigent flag.
    ''' </summary>
    Dim m_oQSInvoiceItems As PlusBusi.cQuickService.QSInvoiceItems


    ' member variables
    Private m_kDebugFile As String
    ''' <summary>
    ''' Grid row that progress is currently written to. It starts at row 0 in BindSteps and only
    ''' moves forward in UpdateProgress_Handler.
    ''' </summary>
    Dim m_idgvCurrentRecord As DataGridViewRow

    ' Constants
    Const k_Connections_Website = "ConnectionsWebsite"
    Const k_Connections_SSO = "account/signnow/"

    Public Event CloseServiceForm(ByVal sender As Object)
    ''' <summary>
    ''' These delegate types let a handler re-invoke itself through Control.Invoke with its own
    ''' arguments when it is raised off the UI thread.
    ''' </summary>
    Public Delegate Sub InterlockStatusCallback(ByVal sender As Object, ByVal ea As Device.StatusMessageEventArgs)

    ''' <summary>
    ''' Used by Handle_PrintDocuments. ServiceFailed_Handler_Callback below also serves
    ''' DeviceFailed_Handler, because the two handlers share the same signature.
    ''' </summary>
    Public Delegate Sub PrintDocuments_Handler_Callback(ByVal sender As Object, ByVal e As QSService.ServiceStatusArgs)

    Public Delegate Sub ServiceFailed_Handler_Callback(ByVal sender As Object, ByVal e As QSService.ServiceStatusArgs)


    ''' <summary>
    ''' Stores the collaborators, hands the form to the device as its parent, and binds the step
    ''' grid. The QB security token decides which controls and debug menu items are enabled; Load
    ''' and ServiceStarted adjust them again later.
    ''' </summary>
    Public Sub New(ByVal ClientData As cClientData, ByVal WebService As GalvoNia.ILSWebService, ByVal device As Device, ByVal service As QSService, ByVal mainForm As fMain, ByVal QSInvoiceItems As PlusBusi.cQuickService.QSInvoiceItems)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        m_oClientData = ClientData
        m_oWebService = WebService
        m_oDevice = DirectCast(device, FC250)
        m_oDevice.ParentForm = Me
        m_oService = service
        m_oSteps = m_oService.Steps

        m_fMain = mainForm

        m_oQSInvoiceItems = QSInvoiceItems

        ' With no steps nothing can run. The service is told to exit and the device is
        ' disconnected before the worker, titles and grid are set up, so BindSteps is never
        ' reached with an empty list.
        If m_oSteps.Count = 0 Then
            m_oService.ExitServiceimmediately = True
            m_oDevice.Disconnect()
            Exit Sub
        End If

        Me.StepWorker = New System.ComponentModel.BackgroundWorker

        Me.Text = "Quickservice - " & m_oService.Name
        Me.tbxRunningService.Text = "Running " & m_oService.Name & " for client: "

        Me.lbClientName.Text = m_oService.ServiceItems.ClientFirstName & " " & m_oService.ServiceItems.ClientLastName
        Me.lbDeviceInfo.Text = "Handset: " & m_oDevice.HandsetSerialNumber & " || Relay: " & m_oDevice.RelaySerialNumber & " || Camera: " & m_oDevice.CameraSerialNumber

        ' Holders of the QB token get manual step execution and the auto-execute choice. Everyone
        ' else keeps only the options toggle, and the event log, firmware, calibration, wireless
        ' and device info menus are disabled for them.
        If m_oClientData.HasToken(SecTokID.QB) Then
            Me.btnMoreOptions.Enabled = True
            Me.butExecuteStep.Enabled = True
            Me.chkAutoExecute.Enabled = True
        Else
            Me.EventLogToolStripMenuItem.Enabled = False
            Me.FirmwareToolStripMenuItem.Enabled = False
            Me.CalibrateToolStripMenuItem.Enabled = False
            Me.WirelessToolStripMenuItem.Enabled = False
            Me.DeviceInfoToolStripMenuItem.Enabled = False
            Me.butExecuteStep.Enabled = False
            Me.chkAutoExecute.Enabled = False
            Me.btnMoreOptions.Enabled = True
        End If

        BindSteps(m_oSteps)

    End Sub

    ''' <summary>
    ''' Adds one grid row per step, with the step name in column 0 and progress 0 in column 1, then
    ''' points the current record at the first row. This needs at least one step, because Rows(0) on
    ''' an empty grid throws. The For Each casts each item to QSServiceStep, so a step of any other
    ''' type throws InvalidCastException.
    ''' </summary>
    Public Sub BindSteps(ByVal steps As List(Of ServiceStep))

        dgvServiceItems.Rows.Clear()

        For Each step_ As QSServiceStep In steps
            dgvServiceItems.Rows.Add(step_.Name, 0)
        Next

        m_idgvCurrentRecord = dgvServiceItems.Rows(0)

        dgvServiceItems.Columns(0).Width = 140
        Me.Refresh()

    End Sub

    ''' <summary>
    ''' ServiceStarted blocks until the worker finishes. The base OnShown therefore runs first so
    ''' the form appears, and the Execute button is disabled only after the run has ended or been
    ''' aborted.
    ''' </summary>
    Protected Overrides Sub OnShown(ByVal e As System.EventArgs)
        MyBase.OnShown(e)

        ServiceStarted()
        Me.butExecuteStep.Enabled = False

    End Sub

    ''' <summary>
    ''' Checks the handset, settles the auto-execute mode, then starts the worker and waits for it.
    ''' The wait loop sleeps 500 ms and calls DoEvents, so the UI thread keeps processing the Invoke
    ''' calls that the worker's events make. A plain blocking wait would stall every marshalled
    ''' handler. The start and completion log entries bracket the whole run.
    ''' </summary>
    Private Sub ServiceStarted() Implements iQSServiceView.ServiceStarted
        ' A serial equal to either of these two strings is treated as a bad connection. The client
        ' is told to connect the device, the service is flagged to exit, and the device is
        ' disconnected without the worker being started.
        If m_oDevice.HandsetSerialNumber = "00000-1" Or m_oDevice.HandsetSerialNumber = "-1" Then
            QSDebugLog(m_oService.ServiceItems.ClientID, "Bad handset serial. Check device connection. Terminating service.", m_oDevice.HandsetSerialNumber, m_oService.ServiceItems.AppointmentID)
            m_oDevice.DeviceStatusMessage((m_oClientData.LangResource.GetTextC(ResTextClient.ConnectDevice)), False)
            m_oService.ExitServiceimmediately = True
            m_oDevice.Disconnect()
            Return
        End If
        ' For QB token holders the prompt decides the mode: answering No to pausing between steps
        ' turns auto-execute on. Because AndAlso short-circuits, users without the token are never
        ' asked and fall into the Else; the next block then forces auto-execute on and locks the
        ' checkbox.
        If m_oClientData.HasToken(SecTokID.QB) AndAlso MsgBox((m_oClientData.LangResource.GetTextC(ResTextClient.PauseBetweenSteps)), MsgBoxStyle.YesNo) = MsgBoxResult.No Then
            chkAutoExecute.Checked = True
            m_oService.AutoExecuteSteps = True
        Else
            chkAutoExecute.Checked = False
            m_oService.AutoExecuteSteps = False
        End If
        If Not m_oClientData.HasToken(SecTokID.QB) Then
            chkAutoExecute.Checked = True
            chkAutoExecute.Enabled = False
            m_oService.AutoExecuteSteps = True
        End If

        QSDebugLog(m_oService.ServiceItems.ClientID, m_oService.Name & " started", "Handset: " & m_oDevice.HandsetSerialNumber & " || Relay: " & m_oDevice.RelaySerialNumber & " || Camera: " & m_oDevice.CameraSerialNumber, m_oService.ServiceItems.AppointmentID)
        ' RunWorkerAsync throws if the worker is already busy; here it is started once per
        ' ServiceStarted call.
        Me.StepWorker.RunWorkerAsync()
        While StepWorker.IsBusy
            Thread.Sleep(500)
            Application.DoEvents()
        End While
        QSDebugLog(m_oService.ServiceItems.ClientID, m_oService.Name & " completed", "Handset: " & m_oDevice.HandsetSerialNumber & " || Relay: " & m_oDevice.RelaySerialNumber & " || Camera: " & m_oDevice.CameraSerialNumber, m_oService.ServiceItems.AppointmentID)

    End Sub

    ''' <summary>
    ''' Runs before OnShown and sets the starting layout. Token holders see the advanced panel, with
    ''' the form 752 wide and the toggle reading &lt;&lt;&lt;. Everyone else gets a 340-wide form
    ''' with the panel hidden.
    ''' </summary>
    Private Sub fQS_Monitor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If m_oClientData.HasToken(SecTokID.QB) Then
            Me.btnMoreOptions.Enabled = True
            Me.butExecuteStep.Enabled = True
            Me.chkAutoExecute.Enabled = True
            Me.pnlAdvancedOptions.Visible = True
            Me.pnlAdvancedOptions.Enabled = True
            Me.btnMoreOptions.Text = "<<<"
            Me.Width = 752
        Else
            Me.pnlAdvancedOptions.Visible = False
            Me.pnlAdvancedOptions.Enabled = False
            Me.btnMoreOptions.Enabled = True
            Me.butExecuteStep.Enabled = False
            Me.chkAutoExecute.Enabled = False
            Me.Width = 340
        End If

    End Sub

    ''' <summary>
    ''' Toggles the advanced panel and keeps the width and arrow text paired with its visibility:
    ''' 752 with &lt;&lt;&lt; when shown, 340 with &gt;&gt;&gt; when hidden.
    ''' </summary>
    Private Sub btnMoreOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoreOptions.Click
        If Me.pnlAdvancedOptions.Visible = False Then
            Me.pnlAdvancedOptions.Visible = True
            Me.pnlAdvancedOptions.Enabled = True
            Me.btnMoreOptions.Text = "<<<"
            Me.Width = 752
        Else
            Me.pnlAdvancedOptions.Visible = False
            Me.pnlAdvancedOptions.Enabled = False
            Me.btnMoreOptions.Text = ">>>"
            Me.Width = 340
        End If
    End Sub

    Public Sub ShowMessageBox(ByVal message As String) Implements iQSServiceView.ShowMessageBox

    End Sub

    ''' <summary>
    ''' Replaces the whole text of the message box. DoEvents lets the change paint even while the UI
    ''' thread is busy, for example during the wait loop in ServiceStarted. Unlike the handlers
    ''' below, this method does not marshal, so it must be called on the UI thread.
    ''' </summary>
    Public Sub SetDeviceStateText(ByVal text As String) Implements iQSServiceView.SetDeviceStateText
        Me.tbxDeviceMessages.Text = text
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Does the same replacement as SetDeviceStateText but without pumping messages, so the new
    ''' text may not paint until the UI thread is free.
    ''' </summary>
    Public Sub SetupDisplay(ByVal text As String) Implements iQSServiceView.SetupDisplay
        Me.tbxDeviceMessages.Text = text

    End Sub
#Region "Handlers"
    ''' <summary>
    ''' Every status message is appended with a trailing newline on the form's thread through
    ''' Invoke, whichever thread raised it.
    ''' </summary>
    Private Sub ServiceStatusMessage_Handler(ByVal sender As Object, ByVal e As QSService.ServiceStatusArgs) Handles m_oService.ServiceStatusMessage
        Me.Invoke(Sub() tbxDeviceMessages.AppendText(e.message & vbNewLine))
    End Sub

    ''' <summary>
    ''' Re-enters itself on the UI thread when raised from the worker. Then, for QB token holders
    ''' only, it opens the advanced panel so the failure text is visible. The message is appended
    ''' without a newline, so the next text continues on the same line. Users without the token see
    ''' no change from this handler.
    ''' </summary>
    Private Sub ServiceFailed_Handler(ByVal sender As Object, ByVal e As QSService.ServiceStatusArgs) Handles m_oService.ServiceFailed
        If tbxDeviceMessages.InvokeRequired Then
            Dim SFHC As New ServiceFailed_Handler_Callback(AddressOf ServiceFailed_Handler)
            Me.Invoke(SFHC, New Object() {sender, e})
            Exit Sub
        End If
        If m_oClientData.HasToken(SecTokID.QB) Then
            pnlAdvancedOptions.Visible = True
            pnlAdvancedOptions.Enabled = True
            btnMoreOptions.Text = "<<<"
            Width = 752
            tbxDeviceMessages.AppendText(e.message)
        End If
    End Sub

    ''' <summary>
    ''' Follows the same flow as ServiceFailed_Handler, but for device failures. It reuses
    ''' ServiceFailed_Handler_Callback because the signatures match.
    ''' </summary>
    Private Sub DeviceFailed_Handler(ByVal sender As Object, ByVal e As QSService.ServiceStatusArgs) Handles m_oService.DeviceFailed
        If tbxDeviceMessages.InvokeRequired Then
            Dim DFHC As New ServiceFailed_Handler_Callback(AddressOf DeviceFailed_Handler)
            Me.Invoke(DFHC, New Object() {sender, e})
            Exit Sub
        End If
        If m_oClientData.HasToken(SecTokID.QB) Then
            pnlAdvancedOptions.Visible = True
            pnlAdvancedOptions.Enabled = True
            btnMoreOptions.Text = "<<<"
            Width = 752
            tbxDeviceMessages.AppendText(e.message)
        End If
    End Sub


    ''' <summary>
    ''' Writes a step's progress into the grid. When e.name is given, the current record moves to
    ''' the first row at or after it whose name matches, so earlier rows with the same name are
    ''' never revisited; an empty name keeps the current row. Example: with rows Connect, Calibrate,
    ''' Download and the current record on Connect, e.name Calibrate moves it to row 1. A Fail with
    ''' incrementStep then moves it on to Download, since the 3 rows exceed 1 + 1.
    ''' </summary>
    Private Sub UpdateProgress_Handler(ByVal sender As Object, ByVal e As QSService.ServiceProgressArgs) Handles m_oService.UpdateProgress
        If dgvServiceItems.InvokeRequired Then
            Me.Invoke(New Action(Of Object, QSService.ServiceProgressArgs)(AddressOf UpdateProgress_Handler), New Object() {sender, e})
            Exit Sub
        End If
        If Not String.IsNullOrEmpty(e.name) Then
            For Each row As DataGridViewRow In dgvServiceItems.Rows
                If row.Index >= m_idgvCurrentRecord.Index Then
                    Dim value = row.Cells(0).Value
                    If value IsNot Nothing Then
                        If e.name = value.ToString Then
                            m_idgvCurrentRecord = row
                            Exit For
                        End If
                    End If
                End If
            Next
        End If

        ' Progress is written before the result is checked, so a Skip result below overwrites it
        ' with 0.
        m_idgvCurrentRecord.Cells(1).Value = e.progress
        ' Both failure results colour the cell red. incrementStep advances to the next row only
        ' when one exists, so a failure on the last row leaves the current record where it is.
        If e.result = eServiceStepResult.Fail OrElse e.result = eServiceStepResult.FailWithContinue Then
            m_idgvCurrentRecord.Cells(1).Style.BackColor = Color.Red
            If e.incrementStep AndAlso dgvServiceItems.Rows.Count > m_idgvCurrentRecord.Index + 1 Then m_idgvCurrentRecord = dgvServiceItems.Rows(m_idgvCurrentRecord.Index + 1)
            Application.DoEvents()
        ElseIf e.result = eServiceStepResult.Skip Then
            m_idgvCurrentRecord.Cells(1).Style.BackColor = Color.LightGray
            m_idgvCurrentRecord.Cells(1).Value = 0
            Application.DoEvents()
        Else
            m_idgvCurrentRecord.Cells(1).Style.BackColor = Color.Green
            Application.DoEvents()
        End If

    End Sub

    ''' <summary>
    ''' Shows the last captured image in a separate window when the device asks for it, except for
    ''' vehicle tracking, DTC and ECM calibration services. Exceptions are written to the debug file
    ''' and logged rather than rethrown, so a display failure does not reach the code that raised
    ''' the event.
    ''' </summary>
    Private Sub m_oInterlock_LogDownload(ByVal sender As Object, ByVal ea As Device.LogDownloadArgs) _
        Handles m_oDevice.LogDownload

        Try
            If (m_oService.ServiceItems.ServiceID <> ServiceID.VehicleTracking) And (m_oService.ServiceItems.ServiceID <> ServiceID.DTC) And (m_oService.ServiceItems.ServiceID <> ServiceID.ECMCalibration) Then

                ' If this is a call from a Service, SHOW the picture
                If ea.lastImage IsNot Nothing AndAlso ea.bShowLastImage Then
                    Dim fpd As New fPictureDisplay(ea.lastImage)
                    fpd.Show()
                End If
            End If

        Catch ex As Exception
            DebugPrint("Log download exception " & ex.Message)
            m_oClientData.LogException(ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Appends device status text to the message box, re-entering itself on the UI thread when
    ''' needed. Blank or whitespace-only messages are written to the debug file only. The outer
    ''' Catch swallows anything thrown while marshalling, for example Invoke on a form whose handle
    ''' is gone.
    ''' </summary>
    Private Sub InterlockStatus(ByVal sender As Object, ByVal ea As Device.StatusMessageEventArgs) Handles m_oDevice.StatusMessage
        Try
            If tbxDeviceMessages.InvokeRequired Then
                Dim ISC As New InterlockStatusCallback(AddressOf InterlockStatus)
                Me.Invoke(ISC, New Object() {sender, ea})
            Else
                Try
                    DebugPrint(ea.sMessage)
                    If Not String.IsNullOrWhiteSpace(ea.sMessage) Then
                        ' To replace the last line, any trailing newline is removed first, then
                        ' everything from the last remaining newline, and then one newline is put
                        ' back. Example: A, newline, B, newline becomes A, newline, B, then A,
                        ' then A plus a newline, and the new message follows. If no newline
                        ' remains, LastIndexOf returns -1, Remove throws, and the inner Catch logs
                        ' the exception.
                        If ea.bReplaceLastLine Then
                            If tbxDeviceMessages.Lines.Last = String.Empty Then
                                tbxDeviceMessages.Text = tbxDeviceMessages.Text.Remove(tbxDeviceMessages.Text.LastIndexOf(Environment.NewLine))
                            End If
                            tbxDeviceMessages.Text = tbxDeviceMessages.Text.Remove(tbxDeviceMessages.Text.LastIndexOf(Environment.NewLine))
                            tbxDeviceMessages.Text = tbxDeviceMessages.Text & Environment.NewLine
                        End If

                        tbxDeviceMessages.AppendText(ea.sMessage & Environment.NewLine)
                    End If
                Catch ex As ObjectDisposedException
                    'In this case, somehow the control is already disposed even though it's checked to be still alive. 
                Catch ex As Exception
                    m_oClientData.LogException(ex, False)
                End Try
                ' Pumps messages so the appended text paints even while the UI thread is waiting
                ' for the worker.
                Application.DoEvents()
            End If
        Catch ex As Exception

        End Try
    End Sub
#End Region


    ''' <summary>
    ''' Appends a timestamped line to the debug file, only in debug mode. It creates the file's
    ''' folder when the file does not exist yet. Any exception, including one from a missing or
    ''' invalid path, is swallowed, so debug logging never interrupts the caller.
    ''' </summary>
    Private Sub DebugPrint(ByVal msg As String)
        Try

            If m_oClientData.IsDebugMode Then
                Dim ioFileInfo As New IO.FileInfo(m_kDebugFile)
                If Not ioFileInfo.Exists Then
                    IO.Directory.CreateDirectory(ioFileInfo.Directory.FullName)
                End If
                IO.File.AppendAllText(m_kDebugFile, Date.Now & " - " & msg & Environment.NewLine)
            End If

        Catch ex As Exception

        End Try
    End Sub

#Region "Debug Menu Handlers"
    ''' <summary>
    ''' Runs a calibration outside the step list. The service's UpdateProgress handler is detached
    ''' first, so progress the device reports during this call does not reach the service, and it is
    ''' reattached afterwards. The log entries pass 0 as the appointment ID; the firmware and
    ''' download handlers below follow the same detach and reattach pattern.
    ''' </summary>
    Private Sub CalibrateToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CalibrateToolStripMenuItem1.Click
        Showhourglass(Me, True)
        RemoveHandler m_oDevice.UpdateProgress, AddressOf m_oService.m_oDevice_UpdateProgress
        QSDebugLog(m_oDevice.ClientID, "Debug Calibration - Started", m_oDevice.HandsetSerialNumber, 0)
        Dim CalibrationStatus As Device.eCalibrationResult = m_oDevice.Calibrate(m_oService.calibrationProperties)
        QSDebugLog(m_oDevice.ClientID, "Debug Calibration - " & If(CalibrationStatus = Device.eCalibrationResult.Success, "Success", "Failed"), m_oDevice.HandsetSerialNumber, 0)
        AddHandler m_oDevice.UpdateProgress, AddressOf m_oService.m_oDevice_UpdateProgress
        Showhourglass(Me, False)
    End Sub

    ''' <summary>
    ''' Uses the same detach, run, log and reattach sequence as calibration, but calls StabilityTest
    ''' with the service's calibration properties. Its outcome is read through the calibration
    ''' result enum.
    ''' </summary>
    Private Sub StabilityTestToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StabilityTestToolStripMenuItem.Click
        Showhourglass(Me, True)
        RemoveHandler m_oDevice.UpdateProgress, AddressOf m_oService.m_oDevice_UpdateProgress
        QSDebugLog(m_oDevice.ClientID, "Debug Stability - Started", m_oDevice.HandsetSerialNumber, 0)
        Dim CalibrationStatus As Device.eCalibrationResult = m_oDevice.StabilityTest(m_oService.calibrationProperties)
        QSDebugLog(m_oDevice.ClientID, "Debug Stability - " & If(CalibrationStatus = Device.eCalibrationResult.Success, "Success", "Failed"), m_oDevice.HandsetSerialNumber, 0)
        AddHandler m_oDevice.UpdateProgress, AddressOf m_oService.m_oDevice_UpdateProgress
        Showhourglass(Me, False)
    End Sub

    ''' <summary>
    ''' Reports the last calibration date, or the None text when the device holds DateTime.MinValue.
    ''' After that comes one name: value line per public property of the service's calibration
    ''' properties, read by reflection. The whole block goes out through the device's status message
    ''' call.
    ''' </summary>
    Private Sub PrintCalibrationVariablesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintCalibrationVariablesToolStripMenuItem.Click
        Showhourglass(Me, True)
        Dim props = m_oService.calibrationProperties
        Dim builder As New System.Text.StringBuilder
        builder.AppendLine(String.Format(m_oClientData.LangResource.GetTextC(ResTextClient.LastCalibrationDateLabel) & " {0}", If((m_oDevice.LastCalibrationDate = DateTime.MinValue), m_oClientData.LangResource.GetTextC(ResTextClient.None), m_oDevice.LastCalibrationDate.ToShortDateString)))
        builder.AppendLine(vbNewLine & m_oClientData.LangResource.GetTextC(ResTextClient.CurrentCalibrationVariables))
        For Each prop In props.GetType.GetProperties
            builder.AppendLine(String.Format("{0}: {1}", prop.Name, prop.GetValue(props, Nothing)))
        Next
        m_oDevice.DeviceStatusMessage(builder.ToString, False)
        Showhourglass(Me, False)
    End Sub


    ''' <summary>
    ''' Opens a saved .sevt event log chosen by the user. The file text is decrypted, deserialised
    ''' from JSON, and shown in a modal report viewer with the client name and odometer stored in
    ''' the file. After the viewer closes, every image file it lists and its client image file are
    ''' deleted if present, and then the viewer is disposed.
    ''' </summary>
    Private Sub OpenFileToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenFileToolStripMenuItem.Click
        Dim kPath As String = ""
        Dim oOpenFileDialog As New OpenFileDialog
        oOpenFileDialog.Filter = "Sevt Log (*.sevt)|*.sevt"
        If oOpenFileDialog.ShowDialog() <> DialogResult.Cancel Then
            kPath = oOpenFileDialog.FileName
            ' An empty file name after a non-cancelled dialog shows the no-device-data message; a
            ' cancelled dialog does nothing.
            If kPath.Length > 0 Then
                If Not String.IsNullOrWhiteSpace(kPath) Then
                    Dim myReportViewer As New MelmeVan.fSSRS_ReportViewer(IsReportOnly:=True, bPrintMode:=True)
                    Dim RecentReadings As LSA_DeviceCommon.cEventLogSerializable
                    RecentReadings = JsonConvert.DeserializeObject(Of LSA_DeviceCommon.cEventLogSerializable)(PlusCommon.cCrypt.Decrypt(IO.File.ReadAllText(kPath)))
                    myReportViewer.ClientFirstName = RecentReadings.ClientFirstName
                    myReportViewer.ClientLastName = RecentReadings.ClientLastName
                    myReportViewer.client = m_oClientData
                    myReportViewer.eventlog = RecentReadings
                    myReportViewer.odometer = RecentReadings.Odometer
                    myReportViewer.ShowDialog(Me)

                    For Each Image As cEventLogPhotoDR In myReportViewer.images
                        If IO.File.Exists(Image.FilePath) Then IO.File.Delete(Image.FilePath)
                    Next

                    If myReportViewer.ClientImageFileName <> "" AndAlso IO.File.Exists(myReportViewer.ClientImageFileName) Then
                        IO.File.Delete(myReportViewer.ClientImageFileName)
                    End If
                    myReportViewer.Dispose()
                End If
            Else
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.NoDeviceData))
            End If
        End If

    End Sub
    ''' <summary>
    ''' Downloads the device's event log into a file and, when a path results, shows it the same way
    ''' as opening a file, but with the device's current name and odometer. bReportOnly is True for
    ''' any return value other than OK, and here it only chooses the word that gets logged. The
    ''' report is still shown whenever a path was produced.
    ''' </summary>
    Private Sub DownloadFromDeviceToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DownloadFromDeviceToolStripMenuItem.Click
        Showhourglass(Me, True)
        RemoveHandler m_oDevice.UpdateProgress, AddressOf m_oService.m_oDevice_UpdateProgress
        Dim bReportOnly As Boolean
        Dim kFilePath As String
        QSDebugLog(m_oDevice.ClientID, "Debug Download Eventlog - Started", m_oDevice.HandsetSerialNumber, 0)
        bReportOnly = (m_oDevice.DownloadEventLog(PlusDomain.EventLogServiceID.ManualDownloadReport, False, kFilePath, False, True, True, False, Nothing, False, False, False).result <> FC250.eDeviceReturnValue.OK)
        QSDebugLog(m_oDevice.ClientID, "Debug Download Eventlog - " & If(bReportOnly = False, "Success", "Failed"), m_oDevice.HandsetSerialNumber, 0)
        If kFilePath.Length > 0 AndAlso Not String.IsNullOrWhiteSpace(kFilePath) Then
            Dim myReportViewer As New MelmeVan.fSSRS_ReportViewer(IsReportOnly:=True, bPrintMode:=True)
            Dim RecentReadings As LSA_DeviceCommon.cEventLogSerializable
            RecentReadings = JsonConvert.DeserializeObject(Of LSA_DeviceCommon.cEventLogSerializable)(PlusCommon.cCrypt.Decrypt(IO.File.ReadAllText(kFilePath)))
            myReportViewer.ClientFirstName = m_oDevice.FirstName
            myReportViewer.ClientLastName = m_oDevice.LastName
            myReportViewer.client = m_oClientData
            myReportViewer.eventlog = RecentReadings
            myReportViewer.odometer = m_oDevice.Odometer
            myReportViewer.ShowDialog()
            For Each Image As cEventLogPhotoDR In myReportViewer.images
                If IO.File.Exists(Image.FilePath) Then IO.File.Delete(Image.FilePath)
            Next

            If myReportViewer.ClientImageFileName <> "" AndAlso IO.File.Exists(myReportViewer.ClientImageFileName) Then
                IO.File.Delete(myReportViewer.ClientImageFileName)
            End If
            myReportViewer.Dispose()
        End If

        AddHandler m_oDevice.UpdateProgress, AddressOf m_oService.m_oDevice_UpdateProgress
        Showhourglass(Me, False)
    End Sub

    ''' <summary>
    ''' Forces a handset firmware update with the service's progress handler detached. It logs the
    ''' outcome together with the version the device reports afterwards; the relay and camera items
    ''' below differ only in unit type and version property.
    ''' </summary>
    Private Sub HandsetToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HandsetToolStripMenuItem.Click
        Showhourglass(Me, True)
        RemoveHandler m_oDevice.UpdateProgress, AddressOf m_oService.m_oDevice_UpdateProgress
        QSDebugLog(m_oDevice.ClientID, "Debug Handset Firmware Update - Started", m_oDevice.HandsetSerialNumber, 0)
        Dim updated As Boolean = m_oDevice.ForceFWUpdate(UnitTypeID.Handset)
        QSDebugLog(m_oDevice.ClientID, "Debug Handset Firmware Update - " & If(updated, "Success - ", "Failed - ") & "Version: " & m_oDevice.HandsetVersion, m_oDevice.HandsetSerialNumber, 0)
        AddHandler m_oDevice.UpdateProgress, AddressOf m_oService.m_oDevice_UpdateProgress
        Showhourglass(Me, False)
    End Sub

    Private Sub RelayToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RelayToolStripMenuItem.Click
        Showhourglass(Me, True)
        RemoveHandler m_oDevice.UpdateProgress, AddressOf m_oService.m_oDevice_UpdateProgress
        QSDebugLog(m_oDevice.ClientID, "Debug Relay Firmware Update - Started", m_oDevice.HandsetSerialNumber, 0)
        Dim updated As Boolean = m_oDevice.ForceFWUpdate(UnitTypeID.Relay)
        QSDebugLog(m_oDevice.ClientID, "Debug Relay Firmware Update - " & If(updated, "Success - ", "Failed - ") & "Version: " & m_oDevice.RelayVersion, m_oDevice.HandsetSerialNumber, 0)
        AddHandler m_oDevice.UpdateProgress, AddressOf m_oService.m_oDevice_UpdateProgress
        Showhourglass(Me, False)
    End Sub

    Private Sub CameraToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CameraToolStripMenuItem.Click
        Showhourglass(Me, True)
        RemoveHandler m_oDevice.UpdateProgress, AddressOf m_oService.m_oDevice_UpdateProgress
        QSDebugLog(m_oDevice.ClientID, "Debug Camera Firmware Update - Started", m_oDevice.HandsetSerialNumber, 0)
        Dim updated As Boolean = m_oDevice.ForceFWUpdate(UnitTypeID.Camera)
        QSDebugLog(m_oDevice.ClientID, "Debug Camera Firmware Update - " & If(updated, "Success - ", "Failed - ") & "Version: " & m_oDevice.CameraVersion, m_oDevice.HandsetSerialNumber, 0)
        AddHandler m_oDevice.UpdateProgress, AddressOf m_oService.m_oDevice_UpdateProgress
        Showhourglass(Me, False)
    End Sub

    ''' <summary>
    ''' These device calls run on the UI thread under the hourglass and leave the service's progress
    ''' handler attached.
    ''' </summary>
    Private Sub PrintFirmwareVersionsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintFirmwareVersionsToolStripMenuItem.Click
        Showhourglass(Me, True)
        m_oDevice.DisplayFirmwareVersions()
        Showhourglass(Me, False)
    End Sub

    Private Sub DetectDryGasToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DetectDryGasToolStripMenuItem.Click
        Showhourglass(Me, True)
        m_oDevice.DryGasDetect()
        Showhourglass(Me, False)
    End Sub

    Private Sub PurgeDryGasToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PurgeDryGasToolStripMenuItem.Click
        Showhourglass(Me, True)
        m_oDevice.DryGasPurge()
        Showhourglass(Me, False)
    End Sub

    ''' <summary>
    ''' Looks up the camera's unit type through the web service before the GPS test. The call goes
    ''' through WSUtils.WSRetry with arguments 3 and 3000. unittype stays -1 if the lambda never
    ''' completes its assignment, and CameraGPSTest then receives -1.
    ''' </summary>
    Private Sub CheckForGPSLockToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckForGPSLockToolStripMenuItem.Click
        Showhourglass(Me, True)
        Dim unittype As UnitTypeID = -1
        WSUtils.WSRetry(Function()
                            unittype = m_oClientData.LSWebService.IID_GetUnitType(m_oDevice.CameraSerialNumber, m_oClientData.GetJurisdictionID)
                            Return True
                        End Function, 3, 3000)
        Dim result As Boolean
        QSDebugLog(m_oDevice.ClientID, "Debug Camera GPS Test - Started", m_oDevice.HandsetSerialNumber, 0)
        result = m_oDevice.CameraGPSTest(unittype)
        If result Then

            QSDebugLog(m_oDevice.ClientID, "Debug Camera GPS Test - Success", m_oDevice.HandsetSerialNumber, 0)
        Else
            QSDebugLog(m_oDevice.ClientID, "Debug Camera GPS Test - Failed", m_oDevice.HandsetSerialNumber, 0)
        End If
        Showhourglass(Me, False)
    End Sub

    ''' <summary>
    ''' Asks the web service whether wireless data has arrived for the camera serial, passing 5 and
    ''' IID as given. It reports found or not found through the device status message. result stays
    ''' False if the lambda never completes, and that reports no data.
    ''' </summary>
    Private Sub CheckForWirelessPacketsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckForWirelessPacketsToolStripMenuItem.Click
        QSDebugLog(m_oDevice.ClientID, "Debug Wireless Data Check - Started", m_oDevice.HandsetSerialNumber, 0)
        Showhourglass(Me, True)
        Dim result As Boolean = False
        WSUtils.WSRetry(Function()
                            result = m_oClientData.LSWebService.CheckForWirelessData(m_oClientData.DataWebSession, m_oClientData.GetJurisdictionID, m_oDevice.CameraSerialNumber, 5, "IID")
                            Return True
                        End Function, 3, 3000)
        If result Then
            QSDebugLog(m_oDevice.ClientID, "Debug Wireless Data Check - Success", m_oDevice.HandsetSerialNumber, 0)
            m_oDevice.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(ResTextClient.FoundWirelessData), False)
        Else
            QSDebugLog(m_oDevice.ClientID, "Debug Wireless Data Check - Failed", m_oDevice.HandsetSerialNumber, 0)
            m_oDevice.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(ResTextClient.NoWirelessDataFound), False)
        End If
        Showhourglass(Me, False)
    End Sub

    ''' <summary>
    ''' Each info item shows its could-not-get text only when the device call returns False.
    ''' </summary>
    Private Sub GetCameraInformationToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GetCameraInformationToolStripMenuItem.Click
        Showhourglass(Me, True)
        If (Not m_oDevice.QSCameraInfo) Then
            m_oDevice.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(ResTextClient.CouldNotGetCamera), False)
        End If
        Showhourglass(Me, False)
    End Sub

    Private Sub GetHandsetInformationToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GetHandsetInformationToolStripMenuItem.Click
        Showhourglass(Me, True)
        If (Not m_oDevice.QSHandsetInfo) Then
            m_oDevice.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(ResTextClient.CouldNotGetHandset), False)
        End If
        Showhourglass(Me, False)
    End Sub

    Private Sub GetRelayInformationToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GetRelayInformationToolStripMenuItem.Click
        Showhourglass(Me, True)
        If (Not m_oDevice.QSRelayInfo) Then
            m_oDevice.DeviceStatusMessage(m_oClientData.LangResource.GetTextC(ResTextClient.CouldNotGetRelay), False)
        End If
        Showhourglass(Me, False)
    End Sub

    Private Sub ClientInformationToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClientInformationToolStripMenuItem.Click
        Showhourglass(Me, True)
        m_oDevice.QSClientInformation()
        Showhourglass(Me, False)
    End Sub

#End Region

    ''' <summary>
    ''' The click does not run a step on the UI thread; it only sets ExecuteSingleStep on the
    ''' service object.
    ''' </summary>
    Private Sub butExecute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butExecuteStep.Click
        m_oService.ExecuteSingleStep = True
    End Sub

    ''' <summary>
    ''' Handles CheckStateChanged, so setting Checked in ServiceStarted also lands here and keeps
    ''' AutoExecuteSteps matched to the box.
    ''' </summary>
    Private Sub chkAutoExecute_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkAutoExecute.CheckStateChanged
        If chkAutoExecute.Checked Then
            m_oService.AutoExecuteSteps = True
        Else
            m_oService.AutoExecuteSteps = False
        End If
    End Sub

    ''' <summary>
    ''' Builds a log item with no step or result ID, using the given details and serial, and uploads
    ''' it through the service. The debug menu items pass 0 as the appointment.
    ''' </summary>
    Private Sub QSDebugLog(ByVal lClientID As Long, ByVal sDetails As String, ByVal sSerial As String, ByVal iApptID As Integer)
        Dim logitem As New PlusBusi.cQuickService.QuickServiceLogItem
        logitem.AppointmentID = iApptID
        logitem.ClientID = lClientID

        logitem.QSServiceStepID = Nothing
        logitem.QSServiceStepResultDetails = sDetails
        logitem.QSServiceStepResultID = Nothing
        logitem.Serial = sSerial

        m_oService.UploadQSLog(logitem)
    End Sub

    ''' <summary>
    ''' Runs on the worker thread. RunService gets the steps and the state of the auto-execute box.
    ''' On OK, the vehicle's last-service record is updated when online, a success message is shown
    ''' on the parent form's thread, and CloseServiceForm is raised, so its handlers run on this
    ''' worker thread. Any other result shows the failure message unless the exit flag is set, so a
    ''' run stopped by closing the form stays silent.
    ''' </summary>
    Private Sub StepWorker_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles StepWorker.DoWork
        Dim res As FC250.eDeviceReturnValue
        res = m_oService.RunService(m_oSteps, chkAutoExecute.Checked)
        If res = FC250.eDeviceReturnValue.OK Then

            If m_oClientData.IsOnline Then
                m_oClientData.LSWebService.UpdateVehicleLastServiceComplete(m_oClientData.DataWebSession, m_oService.ServiceItems.VehicleID, Date.Now, m_oService.ServiceItems.LocationID, m_oService.ServiceItems.ServiceID, m_oClientData.LoginDR.WebUserID, m_oClientData.GetJurisdictionID)
            End If
            If Me.ParentForm.InvokeRequired Then
                Me.ParentForm.Invoke(New Action(Sub() MessageBox.Show(Me.ParentForm, m_oClientData.LangResource.GetTextC(ResTextClient.QSSuccessfulCompletion))))
            Else
                MessageBox.Show(Me.ParentForm, m_oClientData.LangResource.GetTextC(ResTextClient.QSSuccessfulCompletion))
            End If

            RaiseEvent CloseServiceForm(Me)
            Exit Sub
        End If
        If (Not m_oService.ExitServiceimmediately) Then
            If Me.ParentForm.InvokeRequired Then
                Me.ParentForm.Invoke(New Action(Sub() MessageBox.Show(Me.ParentForm, m_oClientData.LangResource.GetTextC(ResTextClient.QSFailedCompletion))))
            Else
                MessageBox.Show(Me.ParentForm, m_oClientData.LangResource.GetTextC(ResTextClient.QSFailedCompletion))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs an action on the given control's thread when a cross-thread call is needed, and
    ''' directly otherwise. Calls in this class that pass a delegate and an argument array resolve
    ''' to Control.Invoke, not to this overload.
    ''' </summary>
    Public Overloads Sub Invoke(ByVal control As System.Windows.Forms.Control, ByVal action As Action)
        If (control.InvokeRequired) Then
            control.Invoke(New MethodInvoker(Sub()
                                                 action.Invoke()
                                             End Sub), Nothing)
        Else
            action.Invoke()
        End If
    End Sub

    ''' <summary>
    ''' When online, opens the invoice print page for a service and appointment, with the local
    ''' documents path escaped for the query string. The handlers below close the browser when
    ''' printing finishes, when navigation fails, or when the server sends event 7. The main form's
    ''' progress bar is hidden, and nothing happens offline.
    ''' </summary>
    Private Sub PrintDocuments(ByVal serviceID As ServiceID, ByVal appointmentID As Integer)
        If m_oClientData.IsOnline Then
            Dim PrintForm As fWebBrowser = m_fMain.CreateWebBrowserDlg(PlusCommon.cURL.Make("PrintForms.aspx", "serviceid=" & serviceID, "mode=invoice", "appointmentid=" & appointmentID, "path=" & System.Uri.EscapeDataString(m_oClientData.GetPath("documents\"))))

            AddHandler PrintForm.ServerEvent, AddressOf Handle_ServerEvent
            AddHandler PrintForm.MergePrintComplete, AddressOf Handle_MergePrintComplete
            AddHandler PrintForm.NavigateError, AddressOf Handle_NavigateError

            PrintForm.ShowSite(True)
            PrintForm.WindowState = FormWindowState.Normal
            m_fMain.pbMain.Visible = False
        End If
    End Sub


#Region "EDocuments"

    ''' <summary>
    ''' Closes the sending browser for any server event, without checking its type.
    ''' </summary>
    Private Sub Handle_ServerEvent_EDocs(ByVal sEvent As String, ByVal sEventArgs As System.Array, ByVal oSendingBrowser As fWebBrowser)
        oSendingBrowser.Hide()
        oSendingBrowser.Close()
    End Sub

    ''' <summary>
    ''' The event arrives as text and Select Case compares it with 7, so the string 7 closes the
    ''' browser and any other event leaves it open.
    ''' </summary>
    Private Sub Handle_ServerEvent(ByVal sEvent As String, ByVal sEventArgs As System.Array, ByVal oSendingBrowser As fWebBrowser)
        'EventTypeID		Description
        '7			        Print complete, close window
        Select Case sEvent
            Case 7
                oSendingBrowser.Hide()
                oSendingBrowser.Close()
        End Select
    End Sub

    ''' <summary>
    ''' Runs after the contractor invoice download finishes and opens the standard invoice print
    ''' page for the current service and appointment, so the standard invoice follows the contractor
    ''' invoice.
    ''' </summary>
    Private Sub Handle_ContractorInvoiceFinished()
        Dim PrintForm As fWebBrowser = m_fMain.CreateWebBrowserDlg(PlusCommon.cURL.Make("PrintForms.aspx", "serviceid=" & m_oService.ServiceItems.ServiceID, "mode=invoice", "appointmentid=" & m_oService.ServiceItems.AppointmentID, "path=" & System.Uri.EscapeDataString(m_oClientData.GetPath("documents\"))))

        AddHandler PrintForm.ServerEvent, AddressOf Handle_ServerEvent
        AddHandler PrintForm.MergePrintComplete, AddressOf Handle_MergePrintComplete
        AddHandler PrintForm.NavigateError, AddressOf Handle_NavigateError

        PrintForm.ShowSite(True)
        PrintForm.WindowState = FormWindowState.Normal
        m_fMain.pbMain.Visible = False

    End Sub

    ''' <summary>
    ''' Both close handlers hide the sending browser before closing it.
    ''' </summary>
    Private Sub Handle_MergePrintComplete(ByVal oSendingBrowser As fWebBrowser)
        oSendingBrowser.Hide()
        oSendingBrowser.Close()
    End Sub

    Private Sub Handle_NavigateError(ByVal sURL As String, ByVal oSendingBrowser As fWebBrowser)
        oSendingBrowser.Hide()
        oSendingBrowser.Close()
    End Sub

    ''' <summary>
    ''' Runs after a successful service. It first offers e-signing, then, when online, prints either
    ''' a contractor invoice followed by the standard invoice, or the standard invoice alone. It
    ''' re-enters itself on the UI thread when needed, since it opens message boxes and browser
    ''' forms.
    ''' </summary>
    Private Sub Handle_PrintDocuments(ByVal sender As Object, ByVal e As QSService.ServiceStatusArgs) Handles m_oService.ServiceFinishSuccess
        If m_fMain.InvokeRequired Then
            Dim PSHC As New PrintDocuments_Handler_Callback(AddressOf Handle_PrintDocuments)
            Me.Invoke(PSHC, New Object() {sender, e})
            Exit Sub
        End If

        ' chkOnline acts as a stop flag: No means the e-sign prompt may still run. If the document
        ' count fails, the exception is logged and the flag is set to Yes, which skips the prompt.
        Dim chkOnline As Object = MsgBoxResult.No
        Dim count As Integer = 0
        Try
            count = m_oClientData.GetDocCountToBeSignedVA(m_oService.ServiceItems.LocationID, m_oService.ServiceItems.ClientID, m_oClientData.LoginDR.WebUserID, m_oService.ServiceItems.AppointmentID)
        Catch ex As Exception
            count = 0
            m_oClientData.LogException(ex, True)
            chkOnline = MsgBoxResult.Yes
        End Try

        Try
            ' The loop body runs at most once, because every path sets the flag to Yes or exits.
            ' With documents waiting, Yes on the first prompt opens sign-in; No asks again, and a
            ' Yes there also opens it. The address is the configured website plus account/signnow/
            ' and the dash-joined web user ID, token, client, location and appointment. For user
            ' 12, token abc, client 345, location 6 and appointment 78, the tail is
            ' 12-abc-345-6-78.
            While chkOnline = MsgBoxResult.No
                If count > 0 And chkOnline = MsgBoxResult.No Then
                    If MsgBox("You have " & count & " documents to e-sign. Sign them?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                        Dim CancelResult As MsgBoxResult = MsgBox("E-sign docs at this time?", MsgBoxStyle.YesNo)
                        If CancelResult = MsgBoxResult.No Then
                            chkOnline = MsgBoxResult.Yes
                            Exit While
                        Else
                            chkOnline = MsgBoxResult.Yes
                            Dim kAuthToken As String = m_oClientData.GetVASSOToken(m_oClientData.LoginDR.UserName, m_oClientData.LoginDR.Password, m_oClientData.LoginDR.WebUserID).ResetCode
                            Process.Start(System.Configuration.ConfigurationManager.AppSettings(k_Connections_Website) & k_Connections_SSO & m_oClientData.LoginDR.WebUserID & "-" & kAuthToken & "-" & m_oService.ServiceItems.ClientID & "-" & m_oService.ServiceItems.LocationID & "-" & m_oService.ServiceItems.AppointmentID)
                            Exit While
                        End If
                    Else
                        chkOnline = MsgBoxResult.Yes
                        Dim kAuthToken As String = m_oClientData.GetVASSOToken(m_oClientData.LoginDR.UserName, m_oClientData.LoginDR.Password, m_oClientData.LoginDR.WebUserID).ResetCode
                        Process.Start(System.Configuration.ConfigurationManager.AppSettings(k_Connections_Website) & k_Connections_SSO & m_oClientData.LoginDR.WebUserID & "-" & kAuthToken & "-" & m_oService.ServiceItems.ClientID & "-" & m_oService.ServiceItems.LocationID & "-" & m_oService.ServiceItems.AppointmentID)
                        Exit While
                    End If
                End If
                chkOnline = MsgBoxResult.Yes
            End While
        Catch ex As Exception
            chkOnline = MsgBoxResult.Yes
            m_oClientData.LogException(ex, True)
        End Try

        Dim m_bPrintAllowed As Boolean = False
        Dim bContractorInvoice As Boolean = False

        ' Offline, no document is opened at all.
        If m_oClientData.IsOnline Then
            ' Only the service types in DirectPayServices can take the contractor invoice path.
            ' Even then, the web service must report direct pay enabled for the fee group,
            ' location, jurisdiction, client and service.
            If DirectPayServices.Contains(m_oService.ServiceItems.ServiceID) Then
                WSUtils.WSRetry(Function()
                                    m_bPrintAllowed = m_oClientData.LSWebService.CheckDirectPayEnabled(m_oClientData.DataWebSession, m_oQSInvoiceItems.FeeGroupID, m_oClientData.GetLocationIDCur(), m_oClientData.GetJurisdictionID(), m_oService.ServiceItems.ClientID, m_oService.ServiceItems.ServiceID)
                                    Return True
                                End Function, 3, 3000)

                If m_bPrintAllowed Then
                    ' Indigent clients outside the Durango jurisdiction get a note and no
                    ' contractor invoice, so the standard invoice is printed below.
                    If m_oQSInvoiceItems.Indigent AndAlso m_oClientData.GetJurisdictionID <> JurisdictionID.Durango Then
                        MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.IgnitionInterlockHoursHasNotBeenSet), m_oClientData.LangResource.GetTextC(ResTextClient.Note), MessageBoxButtons.OK)
                    Else
                        Dim result As Integer = 0
                        WSUtils.WSRetry(Function()
                                            result = m_oClientData.LSWebService.SaveContractorInvoice(m_oClientData.DataWebSession, m_oService.ServiceItems.ClientID, m_oService.ServiceItems.VehicleID, m_oClientData.GetLocationIDCur(), m_oDevice.LogServiceDate, m_oService.ServiceItems.ServiceID, m_oClientData.LoginDR.WebUserID, m_oClientData.GetJurisdictionID)
                                            Return True
                                        End Function, 3, 3000)
                        ' A positive result is the new contractor invoice ID. It goes into the
                        ' report URL along with the service date as BeginDT and the payment ID
                        ' from ServiceIDToServicePaymentID, and the standard invoice is left to
                        ' Handle_ContractorInvoiceFinished. A result of 0 or less shows a warning
                        ' and falls through to the standard invoice.
                        If result > 0 Then
                            bContractorInvoice = True
                            Dim kUrl As String = "reporting.aspx?mode=run&ID=816&ClientID=" & m_oService.ServiceItems.ClientID & "&SPIDs=" & m_oClientData.GetLocationIDCur() & "&BeginDT=" & m_oDevice.LogServiceDate.ToShortDateString() & "&ServiceID=" & m_oService.ServiceItems.ServiceID & "&ContractorInvoiceID=" & result & "&VehicleID=" & m_oService.ServiceItems.VehicleID & "&ServicePaymentID=" & ServiceIDToServicePaymentID(m_oService.ServiceItems.ServiceID)
                            Dim PrintForm As fWebBrowser = m_fMain.CreateWebBrowserDlg(kUrl)

                            AddHandler PrintForm.ServerEvent, AddressOf Handle_ServerEvent
                            AddHandler PrintForm.ContractorInvoiceFinished, AddressOf Handle_ContractorInvoiceFinished

                            PrintForm.DownloadInvoice(True, False)
                        Else
                            MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.CouldNotSaveContractorInvoiceInDB), m_oClientData.LangResource.GetTextC(ResTextClient.Warning))
                        End If
                    End If
                End If
            End If

            ' Reached whenever no contractor invoice was saved: the service is not direct pay,
            ' printing was not allowed, the client is indigent, or saving failed.
            If Not bContractorInvoice Then
                Dim PrintForm As fWebBrowser = m_fMain.CreateWebBrowserDlg(PlusCommon.cURL.Make("PrintForms.aspx", "serviceid=" & m_oService.ServiceItems.ServiceID, "mode=invoice", "appointmentid=" & m_oService.ServiceItems.AppointmentID, "path=" & System.Uri.EscapeDataString(m_oClientData.GetPath("documents\"))))

                AddHandler PrintForm.ServerEvent, AddressOf Handle_ServerEvent
                AddHandler PrintForm.MergePrintComplete, AddressOf Handle_MergePrintComplete
                AddHandler PrintForm.NavigateError, AddressOf Handle_NavigateError

                PrintForm.ShowSite(True)
                PrintForm.WindowState = FormWindowState.Normal
                m_fMain.pbMain.Visible = False
            End If
        End If

    End Sub

#End Region
    ''' <summary>
    ''' Handles FormClosing despite its name. While the service is running, answering No keeps the
    ''' form open. Otherwise the close is logged with step ID 0, the exit flag is set for the worker
    ''' and for ExitService callers, and the device is disconnected and its writer stopped.
    ''' </summary>
    Private Sub fQS_Service_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If m_oService.ServiceIsRunning Then
            If MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.ServiceInProgress), MsgBoxStyle.YesNo, m_oClientData.LangResource.GetTextC(ResTextClient.AlertQST)) = MsgBoxResult.No Then
                e.Cancel = True
                Exit Sub
            End If
        End If

        Dim item As New PlusBusi.cQuickService.QuickServiceLogItem
        item.AppointmentID = m_oService.ServiceItems.AppointmentID
        item.ClientID = m_oService.ServiceItems.ClientID
        item.QSServiceStepID = 0
        item.QSServiceStepResultDetails = "Close (X) button clicked."
        item.QSServiceStepResultID = Nothing
        item.Serial = m_oService.ServiceItems.HandsetSerial

        m_oService.UploadQSLog(item)

        m_oService.ExitServiceimmediately = True
        If m_oDevice IsNot Nothing Then m_oDevice.Disconnect()
        m_oDevice.StopLLFWriter()
    End Sub

    ''' <summary>
    ''' Builds a new list, on each call, of the service types eligible for the contractor invoice
    ''' path; callers only test membership.
    ''' </summary>
    Private Function DirectPayServices()
        Return New List(Of ServiceID) From {ServiceID.OBD, _
                                             ServiceID.OBDNoCAN, _
                                             ServiceID.IgnitionInterlock, _
                                             ServiceID.VideoMonitoring, _
                                             ServiceID.DTC, _
                                             ServiceID.Hopkins, _
                                             ServiceID.SCRAM, _
                                             ServiceID.CameraTamper}
    End Function

#Region "Implements Interface of QSSService"

    ''' <summary>
    ''' Reports the shared exit flag to whoever holds the view interface.
    ''' </summary>
    Public Function ExitService() As Boolean Implements iQSServiceView.ExitService
        Return m_oService.ExitServiceimmediately
    End Function

    ''' <summary>
    ''' Maps a service type to the payer used in the contractor invoice report. DTC maps to Agency;
    ''' OBD, OBDNoCAN, IgnitionInterlock and Hopkins to Vendor; SCRAM to County; Installation to
    ''' Client; CameraTamper to Lessee. Any other ID, VideoMonitoring included, returns 0.
    ''' </summary>
    Private Function ServiceIDToServicePaymentID(ByVal iServiceID As Integer) As Integer
        Select Case iServiceID
            Case ServiceID.DTC
                Return ServicePaymentID.Agency
            Case ServiceID.OBD
                Return ServicePaymentID.Vendor
            Case ServiceID.OBDNoCAN
                Return ServicePaymentID.Vendor
            Case ServiceID.IgnitionInterlock
                Return ServicePaymentID.Vendor
            Case ServiceID.Hopkins
                Return ServicePaymentID.Vendor
            Case ServiceID.SCRAM
                Return ServicePaymentID.County
            Case ServiceID.Installation
                Return ServicePaymentID.Client
            Case ServiceID.CameraTamper
                Return ServicePaymentID.Lessee
        End Select

        Return 0
    End Function

#End Region

    ''' <summary>
    ''' Shows the retry dialog when the device requests a message box. With ForceOnTop it is shown
    ''' modally on the raising thread, which blocks that thread until the dialog closes. Otherwise a
    ''' new thread shows it and the raiser continues at once.
    ''' </summary>
    Public Sub PopupForEvents(ByVal sender As Object, ByVal e As Device.MessageBoxArgs) Handles m_oDevice.ShowMessageBox
        If e.ForceOnTop = True Then
            ShowFRetry()
        Else
            Dim wThread As New Thread(AddressOf ShowFRetry)
            wThread.Start()
        End If
    End Sub


    ''' <summary>
    ''' Shows fRetry modally and disposes it once it closes; the dialog result is not used.
    ''' </summary>
    Private Sub ShowFRetry()
        Dim Retry As New fRetry
        Retry.ShowDialog()
        Retry.Dispose()
    End Sub
End Class
