''' <summary>
''' Lets the user choose how many copies of each service document to print for one invoice service
''' item. The caller sets InvServiceItem and SerialNum before showing the form. On load the
''' documents for that service are fetched and bound to the grid, or the form hides with Cancel when
''' there are none. Print passes the rows with a positive copy count to BuildDocumentFromService,
''' and both buttons hide the form rather than close it.
''' </summary>
Public Class fDocument

    'General
    Private ReadOnly m_fMainForm As fMain
    Private ReadOnly m_oClientData As PlusClientData.IClientData
    Private m_oInvServiceItem As PlusDataTransfer.cInvoiceServiceInfoDR
    Private m_sSerialNum As String


    Public Property InvServiceItem() As PlusDataTransfer.cInvoiceServiceInfoDR
        Get
            Return Me.m_oInvServiceItem
        End Get
        Set(ByVal value As PlusDataTransfer.cInvoiceServiceInfoDR)
            Me.m_oInvServiceItem = value
        End Set
    End Property

    Public Property SerialNum() As String
        Get
            Return Me.m_sSerialNum
        End Get
        Set(ByVal value As String)
            Me.m_sSerialNum = value
        End Set
    End Property


    Private Sub fDocument_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Places the form below the main form's toolstrip, with one extra toolstrip height as a
        ' gap: a Bottom of 50 and a Height of 25 give a Top of 74.
        Me.Top = Me.m_fMainForm.tsMain.Bottom + Me.m_fMainForm.tsMain.Height - 1
        Me.Left = 2

        ' Binding is skipped when no service item was set.
        If (Not (Me.m_oInvServiceItem) Is Nothing) Then
            Me.BindControls()
        End If
    End Sub

    Private Sub BindControls()
        Dim lstDoc As List(Of PlusDataTransfer.cReportXREF_OfflineListDR)
        Dim lblListSource As System.ComponentModel.BindingList(Of PlusDataTransfer.cReportXREF_OfflineListDR)
        Dim blMergeDocs As New PlusClientHelper.cMergeDocs(DirectCast(Me.m_oClientData, PlusClientData.cClientData))

        lstDoc = blMergeDocs.GetServiceDocuments(CType(Me.m_oInvServiceItem.ServiceID, PlusDomain.ServiceID))

        'Only show a documents if there is more than 0 
        If lstDoc.Count > 0 Then
            With Me.dgvDocument
                ' Columns are not generated, so only the three added below show data; ReportID is
                ' added and hidden so each row keeps it without displaying it.
                .AutoGenerateColumns = False
                .AutoSize = False
                'Build the dgvDocument
                lblListSource = New System.ComponentModel.BindingList(Of PlusDataTransfer.cReportXREF_OfflineListDR)(lstDoc)
                .DataSource = lblListSource
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = True
                .RowHeadersVisible = False
                .Columns.Add(NewGridColumn("ReportID", "ReportID", "ReportID", False, False, ""))
                .Columns("ReportID").Visible = False
                .Columns.Add(NewGridColumn("Description", "Document", "Description", True, False, ""))
                .Columns.Add(NewGridColumn("Copies", "Copies", "Copies", False, False, ""))
                .AutoResizeColumns(DataGridViewAutoSizeColumnsMode.DisplayedCells)
            End With
        Else
            ' Setting DialogResult on a form shown with ShowDialog ends the dialog, so the caller
            ' sees Cancel when there is nothing to print.
            Me.Hide()
            Me.DialogResult = Global.System.Windows.Forms.DialogResult.Cancel
        End If
    End Sub

    Private Sub butPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butPrint.Click
        Dim MergeDocs As New PlusClientHelper.cMergeDocs(DirectCast(Me.m_oClientData, PlusClientData.cClientData))
        Dim lstDoc As New List(Of PlusDataTransfer.cReportXREF_OfflineListDR)
        Dim dr As PlusDataTransfer.cReportXREF_OfflineListDR

        ' Rows are read back from the BindingList bound in BindControls, so copy counts edited in
        ' the grid and rows the user deleted are reflected here.
        For Each dr In DirectCast(Me.dgvDocument.DataSource, System.ComponentModel.BindingList(Of PlusDataTransfer.cReportXREF_OfflineListDR))
            If dr.Copies > 0 Then
                'Only add documents with copies greater than 0.
                lstDoc.Add(dr)
            End If
        Next

        ' Called even when every count is zero, in which case the list is empty.
        MergeDocs.BuildDocumentFromService(Me.m_oInvServiceItem, Me.m_sSerialNum, lstDoc)

        Me.Hide()
    End Sub

    Private Sub butNoPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butNoPrint.Click
        Me.Hide()
    End Sub

    Public Sub New(ByVal fMainForm As fMain, ByVal oClientData As PlusClientData.IClientData)
        Me.InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.m_fMainForm = fMainForm
        Me.m_oClientData = oClientData
        ' SetupDisplay runs after InitializeComponent because it writes to the controls that call
        ' creates.
        Me.SetupDisplay()

    End Sub

    Private Sub SetupDisplay()

        Me.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.DESCRIPTION_PrintForms)
        butPrint.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.LABEL_Print)
        butNoPrint.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.LABEL_DoNotPrint)

    End Sub
End Class
