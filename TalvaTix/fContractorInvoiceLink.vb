''' <summary>
''' Shows a given link in a text box, with a button that copies it to the clipboard.
''' </summary>
Public Class fContractorInvoiceLink
    Public Sub New(sURL As String)
        InitializeComponent()
        txtLink.Text = sURL
    End Sub

    Private Sub butCopy_Click(sender As Object, e As EventArgs) Handles butCopy.Click
        My.Computer.Clipboard.SetText(txtLink.Text)
    End Sub
End Class
