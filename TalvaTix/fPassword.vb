''' <summary>
''' Asks for a password; the caller compares Password with the one it expects. Cancel, or closing
''' the dialog, leaves Password empty.
''' </summary>
Public Class fPassword

    Private ReadOnly m_oClientData As PlusClientData.IClientData
    Private m_sPassword As String = String.Empty

    Public Sub New(ByVal oClientData As PlusClientData.IClientData)
        InitializeComponent()
        m_oClientData = oClientData
    End Sub

    Public ReadOnly Property Password() As String
        Get
            Return m_sPassword
        End Get
    End Property

    Private Sub butOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butOK.Click
        m_sPassword = txtPassword.Text
        Me.Close()
    End Sub

    Private Sub butCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butCancel.Click
        m_sPassword = String.Empty
        Me.Close()
    End Sub

End Class
