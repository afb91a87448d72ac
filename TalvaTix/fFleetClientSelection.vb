' Dialog for choosing one client from a list fetched as JSON from the web service, sorted by
' description and narrowed by a text filter. On Load, labels are localized, OK is disabled, and
' LoadClients passes the fetched list to BindClientList, which stores the sorted master list,
' binds it and preselects the current client ID. The "show all" checkbox and the filter box
' rebuild the list from the same sources. When OK is accepted for an install selection, a client
' with a CLIC unit must first be confirmed, which sets ServiceID. The caller then reads ClientID
' and ServiceID.
Imports Newtonsoft.Json
Imports PlusClientData.GalvoNia
Imports PlusCommon.ExtensionMethods
Imports PlusDataTransfer
Imports PlusDomain
Imports PlusResource

Public Class fFleetClientSelection
    ' Private data
    Private ReadOnly m_fMainForm As fMain
    Private ReadOnly m_oClientData As PlusClientData.IClientData
    Private ReadOnly m_iLocationID As LocationID
    ''' <summary>
    ''' Also the initial selection: BindClientList selects this ID whenever the list is rebound.
    ''' </summary>
    Dim m_iClientID As Long 'temp holds clientID until OK is clicked
    ''' <summary>
    ''' Only ClientSelectionType.InstallClient triggers the CLIC unit check in butOK_Click.
    ''' </summary>
    Dim m_iClientSelectionType As ClientSelectionType
    Dim m_oWebService As ILSWebService
    ''' <summary>
    ''' Left at its default unless the user confirms software removal in butOK_Click.
    ''' </summary>
    Dim m_iServiceID As ServiceID
    ''' <summary>
    ''' Sorted full list from the last BindClientList call, which tbxFilter_TextChanged searches.
    ''' </summary>
    Dim m_oClientList As List(Of PlusCommon.cTupleLong)

    Public ReadOnly Property ClientID As Long
        Get
            Return m_iClientID
        End Get
    End Property

    Public ReadOnly Property ServiceID As ServiceID
        Get
            Return m_iServiceID
        End Get
    End Property

    ''' <summary>
    ''' Any exception during setup or loading is logged rather than shown.
    ''' </summary>
    Private Sub fClientSelection_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            Call SetupDisplay()
            butOK.Enabled = False
            Call LoadClients()
        Catch ex As Exception
            Call m_oClientData.LogException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' A nonzero iClientID replaces the stored client ID as the one to preselect.
    ''' </summary>
    Private Sub LoadClients(Optional iClientID As Long = 0)
        Dim lClients As New List(Of PlusCommon.cTupleLong)

        'To load clients assigned to this location
        cbxQSShowAll.Visible = True
        cbxQSShowAll.Enabled = True
        ' The fourth argument matches the unchecked "show all" box, and the program-type list is
        ' the same one used in cbxQSShowAll_CheckedChanged.
        lClients = JsonConvert.DeserializeObject(Of List(Of PlusCommon.cTupleLong))(m_oWebService.QS_GetInstallableClientsWithProgramType(m_oClientData.GetJurisdictionID, m_oClientData.GetLocationIDCur, m_oClientData.DataWebSession, False, JsonConvert.SerializeObject(New List(Of Integer) From {36, 37})))

        Call BindClientList(lClients, iClientID)
    End Sub

    ''' <summary>
    ''' Double-clicking a client behaves exactly like pressing OK.
    ''' </summary>
    Private Sub lstClients_DoubleClick(sender As Object, e As EventArgs) Handles lstClients.DoubleClick
        Call butOK_Click(sender, e)
    End Sub

    Private Sub butOK_Click(sender As Object, e As EventArgs) Handles butOK.Click
        Try
            'If transfering client between bases, check to see if client has CLIC units
            'on it. If so, the software for those CLIC units should be removed and a
            'reminder about this should be shown to the data enterer.
            If m_iClientSelectionType = ClientSelectionType.InstallClient Then
                Dim iClientID = lstClients.SelectedValue
                If (iClientID IsNot Nothing) And (iClientID <> 0) Then
                    ' The server is asked for the selected client's installed units.
                    Dim iInstalledUnitList = m_oWebService.GetClientInfo(m_oClientData.DataWebSession, m_oClientData.GetJurisdictionID, iClientID).InstalledUnits
                    ' Only the first CLIC unit found is used, so the prompt names one serial even
                    ' if the client has several.
                    Dim oCLICUnit = iInstalledUnitList.
                                            Where(Function(x As cUnit_ListDR)
                                                      Return x.UnitTypeID = UnitType.CLIC
                                                  End Function).
                                            FirstOrDefault
                    If oCLICUnit IsNot Nothing Then
                        ' Answering No leaves the dialog open with ClientID unchanged.
                        If MsgBoxResult.Yes = MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.ktx_MsgBoxCLICSoftware) & oCLICUnit.Serial & m_oClientData.LangResource.GetTextC(ResTextClient.ktx_MsgBoxRemoveClicSoftware), MsgBoxStyle.YesNo) Then
                            m_iServiceID = 317 '(Remove software)
                        Else
                            Exit Sub
                        End If
                    End If
                End If
            End If

            ' A value of -1 is not accepted as a client, so nothing is stored and the dialog stays
            ' open.
            If lstClients.SelectedValue IsNot Nothing Then
                If lstClients.SelectedValue <> -1 Then
                    m_iClientID = lstClients.SelectedValue
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    ' The form is hidden rather than closed, so the caller can still read ClientID
                    ' and ServiceID.
                    Me.Hide()
                End If
            End If
        Catch ex As Exception
            Call m_oClientData.LogException(ex)
        End Try
    End Sub

    Private Sub lstClients_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstClients.SelectedIndexChanged
        ' Any selection change enables OK, and BindClientList disables it again if nothing ends up
        ' selected.
        butOK.Enabled = True
    End Sub

    Private Sub butCancel_Click(sender As Object, e As EventArgs) Handles butCancel.Click
        ' ClientID is not taken from the list here, so it keeps its previous value.
        Me.Hide()
    End Sub

    ''' <summary>
    ''' The LoadClients event reloads the list and selects the client ID given as the first
    ''' argument, and CloseWebBrowser closes the browser that raised the event.
    ''' </summary>
    Private Sub HandleServerEvent(sEvent As String, sEventArgs As Array, oSendingBrowser As fWebBrowser)
        Try
            Select Case sEvent
                Case PlusDataTransfer.WebBrowserEvent.LoadClients.ToString
                    Call LoadClients(sEventArgs(0))
                Case PlusDataTransfer.WebBrowserEvent.CloseWebBrowser.ToString
                    oSendingBrowser.Close()
            End Select
        Catch ex As Exception
            Call m_oClientData.LogException(ex)
        End Try
    End Sub

    Private Sub SetupDisplay()
        Text = m_oClientData.LangResource.GetTextC(ResTextClient.ktx_SelectAClient)
        lblSelect.Text = m_oClientData.LangResource.GetTextC(ResTextClient.ktx_SelectAClient)
        butCancel.Text = m_oClientData.LangResource.GetTextC(ResTextClient.ktx_Cancel)
        butOK.Text = m_oClientData.LangResource.GetTextC(ResTextClient.ktx_OK)
    End Sub

    ''' <summary>
    ''' oSelectionType defaults to the enum's zero value. oWebService must be supplied, because Load
    ''' calls it.
    ''' </summary>
    Public Sub New(fMainForm As fMain, oClientData As PlusClientData.IClientData, iClientID As Long, Optional oSelectionType As ClientSelectionType = Nothing, Optional ByRef oWebService As PlusClientData.GalvoNia.ILSWebService = Nothing)
        m_fMainForm = fMainForm
        InitializeComponent()
        m_oClientData = oClientData
        m_iLocationID = m_oClientData.SettingsGeneral.LocationID
        m_iClientID = iClientID
        m_iClientSelectionType = oSelectionType
        m_oWebService = oWebService
    End Sub


#Region "List Options"
    ''' <summary>
    ''' Sorts, keeps the sorted list for later filtering, binds either the filtered or the full
    ''' list, then selects m_iClientID.
    ''' </summary>
    Private Sub BindClientList(oColList As List(Of PlusCommon.cTupleLong), Optional iClientID As Long = 0)
        ' Sorting happens before storing, so both the master list and every filtered view are in
        ' description order.
        oColList = oColList.OrderBy(Function(x) x.Description).ToList()
        m_oClientList = oColList
        lstClients.DisplayMember = ("Description")
        lstClients.ValueMember = "ID"

        Dim lFiltered As List(Of PlusCommon.cTupleLong)
        If tbxFilter.Text <> String.Empty Then
            lFiltered = New List(Of PlusCommon.cTupleLong)
            ' Matching is case-insensitive, so the filter " ab " matches "Cabot".
            Dim strFilter = tbxFilter.Text.Trim.ToLower
            For Each item As PlusCommon.cTupleLong In oColList
                If item.Description.ToLower.Contains(strFilter) Then
                    lFiltered.Add(item)
                End If
            Next
            lstClients.DataSource = lFiltered.ToListDupe
        Else
            lstClients.DataSource = oColList.ToListDupe
        End If

        If iClientID <> 0 Then
            m_iClientID = iClientID
        End If
        ' If the ID is not in the bound list, nothing is selected and the next line disables OK.
        lstClients.SelectedValue = m_iClientID

        If lstClients.SelectedItems.Count = 0 Then butOK.Enabled = False
    End Sub

#End Region

    Private Sub lstClients_SelectedValueChanged(sender As Object, e As EventArgs) Handles lstClients.SelectedValueChanged
    End Sub

    Private Sub cbxQSShowAll_CheckedChanged(sender As Object, e As EventArgs) Handles cbxQSShowAll.CheckedChanged
        Dim lClients As New List(Of PlusCommon.cTupleLong)
        'We need to filter clients by program
        If cbxQSShowAll.Checked Then
            ' Checking the box passes True to widen the query. Reloading keeps the current
            ' m_iClientID as the preselection.
            lClients = JsonConvert.DeserializeObject(Of List(Of PlusCommon.cTupleLong))(m_oWebService.QS_GetInstallableClientsWithProgramType(m_oClientData.GetJurisdictionID, m_oClientData.GetLocationIDCur, m_oClientData.DataWebSession, True, JsonConvert.SerializeObject(New List(Of Integer) From {36, 37})))
        Else
            lClients = JsonConvert.DeserializeObject(Of List(Of PlusCommon.cTupleLong))(m_oWebService.QS_GetInstallableClientsWithProgramType(m_oClientData.GetJurisdictionID, m_oClientData.GetLocationIDCur, m_oClientData.DataWebSession, False, JsonConvert.SerializeObject(New List(Of Integer) From {36, 37})))
        End If

        Call BindClientList(lClients)
    End Sub

    Private Sub tbxFilter_TextChanged(sender As Object, e As EventArgs) Handles tbxFilter.TextChanged
        Dim lFiltered As New List(Of PlusCommon.cTupleLong)
        ' A blank or all-space filter trims to an empty string, which every description contains,
        ' so the full list is shown.
        Dim strFilter = tbxFilter.Text.Trim.ToLower
        For Each item As PlusCommon.cTupleLong In m_oClientList
            If item.Description.ToLower.Contains(strFilter) Then
                lFiltered.Add(item)
            End If
        Next
        lstClients.DataSource = lFiltered
    End Sub
End Class
