' Asks the user to pick one incomplete invoice from a list the caller supplies, and hands back its
' invoice ID. The caller assigns IncompletInvoices before the form loads, shows the form, and then
' reads SelectedInvoice. Continue, or a double-click, stores the chosen ID; Cancel stores 0. Both
' hide the form rather than close it, so the instance stays alive for the caller to read.
Imports PlusBusi
Imports PlusClientData
Imports PlusCommon
Imports PlusDataTransfer
Imports PlusResource

Public Class fIncompleteInvoices
    Private ReadOnly m_fMainForm As fMain
    Private ReadOnly m_oClientData As IClientData
    ''' <summary>
    ''' Must be assigned before Load, because LoadInvoices loops over it without a null check.
    ''' </summary>
    Private m_colIncompletInvoices As List(Of cInvoice_ListIncompleteDR)
    ''' <summary>
    ''' 0 means no invoice was chosen.
    ''' </summary>
    Private m_iInvoiceID As Integer

    Public Sub New(ByVal fMainForm As fMain, ByVal oClientData As IClientData)

        ' This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.m_fMainForm = fMainForm
        Me.m_oClientData = oClientData
    End Sub

    Public Property IncompletInvoices As List(Of cInvoice_ListIncompleteDR)
        Get
            Return m_colIncompletInvoices
        End Get
        Set(ByVal value As List(Of cInvoice_ListIncompleteDR))
            m_colIncompletInvoices = value
        End Set
    End Property

    Public Property SelectedInvoice As Integer
        Get
            Return m_iInvoiceID
        End Get
        Set(ByVal value As Integer)
            m_iInvoiceID = value
        End Set
    End Property
    Private Sub fIncompleteInvoices_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        SetupDisplay()
        ' Cleared on load, so closing the window without Continue also reports 0.
        m_iInvoiceID = 0
        LoadInvoices()
    End Sub

    Private Sub LoadInvoices()
        Dim lstInvoices As New List(Of cTupleID)

        ' Invoice number 1234 with service Oil gives "1234 (Oil): ", then the short date, " - "
        ' and the amount in the current culture's currency format.
        For Each oInvoice As cInvoice_ListIncompleteDR In m_colIncompletInvoices
            Dim sDesc As String
            ' An invoice number of 0 swaps the number and service prefix for the localized
            ' unlinked text; the date and amount are still appended.
            If oInvoice.InvoiceNumber = 0 Then
                sDesc = m_oClientData.LangResource.GetTextC(ResTextClient.INCOMPLETE_INVOICES_UNLINKED_BDR)
            Else
                sDesc = oInvoice.InvoiceNumber.ToString & " (" & oInvoice.ServiceDescription.ToString & "): "
            End If
            sDesc = sDesc & oInvoice.InvoiceDate.ToShortDateString & " - " & oInvoice.InvoiceAmt.ToString("C")
            ' Carries the InvoiceID, not the displayed invoice number, as the value.
            lstInvoices.Add(New cTupleID(oInvoice.InvoiceID, sDesc))

        Next

        ' Members are set before DataSource so the binding uses them as soon as the list is
        ' attached.
        lstIncompleteInvoices.DisplayMember = "Description"
        lstIncompleteInvoices.ValueMember = "ID"
        lstIncompleteInvoices.DataSource = lstInvoices

    End Sub

    ''' <summary>
    ''' With nothing selected, a message is shown and the form stays open.
    ''' </summary>
    Private Sub butContinue_Click(sender As System.Object, e As System.EventArgs) Handles butContinue.Click
        If lstIncompleteInvoices.SelectedItems.Count > 0 Then
            m_iInvoiceID = CInt(lstIncompleteInvoices.SelectedValue)
            Me.Hide()
        Else
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.ERR_HDR_INVOICE_LIST_EMPTY))
        End If
    End Sub

    ''' <summary>
    ''' Double-clicking goes through the same selection check as Continue.
    ''' </summary>
    Private Sub lstIncompleteInvoices_DoubleClick(sender As Object, e As System.EventArgs) Handles lstIncompleteInvoices.DoubleClick
        Call butContinue_Click(sender, e)
    End Sub

    Private Sub butCancel_Click(sender As System.Object, e As System.EventArgs) Handles butCancel.Click
        m_iInvoiceID = 0
        Me.Hide()
    End Sub

    Private Sub SetupDisplay()
        Me.Text = Me.m_oClientData.LangResource.GetTextC(ResTextClient.INTERVAL_SER_SELECT_INVOICE)
        lblHelp.Text = Me.m_oClientData.LangResource.GetTextC(ResTextClient.INTERVAL_SER_INVOICE_HELP)
        lblHeader.Text = Me.m_oClientData.LangResource.GetTextC(ResTextClient.INTERVAL_SER_INVOICE_HEADER)
        butCancel.Text = Me.m_oClientData.LangResource.GetTextC(ResTextClient.BT_CANCEL)
        butContinue.Text = Me.m_oClientData.LangResource.GetTextC(ResTextClient.BT_CONTINUE)
    End Sub

End Class
