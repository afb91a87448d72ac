' Shows a list of clients, lets the user pick one and exposes the choice through ClientID and
' ServiceID. The constructor stores the data context, selection type and web service. Load
' localizes the captions, sets the buttons and calls LoadClients. LoadClients gathers (ID,
' description) tuples from a source chosen by the selection type, and BindClientList sorts them,
' binds them and preselects m_iClientID. OK stores the selected ID and hides the form with an OK
' result. The add flow and the two checkboxes rebuild the list through LoadClients or
' BindClientList.
Imports PlusClientData
Imports PlusDomain
Imports PlusCommon
Imports PlusResource
Imports PlusDataTransfer
Imports PlusBusiCommon

Public Class fClientSelection

    Private ReadOnly m_fMainForm As fMain
    Private ReadOnly m_oClientData As IClientData
    Private ReadOnly m_iLocationID As LocationID
    ''' <summary>
    ''' Starts as the constructor's value and is used as the preselection on every bind. It is
    ''' replaced by a newly enrolled client's ID or by the user's confirmed choice.
    ''' </summary>
    Private m_iClientID As Long
    Private m_iClientSelectionType As ClientSelectionType
    Private m_oWebService As GalvoNia.ILSWebService
    ''' <summary>
    ''' Assigned only in the MMU path, when the user confirms the installed-unit warning. Otherwise
    ''' it keeps the default value of its type.
    ''' </summary>
    Private m_iServiceID As PlusDomain.ServiceID

    Public ReadOnly Property ClientID() As Long
        Get
            Return m_iClientID
        End Get
    End Property

    Public ReadOnly Property ServiceID() As PlusDomain.ServiceID
        Get
            Return m_iServiceID
        End Get
    End Property

    Private Sub fClientSelection_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            SetupDisplay()
            butOK.Enabled = False
            If m_oClientData.IsOnline Then
                butAdd.Enabled = True
            Else
                ' Offline, adding needs the WizAddNewClient token and a Normal selection type. The
                ' click handler still refuses to open enrollment while offline.
                butAdd.Enabled = m_oClientData.HasToken(SecTokID.WizAddNewClient) And m_iClientSelectionType = ClientSelectionType.Normal
            End If
            LoadClients()
        Catch ex As Exception
            m_oClientData.LogException(ex, False)
        End Try
    End Sub

    ''' <param name="iClientID">Select this client on load.  Normally, the user would select a client to continue the task, but this
    ''' is used when the user creates a new client in another browser window.</param>
    Private Sub LoadClients(Optional ByVal iClientID As Long = 0)
        ' Get the list of clients to display in the list box.
        Dim oList As New List(Of cTupleLong)

        ' Normal selection tries the online list first. If that fails, the same call falls through
        ' to the local snapshot and manifest data.
        If m_iClientSelectionType = ClientSelectionType.Normal Then
            If m_oClientData.IsOnline Then
                Try
                    oList = cObject.FromSerialList(Of cTupleLong)(m_oClientData.LSWebService.IID_GetClientListByLocation(m_oClientData.DataWebSession, CType(m_iLocationID, Integer), CType(m_oClientData.GetJurisdictionID, Integer)))
                Catch
                    ' Any failure of the online call switches the state to offline, so the check
                    ' below builds the list from local data instead of returning an empty list.
                    m_oClientData.SetOnlineStateOff()
                End Try
            End If

            ' Inside the Normal branch this reduces to "not online", which includes the case where
            ' the online call just failed.
            If Not (m_oClientData.IsOnline And m_iClientSelectionType = ClientSelectionType.Normal) Then
                ' Include past cases and unsubmitted work.
                Dim oNSList As List(Of cTupleID) = m_oClientData.GetDataStatic.GetNameSuffixList
                Dim oSnapshotDRCol As List(Of cOfflineSnapshotDR) = m_oClientData.GetDataLocation(m_iLocationID, JurisdictionID.None).LoadSnapshotsList
                Dim iLastClientID As Long = 0
                If oSnapshotDRCol IsNot Nothing Then
                    ' Sorting by ClientID puts repeated snapshots of one client next to each
                    ' other, so comparing with iLastClientID keeps one entry per client. For
                    ' example, IDs 7, 3, 7 become 3, 7, 7 and give two entries. Because
                    ' iLastClientID starts at 0, snapshots with ClientID 0 are skipped.
                    oSnapshotDRCol = oSnapshotDRCol.OrderBy(Function(x) x.ClientID).ToList
                    For Each cldr In oSnapshotDRCol
                        If cldr.ClientID <> iLastClientID Then
                            ' Builds text in the form "LastName[suffix], FirstName MidName (ID) ".
                            ' The same format is used for manifest entries below.
                            Dim sDescription As String = cldr.LastName & m_oClientData.GetDataStatic().GetNameSuffixWithSpace(cldr.NameSuffixID, oNSList)
                            sDescription = sDescription & ", " & cldr.FirstName & " " & cldr.MidName
                            sDescription = sDescription & " (" & cldr.ClientID & ") "
                            oList.Add(New cTupleLong(cldr.ClientID, sDescription))
                            iLastClientID = cldr.ClientID
                        End If
                    Next
                End If

                Dim oManifestDRCol As List(Of cManifestItemDR) = CType(m_oClientData.GetManifestWork(), PlusBusi.cManifestDir).LoadManifestIndex(False)
                oManifestDRCol = oManifestDRCol.OrderBy(Function(x) x.TransactionDT).ToList
                If oManifestDRCol.Count > 0 Then
                    For Each mdr In oManifestDRCol
                        ' Only transaction type 2 entries are loaded as client objects. These are
                        ' not checked against the snapshot entries, so a client can appear twice.
                        ' The TransactionDT order is lost when BindClientList re-sorts by
                        ' description.
                        If mdr.TransactionType = 2 Then
                            Dim oEnrollObj As PlusBusi.cClient = CType(m_oClientData.GetManifestWork(), PlusBusi.cManifestDir).LoadTransactionObject(Of PlusBusi.cClient)(mdr)
                            If oEnrollObj Is Nothing = False Then
                                Dim sDescription As String = oEnrollObj.LastName & m_oClientData.GetDataStatic().GetNameSuffixWithSpace(oEnrollObj.NameSuffixID, oNSList)
                                sDescription = sDescription & ", " & oEnrollObj.FirstName & " " & oEnrollObj.MidName
                                sDescription = sDescription & " (" & oEnrollObj.ClientID & ") "
                                oList.Add(New cTupleLong(oEnrollObj.ClientID, sDescription))
                            End If
                        End If
                    Next
                End If
            End If
        ElseIf m_iClientSelectionType = ClientSelectionType.MMU Then
            Me.cbxIncludeInstalledMMU.Visible = True
            ' The first MMU load passes False for the last flag. The checkbox shown above
            ' re-queries with True when checked.
            Dim strData As String = m_oWebService.GetMMUInstallableClients(m_oClientData.DataWebSession, m_oClientData.GetJurisdictionID, m_oClientData.GetLocationIDCur, False)
            oList = Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of cTupleLong))(strData)
        ElseIf m_iClientSelectionType = ClientSelectionType.QuickSkin OrElse m_iClientSelectionType = ClientSelectionType.Install Then   ' Quick Service's install (fQS_ServiceSelect) asks for Install
            Me.cbxQSShowAll.Visible = True
            Me.cbxQSShowAll.Enabled = True
            ' The QuickSkin and Install types share one query. Its last flag starts False and is
            ' driven later by cbxQSShowAll.
            Dim strData As String = m_oWebService.QS_GetInstallableClients(CInt(m_oClientData.GetJurisdictionID), CInt(m_oClientData.GetLocationIDCur), m_oClientData.DataWebSession, False)
            oList = Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of cTupleLong))(strData)
        End If

        ' Any other selection type leaves oList empty, which binds an empty list.
        BindClientList(oList, iClientID)

    End Sub

    Private Sub lstClients_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstClients.DoubleClick
        ' Double-click goes through the same checks as OK, including the MMU confirmation.
        butOK_Click(sender, e)
    End Sub

    Private Sub butOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOK.Click
        Try
            'A client non MMU client without a Dual Compressing unit may not receive a dual compressing unit.
            If Me.m_iClientSelectionType = ClientSelectionType.MMU Then
                Dim iClientSelectedID = lstClients.SelectedValue
                If (iClientSelectedID IsNot Nothing) And (iClientSelectedID <> 0) Then
                    Dim MMU = m_oWebService.GetClientInfo(m_oClientData.DataWebSession, m_oClientData.GetJurisdictionID, iClientSelectedID).InstalledUnits
                    ' Looks for an installed unit of type 55 on the selected client. If one
                    ' exists, the user must confirm. Yes sets ServiceID to PackageMMU, and No
                    ' returns with the form still open and nothing selected for the caller.
                    Dim UnitDR As PlusDataTransfer.cUnit_ListDR = MMU.Where(Function(x) x.UnitTypeID = 55).FirstOrDefault

                    If (UnitDR IsNot Nothing) Then
                        If MsgBoxResult.Yes = MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.MMUInstalledWarn1) + UnitDR.Serial + m_oClientData.LangResource.GetTextC(ResTextClient.MMUInstalledWarn2), MsgBoxStyle.YesNo) Then
                            m_iServiceID = PlusDomain.ServiceID.PackageMMU
                        Else
                            Return
                        End If
                    End If
                End If
            End If

            If lstClients.SelectedValue IsNot Nothing Then
                ' A value of -1 is never accepted as a client, so the form stays open.
                If lstClients.SelectedValue <> -1 Then
                    m_iClientID = CType(lstClients.SelectedValue, Long)
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    ' Hide rather than Close keeps the instance alive, so ClientID and ServiceID
                    ' can still be read after the dialog returns.
                    Me.Hide()
                End If
            End If
        Catch ex As Exception
            m_oClientData.LogException(ex, False)
        End Try
    End Sub

    Private Sub lstClients_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles lstClients.SelectedIndexChanged
        ' Any selection change enables OK. BindClientList turns it off again when nothing ends up
        ' selected.
        butOK.Enabled = True
    End Sub

    Private Sub butCancel_Click(sender As Object, e As System.EventArgs) Handles butCancel.Click
        ' Hides the form without setting DialogResult and leaves m_iClientID unchanged.
        Me.Hide()
    End Sub

    Private Sub butAdd_Click(sender As Object, e As System.EventArgs) Handles butAdd.Click
        Try
            If m_oClientData.IsOnline Then
                ' Opens the enrollment page and subscribes to its server events, so a
                ' ClientEnrolled event can reload the list with the new client selected.
                Dim oFrm As fWebBrowser = m_fMainForm.CreateWebBrowserDlg("ClientEnrollPlusClient.aspx")
                AddHandler oFrm.ServerEvent, AddressOf HandleServerEvent
                oFrm.ShowSite(True)
                m_fMainForm.pbMain.Visible = False
                oFrm.WindowState = FormWindowState.Maximized
                ' After ShowSite returns, the location snapshot is refreshed and the list is
                ' reloaded so that newly created clients appear.
                m_oClientData.GetDataLocation(m_iLocationID, JurisdictionID.None).UpdateSnapshot()
                LoadClients()
            Else
                MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.MsgOnlineRequired))
            End If
        Catch ex As Exception
            m_oClientData.LogException(ex, False)
        End Try
    End Sub

    Private Sub HandleServerEvent(ByVal sEvent As String, ByVal sEventArgs As System.Array, ByVal oSendingBrowser As fWebBrowser)
        Try
            Select Case sEvent

                Case WebBrowserEvent.ClientEnrolled.ToString
                    ' The first event argument is the new client's ID. It is passed to LoadClients
                    ' so that it becomes the preselected row.
                    LoadClients(CLng(sEventArgs(0)))

                Case WebBrowserEvent.WebSiteClose.ToString
                    ' Closes the browser window that raised the event, not this form.
                    oSendingBrowser.Close()

            End Select
        Catch ex As Exception
            m_oClientData.LogException(ex, False)
        End Try
    End Sub

    Private Sub SetupDisplay()
        Me.Text = m_oClientData.LangResource.GetTextC(ResTextClient.ClientSel) '"Clients"
        Me.lblSelect.Text = m_oClientData.LangResource.GetTextC(ResTextClient.ClientSel) ' "Select a client"
        Me.butCancel.Text = m_oClientData.LangResource.GetTextC(ResTextClient.BtnCancel)  '"Cancel"
        Me.butAdd.Text = m_oClientData.LangResource.GetTextC(ResTextClient.BtnAdd)  '"Add New"
        Me.butOK.Text = m_oClientData.LangResource.GetTextC(ResTextClient.BtnOK)  '"OK"
    End Sub

    ''' <summary>
    ''' The web service is only stored. It is required by the MMU, QuickSkin and Install paths,
    ''' which call it without a null check.
    ''' </summary>
    Public Sub New(ByVal fMainForm As fMain, ByVal oClientData As IClientData, ByVal iClientID As Long, Optional ByVal oSelectionType As ClientSelectionType = ClientSelectionType.Normal, Optional ByRef oWebService As GalvoNia.ILSWebService = Nothing)
        MyBase.New()
        m_fMainForm = fMainForm
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        m_oClientData = oClientData
        ' The location is fixed at construction and used for the online list and the snapshots.
        ' The MMU and QuickSkin calls use GetLocationIDCur instead.
        m_iLocationID = m_oClientData.SettingsGeneral.LocationID
        m_iClientID = iClientID
        m_iClientSelectionType = oSelectionType
        m_oWebService = oWebService

    End Sub

    Private Sub cbxIncludeInstalledMMU_CheckedChanged(sender As Object, e As EventArgs) Handles cbxIncludeInstalledMMU.CheckedChanged
        Dim strData As String
        Dim Results As New List(Of cTupleLong)

        ' Unchecked passes False and checked passes True to the same query. Rebinding keeps the
        ' current m_iClientID as the preselection.
        If Not cbxIncludeInstalledMMU.Checked Then

            strData = m_oWebService.GetMMUInstallableClients(m_oClientData.DataWebSession, m_oClientData.GetJurisdictionID, m_oClientData.GetLocationIDCur, False)
            Results = Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of cTupleLong))(strData)
        Else

            strData = m_oWebService.GetMMUInstallableClients(m_oClientData.DataWebSession, m_oClientData.GetJurisdictionID, m_oClientData.GetLocationIDCur, True)
            Results = Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of cTupleLong))(strData)

        End If

        BindClientList(Results)

    End Sub


    Private Sub BindClientList(oColList As List(Of cTupleLong), Optional ByVal iClientID As Long = 0)

        ' Sorting by description gives an alphabetical list, whatever order the source returned.
        oColList = oColList.OrderBy(Function(x) x.Description).ToList

        lstClients.DisplayMember = "Description"
        lstClients.ValueMember = "ID"
        lstClients.DataSource = oColList.ToListDupe

        ' A nonzero ID from an enrollment event becomes the remembered client. A zero keeps the
        ' earlier one.
        If iClientID <> 0 Then
            m_iClientID = iClientID
        End If
        lstClients.SelectedValue = m_iClientID

        ' If the remembered ID is not in the new list, nothing is selected, so OK is disabled
        ' until the user picks a row.
        If lstClients.SelectedItems.Count = 0 Then
            butOK.Enabled = False
        End If

    End Sub

    Private Sub lstClients_SelectedValueChanged(sender As Object, e As EventArgs) Handles lstClients.SelectedValueChanged

    End Sub

    Private Sub cbxQSShowAll_CheckedChanged(sender As Object, e As EventArgs) Handles cbxQSShowAll.CheckedChanged
        Dim strData As String
        Dim Results As New List(Of cTupleLong)
        If cbxQSShowAll.Checked Then

            ' Checked passes True to the installable-clients query and unchecked passes False. The
            ' result is rebound with the current preselection.
            strData = m_oWebService.QS_GetInstallableClients(CInt(m_oClientData.GetJurisdictionID), CInt(m_oClientData.GetLocationIDCur), m_oClientData.DataWebSession, True)
            Results = Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of cTupleLong))(strData)

        Else

            strData = m_oWebService.QS_GetInstallableClients(CInt(m_oClientData.GetJurisdictionID), CInt(m_oClientData.GetLocationIDCur), m_oClientData.DataWebSession, False)
            Results = Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of cTupleLong))(strData)

        End If

        BindClientList(Results)


    End Sub
End Class
