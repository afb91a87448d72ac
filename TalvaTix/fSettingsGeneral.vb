' Settings dialog that shows the client's general settings, lets the user edit them and writes
' them back. On load it localizes every caption, fills the language and serial-port lists, copies
' the stored general and location values into the controls, then enables the time-sync option only
' for users holding the token. On Save all entries are checked together, and nothing is written
' while any check fails. Otherwise the values go into SettingsGeneral and are persisted with a
' server timestamp, followed by a static-data reload on a language change, a log-directory update
' in the device library and an offline switch when the website address changed.
Imports PlusResource
Imports PlusClientData
Imports PlusCommon
Imports System.Windows.Forms
Imports PlusDomain
Imports SerDeviceComm

Public Class fSettingsGeneral

    Private Const k_sComAutodetect As String = "Autodetect"

    ''' <summary>
    ''' Main form, used as the owner of the folder dialog and for its file transfer queue when the
    ''' website changes.
    ''' </summary>
    Private ReadOnly m_fMainForm As fMain
    ''' <summary>
    ''' Client data shared with the rest of the program; supplies texts, settings, logging, security
    ''' tokens and the web service.
    ''' </summary>
    Private ReadOnly m_oClientData As IClientData

    ''' <summary>
    ''' The order matters: the language list must be bound before LoadLocalSettings sets
    ''' cboLanguage.SelectedValue, and ProcessSecurity runs last on the filled form. An exception is
    ''' logged and the form still opens with whatever was loaded so far.
    ''' </summary>
    Private Sub fOptions_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            SetupDisplay()

            LoadLanguages()

            LoadCommPorts()
            LoadLocalSettings()

            ProcessSecurity()

        Catch Ex As Exception
            m_oClientData.LogException(Ex, False)
        End Try
    End Sub

    Private Sub LoadCommPorts()
        ' Each port name goes into both combos; only the handset list also gets the USB entry.
        For Each s As String In cCommon.GetAsimPortNames
            cboHandsetComm.Items.Add(s)
            cboDryGasComm.Items.Add(s)
        Next
        cboHandsetComm.Items.Add("USB")
    End Sub

    ''' <summary>
    ''' Any exception thrown inside SaveSettings ends up here and is logged. Because Hide comes late
    ''' in SaveSettings, a failure before that point leaves the dialog open.
    ''' </summary>
    Private Sub butSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butSave.Click
        Try
            SaveSettings()
        Catch Ex As Exception
            m_oClientData.LogException(Ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Validation collects one localized message per line, so the user sees every problem in a
    ''' single box.
    ''' </summary>
    Private Sub SaveSettings()
        Dim sError As String = ""
        Dim bLanguageHasChanged As Boolean = False

        If (Not cFormatter.IsNumeric(txtPCID.Text)) Then
            sError = sError & m_oClientData.LangResource.GetTextC(ResTextClient.rtcsr_TerminalDetailInvalid) & vbCrLf
        End If
        If (Not cFormatter.IsNumeric(txtSnapshotInterval.Text)) Then
            sError = sError & m_oClientData.LangResource.GetTextC(ResTextClient.rtcsr_TerminalCommSyncInvalid) & vbCrLf
        End If
        If (Not cFormatter.IsNumeric(txtStaticInterval.Text)) Then
            sError = sError & m_oClientData.LangResource.GetTextC(ResTextClient.rtcsr_TerminalStaticSyncInvalid) & vbCrLf
        End If

        If String.IsNullOrWhiteSpace(cboHandsetComm.Text.Trim()) Then
            sError = sError & m_oClientData.LangResource.GetTextC(ResTextClient.rtcsr_CommPortInvalid) & vbCrLf
        End If

        If String.IsNullOrWhiteSpace(txtLogDirectory.Text.Trim()) Then
            sError = sError & m_oClientData.LangResource.GetTextC(ResTextClient.rtcsr_LogDirectoryInvalid) & vbCrLf
        End If

        Dim iMaxSnapshotRecordCount As Integer
        ' Parsed with the current culture and NumberStyles.Number, so where comma is the group
        ' separator "1,000" gives 1000, while text such as "abc" fails and adds the label's own
        ' caption as the message.
        If Not Integer.TryParse(txtMaxSnapshotRecordCount.Text, Globalization.NumberStyles.Number, Globalization.CultureInfo.CurrentCulture, iMaxSnapshotRecordCount) Then
            sError = sError & lblMaxSnapshotRecordCount.Text & vbCrLf
        End If

        ' Returning here means no setting is changed at all while any entry is invalid.
        If (Not String.IsNullOrWhiteSpace(sError)) Then
            MsgBox(sError, MsgBoxStyle.Exclamation, m_oClientData.LangResource.GetTextC(ResTextClient.rtcTitleError))
            Return
        End If

        ' Appended after validation and written back to the textbox, so "C:\Logs" is saved as
        ' "C:\Logs\".
        If Not txtLogDirectory.Text.EndsWith("\") Then
            txtLogDirectory.Text &= "\"
        End If

        With Me.m_oClientData.SettingsGeneral

            .HandsetComm = cboHandsetComm.Text
            .DryGasComm = cboDryGasComm.Text
            .EventLogDirAppData = txtLogDirectory.Text
            .RemoveLog = chkRemoveLog.Checked
            .SnapshotInterval = txtSnapshotInterval.Text
            .SnapshotUpdateEnabled = chkSnapshot.Checked
            .StaticInterval = txtStaticInterval.Text
            .StaticUpdateEnabled = chkStatic.Checked

            .LLFDirectory = ""

            ' A blank website box falls back to the WebsiteURL value from the application config.
            Dim WebURL As String = txtLSWebsite.Text.Trim()
            If String.IsNullOrWhiteSpace(WebURL) Then
                WebURL = Me.m_oClientData.m_oAppConfig.GetConfigAppSetting("WebsiteURL")
            End If
            WebURL = cURL.MakeProper(WebURL)
            ' The comparison uses the normalized address, so retyping the same address in another
            ' form only counts as a change if MakeProper's result differs.
            Dim IsWebsiteChanged = .WebsiteURL <> WebURL
            .WebsiteURL = WebURL

            .ShowHelp = chkShowHelp.Checked

            ' Language is written, and the reload below triggered, only when the selected ID
            ' differs from the stored one.
            If .LanguageID <> CInt(cboLanguage.SelectedValue) Then
                .Language = CStr(cboLanguage.SelectedValue)
                bLanguageHasChanged = True
            End If

            .UseLSAXReplacement = False
            .MaxSnapshotRecordCount = iMaxSnapshotRecordCount
            .TimeSyncDisable = chkTimeSyncDisable.Checked
            ' CType throws if the last-login text is not a valid date, which aborts the save
            ' before anything is persisted.
            .LastLogin = CType(Me.txtLastLogin.Text, DateTime)

            ' The modification time comes from the server rather than the local clock.
            .ModDT = m_oClientData.LSWebService.IID_GetServerDateTime(m_oClientData.DataWebSession, m_oClientData.GetJurInfo() IsNot Nothing)
            .SaveSettingsGen()

            If bLanguageHasChanged Then
                Me.m_oClientData.GetDataStatic().UpdateStaticDataCur()  'force new language texts to load
            End If

            ' Passes the saved directories to the device library after SaveSettingsGen, so it gets
            ' the values just persisted.
            Call LSA_DeviceCommon.cLSAX.SetEventLogDirectory(.LogDirectory, .LLFDirectory)

            ' Hide rather than Close, so the form object is kept rather than disposed.
            Me.Hide()
            ' A changed website address takes the client and the file transfer queue offline.
            If IsWebsiteChanged Then
                Me.m_oClientData.SetOnlineStateOff()
                Me.m_fMainForm.FileTransferQueue.SetConnectionOffline()
            End If

        End With

    End Sub

    Private Sub LoadLocalSettings()
        With Me.m_oClientData.SettingsGeneral
            cboHandsetComm.Text = .HandsetComm
            cboDryGasComm.Text = .DryGasComm
            txtLogDirectory.Text = .EventLogDirAppData
            chkRemoveLog.Checked = .RemoveLog
            txtSnapshotInterval.Text = CStr(.SnapshotInterval)
            chkSnapshot.Checked = .SnapshotUpdateEnabled
            txtStaticInterval.Text = CStr(.StaticInterval)
            chkStatic.Checked = .StaticUpdateEnabled
            txtLSWebsite.Text = .WebsiteURL
            chkShowHelp.Checked = .ShowHelp
            ' Stored language is converted to its ID because the combo's ValueMember is the ID.
            cboLanguage.SelectedValue = CInt(cLanguage.GetLanguageID(.Language))
            chkUseLASXReplacement.Checked = .UseLSAXReplacement
            txtMaxSnapshotRecordCount.Text = CStr(.MaxSnapshotRecordCount)
            chkTimeSyncDisable.Checked = .TimeSyncDisable
            txtLastLogin.Text = CStr(.LastLogin)
        End With

        ' Terminal ID and PCID come from the current location settings, not from SettingsGeneral.
        Dim oSettingsLoc As cSettingsLocation = m_oClientData.GetSettingsLocationCur()
        With oSettingsLoc
            txtTerminalId.Text = CStr(.TerminalId)
            txtPCID.Text = CStr(.PCID)
        End With

    End Sub

    Private Sub butCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCancel.Click
        Me.Hide()
    End Sub

    Private Sub butBrowseLofDir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butBrowseLofDir.Click
        Try
            ' Using disposes the dialog; an existing log directory is preselected, otherwise the
            ' dialog's default is kept.
            Using ofDer As New FolderBrowserDialog

                If IO.Directory.Exists(txtLogDirectory.Text) Then
                    ofDer.SelectedPath = txtLogDirectory.Text
                End If

                If ofDer.ShowDialog(m_fMainForm) = DialogResult.OK Then
                    txtLogDirectory.Text = ofDer.SelectedPath
                End If
            End Using
        Catch Ex As Exception
            m_oClientData.LogException(Ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Every caption is set from the language resource, so after a language change the new texts
    ''' appear the next time this runs.
    ''' </summary>
    Private Sub SetupDisplay()
        Me.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtcsr_SettingsGen)
        lblInterval.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtcsr_IntervalMin)
        lblInterval2.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtcsr_IntervalMin)
        lblLogDir.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtcsr_LogDirectory)
        lblLSWeb.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtcsr_LSWebsiteAddress)
        lblPCID.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtcsr_TerminalID)
        GroupBox1.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtcsr_OfflineSettings)
        GroupBox2.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtcsr_Settings)
        chkRemoveLog.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtcsr_RemoveEventLog)
        chkShowHelp.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtcUIShowHelp)
        chkSnapshot.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtcsr_EnabledSnapshot)
        chkStatic.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtcsr_EnabledStatic)
        butCancel.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtcsr_Cancel)
        butSave.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtcsr_Save)
        butBrowseLofDir.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtcButMultiBrowse)
        lblComm.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtcsr_HandSetSerialPort) 'v2.6.5
        Label2.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtcsr_DryGasSerialPort) 'v2.6.5
        chkUseLASXReplacement.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtcsr_UseLSAXReplacement) 'v2.6.10
        chkTimeSyncDisable.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtcsr_DisableServerTimeSync) 'v2.6.11
        lblSelLang.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtcsr_SelectLang)
        lblMaxSnapshotRecordCount.Text = m_oClientData.LangResource.GetTextC(ResTextClient.rtcsr_MaxRecordsToPull)

    End Sub

    ''' <summary>
    ''' The four entries take their IDs from the LanguageID enum and their names from the enum
    ''' member names.
    ''' </summary>
    Private Sub LoadLanguages()
        Dim olanglist As New List(Of cTupleID)
        olanglist.Add(New cTupleID(CInt(LanguageID.English), LanguageID.English.ToString))
        olanglist.Add(New cTupleID(CInt(LanguageID.French), LanguageID.French.ToString))
        olanglist.Add(New cTupleID(CInt(LanguageID.German), LanguageID.German.ToString))
        olanglist.Add(New cTupleID(CInt(LanguageID.Spanish), LanguageID.Spanish.ToString))

        ' Binding by property name makes SelectedValue the integer ID used in SaveSettings and
        ' LoadLocalSettings.
        cboLanguage.DisplayMember = cTupleID.NameOfDescription
        cboLanguage.ValueMember = cTupleID.NameOfID

        cboLanguage.DataSource = olanglist.ToListDupe()
    End Sub

    ''' <summary>
    ''' Without the token the checkbox is disabled, but its loaded value is still saved unchanged.
    ''' </summary>
    Private Sub ProcessSecurity()
        Me.chkTimeSyncDisable.Enabled = Me.m_oClientData.HasToken(SecTokID.Disable_Time_Sync) 'v2.6.11
    End Sub

    ''' <summary>
    ''' Both dependencies are required by the load and save code and are kept for the form's
    ''' lifetime; the dialog opens centered on its parent.
    ''' </summary>
    Public Sub New(ByVal fMainForm As fMain, ByVal oClientData As PlusClientData.IClientData)
        InitializeComponent()
        m_fMainForm = fMainForm
        Me.m_oClientData = oClientData
        StartPosition = FormStartPosition.CenterParent
    End Sub

End Class
