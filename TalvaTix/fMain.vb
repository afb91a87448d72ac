Imports PlusClientData
Imports PlusClientData.cClientData
Imports PlusCommon
Imports PlusDomain
Imports PlusBusiCommon
Imports PlusDataTransfer
Imports System.ComponentModel
Imports System.Threading
Imports System.IO
Imports System.Configuration
Imports System.Runtime.InteropServices
Imports System.Security.Principal
Imports Newtonsoft.Json
Imports PlusResource

''' <summary>
''' Main MDI parent window. Its Load handler builds the shared client data object and runs login and
''' setup. A one-minute timer drives background uploads, manifest sync and offline data refresh, and
''' a separate session timer logs the user out. Toolbar buttons open the child service forms and
''' disable each other until the open form closes.
''' </summary>
Public Class fMain
    ''' <summary>
    ''' Shared by almost every method below and created only in fMain_Load. Many members read it
    ''' without a null check, so they assume Load has already run. The exception handlers do check
    ''' it for Nothing before logging.
    ''' </summary>
    Public WithEvents m_oClientData As cClientData

    ''' <summary>
    ''' Created in LoginAndSetup2 with a 60000 ms (one minute) interval. Because the field is
    ''' WithEvents, m_tOfflineDataTimer_Tick attaches to whichever timer object is assigned here.
    ''' The tick handler, UpdateOfflineStatus and EnableTimer all switch its Enabled flag.
    ''' </summary>
    Private WithEvents m_tOfflineDataTimer As System.Windows.Forms.Timer
    ''' <summary>
    ''' Only the FileTransferQueue property creates this, on first access. Being WithEvents, its
    ''' TransferStatus event reaches m_oFileTransfer_TransferStatus and from there the status bar.
    ''' </summary>
    Private WithEvents m_oFileTransferQ As PlusClientData.cFileTransferQueue
    ''' <summary>
    ''' Reassigned in UpdateOfflineData. As a WithEvents field, each new assignment moves the
    ''' SnapshotUpdateComplete and SnapshotUpdateFailed handlers onto the new object.
    ''' </summary>
    Private WithEvents m_oDataLoc As cDataLocation
    ''' <summary>
    ''' Set up the same way as m_oDataLoc. Its StaticUpdateComplete and StaticUpdateFailed events
    ''' feed UpdateOfflineStatus.
    ''' </summary>
    Private WithEvents m_oDataStatic As cDataStatic
    ''' <summary>
    ''' Assigned only in the constructor. It gates the deployment-specific first-run work in
    ''' FirstRunSetup.
    ''' </summary>
    Private ReadOnly m_bIsNetworkDeployed As Boolean = False
    ''' <summary>
    ''' Number of background update threads started by UpdateOfflineData that have not yet reported
    ''' back. UpdateOfflineStatus lowers it and re-enables the timer and service buttons when it
    ''' reaches zero.
    ''' </summary>
    Private m_iRunningUpdates As Int16 = 0
    ''' <summary>
    ''' Set just before UpdateOfflineData calls UpdateOfflineStatus, so that call does not lower
    ''' m_iRunningUpdates for an update that has only just started. UpdateOfflineStatus clears it
    ''' again in its non-zero branch.
    ''' </summary>
    Private m_bInitialOfflineStatusSetup As Boolean = False
    ''' <summary>
    ''' Created on each interactive login with an interval of 43200000 ms, which is 12 × 60 × 60 ×
    ''' 1000, or twelve hours. Its tick logs the user out.
    ''' </summary>
    Private WithEvents m_tUserSessionTimer As System.Windows.Forms.Timer
    ''' <summary>
    ''' Created in fMain_Load. It is set to Nothing when updateApp returns False or FailedEvent
    ''' fires, which stops the hourly update check in the timer tick and the version text in Load.
    ''' </summary>
    Private WithEvents m_oUpdater As cUpdater
    ''' <summary>
    ''' Created on the first updater progress event that starts a download, then reused and hidden
    ''' rather than recreated.
    ''' </summary>
    Private m_oUpdaterProgress As fUpdaterProgress
    ''' <summary>
    ''' Copied from the terminal's ForceFullSync flag during login. It is passed to
    ''' UpdateOfflineData as the delete-before-update argument and then cleared, so it takes effect
    ''' once per login.
    ''' </summary>
    Private m_bForceSnapshotUpdate As Boolean = False
    ''' <summary>
    ''' Nesting counter behind IsFileTransfering. It is changed only through SetFileTransfering,
    ''' which keeps it at zero or above.
    ''' </summary>
    Private m_iFileTransferingCount As Integer
    ''' <summary>
    ''' Web service client built in fMain_Load. It is handed to the HMU, quick service and fleet
    ''' service forms.
    ''' </summary>
    Private m_oWebService As PlusClientData.GalvoNia.ILSWebService
    ''' <summary>
    ''' Read-only and set once in the constructor. It is passed to the cClientData constructor in
    ''' Load.
    ''' </summary>
    Public ReadOnly m_sPlusVersion As String
    ''' <summary>
    ''' WithEvents so that fServiceR_formClosed runs when this service form closes and re-enables
    ''' the buttons that tbutService_Click disabled.
    ''' </summary>
    Private WithEvents fService As fServiceR
    ''' <summary>
    ''' WithEvents for the same reason: fDebug_formClosed restores the buttons that tbutDebug_Click
    ''' disabled.
    ''' </summary>
    Private WithEvents fDebug As fDebug

#Region "Plus Common Functions"

    ''' <summary>
    ''' Calls nest, so each True must be paired with a False. For example, True, True, False leaves
    ''' the count at 1 and IsFileTransfering still reports True. An extra False is clamped at 0
    ''' rather than going negative, and True first lifts any negative value to 0 before adding one.
    ''' </summary>
    Public Sub SetFileTransfering(ByVal bOn As Boolean)
        If (bOn) Then
            If m_iFileTransferingCount < 0 Then
                m_iFileTransferingCount = 0
            End If

            m_iFileTransferingCount += 1
        Else
            m_iFileTransferingCount -= 1

            If m_iFileTransferingCount < 0 Then
                m_iFileTransferingCount = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Can be called from worker threads. BeginInvoke followed at once by EndInvoke hands the call
    ''' to the UI thread and blocks the caller until it has run. An explicit message wins; with no
    ''' message, a default localized text is shown while transferring. Calling it with no arguments
    ''' clears the label, and every exception is swallowed.
    ''' </summary>
    Public Sub UpdateFileTransferStatus(Optional ByVal bTransferring As Boolean = False, Optional ByVal sMessage As String = "")
        Try
            If Me.InvokeRequired Then
                Dim dlg As New dlgUpdateFileTransferStatus(AddressOf UpdateFileTransferStatus)
                Dim iar As IAsyncResult = Me.BeginInvoke(dlg, New Object() {bTransferring, sMessage})
                Me.EndInvoke(iar)
            Else
                ' if a message was provided, set it
                If (Not String.IsNullOrEmpty(sMessage)) Then
                    tslFileTransfer.Text = sMessage
                ElseIf (bTransferring) Then
                    ' no message was provided, but we're transfering something
                    tslFileTransfer.Text = m_oClientData.LangResource.GetTextC(ResTextClient.le)
                Else
                    tslFileTransfer.Text = ""
                End If
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' True while any SetFileTransfering(True) is still unmatched. Upload routines and the timer
    ''' tick read it to skip work while another transfer is running. It is separate from
    ''' FileTransferQueue.IsBusy.
    ''' </summary>
    Public ReadOnly Property IsFileTransfering() As Boolean
        Get
            Return m_iFileTransferingCount > 0
        End Get
    End Property

    ''' <summary>
    ''' Lazily created with the current m_oClientData, so it must not be read before fMain_Load has
    ''' assigned that object. Assigning the WithEvents field is also what hooks the TransferStatus
    ''' handler.
    ''' </summary>
    Public ReadOnly Property FileTransferQueue() As cFileTransferQueue
        Get
            If m_oFileTransferQ Is Nothing Then
                m_oFileTransferQ = New cFileTransferQueue(m_oClientData)
            End If

            Return m_oFileTransferQ
        End Get
    End Property

    ''' <summary>
    ''' When offline the getter reports False whatever the timer's real state, and the setter
    ''' changes nothing. Both only act on the timer while the client data reports online.
    ''' </summary>
    Public Property EnableTimer() As Boolean
        Get
            If (m_oClientData.IsOnline()) Then
                Return m_tOfflineDataTimer.Enabled
            End If

            Return False
        End Get

        Set(ByVal value As Boolean)

            If (m_oClientData.IsOnline()) Then
                m_tOfflineDataTimer.Enabled() = value
            End If

        End Set
    End Property

    ''' <summary>
    ''' Logs an unhandled exception object through the client data when it exists. Before fMain_Load
    ''' creates the client data, the exception is dropped.
    ''' </summary>
    Friend Sub GeneralUnhandledErrorHandler(ByVal sender As Object, ByVal e As System.UnhandledExceptionEventArgs)
        If Not (m_oClientData Is Nothing) Then
            m_oClientData.LogException(e.ExceptionObject)
        End If
    End Sub

    ''' <summary>
    ''' Does the same for UI-thread exceptions, taking the exception from the thread event
    ''' arguments.
    ''' </summary>
    Friend Sub GeneralThreadUnhandledErrorHandler(ByVal sender As Object, ByVal e As System.Threading.ThreadExceptionEventArgs)
        If Not (m_oClientData Is Nothing) Then
            m_oClientData.LogException(e.Exception)
        End If
    End Sub

    ''' <summary>
    ''' Called after login and from HandleDataWebOnlineState. Online, the optional buttons appear
    ''' only when the user holds the matching security token. Offline, only the web, manual event
    ''' log and debug items are hidden, and the Enabled state set by SetupForOfflineMode on the
    ''' service buttons is left alone.
    ''' </summary>
    Private Sub UpdateMenusAndButtons()

        If (m_oClientData.IsOnline()) Then

            tsmOffline.Visible = False
            tsmOnline.Visible = True
            tbutChangeSolution.Visible = True
            tbutOpenWeb.Visible = True

            tbutManualEventLog.Visible = m_oClientData.HasToken(SecTokID.ManualUpload)

            tbutServiceCamera.Enabled = m_oClientData.HasToken(SecTokID.serviceCam)

            tbutService.Enabled = True
            tsButMMUService.Visible = m_oClientData.HasToken(SecTokID.HmuService)
            tsButMMUService.Enabled = True
            tButQuickService.Visible = m_oClientData.HasToken(SecTokID.QSvcSelectPrimary)
            tButQuickService.Enabled = True
            tButFleetService.Visible = m_oClientData.HasToken(SecTokID.FleetService)
            tButFleetService.Enabled = True

            tbutDebug.Visible = m_oClientData.HasToken(SecTokID.Debug)
            tbutDebug.Enabled = True

        Else
            tsmOffline.Visible = True
            tsmOnline.Visible = False
            tbutChangeSolution.Visible = True
            tbutOpenWeb.Visible = False
            tbutManualEventLog.Visible = False
            tbutDebug.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Used on logout to hide every menu item and tool button. The login and logout buttons are
    ''' switched by the caller, LogoutUser.
    ''' </summary>
    Private Sub HideMenusAndButtons()

        tsmOffline.Visible = False
        tsmOnline.Visible = False
        tbutService.Visible = False
        tsButMMUService.Visible = False
        tButQuickService.Visible = False
        tbutChangeSolution.Visible = False
        tbutOpenWeb.Visible = False
        tbutManualEventLog.Visible = False
        tbutServiceCamera.Visible = False
        tbutInventoryReceive.Visible = False
        tbutCalendar.Visible = False
        tButFleetService.Visible = False
        tbutDebug.Visible = False
    End Sub

    Private Sub HandleServerEvent(ByVal sEvent As String, ByVal sEventArgs As Array, ByVal oSendingBrowser As fWebBrowser)

    End Sub

    ''' <summary>
    ''' Shows messages raised by the client data by level. Level 3 or above opens the detailed error
    ''' dialog, level 2 shows a critical message box titled with the publish name, and levels below
    ''' 2 show nothing. For example, a level 1 message is ignored.
    ''' </summary>
    Private Sub HandleClientDataMessage(ByVal iLevel As Integer, ByVal sMessage As String, ByVal sDetails As String)
        If iLevel >= 3 Then
            Dim dlg As New fErrorMessage(sMessage, sDetails, m_oClientData)
            dlg.ShowDialog()
        ElseIf iLevel >= 2 Then
            MsgBox(sMessage, MsgBoxStyle.Critical, m_oClientData.m_oAppConfig.GetPublishName())
        End If
    End Sub

    ''' <summary>
    ''' Builds the embedded browser form from the current session: user name, decrypted stored
    ''' password, current location, language and site URL. It also shares this form's progress bar.
    ''' On any exception it logs and returns Nothing.
    ''' </summary>
    Public Function CreateWebBrowserDlg(Optional ByVal sRequestedPage As String = "") As fWebBrowser
        Try
            Dim dlg As New fWebBrowser(Me, Me, m_oClientData)

            dlg.UserName = m_oClientData.LoginDR.UserName()
            dlg.Password = cCrypt.Decrypt(m_oClientData.LoginDR.Password())
            dlg.LocationID = m_oClientData.GetLocationIDCur()
            dlg.LanguageID = m_oClientData.SettingsGeneral.LanguageID()
            dlg.WebsiteURL = m_oClientData.SettingsGeneral.WebsiteURL()
            dlg.ProgressBar = pbMain

            ' A blank or whitespace page argument leaves the browser's own default page in place.
            If Not String.IsNullOrWhiteSpace(sRequestedPage) Then
                dlg.RequestedPage = sRequestedPage
            End If

            Return dlg
        Catch ex As Exception
            If Not (m_oClientData Is Nothing) Then
                m_oClientData.LogException(ex)
            End If

            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Matches only the exact runtime type, not subclasses, and returns the first MDI child found
    ''' or Nothing. Forms that are not MDI children of this window are never found here.
    ''' </summary>
    Public Function GetChildType(ByVal FormType As Type) As Form
        For Each CheckForm As Form In MdiChildren
            If CheckForm.GetType() Is FormType Then
                Return CheckForm
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Brings an existing child of that type to the front and reports whether one existed. Callers
    ''' use a False result to decide that they must create the form.
    ''' </summary>
    Public Function DisplayChildForm(ByVal FormType As Type) As Boolean
        Dim form As Form = GetChildType(FormType)

        If form Is Nothing Then
            Return False
        End If

        form.BringToFront()
        Return True
    End Function

    Public Function ChildFormExists(ByVal FormType As Type) As Boolean
        Dim form As Form = GetChildType(FormType)

        If form Is Nothing Then
            Return False
        End If

        Return True
    End Function

    ' see if any window besides the current one is active, don't exit until all are closed
    Public Sub CloseFormsandWindows(ByVal fParent As Form)
        Try
            ' close all child windows
            For Each fTemp As Form In fParent.MdiChildren
                Try
                    fTemp.Close()
                    fTemp.Dispose()
                Catch ex As Exception
                End Try
            Next

            ' close all child forms
            Dim bDone As Boolean

            Do
                bDone = True

                Dim childforms As FormCollection = My.Application.OpenForms

                Try
                    For Each fTemp As Form In childforms
                        ' Forms owned by another thread and any form with this form's Name are
                        ' skipped. This keeps the main window open while everything else closes.
                        If Not fTemp.InvokeRequired Then
                            If fTemp.Name <> Me.Name Then
                                CloseForm(fTemp)
                            End If
                        End If
                    Next
                Catch ex As Exception
                    bDone = False
                End Try
            Loop Until bDone = True
        Catch ex As Exception
            If Not (m_oClientData Is Nothing) Then
                m_oClientData.LogException(ex)
            End If
        End Try
    End Sub

    Delegate Sub CloseMethod(ByVal fTemp As Form)
    ''' <summary>
    ''' Does nothing for a disposed form. For a form on another thread it re-enters itself through a
    ''' synchronous Invoke, so Close always runs on the form's own thread.
    ''' </summary>
    Private Sub CloseForm(ByVal fTemp As Form)
        If Not fTemp.IsDisposed Then
            If fTemp.InvokeRequired Then
                Dim oClose As New CloseMethod(AddressOf CloseForm)
                Dim args As Object() = New Object() {fTemp}
                fTemp.Invoke(oClose, args)
            Else
                fTemp.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Combines two checks. While a transfer is queued or running, a logged-in user is asked to
    ''' confirm, and answering No blocks the close; with no login the question is skipped. A service
    ''' form whose Continue button is visible and enabled always blocks the close and is brought
    ''' forward.
    ''' </summary>
    Private Function AllowApplicationClose() As Boolean
        Dim bRetVal As Boolean = True

        ' if user is attempting to exit, check if there are transfers that need to be completed
        If FileTransferQueue.IsBusy OrElse IsFileTransfering Then
            If (Not m_oClientData.LoginDR Is Nothing) Then
                If MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.lf) & "CydeZo Plus Client?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                    bRetVal = False
                End If
            End If
        End If

        ' if there is a service running, ask user if really want to close
        Dim fServiceWindow As fServiceR = GetChildType(GetType(fServiceR))

        If ((Not fServiceWindow Is Nothing) AndAlso (fServiceWindow.butContinue.Enabled And fServiceWindow.butContinue.Visible = True)) Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.lg))
            DisplayChildForm(GetType(fServiceR))
            bRetVal = False
        End If

        Return bRetVal
    End Function

    Private m_bExiting As Boolean
    ''' <summary>
    ''' MyBase runs first so MDI children can set e.Cancel. m_bExiting is set before
    ''' Application.Exit so a nested FormClosing returns at once. After a permitted close the
    ''' current process is killed, which ends it immediately, so nothing placed after that call
    ''' would run.
    ''' </summary>
    Protected Overrides Sub OnFormClosing(ByVal e As System.Windows.Forms.FormClosingEventArgs)
        MyBase.OnFormClosing(e)
        ' Mono's Application.Exit raises FormClosing again (.NET not while exiting): without this it recurses to a stack overflow.
        If m_bExiting Then Return
        Try
            ' make sure it's okay to close the app (an MDI child that refused, e.g. a running Quick Service, has set e.Cancel)
            If Not AllowApplicationClose() OrElse e.Cancel Then
                e.Cancel = True
            Else
                m_bExiting = True
                Application.Exit()
                Dim myProc As Process = Process.GetCurrentProcess
                myProc.Kill()
            End If
        Catch ex As Exception
            If Not (m_oClientData Is Nothing) Then
                m_oClientData.LogException(ex)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' DoEvents lets the label repaint while long work runs on the UI thread. It also dispatches
    ''' other queued messages, such as clicks and timer ticks, in the middle of the caller's work.
    ''' </summary>
    Public Sub ShowStatus(ByVal sMessage As String)
        Try
            tslProcess.Text = sMessage
            System.Windows.Forms.Application.DoEvents()
        Catch ex As Exception
            If Not (m_oClientData Is Nothing) Then
                m_oClientData.LogException(ex, True)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Shows or hides the Help and Settings menus. It is called with True after login and False on
    ''' logout.
    ''' </summary>
    Private Sub ToggleBaseMenuItems(ByVal bShow)
        tsmiHelp.Visible = bShow
        tsiSettingsToolStripMenuItem.Visible = bShow
    End Sub

#End Region

#Region " Main Program Functions"

    ''' <summary>
    ''' Runs only for a network-deployed install on its first run. It copies the Start Menu
    ''' shortcut, found under a localized folder and the publish name, to the desktop, renamed after
    ''' the publish name and overwriting any earlier copy. Any failure is ignored. The language
    ''' selection dialog is then shown under the same first-run test.
    ''' </summary>
    Private Sub FirstRunSetup()
        ' If first run and online, create shortcut on the desktop
        Try
            If m_bIsNetworkDeployed Then
                If System.Deployment.Application.ApplicationDeployment.CurrentDeployment.IsFirstRun Then
                    Dim sShortcutFileName As String
                    Dim sModeFolder As String
                    Dim sName As String
                    Dim sPath As String

                    ' 20140218 - now only use publish name
                    sModeFolder = m_oClientData.m_oAppConfig.GetPublishName()
                    sName = "CydeZo Plus Client"

                    ' look for shortcut in Start Menu
                    sShortcutFileName = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.StartMenu), m_oClientData.LangResource.GetTextC(ResTextClient.lp), sModeFolder, sName + ".appref-ms")

                    ' write file to desktop
                    sPath = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
                    sPath = Path.Combine(sPath, sModeFolder + ".appref-ms")
                    File.Copy(sShortcutFileName, sPath, True)
                End If
            End If
        Catch ex As Exception
        End Try

        If (m_bIsNetworkDeployed) Then
            If System.Deployment.Application.ApplicationDeployment.CurrentDeployment.IsFirstRun Then
                Dim frmSelectLanguage As New fSelectLanguage(m_oClientData)
                frmSelectLanguage.ShowDialog(Me)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Prepares the toolbar for offline work. The HMU, quick and fleet service buttons are always
    ''' disabled. The regular service and inventory receive buttons are enabled only when the
    ''' current location record has a LocationID above zero. A missing record is replaced by a new
    ''' empty one so the reads below do not fail, and all exceptions are ignored.
    ''' </summary>
    Private Sub SetupForOfflineMode()
        Try
            Dim oLocation As cLocationDR

            tsButMMUService.Enabled = False
            tButQuickService.Enabled = False
            tButFleetService.Enabled = False
            tbutService.Enabled = False

            oLocation = m_oClientData.GetLocationDR(m_oClientData.GetLocationIDCur())

            If oLocation Is Nothing Then
                oLocation = New cLocationDR()
            End If

            ' set appropriate values for inventory with what is assigned in the branch
            m_oClientData.SettingsGeneral.SolutionValue = oLocation.SolutionValue
            tbutService.Enabled = (oLocation.LocationID > 0)

            tbutInventoryReceive.Enabled = tbutService.Enabled


        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Builds the status bar user text. With no login it uses a not-logged-in text; otherwise an
    ''' online or offline prefix followed by the user's full name. In both cases it then appends
    ''' separator texts with the current location name and the terminal id.
    ''' </summary>
    Private Sub UpdateLocationDisplay()
        Dim sMsg As String = ""

        If IsNothing(m_oClientData.LoginDR()) Then
            sMsg = m_oClientData.LangResource.GetTextC(ResTextClient.r2)
        Else

            If m_oClientData.IsOnline Then
                sMsg = m_oClientData.LangResource.GetTextC(ResTextClient.te)
            Else
                sMsg = m_oClientData.LangResource.GetTextC(ResTextClient.[when])
            End If

            sMsg += m_oClientData.LoginDR.FullName()

        End If

        '  append the name of current branch
        sMsg += m_oClientData.LangResource.GetTextC(ResTextClient.r4) + m_oClientData.GetLocationName(m_oClientData.GetLocationIDCur())

        sMsg += m_oClientData.LangResource.GetTextC(ResTextClient.r6) + CStr(m_oClientData.GetSettingsLocationCur().TerminalId())

        tslUserName.Text = sMsg

    End Sub

    ''' <summary>
    ''' Online, messages come from the web service, and if that call throws the client is switched
    ''' offline. The offline test that follows reads the state again, so a failed online fetch falls
    ''' through to the cached offline messages, unless the caller is quick service. Each message is
    ''' then shown as its own modal dialog, one after another.
    ''' </summary>
    Public Sub ShowSystemMessages(ByVal iRecipientID As Long, ByVal iMessageType As PlusDomain.SystemMessageTypeID, ByRef oMainForm As fMain, ByVal iLocationID As PlusDomain.LocationID, Optional ByVal bFromQS As Boolean = False)
        Dim oMessages As List(Of cSystemMessageListDR)
        Dim oOfflineMessages As List(Of cSystemMessageOfflineListDR)

        oMessages = New List(Of cSystemMessageListDR)()

        ' attempt to get messages from the database
        If m_oClientData.IsOnline Then
            Try
                oMessages = cObject.FromSerialList(Of cSystemMessageListDR)(m_oClientData.LSWebService().IID_GetSystemMessageList(m_oClientData.DataWebSession(), iRecipientID, iMessageType, False, m_oClientData.GetJurisdictionID(), False))
            Catch
                m_oClientData.SetOnlineStateOff()
            End Try
        End If

        If (Not m_oClientData.IsOnline) And (Not bFromQS) Then
            oOfflineMessages = m_oClientData.GetDataStatic().GetSystemMessageOfflineList(iLocationID)
            ' Offline messages are cached per location, so they are narrowed to the requested
            ' recipient here. Only messages not yet marked viewed are added.
            oOfflineMessages = oOfflineMessages.Where(Function(x) x.RecipientID() = iRecipientID).ToList()

            For Each oOfflineMessage As cSystemMessageOfflineListDR In oOfflineMessages
                If Not (oOfflineMessage.Viewed()) Then
                    oMessages.Add(New cSystemMessageListDR(oOfflineMessage.SystemMessageID(), oOfflineMessage.SystemMessage()))
                End If
            Next

        End If

        For Each oSystemMessage As cSystemMessageListDR In oMessages
            Dim frmSystemMessage As New fSystemMessage(oMainForm, m_oClientData)

            ' set the system message
            frmSystemMessage.SystemMessage = oSystemMessage.SystemMessage()
            frmSystemMessage.SystemMessageID = oSystemMessage.SystemMessageID()
            frmSystemMessage.FromName = oSystemMessage.FromName()
            frmSystemMessage.FromWebUserID = oSystemMessage.FromWebUserID()
            frmSystemMessage.Subject = oSystemMessage.Subject()
            frmSystemMessage.ShowDialog(Me)
        Next
    End Sub

    ''' <summary>
    ''' Attached to the client data's online-state event in fMain_Load. The flag argument is not
    ''' read, because both called methods query IsOnline themselves.
    ''' </summary>
    Public Sub HandleDataWebOnlineState(ByVal bOnline As Boolean)
        UpdateLocationDisplay()
        UpdateMenusAndButtons()

    End Sub

    ''' <summary>
    ''' Allows up to four hours of clock skew. For example, with a last login at 10:00 the check
    ''' value is 06:00: a clock showing 07:30 passes and stores 07:30, while 05:30 shows the error
    ''' and ends the process. A missing or invalid value, or any exception, simply stores the
    ''' current time.
    ''' </summary>
    Private Sub CheckOfflineClockTampering()
        Try
            Dim LastLogin As DateTime
            ' Make sure the user is not time warping
            If (Not (IsNothing(m_oClientData.SettingsGeneral.LastLogin)) AndAlso (IsDate(m_oClientData.SettingsGeneral.LastLogin))) Then

                LastLogin = m_oClientData.SettingsGeneral.LastLogin.AddHours(-4)

                If (LastLogin > Now()) Then
                    MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.r8), MsgBoxStyle.Critical, m_oClientData.LangResource.GetTextC(ResTextClient.r0))
                    End
                Else
                    ' set the new date
                    m_oClientData.SettingsGeneral.LastLogin = Now()
                End If
            Else
                m_oClientData.SettingsGeneral.LastLogin = Now()
            End If
        Catch
            m_oClientData.SettingsGeneral.LastLogin = Now()
        End Try
    End Sub

    Private Sub UploadOrphanLogs()
        ' Passes the shared queue and whether a service form is open. The manifest code can then
        ' account for a service that is still in progress.
        m_oClientData.GetManifestWork().UploadOrphanFiles(FileTransferQueue, ChildFormExists(GetType(fServiceR)))
    End Sub

    ''' <summary>
    ''' Starts background refreshes of the location snapshot and of static data. It does nothing
    ''' unless the online check passes and some update is enabled or forced. Each kind still needs
    ''' its own Enabled setting, and then runs when forced or when more minutes than its interval
    ''' have passed. For example, with an interval of 60, a last sync 61 minutes ago runs and one 60
    ''' minutes ago does not.
    ''' </summary>
    Friend Sub UpdateOfflineData(ByVal bForceSnapshotUpdate As Boolean, ByVal bForceSnapshotDeleteBeforeUpdate As Boolean, ByVal iLocationID As LocationID)
        Dim oSettingLocation As cSettingsLocation

        If (m_oClientData.OnlineCheck() AndAlso (m_oClientData.SettingsGeneral().SnapshotUpdateEnabled() Or m_oClientData.SettingsGeneral().StaticUpdateEnabled() Or bForceSnapshotUpdate)) Then
            Dim iThreadUpdateStat As System.Threading.Thread

            oSettingLocation = m_oClientData.GetSettingsLocation(iLocationID)

            ' snapshot count
            If (m_oClientData.SettingsGeneral.SnapshotUpdateEnabled()) Then
                If bForceSnapshotUpdate OrElse DateDiff(DateInterval.Minute, oSettingLocation.LastSyncDT(), Now()) > m_oClientData.SettingsGeneral().SnapshotInterval() Then
                    Me.ShowStatus(m_oClientData.LangResource.GetTextC(ResTextClient.tc))

                    ' New data objects are assigned to the WithEvents fields before the thread
                    ' starts, so the completion events are already handled when the worker raises
                    ' them.
                    m_oDataLoc = m_oClientData.GetDataLocation(iLocationID)
                    m_oDataStatic = New cDataStatic(m_oClientData)

                    ' Counted before UpdateOfflineStatus is called. With the initial flag set,
                    ' that call skips the decrement and takes its non-zero branch, which disables
                    ' the timer and the service buttons until the worker reports back.
                    m_iRunningUpdates += 1

                    ' snapshot count
                    m_bInitialOfflineStatusSetup = True

                    UpdateOfflineStatus()

                    ' Deleting the snapshot also clears LastSyncDT and saves it. If the refresh
                    ' that follows fails, the interval test treats the location as due for a new
                    ' sync.
                    If bForceSnapshotDeleteBeforeUpdate Then
                        m_oDataLoc.DeleteSnapshot()
                        oSettingLocation.LastSyncDT = Nothing
                        oSettingLocation.SaveSettingsLoc()
                    End If

                    ' The worker thread is a background thread, so it does not keep the process
                    ' alive on exit. Its events arrive on the worker thread and are marshalled to
                    ' the UI thread by UpdateOfflineStatus.
                    iThreadUpdateStat = New Thread(AddressOf m_oDataLoc.UpdateSnapshot)
                    iThreadUpdateStat.IsBackground = True
                    iThreadUpdateStat.Start()
                End If
            End If

            If (m_oClientData.SettingsGeneral.StaticUpdateEnabled()) Then
                If bForceSnapshotUpdate OrElse DateDiff(DateInterval.Minute, oSettingLocation.LastStaticUpdateDT(), Now()) > m_oClientData.SettingsGeneral.StaticInterval() Then
                    ' The static branch reuses the objects from the snapshot branch when both run
                    ' in the same call, and creates them only when this branch runs alone. Example
                    ' trace with both kinds due: the counter goes 0 to 1 to 2, and the buttons
                    ' come back only after both completion events have brought it back to 0.
                    If (m_oDataLoc Is Nothing) Then
                        m_oDataLoc = m_oClientData.GetDataLocation(iLocationID)
                    End If

                    If (m_oDataStatic Is Nothing) Then
                        m_oDataStatic = New cDataStatic(m_oClientData)
                    End If

                    Me.ShowStatus(m_oClientData.LangResource.GetTextC(ResTextClient.tg))

                    m_iRunningUpdates += 1

                    m_bInitialOfflineStatusSetup = True

                    UpdateOfflineStatus()
                    iThreadUpdateStat = New Thread(AddressOf m_oDataStatic.UpdateStaticDataCur)
                    iThreadUpdateStat.IsBackground = True
                    iThreadUpdateStat.Start()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs only while online with no other transfer in progress, and claims the transfer counter
    ''' until the Finally block. Loose files in the failed folder are zipped into one uniquely named
    ''' archive and uploaded. Zip files already in the folder are then uploaded one by one, each
    ''' moved to the archive folder.
    ''' </summary>
    Private Sub UploadFailedDirectory(ByVal oFileTransfer As cFileTransferThread)
        If (m_oClientData.IsOnline AndAlso Not IsFileTransfering) Then
            Try
                Dim sDirectory As String
                Dim sArchiveDirectory As String
                Dim sAllFiles() As String
                Dim sZipFiles() As String
                Dim sLocationIDStr As String
                Dim sRenamedZipFilePath As String

                SetFileTransfering(True)
                sDirectory = m_oClientData.GetOfflinePath("failed\")

                If Directory.Exists(sDirectory) Then
                    sAllFiles = Directory.GetFiles(sDirectory)
                    ' The zip list is taken before the new archive is created. The new file is
                    ' written into the archive subfolder, so it is not picked up here.
                    sZipFiles = Directory.GetFiles(sDirectory, "*.zip")

                    If (sAllFiles.Length > 0) Then
                        sLocationIDStr = cClientData.GetLocationIDStr(m_oClientData.GetLocationIDCur)
                        sArchiveDirectory = Path.Combine(sDirectory, "archive\")

                        'upload the loose files as one zip
                        If (sAllFiles.Length - sZipFiles.Length > 0) Then
                            sRenamedZipFilePath = FileUtil.GetUniqueFilePath(sArchiveDirectory, "fail_", ".zip")

                            Using failedZipFile As New Ionic.Zip.ZipFile(sRenamedZipFilePath)
                                ' The selection is not recursive and excludes existing zips and
                                ' the archive entry, so earlier archives are not nested inside the
                                ' new one.
                                failedZipFile.AddSelectedFiles("name != *.zip AND name != 'archive'", sDirectory, "", False)

                                failedZipFile.Save()
                            End Using

                            ' On success the loose non-zip files are deleted. On failure the new
                            ' zip is removed instead, so the loose files stay and are bundled
                            ' again on the next call.
                            If (oFileTransfer.UploadFile(sRenamedZipFilePath, FileArea.Failed, sLocationIDStr, False)) Then
                                For Each sFile As String In Directory.GetFiles(sDirectory)
                                    ' delete only non-zip files
                                    If Path.GetExtension(sFile).ToLower() <> ".zip" Then
                                        FileUtil.FileDelete(sFile)
                                    End If
                                Next
                            Else
                                FileUtil.FileDelete(sRenamedZipFilePath)
                            End If
                        End If

                        'upload the zip archives
                        For Each sFile As String In sZipFiles
                            oFileTransfer.UploadFile(sFile, FileArea.Failed, sLocationIDStr, True, sArchiveDirectory)
                        Next

                    End If

                End If

            Catch ex As Exception
                If Not (m_oClientData Is Nothing) Then
                    m_oClientData.LogException(ex)
                End If
            Finally
                SetFileTransfering(False)
            End Try
        End If
    End Sub


    'note: this will only return false if the user fails to log in after 3 or chooses not to, it will also return true even if user does not choose a LS solution, and if there is a SS authentication error

    Private Function LoginAndSetup2(Optional ByVal sUserName As String = "", Optional ByVal sPassword As String = "", Optional ByVal bAutoLogin As Boolean = False) As Boolean
        Dim bOnline As Boolean
        Dim fLogin As Login
        Dim sMsg As String
        Dim oLocationDR As cLocationDR
        Dim oTerminalInfo As cTerminalInfoDR

        ' should already be online for autologin
        If (Not bAutoLogin) Then
            bOnline = m_oClientData.OnlineCheck()
        End If

        fLogin = New Login(Me, m_oClientData)

        ' if username and password are provided use them, otherwise present login form
        If ((Not String.IsNullOrEmpty(sUserName)) AndAlso (Not String.IsNullOrEmpty(sPassword))) Then
            fLogin.txtUserName.Text = sUserName
            fLogin.txtPassword.Text = sPassword
            fLogin.ProcessLogin(sUserName, sPassword, True)
        Else
            fLogin.ShowDialog(Me)
        End If

        ' The auth event records only the flags, never the credentials. For auto-login, a failed
        ' login also forces the client offline so the caller's online state matches.
        If (Not fLogin.Passed() OrElse fLogin.LoginDR Is Nothing) Then
            m_oClientData.LogAuthEvent("LOGIN_SETUP_INCOMPLETE", "AutoLogin=" & bAutoLogin.ToString() & "; Passed=" & fLogin.Passed.ToString() & "; LoginRecordPresent=" & (Not fLogin.LoginDR Is Nothing).ToString())

            If (bAutoLogin = True) Then
                m_oClientData.SetOnlineStateOff()
            End If

            Return False
        End If

        ' should return null if successful, otherwise there's an error message
        sMsg = m_oClientData.SetLogin(fLogin.LoginDR)

        ' A non-blank message from SetLogin means the login could not be bound to a location. The
        ' message is shown, the client goes offline and setup stops.
        If Not String.IsNullOrWhiteSpace(sMsg) Then
            m_oClientData.LogAuthEvent("LOGIN_SETUP_LOCATION_ERROR", "AutoLogin=" & bAutoLogin.ToString() & "; LocationID=" & m_oClientData.GetLocationIDCur().ToString())
            MsgBox(sMsg)
            m_oClientData.SetOnlineStateOff()
            Return False
        End If
        ' The device list depends on the logged-in user's brand, so it is filled only after
        ' SetLogin.
        InitializecbxDevice()
        Me.Show()

        ' Buttons tied to security tokens are shown only when the user holds that token. The
        ' others appear for every logged-in user.
        tbutService.Visible = True
        tsButMMUService.Visible = m_oClientData.HasToken(SecTokID.HmuService)
        tbutInventoryReceive.Visible = True
        tbutLogout.Visible = True
        tbutLogin.Visible = False
        tbutCalendar.Visible = True
        tButQuickService.Visible = m_oClientData.HasToken(SecTokID.QSvcSelectPrimary)
        tbutDebug.Visible = m_oClientData.HasToken(SecTokID.Debug)
        tButFleetService.Visible = m_oClientData.HasToken(SecTokID.FleetService)

        tbutChangeSolution.Visible = True
        tbutOpenWeb.Visible = True

        ' show the authenticated user
        ToggleBaseMenuItems(True)
        UpdateLocationDisplay()

        ' if still online
        If (m_oClientData.IsOnline()) Then
            oTerminalInfo = m_oClientData.VerifyTerminalInfo()

            ' A forced full sync requested by the server is kept in m_bForceSnapshotUpdate until
            ' UpdateOfflineData runs later in this method.
            m_bForceSnapshotUpdate = oTerminalInfo.ForceFullSync
            Me.ShowStatus(m_oClientData.LangResource.GetTextC(ResTextClient.tm))

            ' update location, and static data
            With m_oClientData.GetDataStatic()
                .UpdateLocation(m_oClientData.GetLocationIDCur())
                .UpdateUnifiedBase()
            End With

            'Problem Number: 008607
            'Checking to make sure time is within timezone

            If Not (m_oClientData.SettingsGeneral.TimeSyncDisable) And (m_oClientData.LoginDR.UserName.ToLower <> "plusadmin") Then

                ' In the development and test config modes only the whole-hour base offsets are
                ' compared. For example, a local offset of −5:00 against a location TimeZoneAdjust
                ' of −6 rejects the login. Because .Hours drops the minutes, a +5:30 zone compares
                ' as 5.
                If (m_oClientData.m_oAppConfig.ConfigMode.ToUpper = ConfigMode.DEV.ToString) OrElse
            (m_oClientData.m_oAppConfig.ConfigMode.ToUpper = ConfigMode.Debug.ToString.ToUpper) OrElse
            (m_oClientData.m_oAppConfig.ConfigMode.ToUpper = ConfigMode.MNDev.ToString.ToUpper) OrElse
            (m_oClientData.m_oAppConfig.ConfigMode.ToUpper = ConfigMode.TEST.ToString) Then

                    oLocationDR = m_oClientData.GetLocationDR(m_oClientData.GetLocationIDCur())

                    If (oLocationDR Is Nothing) Then
                        oLocationDR = New cLocationDR
                    End If

                    Dim locationTimeZone As Boolean = (TimeZoneInfo.Local.BaseUtcOffset.Hours <> oLocationDR.TimeZoneAdjust)
                    If locationTimeZone Then
                        MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.tn) & vbNewLine & m_oClientData.LangResource.GetTextC(ResTextClient.[to]) _
                               & TimeZoneInfo.Local.BaseUtcOffset.Hours.ToString() & "." & vbNewLine _
                               & m_oClientData.LangResource.GetTextC(ResTextClient.tp) & oLocationDR.Name & "'=" & oLocationDR.TimeZoneAdjust.ToString() & "." & vbNewLine _
                               & m_oClientData.LangResource.GetTextC(ResTextClient.tq), vbCritical, m_oClientData.LangResource.GetTextC(ResTextClient.tr) & oLocationDR.TimeZoneAdjust.ToString())
                        Return False
                    End If

                    ' When the offsets agree, the machine clock is set from the server's date and
                    ' time for the current location.
                    cSystemTime.SetLocalTimeX(m_oClientData.LSWebService.IID_GetServerDateTime(m_oClientData.DataWebSession(), m_oClientData.GetLocationIDCur()))

                Else
                    oLocationDR = m_oClientData.GetLocationDR(m_oClientData.GetLocationIDCur())

                    If (oLocationDR Is Nothing) Then
                        oLocationDR = New cLocationDR
                    End If

                    Dim oTimeZoneInfo As TimeZoneInfo = TimeZoneInfo.Local

                    ' In other modes, a mismatch between whether the local zone currently observes
                    ' daylight saving and the location's setting rejects the login. This happens
                    ' before the server is asked.
                    If LocalTimeZoneObservesDstByCurrentRule <> oLocationDR.DaylightSavingsTime Then
                        MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.tn) & vbNewLine _
                               & m_oClientData.LangResource.GetTextC(ResTextClient.[to]) & oTimeZoneInfo.BaseUtcOffset.Hours.ToString("D2") & ":" & oTimeZoneInfo.BaseUtcOffset.Minutes.ToString("D2") & ". Supports DST: " & If(LocalTimeZoneObservesDstByCurrentRule, "True", "False") & vbNewLine _
                               & m_oClientData.LangResource.GetTextC(ResTextClient.tp) & oLocationDR.Name & "'= " & oLocationDR.TimeZoneAdjust.ToString("D2") & ":" & oLocationDR.TimeZoneAdjustMinutes.ToString("D2") & ". Supports DST: " & If(oLocationDR.DaylightSavingsTime, "True", "False") & vbNewLine _
                               & m_oClientData.LangResource.GetTextC(ResTextClient.tq), vbCritical, m_oClientData.LangResource.GetTextC(ResTextClient.tr))
                        Return False
                    End If

                    ' The server checks the location against this machine's time-zone Id and
                    ' returns JSON. An invalid result rejects the login, and a valid one supplies
                    ' the local time used to set the clock.
                    Dim locationTimeZoneCheckDrJson As String = m_oClientData.LSWebService.GetInternationalLocationDateTime(m_oClientData.DataWebSession(), m_oClientData.GetLocationIDCur(), oTimeZoneInfo.Id)
                    Dim locationTimeZoneCheck As cLocationTimeZoneCheckDR = JsonConvert.DeserializeObject(Of cLocationTimeZoneCheckDR)(locationTimeZoneCheckDrJson)

                    If Not locationTimeZoneCheck.IsValid() Then
                        MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.tn) & vbNewLine _
                               & m_oClientData.LangResource.GetTextC(ResTextClient.[to]) & oTimeZoneInfo.BaseUtcOffset.Hours.ToString("D2") & ":" & oTimeZoneInfo.BaseUtcOffset.Minutes.ToString("D2") & ". Supports DST: " & If(LocalTimeZoneObservesDstByCurrentRule, "True", "False") & vbNewLine _
                               & m_oClientData.LangResource.GetTextC(ResTextClient.tp) & oLocationDR.Name & "'= " & locationTimeZoneCheck.LocationHourOffset.ToString("D2") & ":" & locationTimeZoneCheck.LocationMinuteOffset.ToString("D2") & ". Supports DST: " & If(oLocationDR.DaylightSavingsTime, "True", "False") & vbNewLine _
                               & m_oClientData.LangResource.GetTextC(ResTextClient.tq), vbCritical, m_oClientData.LangResource.GetTextC(ResTextClient.tr))
                        Return False
                    Else
                        cSystemTime.SetLocalTimeX(locationTimeZoneCheck.LocalTime)
                    End If
                End If
            End If

            ' The display is refreshed because the clock and location data may have changed.
            ' DoEvents then lets it repaint before the slower manifest work.
            Me.UpdateLocationDisplay()
            Application.DoEvents()

            ' process manifests and files uploads/downloads
            Me.ShowStatus(m_oClientData.LangResource.GetTextC(ResTextClient.tt))

            ' making the call to upload manifests works for both online/offline scenarios
            With m_oClientData.GetManifestWork()
                ' upload any pending manifests
                .UploadPendingManifests()

                ' then complete the current one if one exists
                .CompleteManifestAndSync()
            End With

            ' The online state is checked again before the orphan-log and download steps, which
            ' call the server.
            If m_oClientData.IsOnline Then
                ' check for orphan logs belonging to the current user then process any file upload/download requests
                UploadOrphanLogs()
                ProcessFileDownloadList()
            End If

        Else
            ' The offline path looks up the jurisdiction in the local repository. The online check
            ' is repeated, and only a client that is still offline while the jurisdiction requires
            ' online access is refused.
            Dim oOfflineJurisdiction = UnifiedLocalRepository.UnifiedLocalRepositoryManager.getOfflineJurisdictionInfoByID(m_oClientData.GetJurisdictionID())
            ' this avoids online going online in the background and being locked out when working on a new unified location
            bOnline = m_oClientData.OnlineCheck()
            If Not m_oClientData.IsOnline() AndAlso oOfflineJurisdiction IsNot Nothing AndAlso oOfflineJurisdiction.OnlineRequired Then

                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.tu), MsgBoxStyle.OkOnly, m_oClientData.LangResource.GetTextC(ResTextClient.tv))
                Return False
            End If


            ' if offline, check time stamps
            CheckOfflineClockTampering()

        End If

        ' The time stored here is what CheckOfflineClockTampering compares against on the next
        ' offline login.
        m_oClientData.SettingsGeneral.LastLogin = Now()
        m_oClientData.SettingsGeneral.SaveSettingsGen()

        Me.UpdateMenusAndButtons()

        ' if communication type has not been set, then go back and set it up
        If String.IsNullOrEmpty(m_oClientData.SettingsGeneral.HandsetComm) Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.tw), MsgBoxStyle.OkOnly)

            Try
                Dim oSettingsGeneral As fSettingsGeneral
                oSettingsGeneral = New fSettingsGeneral(Me, m_oClientData)
                oSettingsGeneral.ShowDialog(Me)
            Catch ex As Exception
                If Not (m_oClientData Is Nothing) Then
                    m_oClientData.LogException(ex)
                End If
            End Try
        End If

        ' The auto-login path, used by Go Online, reuses an existing data timer or creates one,
        ' forces an offline data refresh, and returns True. It skips the session timer, welcome
        ' screen, uploads, startup messages and expiry check.
        If (bAutoLogin) Then
            If (m_oClientData.IsOnline) Then
                If (m_tOfflineDataTimer Is Nothing) Then
                    m_tOfflineDataTimer = New System.Windows.Forms.Timer()
                    m_tOfflineDataTimer.Interval = 60000
                End If

                m_tOfflineDataTimer.Enabled = True

                UpdateOfflineData(True, m_bForceSnapshotUpdate, m_oClientData.GetLocationIDCur())
                m_bForceSnapshotUpdate = False
            End If

            Return True
        End If


        Dim oTitle As Form = Me
        Showhourglass(oTitle, True)

        m_tUserSessionTimer = New System.Windows.Forms.Timer()

        m_tUserSessionTimer.Interval = 43200000
        m_tUserSessionTimer.Enabled = True

        If (m_oClientData.IsOnline) Then

            ' Any earlier data timer is disabled and disposed before being replaced, so two timers
            ' never tick together. Assigning the new one to the WithEvents field moves the Tick
            ' handler onto it.
            If (m_tOfflineDataTimer IsNot Nothing) Then
                m_tOfflineDataTimer.Enabled = False
                m_tOfflineDataTimer.Dispose()
            End If

            m_tOfflineDataTimer = New System.Windows.Forms.Timer()

            m_tOfflineDataTimer.Interval = 60000
            m_tOfflineDataTimer.Enabled = True

            ' Forces both refresh kinds, subject to their Enabled settings. The server's full-sync
            ' request decides whether the snapshot is deleted first, and it is then cleared so
            ' later calls do not delete again.
            UpdateOfflineData(True, m_bForceSnapshotUpdate, m_oClientData.GetLocationIDCur())
            m_bForceSnapshotUpdate = False

            ' set solution value using value in branch table
            oLocationDR = m_oClientData.GetLocationDR(m_oClientData.GetLocationIDCur)

            If Not (oLocationDR Is Nothing) Then
                m_oClientData.SettingsGeneral.SolutionValue = oLocationDR.SolutionValue
            End If

            ' if complete, display the welcome screen if enabled
            If (m_oClientData.SettingsGeneral.ShowWelcome) Then
                Dim Welcome As fWelcome
                Welcome = New fWelcome(Me, m_oClientData)
                Welcome.Show()
            End If

            ' process upload list
            ProcessFileUploadList()
            ' upload the diagnostics folder
            UploadFailedDirectory(New cFileTransferThread(m_oClientData))
            ' upload the error log file if it exist
            UploadErrorLogFile(FileTransferQueue)
        Else

            SetupForOfflineMode()

        End If


        ' Startup messages are shown on every interactive login, online or offline. Offline they
        ' come from the cached list for the current location.
        ShowSystemMessages(m_oClientData.LoginDR.WebUserID, SystemMessageTypeID.StartupMessage, Me, m_oClientData.GetLocationIDCur)

        ' show expiration if less than 14 days
        If (m_oClientData.m_oAppConfig.ConfigMode.ToUpper = ConfigMode.DEV.ToString) OrElse
            (m_oClientData.m_oAppConfig.ConfigMode = ConfigMode.Debug.ToString) OrElse
            (m_oClientData.m_oAppConfig.ConfigMode.ToUpper = ConfigMode.MNDev.ToString) OrElse
            (m_oClientData.m_oAppConfig.ConfigMode.ToUpper = ConfigMode.TEST.ToString) Then


            If (DateDiff(DateInterval.Day, m_oClientData.SettingsGeneral().SolutionExpiryDT(), Now()) >= -14 AndAlso DateDiff(DateInterval.Day, m_oClientData.SettingsGeneral().SolutionExpiryDT(), Now()) < 0) Then
                MessageBox.Show("Current Solution will expire on " & m_oClientData.SettingsGeneral().SolutionExpiryDT().ToShortDateString & vbNewLine & "Please change the solution soon.")
            ElseIf (DateDiff(DateInterval.Day, m_oClientData.SettingsGeneral().SolutionExpiryDT(), Now()) >= 0) Then
                MessageBox.Show("Current solution has expired." + vbNewLine + "Please change the solution.")
                Dim oSettingsGeneral As fSolution
                ' An existing solution child is shown modally first. A new solution dialog is
                ' always opened afterwards.
                Dim fSolutionForm As Form = GetChildType(GetType(fSolution))
                If fSolutionForm IsNot Nothing Then
                    fSolutionForm.ShowDialog()
                End If
                oSettingsGeneral = New fSolution(Me, m_oClientData)
                oSettingsGeneral.ShowDialog(Me)

            End If

        End If

        Showhourglass(oTitle, False)

        Return True
    End Function

    ''' <summary>
    ''' Wraps LoginAndSetup2 so that callers only ever see True or False. Exceptions are logged, and
    ''' the auth event records only the exception type name. fMain_Load and the login button exit
    ''' the application on False, while Go Online reports a failure.
    ''' </summary>
    Private Function LoginAndSetup(Optional ByVal sUserName As String = "", Optional ByVal sPassword As String = "", Optional ByVal bAutoLogin As Boolean = False) As Boolean
        Dim bResult As Boolean
        Try
            bResult = LoginAndSetup2(sUserName, sPassword, bAutoLogin)
            m_oClientData.LogAuthEvent("LOGIN_SETUP_RESULT", "Success=" & bResult.ToString() & "; AutoLogin=" & bAutoLogin.ToString())
            Return bResult

        Catch ex As Exception
            If Not (m_oClientData Is Nothing) Then
                m_oClientData.LogAuthEvent("LOGIN_SETUP_EXCEPTION", "ExceptionType=" & ex.GetType().Name)
                m_oClientData.LogException(ex)
            End If

            Return False
        End Try
    End Function

    ''' <summary>
    ''' Closes every other open form, clears the login and returns the toolbar and menus to the
    ''' logged-out state. It stops the session timer so it cannot log out again. Any failure is
    ''' recorded both as an auth event and as an exception.
    ''' </summary>
    Private Sub LogoutUser()
        Try
            m_oClientData.LogAuthEvent("LOGOUT_STARTED", "")

            CloseFormsandWindows(Me)
            m_oClientData.SetLoginNull()

            tbutLogin.Visible = True
            tbutLogout.Visible = False

            Me.HideMenusAndButtons()

            ToggleBaseMenuItems(False)

            tslUserName.Text() = ""

            m_tUserSessionTimer.Enabled = False

            m_oClientData.LogAuthEvent("LOGOUT_COMPLETED", "")
        Catch ex As Exception
            If Not (m_oClientData Is Nothing) Then
                m_oClientData.LogAuthEvent("LOGOUT_FAILED", "ExceptionType=" & ex.GetType().Name)
            End If

            If Not (m_oClientData Is Nothing) Then
                m_oClientData.LogException(ex)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' A False result from the updater drops it. The timer then stops hourly update checks, and the
    ''' version text in Load is skipped. Exceptions are ignored and leave the updater in place.
    ''' </summary>
    Private Sub UpdateApp(ByVal bOnline As Boolean)
        Try
            If (Not m_oUpdater.updateApp(bOnline)) Then
                m_oUpdater = Nothing
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' A failure with an exception warns the user. It is logged only while online, and the updater
    ''' is dropped so no further automatic checks run this session.
    ''' </summary>
    Private Sub m_oUpdater_RunWorkerFailed(ByVal ex As System.Exception) Handles m_oUpdater.FailedEvent
        If (Not ex Is Nothing) Then
            MsgBox("Install server is not reachable to check for updates. Contact technical support if this issue persists.")

            If (m_oClientData.IsOnline()) Then
                m_oClientData.LogException(ex, True)
            End If

            ' probably have a bad/missing Url in the config file, or there's a network problem, user can just try again later
            m_oUpdater = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Runs every minute. It returns at once while offline, while a transfer is running, or while a
    ''' service or quick service selection form is open; those exits happen before the Try, so the
    ''' timer is not touched. Otherwise the timer is switched off during the work, because
    ''' ShowStatus calls DoEvents and could otherwise dispatch a second tick in the middle of this
    ''' one.
    ''' </summary>
    Private Sub m_tOfflineDataTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles m_tOfflineDataTimer.Tick
        'Used to wait to flush the client diagnostic so we minimize the transfer
        Static dtClientDiagnosticWait As DateTime = Nothing
        Static dtUpdateAppWait As DateTime = Now()

        If (Not m_oClientData.IsOnline() Or IsFileTransfering()) Then
            Exit Sub
        ElseIf (ChildFormExists(GetType(fServiceR)) Or ChildFormExists(GetType(fQS_ServiceSelect))) Then
            Exit Sub
        End If

        Try
            ' turn the timer off
            m_tOfflineDataTimer.Enabled = False

            ' The diagnostics wait starts as Nothing and is stamped on the first tick. The
            ' 900-second block below therefore first runs more than fifteen minutes after that.
            If (cNull.IsNullVal(dtClientDiagnosticWait)) Then
                dtClientDiagnosticWait = Now()
            End If

            ' now, should have at least one snapshot, generate a static record and send snapshot count if enabled
            UploadErrorLogFile(FileTransferQueue)
            UploadLLFFiles()
            UploadFailedDirectory(FileTransferQueue)
            ' Not forced, so the refreshes run only when their own intervals have passed.
            UpdateOfflineData(False, False, m_oClientData.GetLocationIDCur())

            ' The heavier work runs at most once every 900 seconds: completing and uploading
            ' manifests, orphan logs, server-requested uploads and client diagnostics.
            If (DateDiff(DateInterval.Second, dtClientDiagnosticWait, Now()) > 900) Then
                ' set the date/time of the last run
                dtClientDiagnosticWait = Date.Now

                With m_oClientData.GetManifestWork()
                    ' first, complete the current manifest, if any
                    .CompleteManifestAndSync()

                    ' then upload pending manifests
                    .UploadPendingManifests()
                End With

                If m_oClientData.IsOnline Then
                    ' check for orphan logs belonging to the current user then process any file upload/download requests
                    UploadOrphanLogs()
                    ProcessFileUploadList()
                End If

                FileTransferQueue.ProcessUploadClientDiagnostics(m_oClientData.GetLocationIDCur)
            End If

            If Not m_oUpdater Is Nothing Then
                If (DateDiff(DateInterval.Minute, dtUpdateAppWait, Now()) > 60) Then
                    dtUpdateAppWait = Now()
                    UpdateApp(True)
                End If
            End If

            ' process the next queued file transfer
            FileTransferQueue.ProcessNextFile()

        Catch ex As Exception
            If Not (m_oClientData Is Nothing) Then
                m_oClientData.LogException(ex)
            End If
        Finally
            ' turn the timer back on
            m_tOfflineDataTimer.Enabled = True
        End Try
    End Sub

    Private Sub m_tUserSessionTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles m_tUserSessionTimer.Tick
        Try
            LogoutUser()
        Catch ex As Exception
            If Not (m_oClientData Is Nothing) Then
                m_oClientData.LogException(ex)
            End If
        End Try
    End Sub

#End Region

#Region " Tool Strip Items"

    ''' <summary>
    ''' Opens the web site in a maximized browser form built by CreateWebBrowserDlg. Server events
    ''' from that browser are routed to HandleServerEvent.
    ''' </summary>
    Private Sub tbutOpenWeb_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tbutOpenWeb.Click
        Try
            Dim oBrowser As fWebBrowser = CreateWebBrowserDlg()
            AddHandler oBrowser.ServerEvent, AddressOf HandleServerEvent
            oBrowser.ShowSite(False)
            oBrowser.WindowState = FormWindowState.Maximized
        Catch ex As Exception
            If Not (m_oClientData Is Nothing) Then
                m_oClientData.LogException(ex)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Claims the transfer counter while the service form is built, so the timer tick and the
    ''' upload routines stay idle. An already open service form is only brought to the front.
    ''' </summary>
    Private Sub tbutService_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tbutService.Click
        Try
            SetFileTransfering(True)
            If Not DisplayChildForm(GetType(fServiceR)) Then
                UpdateFileTransferStatus(True, m_oClientData.LangResource.GetTextC(ResTextClient.tx))
                ' Assigned to the WithEvents field so fServiceR_formClosed runs on close. The
                ' other service buttons are disabled so only one service session runs at a time.
                fService = New fServiceR(Me, m_oClientData)
                Dim frm As Form = fService
                Showhourglass(frm, True)
                fService = frm
                fService.Show()
                fService.WindowState = FormWindowState.Maximized
                tButQuickService.Enabled = False
                tButFleetService.Enabled = False

                tsButMMUService.Enabled = False
                tbutService.Enabled = False
                tbutDebug.Enabled = False
            End If

        Catch ex As Exception
            If Not (m_oClientData Is Nothing) Then
                m_oClientData.LogException(ex)
            End If
        Finally
            ' Runs whether or not a form was created, clearing the status text and releasing the
            ' counter claimed at the start.
            UpdateFileTransferStatus()
            SetFileTransfering(False)
        End Try
    End Sub

    ''' <summary>
    ''' Re-enables the buttons that tbutService_Click disabled.
    ''' </summary>
    Private Sub fServiceR_formClosed(sender As System.Object, e As System.EventArgs) Handles fService.FormClosed
        tButQuickService.Enabled = True
        tsButMMUService.Enabled = True
        tButFleetService.Enabled = True
        tbutService.Enabled = True
        tbutDebug.Enabled = True
    End Sub

    Private Sub tbutServiceCamera_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbutServiceCamera.Click
        ' The camera button goes through the same path as the service button and opens the same
        ' service form.
        tbutService_Click(sender, e)
    End Sub

    Private Sub SettingsToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsiSettingsToolStripMenuItem.Click
        Try
            Dim oSettingsGeneral As New fSettingsGeneral(Me, m_oClientData)

            oSettingsGeneral.ShowDialog(Me)

            ' The settings dialog may change the language, so the resources are reloaded and
            ' SetupDisplay relabels the window.
            m_oClientData.ResetLangResource()

            SetupDisplay()

        Catch ex As Exception
            If Not (m_oClientData Is Nothing) Then
                m_oClientData.LogException(ex)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Requires a passing online check. It then repeats the login silently with the stored user
    ''' name and decrypted password as an auto-login. If that fails the client is forced offline
    ''' again and a localized failure message is shown.
    ''' </summary>
    Private Sub GoOnlineToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsiGoOnlineToolStripMenuItem.Click
        Try
            If (m_oClientData.OnlineCheck()) Then
                Try
                    If LoginAndSetup(m_oClientData.LoginDR.UserName, cCrypt.Decrypt(m_oClientData.LoginDR.Password()), True) = True Then
                        MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.xv), MsgBoxStyle.Information, m_oClientData.LangResource.GetTextC(ResTextClient.xy))
                    Else
                        m_oClientData.SetOnlineStateOff()
                        MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.xz), MsgBoxStyle.Exclamation, m_oClientData.LangResource.GetTextC(ResTextClient.xx))
                    End If
                Catch ex As Exception
                    MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.xz), MsgBoxStyle.Exclamation, m_oClientData.LangResource.GetTextC(ResTextClient.xx))
                End Try
            Else
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.yj), MsgBoxStyle.Exclamation, m_oClientData.LangResource.GetTextC(ResTextClient.xx))
            End If
        Catch ex As Exception
            If Not (m_oClientData Is Nothing) Then
                m_oClientData.LogException(ex)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Closing the main form goes through OnFormClosing, so the transfer and service checks still
    ''' apply.
    ''' </summary>
    Private Sub ExitToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsiExitToolStripMenuItem.Click
        Me.Close()
    End Sub

#End Region

#Region " Plus Common Functions"

#Region " File Transfer handling"

    ''' <summary>
    ''' The queue can raise this from its worker. UpdateFileTransferStatus moves the update to the
    ''' UI thread.
    ''' </summary>
    Private Sub m_oFileTransfer_TransferStatus(ByVal bTransfering As Boolean, ByVal msg As String) Handles m_oFileTransferQ.TransferStatus
        Me.UpdateFileTransferStatus(bTransfering, msg)
    End Sub

#End Region

#Region " Offline Data Management"

    ''' <summary>
    ''' Delegates used to re-enter these methods on the UI thread through BeginInvoke.
    ''' </summary>
    Private Delegate Sub dlgUpdateFileTransferStatus(ByVal bTransferring As Boolean, ByVal sMessage As String)
    Private Delegate Sub dlgUpdateOfflineStatus()
    ''' <summary>
    ''' Counts down the running updates on the UI thread. Trace of one snapshot refresh: the start
    ''' call keeps the count at 1 and disables the timer and service buttons; the completion event
    ''' lowers it to 0 and re-enables them. With two refreshes the count goes 2, 1, 0, and the
    ''' buttons return only at 0. Exceptions are swallowed.
    ''' </summary>
    Private Sub UpdateOfflineStatus()
        Try
            If Me.InvokeRequired Then
                Dim dlg As New dlgUpdateOfflineStatus(AddressOf UpdateOfflineStatus)
                Dim iar As IAsyncResult = Me.BeginInvoke(dlg)
                Me.EndInvoke(iar)
            Else
                ' only decrement the running updates if the inital one didn't happen.
                If (m_bInitialOfflineStatusSetup = False) Then
                    m_iRunningUpdates -= 1
                End If

                If (m_iRunningUpdates = 0) Then
                    ' display an empty string
                    Me.ShowStatus("")

                    m_tOfflineDataTimer.Enabled() = True

                    tbutService.Enabled = True
                    tsButMMUService.Enabled = True
                    tButQuickService.Enabled = True
                    tButFleetService.Enabled = True
                    tbutServiceCamera.Enabled = True
                    tbutDebug.Enabled = True
                Else
                    ' reset the intial flag
                    m_bInitialOfflineStatusSetup = False

                    m_tOfflineDataTimer.Enabled = False

                    tbutService.Enabled = False
                    tsButMMUService.Enabled = False
                    tButQuickService.Enabled = False
                    tButFleetService.Enabled = False
                    tbutServiceCamera.Enabled = False
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reached from the worker thread when a snapshot refresh finishes.
    ''' </summary>
    Private Sub m_oDataSnapshot_SnapshotUpdateComplete() Handles m_oDataLoc.SnapshotUpdateComplete
        UpdateOfflineStatus()
    End Sub

    ''' <summary>
    ''' After a failed refresh the online state is checked again. If the client is now offline, the
    ''' offline button layout is applied before the count goes down.
    ''' </summary>
    Private Sub m_oDataSnapshot_SnapshotUpdateFailed() Handles m_oDataLoc.SnapshotUpdateFailed
        If (Not m_oClientData.OnlineCheck()) Then
            SetupForOfflineMode()
        End If

        UpdateOfflineStatus()
    End Sub

    Private Sub m_oDataStatic_StaticUpdateComplete() Handles m_oDataStatic.StaticUpdateComplete
        UpdateOfflineStatus()
    End Sub

    ''' <summary>
    ''' Handles a failed static data refresh the same way as a failed snapshot refresh.
    ''' </summary>
    Private Sub m_oDataStatic_StaticUpdateFailed() Handles m_oDataStatic.StaticUpdateFailed
        If (Not m_oClientData.OnlineCheck()) Then
            SetupForOfflineMode()
        End If

        UpdateOfflineStatus()
    End Sub

#End Region

    Private Sub tsmiSendErrorLog_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsmiSendErrorLog.Click
        ' The menu command uses its own transfer object instead of the shared queue.
        UploadErrorLogFile(New cFileTransferThread(m_oClientData))
    End Sub

    ''' <summary>
    ''' Runs only while online with no other transfer running. For each *ErrorLog.dat in the data
    ''' folder, the live ErrorLog.dat is first moved aside under a unique name, so new errors start
    ''' a fresh log; files already renamed on earlier runs are uploaded under their own names. Every
    ''' file is uploaded with archiving into the error-log archive folder.
    ''' </summary>
    Private Sub UploadErrorLogFile(ByVal oFileTransfer As cFileTransferThread)
        If (m_oClientData.IsOnline() AndAlso Not IsFileTransfering()) Then
            Try
                Dim oSettingLocation As cSettingsLocation
                Dim sErrorLogArchiveDir As String

                SetFileTransfering(True)
                UpdateFileTransferStatus(True, m_oClientData.LangResource.GetTextC(ResTextClient.yk))

                oSettingLocation = m_oClientData.GetSettingsLocationCur()
                sErrorLogArchiveDir = m_oClientData.GetPath(m_oClientData.LangResource.GetTextC(ResTextClient.o7))

                Dim iCount As Integer = 0
                Dim di As New IO.DirectoryInfo(m_oClientData.GetDir)
                Dim diar As IO.FileInfo() = di.GetFiles("*ErrorLog.dat")

                For Each dra As IO.FileInfo In diar
                    Dim sRenamedFile As String
                    Dim sRenamedFileLocal As String

                    If (dra.Name = "ErrorLog.dat") Then
                        ' The unique name is formed in the archive folder from the current
                        ' location and PC ids. For location 12 and PC 3 it starts with "12_3_" and
                        ' ends with "_ErrorLog.dat". Only its file name is reused in the local
                        ' data folder.
                        sRenamedFile = FileUtil.GetUniqueFilePath(sErrorLogArchiveDir, CStr(m_oClientData.GetLocationIDCur()) + "_" + CStr(oSettingLocation.PCID) & "_", "_ErrorLog.dat")
                        sRenamedFileLocal = m_oClientData.GetPath(Path.GetFileName(sRenamedFile))
                        FileUtil.FileReplace(dra.FullName, sRenamedFileLocal, True)
                    Else
                        sRenamedFile = Path.Combine(sErrorLogArchiveDir, dra.Name)
                        sRenamedFileLocal = dra.FullName
                    End If

                    oFileTransfer.UploadFile(sRenamedFileLocal, FileArea.ErrorLog, "", True, sErrorLogArchiveDir)

                    iCount += 1
                Next

            Catch ex As Exception
                If Not (m_oClientData Is Nothing) Then
                    m_oClientData.LogException(ex, True)
                End If
            Finally
                SetFileTransfering(False)
                UpdateFileTransferStatus()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The manual menu command passes False: today's file is not skipped, and False is what reaches
    ''' FileReplace as its third argument.
    ''' </summary>
    Private Sub tsmiSendLLF_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsmiSendLLF.Click
        UploadLLFFiles(False)
    End Sub

    ''' <summary>
    ''' The timer path passes True: today's file is skipped and True reaches FileReplace.
    ''' </summary>
    Private Sub UploadLLFFiles()
        UploadLLFFiles(True)
    End Sub

    ''' <summary>
    ''' Gathers .llf files from three places: the per-config-mode application data folder, an older
    ''' application data folder and the configured log folder. Each file is renamed into the first
    ''' folder and queued for upload.
    ''' </summary>
    Private Sub UploadLLFFiles(ByVal bDeleteAfterUpload As Boolean)
        If (m_oClientData.IsOnline) Then
            ' try and get the current appdata folder
            Dim bLLFMutexAcquired As Boolean = False
            Dim sAppDataLLFFolder As String
            ' Throws if the ConfigMode app setting is missing, because ToString is called on its
            ' value.
            sAppDataLLFFolder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "CydeZo\ClientData", ConfigurationManager.AppSettings("ConfigMode").ToString(), "Logs\LLF\")

            Dim sOlderSystemLLFFolder As String
            sOlderSystemLLFFolder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "CydeZo\llf\")

            Dim sClientDataLLFFolder As String
            sClientDataLLFFolder = Path.Combine(m_oClientData.SettingsGeneral.LogDirectory(), "llf\")


            ' If the folder cannot be created, the error is only written to the console, and files
            ' from that folder are not collected.
            If Not Directory.Exists(sAppDataLLFFolder) Then
                Try
                    ' try and create the folder 
                    Directory.CreateDirectory(sAppDataLLFFolder)
                Catch ex As Exception
                    Console.WriteLine("Error creating directory: " & ex.Message)
                End Try
            End If

            SetFileTransfering(True)
            UpdateFileTransferStatus(True, m_oClientData.LangResource.GetTextC(ResTextClient.yl))

            Dim oSettingLocation As cSettingsLocation = m_oClientData.GetSettingsLocationCur()

            Dim sFiles As List(Of String) = New List(Of String)()
            If Directory.Exists(sAppDataLLFFolder) Then
                sFiles.AddRange((Directory.GetFiles(sAppDataLLFFolder)).ToList())
            End If
            If Directory.Exists(sClientDataLLFFolder) Then
                sFiles.AddRange((Directory.GetFiles(sClientDataLLFFolder)).ToList())
            End If
            If Directory.Exists(sOlderSystemLLFFolder) Then
                sFiles.AddRange((Directory.GetFiles(sOlderSystemLLFFolder)).ToList())
            End If

            For Each sFile_loopVariable As String In sFiles
                Dim sFile As String = sFile_loopVariable
                If Path.GetExtension(sFile) = ".llf" Then
                    Dim sFileNameOriginal As String
                    Dim sFileNameNew As String
                    Dim sFileNameNewLocal As String
                    Dim asFilesNameParts As String()

                    sFileNameOriginal = Path.GetFileName(sFile)
                    asFilesNameParts = (Path.GetFileNameWithoutExtension(sFileNameOriginal)).Split("_"c)

                    ' Only names whose last three underscore-separated parts are all numeric are
                    ' handled; others are skipped. For a name ending _d_m_y on location 12 and PC
                    ' 3, the new name is 12_3_HHmmss_d_m_y.llf, with the current time in place of
                    ' HHmmss.
                    If asFilesNameParts.Length >= 3 AndAlso Not (Not IsNumeric(asFilesNameParts(asFilesNameParts.Length - 3)) Or Not IsNumeric(asFilesNameParts(asFilesNameParts.Length - 2)) Or Not IsNumeric(asFilesNameParts(asFilesNameParts.Length - 1))) Then
                        sFileNameNew = CStr(m_oClientData.GetLocationIDCur()) & "_" & CStr(oSettingLocation.PCID) & "_" & Now.ToString("HHmmss") & "_" & asFilesNameParts((asFilesNameParts.Length - 3)) & "_" & asFilesNameParts((asFilesNameParts.Length - 2)) & "_" & asFilesNameParts((asFilesNameParts.Length - 1)) & ".llf"

                        ' copy/rename the folder
                        ' check if a file is older than today's date.
                        Try
                            Dim dtFileDate As DateTime

                            ' DateSerial reads the last part as the year, the one before as the
                            ' month and the third from last as the day. A value that does not form
                            ' a date throws into the Catch below.
                            dtFileDate = DateSerial(asFilesNameParts((asFilesNameParts.Length() - 1)), asFilesNameParts((asFilesNameParts.Length() - 2)), asFilesNameParts((asFilesNameParts.Length() - 3)))

                            ' On the timer path a file stamped with today's date is skipped,
                            ' leaving it in place.
                            If (bDeleteAfterUpload AndAlso DateDiff(DateInterval.Day, dtFileDate, Date.Now()) = 0) Then
                                Continue For
                            End If

                            ' LLFMutex is owned by the client data and may be held by other
                            ' threads. The wait is capped at 500 ms so the UI thread is not held
                            ' up, and the owning thread is recorded while the mutex is held.
                            ' bLLFMutexAcquired makes sure that the early-skip path, the normal
                            ' path and the Finally block each release the mutex at most once.
                            If m_oClientData.LLFMutex.WaitOne(500) Then
                                m_oClientData.LLFMutexOwningThread = Threading.Thread.CurrentThread
                                bLLFMutexAcquired = True

                                Dim oLLFFile As New IO.FileInfo(sFile)

                                'Skip files that are too small
                                If oLLFFile.Length < 368 Then
                                    oLLFFile.Delete()
                                    m_oClientData.LLFMutex.ReleaseMutex()
                                    m_oClientData.LLFMutexOwningThread = Nothing
                                    bLLFMutexAcquired = False
                                    Continue For
                                End If

                                sFileNameNewLocal = Path.Combine(sAppDataLLFFolder, sFileNameNew)
                                FileUtil.FileReplace(sFile, sFileNameNewLocal, bDeleteAfterUpload)
                                ' This only queues the upload. The file is actually sent by later
                                ' ProcessNextFile calls from the timer tick.
                                FileTransferQueue.UploadFile(sFileNameNewLocal, FileArea.Llf, "", True)
                            Else
                                ' writing log here, as this is not recoverable at this point in time and information will be lost
                                ' (logging events supposed to be low frequency and especially in this case)
                                m_oClientData.WriteLLF("UploadLLFFiles could not obtain access to file: " & sFile.ToString())
                            End If

                            If bLLFMutexAcquired Then
                                m_oClientData.LLFMutex.ReleaseMutex()
                                m_oClientData.LLFMutexOwningThread = Nothing
                                bLLFMutexAcquired = False
                            End If

                        Catch ex As Exception
                            ' ignore exception if file is locked
                            If (TypeOf ex Is IO.IOException) AndAlso ((Marshal.GetHRForException(ex) And 65535) = 32) Then
                            Else
                                If Not (m_oClientData Is Nothing) Then
                                    m_oClientData.LogException(New Exception(m_oClientData.LangResource.GetTextC(ResTextClient.sp) & vbCrLf & m_oClientData.LangResource.GetTextC(ResTextClient.sq) & If(String.IsNullOrWhiteSpace(sAppDataLLFFolder), String.Empty, sAppDataLLFFolder) & If(String.IsNullOrWhiteSpace(sFileNameOriginal), String.Empty, sFileNameOriginal) & vbCrLf & m_oClientData.LangResource.GetTextC(ResTextClient.sr) & If(String.IsNullOrWhiteSpace(sAppDataLLFFolder), String.Empty, sAppDataLLFFolder) & If(String.IsNullOrWhiteSpace(sFileNameNew), String.Empty, sFileNameNew), ex))
                                End If
                                Exit For
                            End If
                        Finally
                            If bLLFMutexAcquired Then
                                m_oClientData.LLFMutex.ReleaseMutex()
                                m_oClientData.LLFMutexOwningThread = Nothing
                                bLLFMutexAcquired = False
                            End If
                        End Try
                    End If
                End If
            Next

            ' The transfer claim is released and LastLLFUploadDT saved even when the loop stopped
            ' early or skipped every file.
            UpdateFileTransferStatus(False)
            SetFileTransfering(False)

            oSettingLocation = m_oClientData.GetSettingsLocationCur()
            ' record file upload date
            oSettingLocation.LastLLFUploadDT = DateTime.Now()
            oSettingLocation.SaveSettingsLoc()
        End If

    End Sub

    ''' <summary>
    ''' Asks the server which uploads this terminal should make. For each request, if its zip is not
    ''' yet in ClientDiagnostics, files matching the mask are zipped from the directory after
    ''' template expansion. If the zip already exists, the server is told the request is complete
    ''' once a file of that name is found anywhere under the archive subfolder.
    ''' </summary>
    Private Sub ProcessFileUploadList()
        Dim oFileUploadList As List(Of cFileUploadDR)
        Dim sTargetUploadDir As String

        oFileUploadList = cObject.FromSerialList(Of cFileUploadDR)(m_oClientData.LSWebService.IID_GetFileUploadList(m_oClientData.DataWebSession(), m_oClientData.GetSettingsLocationCur().TerminalId(), m_oClientData.GetJurisdictionID()))

        If (oFileUploadList.Count() > 0) Then
            sTargetUploadDir = m_oClientData.GetPath("ClientDiagnostics\")

            ' create the target directory if it doesn't exist
            FileUtil.DirCreate(sTargetUploadDir)

            For Each oFileUpload As cFileUploadDR In oFileUploadList
                Dim sTargetUploadPath As String

                sTargetUploadPath = Path.Combine(sTargetUploadDir, oFileUpload.GetZipName())

                If (Not File.Exists(sTargetUploadPath)) Then
                    oFileUpload.Directory = GetPathUsingTemplates(oFileUpload.Directory())

                    Using oZip As New Ionic.Zip.ZipFile(sTargetUploadPath)
                        Dim eSearchType As System.IO.SearchOption

                        eSearchType = SearchOption.TopDirectoryOnly

                        If oFileUpload.IncludeSubDirectories Then
                            eSearchType = SearchOption.AllDirectories
                        End If

                        For Each oFile As FileInfo In New DirectoryInfo(oFileUpload.Directory).GetFiles(oFileUpload.FileMask, eSearchType)
                            ' Paths inside ClientDiagnostics are skipped, so earlier request zips
                            ' are never packed again.
                            If (Not oFile.FullName.Contains("ClientDiagnostics\")) Then

                                If (cNull.IsNullVal(oFileUpload.StartDateRange)) Then
                                    oZip.AddFile(oFile.FullName)
                                Else
                                    ' Both date bounds are exclusive: a file written exactly at
                                    ' StartDateRange or EndDateRange is left out. With no start
                                    ' date, every matching file is added.
                                    If (oFileUpload.StartDateRange() < oFile.LastWriteTime()) AndAlso (oFileUpload.EndDateRange() > oFile.LastWriteTime()) Then
                                        oZip.AddFile(oFile.FullName)
                                    End If
                                End If
                            End If
                        Next

                        oZip.Save()
                    End Using

                    ' the zip file exists. validate if we need to tell the server that the file upload has been completed
                Else
                    Dim dirArchive As DirectoryInfo = New DirectoryInfo(Path.Combine(sTargetUploadDir, "archive\"))

                    If (dirArchive.GetFiles(oFileUpload.GetZipName(), System.IO.SearchOption.AllDirectories).Length() > 0) Then
                        m_oClientData.LSWebService.IID_MarkFileUploadComplete(m_oClientData.DataWebSession(), oFileUpload.FileUploadID(), m_oClientData.GetJurisdictionID())
                    End If
                End If

            Next
        End If

    End Sub

    ''' <summary>
    ''' Expands the placeholders in a server-supplied path. For example,
    ''' "&lt;LSDataStorage&gt;\logs" becomes the data folder followed by \logs. VB's Replace
    ''' compares case-sensitively by default, so placeholders must match this exact casing.
    ''' </summary>
    Private Function GetPathUsingTemplates(ByVal sTemplate As String) As String
        Dim sTemp As String

        sTemp = Replace(sTemplate, "<AppExePath>", My.Application.Info.DirectoryPath)
        sTemp = Replace(sTemp, "<LSDataStorage>", Me.m_oClientData.GetDir())
        sTemp = Replace(sTemp, "<CurrentLocation>", CStr(m_oClientData.GetLocationIDCur()))
        sTemp = Replace(sTemp, "<WinSys>", Environment.GetFolderPath(Environment.SpecialFolder.System))
        sTemp = Replace(sTemp, "<Windows>", Environment.GetFolderPath(Environment.SpecialFolder.Windows))
        sTemp = Replace(sTemp, "<ProgramFiles>", Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles))

        Return sTemp
    End Function

    ''' <summary>
    ''' Queues three kinds of downloads from server lists: general files requested since
    ''' LastDownloadDT, offline report files and offline firmware files. LastDownloadDT is moved
    ''' forward only when at least one list was non-empty, and it is set when the downloads are
    ''' queued, not when they finish.
    ''' </summary>
    Private Sub ProcessFileDownloadList()
        Dim oFileDownloads As List(Of cFileDownloadDR)
        Dim bNewFiles As Boolean = False
        Dim oLocRptXref As List(Of cReportXREF_OfflineListDR)
        Dim iPrevReportID As PlusDomain.ReportID

        ' download reports here, reports are stored in \LS_Data_Storage\
        '    - 1 folder level down is [Branch ID]\
        '    - 2 folder level down is [Service ID]\
        '    - 3 folder level down is [Driver ID]\   not necessarily
        ' telogis reports are stored in \LS_Data_Storage\NoDriverID\
        oFileDownloads = cObject.FromSerialList(Of cFileDownloadDR)(m_oClientData.LSWebService.IID_GetFileDownloadList(m_oClientData.DataWebSession(), m_oClientData.SettingsGeneral().LastDownloadDT(), m_oClientData.GetSettingsLocationCur().TerminalId(), m_oClientData.GetLocationIDCur(), m_oClientData.GetJurisdictionID()))

        If (oFileDownloads.Count > 0) Then
            Me.ShowStatus(m_oClientData.LangResource.GetTextC(ResTextClient.yo))

            For Each oFileDownload As cFileDownloadDR In oFileDownloads
                ' now get the report from the requested path
                FileTransferQueue.DownloadFile(oFileDownload.DestinationPath.Replace("||APPLICATION_STARTUP_PATH||", Application.StartupPath()), FileArea.Other, oFileDownload.SourcePath() + oFileDownload.FileName(), False)
            Next

            bNewFiles = True
        End If

        ' download any files needed for offline reports
        oLocRptXref = cObject.FromSerialList(Of cReportXREF_OfflineListDR)(m_oClientData.LSWebService().IID_GetStaticDataLocation(m_oClientData.DataWebSession(), StaticDataGroup.OfflineReports, m_oClientData.GetLocationIDCur(), m_oClientData.GetJurisdictionID()))
        iPrevReportID = 0
        If (oLocRptXref.Count() > 0) Then
            Me.ShowStatus(m_oClientData.LangResource.GetTextC(ResTextClient.yp))

            For Each oLocationReport As cReportXREF_OfflineListDR In oLocRptXref

                ' if report does not have a filename or a service id/driver id, no need to download
                If (oLocationReport.ServiceID() = 0) Or (oLocationReport.ReportID() = iPrevReportID) Or (oLocationReport.ReportTypeID() <> 2) Then
                    Continue For
                End If

                FileTransferQueue.DownloadFile(m_oClientData.GetOfflinePath("reports\"), FileArea.CrystalReport, oLocationReport.RptFile, False)
                iPrevReportID = CType(oLocationReport.ReportID(), Global.PlusDomain.ReportID)

            Next

            bNewFiles = True
        End If

        ' download any firmware files needed for offline updating
        ' this only needs to be redone if any new firmware revisions are added
        Dim lstFirmwareList As List(Of cFirmwareRevisionXREF_OfflineListDR)
        lstFirmwareList = cObject.FromSerialList(Of cFirmwareRevisionXREF_OfflineListDR)(m_oClientData.LSWebService().IID_GetStaticDataLocation(m_oClientData.DataWebSession(), StaticDataGroup.Firmware, m_oClientData.GetLocationIDCur(), m_oClientData.GetJurisdictionID()))

        If (lstFirmwareList.Count() > 0) Then
            Dim sLastFileName As String
            Dim sFileName As String
            Dim sDestinationFolder As String

            Me.ShowStatus(m_oClientData.LangResource.GetTextC(ResTextClient.yq))

            sLastFileName = String.Empty
            sDestinationFolder = m_oClientData.SettingsGeneral().FirmwareDirAppData()

            For Each oFirmwareXRef As cFirmwareRevisionXREF_OfflineListDR In lstFirmwareList
                If (String.IsNullOrWhiteSpace(oFirmwareXRef.FileName())) Then
                    Continue For
                End If

                sFileName = oFirmwareXRef.FileName()

                ' Revision 0 and a file name equal to the previous entry's are skipped.
                ' sLastFileName holds the bare file name, so the URL prefix added below does not
                ' affect that comparison.
                If (oFirmwareXRef.FirmwareRevisionID() <> 0) AndAlso (sFileName <> sLastFileName) Then
                    If (Not String.IsNullOrWhiteSpace(oFirmwareXRef.FileUrl())) Then
                        sFileName = cURL.Combine(oFirmwareXRef.FileUrl(), sFileName)
                    End If

                    FileTransferQueue.DownloadFile(sDestinationFolder, FileArea.OfflineFirmware, sFileName, False)

                    sLastFileName = oFirmwareXRef.FileName()
                End If
            Next

            bNewFiles = True
        End If

        If (bNewFiles) Then
            m_oClientData.SettingsGeneral().LastDownloadDT() = Date.Now()
            m_oClientData.SettingsGeneral().SaveSettingsGen()
        End If

        ShowStatus("")
    End Sub

#End Region

#Region "Close Method"

#End Region

    ''' <summary>
    ''' Reuses an open device management form if there is one, and otherwise creates it. Either way
    ''' it is then shown.
    ''' </summary>
    Private Sub tbutDeviceManagement_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tbutDeviceManagement.Click
        Dim oDeviceManagement As fDeviceManagement

        oDeviceManagement = GetChildType(GetType(fDeviceManagement))

        If (oDeviceManagement Is Nothing) Then
            oDeviceManagement = New fDeviceManagement(Me, m_oClientData)
        End If


        oDeviceManagement.Show()
    End Sub

    ''' <summary>
    ''' Sets the localized title and menu texts, with the config mode folder and an administrator
    ''' marker added to the title. The menu bar colour depends on the config mode, and the first
    ''' matching mode wins, so a development mode is red even if a later test would also match. It
    ''' runs at load and after the settings dialog.
    ''' </summary>
    Private Sub SetupDisplay()
        Me.Text = m_oClientData.LangResource.GetTextC(ResTextClient.t4)
        If Not String.IsNullOrWhiteSpace(m_oClientData.m_oAppConfig.GetConfigModeFolder()) Then
            Me.Text += " (" + m_oClientData.m_oAppConfig.GetConfigModeFolder() + ")"
        End If
        If IsRunningAsAdministrator() Then
            Me.Text += " (Administrator)"
        End If

        FileToolStripMenuItem.Text = m_oClientData.LangResource.GetTextC(ResTextClient.tz)
        tsiSettingsToolStripMenuItem.Text = m_oClientData.LangResource.GetTextC(ResTextClient.h)
        tsmiHelp.Text = m_oClientData.LangResource.GetTextC(ResTextClient.zt)
        tsmiHelpWelcome.Text = m_oClientData.LangResource.GetTextC(ResTextClient.zs)
        tsmiTestException.Text = m_oClientData.LangResource.GetTextC(ResTextClient.zu)
        tsmiSendFeedback.Text = m_oClientData.LangResource.GetTextC(ResTextClient.zv)
        tsmiSendLLF.Text = m_oClientData.LangResource.GetTextC(ResTextClient.zw)
        tsiExitToolStripMenuItem.Text = m_oClientData.LangResource.GetTextC(ResTextClient.t0)
        tsmOffline.Text = m_oClientData.LangResource.GetTextC(ResTextClient.t5)
        tsmOnline.Text = m_oClientData.LangResource.GetTextC(ResTextClient.t6)
        tsmiSendErrorLog.Text = m_oClientData.LangResource.GetTextC(ResTextClient.zx)
        SendClientDataFolderToolStripMenuItem.Text = m_oClientData.LangResource.GetTextC(ResTextClient.zy)
        tsiCheckOfflineDataStatus.Text = m_oClientData.LangResource.GetTextC(ResTextClient.zz)
        tbutDeviceManagement.Text = m_oClientData.LangResource.GetTextC(ResTextClient.sz)
        tbutChangeSolution.Text = m_oClientData.LangResource.GetTextC(ResTextClient.a0y)
        tbutService.Text = m_oClientData.LangResource.GetTextC(ResTextClient.g)
        tsiGoOnlineToolStripMenuItem.Text = m_oClientData.LangResource.GetTextC(ResTextClient.i)
        tbutInventoryReceive.Text = m_oClientData.LangResource.GetTextC(ResTextClient.a26)
        tbutServiceCamera.Text = m_oClientData.LangResource.GetTextC(ResTextClient.c_a)
        tbutCalendar.Text = m_oClientData.LangResource.GetTextC(ResTextClient.b_a)
        tsButMMUService.Text = m_oClientData.LangResource.GetTextC(ResTextClient.a9r)
        tsbTestReport.Text = m_oClientData.LangResource.GetTextC(ResTextClient.io)
        tbutManualEventLog.Text = m_oClientData.LangResource.GetTextC(ResTextClient.a0h)
        tbutLogout.Text = m_oClientData.LangResource.GetTextC(ResTextClient.zr)
        tbutLogin.Text = m_oClientData.LangResource.GetTextC(ResTextClient.zq)

        If m_oClientData.m_oAppConfig.isConfigModeDev Then
            msMain.BackColor = Color.Red
            StatusStrip1.ForeColor = Color.Red
        ElseIf m_oClientData.m_oAppConfig.ConfigMode.ToUpper = "TEST3" Then
            msMain.BackColor = Color.Green
            StatusStrip1.ForeColor = Color.Green
        ElseIf m_oClientData.m_oAppConfig.ConfigMode.ToUpper = "TEST2" Or m_oClientData.m_oAppConfig.isConfigModeAUSTest Then
            msMain.BackColor = Color.Orange
            StatusStrip1.ForeColor = Color.Orange
        ElseIf m_oClientData.m_oAppConfig.isConfigModeTest Then
            msMain.BackColor = Color.Blue
            StatusStrip1.ForeColor = Color.Blue
        ElseIf m_oClientData.m_oAppConfig.isConfigModeAUSProd Then
            msMain.BackColor = Color.Blue
            StatusStrip1.ForeColor = Color.Blue
        Else
            msMain.BackColor = DefaultBackColor
            StatusStrip1.ForeColor = Color.Black
        End If

    End Sub

    Private Sub tsmiHelpWelcome_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsmiHelpWelcome.Click
        Dim Welcome As Object

        Welcome = New fWelcome(Me, m_oClientData)
        Welcome.Show()
    End Sub

    ''' <summary>
    ''' Opens inventory receive at the top-left corner unless one is already open, in which case
    ''' that form is brought forward.
    ''' </summary>
    Private Sub tbutInventoryReceive_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tbutInventoryReceive.Click
        Try
            Dim fInvReceive As fInventoryReceive

            If Not (DisplayChildForm(GetType(fInventoryReceive))) Then
                fInvReceive = New fInventoryReceive(Me, m_oClientData)
                fInvReceive.Top = 0
                fInvReceive.Left = 0
                fInvReceive.StartPosition = FormStartPosition.Manual
                fInvReceive.Show()
            End If
        Catch ex As Exception
            If Not (m_oClientData Is Nothing) Then
                m_oClientData.LogException(ex)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The manual event log upload needs the server, so while offline only a localized warning is
    ''' shown.
    ''' </summary>
    Private Sub tbutManualEventLog_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tbutManualEventLog.Click
        If (m_oClientData.IsOnline()) Then
            Dim fManualEventLogUpload As Object = New fEventLogUpload(Me, m_oClientData)
            fManualEventLogUpload.Show()
        Else
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.yu), MsgBoxStyle.Exclamation, m_oClientData.LangResource.GetTextC(ResTextClient.yv))
        End If
    End Sub

    ''' <summary>
    ''' Zips the whole data folder recursively, excluding the diagnostics, report, document, zip
    ''' work and offline report folders, into a unique cd_*.zip. The zip is checked before it is
    ''' queued. After a successful queue call the invoice folder is deleted and an offline data
    ''' refresh is forced. It does not claim the transfer counter.
    ''' </summary>
    Private Sub UploadClientDiagnostics()
        Try
            Dim sUploadDir As String
            Dim sUpload As String

            Me.UpdateFileTransferStatus(True, m_oClientData.LangResource.GetTextC(ResTextClient.xt))
            sUploadDir = m_oClientData.GetPath("ClientDiagnostics\")

            sUpload = FileUtil.GetUniqueFilePath(sUploadDir, "cd_", ".zip")

            ' adding the zip file function like the Log file as we add or create zip file
            Using oZip As New Ionic.Zip.ZipFile(sUpload)
                oZip.AddSelectedFiles("name != '*\ClientDiagnostics\*' AND name != '*\general_reports\*' AND name != '*\documents\*' AND name != '*\ziparchive\*' AND name != '*\ziptoupload\*' AND name != '*\offline\reports\*'", m_oClientData.GetDir(), "", True)
                oZip.Save()
            End Using

            'make sure file is still there, exists
            If (Ionic.Zip.ZipFile.IsZipFile(sUpload)) Then
                ' upload the file using the FileTransferQueue
                If FileTransferQueue.UploadFile(sUpload, FileArea.ClientDiagnostics, cClientData.GetLocationIDStr(m_oClientData.GetLocationIDCur), True, Path.Combine(sUploadDir, "archive\")) Then
                    ' if sucessful, delete the invoice directory and refresh the offline data
                    FileUtil.DirDelete(m_oClientData.GetPath("invoice\"))

                    Me.UpdateOfflineData(True, False, m_oClientData.GetLocationIDCur())
                Else
                    MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.yw))

                End If
            Else
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.yx))

            End If

        Catch ex As Exception
            If Not (m_oClientData Is Nothing) Then
                m_oClientData.LogException(ex)
            End If
        Finally
            Me.UpdateFileTransferStatus()
        End Try
    End Sub

    Private Sub SendClientDataFolderToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SendClientDataFolderToolStripMenuItem.Click
        UploadClientDiagnostics()
    End Sub

    Private Sub tsiCheckOfflineDataStatus_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsiCheckOfflineDataStatus.Click
        Try
            Dim frmOfflineDataStatus As fOfflineDataStatus

            If (Not DisplayChildForm(GetType(fOfflineDataStatus))) Then
                ' The status form gets the logged-in user's location list. It is opened only if no
                ' such form is already showing.
                frmOfflineDataStatus = New fOfflineDataStatus(Me, m_oClientData, m_oClientData.LoginDR.LocationList())
                frmOfflineDataStatus.Show()
            End If
        Catch ex As Exception
            If Not (m_oClientData Is Nothing) Then
                m_oClientData.LogException(ex)
            End If
        End Try
    End Sub

    Private Sub tbutLogout_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tbutLogout.Click
        Try
            LogoutUser()
        Catch ex As Exception
            If Not (m_oClientData Is Nothing) Then
                m_oClientData.LogException(ex)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The login is cleared before the login flow starts. A failed or cancelled login closes the
    ''' application instead of returning to the logged-out window.
    ''' </summary>
    Private Sub tbutLogin_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tbutLogin.Click
        ' assure user is logged out
        m_oClientData.SetLoginNull()
        If Not LoginAndSetup() Then
            Application.Exit()
        End If
    End Sub

    ''' <summary>
    ''' Searches every open form, not only MDI children, for an exact fCalendar type. A new calendar
    ''' is created without this form as parent.
    ''' </summary>
    Private Sub tbutCalendar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tbutCalendar.Click
        Dim isExists As Boolean = False
        Dim ifrmCalendar As Form = Nothing

        For Each form As Form In Application.OpenForms
            ifrmCalendar = form
            If ifrmCalendar.[GetType]() Is GetType(fCalendar) Then
                isExists = True
                Exit For
            End If
        Next

        If isExists Then
            ifrmCalendar.BringToFront()
            ifrmCalendar.Show()
        Else
            Dim isForm As New fCalendar(m_oClientData)
            isForm.Show()
        End If
    End Sub

    Private Sub TestToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' The progress form appears on the first event with a current size of 0 and a non-zero total,
    ''' and hides once the current size reaches the total. For example, 0/500 shows it, 250/500
    ''' updates it, and 500/500 hides it for reuse.
    ''' </summary>
    Private Sub m_oUpdater_UpdaterProgress(nSizeCurrent As Long, nSizeTotal As Long) Handles m_oUpdater.ProgressEvent
        If ((nSizeCurrent = 0) And (nSizeTotal > 0)) Then
            If (m_oUpdaterProgress Is Nothing) Then
                m_oUpdaterProgress = New fUpdaterProgress(m_oClientData)
            End If

            m_oUpdaterProgress.Show()
        End If

        If (Not m_oUpdaterProgress Is Nothing) Then
            m_oUpdaterProgress.SetProgressEvent(nSizeCurrent, nSizeTotal)
        End If

        If (nSizeCurrent >= nSizeTotal) Then
            If (Not m_oUpdaterProgress Is Nothing) Then
                m_oUpdaterProgress.Hide()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Startup order: administrator check, client data, updater, TLS settings, update check,
    ''' first-run work, browser compatibility, web service client, display, diagnostics upload,
    ''' archive file fix, login, active solution lookup and invoice cleanup. If the client data
    ''' cannot be built, the process exits with code −1.
    ''' </summary>
    Private Sub fMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' any initialization when application begins
        Dim oTerminalInfo As cTerminalInfoDR

        ' A non-administrator instance is relaunched elevated and then ends here, so nothing below
        ' runs in it.
        EnsureRunningAsAdministrator()
        ' no Hide() here: Mono's X11 driver hangs at the maximized Show() below after it; the form is shown once, by that Show()

        Me.WindowState = FormWindowState.Maximized

        Try
            Try
                m_oClientData = New cClientData(m_sPlusVersion)
            Catch
                Environment.Exit(-1)
            End Try

            AddHandler m_oClientData.DataWebOnlineState, AddressOf HandleDataWebOnlineState
            AddHandler m_oClientData.ClientDataMessage, AddressOf HandleClientDataMessage

            ' set up check for online state
            m_oClientData.OnlineCheckInit()

            ' Get configured config mode folder name from app.config 
            m_oUpdater = New cUpdater(m_oClientData.m_oAppConfig.GetConfigAppSetting("UpdateURL"), m_oClientData.m_oAppConfig.GetConfigModeFolder(), "LSA_Shell.xml")

            'Added to give this app higher permission. - Relates to upgrading .net 3.0 to .Net 4.0
            If (System.Net.ServicePointManager.SecurityProtocol = (System.Net.SecurityProtocolType.Ssl3 Or System.Net.SecurityProtocolType.Tls)) Then
                ' TLS 1.2 and TLS 1.3
                System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12 Or System.Net.SecurityProtocolType.Tls13
            End If

            ' get an update and try to go online, (there's a slim chance fOnline still False after update due to firewalls, etc... this is more of a catchall)
            UpdateApp(m_oClientData.IsOnline())


            ' checking for upgrades
            FirstRunSetup()
            Try
                m_oClientData.UpdateWebBrowserCompatibility()
            Catch ex As Exception
                MessageBox.Show(m_oClientData.LangResource.GetTextC(ResTextClient.ys), m_oClientData.LangResource.GetTextC(ResTextClient.yt), MessageBoxButtons.OK)
            End Try
            Me.m_oWebService = New GalvoNia.LSWebServiceClient("BasicHttpBinding_ILSWebService", m_oClientData.m_oAppConfig.GetConfigAppSetting("WebServicesURL"))

            SetupDisplay()

            Me.WindowState = FormWindowState.Maximized

            Me.Show()

            If (Not m_oUpdater Is Nothing) Then
                ' Shows the online or offline text followed by the version of the running
                ' application, as reported by the updater.
                tslUserName.Text() = (If(m_oClientData.IsOnline(), m_oClientData.LangResource.GetTextC(ResTextClient.t6), m_oClientData.LangResource.GetTextC(ResTextClient.t5))) & m_oClientData.LangResource.GetTextC(ResTextClient.zp) & m_oUpdater.m_oVersionRunning.ToString()
            End If

            ' if there are more files, background worker will continue execution
            FileTransferQueue.ProcessUploadClientDiagnostics(m_oClientData.GetLocationIDCur)

            ' start up with no file transfer
            Me.UpdateFileTransferStatus(FileTransferQueue.IsBusy)

            ' try and login
            Dim oTitle As Form = Me
            Showhourglass(oTitle, True)

            ' Runs before login so that files moved into the manifest folder are seen by the
            ' manifest upload during login.
            CheckForArchiveFiles()

            If LoginAndSetup() Then
                If m_oClientData.IsOnline Then
                    FileTransferQueue.ProcessNextFile()
                End If
            Else
                Application.Exit()
            End If

            oTerminalInfo = m_oClientData.VerifyTerminalInfo()


            Dim iRetries As Integer
            Dim iRetActiveSolutionId As Integer

            'Retry Up to 3 times and wait 5 seconds  per attempt  in case 
            ' the Main Web Server goes out to lunch
            If (m_oClientData.OnlineCheck()) Then

                iRetries = 3
                iRetActiveSolutionId = -1

                While iRetries > 0

                    iRetActiveSolutionId = m_oClientData.LSWebService().GetActiveSolutionByLocationID_PCID(m_oClientData.DataWebSession(), m_oClientData.SettingsGeneral.LocationID, oTerminalInfo.PCID, m_oClientData.LoginDR.WebUserID())

                    If (iRetActiveSolutionId <> -1) Then
                        m_oClientData.SettingsGeneral.SolutionID = iRetActiveSolutionId
                        m_oClientData.SettingsGeneral.SaveSettingsGen()
                        Exit While
                    Else
                        If (iRetActiveSolutionId = m_oClientData.SettingsGeneral.SolutionID AndAlso iRetActiveSolutionId > 0) Then
                            Exit While
                        End If
                        System.Threading.Thread.Sleep(5000)

                    End If
                    iRetries -= 1
                End While

            End If

            ' Clears the top-level files of the invoice folder and of its VirtualStore copy under
            ' local application data, where Windows redirects writes made to protected folders.
            ' The copy's path drops the "C:\" prefix: for example, C:\Data\invoice maps to
            ' ...\VirtualStore\Data\invoice. Each folder has its own Try, so a failure in one
            ' still lets the other be cleared.
            Dim parentInvoiceDir = m_oClientData.GetPath("invoice")
            Dim parentInvoiceVirtualDir As String = System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) + _
                "\VirtualStore\" + _
                m_oClientData.GetPath("invoice").Replace("C:\", "")

            Try

                Dim di As DirectoryInfo = New DirectoryInfo(parentInvoiceDir)
                If di.Exists Then
                    Dim fiArr As IEnumerable(Of FileInfo) = di.EnumerateFiles()
                    Dim fri As FileInfo
                    For Each fri In fiArr
                        fri.Delete()
                    Next fri
                End If
            Catch ex As Exception
                m_oClientData.WriteLLF("local Exception: " + ex.Message)
            End Try
            Try
                Dim di2 As DirectoryInfo = New DirectoryInfo(parentInvoiceVirtualDir)
                If di2.Exists Then
                    Dim fiArr2 As IEnumerable(Of FileInfo) = di2.EnumerateFiles()
                    Dim fri2 As FileInfo
                    For Each fri2 In fiArr2
                        fri2.Delete()
                    Next fri2
                End If
            Catch ex As Exception
                m_oClientData.WriteLLF("virtualstore Exception: " + ex.Message)
            End Try

            Me.Show()
        Catch ex As Exception
            If Not (m_oClientData Is Nothing) Then
                m_oClientData.LogException(ex)
            End If
        Finally
            ' The hourglass is cleared in the Finally block, so it is reset even when startup
            ' throws.
            Dim oTitle As Form = Me
            Showhourglass(oTitle, False)
        End Try

    End Sub

    ''' <summary>
    ''' Moves archived offline files back into the manifest folder when their last write time falls
    ''' inside a fixed window. The window is shifted by the Eastern base offset minus the local base
    ''' offset; with a local offset of −8 and an Eastern offset of −5 the shift is +3, so both ends
    ''' move three hours later. Daylight saving is not considered, and the zone id depends on
    ''' whether the OS is Unix.
    ''' </summary>
    Public Sub CheckForArchiveFiles()
        Dim archiveFilePath As String
        Dim archiveDays As DateTime
        Dim archiveDaye As DateTime
        Dim archiveHourDif As Integer

        archiveFilePath = System.IO.Path.Combine(m_oClientData.GetPath("offline\"), "archive")
        archiveDays = New Date(2017, 2, 6, 4, 58, 0)
        archiveDaye = New Date(2017, 2, 6, 7, 42, 0)
        archiveHourDif = TimeZoneInfo.FindSystemTimeZoneById(If(Environment.OSVersion.Platform = PlatformID.Unix, "America/New_York", "Eastern Standard Time")).BaseUtcOffset.Hours - TimeZoneInfo.Local.BaseUtcOffset.Hours

        archiveDays = archiveDays.AddHours(archiveHourDif)
        archiveDaye = archiveDaye.AddHours(archiveHourDif)

        If (System.IO.Directory.Exists(archiveFilePath)) Then
            For Each filename As String In System.IO.Directory.GetFiles(archiveFilePath).ToList()
                Dim archivefileinfo As New System.IO.FileInfo(filename)
                If archivefileinfo.LastWriteTime > archiveDays And archivefileinfo.LastWriteTime < archiveDaye Then
                    ' The last write time is reset to a fixed early value before the move. Files
                    ' already moved no longer fall inside the window on later runs.
                    System.IO.File.SetLastWriteTime(filename, New DateTime(1900, 1, 1))
                    System.IO.File.Move(filename, System.IO.Path.Combine(m_oClientData.GetPath("offline\"), "manifest", System.IO.Path.GetFileName(filename)))
                End If
            Next filename
        End If

    End Sub

#Region "Constructors/Dispose"

    ''' <summary>
    ''' Works out the version from the network deployment when there is one, and otherwise from the
    ''' executable's product version. Leftover *.e2e files in the current working directory are then
    ''' deleted, and files that cannot be removed are skipped.
    ''' </summary>
    Public Sub New()
        InitializeComponent()

        Me.m_bIsNetworkDeployed = System.Deployment.Application.ApplicationDeployment.IsNetworkDeployed()

        If (Me.m_bIsNetworkDeployed) Then
            Me.m_sPlusVersion = System.Deployment.Application.ApplicationDeployment.CurrentDeployment.CurrentVersion.ToString()
        Else
            Dim versionInfo As FileVersionInfo
            versionInfo = FileVersionInfo.GetVersionInfo(Application.ExecutablePath)
            Me.m_sPlusVersion = versionInfo.ProductVersion
        End If

        ' delete any temporary files
        For Each sFile_loopVariable As String In Directory.GetFiles(Directory.GetCurrentDirectory(), "*.e2e")
            Dim sFile As String = sFile_loopVariable
            Try
                File.Delete(sFile)
            Catch ex As Exception
            End Try
        Next
    End Sub

#End Region

#Region "CBX Devicetype"
    ''' <summary>
    ''' Key 0 always means auto-detect. Each of three brand values adds its own device series
    ''' entries, and any other brand sees only auto-detect. Binding key and value through a
    ''' BindingSource lets the selected key be read as the device type id.
    ''' </summary>
    Private Sub InitializecbxDevice()
        Dim dtDeviceTypeList As New Dictionary(Of String, String)

        dtDeviceTypeList.Add(0, "Auto-Detect Device Type")
        If (m_oClientData.LoginDR.BrandId = BrandID.CydeZo) Then
            dtDeviceTypeList.Add(DeviceTypeID.ND_Ser100, "CydeZo 100 series")
            dtDeviceTypeList.Add(DeviceTypeID.ND_Ser200, "CydeZo 200 series")
            dtDeviceTypeList.Add(DeviceTypeID.ND_Ser250, "CydeZo 250 series")
        ElseIf (m_oClientData.LoginDR.BrandId = BrandID.Guardian) Then
            dtDeviceTypeList.Add(DeviceTypeID.ND_Ser250, "Guardian AMS 2500")
        ElseIf (m_oClientData.LoginDR.BrandId = BrandID.Alremex) Then
            dtDeviceTypeList.Add(DeviceTypeID.ND_Ser250, "Alremex QT2")
        End If

        cbxDeviceType.DataSource = New BindingSource(dtDeviceTypeList, Nothing)
        cbxDeviceType.DisplayMember = "Value"
        cbxDeviceType.ValueMember = "Key"
        cbxDeviceType.SelectedIndex = 0
    End Sub
#End Region

    ''' <summary>
    ''' Collects the distinct locations of vehicles with appointments from five hours ago to four
    ''' days ahead, using the first 11 characters of each vehicle id. For each location not updated
    ''' in the last 20 hours, it fetches the unified location data and writes it encrypted as
    ''' PlusLocation{id}.json into the offline unified folder.
    ''' </summary>
    Private Sub UpdateOtherUnifiedLocations()
        ShowStatus(m_oClientData.LangResource().GetTextC(ResTextClient.yz))
        Dim UnifiedLocationList As New List(Of LocationID)
        Dim currentLocationInfo = m_oClientData.GetDataLocation(m_oClientData.GetLocationIDCur()).LoadAppointmentSnapshot()
        currentLocationInfo = currentLocationInfo.Where(Function(x) x.BeginDT < DateTime.Now.AddDays(4) And x.BeginDT > DateTime.Now.AddHours(-5)).ToList()

        For Each ApptInfo As cOfflineAppointmentSnapshotDR In currentLocationInfo
            Dim AppointmentInfo As List(Of cOfflineSnapshotDR) = m_oClientData.GetDataLocation(m_oClientData.GetLocationIDCur()).GetSnapshotsForClient(ApptInfo.VehicleID.ToString().Substring(0, 11))

            If AppointmentInfo.Count() > 0 Then
                If Not UnifiedLocationList.Contains(AppointmentInfo(0).LocationID()) Then
                    UnifiedLocationList.Add(AppointmentInfo(0).LocationID())
                End If
            End If
        Next
        For i As Integer = 0 To UnifiedLocationList.Count - 1 ' I needed an index so no j in foreach
            ShowStatus(m_oClientData.LangResource().GetTextC(ResTextClient.z0) & (i + 1) & m_oClientData.LangResource().GetTextC(ResTextClient.xf) & UnifiedLocationList.Count)
            Dim LastUpdateDate As Nullable(Of Date) = UnifiedLocalRepository.UnifiedLocalRepositoryManager.LastUpdateDate(UnifiedLocationList(i))

            If LastUpdateDate.HasValue AndAlso LastUpdateDate >= DateTime.Now.AddHours(-20) Then
                Continue For
            End If

            Dim LocationInfo As cLocationLocalRepositoryDR = JsonConvert.DeserializeObject(Of cLocationLocalRepositoryDR)(m_oClientData.LSWebService.GetUnifiedLocationInformation(m_oClientData.DataWebSession(), Convert.ToInt32(UnifiedLocationList(i)), m_oClientData.GetJurisdictionID(), m_oClientData.LoginDR.WebUserID()))
            Dim sUnifiedPath As String = m_oClientData.GetOfflinePath("unified\")
            Dim pString As String = cCrypt.Encrypt(JsonConvert.SerializeObject(LocationInfo, Newtonsoft.Json.Formatting.Indented))
            File.WriteAllText(Path.Combine(sUnifiedPath, String.Format("PlusLocation{0}.json", UnifiedLocationList(i))), pString)
        Next
    End Sub

    ''' <summary>
    ''' Claims the transfer counter while the connect prompt is built. The prompt is placed at (50,
    ''' 50). If its Connect call fails, the prompt is closed instead of shown.
    ''' </summary>
    Private Sub tsButMMUService_Click(sender As System.Object, e As System.EventArgs) Handles tsButMMUService.Click

        'Check the connection are okay first 
        'then if so allow the user to actually perfrom service
        Try
            SetFileTransfering(True)
            If Not DisplayChildForm(GetType(fHMU_ConnectPrompt)) Then
                UpdateFileTransferStatus(True, m_oClientData.LangResource.GetTextC(ResTextClient.tx))
                Dim newfHMU_ConnectPrompt As fHMU_ConnectPrompt
                newfHMU_ConnectPrompt = New fHMU_ConnectPrompt(Me, m_oClientData, m_oWebService)
                newfHMU_ConnectPrompt.StartPosition = System.Windows.Forms.FormStartPosition.Manual
                newfHMU_ConnectPrompt.Location = New System.Drawing.Point(50, 50)
                If newfHMU_ConnectPrompt.Connect Then
                    newfHMU_ConnectPrompt.Show()
                Else
                    newfHMU_ConnectPrompt.Close()
                End If
            End If
        Catch ex As Exception
            If Not (m_oClientData Is Nothing) Then
                m_oClientData.LogException(ex)
            End If
        Finally
            UpdateFileTransferStatus()
            SetFileTransfering(False)
        End Try


    End Sub

    ''' <summary>
    ''' Online, the server's value is parsed with surrounding double quotes trimmed, so "\"1042\""
    ''' gives 1042. A failed call or parse switches the client offline and falls through to the
    ''' offline result of 0.
    ''' </summary>
    Public Function GetNextInvoiceNumber(ByVal iLocationID As PlusDomain.LocationID) As Integer
        If (m_oClientData.IsOnline()) Then
            Try
                Return Integer.Parse(m_oClientData.LSWebService().IID_GetNextInvoiceNumber(m_oClientData.DataWebSession(), iLocationID, m_oClientData.GetJurisdictionID()).Trim(""""c)) ' return -1 if we are online and there's a server side error.
            Catch
                m_oClientData.SetOnlineStateOff()
                GoTo OFFLINE
            End Try
        End If

OFFLINE:
        Return 0 ' returns the valid number to request to the stored next invoice number from the settings dr.
    End Function

    ''' <summary>
    ''' The quick service form decides in its constructor whether it is connected. A connected form
    ''' becomes an MDI child; otherwise its connections and log writer are shut down and it is never
    ''' shown.
    ''' </summary>
    Private Sub tButQuickService_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tButQuickService.Click

        Dim oQuickService As New fQS_ServiceSelect(m_oClientData, m_oWebService, Me)

        If Not oQuickService.bDisconnected Then
            oQuickService.MdiParent = Me
            oQuickService.Show()
        Else
            oQuickService.CloseAllConnections()
            oQuickService.StopLLFWriter()

        End If
    End Sub

    ''' <summary>
    ''' Handles the fleet service form the same way as quick service.
    ''' </summary>
    Private Sub tButFleetService_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tButFleetService.Click
        Dim oFleetService As New fFLT_ServiceSelect(m_oClientData, m_oWebService, Me)

        If Not oFleetService.bDisconnected Then
            oFleetService.MdiParent = Me
            oFleetService.Show()

        Else
            oFleetService.CloseAllConnections()
            oFleetService.StopLLFWriter()

        End If
    End Sub

    ''' <summary>
    ''' Builds the inventory scan URL from the location id, web user id, a timestamp and a hash of
    ''' user id, timestamp and the configured secret. Only the hash goes into the URL, never the
    ''' secret. The URL is opened with the system's default browser.
    ''' </summary>
    Private Sub tsbInvScan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbInvScan.Click
        Dim wuid As String = m_oClientData.LoginDR.WebUserID()
        Dim locid As String = m_oClientData.GetLocationIDCur()
        Dim LSWebCredentials As New PlusWebCommon.OAuth()
        Dim OAuthSecret As String = System.Configuration.ConfigurationManager.AppSettings("OAuthSecret").ToString()
        Dim ts As String = LSWebCredentials.GenerateTimeStamp()
        Dim hash As String = PlusWebCommon.OAuth.GetHashString(wuid + ts + OAuthSecret)
        Dim scaninvUrl As String = System.Configuration.ConfigurationManager.AppSettings("GARNORENAppBaseURL").ToString()

        scaninvUrl = scaninvUrl + "Inventory/ScanOperations.aspx?brand=CydeZo&locid=" + locid + "&wu=" + wuid + "&ts=" + ts + "&hash=" + hash

        ' Mono's shell execute finds the desktop's URL opener (xdg-open) but does not run it, so it is named here.
        Process.Start(If(Environment.OSVersion.Platform = PlatformID.Unix, New ProcessStartInfo("xdg-open", """" & scaninvUrl & """"), New ProcessStartInfo(scaninvUrl)))

    End Sub

    ''' <summary>
    ''' Opens the debug form maximized, or brings an existing one forward. The service buttons are
    ''' disabled until fDebug_formClosed re-enables them. Unlike the service button, it does not
    ''' claim the transfer counter.
    ''' </summary>
    Private Sub tbutDebug_Click(sender As System.Object, e As System.EventArgs) Handles tbutDebug.Click
        Try

            If Not DisplayChildForm(GetType(fDebug)) Then

                UpdateFileTransferStatus(True, m_oClientData.LangResource.GetTextC(ResTextClient.yfh))

                fDebug = New fDebug(Me, m_oClientData)
                Dim frm As Form = fDebug
                Showhourglass(frm, True)
                fDebug = frm
                fDebug.Show()
                fDebug.WindowState = FormWindowState.Maximized
                tButQuickService.Enabled = False
                tsButMMUService.Enabled = False
                tButFleetService.Enabled = False
                tbutService.Enabled = False
            End If

        Catch ex As Exception
            If Not (m_oClientData Is Nothing) Then
                m_oClientData.LogException(ex)
            End If
        Finally
            UpdateFileTransferStatus()
        End Try
    End Sub

    Private Sub fDebug_formClosed(sender As System.Object, e As System.EventArgs) Handles fDebug.FormClosed
        tButQuickService.Enabled = True
        tsButMMUService.Enabled = True
        tbutService.Enabled = True
        tButFleetService.Enabled = True
    End Sub

    ''' <summary>
    ''' An existing solution child is shown modally first. A new solution dialog is always opened
    ''' afterwards.
    ''' </summary>
    Private Sub tbutChangeSolution_Click(sender As System.Object, e As System.EventArgs) Handles tbutChangeSolution.Click
        Dim isForm As fSolution
        Dim fSolutionForm As Form = GetChildType(GetType(fSolution))
        If fSolutionForm IsNot Nothing Then
            fSolutionForm.ShowDialog()
        End If
        isForm = New fSolution(Me, m_oClientData)
        isForm.ShowDialog(Me)

    End Sub

    ''' <summary>
    ''' Finds the first adjustment rule of the local zone whose date range covers today, and reports
    ''' whether that rule shifts the clock. A zone with no rules, or none covering today, reports
    ''' False. A rule with a one-hour DaylightDelta reports True.
    ''' </summary>
    Private Function LocalTimeZoneObservesDstByCurrentRule() As Boolean
        Dim currentTimeZoneInfo As TimeZoneInfo = TimeZoneInfo.Local
        Dim endle = DateTime.Now.Date
        Dim adjustmentRules As TimeZoneInfo.AdjustmentRule() = currentTimeZoneInfo.GetAdjustmentRules()
        If adjustmentRules Is Nothing OrElse adjustmentRules.Length = 0 Then
            Return False
        End If

        Dim currentRule As TimeZoneInfo.AdjustmentRule = Nothing

        For Each rule As TimeZoneInfo.AdjustmentRule In adjustmentRules
            If (rule.DateStart <= endle) AndAlso (rule.DateEnd >= endle) Then
                currentRule = rule
                Exit For
            End If
        Next

        If currentRule Is Nothing Then
            Return False
        End If

        Return currentRule.DaylightDelta <> TimeSpan.Zero
    End Function

    ''' <summary>
    ''' Any failure to read the Windows identity, such as on a platform without one, counts as not
    ''' administrator.
    ''' </summary>
    Private Function IsRunningAsAdministrator() As Boolean
        Try
            Dim identity = WindowsIdentity.GetCurrent()
            Dim principal = New WindowsPrincipal(identity)
            Return principal.IsInRole(WindowsBuiltInRole.Administrator)
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Relaunches the executable with the "runas" verb to request elevation. The current instance
    ''' then exits with code 0 whether the relaunch started, was cancelled or failed.
    ''' </summary>
    Private Sub EnsureRunningAsAdministrator()
        If Not IsRunningAsAdministrator() Then
            MessageBox.Show(
                "CydeZo Plus must be run as administrator." & vbCrLf & vbCrLf &
                "The application will now restart with administrator privileges.",
                "Administrator Required",
                MessageBoxButtons.OK,
                MessageBoxIcon.Warning
            )

            Try
                Dim psi As New ProcessStartInfo()
                psi.FileName = Application.ExecutablePath
                psi.WorkingDirectory = Application.StartupPath
                psi.UseShellExecute = True
                psi.Verb = "runas"
                Process.Start(psi)
            Catch ex As Win32Exception
                ' User cancelled the UAC prompt - exit without admin
                If ex.NativeErrorCode = 1223 Then ' User cancelled
                    MessageBox.Show(
                        "Administrator permission is required to run CydeZo Plus Client." & vbCrLf & vbCrLf &
                        "The application will now close.",
                        "Administrator Required",
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Error
                    )
                Else
                    ' Show meaningful error message to the user
                    MessageBox.Show(
                        "Unable to restart CydeZo Plus Client as administrator." & vbCrLf & vbCrLf &
                        ex.Message,
                        "Administrator Required",
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Error
                    )
                End If
            End Try

            ' Exit the current non-admin instance
            Environment.Exit(0)
        End If
    End Sub

End Class
