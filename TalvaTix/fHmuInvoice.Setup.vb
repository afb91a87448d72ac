Imports System.IO
Imports System.Runtime.InteropServices.Marshal
Imports System.Threading
Imports System.Web
Imports System.Web.Script.Serialization
Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.Win32
Imports Newtonsoft.Json
Imports PlusBusi
Imports PlusBusiCommon
Imports PlusCommon
Imports PlusDataTransfer
Imports PlusClientData
Imports PlusDeviceHandler
Imports PlusDomain
Imports PlusLocalRepositoryAPI
Imports PlusResource

Partial Public Class fHmuInvoice
    Inherits System.Windows.Forms.Form

#Region "Fields\Properties"

    Public Property ServiceID() As ServiceID
        Get
            Return m_iServiceID
        End Get
        Set(ByVal value As ServiceID)
            m_iServiceID = value
        End Set
    End Property

#End Region


    Private Sub SetupInvoice()
#Region "Invoice Setup"
        'Get a list of available fees for service.
        Try
            'Get Monitoring Interval from GAP.  If we can not resolve an interval then we will use a default of 30.
            If m_oClientData.IsOnline() Then
                ' This only runs online. A client interval of 0 or less falls back to the
                ' location's default monitoring days.
                m_MonitoringIntvl = m_oClientData.LSWebService.QS_GetlientMonitoringIntvl(m_oClientData.DataWebSession, m_iClientID, m_oClientData.GetJurisdictionID)
                If m_MonitoringIntvl <= 0 Then
                    m_MonitoringIntvl = m_oClientData.LSWebService.GetPAMLocationDefaultMonitoringDays(m_oClientData.DataWebSession, m_oClientData.GetLocationIDCur, m_oClientData.GetJurisdictionID, m_oClientData.LoginDR.WebUserID)
                End If
                m_iLocationMonitoringIntvl = m_oClientData.LSWebService.GetLocationMonitorInterval(m_oClientData.GetJurisdictionID(), m_oClientData.GetLocationIDCur(), m_oClientData.LoginDR.WebUserID)

            End If

            Utils.Retry(Function(attemptsLeft)
                            Dim FeeList As List(Of cFeeListLocClientDR) = Nothing
                            ' The list is narrowed to the fee group of the service items.
                            ' Returning False tells Retry that the attempt produced no list.
                            Dim feeListTemp = m_oClientData.LSWebService.GetFeeList(m_oClientData.DataWebSession, m_oClientData.GetJurisdictionID, m_oClientData.GetLocationIDCur).Where(Function(x) x.FeeGroupID = m_oServiceItems.FeeGroupID).ToList
                            If feeListTemp IsNot Nothing Then FeeList = feeListTemp
                            If FeeList Is Nothing Then Return False
                            m_colFeeList = FeeList
                            Return True
                        End Function, 3, 0)
            Utils.Retry(Function(attemptsLeft)
                            Dim PaymentTypeList As List(Of cPaymentTypeListDR) = Nothing
                            Dim PaymentTypeListTemp = m_oClientData.LSWebService.GetPaymentTypeList(m_oClientData.GetJurisdictionID)
                            If PaymentTypeListTemp IsNot Nothing Then PaymentTypeList = PaymentTypeListTemp
                            If PaymentTypeList Is Nothing Then Return False
                            m_colPaymentTypeList = PaymentTypeList
                            Return True
                        End Function, 3, 0)
            ' When TaldeTo payment is allowed, every type in PaymentTypesCreditCard is removed.
            ' Otherwise only the entry whose description exactly matches "TaldeTo Credit Card" is
            ' removed.
            If m_bAllowTaldeToPayment Then
                Dim localList = New List(Of cPaymentTypeListDR)
                For Each pa In m_colPaymentTypeList
                    If Not PlusData.PaymentTypesCreditCard.Contains(pa.PaymentTypeID) Then localList.Add(pa)
                Next
                m_colPaymentTypeList = localList
            Else
                Dim localList = New List(Of cPaymentTypeListDR)
                For Each pa In m_colPaymentTypeList
                    If pa.Description <> "TaldeTo Credit Card" Then localList.Add(pa)
                Next
                m_colPaymentTypeList = localList
            End If
            m_colAdjustmentTypeList = m_oClientData.LSWebService.GetAdjustmentTypes(m_oClientData.GetJurisdictionID)
            ' Only cross-reference rows for the current ServiceID are kept.
            m_colServiceFeeXref = m_oClientData.LSWebService.GetServiceFeeList(m_oClientData.DataWebSession, m_oClientData.GetJurisdictionID, m_oClientData.GetLocationIDCur).Where(Function(x) x.ServiceID = ServiceID).ToList
        Catch ex As Web.Services.Protocols.SoapException
            ' The message is shown before rethrowing, so the caller still sees the failure. Other
            ' exception types propagate without a message.
            MsgBox(ex.Message, MsgBoxStyle.Critical, m_oClientData.LangResource.GetTextC(ResTextClient.MMU_RetryDownloadForm))
            Throw ex
        End Try

        'Hack fix for init only.
        If m_colServiceFeeXref.Count = 0 Then
            ' With no cross-reference rows, the service is mapped to itself so the defaults loop
            ' still looks up a fee for ServiceID.
            m_colServiceFeeXref.Add(New cServiceFeeListLocationDR(ServiceID, ServiceID, False))
        End If

        'Setup the new invoice object.
        m_oBusi = cPlusBusiBase.Create(Of cInvoice)(m_oClientData.GetJurInfo, Nothing)
        m_oBusi.InvoiceDate = m_dDefaultDate
        m_oBusi.ClientID = m_oServiceItems.ClientID
        m_oBusi.VehicleID = 0
        m_oBusi.TaxRates = m_oClientData.LSWebService.GetInvoiceTaxRates(m_oClientData.GetLocationIDCur, m_oClientData.GetJurisdictionID)
        ' The account balance is negated, so a balance of 25.00 becomes a PrevBal of -25.00.
        m_oBusi.PrevBal = m_oServiceItems.ClientAccountBalance * -1
        m_oBusi.MonitorDiscount = False
        m_oBusi.ProtPlan = False
        ' The next monitor date uses the 30-day constant, not the intervals fetched above.
        m_oBusi.NextMonitorDate = DateTime.Now.AddDays(m_DefaultMonIntvl)
        m_oBusi.ProgramTypeID = 0
        m_oBusi.Indigent = False
        'GF_6219: Set the Invoice.BeginPaidToDT
        If Not m_oServiceItems.MMU_PaidToDate.HasValue Then
            m_oBusi.BeginPaidToDT = DateTime.Now
        Else
            m_oBusi.BeginPaidToDT = m_oServiceItems.MMU_PaidToDate
        End If

        m_oBusi.Indian = False
        m_oBusi.LocationID = m_oServiceItems.LocationID


        'The PaidToDate param is Required.
        m_oBusi.PaidToDT = DateTime.Now
        m_oBusi.SerialNumber = 0
        m_oBusi.ChargeBackDays = False

        'Get Future Appointments
        Dim wsReturn = ""
        WSUtils.WSRetry(Sub() wsReturn = m_oClientData.LSWebService.GetNextAppointment(m_oClientData.DataWebSession, m_oClientData.GetLocationIDCur, [cDate].DateToString(DateTime.Now.AddSeconds(1)), m_iClientID), 3, 3000)

        Dim oNextApptColl = cObject.FromSerialList(Of cAppointmentListDR)(wsReturn)

        Dim colFutureAppointments As New List(Of PlusBusi.cAppointment)()
        For Each oApptDR As cAppointmentListDR In oNextApptColl
            ' DateTime.Now is read again for each row. The appointment being invoiced is excluded,
            ' so it can never be chosen as the next one.
            If oApptDR.BeginDT >= DateTime.Now.AddSeconds(1) AndAlso oApptDR.AppointmentID <> m_iAppointmentID Then
                ' GF_6444:SO-BL STATUS:EQUIFAX:Next appointment is not copied from the previous appointment during the missed appointment scenarios.
                ' So, instead of copying these values, instantiated the cAppointment object, and added it into the future appointments collection.

                ' GF_15919- In the MF-3 Missed Appointment scenario, after clicking add new appointment link, the next appointment screen was not retaining the previously saved date.
                ' Instead of instantiating the local appointment object using cAppointmentListDR, calling the Create() to instantiate the generic appointment officially. The appointment class has been replaced in the baseInt.
                m_oNextAppointment = cPlusBusiBase.Create(Of PlusBusi.cAppointment)(m_oClientData.GetJurInfo, Nothing)

                m_oNextAppointment.AppointmentID = oApptDR.AppointmentID
                m_oNextAppointment.BayID = oApptDR.BayID
                m_oNextAppointment.BeginDT = oApptDR.BeginDT
                m_oNextAppointment.LocationID = m_oClientData.GetLocationIDCur
                m_oNextAppointment.NewVehicleID = oApptDR.NewVehicleID
                m_oNextAppointment.Note = oApptDR.Note
                m_oNextAppointment.ServiceID = oApptDR.ServiceID
                m_oNextAppointment.ClientID = m_oServiceItems.ClientID
                colFutureAppointments.Add(m_oNextAppointment)
            End If
        Next

        ' The earliest future appointment wins. With none, this is Nothing and NextAppointmentDT
        ' is left unset.
        m_oNextAppointment = colFutureAppointments.OrderBy(Function(oFutureAppt) oFutureAppt.BeginDT).FirstOrDefault()

        If m_oNextAppointment IsNot Nothing Then
            m_oBusi.NextAppointmentDT = m_oNextAppointment.BeginDT
        End If
        ' setup the screen grid with the invoice detail defaults. 
        m_oBusi.PopulateDetail(GetInvoiceDetailDefaults(m_DefaultMonIntvl, False), Nothing)

#End Region
    End Sub


    ''' <summary>
    ''' Builds the auto-populated invoice lines from m_colServiceFeeXref. It also appends to that
    ''' field, so every call can add more cross-reference rows.
    ''' </summary>
    Private Function GetInvoiceDetailDefaults(ByVal iDaysToAdd As Integer, ByVal bEarlyService As Boolean) As List(Of cInvoiceDetailDR)
#Region "Get Detail Defaults"
        If bEarlyService AndAlso cInvoice.IsMonitorService(ServiceID) Then
            m_colServiceFeeXref.Add(New cServiceFeeListLocationDR(ServiceID, ServiceID.MonitorNoActivationFee, False))
        End If
        ' add the activation fee
        Dim colDefaults = New List(Of cInvoiceDetailDR)
        ' A missed-appointment row is added only when m_dtMissedAppointment is not the null date.
        If Not cNull.IsNullVal(m_dtMissedAppointment) Then m_colServiceFeeXref.Add(New cServiceFeeListLocationDR(ServiceID.MissedAppt, ServiceID.MissedAppt, False))


        For Each oFee As cServiceFeeListLocationDR In m_colServiceFeeXref
            Dim fee As cFeeListLocClientDR = m_colFeeList.FirstOrDefault(Function(p) p.ServiceID = oFee.ServiceID2)
            If Not fee Is Nothing Then
                ' -1 means keep each fee's own quantity for daily monitor fees. Any other value of
                ' 0 or below drops those fees from the defaults. A positive value becomes their
                ' quantity, so 30 days gives a line with Qty 30 at the fee's unit price.
                If iDaysToAdd <> -1 AndAlso cInvoice.IsMonitorDailyService(fee.ServiceID) Then
                    ' Slim Part change , adding the monitors from addmonitor for e.g if this sms instruct use add monitor from FO for multiple days.
                    'TFS# 3788 Changes here to check 
                    If iDaysToAdd <= 0 Then Continue For
                    ' This writes into the cached fee in m_colFeeList. Any later line built from
                    ' that fee, including one from butAddService, starts with this quantity.
                    fee.Qty = iDaysToAdd
                End If
                ' This check keeps one line per FeeID. It absorbs duplicate cross-reference rows,
                ' such as a missed-appointment row added on each call, and the first match wins.
                If Not colDefaults.Any(Function(farg) farg.FeeID = fee.FeeID) Then
                    Dim invDetail As New cInvoiceDetailDR
                    invDetail.InvoiceDetailID = -1
                    invDetail.InvoiceID = -1
                    invDetail.FeeID = fee.FeeID
                    invDetail.ServiceID = fee.ServiceID
                    invDetail.Description = fee.Description
                    invDetail.Qty = fee.Qty
                    invDetail.UnitPrice = fee.Price
                    invDetail.BasePrice = fee.Price
                    invDetail.Taxed = fee.Taxable
                    invDetail.Cost = fee.Cost
                    invDetail.FeeServiceID = fee.ServiceID
                    invDetail.AutoPopulated = True
                    invDetail.AllowZeroQuantity = m_bAllowZeroQuantitites
                    colDefaults.Add(invDetail)
                End If
            End If
        Next

        ' Add the loss protection fee if the flag is enabled and there is one or more day.
        ' unless the serviceId is equal to 302, 292 or 317
        If m_oServiceItems.MMU_LossProtection And iDaysToAdd > 0 And ServiceID <> ServiceID.AddMonitorVaLP And ServiceID <> ServiceID.InstVssLps And ServiceID <> ServiceID.addMonitorIsLps Then
            ' This is declared As Object, so the member reads below are resolved at run time.
            Dim oFee As Object = m_colFeeList.FirstOrDefault(Function(x) x.ServiceID = ServiceID.MonitorLP)
            If oFee IsNot Nothing Then
                Dim invDetail As New cInvoiceDetailDR
                invDetail.InvoiceDetailID = -1
                invDetail.InvoiceID = -1
                invDetail.FeeID = oFee.FeeID
                invDetail.ServiceID = oFee.ServiceID
                invDetail.Description = oFee.Description
                invDetail.Qty = oFee.Qty
                invDetail.UnitPrice = oFee.Price
                invDetail.BasePrice = oFee.Price
                invDetail.Taxed = oFee.Taxable
                invDetail.Cost = oFee.Cost
                invDetail.FeeServiceID = oFee.ServiceID
                invDetail.AutoPopulated = True
                invDetail.AllowZeroQuantity = m_bAllowZeroQuantitites
                colDefaults.Add(invDetail)
            End If
        End If

        Return colDefaults
#End Region
    End Function

#Region "Screen Load and Buttons"


#End Region

#Region "Button Actions"

    Private Sub dgvDetail_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvDetail.CellContentClick
#Region "Invoice Detail"
        Try
            'This is to handle the removal of records from the DataGridView
            If dgvDetail.Columns(e.ColumnIndex).Name = "Remove" AndAlso e.RowIndex >= 0 Then
                'Disabling these even handlers so they don't go off while the user clicks remove.
                RemoveHandler dgvDetail.RowValidated, AddressOf dgvDetail_RowValidated

                CType(dgvDetail.DataSource, System.Collections.IList).RemoveAt(e.RowIndex)

                AddHandler dgvDetail.RowValidated, AddressOf dgvDetail_RowValidated
                ' This recalculates the invoice totals after a line is removed.
                RefreshGrid()
            End If

        Catch ex As Exception
            m_oClientData.LogException(ex, False)
        End Try

#End Region
    End Sub


    Private Sub dgvAdjustment_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvAdjustment.CellContentClick
        Try
            'This is to handle the removal of records from the DataGridView
            If dgvAdjustment.Columns(e.ColumnIndex).Name = "Remove" AndAlso e.RowIndex >= 0 Then
                'Disabling these even handlers so they don't go off while the user clicks remove.
                RemoveHandler dgvAdjustment.RowValidated, AddressOf dgvAdjustment_RowValidated

                CType(dgvAdjustment.DataSource, System.Collections.IList).RemoveAt(e.RowIndex)

                AddHandler dgvAdjustment.RowValidated, AddressOf dgvAdjustment_RowValidated

            End If

        Catch ex As Exception
            m_oClientData.LogException(ex, False)
        End Try
    End Sub

    Private Sub dgvPayment_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvPayment.CellContentClick
        Try
            'This is to handle the removal of records from the DataGridView
            If dgvPayment.Columns(e.ColumnIndex).Name = "Remove" AndAlso e.RowIndex >= 0 Then
                ' DirectCast throws if the bound item is not a cPayment. That is caught and logged
                ' below, and no row is removed.
                Dim payment = DirectCast(dgvPayment.Rows(e.RowIndex).DataBoundItem, cPayment)
                'Check to see if current payment is a Grant Payment or an Additional Payment.
                If TypeOf m_oBusi Is SELTEZA.cInvoice Then
                    Dim oInvoiceMN = DirectCast(m_oBusi, SELTEZA.cInvoice)
                    RaiseEvent DebugPrint($"Removing payment: RefNo={payment.RefNo}, Description={payment.Description}, Amt={payment.Amt}")
                    If payment.PaymentTypeID = oInvoiceMN.GrantPaymentTypeID OrElse AdditionalPayments.Contains(payment) Then
                        MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.MMU_GrantPaymentCanNotBeRemoved))
                        Return
                    End If
                End If

                'Disabling these even handlers so they don't go off while the user clicks remove.
                RemoveHandler dgvPayment.RowValidated, AddressOf dgvPayment_RowValidated

                ' For a TaldeTo card payment, a click on the column named with the masked-reference text
                ' shows a message and keeps the row.
                If payment.PaymentTypeID = PlusDomain.PaymentTypeID.TaldeTo_CreditCardPayment AndAlso dgvPayment.Columns(e.ColumnIndex).Name = m_oClientData.LangResource.GetTextC(ResTextClient.MMU_PaymentMaskedRef) Then
                    MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.MMU_CheckRequiresEntry))
                Else
                    CType(dgvPayment.DataSource, System.Collections.IList).RemoveAt(e.RowIndex)
                End If

                AddHandler dgvPayment.RowValidated, AddressOf dgvPayment_RowValidated
            End If

        Catch ex As Exception
            m_oClientData.LogException(ex, False)
        End Try
    End Sub

    Private Sub butAddService_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butAddService.Click
        Try

            ' SelectedItem is late bound. If nothing is selected this throws, and the exception is
            ' only logged.
            Dim iFeeID As Integer = cbFee.SelectedItem.FeeID
            ' One line is kept per fee. Adding an existing fee raises its quantity by 1 instead of
            ' adding a second line.
            Dim invDetail = m_oBusi.DetailItems.FirstOrDefault(Function(p) p.FeeID = iFeeID)
            If invDetail Is Nothing Then
                Dim feeDR = m_colFeeList.FirstOrDefault(Function(p) p.FeeID = CInt(cbFee.SelectedItem.FeeID))

                ' A new line takes its quantity from the cached fee. That value may already have
                ' been set by GetInvoiceDetailDefaults.
                Dim oInvoiceDetailDR As cInvoiceDetail = New cInvoiceDetail With {
                            .InvoiceDetailID = -1,
                            .FeeID = feeDR.FeeID,
                            .ServiceID = feeDR.ServiceID,
                            .Qty = feeDR.Qty,
                            .Description = feeDR.Description,
                            .BasePrice = feeDR.Price,
                            .UnitPrice = feeDR.Price,
                            .Taxed = feeDR.Taxable,
                            .AutoPopulated = True,
                            .AllowZeroQuantity = m_bAllowZeroQuantitites
                        }
                m_oBusi.DetailItems.Add(oInvoiceDetailDR)
                invDetail = oInvoiceDetailDR
            Else
                'the fee already exists on the invoice so just incremnt the quantity.
                invDetail.Qty += 1
            End If
            dgvDetail.Refresh()
            'calc invoice headers and amount,don't bind.
            RefreshGrid()
        Catch ex As Exception
            m_oClientData.LogException(ex, False)
        End Try
    End Sub

    Private Sub butAddAdjustment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butAddAdjustment.Click
        lblAdjustmentError.Text = ""
        Try
            Dim oAdjustment As New cAdjustment
            With oAdjustment
                .AdjustmentID = -1
                ' Text that is not numeric becomes an amount of 0 instead of an error.
                If IsNumeric(txtAdjustmentAmt.Text) Then
                    .Amt = CDec(txtAdjustmentAmt.Text)
                Else
                    .Amt = 0D
                End If

                .Note = txtAdjustmentNote.Text
                .Description = cbAdjustmentType.SelectedItem.Description
                .AdjustmentTypeID = cbAdjustmentType.SelectedItem.AdjustmentTypeID
                .Factor = cbAdjustmentType.SelectedItem.Factor
            End With

            ' The inner Try swallows a failed conversion of the amount text. Non-numeric text
            ' therefore skips this check and is added with amount 0.
            Try
                ' charging the card we need to make sure that it is a credit and not a debit
                If cbAdjustmentType.SelectedValue = 5 AndAlso CDbl(txtAdjustmentAmt.Text) < 0 Then
                    lblAdjustmentError.Text = m_oClientData.LangResource.GetTextC(ResTextClient.MMU_AdjustmentError)
                    Exit Sub
                End If
            Catch ex As Exception

            End Try

            m_oBusi.Adjustments.Add(oAdjustment)
            dgvAdjustment.Refresh()
            dgvAdjustment.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.DisplayedCells)


            ' The inputs are reset only after a successful add. SelectedIndex 0 assumes the combo
            ' has at least one item.
            txtAdjustmentAmt.Text = ""
            cbAdjustmentType.SelectedIndex = 0
            txtAdjustmentNote.Text = ""

        Catch ex As Exception
            m_oClientData.LogException(ex, False)
        End Try
    End Sub


#End Region

End Class
