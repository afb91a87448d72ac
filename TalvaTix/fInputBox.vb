' Prompt dialog that collects one line of text and an optional checkbox choice. The caller fills
' the properties before showing it, and Load copies them into the controls. OK, Cancel or an
' automatic match then writes the outcome back to Response and FeatureEnable, which the caller
' reads after the form closes. In SERIAL_NUMBER mode the form closes by itself once a complete
' serial has been typed, with no button press.
Imports System.Text.RegularExpressions

Public Class fInputBox

    ' -----------------------------------------------------
    ' Members
    ' -----------------------------------------------------

    Private m_sTitle As String
    Private m_sPrompt As String
    Private m_sResponse As String

    Private m_bFeatureEnable As Boolean
    Private m_sFeatureText As String

    ''' <summary>
    ''' Selects whether text changes are tested against the serial pattern. GENERIC and PHONE_NUMBER
    ''' add no checks in this form.
    ''' </summary>
    Private m_eType As eInputType

    ' ------------------------------------------------------------------
    ' Properites
    ' ------------------------------------------------------------------

    Public Property Title() As String

        Get
            Return (m_sTitle)
        End Get
        Set(ByVal value As String)
            m_sTitle = value
        End Set
    End Property

    Public Property Prompt() As String

        Get
            Return (m_sPrompt)
        End Get
        Set(ByVal value As String)
            m_sPrompt = value
        End Set
    End Property

    Public Property Response() As String

        Get
            Return (m_sResponse)
        End Get
        Set(ByVal value As String)
            m_sResponse = value
        End Set
    End Property

    Public Property FeatureEnable() As Boolean

        Get
            Return (m_bFeatureEnable)
        End Get
        Set(ByVal value As Boolean)
            m_bFeatureEnable = value
        End Set
    End Property

    Public Property FeatureText() As String

        Get
            Return (m_sFeatureText)
        End Get
        Set(ByVal value As String)
            m_sFeatureText = value
        End Set
    End Property

    Public Property InputType() As eInputType

        Get
            Return (m_eType)
        End Get
        Set(ByVal value As eInputType)
            m_eType = value
        End Set
    End Property

    ' -----------------------------------------------------
    ' All Methods
    ' -----------------------------------------------------
    Private Sub fInputBox_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Text = m_sTitle
        lblPrompt.Text = m_sPrompt
        txtResponse.Text = m_sResponse
        chkFeature.Checked = m_bFeatureEnable
        chkFeature.Text = m_sFeatureText

        ' VB compares Nothing equal to String.Empty, so the checkbox is also hidden when
        ' FeatureText was never set.
        If (m_sFeatureText = String.Empty) Then

            chkFeature.Visible = False

        End If

        txtResponse.Focus

    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        m_sResponse = txtResponse.Text
        m_bFeatureEnable = chkFeature.Checked
        Me.Close

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        ' Cancel clears both results, so the caller sees the same values as OK pressed with an
        ' empty box and an unticked checkbox.
        m_sResponse = String.Empty
        m_bFeatureEnable = False
        Me.Close

    End Sub

    Private Sub ValidateInput(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtResponse.TextChanged

        txtResponse.Text = txtResponse.Text.Replace("\r\n", "\n")

        ' The pattern is not anchored, so two letters, six digits and a line feed anywhere in the
        ' text will match, for example AB123456 followed by a newline. Response then takes the
        ' whole text, including that line feed.
        If (m_eType = eInputType.SERIAL_NUMBER) And (Regex.Match(txtResponse.Text, "[a-z,A-Z][a-z,A-Z]\d{6}\n").Success) Then

            m_sResponse = txtResponse.Text
            m_bFeatureEnable = chkFeature.Checked
            ' Blocks the UI thread for half a second before the form closes.
            System.Threading.Thread.Sleep(500)
            Me.Close()

        End If

    End Sub

    Public Enum eInputType
        GENERIC
        SERIAL_NUMBER
        PHONE_NUMBER
    End Enum

End Class
