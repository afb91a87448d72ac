' Charges a client's card on file. The caller sets the client, brand, web user, amount and limit
' through the properties before showing the form, and Load copies the amount into the editable
' box. Charge strips dollar signs and checks the text for zero, the limit and a two-decimal
' format, then sends it to the payment service. Depending on the reply it raises the approved or
' failed event and closes. Cancel raises the cancelled event and closes, so callers learn the
' outcome only from these three events.
Imports System.Text.RegularExpressions

Public Class fChargeCardOnFile

    Private m_lClientID As Long
    Private m_dPaymentAmount As Decimal
    Private m_iBrandID As Integer
    Private m_iWebUserID As Integer
    ''' <summary>
    ''' Upper bound for the charge. Amounts above it are refused with the balance message.
    ''' </summary>
    Private m_dMaxValue As Decimal

    ''' <summary>
    ''' On approval the reference number passed is the reply's authcode.
    ''' </summary>
    Public Delegate Sub CreditCardChargeOnFileApprovedEventHandler(ByVal sender As Object, ByVal sReferenceNumber As String)
    Public Event CreditCardChargeOnFileApproved As CreditCardChargeOnFileApprovedEventHandler
    Public Delegate Sub CreditCardChargeOnFileFailedEventHandler(ByVal sender As Object)
    Public Event CreditCardChargeOnFileFailed As CreditCardChargeOnFileFailedEventHandler
    Public Delegate Sub CreditCardChargeOnFileCancelledEventHandler(ByVal sender As Object)
    Public Event CreditCardChargeOnFileCancelled As CreditCardChargeOnFileCancelledEventHandler

    Public WriteOnly Property ClientID() As Long
        Set(ByVal value As Long)
            m_lClientID = value
        End Set
    End Property

    Public WriteOnly Property WebUserID() As Integer
        Set(ByVal value As Integer)
            m_iWebUserID = value
        End Set
    End Property

    Public Property PaymentAmount() As Decimal
        Get
            Return m_dPaymentAmount
        End Get
        Set(ByVal value As Decimal)
            m_dPaymentAmount = value
        End Set
    End Property

    Public WriteOnly Property BrandID() As Integer
        Set(ByVal value As Integer)
            m_iBrandID = value
        End Set
    End Property

    Public WriteOnly Property MaxValue() As Decimal
        Set(ByVal value As Decimal)
            m_dMaxValue = value
        End Set
    End Property

    Private Sub fChargeCardOnFilevb_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtAmount.Text = m_dPaymentAmount
    End Sub

    Private Sub butCharge_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCharge.Click

        ' Needs exactly two digits after a point, with any number of digits before it. ".50"
        ' matches, but "12", "12.5" and "1,000.00" don't.
        Dim aPattern As Regex = New Regex("^[0-9]*\.[0-9][0-9]$")
        Dim oPaymentRespone As PlusBusi.TaldeToWebService.TransactionReply

        Try
            ' The signs are removed from the box itself, so the stripped text stays visible after
            ' a rejected attempt.
            txtAmount.Text = txtAmount.Text.Replace("$", "")
            Dim oMatch As Match = aPattern.Match(txtAmount.Text)

            ' Only these literal spellings of zero are caught here. For example, "00.00" passes
            ' the later checks.
            If txtAmount.Text = "0.00" OrElse txtAmount.Text = "0.0" OrElse txtAmount.Text = "0" OrElse txtAmount.Text = "0." Then
                MessageBox.Show("The amount charged must be greater than 0.")
            Else
                ' The limit is tested only for well-formed amounts. With a limit of 100, "150.00"
                ' gets this message, while "150" falls through to the format message.
                If IsNumeric(txtAmount.Text) AndAlso oMatch.Success AndAlso CType(txtAmount.Text, Double) > Convert.ToDouble(m_dMaxValue) Then
                    MessageBox.Show("The amount charged can not be greater than the client's balance.")
                Else
                    If Not IsNumeric(txtAmount.Text) OrElse Not oMatch.Success Then
                        MessageBox.Show("Please enter a valid amount to be charged. (Format of 12.34 or $12.34)")
                    Else
                        ' Stored before the call, so PaymentAmount returns the attempted amount
                        ' whatever the outcome.
                        m_dPaymentAmount = CType(txtAmount.Text, Decimal)
                        oPaymentRespone = New PlusBusi.cServiceCheck().ProcessTaldeToPayment(m_lClientID, CType(txtAmount.Text, Decimal), m_iBrandID, m_iWebUserID, "PlusClient")

                        ' The comparison ignores case, and any response other than SUCCESS counts
                        ' as a failure.
                        If oPaymentRespone.response.ToUpper() = "SUCCESS" Then
                            MessageBox.Show("Approved")
                            RaiseEvent CreditCardChargeOnFileApproved(Me, oPaymentRespone.authcode)
                            Close()
                        Else
                            MessageBox.Show("TaldeTo credit card process responded with an error (to follow)")
                            MessageBox.Show(oPaymentRespone.description.ToUpper())
                            RaiseEvent CreditCardChargeOnFileFailed(Me)
                            Close()
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            ' Any exception in validation or the service call ends as a failure, not a
            ' cancellation.
            MessageBox.Show("There was an error trying to process this charge. Please use the standard payment method.")
            RaiseEvent CreditCardChargeOnFileFailed(Me)
            Close()
        End Try

    End Sub

    Private Sub butCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCancel.Click
        RaiseEvent CreditCardChargeOnFileCancelled(Me)
        Close()

    End Sub
End Class
