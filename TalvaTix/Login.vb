''' <summary>
''' The login dialog of fMain. The client data layer checks the user: with the back end while
''' online, else against the last online login kept on disk. The third refused try closes the
''' dialog, and fMain then sees Passed() False.
''' </summary>
Public Class Login

    Private Const k_iMaxTries As Integer = 3

    Private ReadOnly m_fMainForm As fMain
    Private ReadOnly m_oClientData As PlusClientData.IClientData
    Private m_oLoginDR As PlusClientData.cSecurityLocalLoginDR
    Private m_bPassed As Boolean = False
    Private m_iTries As Integer = 0

    Public Sub New(ByVal fMainForm As fMain, ByVal oClientData As PlusClientData.IClientData)
        InitializeComponent()
        m_fMainForm = fMainForm
        m_oClientData = oClientData
    End Sub

    ''' <summary>
    ''' The accepted login; Nothing until a login passes.
    ''' </summary>
    Public ReadOnly Property LoginDR() As PlusClientData.cSecurityLocalLoginDR
        Get
            Return m_oLoginDR
        End Get
    End Property

    Public Function Passed() As Boolean
        Return m_bPassed
    End Function

    ''' <summary>
    ''' Checks the user and password. bAutoLogin is fMain's re-login with the stored login, made
    ''' without showing the dialog, so a refusal there shows no message.
    ''' </summary>
    Public Sub ProcessLogin(ByVal sUserName As String, ByVal sPassword As String, ByVal bAutoLogin As Boolean)
        m_oLoginDR = m_oClientData.Login(sUserName, sPassword)
        m_bPassed = m_oLoginDR IsNot Nothing
        m_oClientData.LogAuthEvent(If(m_bPassed, "LOGIN_PASSED", "LOGIN_REFUSED"), "UserName=" & sUserName & "; Online=" & m_oClientData.IsOnline().ToString() & "; AutoLogin=" & bAutoLogin.ToString())

        If m_bPassed Then
            Me.DialogResult = DialogResult.OK
        ElseIf Not bAutoLogin Then
            m_iTries += 1
            If m_iTries >= k_iMaxTries Then
                Me.DialogResult = DialogResult.Cancel
            Else
                ' Offline, only a user who logged in online on this PC before can log in.
                MsgBox(If(m_oClientData.IsOnline(), "The user name or password is not correct.", "The user name or password is not correct, or this user has not logged in online on this PC."), MsgBoxStyle.Exclamation, Me.Text)
                txtPassword.Clear()
                txtPassword.Focus()
            End If
        End If
    End Sub

    Private Sub Login_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        lblOnline.Text = If(m_oClientData.IsOnline(), "Online", "Offline")
    End Sub

    Private Sub butOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butOK.Click
        Try
            ProcessLogin(txtUserName.Text.Trim(), txtPassword.Text, False)
        Catch ex As Exception
            ' A back end that fails while answering refuses this try.
            m_oClientData.LogException(ex, False)
        End Try
    End Sub

End Class
