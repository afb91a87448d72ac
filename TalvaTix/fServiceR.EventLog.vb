' Handles the service form's event-log and end-of-service steps: viewing a downloaded event log,
' stamping it with comments and invoice data, queuing it in the manifest, printing documents, and
' moving device options to and from the device. Invoice completion stores an invoice service item.
' ProcessEventLog later reads that item for the appointment and vehicle IDs, and PrintDocuments
' reads it for the appointment. The Continue button is the hub: it calls ProcessEventLog with
' m_sEventLogPath, then either sends service completion or resets the form for a swap-in.
' ViewEventlog can delete the local log file and clear m_sEventLogPath, which decides which branch
' Continue takes afterwards.
#Region " Imports "

Imports System.Deployment.Application
Imports System.ServiceModel
Imports ComponentGo
Imports ComponentGo.Charting.BusinessObjects
Imports LSA_DeviceCommon
Imports LSA_DeviceCommon.cEventLogSerializable
Imports BrameNia
Imports TalvaTix.basGeneral
Imports TalvaTix.basText
Imports TalvaTix.fLogin
Imports TalvaTix.fServiceR.ePhotoMode
Imports Newtonsoft.Json
Imports PlusBusi
Imports PlusClientData
Imports PlusClientData.SettingsOptions
Imports PlusClientHelper
Imports PlusCommon
Imports PlusCommon.FileUtil
Imports PlusDataTransfer
Imports PlusDeviceHandler
Imports PlusDeviceHandler.Device
Imports PlusDeviceHandler.FC250
Imports PlusDeviceHandler.MN
Imports PlusDomain
Imports PlusResource

#End Region

Partial Public Class fServiceR
  Inherits System.Windows.Forms.Form

#Region " Process Eventlog "

  ''' <summary>
  ''' Does nothing in device debug mode. A path ending in .sevt, in any letter case, is a full event
  ''' log. That log is taken from the FC250 in-memory cache when the device caches logs, or
  ''' otherwise decrypted from JSON. It is filled in from the form, written back encrypted, and
  ''' reduced to a header for the manifest. Any other path, including an empty one, goes through
  ''' GetEventLogHeader and is saved as a header directly. Exceptions not caught here reach the
  ''' caller.
  ''' </summary>
  Private Sub ProcessEventLog(ByVal sEventLogPath As String, ByVal bDifferentClient As Boolean)
    ' Add Manifest
    If m_oClientData.IsConfigDeviceDebugMode Then
      Return
    End If
    If sEventLogPath.ToLower.EndsWith(".sevt") Then
      Dim oEventLog As LSA_DeviceCommon.cEventLogSerializable
      ' The cast succeeds only when m_oInterlock is an FC250 instance; any other type throws
      ' InvalidCastException.
      If Me.m_oInterlock.SupportsEventlogCaching Then
        oEventLog = CType(Me.m_oInterlock, FC250).m_oEventLogCache
      Else
        oEventLog = JsonConvert.DeserializeObject(Of LSA_DeviceCommon.cEventLogSerializable)(cCrypt.Decrypt(System.IO.File.ReadAllText(sEventLogPath)))
      End If
      With oEventLog
        .TechnicianComments = Me.txtTechComment.Text
        .ClientComments = Me.txtClientComment.Text
        .Tampering = Me.chkTampering.Checked
        .TamperComments = Me.txtTamperingComment.Text
        .Odometer = m_iOdometer
        .TechnicianName = Me.m_oClientData.LoginDR.UserName
        .TechnicianNumber = Me.m_oClientData.LoginDR.TechNumber
        .NextServiceDate = Me.GetNextServiceDate
        .JurisdictionID = Me.m_oClientData.GetJurisdictionID()
        ' VehicleID is overwritten only for service ID 28; for other services the log keeps the
        ' vehicle ID it already carried.
        If Me.m_oInvServiceItem IsNot Nothing AndAlso Me.m_oInvServiceItem.ServiceID = 28 Then
          .VehicleID = m_iVehicleID
        End If
        ' m_oInvServiceItem is set by frmInvoice_InvoiceComplete; without it the appointment is
        ' explicitly recorded as 0, replacing any value read from the file or cache.
        If Me.m_oInvServiceItem IsNot Nothing Then
          .AppointmentID = Me.m_oInvServiceItem.AppointmentID
          Me.m_oClientData.WriteLLF("DBG - fServiceR.ProcessEventLog: Invoice Service Item exists: AppointmentID: " + Me.m_oInvServiceItem.AppointmentID.ToString)
        Else
          .AppointmentID = 0
          Me.m_oClientData.WriteLLF("DBG - fServiceR.ProcessEventLog: Invoice Service Item doesn't exist setting AppointmentID to: " + .AppointmentID.ToString)
        End If
        ' A failed save is only logged; the header below is still built from the in-memory object,
        ' so the manifest can receive data that was not written to disk.
        Try
          ' The log is written to m_sEventLogPath rather than to the sEventLogPath argument;
          ' butContinue_Click passes the same value for both.
          LSA_DeviceCommon.cEventLogSerializable.EncryptEventlog(oEventLog, m_sEventLogPath)
        Catch ex As Exception
          Me.m_oClientData.WriteLLF("Exception while saving EventLog. " + ex.Message)
        End Try
      End With
      Me.DebugPrint(Me.m_oClientData.LangResource.GetTextC(ResTextClient.aContent_x_TranComments) + oEventLog.FileName + Me.m_oClientData.LangResource.GetTextC(ResTextClient.aContent_x_SerivceID) + CType(oEventLog.ServiceType, String))

      ' Only ArgumentException from building or saving the header is swallowed; any other
      ' exception propagates to the caller.
      Try
        Dim oCLEventlog As New cEventLogSerializable
        oCLEventlog = oCLEventlog.GetEventlogHeader(oEventLog)
        Me.m_oClientData.GetManifestWork().SaveManifestObject(PlusBusi.ManifestItemType.eventlog, oCLEventlog, Me.m_oClientData.LoginDR.WebUserID)
      Catch ex As ArgumentException
      End Try
    Else
      Dim oEventLogHeader As cEventLogDR = Me.GetEventLogHeader(sEventLogPath)
      ' In no-comm mode the header is stamped with today's date and the current 24-hour time, a
      ' transaction type chosen by service ID, a fixed SP code and a full report type, and
      ' swap-out is never included.
      If m_bNoComm Then
        With oEventLogHeader
          .ServiceDate = DateTime.Now.Date & " " & Now.ToString("HH:mm")
          ' For example, a header whose EventlogServiceID is NoCommSwapOut gets "No Comm Swap
          ' Out"; any ID other than the two no-comm IDs falls back to plain "No Comm".
          Select Case .EventlogServiceID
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
        ' With communication, the caller's different-client flag and the form's
        ' swap-out-on-monitor flag are carried into the header.
        oEventLogHeader.DifferentClient = bDifferentClient
        oEventLogHeader.NoComm = False
        oEventLogHeader.IncludeSwapOut = m_bSwapOutOnMonitor
      End If
      Me.DebugPrint(Me.m_oClientData.LangResource.GetTextC(ResTextClient.aContent_x_TranComments) + oEventLogHeader.FileName + Me.m_oClientData.LangResource.GetTextC(ResTextClient.aContent_x_SerivceID) + CType(oEventLogHeader.EventlogServiceID, String))
      Me.m_oClientData.GetManifestWork().SaveManifestObject(PlusBusi.ManifestItemType.eventlog, oEventLogHeader, Me.m_oClientData.LoginDR.WebUserID)
    End If
  End Sub

#End Region

#Region " View Eventlog "

  ''' <summary>
  ''' Returns False only when the user lacks the ClientView token; every other outcome, including a
  ''' failed download, returns True. On success it shows the SSRS viewer with the downloaded log,
  ''' then deletes the viewer's temporary image files. Unless the log was cleared from the device,
  ''' it also deletes the local log file. In service-preview mode it continues with
  ''' OnEventlogViewComplete, or on failure asks whether to go on without a log.
  ''' </summary>
  Private Function ViewEventlog(ByVal bClearFromDevice As Boolean, ByVal bServicePreviewMode As Boolean, ByVal bDownloadPhotos As Boolean, ByVal bShowLastImage As Boolean) As Boolean
    If Not m_oClientData.HasToken(PlusDomain.SecTokID.ClientView) Then
      Me.m_fMainForm.ShowStatus(Me.m_oClientData.LangResource.GetTextC(ResTextClient.aContent_x_ViewErr))
      Return False
    End If

    ' Photos are required when the jurisdiction requires a camera or the client's fee group is one
    ' of the three listed types; the flag is passed on to the download.
    Dim bPhotosRequired As Boolean = (Me.m_oClientData.GetJurDO.CameraRequired OrElse Me.m_iClientFeeGroupTypeID = FeeGroupTypeID.OffRoadCA _
                                               OrElse Me.m_iClientFeeGroupTypeID = FeeGroupTypeID.OH _
                                               OrElse Me.m_iClientFeeGroupTypeID = FeeGroupTypeID.CaliforniaSCRAM)

    Dim sFileName As String
    ' Service ID 0 is passed for viewing; sFileName is not read afterwards, and success is judged
    ' by eventlogResult and m_sEventLogPath.
    Dim eventlogResult As cDownloadEventLogResult = Me.m_oInterlock.DownloadEventLog(CType(0, EventLogServiceID), bClearFromDevice, sFileName, bServicePreviewMode, True, True, False, Nothing, False, bPhotosRequired, bShowLastImage)

    ' The fix on dealy the viewer from displaying also fixes blank log date issue on third column
    If (String.IsNullOrWhiteSpace(m_sEventLogPath)) Then
      ' After the five-second pause the check below reads m_sEventLogPath again, so a path set
      ' during the wait lets the viewer open; if it is still empty the method falls to the preview
      ' or no-data branches.
      System.Threading.Thread.Sleep(5000)
    End If

    If eventlogResult.result = Device.eEventLogDownloadResult.Success AndAlso Not String.IsNullOrWhiteSpace(m_sEventLogPath) Then
      ' This report-definition check only writes to the log; the viewer is created and shown
      ' whether or not the file exists or can be opened.
      If Not System.IO.File.Exists(System.IO.Path.Combine(m_oClientData.GetSSRSDir(), "Eventlog_Summary_Offline.rdl")) Then
        m_oClientData.WriteLLF(System.IO.Path.Combine(m_oClientData.GetSSRSDir(), "Eventlog_Summary_Offline.rdl") & " was not found.")

      Else
        Try
          ' check if file can be opened
          System.IO.File.Open(System.IO.Path.Combine(m_oClientData.GetSSRSDir(), "Eventlog_Summary_Offline.rdl"), System.IO.FileMode.Open, System.IO.FileAccess.Read).Dispose()
          m_oClientData.WriteLLF(System.IO.Path.Combine(m_oClientData.GetSSRSDir(), "Eventlog_Summary_Offline.rdl") & " can be open and read.")

        Catch ex As Exception
          m_oClientData.WriteLLF(System.IO.Path.Combine(m_oClientData.GetSSRSDir(), "Eventlog_Summary_Offline.rdl") & " cannot be opened. Unable to display the invoice.")

        End Try
      End If
      Dim frmViewer As MelmeVan.fSSRS_ReportViewer
      ' bDownloadPhotos becomes the viewer's second constructor argument; the first is always
      ' True.
      If bDownloadPhotos Then
        frmViewer = New MelmeVan.fSSRS_ReportViewer(True, True)
      Else
        frmViewer = New MelmeVan.fSSRS_ReportViewer(True, False)
      End If
      With frmViewer
        .ClientFirstName = Me.m_sClientFirstName
        .ClientLastName = Me.m_sClientLastName
        .client = Me.m_oClientData
        ' Same source choice as in ProcessEventLog: the FC250 cache when caching is supported,
        ' otherwise the decrypted file at m_sEventLogPath.
        If Me.m_oInterlock.SupportsEventlogCaching Then
          .eventlog = CType(Me.m_oInterlock, FC250).m_oEventLogCache
        Else
          .eventlog = JsonConvert.DeserializeObject(Of LSA_DeviceCommon.cEventLogSerializable)(cCrypt.Decrypt(System.IO.File.ReadAllText(m_sEventLogPath)))
        End If
        .odometer = m_oInterlock.Odometer
      End With
      frmViewer.ShowDialog(Me)
      ' Runs after the modal viewer has closed, so its image files are no longer in use when
      ' deleted.
      For Each photoDr As cEventLogPhotoDR In frmViewer.images
        If System.IO.File.Exists(photoDr.FilePath) Then
          System.IO.File.Delete(photoDr.FilePath)
        End If
      Next
      If Not (frmViewer.ClientImageFileName = "") AndAlso System.IO.File.Exists(frmViewer.ClientImageFileName) Then
        System.IO.File.Delete(frmViewer.ClientImageFileName)
      End If
      frmViewer.Dispose()
      ' When the log stays on the device, the local copy is removed and the path cleared, so a
      ' later Continue click finds no log unless a swap-out or no-comm mode applies.
      If Not bClearFromDevice Then
        FileDelete(m_sEventLogPath)
        Me.m_sEventLogPath = ""
      End If
      If bServicePreviewMode Then
        OnEventlogViewComplete()
      End If
    ElseIf bServicePreviewMode Then
      ' Answering Yes clears the path and continues the preview flow without a log; No
      ' disconnects.
      If MsgBox(Me.m_oClientData.LangResource.GetTextC(ResTextClient.aContent_x_BadInstallComplete), MsgBoxStyle.YesNo, Me.m_oClientData.LangResource.GetTextC(ResTextClient.aContent_x_Invoice_InstallComplete)) = MsgBoxResult.Yes Then
        Me.m_sEventLogPath = ""
        OnEventlogViewComplete()
      Else
        Disconnect(True)
      End If
    Else
      MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.aContent_x_NoDataAvailable), m_oClientData.LangResource.GetTextC(ResTextClient.aContent_x_ViewErrAtt), MessageBoxButtons.OK)
    End If
    Return True
  End Function

#End Region

#Region " Invoice Complete "

  ''' <summary>
  ''' Copies the finished invoice into a new m_oInvServiceItem, replacing any previous one, then
  ''' closes the invoice form and continues with OnInvoiceComplete. If a CInt, CLng or CDate
  ''' conversion throws, the invoice form stays hidden and OnInvoiceComplete is not reached.
  ''' </summary>
  Private Sub frmInvoice_InvoiceComplete(ByVal frmInvoice As fInvoice)
    frmInvoice.Hide()
    'Save the invoice service item for Install complete use
    m_oInvServiceItem = New cInvoiceServiceInfoDR()
    m_oInvServiceItem.AppointmentID = CInt(frmInvoice.Invoice.AppointmentID)
    m_oInvServiceItem.ClientID = CLng(frmInvoice.Invoice.ClientID)
    m_oInvServiceItem.VehicleID = CLng(frmInvoice.Invoice.VehicleID)
    m_oInvServiceItem.ServiceID = CType(frmInvoice.ServiceID, Integer)
    m_oInvServiceItem.PaidToDate = CDate(frmInvoice.Invoice.PaidToDT)
    ' Both NextMonitorDate and NextServiceDate take the invoice's next service date.
    m_oInvServiceItem.NextMonitorDate = frmInvoice.Invoice.NextServiceDate
    m_oInvServiceItem.InvoiceNumber = CInt(frmInvoice.Invoice.InvoiceNumber)
    m_oInvServiceItem.NextServiceDate = frmInvoice.Invoice.NextServiceDate
    m_oInvServiceItem.Odometer = CInt(frmInvoice.Invoice.Odometer)
    m_oInvServiceItem.FeeList = frmInvoice.m_FeeList


    ' FeeTotal takes the subtotal text as displayed in the invoice form, not a parsed number.
    m_oInvServiceItem.FeeTotal = frmInvoice.txtSubtotal.Text
    frmInvoice.Close()
    OnInvoiceComplete()
  End Sub

#End Region

#Region " Form Closed "

  ''' <summary>
  ''' After the first run m_oInterlock is Nothing, so a repeated call skips the disconnect.
  ''' </summary>
  Private Sub fService_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

    If Me.m_oInterlock IsNot Nothing Then
      Me.m_oInterlock.Disconnect()
      Me.m_oInterlock = Nothing
    End If
    Me.Dispose(True)

  End Sub


  ''' <summary>
  ''' Closing is refused while the Continue button is enabled and visible. The settings
  ''' PropertyChanged handler is removed in either case, and any exception is logged without
  ''' cancelling the close.
  ''' </summary>
  Private Sub fServiceR_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    Try
      If Me.butContinue.Enabled And Me.butContinue.Visible Then
        MsgBox(Me.m_oClientData.LangResource.GetTextC(ResTextClient.aContent_x_SUD))
        e.Cancel = True
      End If

      RemoveHandler CType(Me.m_oClientData.SettingsGeneral, System.ComponentModel.INotifyPropertyChanged).PropertyChanged, AddressOf Me.m_oGenSettings_PropertyChanged
    Catch ex As Exception
      Me.m_oClientData.LogException(ex, False)
    End Try
  End Sub

#End Region

#Region " Event Handlers "

  Private Sub tbutConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbutConnect.Click
    ConnectButtonClick()
  End Sub

  ''' <summary>
  ''' Pattern shared by the button handlers below: ButtonClickBegin runs first, exceptions are
  ''' logged rather than shown, and the hourglass is turned off in Finally so a failed action still
  ''' restores the cursor.
  ''' </summary>
  Private Sub tbutDisconnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbutDisconnect.Click
    Try
      ButtonClickBegin()
      Disconnect(True)
    Catch ex As Exception
      m_oClientData.LogException(ex, False)
    Finally
      Showhourglass(Me, False)
    End Try
  End Sub

  Private Sub chkTampering_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkTampering.CheckedChanged
    ' The comment box can only be edited while tampering is checked, but ProcessEventLog reads its
    ' text either way.
    Me.txtTamperingComment.Enabled = Me.chkTampering.Checked
  End Sub

  Private Sub butMonitor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butMonitor.Click
    Try
      ButtonClickBegin()
      Monitor(Nothing)
    Catch ex As Exception
      m_oClientData.LogException(ex, False)
    Finally
      Showhourglass(Me, False)
    End Try
  End Sub

  Private Sub butInstall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butInstall.Click
    Try
      ButtonClickBegin()
      Install()
    Catch ex As Exception
      m_oClientData.LogException(ex, False)
    Finally
      Showhourglass(Me, False)
    End Try
  End Sub

  Private Sub butInstallRelay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butInstallRelay.Click

  End Sub

  Private Sub butSwapout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butSwapout.Click
    Try
      ButtonClickBegin()
      SwapOut(False, False)
    Catch ex As Exception
      m_oClientData.LogException(ex, False)
    Finally
      Showhourglass(Me, False)
    End Try
  End Sub

  Private Sub butVehicleSwap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butVehicleSwap.Click
    Try
      ButtonClickBegin()
      VehicleSwap()
    Catch ex As Exception
      m_oClientData.LogException(ex, False)
    Finally
      Showhourglass(Me, False)
    End Try
  End Sub

  Private Sub butSwapin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butSwapin.Click
    Try
      ButtonClickBegin()
      SwapIn()
    Catch ex As Exception
      m_oClientData.LogException(ex, False)
    Finally
      Showhourglass(Me, False)
    End Try
  End Sub

  Private Sub butDeinstall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butDeinstall.Click
    Try
      ButtonClickBegin()
      Deinstall()
    Catch ex As Exception
      m_oClientData.LogException(ex, False)
    Finally
      Showhourglass(Me, False)
    End Try
  End Sub

  Private Sub butReceiveMail_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butReceiveMail.Click
    Try
      ButtonClickBegin()
      ReceiveMail()
    Catch ex As Exception
      m_oClientData.LogException(ex, False)
    Finally
      Showhourglass(Me, False)
    End Try
  End Sub

  Private Sub butSendMail_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butSendMail.Click
    Try
      ButtonClickBegin()
      SendMail()
    Catch ex As Exception
      Me.m_oClientData.LogException(ex, False)
    Finally
      Showhourglass(Me, False)
    End Try
  End Sub

  Private Sub butEarlyRecall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butEarlyRecall.Click
    Try
      ButtonClickBegin()
      EarlyRecall()
    Catch ex As Exception
      m_oClientData.LogException(ex, False)
    Finally
      Showhourglass(Me, False)
    End Try
  End Sub

  Private Sub butReinstate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butReinstate.Click
    Try
      ButtonClickBegin()
      ' The reinstall service ID is set only after Install returns normally, so Install itself
      ' runs with the previous ID, and an exception from Install leaves the ID unchanged.
      Install()
      Me.m_iEventLogServiceID = EventLogServiceID.ReInstall
    Catch ex As Exception
      Me.m_oClientData.LogException(ex, False)
    Finally
      Showhourglass(Me, False)
    End Try
  End Sub

  ''' <summary>
  ''' Finishes the current service: after the system time check, the event log is processed. Then
  ''' either service completion is sent or, for a swap-out, the form is reset for the swap-in step.
  ''' </summary>
  Private Sub butContinue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butContinue.Click
    Try
      If Me.m_bFromSwapOut Then
        EnableShowButton(butSwapin, False)
      End If
      ' This triggers the time warning - added to only do the checks if the button is enabled
      ' If we are not performing service, do not check the system time
      If Not CheckServiceTimeDifference() Then Return
      ' Continue is disabled only after the time check passes, so a failed check leaves it
      ' clickable for another try.
      EnableShowButton(butContinue, False)
      ' A log path or a swap-out in progress takes this branch; with a swap-out and no path, the
      ' empty path does not end in .sevt, so ProcessEventLog builds the header through
      ' GetEventLogHeader.
      If Not String.IsNullOrWhiteSpace(Me.m_sEventLogPath) Or Me.m_bFromSwapOut Then
        Showhourglass(Me, True)
        Me.AllowCommentInputs(False)
        Me.ProcessEventLog(Me.m_sEventLogPath, False)
        Showhourglass(Me, False)
        ' An installed device ends any swap-out sequence here and sends completion.
        If Me.m_iInstallStatus = InstallStatusID.Installed Then
          Me.m_bFromSwapOut = False
          SendServiceComplete()
        ElseIf Me.m_bFromSwapOut Then
          Me.m_bConnected = False
          Me.chkMonitorCalibration.Checked = True
          Me.chkMonitorCalibration.Enabled = False
          Me.tbutConnect.Enabled = Not Me.m_bConnected
          Me.tbutDisconnect.Enabled = Me.m_bConnected
          EnableShowButton(butContinue, False)
          Me.txtTechComment.Text = ""
          Me.txtClientComment.Text = ""
          Me.txtTamperingComment.Text = ""
          Me.txtRelay.Enabled = True
          EnableShowButton(butSwapin, True)
          MsgBox(Me.m_oClientData.LangResource.GetTextC(ResTextClient.aContent_x_Mobile_PrepareBlow))
        Else
          SendServiceComplete()
        End If
      ElseIf m_bNoComm Then
        Showhourglass(Me, True)
        Me.AllowCommentInputs(False)
        Me.ProcessEventLog(Me.m_sEventLogPath, False)
        Showhourglass(Me, False)
        ' For a no-comm swap-out, swap-in stays disabled and OnConnect(False) is called after the
        ' blow prompt instead.
        If Me.m_bFromSwapOut Then
          Me.m_bConnected = False
          Me.tbutConnect.Enabled = True
          EnableShowButton(butConnect, False)
          Me.tbutDisconnect.Enabled = Me.m_bConnected
          Me.tbutNoCommSwapDeinstall.Enabled = Me.m_bConnected
          Me.txtRelay.Enabled = True
          EnableShowButton(butSwapin, False)
          MsgBox(Me.m_oClientData.LangResource.GetTextC(ResTextClient.aContent_x_Mobile_PrepareBlow))
          OnConnect(False)
        Else
          SendServiceComplete()
        End If
      Else
        MsgBox(Me.m_oClientData.LangResource.GetTextC(ResTextClient.aContent_x_NoEventLogData))
        Me.m_fMainForm.ShowStatus("")
        Return
      End If
    Catch ex As Exception
      Me.m_oClientData.LogException(ex, False)
    End Try
  End Sub

  ''' <summary>
  ''' Builds an invoice item carrying only a fixed appointment ID and runs the print flow, which
  ''' ends with a disconnect.
  ''' </summary>
  Public Sub TestPrint()
    m_oInvServiceItem = New cInvoiceServiceInfoDR
    m_oInvServiceItem.AppointmentID = 861
    PrintDocuments()
  End Sub

  ' 2019-03-21 : If the user is online they are shown the print forms screen. If they are offline they are shown
  '              the fDocument screen directly here.
  Private Sub PrintDocuments()
    ' Online, the print page opens with the appointment ID and the local documents folder, escaped
    ' so its backslashes and spaces travel as one query value. The timer is stopped and disposed
    ' once ShowSite returns. The method returns before the disconnect at the end, which
    ' Handle_MergePrintComplete performs instead.
    If m_oClientData.IsOnline() Then
      Me.m_frmWeb = Me.m_fMainForm.CreateWebBrowserDlg(cURL.Make("PrintForms.aspx", "mode=invoice", "appointmentid=" & m_oInvServiceItem.AppointmentID, "path=" + System.Uri.EscapeDataString(m_oClientData.GetPath("documents\"))))
      Me.printdocs_timer.Start()
      AddHandler Me.m_frmWeb.ServerEvent, AddressOf Handle_ServerEvent
      AddHandler Me.m_frmWeb.MergePrintComplete, AddressOf Handle_MergePrintComplete
      AddHandler Me.m_frmWeb.NavigateError, AddressOf Handle_NavigateError
      m_frmWeb.ShowSite(True)
      Me.m_frmWeb.WindowState = FormWindowState.Normal
      Me.m_fMainForm.pbMain.Visible = False
      Me.printdocs_timer.Stop()
      Me.printdocs_timer.Dispose()
      Return
    Else
      ' 2018-11-20  Added
      Dim frmDoc As New fDocument(Me.m_fMainForm, Me.m_oClientData)
      ' Offline, the document form is shown modally, and then the timer is disposed and the device
      ' disconnected.
      frmDoc.InvServiceItem = Me.m_oInvServiceItem
      frmDoc.SerialNum = Me.m_sSerialNumber
      frmDoc.ShowDialog(Me)
    End If

    Me.printdocs_timer.Stop()
    Me.printdocs_timer.Dispose()
    DisconnectWithMsgBox()
  End Sub

  ''' <summary>
  ''' Timer callback from System.Timers, which may run off the UI thread, so the work is marshalled
  ''' to the form. It marks the timer as elapsed, runs the browser's merge-complete step and closes
  ''' the browser window.
  ''' </summary>
  Private Sub ClosePrintFormsWindowEvent(ByVal source As Object, ByVal e As System.Timers.ElapsedEventArgs)
    Dim temp As Action = Sub()
                           Me.printdocs_timer.Stop()
                           Me.m_bPrintDocsTimerElapsed = True
                           Me.m_frmWeb.ChildBrowser_MergePrintComplete(Me.m_frmWeb)
                           Me.m_frmWeb.Close()
                         End Sub

    If Me.InvokeRequired Then
      ' BeginInvoke returns without waiting, so the timer thread is not held while the UI work
      ' runs.
      Me.BeginInvoke(temp)
    Else
      Me.Invoke(temp)
    End If

  End Sub

  ''' <summary>
  ''' Marks the print step done, lets the browser finish its merge, disposes the timer and
  ''' disconnects, all on the UI thread. On the synchronous path nothing runs before the form has a
  ''' handle, and any exception from the work is discarded.
  ''' </summary>
  Private Sub Handle_MergePrintComplete(ByVal oSendingBrowser As fWebBrowser)
    ' The browser's ChildBrowser_MergePrintComplete below raises this event again: taken off first, or it recurses.
    RemoveHandler oSendingBrowser.MergePrintComplete, AddressOf Handle_MergePrintComplete
    Dim temp As Action = Sub()
                           Me.m_bPrintDocsTimerElapsed = True
                           oSendingBrowser.ChildBrowser_MergePrintComplete(oSendingBrowser)


                           Me.printdocs_timer.Stop()
                           Me.printdocs_timer.Dispose()
                           Me.DisconnectWithMsgBox()
                         End Sub

    If Me.InvokeRequired Then
      Me.BeginInvoke(temp)
    Else
      Try
        If Me.IsHandleCreated Then
          Me.Invoke(temp)
        End If
      Catch ex As Exception
      End Try
    End If

  End Sub

  Private Sub tbutDownloadOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbutDownloadOptions.Click
    ' SL7500 devices expose options as a sorted name/value dictionary shown in a grid; other types
    ' get the options dialog, editable only with the OptionUpdates token.
    If Me.m_oInterlock.DeviceType <> LSA_DeviceCommon.eDeviceType.SL7500 Then
      Dim oDeviceOption As cDeviceOptionDR = Me.m_oInterlock.DownloadDeviceOptions()
      Dim oClientOption As cClientOptionDR = Me.m_oInterlock.DownloadClientOptions()
      ' MN and AZ devices also have relay options, read with both option objects passed in before
      ' the dialog shows them.
      If Me.m_oInterlock.DeviceType = LSA_DeviceCommon.eDeviceType.MN Or Me.m_oInterlock.DeviceType = LSA_DeviceCommon.eDeviceType.AZ Then
        Me.m_oInterlock.DownloadRelayOptions(oDeviceOption, oClientOption)
      End If
      Dim frmOptions As New fOptions(Me.m_oClientData)
      frmOptions.DeviceOptions = oDeviceOption
      frmOptions.ClientOptions = oClientOption
      frmOptions.SetDeviceObject(Me.m_oInterlock)
      frmOptions.AllowEdit = Me.m_oClientData.HasToken(SecTokID.OptionUpdates)
      frmOptions.ShowDialog(Me)
    Else
      Dim sdOptions As SortedDictionary(Of String, Object) = Me.m_oInterlock.GetDeviceOptions
      Dim bs As New BindingSource
      For Each item As KeyValuePair(Of String, Object) In sdOptions
        bs.Add(item)
      Next
      Dim frmData As New fDataGridView(Me.m_fMainForm)
      frmData.dgvOptions = bs
      frmData.ShowDialog()
    End If
  End Sub

  ''' <summary>
  ''' Does nothing while disconnected. Uploads device options, then client options, then relay
  ''' options for MN or AZ. The first failure shows a message and stops, and uploads already done
  ''' are not undone.
  ''' </summary>
  Private Sub tbutUploadOption_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbutUploadOption.Click
    If Me.m_bConnected Then
      Dim iClientID As Long = Me.GetClientIDbySerial(Me.m_oInterlock.HandsetSerialNumber)
      ' A result of 0 means no client was found for the handset serial. IDs up to k_ClientID_Min are
      ' refused with a separate message, and only larger IDs continue.
      If iClientID = 0 Then
        MsgBox(Me.m_oClientData.LangResource.GetTextC(ResTextClient.aContent_x_UC))
        Return
      ElseIf iClientID <= ClientDO.k_ClientID_Min Then
        MsgBox(Me.m_oClientData.LangResource.GetTextC(ResTextClient.aContent_x_CTVLC))
        Return
      Else
        ' An empty option file path for this client and vehicle stops the upload before anything
        ' is sent to the device.
        If Me.GetOptionFilePath(iClientID, Me.m_iVehicleID) = "" Then
          MsgBox(Me.m_oClientData.LangResource.GetTextC(ResTextClient.aContent_x_NoClientSettings))
          Return
        End If

        If Me.m_oInterlock.UploadDeviceOptions(Me.m_oDeviceSettings) = False Then
          MsgBox(Me.m_oClientData.LangResource.GetTextC(ResTextClient.aContent_x_UDF))
          Return
        End If
        If Me.m_oInterlock.UploadClientOptions(Me.m_oClientOption) = False Then
          MsgBox(Me.m_oClientData.LangResource.GetTextC(ResTextClient.aContent_x_UDF))
          Return
        End If
        If Me.m_oInterlock.DeviceType = LSA_DeviceCommon.eDeviceType.MN Or Me.m_oInterlock.DeviceType = LSA_DeviceCommon.eDeviceType.AZ Then
          Dim sOutput As String = ""
          If Me.m_oInterlock.UploadRelayOptions(Me.m_oDeviceSettings, Me.m_oClientOption, sOutput) = False Then
            MsgBox(Me.m_oClientData.LangResource.GetTextC(ResTextClient.aContent_x_UDF))
            Return
          End If
        End If

        MsgBox(Me.m_oClientData.LangResource.GetTextC(ResTextClient.aContent_x_UpdateSet))
      End If
    End If
  End Sub

#End Region

  ''' <summary>
  ''' Each peak moves the caret to the end of the device message box and scrolls to it, then
  ''' DoEvents lets the box repaint; any exception is ignored so the event handler never throws.
  ''' </summary>
  Private Sub m_oInterlock_Peak() Handles m_oInterlock.Peak
    Try
      Me.txtDeviceMessage.Focus()
      Me.txtDeviceMessage.SelectionStart = Me.txtDeviceMessage.TextLength + 1
      Me.txtDeviceMessage.SelectionLength = 0
      Me.txtDeviceMessage.ScrollToCaret()
      Application.DoEvents()
    Catch ex As Exception
    End Try
  End Sub

End Class
