Partial Public Class fInvoice
    Inherits System.Windows.Forms.Form

    '********************************************************************************************
    '
    ' Form to create an invoice and add payments
    '
    '********************************************************************************************

    Public Delegate Sub CreditCardChargeOnFileApproved_Handler_Callback(ByVal sender As Object, ByVal sReferenceNumber As String)

    Public Delegate Sub CreditCardChargeOnFileFailed_Handler_Callback(ByVal sender As Object)

    Public Delegate Sub CreditCardChargeOnFileCancelled_Handler_Callback(ByVal sender As Object)

    Public Delegate Sub CreditCardPaymentApproved_Handler_Callback(ByVal sender As Object, ByVal sReferenceNumber As String, ByVal oReturn As PlusDataTransfer.cTaldeToReturn)

    Public Delegate Sub DebugPrintEventHandler(ByVal msg As String)

    Public Delegate Sub InvoiceCompleteEventHandler(ByVal frmInvoice As fInvoice)



    Private Sub Handle_CreditCardChargeOnFileFailed(ByVal sender As Object) Handles m_oChargeCardOnFile.CreditCardChargeOnFileFailed

        ' The charge form may raise this event off the UI thread. Invoke re-enters this handler on
        ' the UI thread, and the controls are only touched in the Else branch.
        If Me.InvokeRequired Then
            Dim d As New CreditCardChargeOnFileFailed_Handler_Callback(AddressOf Handle_CreditCardChargeOnFileFailed)
            Me.Invoke(d, New Object() {sender})
        Else
            'do minimum, enable all other buttons to make payment
            Me.lblPaymentReference.Enabled = True
            Me.lblPaymentReference.Visible = True
            Me.txtPaymentReference.Enabled = True
            Me.txtPaymentReference.Visible = True
            Me.butAddPayment.Enabled = True
            Me.butAddPayment.Visible = True
            Me.cbPaymentType.Enabled = True
            Me.cbPaymentType.Visible = True
            Me.lblPaymentType.Visible = True
            Me.lblPaymentType.Enabled = True
            Me.txtPaymentAmt.Enabled = True
            Me.txtPaymentAmt.Visible = True
            Me.lblPaymentAmt.Enabled = True
            Me.lblPaymentAmt.Visible = True
            Me.butChargeCard.Visible = False
            Me.butChargeCard.Enabled = False
            Me.butDoNotCharge.Visible = False
            Me.butDoNotCharge.Enabled = False
            Me.lblChargeCard.Visible = False
            Me.lblChargeCard.Enabled = False

            ' When TaldeTo is allowed, the manual amount, reference and add button are locked so
            ' the balance goes through the TaldeTo group.
            If m_bAllowTaldeToPayment Then
                Me.grpTaldeTo.Enabled = True
                Me.grpTaldeTo.Visible = True

                'disable other payment fields
                Me.txtPaymentAmt.Enabled = False
                Me.txtPaymentReference.Enabled = False
                Me.butAddPayment.Enabled = False

                'enable taldeto payment fields
                Me.txtTaldeToAmount.Enabled = True
                Me.butTaldeToPayment.Enabled = True

                'populate txtAddPaymentAmount with default amount
                Me.txtTaldeToAmount.Text = If(Me.txtNewAccountBalance.Text = "$0.00", "", Me.txtNewAccountBalance.Text.Replace("$", ""))
                'If the value contains a comma, then remove the comma so textbox can be set properly
                Me.txtTaldeToAmount.Text = Me.txtTaldeToAmount.Text.Replace(",", "")
                ' Only the TaldeTo amount gets a default, so the manual amount is cleared.
                Me.txtPaymentAmt.Text = ""
                ' After the "$" is stripped, a credit still shows its parentheses, for example
                ' "(12.50)".
                If Me.txtTaldeToAmount.Text.Contains("(") Then
                    'this means we have a credit and should not fill in this information automaticallly, but let the user type it in.
                    Me.txtTaldeToAmount.Text = ""
                End If

                ' The lookup matches the exact description text. If no payment type has that
                ' description, FirstOrDefault gives Nothing and the combo is left without a
                ' selection.
                Me.cbPaymentType.SelectedItem = (From oPayments In Me.m_colPaymentTypeList Where oPayments.Description = "TaldeTo Credit Card").FirstOrDefault
            Else
                '	User is not allowed to make TaldeTo payment or does not have TaldeTo subscription
                Me.txtPaymentAmt.Enabled = True
                Me.txtPaymentReference.Enabled = True
                Me.butAddPayment.Enabled = True
                If m_bAllowTaldeToPayment Then
                    Me.txtTaldeToAmount.Enabled = False
                    Me.butTaldeToPayment.Enabled = False
                    Me.txtTaldeToAmount.Text = ""
                End If

                ' Example: "$1,234.56" becomes "1,234.56" here and "1234.56" on the next line. A
                ' balance of "$0.00" leaves the box blank.
                Me.txtPaymentAmt.Text = If(Me.txtNewAccountBalance.Text = "$0.00", "", Me.txtNewAccountBalance.Text.Replace("$", ""))
                Me.txtPaymentAmt.Text = Me.txtPaymentAmt.Text.Replace(",", "")
                If Me.txtPaymentAmt.Text.Contains("(") Then
                    'this means we have a credit and should not fill in this information automaticallly, but let the user type it in.
                    Me.txtPaymentAmt.Text = ""
                End If
                '	populate default payment type of cash
                Me.cbPaymentType.SelectedItem = (From oPayments In Me.m_colPaymentTypeList Where oPayments.Description = "Cash").FirstOrDefault
            End If
        End If

    End Sub

    ''' <summary>
    ''' Only the two choice buttons come back, so the user can retry the charge or decline it. Other
    ''' fields keep their current state.
    ''' </summary>
    Private Sub Handle_CreditCardChargeOnFileCancelled(ByVal sender As Object) Handles m_oChargeCardOnFile.CreditCardChargeOnFileCancelled

        If Me.InvokeRequired Then
            Dim d As New CreditCardChargeOnFileCancelled_Handler_Callback(AddressOf Handle_CreditCardChargeOnFileCancelled)
            Me.Invoke(d, New Object() {sender})
        Else
            Me.butChargeCard.Enabled = True
            Me.butDoNotCharge.Enabled = True
        End If

    End Sub

    Private Sub butChargeCard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butChargeCard.Click


        ' A zero balance stops here, before a charge form is created.
        If txtNewAccountBalance.Text = "$0.00" Then
            MessageBox.Show(m_oClientData.LangResource.GetTextC(3620))
            Return
        End If

        ' Display Charge Card on File screen
        m_oChargeCardOnFile = New fChargeCardOnFile

        ' Each click creates a new charge form. The WithEvents field moves the handlers to the new
        ' form, so events from an earlier form are no longer handled here.
        m_oChargeCardOnFile.ClientID = m_iClientID
        m_oChargeCardOnFile.BrandID = m_oClientData.LoginDR.BrandId
        m_oChargeCardOnFile.WebUserID = m_oClientData.LoginDR.WebUserID
        ' Example: "$1,234.56" becomes 1234.56 and is passed as both the default and the maximum
        ' amount.
        Dim sAmount As String = txtNewAccountBalance.Text
        sAmount = sAmount.Replace("$", "")
        sAmount = sAmount.Replace(",", "")
        m_oChargeCardOnFile.PaymentAmount = CDec(sAmount)
        m_oChargeCardOnFile.MaxValue = CDec(sAmount)
        ' Both choices stay locked while the modeless charge form is open. Show returns at once.
        ' The cancelled handler unlocks them, and the failed handler hides them.
        butChargeCard.Enabled = False
        butDoNotCharge.Enabled = False

        ' Do the remaining code in the PaymentApproved callback

        m_oChargeCardOnFile.Show() 'after it is complete

    End Sub

    ''' <summary>
    ''' This sets up the same layout as the failed-charge handler. Keep the two in step.
    ''' </summary>
    Private Sub butDoNotCharge_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butDoNotCharge.Click

        ' Disable Charge Card button
        Me.lblPaymentReference.Enabled = True
        Me.lblPaymentReference.Visible = True
        Me.txtPaymentReference.Enabled = True
        Me.txtPaymentReference.Visible = True
        Me.butAddPayment.Enabled = True
        Me.butAddPayment.Visible = True
        Me.cbPaymentType.Enabled = True
        Me.cbPaymentType.Visible = True
        Me.lblPaymentType.Visible = True
        Me.lblPaymentType.Enabled = True
        Me.txtPaymentAmt.Enabled = True
        Me.txtPaymentAmt.Visible = True
        Me.lblPaymentAmt.Enabled = True
        Me.lblPaymentAmt.Visible = True
        Me.butChargeCard.Visible = False
        Me.butChargeCard.Enabled = False
        Me.butDoNotCharge.Visible = False
        Me.butDoNotCharge.Enabled = False
        Me.lblChargeCard.Visible = False
        Me.lblChargeCard.Enabled = False

        If m_bAllowTaldeToPayment Then
            Me.grpTaldeTo.Enabled = True
            Me.grpTaldeTo.Visible = True

            'disable other payment fields
            Me.txtPaymentAmt.Enabled = False
            Me.txtPaymentReference.Enabled = False
            Me.butAddPayment.Enabled = False

            'enable taldeto payment fields
            Me.txtTaldeToAmount.Enabled = True
            Me.butTaldeToPayment.Enabled = True

            'populate txtAddPaymentAmount with default amount
            Me.txtTaldeToAmount.Text = If(Me.txtNewAccountBalance.Text = "$0.00", "", Me.txtNewAccountBalance.Text.Replace("$", ""))
            'If the value contains a comma, then remove the comma so textbox can be set properly
            Me.txtTaldeToAmount.Text = Me.txtTaldeToAmount.Text.Replace(",", "")
            Me.txtPaymentAmt.Text = ""
            If Me.txtTaldeToAmount.Text.Contains("(") Then
                'this means we have a credit and should not fill in this information automaticallly, but let the user type it in.
                Me.txtTaldeToAmount.Text = ""
            End If

            Me.cbPaymentType.SelectedItem = (From oPayments In Me.m_colPaymentTypeList Where oPayments.Description = "TaldeTo Credit Card").FirstOrDefault
        Else
            '	User is not allowed to make TaldeTo payment or does not have TaldeTo subscription
            Me.txtPaymentAmt.Enabled = True
            Me.txtPaymentReference.Enabled = True
            Me.butAddPayment.Enabled = True
            If m_bAllowTaldeToPayment Then
                Me.txtTaldeToAmount.Enabled = False
                Me.butTaldeToPayment.Enabled = False
                Me.txtTaldeToAmount.Text = ""
            End If

            Me.txtPaymentAmt.Text = If(Me.txtNewAccountBalance.Text = "$0.00", "", Me.txtNewAccountBalance.Text.Replace("$", ""))
            Me.txtPaymentAmt.Text = Me.txtPaymentAmt.Text.Replace(",", "")
            If Me.txtPaymentAmt.Text.Contains("(") Then
                'this means we have a credit and should not fill in this information automaticallly, but let the user type it in.
                Me.txtPaymentAmt.Text = ""
            End If
            '	populate default payment type of cash
            Me.cbPaymentType.SelectedItem = (From oPayments In Me.m_colPaymentTypeList Where oPayments.Description = "Cash").FirstOrDefault
        End If

    End Sub

    Private Sub txtMonInt_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMonInt.LostFocus
        Dim iValue As Integer

        If m_oVehicleSnapshot.ProgramTypeID = PlusDomain.ProgramType.Monitoring Then
            'Within range then update
            If Integer.TryParse(Me.txtMonInt.Text, iValue) AndAlso (Me.txtMonInt.Text <= 90 AndAlso Me.txtMonInt.Text >= 7) Then
                m_oVehicleSnapshot.MonIntvl = CByte(iValue)
                ' The next service date is now plus the interval, keeping the current time of day.
                ' The picker and the business object get the same date.
                Me.dtNextServiceDate.Value = Date.Now.AddDays(iValue)
                Me.m_oBusi.NextServiceDate = Date.Now.AddDays(iValue)
                ' Records that the interval changed. m_MonitoringIntvl keeps the new value.
                m_bMonitorIntervalUpdated = True
                m_MonitoringIntvl = iValue
                UpdateTotals()
            Else
                MessageBox.Show(m_oClientData.LangResource.GetTextC(3600))
                ' Rejected input blanks the box. The stored interval and service date keep their
                ' previous values.
                Me.txtMonInt.Text = ""
            End If
        Else
            'Within range then update
            If Integer.TryParse(Me.txtMonInt.Text, iValue) AndAlso (Me.txtMonInt.Text <= m_iLocationMonitoringIntvl AndAlso Me.txtMonInt.Text >= 7) Then
                m_oVehicleSnapshot.MonIntvl = CByte(iValue)
                Me.dtNextServiceDate.Value = Date.Now.AddDays(iValue)
                Me.m_oBusi.NextServiceDate = Date.Now.AddDays(iValue)
                m_bMonitorIntervalUpdated = True
                m_MonitoringIntvl = iValue
                UpdateTotals()
            Else
                MessageBox.Show(m_oClientData.LangResource.GetTextC(3601) & m_iLocationMonitoringIntvl.ToString & m_oClientData.LangResource.GetTextC(3602))
                Me.txtMonInt.Text = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds up positive payments whose TransDT falls within 72 hours of now, since AddDays(-3)
    ''' keeps the time of day. Negative amounts are ignored. It returns 0 when there is no business
    ''' object, no rows, or any exception, which is logged. Example: 20.005 + 10 rounds away from
    ''' zero to 30.01.
    ''' </summary>
    Private Function GetHistoricalPaymentTotalLast3Days() As Decimal
        Try
            ' Returns 0 before any web call when no business object is set.
            If (Me.m_oBusi Is Nothing) Then Return 0D

            Dim dtLast3Days As DateTime = DateTime.Now.AddDays(-3)

            Dim oClientPaymentList() As Global.PlusDataTransfer.cInvoiceHistDR = Me.m_oClientData.LSWebService.GetClientPaymentHistoryLast3Days(Me.m_oClientData.DataWebSession, Me.m_iClientID, Me.m_oClientData.GetJurisdictionID)

            Dim colClientPayment As List(Of Global.PlusDataTransfer.cInvoiceHistDR) = PlusBusiCommon.cObject.FromSerialList(Of Global.PlusDataTransfer.cInvoiceHistDR)(oClientPaymentList)
            If (colClientPayment Is Nothing OrElse colClientPayment.Count = 0) Then Return 0D

            Dim dReturn As Decimal = 0D
            For Each oPayment As PlusDataTransfer.cInvoiceHistDR In colClientPayment
                If oPayment.TransDT >= dtLast3Days AndAlso oPayment.PmtAmt > 0 Then
                    dReturn += oPayment.PmtAmt
                End If
            Next
            Return Decimal.Round(dReturn, 2, MidpointRounding.AwayFromZero)
        Catch oEx As Exception
            m_oClientData.LogException(oEx, False)
            Return 0D
        End Try
    End Function

End Class
