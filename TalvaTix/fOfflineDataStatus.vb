''' <summary>
''' Lists the user's locations in a grid so that chosen ones can have their offline data synced
''' again, and refreshes the unified location data. The constructor stores the main MDI form, the
''' client data and the location list, and Load builds the grid from that list. The two buttons then
''' run the sync paths, and both send progress text to this form's label and to the main form.
''' m_bUpdating blocks a second run from starting, because Application.DoEvents lets clicks through
''' while a sync is in progress.
''' </summary>
Public Class fOfflineDataStatus
    Private ReadOnly m_fMainForm As fMain
    Private ReadOnly m_oClientData As PlusClientData.IClientData
    Private ReadOnly m_colLocationList As List(Of PlusDataTransfer.cLocation_ListWebUserDR)
    Private m_bUpdating As Boolean

#Region "Formatting"
    ''' <summary>
    ''' The flag passed to the main form is True only when there is text, so passing "" both clears
    ''' the label and sends False.
    ''' </summary>
    Private Sub UpdateFileTransferStatus(sMsg As String)
        m_fMainForm.UpdateFileTransferStatus(Not String.IsNullOrEmpty(sMsg), sMsg)
        lblUpdateStatus.Text = sMsg
    End Sub


    ''' <summary>
    ''' Builds new row objects from m_colLocationList on each call, so Update ticks from the earlier
    ''' grid are not carried over when this runs again after a sync.
    ''' </summary>
    Private Sub SetupGrid()
        Dim oList As New List(Of PlusClientData.cOfflineDataStatus)
        For Each oLoc As PlusDataTransfer.cLocation_ListWebUserDR In m_colLocationList
            oList.Add(New PlusClientData.cOfflineDataStatus(m_oClientData, oLoc.LocationID, oLoc.JurisdictionID, oLoc.Name))
        Next

        With dgvDetail
            ' Columns are added by hand because AutoGenerateColumns is off, and clearing them
            ' first stops repeat calls from adding duplicate columns.
            .Columns.Clear()
            .AutoGenerateColumns = False
            .AutoSize = False
            .DataSource = oList

            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .RowHeadersVisible = False
            ' Hide Required Columns
            .Columns.Add(NewGridColumn("LocationID", "LocationID", "LocationID", True, False, ""))
            ' LocationID stays bound but hidden from the user.
            .Columns("LocationID").Visible = False

            .Columns.Add(NewGridColumn("DisplayName", "Name", "DisplayName", True, False, ""))
            ' The lookup uses "Name", the second argument passed above, and not the bound property
            ' DisplayName.
            .Columns("Name").Width = 250

            .Columns.Add(NewGridColumn("Status", "Status", "Status", True, False, ""))
            .Columns.Add(NewGridColumn("LastUpdated", "Last Updated", "Last Updated", True, False, ""))
            .Columns.Add(NewGridColumnCheckbox("Update", "Update", "Update", False, False))

            .Refresh()
        End With
    End Sub

#End Region

#Region "Button Handling"
    Private Sub UpdateData()
        ' Re-entry guard: DoEvents inside the loop can fire cmdUpdate again while this run is
        ' still going.
        If m_bUpdating Then Return
        m_bUpdating = True
        Showhourglass(Me, True)
        Try
        UpdateFileTransferStatus(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.SyncingOfflineData2625))
        For Each oRow As DataGridViewRow In dgvDetail.Rows
            Dim oLoc As PlusClientData.cOfflineDataStatus = CType(oRow.DataBoundItem, PlusClientData.cOfflineDataStatus)
            ' Only rows whose Update checkbox is ticked are synced.
            If oLoc.Update Then
                UpdateFileTransferStatus(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.SyncingOfflineData2626) & oLoc.DisplayName & m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.SyncingStarted2627))
                ' DoEvents lets the status label repaint before the blocking static data call.
                Application.DoEvents()
                m_oClientData.GetDataStatic.UpdateStaticData(oLoc.LocationID, True)
                UpdateFileTransferStatus(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.SyncingOfflineData2626) & oLoc.DisplayName & m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.SyncingCompleted2628))
                Application.DoEvents()

                ' Snapshots and Basic Data
                Dim oD As PlusClientData.cDataLocation
                ' Order matters: the snapshot is deleted, then LastSyncDT is reset to
                ' DateTime.MinValue and saved, and only then is the snapshot rebuilt.
                oD = m_oClientData.GetDataLocation(oLoc.LocationID, oLoc.JurID)
                oD.DeleteSnapshot()
                Dim oS As PlusClientData.cSettingsLocation
                oS = m_oClientData.GetSettingsLocation(oLoc.LocationID)
                oS.LastSyncDT = DateTime.MinValue
                oS.SaveSettingsLoc()
                oD.UpdateSnapshot()


                'Unified repository
                Dim unified = Newtonsoft.Json.JsonConvert.DeserializeObject(Of PlusDataTransfer.cLocationLocalRepositoryDR)(m_oClientData.LSWebService.GetUnifiedLocationInformation(m_oClientData.DataWebSession, Convert.ToInt32(oLoc.LocationID), Convert.ToInt32(oLoc.JurID), m_oClientData.LoginDR.WebUserID))
                Dim unifiedPath = m_oClientData.GetOfflinePath("unified\")
                Dim encryptedUnified = PlusCommon.cCrypt.Encrypt(Newtonsoft.Json.JsonConvert.SerializeObject(unified, Newtonsoft.Json.Formatting.Indented))
                IO.File.WriteAllText(IO.Path.Combine(unifiedPath, String.Format("PlusLocation{0}.json", CInt(oLoc.LocationID))), encryptedUnified)

            End If
            ' Cleared after every row, whether or not that row was synced.
            lblUpdateStatus.Text = ""
            Application.DoEvents()
        Next

        'see if we need an update for the base
        Dim lastBaseUpdate = UnifiedLocalRepository.UnifiedLocalRepositoryManager.LastBaseUpdateDate()
        ' Reloads the base if it has never been loaded or is older than 20 hours. A load from 21
        ' hours ago is earlier than Now minus 20 hours and is reloaded; one from 19 hours ago is
        ' skipped.
        If Not lastBaseUpdate.HasValue OrElse lastBaseUpdate.Value < Date.Now.AddHours(-20) Then
            UnifiedLocalRepository.UnifiedLocalRepositoryManager.LoadBase()
        End If

        Finally
            ' Runs even if a sync step throws. Without it the hourglass and status text would
            ' remain, and m_bUpdating would stay True and block both buttons.
            SetupGrid()
            Showhourglass(Me, False)
            UpdateFileTransferStatus("")
            m_bUpdating = False
        End Try
    End Sub
#End Region

#Region "Form"

    Private Sub fOfflineDataStatus_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetupGrid()
    End Sub

    Private Sub cmdUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUpdate.Click
        UpdateData()
    End Sub

    Public Sub New(fMainForm As fMain, oClientData As PlusClientData.IClientData, oLocationList As List(Of PlusDataTransfer.cLocation_ListWebUserDR))
        ' This call is required by the designer.
        InitializeComponent()

        ' The form opens inside the main MDI window.
        Me.MdiParent = fMainForm
        m_fMainForm = fMainForm
        m_oClientData = oClientData
        m_colLocationList = oLocationList
        lblUpdateStatus.Text = ""
        ' This is an MDI form, so Do NOT use ShowMDIForm() to configure 
        ' the size/location.
        Me.Top = 0
        Me.Left = 0
        ' Manual start position keeps the 0,0 Top/Left set above instead of letting Windows place
        ' the form.
        Me.StartPosition = FormStartPosition.Manual
        ' Must run after m_oClientData is assigned, since the text lookups use it.
        SetupDisplay()
    End Sub


    ''' <summary>
    ''' Reloads the base every time, without the 20-hour check, and then refreshes the unified file
    ''' only for the current location.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If m_bUpdating Then Return
        'load latest base
        UpdateFileTransferStatus(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.RefreshingUnifiedData2630))
        UnifiedLocalRepository.UnifiedLocalRepositoryManager.LoadBase()
        Dim unified = Newtonsoft.Json.JsonConvert.DeserializeObject(Of PlusDataTransfer.cLocationLocalRepositoryDR)(m_oClientData.LSWebService.GetUnifiedLocationInformation(m_oClientData.DataWebSession, m_oClientData.GetLocationIDCur(), m_oClientData.GetJurisdictionID(), m_oClientData.LoginDR.WebUserID))
        Dim unifiedPath = m_oClientData.GetOfflinePath("unified\")
        Dim encryptedUnified = PlusCommon.cCrypt.Encrypt(Newtonsoft.Json.JsonConvert.SerializeObject(unified, Newtonsoft.Json.Formatting.Indented))
        ' Uses the same file name pattern as UpdateData, so this overwrites any file a sync wrote
        ' for the current location.
        IO.File.WriteAllText(IO.Path.Combine(unifiedPath, String.Format("PlusLocation{0}.json", CInt(m_oClientData.GetLocationIDCur()))), encryptedUnified)
        UpdateFileTransferStatus("")
        ' Set after UpdateFileTransferStatus(""), which would otherwise blank this label.
        lblUpdateStatus.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.DatasetUpdated2631)
    End Sub
#End Region

    Private Sub SetupDisplay()
        Me.Label1.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.LocationStatus2879)
        Me.Button1.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.RefreshUnifiedData2877)
        Me.cmdUpdate.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.UpdateSelectedLocations2878)
    End Sub
End Class
