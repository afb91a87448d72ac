' Shows a small localized dialog where the user picks one of four services or cancels. Each button
' stores the matching ServiceID and closes the form. The caller then reads that choice through
' DialogResult. The constructor must store the client data before it assigns Message, because the
' Message setter builds the label text from the client data's language resource. Captions are
' localized later, when the form loads.
Imports PlusDomain
Imports PlusResource
Imports PlusClientData

Public Class fServiceChooser
    ''' <summary>
    ''' Starts as Undefined, so closing the window without pressing any button gives the same result
    ''' as Cancel.
    ''' </summary>
    Private m_iServiceChosen As ServiceID = ServiceID.Undefined
    Private m_sMessage As String

    Private ReadOnly m_oClientData As IClientData

    ''' <summary>
    ''' Hides the inherited Form.DialogResult when the form is used through this type, so callers
    ''' get a ServiceID rather than a System.Windows.Forms.DialogResult.
    ''' </summary>
    Friend ReadOnly Property DialogResult() As ServiceID
        Get
            Return m_iServiceChosen
        End Get
    End Property

    Friend Property Message() As String
        Get
            Return m_sMessage
        End Get
        Set(value As String)
            m_sMessage = value
            ' Null, empty or whitespace-only text all fall to the else branch. That branch shows
            ' only the localized base prompt.
            If Not String.IsNullOrWhiteSpace(m_sMessage) Then
                'If a given message is specified then we display it with our base message.
                Me.lblMessage.Text = m_sMessage & vbCrLf & vbCrLf & m_oClientData.LangResource.GetTextC(ResTextClient.SelectNewServiceMessageBase)
            Else
                'When no message is specified we just warn the user to select a service (messages may be added by the service manager).
                Me.lblMessage.Text = m_oClientData.LangResource.GetTextC(ResTextClient.SelectNewServiceMessageBase)
            End If
        End Set
    End Property

    Private Sub butSwapIn_Click(sender As Object, e As EventArgs) Handles butSwapIn.Click
        Me.m_iServiceChosen = ServiceID.SwapIn
        Close()
    End Sub

    Private Sub butSendMail_Click(sender As Object, e As EventArgs) Handles butSendMail.Click
        Me.m_iServiceChosen = ServiceID.SendMail
        Close()
    End Sub

    Private Sub butInstall_Click(sender As Object, e As EventArgs) Handles butInstall.Click
        Me.m_iServiceChosen = ServiceID.Install
        Close()
    End Sub

    Private Sub butReinstate_Click(sender As Object, e As EventArgs) Handles butReinstate.Click
        Me.m_iServiceChosen = ServiceID.Reinstate
        Close()
    End Sub

    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        Me.m_iServiceChosen = ServiceID.Undefined
        Close()
    End Sub


    ''' <summary>
    ''' A null sMessage is valid: the Message setter still fills the label with the base prompt.
    ''' </summary>
    Public Sub New(oClientData As IClientData, Optional sMessage As String = Nothing)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        m_oClientData = oClientData
        ' Must follow the m_oClientData assignment, since the setter reads LangResource and would
        ' otherwise hit a null reference.
        Me.Message = sMessage
    End Sub

    Private Sub fServiceChooser_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.SetupDisplay()
    End Sub

    ''' <summary>
    ''' Runs from the Load handler, so button and title captions are set only once the form is about
    ''' to be shown.
    ''' </summary>
    Private Sub SetupDisplay()
        Me.Text = m_oClientData.LangResource.GetTextC(ResTextClient.ServiceChooserFormText)
        Me.butSwapIn.Text = m_oClientData.LangResource.GetTextC(ResTextClient.ButtonTextSwapIn)
        Me.butSendMail.Text = m_oClientData.LangResource.GetTextC(ResTextClient.ButtonTextSendMail)
        Me.butInstall.Text = m_oClientData.LangResource.GetTextC(ResTextClient.ButtonTextInstall)
        Me.butReinstate.Text = m_oClientData.LangResource.GetTextC(ResTextClient.ButtonTextReinstate)
        Me.ButtonCancel.Text = m_oClientData.LangResource.GetTextC(ResTextClient.ButtonTextCancel)
    End Sub
End Class
