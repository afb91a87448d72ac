Public Class fFlexFieldView

    Public dgvFlexFieldSource As BindingSource

    ''' <summary>
    ''' creates a new instance of fFlexField that creates a dgv
    ''' </summary>
    Public Sub New(ByVal fMainForm As fMain)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' dgvFlexFieldSource must be set before the form loads. It is bound only once, here, so a
    ''' later assignment is not shown.
    ''' </summary>
    Private Sub fDataGridView_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        'assigning the passed binding source as the data source
        Me.dgvFlexField.DataSource = Me.dgvFlexFieldSource

    End Sub

End Class
