''' <summary>
''' Takes a card payment through the TaldeTo gateway: the card is swiped (or typed), the charge
''' is sent while fCreditCardSwipeWait shows, and a paid charge raises CreditCardPaymentApproved
''' with the gateway's reference; the invoice then adds the payment. A declined charge is shown
''' and the form stays open. The merchant account comes from the settings TaldeToUserName and
''' TaldeToPassword, the gateway address from TaldeToTransURL.
''' </summary>
Public Class fCreditCardSwipe

    Public Event CreditCardPaymentApproved(ByVal sender As Object, ByVal sReferenceNumber As String, ByVal oReturn As PlusDataTransfer.cTaldeToReturn)

    Private ReadOnly m_fMainForm As fMain
    Private ReadOnly m_oClientData As PlusClientData.IClientData
    Private m_iClientLocationID As Integer
    Private m_lClientID As Long
    Private m_sAmountDue As String = ""

    Public Sub New(ByVal fMainForm As fMain, ByVal oClientData As PlusClientData.IClientData)
        InitializeComponent()
        m_fMainForm = fMainForm
        m_oClientData = oClientData
    End Sub

    Public Property ClientLocationID() As Integer
        Get
            Return m_iClientLocationID
        End Get
        Set(ByVal value As Integer)
            m_iClientLocationID = value
        End Set
    End Property

    Public Property ClientID() As Long
        Get
            Return m_lClientID
        End Get
        Set(ByVal value As Long)
            m_lClientID = value
        End Set
    End Property

    ''' <summary>
    ''' The amount to charge, as the invoice shows it (no currency sign).
    ''' </summary>
    Public Property sAmountDue() As String
        Get
            Return m_sAmountDue
        End Get
        Set(ByVal value As String)
            m_sAmountDue = value
        End Set
    End Property

    Private Sub fCreditCardSwipe_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        txtAmount.Text = m_sAmountDue
        txtSwipe.Focus()
    End Sub

    ''' <summary>
    ''' A card reader types the card's tracks and Enter. Track 1 is %B(number)^(name)^(YYMM)...?,
    ''' track 2 ;(number)=(YYMM)...?; the number, name and expiry fill the fields below.
    ''' </summary>
    Private Sub txtSwipe_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtSwipe.KeyDown
        If e.KeyCode <> Keys.Enter Then Return
        e.SuppressKeyPress = True
        Dim oTrack1 As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(txtSwipe.Text, "%B(\d{12,19})\^([^\^]*)\^(\d{2})(\d{2})")
        Dim oTrack2 As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(txtSwipe.Text, ";(\d{12,19})=(\d{2})(\d{2})")
        If oTrack1.Success Then
            txtCardNumber.Text = oTrack1.Groups(1).Value
            ' The name is kept as LAST/FIRST.
            Dim aName As String() = oTrack1.Groups(2).Value.Trim().Split("/"c)
            txtName.Text = If(aName.Length > 1, aName(1).Trim() & " " & aName(0).Trim(), aName(0))
            txtExpiry.Text = oTrack1.Groups(4).Value & oTrack1.Groups(3).Value
        ElseIf oTrack2.Success Then
            txtCardNumber.Text = oTrack2.Groups(1).Value
            txtExpiry.Text = oTrack2.Groups(3).Value & oTrack2.Groups(2).Value
        Else
            MsgBox("The card could not be read. Swipe it again or type its number.", MsgBoxStyle.Exclamation, Me.Text)
        End If
        txtSwipe.Clear()
    End Sub

    Private Sub butCharge_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butCharge.Click
        Dim dAmount As Decimal
        If Not Decimal.TryParse(txtAmount.Text.Replace("$", "").Replace(",", ""), dAmount) OrElse dAmount <= 0 Then
            MsgBox("Enter the amount to charge.", MsgBoxStyle.Exclamation, Me.Text)
            Return
        End If
        If Not System.Text.RegularExpressions.Regex.IsMatch(txtCardNumber.Text, "^\d{12,19}$") OrElse Not System.Text.RegularExpressions.Regex.IsMatch(txtExpiry.Text, "^(0[1-9]|1[0-2])\d{2}$") Then
            MsgBox("Swipe the card, or type its number and expiry (MMYY).", MsgBoxStyle.Exclamation, Me.Text)
            Return
        End If

        Try
            Dim oTransact As New TaldeTo.Transact()
            Dim oRequest As New TaldeTo.Transact.ProcessTransactionRequest()
            With oRequest
                .username = m_oClientData.m_oAppConfig.GetConfigAppSetting("TaldeToUserName")
                .password = m_oClientData.m_oAppConfig.GetConfigAppSetting("TaldeToPassword")
                .transtype = "SALE"
                .amount = dAmount.ToString("0.00", Globalization.CultureInfo.InvariantCulture)
                .cc = txtCardNumber.Text
                .expdate = txtExpiry.Text
                .name = txtName.Text.Trim()
                .custid = m_lClientID.ToString()
            End With
            Dim oReply As TaldeTo.Transact.ProcessTransactionReply = Nothing
            Dim fWait As New fCreditCardSwipeWait(oReply, oTransact, oRequest)
            ' The wait form sends the charge when it loads and closes when the gateway answers.
            fWait.ShowDialog(Me)
            oReply = fWait.Reply
            fWait.Dispose()

            If oReply IsNot Nothing AndAlso String.Equals(oReply.response, "SUCCESS", StringComparison.OrdinalIgnoreCase) Then
                Dim oReturn As New PlusDataTransfer.cTaldeToReturn With {.GateID = oReply.gateid, .CardType = oReply.cardtype, .CCLastFour = oReply.last4}
                RaiseEvent CreditCardPaymentApproved(Me, If(String.IsNullOrEmpty(oReply.authcode), oReply.gateid, oReply.authcode), oReturn)
                Me.Close()
            Else
                MsgBox("The card was not charged: " & If(oReply Is Nothing, "no answer from the gateway", oReply.description), MsgBoxStyle.Exclamation, Me.Text)
            End If
        Catch ex As Exception
            m_oClientData.LogException(ex, False)
        End Try
    End Sub

    Private Sub butCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butCancel.Click
        Me.Close()
    End Sub

End Class
