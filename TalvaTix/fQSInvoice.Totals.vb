' Manages the totals side of the invoice form. It builds adjustments and payments from the entry
' controls and adds them to the business object's collections. The business object's
' AdjustmentUpdated, PaymentUpdated and TotalsUpdated events each rerun UpdateTotals, which fills
' the totals boxes and prefills the next payment amount from the new balance. The grid
' RowValidated handlers each recompute one of three validity flags, and EnableSave combines them
' to gate the save button. Saving runs CheckSaveWarnings first and then SaveForm with the button
' disabled.
Imports PlusCommon
Imports System.ComponentModel
Imports PlusResource
Imports System.Collections.Generic

Partial Public Class fQSInvoice
    Inherits System.Windows.Forms.Form

    'Add Adjustment
    Private Sub butAddAdjustment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butAddAdjustment.Click

        ' Clears any message from an earlier attempt so only the outcome of this click is shown.
        Me.lblAdjustmentError.Text = ""

        Try

            'For adding a new adjustment
            Dim oAdj As New PlusDataTransfer.cAdjustment

            With oAdj
                ' Every adjustment built here gets ID -1, just as AddPayment gives each new
                ' payment PaymentID -1.
                .AdjustmentID = -1
                ' Empty or non-numeric text becomes an amount of 0 rather than failing; for
                ' example, "abc" gives Amt 0.
                If IsNumeric(Me.txtAdjustmentAmt.Text) Then
                    .Amt = CDec(Me.txtAdjustmentAmt.Text)
                Else
                    .Amt = 0D
                End If
                .Note = Me.txtAdjustmentNote.Text
                ' SelectedItem is late bound, so Description, AdjustmentTypeID and Factor are
                ' looked up at run time; with no selection this throws, and the outer Catch logs
                ' it without adding anything.
                .Description = Me.cbAdjustmentType.SelectedItem.Description
                .AdjustmentTypeID = Me.cbAdjustmentType.SelectedItem.AdjustmentTypeID
                .Factor = Me.cbAdjustmentType.SelectedItem.Factor
            End With

            Try
                ' When the selected value is 5, a negative amount such as "-10" is refused with a
                ' message and nothing is added. If the text cannot be converted to Double, for
                ' example when it is empty, the empty Catch swallows the error and the adjustment
                ' is added with Amt 0.
                If Me.cbAdjustmentType.SelectedValue = 5 AndAlso CType(Me.txtAdjustmentAmt.Text, Double) < 0 Then
                    Me.lblAdjustmentError.Text = m_oClientData.LangResource.GetTextC(ResTextClient.TALVATIX1995)
                    Exit Sub
                End If
            Catch ex As Exception

            End Try

            ' The adjustment is added only after the check above passes; the grid is then
            ' repainted and its columns resized to fit the displayed cells.
            Me.m_oBusi.Adjustments.Add(oAdj)

            Me.dgvAdjustment.Refresh()
            Me.dgvAdjustment.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.DisplayedCells)

            ' Resets the entry controls so the next adjustment starts blank with the first type
            ' selected.
            Me.txtAdjustmentAmt.Text = ""
            Me.cbAdjustmentType.SelectedIndex = 0
            Me.txtAdjustmentNote.Text = ""

        Catch ex As Exception
            m_oClientData.LogException(ex, False)
        End Try
    End Sub
    Private Sub AddPayment()
        ' When IsCreditCard is true for the selected type and the reference box is empty, only a
        ' message is shown and no payment is added.
        If IsCreditCard(Me.cbPaymentType.SelectedItem.PaymentTypeID) AndAlso String.IsNullOrEmpty(Me.txtPaymentReference.Text) Then
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.TALVATIX1996))
        Else

            Dim oPayment As New PlusDataTransfer.cPayment

            With oPayment
                .PaymentID = -1
                ' Every payment added here takes the form's m_dDefaultDate as its date.
                .PaymentDT = m_dDefaultDate
                ' Same fallback as for adjustments: non-numeric text gives an amount of 0.
                If IsNumeric(Me.txtPaymentAmt.Text) Then
                    .Amt = CDec(Me.txtPaymentAmt.Text)
                Else
                    .Amt = 0D
                End If
                .Description = Me.cbPaymentType.SelectedItem.Description
                .PaymentTypeID = Me.cbPaymentType.SelectedItem.PaymentTypeID
                .RefNo = Me.txtPaymentReference.Text
            End With
            Me.m_oBusi.Payments.Add(oPayment)

            ' Reports the values just stored through the DebugPrint event.
            RaiseEvent DebugPrint(String.Format("Adding payment: RefNo={0}, Description={1}, Amt={2}", _
                                                oPayment.RefNo, oPayment.Description, oPayment.Amt))

            Me.dgvPayment.Refresh()
            Me.dgvPayment.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.DisplayedCells)

            Me.txtPaymentAmt.Text = ""
            ' Resets the entry controls for the next payment.
            Me.cbPaymentType.SelectedIndex = 0
            Me.txtPaymentReference.Text = ""

        End If
    End Sub
    Private Sub butAddPayment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butAddPayment.Click
        Try

            ' Errors from AddPayment, such as having no payment type selected, are logged rather
            ' than shown to the user.
            AddPayment()

        Catch ex As Exception
            m_oClientData.LogException(ex, False)
        End Try
    End Sub
    ''' <summary>
    ''' Each call creates a new swipe form and replaces the one held in m_oCreditCardSwipe. The form
    ''' receives the location, the client and the amount text that UpdateTotals placed in
    ''' txtTaldeToAmount. Show is modeless, so this returns at once, and no payment is added to
    ''' m_oBusi here.
    ''' </summary>
    Private Sub AddTaldeToPayment()

        'for readers who are newly added to bellavo we want to open a new instance of credit card form when clicked on payment
        m_oCreditCardSwipe = New fCreditCardSwipe(m_fMainForm, m_oClientData)

        With m_oCreditCardSwipe
            .ClientLocationID = m_iClientLocationID
            .ClientID = m_iClientID
            .sAmountDue = Me.txtTaldeToAmount.Text

        End With
        m_oCreditCardSwipe.Show()

    End Sub
    Private Sub butTaldeToPayment_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butTaldeToPayment.Click
        Try
            AddTaldeToPayment()
        Catch ex As Exception
            m_oClientData.LogException(ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' This handler and the next two all rerun UpdateTotals and log any error instead of letting it
    ''' propagate.
    ''' </summary>
    Private Sub m_oMgr_AdjustmentUpdated(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_oBusi.AdjustmentUpdated
        Try
            UpdateTotals()
        Catch ex As Exception
            m_oClientData.LogException(ex, False)
        End Try
    End Sub
    Private Sub m_oMgr_PaymentUpdated(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_oBusi.PaymentUpdated
        Try
            UpdateTotals()
        Catch ex As Exception
            m_oClientData.LogException(ex, False)
        End Try
    End Sub
    Private Sub m_oMgr_TotalsUpdated(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_oBusi.TotalsUpdated
        Try
            UpdateTotals()
        Catch ex As Exception
            m_oClientData.LogException(ex, False)
        End Try
    End Sub

    Private Sub UpdateTotals()

        ' AUS and EU config modes use a day-first date format and all other modes use month-first;
        ' this is the same test that IsUsa makes.
        m_oInvoiceItems.DateFormat = "M/d/yyyy"
        If m_oClientData.m_oAppConfig.isConfigModeAUSProd() OrElse m_oClientData.m_oAppConfig.isConfigModeAUSTest() OrElse m_oClientData.m_oAppConfig.isConfigModeEUProd() OrElse m_oClientData.m_oAppConfig.isConfigModeEUTest() Then
            m_oInvoiceItems.DateFormat = "d/M/yyyy"
        End If

        ' The business object works on m_oInvoiceItems with the date format just chosen, and its
        ' returned text is shown in lblPaidThru.
        Me.lblPaidThru.Text = Me.m_oBusi.QSUpdateNextServiceDate(m_oInvoiceItems)

        'update totals section 
        Me.m_bAutoLoading = True
        Me.txtSubtotal.Text = cFormatter.RoundCurrency(Me.m_oBusi.TaxableAmt + Me.m_oBusi.NonTaxAmt).ToString("C")
        Me.txtTaxes.Text = cFormatter.RoundCurrency(Me.m_oBusi.TotalTax).ToString("C")
        Me.txtPreviousBalance.Text = cFormatter.RoundCurrency(Me.m_oBusi.PrevBal).ToString("C")
        Me.txtInvoiceTotal.Text = cFormatter.RoundCurrency(Me.m_oBusi.InvoiceAmt + Me.m_oBusi.PrevBal).ToString("C")
        Me.txtTotalAdjustments.Text = cFormatter.RoundCurrency(Me.m_oBusi.TotalAdjustment).ToString("C")
        Me.txtTotalPayments.Text = cFormatter.RoundCurrency(Me.m_oBusi.TotalPayment).ToString("C")
        ' The new balance is InvoiceAmt + PrevBal - TotalPayment + TotalAdjustment, so adjustments
        ' count with their own sign. For example, 100 + 20 - 50 + (-5) = 65, shown as $65.00.
        Me.txtNewAccountBalance.Text = cFormatter.RoundCurrency(Me.m_oBusi.InvoiceAmt + Me.m_oBusi.PrevBal - _
                                                                Me.m_oBusi.TotalPayment + Me.m_oBusi.TotalAdjustment).ToString("C")

        ' The same sum is stored unrounded in m_dAccountBalance, while the text box holds the
        ' rounded and formatted form.
        m_dAccountBalance = Me.m_oBusi.InvoiceAmt + Me.m_oBusi.PrevBal - Me.m_oBusi.TotalPayment + _
                                 Me.m_oBusi.TotalAdjustment

        'update next service
        If Not cNull.IsNullVal(Me.m_oBusi.NextServiceDate) Then
            ' When NextServiceDate is null, the date picker keeps whatever value it already had.
            Me.dtNextServiceDate.Value = Me.m_oBusi.NextServiceDate
        End If

        Me.m_bAutoLoading = False


        'Lion edits: display gbho summary info

        Dim primaryBusi As SELTEZA.cInvoice

        ' The grant summary applies only when the business object is a SELTEZA.cInvoice. The
        ' message joins three resource texts around the paid amount and the balance, and it is
        ' cleared when both values are zero.
        If TypeOf Me.m_oBusi Is SELTEZA.cInvoice Then
            primaryBusi = CType(Me.m_oBusi, SELTEZA.cInvoice)


            If primaryBusi.GrantBalance <> 0 Or primaryBusi.GrantTotalPaymentAmount <> 0 Then
                lblAlertText.Text = m_oClientData.LangResource.GetTextC(ResTextClient.TALVATIX1999) & primaryBusi.GrantTotalPaymentAmount.ToString("C") & _
                m_oClientData.LangResource.GetTextC(ResTextClient.TALVATIX2566) & primaryBusi.GrantBalance.ToString("C") & m_oClientData.LangResource.GetTextC(ResTextClient.TALVATIX2567)
            Else
                lblAlertText.Text = ""
            End If

            ' The payment grid is repainted only in this branch.
            dgvPayment.Refresh()

        End If

        'Show TaldeTo regardless of SLP so biller knows how much to charge
        If grpTaldeTo.Visible Then

            ' Prefills the amount from the formatted balance with "$" and commas removed; for
            ' example, "$1,234.50" becomes "1234.50". A balance of "$0.00" gives an empty box, and
            ' a negative balance shown in parentheses, such as "($12.50)", is blanked so that no
            ' credit is prefilled. The else branch applies the same rules to txtPaymentAmt.
            Me.txtTaldeToAmount.Text = If(Me.txtNewAccountBalance.Text = "$0.00", "", Me.txtNewAccountBalance.Text.Replace("$", ""))
            Me.txtTaldeToAmount.Text = Me.txtTaldeToAmount.Text.Replace(",", "")

            If Me.txtTaldeToAmount.Text.Contains("(") Then
                Me.txtTaldeToAmount.Text = ""
            End If

        Else
            Me.txtPaymentAmt.Text = If(Me.txtNewAccountBalance.Text = "$0.00", "", Me.txtNewAccountBalance.Text.Replace("$", ""))
            Me.txtPaymentAmt.Text = Me.txtPaymentAmt.Text.Replace(",", "")
            If Me.txtPaymentAmt.Text.Contains("(") Then
                Me.txtPaymentAmt.Text = ""
            End If
        End If


    End Sub
    ''' <summary>
    ''' For each detail row, finds the first service fee entry with the same ServiceFeeID. If that
    ''' entry is QuantityLinked and DaysPaid is above 0, the row's Qty is set to DaysPaid; for
    ''' example, DaysPaid 14 makes the quantity 14.
    ''' </summary>
    Private Sub RefreshGrid()
        For Each dgvrDetail As DataGridViewRow In Me.dgvDetail.Rows
            Dim oInvoiceDetail As PlusDataTransfer.cInvoiceDetail = CType(dgvrDetail.DataBoundItem, PlusDataTransfer.cInvoiceDetail)

            Dim oServiceFeeListLocationDR As PlusDataTransfer.cServiceFeeListLocationDR = m_colServiceFeeXref.FirstOrDefault(Function(sflr As PlusDataTransfer.cServiceFeeListLocationDR) sflr.ServiceFeeID = CType(oInvoiceDetail, PlusDataTransfer.cInvoiceDetailInt).ServiceFeeID)


            'If There is a quantity set on the ServiceFee (Pedicure, for example)
            If Not oServiceFeeListLocationDR Is Nothing Then

                If oServiceFeeListLocationDR.QuantityLinked Then
                    If Me.m_oBusi.DaysPaid > 0 Then
                        CType(oInvoiceDetail, PlusDataTransfer.cInvoiceDetailInt).Qty = Me.m_oBusi.DaysPaid
                    End If
                End If

            End If

        Next

        Me.dgvDetail.Refresh()
        ' The business totals are recomputed before the form's UpdateTotals, so the displayed
        ' figures reflect the changed quantities.
        m_oBusi.UpdateTotals()
        Me.UpdateTotals()
    End Sub

    Private Sub dgvDetail_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles dgvDetail.CellValidating
        Try

            ' In the quantity column, an empty value cancels validation so the cell keeps focus
            ' until a value is entered.
            If e.ColumnIndex = 1 Then ' 1 is qty column

                If e.FormattedValue Is "" Then

                    e.Cancel = True
                    MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.TALVATIX3595))

                End If

            End If


            If e.ColumnIndex = 2 Then ' 2 is unit cost column

                ' In the unit cost column, when zero defaults are not allowed, auto-populated rows
                ' need a price above 0 parsed as currency: "$0.00" is refused and "$5.00" is
                ' accepted. Because And is used, the parse runs for every row, so unparsable text
                ' reaches the Catch, which shows a message and cancels.
                Dim oInvoiceDetail As PlusDataTransfer.cInvoiceDetail = Me.dgvDetail.Rows(e.RowIndex).DataBoundItem

                If Not m_bAllowZeroQuantiesForDefaults Then


                    If oInvoiceDetail.AutoPopulated And Double.Parse(e.FormattedValue, Globalization.NumberStyles.Currency) <= 0 Then

                        e.Cancel = True
                        MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.TALVATIX1997))

                    Else
                        e.Cancel = False
                    End If

                End If

            End If

        Catch ex As Exception
            MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.TALVATIX1998))
            e.Cancel = True
        End Try

    End Sub

    Private Function IsUsa() As Boolean
        ' Returns True unless the config mode is one of the AUS or EU modes.
        IsUsa = True


        If m_oClientData.m_oAppConfig.isConfigModeAUSProd() OrElse m_oClientData.m_oAppConfig.isConfigModeAUSTest() OrElse m_oClientData.m_oAppConfig.isConfigModeEUProd() OrElse m_oClientData.m_oAppConfig.isConfigModeEUTest() Then
            IsUsa = False
        End If

    End Function

    Private Sub dgvDetail_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvDetail.CellValueChanged

        ' Any cell change in the detail grid reruns RefreshGrid, which resyncs linked quantities
        ' and the totals.
        RefreshGrid()

    End Sub

    Private Sub dgvDetail_RowValidated(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvDetail.RowValidated

        Try

            ' Every row is rescanned and the flag turns False at the first invalid one; EnableSave
            ' then combines it with the other two flags.
            m_bDetailValid = True

            For Each dgvrDetail As DataGridViewRow In Me.dgvDetail.Rows

                Dim oInvoiceDetail As PlusDataTransfer.cInvoiceDetail = CType(dgvrDetail.DataBoundItem, PlusDataTransfer.cInvoiceDetail)
                Dim oInvoiceDetailInt = CType(oInvoiceDetail, PlusDataTransfer.cInvoiceDetailInt)


                If Not oInvoiceDetailInt.IsValid Then
                    m_bDetailValid = False
                    Exit For
                End If

            Next

            Me.EnableSave()

            Me.dgvDetail.Refresh()

        Catch ex As Exception
            m_oClientData.LogException(ex, False)
        End Try
    End Sub

    Private Sub dgvAdjustment_RowValidated(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvAdjustment.RowValidated
        Try

            ' Works the same way as detail validation, but for the adjustment rows.
            m_bAdjustmentValid = True

            For Each dgvrObject As DataGridViewRow In Me.dgvAdjustment.Rows
                Dim oAdjustment As PlusDataTransfer.cAdjustment = CType(dgvrObject.DataBoundItem, PlusDataTransfer.cAdjustment)
                Dim oAdjustmentInt = CType(oAdjustment, PlusDataTransfer.cAdjustmentInt)
                If Not oAdjustmentInt.IsValid Then
                    m_bAdjustmentValid = False
                    Exit For
                End If
            Next

            Me.EnableSave()

            Me.dgvAdjustment.Refresh()

        Catch ex As Exception
            m_oClientData.LogException(ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' For a SELTEZA.cInvoice, entering any cell of a payment with the grant payment type makes
    ''' that cell and its whole row read-only.
    ''' </summary>
    Private Sub dgvPayment_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvPayment.CellEnter


        Dim oPayment As PlusDataTransfer.cPayment
        oPayment = CType(Me.dgvPayment.Rows(e.RowIndex).DataBoundItem, PlusDataTransfer.cPayment)

        Dim primaryBusi As SELTEZA.cInvoice

        If TypeOf Me.m_oBusi Is SELTEZA.cInvoice Then
            primaryBusi = CType(Me.m_oBusi, SELTEZA.cInvoice)
            If CType(oPayment, PlusDataTransfer.cPaymentInt).PaymentTypeID = primaryBusi.GrantPaymentTypeID Then
                Me.dgvPayment.CurrentCell.ReadOnly = True
                Me.dgvPayment.Rows(e.RowIndex).ReadOnly = True
            End If


        End If
    End Sub

    Private Sub dgvPayment_RowValidated(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvPayment.RowValidated
        Try

            ' The flag starts True and rows are scanned only for a SELTEZA.cInvoice; an invalid
            ' row is ignored when it has the grant payment type. For any other business type the
            ' flag stays True.
            m_bPaymentValid = True

            If TypeOf Me.m_oBusi Is SELTEZA.cInvoice Then

                Dim primaryBusi As SELTEZA.cInvoice

                primaryBusi = CType(Me.m_oBusi, SELTEZA.cInvoice)

                For Each dgvrObject As DataGridViewRow In Me.dgvPayment.Rows
                    Dim oPayment As PlusDataTransfer.cPayment = CType(dgvrObject.DataBoundItem, PlusDataTransfer.cPayment)

                    If Not CType(oPayment, PlusDataTransfer.cPaymentInt).IsValid AndAlso Not CType(oPayment, PlusDataTransfer.cPaymentInt).PaymentTypeID = primaryBusi.GrantPaymentTypeID Then
                        m_bPaymentValid = False
                        Exit For
                    End If

                Next

            End If

            Me.EnableSave()

            Me.dgvPayment.Refresh()

        Catch ex As Exception
            m_oClientData.LogException(ex, False)
        End Try
    End Sub

    Private Sub EnableSave()
        ' Save is enabled only when all three flags are True; each flag is set by the matching
        ' RowValidated handler.
        If m_bDetailValid AndAlso m_bAdjustmentValid AndAlso m_bPaymentValid Then
            Me.butSave.Enabled = True
        Else
            Me.butSave.Enabled = False
        End If
    End Sub

    Private Sub butSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butSave.Click
        Try
            'Warn about leaving payments, service entry, etc.
            If Me.CheckSaveWarnings() Then
                ' The button is disabled while SaveForm runs to block a second click. The Finally
                ' re-enables it even if SaveForm throws, and the outer Catch then logs that error.
                butSave.Enabled = False
                Try
                    'Save the form
                    SaveForm()
                Finally
                    butSave.Enabled = True
                End Try
            End If

        Catch ex As Exception
            m_oClientData.LogException(ex, False)
        End Try
    End Sub

End Class
