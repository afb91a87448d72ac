''' <summary>
''' Dialog that shows an error subject, with a details box that can be shown or hidden. The form
''' starts short so the details stay out of view until asked for.
''' </summary>
Public Class fErrorMessage
    Private ReadOnly m_oClientData As PlusClientData.IClientData
    Private m_sSubject As String
    Private m_sDetails As String

    Private Sub fErrorMessage_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' DisplayError fills the details box before it is hidden. Hiding does not clear its text,
        ' so showing the details later still shows them.
        DisplayError()
        ' set up on load so there can be no viewing the full error details
        Me.Height = 165
        Me.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.CydeZoPlusClientError1948) '"CydeZo Plus Client Error"
        Me.btnViewDetails.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.ViewDetails1945) '"View Details..."
        Me.txtFullError.Visible = False
    End Sub

    Private Sub DisplayError()
        ' A blank or whitespace subject shows the generic localized text and leaves the details
        ' box empty. Details are only shown together with a subject.
        If String.IsNullOrWhiteSpace(m_sSubject) Then
            lblErrMsgText.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.ErrorCheckDetails1947)
        Else
            lblErrMsgText.Text = m_sSubject
            txtFullError.Text = m_sDetails
        End If
    End Sub

    Private Sub btnViewDetails_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnViewDetails.Click
        ' At height 165, Label2 (y 149) and txtFullError (y 166) fall below the client area. At
        ' 385 the box, which ends at y 340, fits.
        If Me.txtFullError.Visible Then
            'change the screen to be the simple version without the details
            Me.Height = 165
            Me.btnViewDetails.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.ViewDetails1945) '"View Details..."
            Me.txtFullError.Visible = False
        Else
            'change the screen back to the more detailed view
            Me.Height = 385
            Me.btnViewDetails.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.HideDetails1946) '"Hide Details"
            Me.txtFullError.Visible = True
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' clientData is needed by Load and by the details toggle, which both read LangResource from
    ''' it.
    ''' </summary>
    Public Sub New(ByVal sSubject As String, ByVal sDetails As String, ByVal clientData As PlusClientData.IClientData)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ' Increase Subject and Details variables to include all errors
        m_sSubject = sSubject
        m_sDetails = sDetails
        m_oClientData = clientData
    End Sub

    Private Sub SetupDisplay()
        Me.btnOK.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.OK3002) '"OK"
        Me.btnViewDetails.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.ViewDetails3003) '"View Details..."
    End Sub
End Class
