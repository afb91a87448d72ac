' Dialog for picking a removal reason from a combo box, with the choice exposed through the
' Selected and RemovalReason properties. The constructor stores the client data that Load uses for
' localized captions. OK maps the combo index onto the enum, and Cancel clears Selected. Both
' buttons hide the form rather than close it, so the instance and its properties stay readable
' afterwards.
Imports SharedBusi

Public Class fRemovalReason

    Private ReadOnly m_fMainForm As fMain
    Private ReadOnly m_oClientData As PlusClientData.IClientData
    Private _Selected As Boolean
    Private _RemovalReason As COServicingCompliance.ServicingCompliance.RemovalReason

    Public Property Selected() As Boolean
        Get
            Return _Selected
        End Get
        Set(ByVal value As Boolean)
            _Selected = value
        End Set
    End Property

    Public Property RemovalReason() As COServicingCompliance.ServicingCompliance.RemovalReason
        Get
            Return _RemovalReason
        End Get
        Set(ByVal value As COServicingCompliance.ServicingCompliance.RemovalReason)
            _RemovalReason = value
        End Set
    End Property

    Private Sub fRemovalReason_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Call Me.SetupDisplay()
    End Sub

    Private Sub butOK_Click(sender As System.Object, e As System.EventArgs) Handles butOK.Click
        ' Shifts the zero-based combo index up by one to line up with the enum values: the first
        ' item (0) becomes 1, and no selection (-1) becomes 0.
        Dim index = cbReason.SelectedIndex
        index = index + 1

        ' An index that is not a defined enum value leaves Selected and RemovalReason as they
        ' were, but the form still hides.
        If [Enum].IsDefined(GetType(COServicingCompliance.ServicingCompliance.RemovalReason), index) Then
            Me.RemovalReason = CType(index, COServicingCompliance.ServicingCompliance.RemovalReason)
            Me.Selected = True
        End If

        Me.Hide()
    End Sub

    Private Sub butCancel_Click(sender As System.Object, e As System.EventArgs) Handles butCancel.Click
        Me.Selected = False
        Me.Hide()
    End Sub

    Private Sub SetupDisplay()
        Me.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.RESTEXT_CLIENT_CANDIDATE_REMOVAL_REASON_TITLE)
        lblReason.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.RESTEXT_CLIENT_CANDIDATE_REMOVAL_REASON)
        butCancel.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.RESTEXT_CANCEL)
        butOK.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.RESTEXT_OK)
    End Sub

    Public Sub New(fMainForm As fMain, oClientData As PlusClientData.IClientData)
        Me.InitializeComponent()
        m_fMainForm = fMainForm
        m_oClientData = oClientData
        Me.Selected = False
        ' Stays the reported reason until OK picks a defined value.
        RemovalReason = COServicingCompliance.ServicingCompliance.RemovalReason.END_OF_PROGRAM
    End Sub

End Class
