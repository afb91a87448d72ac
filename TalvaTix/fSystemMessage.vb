' Shows one system message and records that the user confirmed it. The caller sets
' SystemMessageID, SystemMessage, FromName and Subject before the form loads, because Load copies
' them into the controls and picks the window caption from Subject. On confirm, the client first
' tries the web service when online. If that call fails, the client switches to offline, and the
' same click then queues the confirmation in the offline manifest. In both paths the message is
' marked confirmed in local static data and the form is hidden.
Imports PlusDomain
Imports PlusClientData
Imports PlusResource
Imports PlusBusi
Imports PlusCommon

Public Class fSystemMessage

    Private ReadOnly m_fMainForm As fMain
    Private ReadOnly m_oClientData As IClientData
    Private m_sSystemMessage As String
    Private m_iSystemMessageID As Integer = 0
    Private m_sFromName As String
    Private m_nFromWebUserID As Integer
    Private m_sSubject As String

    Property SystemMessageID() As Integer
        Get
            Return m_iSystemMessageID
        End Get
        Set(value As Integer)
            m_iSystemMessageID = value
        End Set
    End Property

    Property SystemMessage() As String
        Get
            Return m_sSystemMessage
        End Get
        Set(value As String)
            m_sSystemMessage = value
        End Set
    End Property

    Property FromName() As String
        Get
            Return m_sFromName
        End Get
        Set(value As String)
            m_sFromName = value
        End Set
    End Property

    Property FromWebUserID() As Integer
        Get
            Return m_nFromWebUserID
        End Get
        Set(value As Integer)
            m_nFromWebUserID = value
        End Set
    End Property

    Property Subject() As String
        Get
            Return m_sSubject
        End Get
        Set(value As String)
            m_sSubject = value
        End Set
    End Property

    ''' <summary>
    ''' Exceptions are only logged, not shown. If ConfirmMessage throws before its final Hide, the
    ''' form stays open.
    ''' </summary>
    Private Sub butConfirm_Click(sender As Object, e As EventArgs) Handles btnConfirm.Click
        Try
            Me.ConfirmMessage()
        Catch ex As Exception
            m_oClientData.LogException(ex, False)
        End Try
    End Sub

    Private Sub fSystemMessage_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            Me.SetupDisplay()
            txtSystemMessage.Text = m_sSystemMessage
            lblFromName.Text = m_sFromName
        Catch ex As Exception
            m_oClientData.LogException(ex, False)
        End Try
    End Sub

    Private Sub ConfirmMessage()
        If m_oClientData.IsOnline Then
            Try
                ' If this call throws, the local confirmed flag on the next line is skipped and
                ' the catch turns the client offline.
                m_oClientData.LSWebService.IID_SetSystemMessageViewed(m_oClientData.DataWebSession, m_iSystemMessageID, m_oClientData.GetJurisdictionID)
                m_oClientData.GetDataStatic.SetSystemMessageOfflineConfirmed(m_iSystemMessageID)
            Catch
                Me.m_oClientData.SetOnlineStateOff()
            End Try
        End If

        ' Checked again rather than using Else, so a failed online call falls through to this
        ' offline path in the same click.
        If m_oClientData.IsOnline = False Then
            ' The queued object carries only the message ID. It is saved under WebUserID.Undefined
            ' rather than the sender's ID.
            Dim oSystemMessage = cPlusBusiBase.Create(Of cSystemMessage)(m_oClientData.GetJurInfo, Nothing)
            oSystemMessage.SystemMessageID = m_iSystemMessageID

            m_oClientData.GetManifestWork.SaveManifestObject(ManifestItemType.SystemMessage, oSystemMessage, WebUserID.Undefined)
            m_oClientData.GetDataStatic.SetSystemMessageOfflineConfirmed(m_iSystemMessageID)
        End If
        ' Hide rather than Close, so no closing events fire and the form object stays usable by
        ' whoever holds it.
        Me.Hide()
    End Sub

    Private Sub SetupDisplay()
        ' A Nothing or empty subject falls back to the generic localized caption; otherwise the
        ' subject text becomes the window title.
        If String.IsNullOrEmpty(m_sSubject) Then
            Me.Text = m_oClientData.LangResource.GetTextC(ResTextClient.SystemMessageText)
        Else
            Me.Text = Me.m_sSubject
        End If
        Me.lblSystemMessage.Text = m_oClientData.LangResource.GetTextC(ResTextClient.MessageLabel)
        Me.lblFrom.Text = m_oClientData.LangResource.GetTextC(ResTextClient.MessageFrom)
        Me.btnConfirm.Text = m_oClientData.LangResource.GetTextC(ResTextClient.ButtonConfirmMessage)
    End Sub

    ''' <summary>
    ''' The main form and client data are fixed at construction. All message content arrives later
    ''' through the properties.
    ''' </summary>
    Sub New(fMainForm As fMain, oClientData As IClientData)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        m_fMainForm = fMainForm
        m_oClientData = oClientData
    End Sub

End Class
