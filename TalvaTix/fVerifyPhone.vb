' Asks the user to retype the client's home phone and checks it against the phone number passed to
' the constructor. OK and the Enter key both run the same comparison. A match sets Correct and
' hides the form, while a mismatch shows a localized error and keeps the form open. The caller
' reads Correct and HomePhone once the form is hidden. Cancel hides the form without changing
' Correct, which starts as False.
Imports PlusResource

Public Class fVerifyPhone
    Private ReadOnly m_fMainForm As fMain
    Private ReadOnly m_oClientData As PlusClientData.IClientData

    ''' <summary>
    ''' Holds the typed number after it is reduced by GetNumericOnly. It is overwritten on every
    ''' attempt, including failed ones.
    ''' </summary>
    Private m_sHomePhone As String = ""
    Private m_sClientPhone As String = ""
    Private m_bCorrect As Boolean = False

    Public Property HomePhone() As String
        Get
            Return m_sHomePhone
        End Get
        Set(ByVal value As String)
            m_sHomePhone = value
        End Set
    End Property

    Public Property Correct() As Boolean
        Get
            Return m_bCorrect
        End Get
        Set(ByVal value As Boolean)
            m_bCorrect = value
        End Set
    End Property


    Private Sub butOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOK.Click
        Try
            ' The previous error is cleared before each attempt. The Enter-key path does not clear
            ' it, but a match clears it anyway.
            lblError.Text = ""
            VerifyPhoneNumber()
        Catch ex As Exception
            m_oClientData.LogException(ex, False)
        End Try
    End Sub

    Private Sub fVerifyPhone_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            lblError.Text = ""
            SetupDisplay()
        Catch ex As Exception
            m_oClientData.LogException(ex, False)
        End Try
    End Sub

    Private Sub SetupDisplay()
        Try
            Me.Text = m_oClientData.LangResource.GetTextC(ResTextClient.LSACL_fLoadingDemographicsTitle)
            lblHomePhone.Text = m_oClientData.LangResource.GetTextC(ResTextClient.LSACL_fLoadingDemographicsPleaseEnterPhone)
            butOK.Text = m_oClientData.LangResource.GetTextC(ResTextClient.LSACL_fLoadingDemographicsOK)
            butCancel.Text = m_oClientData.LangResource.GetTextC(ResTextClient.Cancel)
            SetMask()
            txtHomePhone.Focus()
        Catch ex As Exception
            m_oClientData.LogException(ex, False)
        End Try
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCancel.Click
        Me.Hide()
    End Sub


    ''' <summary> Verify that the phone number entered matches the Client phone number. </summary>
    ''' <remarks> Jira #992</remarks>
    Private Sub VerifyPhoneNumber()
        Try
            ' Both the typed text and the stored client phone go through the same GetNumericOnly
            ' call, so separators added by the mask do not decide the result.
            m_sHomePhone = PlusCommon.cFormatter.GetNumericOnly(txtHomePhone.Text.Trim.ToString, False)
            If m_sHomePhone = PlusCommon.cFormatter.GetNumericOnly(m_sClientPhone, False) Then
                m_bCorrect = True
                lblError.Text = ""
                Me.Hide()
            Else
                m_bCorrect = False
                lblError.Text = m_oClientData.LangResource.GetTextC(ResTextClient.LSACL_fLoadingDemographicsPhoneNotMatches)
                txtHomePhone.Focus()
            End If

        Catch ex As Exception
            ' Exceptions are logged with the False flag and not rethrown, so a failure leaves the
            ' form open with Correct unchanged.
            m_oClientData.LogException(ex, False)
        End Try
    End Sub

    Private Sub txtHomePhone_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtHomePhone.KeyDown
        If e.KeyCode = Keys.Enter Then
            VerifyPhoneNumber()
        End If
    End Sub

    Public Sub New(ByVal fMainForm As fMain, ByVal oClientData As PlusClientData.IClientData, ByVal sClientPhone As String)
        InitializeComponent()
        m_fMainForm = fMainForm
        m_oClientData = oClientData
        m_sClientPhone = sClientPhone

    End Sub

    ''' <summary>
    ''' Astana and Tajikistan config modes get a 4-3-3 grouping and all other modes get 3-3-4. Both
    ''' masks take ten digits. The config mode is upper-cased before it is compared.
    ''' </summary>
    Private Sub SetMask()
        If m_fMainForm.m_oClientData.m_oAppConfig.ConfigMode.ToUpperInvariant = PlusCommon.ConfigMode.ASTANA.ToString OrElse _
            m_fMainForm.m_oClientData.m_oAppConfig.ConfigMode.ToUpperInvariant = PlusCommon.ConfigMode.Tajikistan.ToString.ToUpperInvariant Then
            txtHomePhone.Mask = "0000-000-000"
        Else
            txtHomePhone.Mask = "000-000-0000"
        End If
    End Sub

End Class
