Option Explicit On
Option Infer Off
Option Strict Off

Imports Plus = TalvaTix
Imports System.IO
Imports System.Text
Imports WebBrowserModule


''' <summary>
''' Hosts a browser that signs in to the web site by posting credentials to its login page, then
''' acts on what the site asks for. Pop-ups are cancelled and either turned into server events,
''' opened in child instances of this form for merge printing, or loaded in place. Completed
''' downloads are printed or shown. In invoice mode the form shrinks to a tiny window and polls the
''' disk for the invoice file.
''' </summary>
Public Class fWebBrowser
    Implements IMessageFilter

    ''' <summary>
    ''' Raised for event names that HandleServerEvent does not handle itself. The array holds the
    ''' remaining pipe-separated fields, and oSendingBrowser is the instance whose page sent the
    ''' event, which may be a child browser forwarding through its parent.
    ''' </summary>
    Public Event ServerEvent(ByVal sEvent As String, ByVal sEventArgs As System.Array, ByVal oSendingBrowser As fWebBrowser)
    Public Event NavigateError(ByVal sURL As String, ByVal oSendingBrowser As fWebBrowser)
    ''' <summary>
    ''' Raised when the count of open merge-print jobs reaches zero, or on close of a print-forms
    ''' page that never reported a job count.
    ''' </summary>
    Public Event MergePrintComplete(ByVal oSendingBrowser As fWebBrowser)
    Public Event ContractorInvoiceFinished()
    ''' <summary>
    ''' Private, yet a parent instance subscribes to it on the child browsers it creates. A child
    ''' raises it after printing or showing a downloaded file, so the parent can count that job as
    ''' done and dispose the child.
    ''' </summary>
    Private Event MergePrintEnd(ByVal oSendingBrowser As fWebBrowser)

    Private ReadOnly m_fMainForm As Plus.fMain
    Private ReadOnly m_oClientData As PlusClientData.IClientData
    ''' <summary>
    ''' Because the field is WithEvents, the Handles clauses below stay attached when the
    ''' constructor assigns a new instance. DocumentCompleted and NewWindowExtended are attached by
    ''' AddHandler in the Load handler instead.
    ''' </summary>
    Private WithEvents m_wbe As New WebBrowserModule.fWebBrowserExt


    Private m_sUsername As String = ""
    Private m_sPassword As String = ""
    Private m_eLanguage As PlusCommon.LanguageID = PlusCommon.LanguageID.en
    ''' <summary>
    ''' Page the site should open after login. Once a login URL has been built, its "&amp;"
    ''' characters are stored as "---" so the page travels as one query value. FormClosed turns them
    ''' back for the contractor invoice link.
    ''' </summary>
    Private m_sRequestPage As String = ""
    Private m_sWebSiteURL As String = ""
    Private m_bShowDialog As Boolean = False
    ''' <summary>
    ''' URL to return to after a non-PDF report download has been shown. It is set from the opener
    ''' of an intercepted pop-up and from history-type pages.
    ''' </summary>
    Private m_sPrevRptUrl As String = ""
    ''' <summary>
    ''' Last URL loaded in place from a pop-up. A second request for the same URL while the browser
    ''' is still busy is dropped.
    ''' </summary>
    Private m_sNextRptUrl As String = ""
    Private m_bDocumentComplete As Boolean = False
    ''' <summary>
    ''' Number of extra login-and-download attempts made when a completed invoice page leaves no
    ''' file on disk. With 3, the page can load up to four times in total.
    ''' </summary>
    Private m_iInvoiceDownloadRetries As Integer = 3
    Private m_bPrintMe As Boolean = False
    ''' <summary>
    ''' Merge-print jobs this instance still waits on. SetOpenPrintJobs events raise the count, and
    ''' each child browser that ends its job lowers it.
    ''' </summary>
    Private m_iOpenPrintJobs As Short = 0
    Private m_oProgressBar As ToolStripProgressBar
    Private m_iLocationID As PlusDomain.LocationID
    ''' <summary>
    ''' Set when printforms.aspx has loaded. If m_bDoNotPrintClicked is still False at close,
    ''' FormClosed raises MergePrintComplete so a listener is not left waiting.
    ''' </summary>
    Private m_bIsPrintForms As Boolean = False
    ''' <summary>
    ''' Set when the page reports its print-job count, and reset whenever printforms.aspx loads.
    ''' </summary>
    Private m_bDoNotPrintClicked As Boolean = False
    ''' <summary>
    ''' Set by DownloadInvoice. It makes DocumentCompleted poll for the invoice file, and it makes
    ''' pop-up paths name the invoice folder instead of general_reports.
    ''' </summary>
    Private m_bInvoiceMode As Boolean = False
    Private m_bContractorInvoice As Boolean = False
    Private m_bPreliminaryInvoice As Boolean = False ' IWP-3780
    ''' <summary>
    ''' Full local path of the expected invoice, built from the first shellevent parameter while in
    ''' invoice mode.
    ''' </summary>
    Private m_sInvoicePath As String = ""
    Private m_bContractorInvoiceDone As Boolean = False


    ''' <summary>
    ''' The form starts as an MDI child of oMdiParent. The page's script error dialogs are
    ''' suppressed only under the production configuration.
    ''' </summary>
    Public Sub New(ByVal oMdiParent As Form, ByVal oMainForm As Plus.fMain, ByVal oClientData As PlusClientData.IClientData)
        MyBase.New()
        Me.InitializeComponent()

        Me.MdiParent = oMdiParent
        m_fMainForm = oMainForm
        m_oClientData = oClientData

        m_wbe = New WebBrowserModule.fWebBrowserExt
        m_wbe.IsWebBrowserContextMenuEnabled = True
        If m_oClientData.m_oAppConfig.isConfigModeProd Then m_wbe.ScriptErrorsSuppressed = True

    End Sub

    ''' <summary>
    ''' Returns True when the browser control was never created or is already disposed. Navigation
    ''' code exits early on True.
    ''' </summary>
    Public Function IsDisposedWBE() As Boolean
        If m_wbe Is Nothing Then
            Return True
        ElseIf m_wbe.IsDisposed() Then
            Return True
        Else
            Return False
        End If
    End Function


    Public Property ContractorInvoiceDone() As Boolean
        Get
            Return m_bContractorInvoiceDone
        End Get
        Set(ByVal value As Boolean)
            m_bContractorInvoiceDone = value
        End Set
    End Property

    Public Property ProgressBar() As ToolStripProgressBar
        Get
            Return m_oProgressBar
        End Get
        Set(ByVal value As ToolStripProgressBar)
            m_oProgressBar = value
        End Set
    End Property

    ''' <summary>
    ''' The main form's shared file transfer queue. Handlers added to it stay attached after this
    ''' form closes unless removed, which FormClosed and Disposed do.
    ''' </summary>
    ReadOnly Property FileTransferObject() As PlusClientData.cFileTransferQueue
        Get
            Return m_fMainForm.FileTransferQueue
        End Get
    End Property

    Private Sub LSAWebBrowser_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The filter is also re-added on activation and dropped on deactivation and disposal,
            ' so its key filtering follows whichever browser form is active.
            Application.AddMessageFilter(Me)

            Me.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient._2819)
            Me.tsbPrint.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient._2820)
            ' Only these two browser events are attached here; the others are wired with Handles
            ' on m_wbe.
            AddHandler m_wbe.DocumentCompleted, AddressOf wb_DocumentCompleted
            AddHandler m_wbe.NewWindowExtended, AddressOf wb_NewWindowExtended

            Me.Controls.Add(m_wbe)

            If Me.MdiParent Is Nothing OrElse pbBrowser Is Nothing Then
                m_oProgressBar = pbBrowser
                stBrowser.Visible = True
            End If

            m_oProgressBar.Minimum = 0

            ' The print toolbar starts hidden, so the resize call docks the browser to fill the
            ' form. ShowPrintToolbar shows the toolbar again for pages that need printing.
            Me.tsBrowser.Visible = False
            LSAWebBrowser_Resize(Nothing, Nothing)
        Catch ex As Exception
            m_oClientData.LogException(ex, False)
        End Try

    End Sub

    ''' <summary>
    ''' Logs in and opens the requested page in invoice mode. The invoice itself arrives through a
    ''' shellevent pop-up, after which DocumentCompleted looks for the file. DocumentCompleted also
    ''' calls this method again as a retry, and the mode flags are only ever set to True.
    ''' </summary>
    Public Sub DownloadInvoice(ByVal bContractorInvoice As Boolean, ByVal bPreliminaryInvoice As Boolean)
        m_bInvoiceMode = True
        Dim sURL As String = m_sWebSiteURL + PlusCommon.cURL.Make("userlogin.aspx", New String() {"Type=autologinshell"})

        If bContractorInvoice Then
            m_bContractorInvoice = True
        End If

        ' IWP-3780
        If bPreliminaryInvoice Then
            m_bPreliminaryInvoice = True
        End If
        If Not String.IsNullOrWhiteSpace(m_sRequestPage) Then
            ' An "&" in the requested page would split it into separate parameters of the login
            ' URL, so it is replaced. For example, "inv.aspx?id=5&m=1" is sent as
            ' "inv.aspx?id=5---m=1".
            m_sRequestPage = Replace(m_sRequestPage, "&", "---")
            sURL &= "&RequestedPage=" & m_sRequestPage
        End If
        If IsDisposedWBE() Then
            Exit Sub
        End If

        ' Credentials go in a URL-encoded POST body rather than the query string. Language and
        ' location are sent as their integer values.
        Dim psData As String = "UserName=" & Uri.EscapeDataString(m_sUsername) & "&Password=" & Uri.EscapeDataString(m_sPassword) & "&Language=" & CInt(m_eLanguage) & "&LocationID=" & CInt(Me.m_iLocationID)
        Dim oASCII As New ASCIIEncoding()

        m_wbe.Navigate(New System.Uri(sURL), "", oASCII.GetBytes(psData), "Content-Type: application/x-www-form-urlencoded")
        ' The form is detached from the MDI parent and shrunk to a 1x1 topmost window at the
        ' top-left corner. The browser keeps working while barely visible.
        With Me.MdiParent
            Me.MdiParent = Nothing
            DropMdiHandlers()
            Me.WindowState = FormWindowState.Normal
            Me.StartPosition = FormStartPosition.Manual
            Me.Top = 1
            Me.Left = 1
            Me.Height = 1
            Me.Width = 1
            Me.TopMost = True
            Me.ShowInTaskbar = True
            ' For a contractor invoice not yet on screen, ShowDialog makes the caller resume only
            ' after the form has closed. On a retry the form is already visible, so Show is used.
            If Me.m_bContractorInvoice AndAlso Not Me.Visible Then
                Me.ShowDialog()
            Else
                Me.Show()
            End If
        End With
    End Sub

    ''' <summary>
    ''' Same login POST as DownloadInvoice, but with LoginSource=PlusClient and without invoice
    ''' mode. wb_Navigated also calls it when a login page carries a RequestedPage, which posts a
    ''' fresh login for that page.
    ''' </summary>
    Public Sub ShowSite(ByVal bShowDialog As Boolean)

        m_bShowDialog = bShowDialog

        Dim sURL As String = m_sWebSiteURL + PlusCommon.cURL.Make("userlogin.aspx", New String() {"Type=autologinshell&LoginSource=PlusClient"})

        If Not String.IsNullOrWhiteSpace(m_sRequestPage) Then
            m_sRequestPage = Replace(m_sRequestPage, "&", "---")
            sURL &= "&RequestedPage=" & m_sRequestPage
        End If

        If IsDisposedWBE() Then
            Exit Sub
        End If

        Dim psData As String = "UserName=" & Uri.EscapeDataString(m_sUsername) & "&Password=" & Uri.EscapeDataString(m_sPassword) & "&Language=" & CInt(m_eLanguage) & "&LocationID=" & CInt(Me.m_iLocationID)
        Dim oASCII As New ASCIIEncoding()

        m_wbe.Navigate(New System.Uri(sURL), "", oASCII.GetBytes(psData), "Content-Type: Application/x-www-form-urlencoded")

        ' Modal mode detaches from the MDI parent and sizes relative to it. For a parent at Top
        ' 50, 1000 wide and 800 high, the form gets Top 129, Left 2, Width 980 and Height 685.
        If bShowDialog Then
            Dim oparent As Form = Me.MdiParent
            Me.MdiParent = Nothing
            DropMdiHandlers()
            Me.WindowState = FormWindowState.Normal
            Me.StartPosition = FormStartPosition.Manual
            Me.Top = oparent.Top + 79
            Me.Left = 2
            Me.Height = oparent.Height - 115
            Me.Width = oparent.Width - 20
            Me.TopMost = True
            Me.ShowInTaskbar = True
            Me.ShowDialog(oparent)
        Else
            ' Non-modal mode maximizes the form and returns at once.
            Me.WindowState = FormWindowState.Maximized
            Me.Height = Me.DesktopBounds.Height
            Me.Width = Me.DesktopBounds.Width
            Me.StartPosition = FormStartPosition.CenterParent
            Me.Show()
        End If
    End Sub

    Public Sub NavigateGoBack()
        If m_wbe.CanGoBack Then
            m_wbe.GoBack()
        End If
    End Sub

    ''' <summary>
    ''' Outside invoice mode this only updates the caption. In invoice mode it blocks the UI thread
    ''' for five seconds, then looks for the invoice at m_sInvoicePath or under
    ''' LocalApplicationData\VirtualStore, where Windows file virtualization puts writes redirected
    ''' from protected folders.
    ''' </summary>
    Private Sub wb_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs)
        Me.Text = "PlusWeb: " & m_wbe.DocumentTitle
        m_bDocumentComplete = True
        If m_bInvoiceMode Then
            Threading.Thread.Sleep(5000)
            ' Removing "C:\" lets the rest of the path be appended under VirtualStore. For
            ' example, "C:\App\invoice\a.pdf" is checked as VirtualStore\App\invoice\a.pdf.
            Dim Part5 = m_sInvoicePath.Replace("C:\", "")
            Dim temppath As String = Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData) + "\VirtualStore\" + Part5
            If File.Exists(m_sInvoicePath) OrElse File.Exists(temppath) Then
                ' When the file is found, the form is hidden and the PDF is opened. A preliminary
                ' invoice keeps the hidden form alive instead of closing it.
                Me.Hide()
                DisplayPDF(m_sInvoicePath)
                ' IWP-3780
                If m_bPreliminaryInvoice Then
                Else
                    Me.Close()
                End If
            Else
                ' When the file is missing, the login and download repeat while retries remain.
                ' Re-navigating raises DocumentCompleted again later, so the check runs once per
                ' attempt.
                If m_iInvoiceDownloadRetries > 0 Then
                    DownloadInvoice(m_bContractorInvoice, m_bPreliminaryInvoice)
                    m_iInvoiceDownloadRetries -= 1
                Else
                    ' IWP-3780
                    If m_bPreliminaryInvoice Then
                        ' The temporary topmost form serves as the message box's owner and is
                        ' disposed once the box is dismissed.
                        Using oTempForm As New Form With {.TopMost = True}
                            MessageBox.Show(oTempForm, m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient._3748), m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient._3749), MessageBoxButtons.OK)
                        End Using
                        Me.Hide()
                    Else
                        Me.Close()
                    End If
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Each pop-up the page opens is cancelled and handled here by URL. A shellevent.aspx URL
    ''' carries server events in its query, merge.aspx in autoprint or run mode opens a child
    ''' browser, and any other URL loads in this browser.
    ''' </summary>
    Private Sub wb_NewWindowExtended(ByVal sender As Object, ByVal e As WebBrowserNewWindowExtendedEventArgs)
        Try
            e.Cancel = True
            If InStr(e.Url.ToLower, "shellevent.aspx") <> 0 Then
                If InStr(e.Url, "?") <> 0 Then
                    ' InStr is 1-based, so using its result as a 0-based Substring start skips the
                    ' "?". For "a/shellevent.aspx?X|1,Y", InStr gives 18 and Substring(18, 5) is
                    ' "X|1,Y", which splits at commas into the events "X|1" and "Y".
                    Dim sParams() As String = e.Url.Substring(InStr(e.Url, "?"), Len(e.Url) - InStr(e.Url, "?")).Split(CChar(","))
                    If m_bInvoiceMode Then
                        ' Fields 1 and 2 of the first event form the invoice path, with
                        ' general_reports swapped for invoice. For example,
                        ' "FileTransferDownload|C:\App\general_reports\|inv.pdf" gives
                        ' "C:\App\invoice\inv.pdf". With fewer than three fields this throws, and
                        ' the catch below logs it.
                        Dim vteam As System.Array = Split(sParams(0), "|")
                        vteam(1) = vteam(1).Replace("general_reports", "invoice")
                        m_sInvoicePath = CStr(vteam(1) & vteam(2))
                    End If
                    For Each item As String In sParams
                        If m_bInvoiceMode Then
                            ' The same folder swap is applied to every event in invoice mode, so
                            ' download events name the folder that DocumentCompleted checks.
                            item = item.Replace("general_reports", "invoice")
                        End If
                        ' Events from this page are handled with this instance as the sender.
                        HandleServerEvent(item, New String(0) {}, Me)
                    Next
                End If
            ElseIf InStr(e.Url.ToLower, PlusCommon.cURL.Make("merge.aspx", New String() {"mode=autoprint"})) <> 0 Then
                ' The autoprint child reports its events and print end back to this instance and
                ' shares the progress bar. After showing, it is moved 5 pixels below the primary
                ' screen's bottom edge, so it prints out of view.
                Dim oBrowser As New fWebBrowser(Me.MdiParent, m_fMainForm, m_oClientData)
                AddHandler oBrowser.ServerEvent, AddressOf ChildBrowser_ServerEvent
                AddHandler oBrowser.MergePrintEnd, AddressOf ChildBrowser_MergePrintEnd
                AddHandler oBrowser.MergePrintComplete, AddressOf ChildBrowser_MergePrintComplete
                oBrowser.ProgressBar = ProgressBar
                oBrowser.Show()
                oBrowser.Top = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Bottom + 5
                ' Navigation starts after Show, because Load has then attached the child's
                ' DocumentCompleted and pop-up handlers.
                oBrowser.m_wbe.Navigate(e.Url)
                oBrowser.Focus()
            ElseIf InStr(e.Url.ToLower, PlusCommon.cURL.Make("merge.aspx", New String() {"mode=run"})) <> 0 Then
                ' The run child stays visible and forwards only server events. When it has no MDI
                ' parent, as after this form was detached, it is made topmost and shown in the
                ' taskbar.
                Dim oBrowser As New fWebBrowser(Me.MdiParent, m_fMainForm, m_oClientData)
                AddHandler oBrowser.ServerEvent, AddressOf ChildBrowser_ServerEvent
                oBrowser.ProgressBar = ProgressBar
                Me.StartPosition = FormStartPosition.CenterParent
                If oBrowser.MdiParent Is Nothing Then
                    oBrowser.TopMost = True
                    oBrowser.ShowInTaskbar = True
                End If
                oBrowser.Show()
                oBrowser.m_wbe.Navigate(e.Url)
                oBrowser.Focus()
                oBrowser = Nothing
            Else
                If IsDisposedWBE() Then
                    Exit Sub
                End If

                ' A repeated pop-up for a URL that is still loading is dropped. Otherwise the
                ' opener URL is stored as the page to return to after a non-PDF report is shown.
                If m_wbe.IsBusy And m_sNextRptUrl = e.Url.ToString Then
                    Exit Sub
                Else
                    m_sNextRptUrl = e.Url.ToString()
                    m_sPrevRptUrl = e.UrlContext.ToString()
                    m_wbe.Navigate(e.Url)
                End If
            End If
        Catch ex As Exception
            m_oClientData.LogException(ex, False)
        End Try
    End Sub

    Private Sub ChildBrowser_ServerEvent(ByVal sEvent As String, ByVal sEventArgs As System.Array, ByVal oSendingBrowser As fWebBrowser)
        HandleServerEvent(sEvent, sEventArgs, oSendingBrowser)
    End Sub


    ''' <summary>
    ''' Each child that ends its job lowers the count and is disposed here. When the count reaches
    ''' zero, this instance raises MergePrintComplete. For example, after "SetOpenPrintJobs|2", the
    ''' second child to end brings the count from 1 to 0.
    ''' </summary>
    Private Sub ChildBrowser_MergePrintEnd(ByVal oSendingBrowser As fWebBrowser)
        m_iOpenPrintJobs -= CShort(1)
        oSendingBrowser.Dispose()
        If m_iOpenPrintJobs = 0 Then ChildBrowser_MergePrintComplete(Me)
    End Sub

    ''' <summary>
    ''' Raises MergePrintComplete with this instance as the sender, whichever browser is passed in.
    ''' </summary>
    Public Sub ChildBrowser_MergePrintComplete(ByVal oSendingBrowser As fWebBrowser)
        RaiseEvent MergePrintComplete(Me)
    End Sub

    ''' <summary>
    ''' Splits the event string at "|": field 0 names the event and the rest are its arguments.
    ''' Downloads, uploads, exit and print-job counts are handled here, and any other name is passed
    ''' on through ServerEvent.
    ''' </summary>
    Private Sub HandleServerEvent(ByVal sEvent As String, ByVal sEventArgPlaceholder As System.Array, ByVal oSendingBrowser As fWebBrowser)
        Dim aEventArgs As System.Array = Split(sEvent, "|")

        Select Case aEventArgs(0)
            Case PlusDataTransfer.WebBrowserEvent.FileTransferDownload.ToString()
                ' Removing before adding keeps a single subscription of this instance on the
                ' shared queue, even when several downloads are requested.
                RemoveHandler FileTransferObject.RunWorkerCompleted, AddressOf oFileTransfer_RunWorkerCompleted
                AddHandler FileTransferObject.RunWorkerCompleted, AddressOf oFileTransfer_RunWorkerCompleted
                FileTransferObject.DownloadFile(CStr(aEventArgs(1)), PlusDomain.FileArea.ServerProfiled, CStr(aEventArgs(2)), PlusCommon.cYesNoString.YES_Boolean)
            Case PlusDataTransfer.WebBrowserEvent.FileTransferUpload.ToString()
                FileTransferObject.UploadFile(CStr(aEventArgs(1)), PlusDomain.FileArea.ServerUnprofiled, CStr(aEventArgs(2)), PlusCommon.cYesNoString.No_Boolean)
            Case PlusDataTransfer.WebBrowserEvent.Exit.ToString()
                Me.Close()
            Case PlusDataTransfer.WebBrowserEvent.SetOpenPrintJobs.ToString() 'RWQ 690 Mod To Process Merge and Print Events
                ' Counts below 1 become 0. "SetOpenPrintJobs|0" adds nothing and raises
                ' MergePrintComplete at once if no jobs are open, while "SetOpenPrintJobs|3" waits
                ' for three children to end.
                Dim iPrintJobs As Integer = PlusCommon.cNull.ToSysInt32(aEventArgs(1), -1)
                If iPrintJobs <= 0 Then iPrintJobs = 0
                m_iOpenPrintJobs += CShort(iPrintJobs)
                ' Recording that a count arrived stops FormClosed from raising MergePrintComplete
                ' on its own.
                m_bDoNotPrintClicked = True
                If m_iOpenPrintJobs = 0 Then ChildBrowser_MergePrintComplete(Me)
            Case Else
                ' ArrayList.Remove drops the first element equal to the event name, which is
                ' element 0, leaving only the arguments.
                Dim oArgs As New ArrayList(aEventArgs) : oArgs.Remove(aEventArgs(0))
                RaiseEvent ServerEvent(CStr(aEventArgs(0)), oArgs.ToArray, oSendingBrowser)
        End Select

    End Sub

    ''' <summary>
    ''' Sends the file to the default printer through the PDF viewer executable in the application
    ''' folder, with no window. It waits at most ten seconds for the viewer to exit before releasing
    ''' the process object, and the viewer may still be running after that.
    ''' </summary>
    Private Shared Sub PrintPDF(ByVal sFilePath As String)
        Dim sPrinter As String = PlusClientData.cSettingsGeneral.GetDefaultPrinterName()

        Dim oProcess As New Process() 'RWQ 639 Autoprint Dependencies
        With oProcess.StartInfo()
            .FileName = AppDomain.CurrentDomain.BaseDirectory & "SumatraPDF.exe"
            ' The printer name and file path are each wrapped in double quotes, so names with
            ' spaces stay single arguments.
            .Arguments = "-print-to " & """" & sPrinter & """" & " " & """" & sFilePath & """"
            .UseShellExecute = False
            .RedirectStandardOutput = True
            .WindowStyle = ProcessWindowStyle.Hidden
            .CreateNoWindow = True
        End With
        oProcess.Start() 'RWQ 637 Merge Print - Make Merge Print Code For Webpage same as on App
        oProcess.WaitForExit(10000)
        oProcess.Dispose()

    End Sub

    ''' <summary>
    ''' Opens the file in the same viewer without waiting, and prefers the VirtualStore copy when
    ''' one exists. Disposing the Process object releases only its handle, so the viewer keeps
    ''' running.
    ''' </summary>
    Private Shared Sub DisplayPDF(ByVal sFilePath As String)
        Dim Part5 = sFilePath.Replace("C:\", "")
        Dim temppath As String = Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData) + "\VirtualStore\" + Part5
        If File.Exists(temppath) Then sFilePath = temppath

        Using oProcess As New Process()
            With oProcess.StartInfo()
                .FileName = AppDomain.CurrentDomain.BaseDirectory & "SumatraPDF.exe"
                .Arguments = """" & sFilePath & """"
                .UseShellExecute = False
                .RedirectStandardOutput = True
                .WindowStyle = ProcessWindowStyle.Hidden
                .CreateNoWindow = True
                oProcess.Start()
            End With
        End Using

    End Sub

    ''' <summary>
    ''' Runs for every completed transfer on the shared queue, not only those this form requested.
    ''' It acts only on successful downloads into the profiled server area with Retries at most 5,
    ''' and the local folder decides what happens next.
    ''' </summary>
    Private Sub oFileTransfer_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Dim oFileTransferDR As PlusClientData.cFileTransferQueueDR = CType(e.Result, PlusClientData.cFileTransferQueueDR)
        If oFileTransferDR.FileArea = PlusDomain.FileArea.ServerProfiled AndAlso oFileTransferDR.Success = True AndAlso oFileTransferDR.Retries <= 5 Then
            ' Every subscriber receives the same result object. Setting Retries to 6 therefore
            ' makes any other browser form subscribed to the queue see a value above 5 and skip
            ' the record.
            oFileTransferDR.Retries = 6
            Dim sDirectoryName As String = oFileTransferDR.LocalDirectory

            ' The local folder must equal the client path string exactly; any other folder is
            ' ignored.
            Select Case sDirectoryName
                Case m_oClientData.GetPath("general_reports\")
                    ' In invoice mode nothing is done here, because DocumentCompleted opens the
                    ' invoice. Otherwise a PDF report is printed and ends a merge-print job, and
                    ' any other file is shown before the browser returns to the stored previous
                    ' URL.
                    If Not m_bInvoiceMode Then
                        If Path.GetExtension(oFileTransferDR.LocalFile).ToUpper = ".PDF" Then
                            PrintPDF(oFileTransferDR.LocalFile)
                            RaiseEvent MergePrintEnd(Me)
                        Else
                            PlusClientHelper.cMergeDocs.ShowPDFFile(oFileTransferDR.LocalFile)
                            If Not IsDisposedWBE() Then
                                m_wbe.Navigate(m_sPrevRptUrl)
                            End If
                        End If
                    End If
                ' A document download ends a merge-print job whether it was printed or shown.
                Case m_oClientData.GetPath("documents\")
                    If Path.GetExtension(oFileTransferDR.LocalFile).ToUpper = ".PDF" Then
                        PrintPDF(oFileTransferDR.LocalFile)
                    Else
                        PlusClientHelper.cMergeDocs.ShowPDFFile(oFileTransferDR.LocalFile)
                    End If
                    RaiseEvent MergePrintEnd(Me)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' These setters take Object and convert with CStr. The values are kept as given and escaped
    ''' only when the login POST body is built.
    ''' </summary>
    Public WriteOnly Property UserName()
        Set(ByVal value)
            m_sUsername = CStr(value)
        End Set
    End Property

    Public WriteOnly Property Password()
        Set(ByVal value)
            m_sPassword = CStr(value)
        End Set
    End Property

    Public WriteOnly Property LanguageID() As PlusCommon.LanguageID
        Set(ByVal value As PlusCommon.LanguageID)
            m_eLanguage = value
        End Set
    End Property

    ''' <summary>
    ''' Also set by wb_Navigated from a login URL. ShowSite and DownloadInvoice rewrite it with
    ''' "---" in place of "&amp;".
    ''' </summary>
    Public WriteOnly Property RequestedPage()
        Set(ByVal value)
            m_sRequestPage = CStr(value)
        End Set
    End Property

    Public WriteOnly Property WebsiteURL()
        Set(ByVal value)
            m_sWebSiteURL = CStr(value)
        End Set
    End Property

    Public WriteOnly Property LocationID()
        Set(ByVal value)
            m_iLocationID = CInt(value)
        End Set
    End Property

    ''' <summary>
    ''' Logs the failed URL with its status text, then reports the URL to listeners through
    ''' NavigateError.
    ''' </summary>
    Private Sub wb_NavigateError(ByVal sender As Object, ByVal e As WebBrowserModule.WebBrowserNavigateErrorEventArgs) Handles m_wbe.NavigateError
        m_oClientData.LogException(New Exception(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient._2151) & e.Url & m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient._2152) & e.GetStatusCodeStr), True)
        RaiseEvent NavigateError(e.Url, Me)
    End Sub

    ''' <summary>
    ''' The start of each navigation shows the progress bar from zero, and wb_Navigated hides it
    ''' again.
    ''' </summary>
    Private Sub wb_Navigating(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatingEventArgs) Handles m_wbe.Navigating
        Try
            If m_oProgressBar IsNot Nothing Then
                m_oProgressBar.Visible = True
                m_oProgressBar.Value = 0
            End If
        Catch exc As Exception
            m_oClientData.LogException(exc, False)
        End Try
    End Sub

    ''' <summary>
    ''' Dispatches on the file name of the loaded page. Login pages are parsed for follow-up
    ''' requests, report and print-forms pages get a local download folder added, and some pages
    ''' show the print toolbar.
    ''' </summary>
    Private Sub wb_Navigated(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatedEventArgs) Handles m_wbe.Navigated
        Try
            Dim oSettings As PlusClientData.cSettingsGeneral = m_oClientData.SettingsGeneral
            If m_oProgressBar IsNot Nothing Then m_oProgressBar.Visible = False
            Select Case PlusCommon.cURL.GetFileName(e.Url.AbsolutePath.ToLower)
                Case "userlogin.aspx"
                    ' Query starts with "?", so that character is dropped before splitting at "&".
                    Dim aQueryParams() As String = e.Url.Query.Substring(1, e.Url.Query.Length - 1).Split(CChar("&"))
                    For Each sQueryParam As String In aQueryParams
                        Dim aKeyVal() As String = sQueryParam.Split(CChar("="))
                        Select Case aKeyVal(0)
                            Case "RequestedPage"
                                ' "RequestedPage=" is 14 characters, so Substring(14) keeps the
                                ' whole value even if it contains "=". For example,
                                ' "RequestedPage=a.aspx?x=1" gives "a.aspx?x=1".
                                RequestedPage() = sQueryParam.Substring(14, Len(sQueryParam) - 14)
                                ShowSite(False)
                            Case "Type"
                                Select Case aKeyVal(1)
                                    Case "Logout"
                                        Me.Close()
                                End Select
                        End Select
                    Next
                Case "reporting.aspx"
                    ' Substring(1, 8) skips the "?" and compares against "mode=run". The "&path="
                    ' test stops the added navigation from matching again, because its URL already
                    ' carries the path.
                    If Not String.IsNullOrWhiteSpace(e.Url.Query) AndAlso e.Url.Query.Length > 8 AndAlso e.Url.Query.Substring(1, 8) = "mode=run" AndAlso InStr(e.Url.ToString().ToLower, "&path=") = 0 Then
                        If IsDisposedWBE() Then
                            Exit Sub
                        Else
                            m_wbe.Navigate(e.Url.ToString & "&path=" & Uri.EscapeDataString(m_oClientData.GetPath("general_reports\")))
                        End If
                    End If
                    ' RPT-290
                Case "printforms.aspx"
                    m_bIsPrintForms = True
                    m_bDoNotPrintClicked = False
                    ' Same pattern for "mode=invoice", which is 12 characters, with the documents
                    ' folder as the path.
                    If Not String.IsNullOrWhiteSpace(e.Url.Query) AndAlso e.Url.Query.Length > 12 AndAlso e.Url.Query.Substring(1, 12) = "mode=invoice" AndAlso InStr(e.Url.ToString().ToLower, "&path=") = 0 Then
                        If IsDisposedWBE() Then
                            Exit Sub
                        Else
                            m_wbe.Navigate(e.Url.ToString & "&path=" & Uri.EscapeDataString(m_oClientData.GetPath("documents\")))
                        End If
                    End If
                Case "optionsetting.aspx"     ' SUP-3486 - set webpage to Editing mode 
                    ' The length test guards Substring(1, 9) against empty or short queries.
                    If e.Url.Query.Length > 9 AndAlso e.Url.Query.Substring(1, 9) = "mode=edit" Then
                        ShowPrintToolbar(True)
                    End If
                ' These pages show the toolbar and become the page to return to after a shown
                ' report.
                Case "accthist.aspx", "eventlogs.aspx", "clientcomment.aspx", "unit.aspx"    ' SUP-4342 - need to print the account history even when in view mode
                    ShowPrintToolbar(True)  ' IWP-5637
                    m_sPrevRptUrl = e.Url.ToString()
                ' Resource requests leave the toolbar as it is.
                Case "webresource.axd"
                Case Else
                    ShowPrintToolbar(False)
            End Select
        Catch exc As Exception
            m_oClientData.LogException(exc, False)
        End Try
    End Sub

    ''' <summary>
    ''' Acts only when visibility changes. With the toolbar shown, the browser is placed below it by
    ''' hand: a form 600 high with a 25-pixel toolbar and a 20-pixel progress bar gives a browser
    ''' 535 high. With the toolbar hidden, the browser fills the form.
    ''' </summary>
    Private Sub ShowPrintToolbar(ByVal bVisible As Boolean)

        If tsBrowser.Visible <> bVisible Then
            tsBrowser.Visible = bVisible
            If bVisible Then
                m_wbe.Dock = DockStyle.None
                m_wbe.Top = tsBrowser.Bottom
                m_wbe.Height = Me.Height - tsBrowser.Height - m_oProgressBar.Height - 20
                m_wbe.Left = 1
                m_wbe.Width = Me.Right - Me.Left - 17
            Else
                m_wbe.Dock = DockStyle.Fill
            End If
        End If

    End Sub

    ''' <summary>
    ''' The maximum is set first so the range check uses the current total. Values outside the bar's
    ''' range are skipped, and any failure is ignored.
    ''' </summary>
    Private Sub wb_ProgressChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserProgressChangedEventArgs) Handles m_wbe.ProgressChanged
        Try
            m_oProgressBar.Maximum = CInt(e.MaximumProgress)
            If e.CurrentProgress < m_oProgressBar.Minimum Or e.CurrentProgress > m_oProgressBar.Maximum Then Exit Sub
            m_oProgressBar.Value = CInt(e.CurrentProgress)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub tsbPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbPrint.Click
        m_wbe.Print()
    End Sub

    ''' <summary>
    ''' Creates the folder if needed, then deletes files last accessed more than 30 minutes ago. A
    ''' file read 31 minutes ago is deleted, while one read 30 minutes ago is kept.
    ''' </summary>
    Private Sub MaintainTempDir(ByVal sPath As String)
        PlusCommon.FileUtil.DirCreate(sPath)
        For Each sFilePath As String In Directory.GetFiles(sPath)
            If DateAndTime.DateDiff(DateInterval.Minute, File.GetLastAccessTime(sFilePath), DateAndTime.Now) > 30 Then
                PlusCommon.FileUtil.FileDelete(sFilePath)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Removing before adding keeps the filter registered once when the form is activated
    ''' repeatedly.
    ''' </summary>
    Private Sub LSAWebBrowser_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Application.RemoveMessageFilter(Me)
        Application.AddMessageFilter(Me)
    End Sub

    Private Sub LSAWebBrowser_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Deactivate
        Application.RemoveMessageFilter(Me)
    End Sub

    ''' <summary>
    ''' Without these removals, the application filter list and the shared transfer queue would
    ''' still call into this disposed form.
    ''' </summary>
    Private Sub LSAWebBrowser_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        Application.RemoveMessageFilter(Me)
        RemoveHandler FileTransferObject.RunWorkerCompleted, AddressOf oFileTransfer_RunWorkerCompleted
    End Sub


    ''' <summary>
    ''' Returning True drops the message before any control sees it. The low bits of WParam are read
    ''' as a key code for every message. Browser navigation keys are dropped, and F5 is dropped when
    ''' Msg is 256. Ctrl+P is dropped while Control is recorded as down, and for other keys only Msg
    ''' 260 is dropped.
    ''' </summary>
    Public Function PreFilterMessage(ByRef m As System.Windows.Forms.Message) As Boolean Implements System.Windows.Forms.IMessageFilter.PreFilterMessage
        ' Static keeps the Control key state between calls for this instance. A Control message
        ' with Msg 256 sets it, and any other Control message clears it.
        Static bControlDown As Boolean
        Select Case CType(m.WParam.ToInt64 And Keys.KeyCode, Keys)
            Case Keys.BrowserBack, Keys.BrowserFavorites, Keys.BrowserForward, Keys.BrowserHome, Keys.BrowserRefresh, Keys.BrowserSearch, Keys.BrowserStop
                Return True
            Case Keys.RButton : Return (m.Msg > 511 AndAlso m.Msg < 519)
            Case Keys.Back
                ' Backspace is not dropped. It sets m_wbe.Bstop while Msg is 256 and clears it for
                ' other messages, and the function then returns False.
                If m.Msg = 256 Then m_wbe.Bstop = True Else m_wbe.Bstop = False
            Case Keys.F5 : Return (m.Msg = 256)
            Case Keys.ControlKey
                If m.Msg = 256 Then bControlDown = True Else bControlDown = False
            Case Keys.P : Return bControlDown
            Case Keys.None : Return False
            Case Else : Return (m.Msg = 260)
        End Select
    End Function

    ''' <summary>
    ''' A cancelled navigation hides the progress bar and the print toolbar.
    ''' </summary>
    Private Sub wb_NavigationCancelled() Handles m_wbe.NavigationCancelled
        m_oProgressBar.Visible = False
        ShowPrintToolbar(False)
    End Sub

    ''' <summary>
    ''' A print-forms page that never reported a job count raises MergePrintComplete here. For a
    ''' contractor invoice the user gets a yes/no question, and on No the stored page, with "---"
    ''' turned back into "&amp;", is shown as a full link. The invoice is then marked done, a
    ''' missing file is logged, and ContractorInvoiceFinished is raised.
    ''' </summary>
    Private Sub LSAWebBrowser_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

        If m_bIsPrintForms = True Then
            If m_bDoNotPrintClicked = False Then
                ChildBrowser_MergePrintComplete(Me)
            End If
        End If

        m_oProgressBar.Visible = False

        RemoveHandler ServerEvent, AddressOf HandleServerEvent
        RemoveHandler FileTransferObject.RunWorkerCompleted, AddressOf oFileTransfer_RunWorkerCompleted

        If m_bContractorInvoice Then
            If MessageBox.Show(Me, m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient._3750), m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient._3751), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                m_sRequestPage = Replace(m_sRequestPage, "---", "&")
                Using oForm As New Plus.fContractorInvoiceLink(m_sWebSiteURL & m_sRequestPage)
                    oForm.ShowDialog(Me)
                End Using
            End If
            m_bContractorInvoiceDone = True
            If Not System.IO.File.Exists(m_sInvoicePath) Then
                ' A failure while logging the missing file is swallowed, so
                ' ContractorInvoiceFinished is still raised.
                Try
                    Dim oError As New PlusDomain.ErrorLogDO
                    oError.ErrorMessage = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient._3752) & m_sInvoicePath
                    m_oClientData.LogError(oError)
                Catch exc As Exception

                End Try
            End If
            RaiseEvent ContractorInvoiceFinished()
        End If

    End Sub

    ''' <summary>
    ''' Repeats the ShowPrintToolbar layout on each resize while the toolbar is visible, leaving out
    ''' the progress bar height when there is no bar.
    ''' </summary>
    Private Sub LSAWebBrowser_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If tsBrowser.Visible Then
            m_wbe.Dock = DockStyle.None
            m_wbe.Top = tsBrowser.Bottom
            If m_oProgressBar Is Nothing Then
                m_wbe.Height = Me.Height - tsBrowser.Height - 20
            Else
                m_wbe.Height = Me.Height - tsBrowser.Height - m_oProgressBar.Height - 20
            End If
            m_wbe.Left = 1
            m_wbe.Width = Me.Right - Me.Left - 17
        Else
            m_wbe.Dock = DockStyle.Fill
        End If
    End Sub

    Private Sub SetupDisplay()
        Me.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient._3114)
    End Sub


    ''' <summary>
    ''' Mono's MDI window manager keeps its LocationChanged/SizeChanged/... handlers on a form after its MdiParent is
    ''' cleared, and they throw on the missing parent at the next move or show: they are taken off the form here.
    ''' </summary>
    Private Sub DropMdiHandlers()
        ' Reads the form's protected Events list through reflection. The keys for Control's events
        ' are its non-public static fields whose names end in "Event".
        Dim oEvents As System.ComponentModel.EventHandlerList = CType(GetType(System.ComponentModel.Component).GetProperty("Events", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Me), System.ComponentModel.EventHandlerList)
        For Each oKey As Object In GetType(Control).GetFields(Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).Where(Function(x) x.Name.EndsWith("Event")).Select(Function(x) x.GetValue(Nothing))
            For Each d As [Delegate] In If(oEvents(oKey)?.GetInvocationList(), New [Delegate]() {})
                ' Only delegates whose target type is named MdiWindowManager are removed. Handlers
                ' with any other target stay attached.
                If d.Target IsNot Nothing AndAlso d.Target.GetType().Name = "MdiWindowManager" Then oEvents.RemoveHandler(oKey, d)
            Next
        Next
    End Sub

End Class
