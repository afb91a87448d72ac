Imports PlusBusi
Imports PlusDataTransfer
Imports PlusCommon


Partial Public Class fInvoice
    Inherits System.Windows.Forms.Form




    Private Sub BindDropDowns()
        'Fee list
        If Not m_colFeeList Is Nothing Then
            With Me
                m_isLoading = True

                'add dropdown for service
                'this should only show schedulable fees

                'modified so admin-only fees are not in item dropdown
                Dim _colFeeListNoAdmin As List(Of cFeeListLocClientDR) = m_colFeeList.Where(Function(x) Not x.AdminOnly).ToList

                'split into a separate populate method, used elsewhere
                basGeneral.BindCombo(.cbFee, _colFeeListNoAdmin.ToListDupe, "Description", "FeeID", False)

                Dim _ListSchedulableFees As List(Of PlusDataTransfer.cFeeListLocClientDR) = m_colFeeList.Where(Function(x) x.Schedulable).ToList

                Dim _iCurService As Integer = m_iServiceID 'for use in LINQ query

                basGeneral.BindCombo(.cbService, _ListSchedulableFees.ToListDupe, "Description", "ServiceID", False)

                ' If no schedulable fee matches the current service, the combo keeps whatever
                ' selection binding gave it.
                Dim _defaultService As PlusDataTransfer.cFeeListLocClientDR = _ListSchedulableFees.FirstOrDefault(Function(x) x.ServiceID = _iCurService)
                If _defaultService IsNot Nothing Then
                    .cbService.SelectedItem = _defaultService
                End If

                ' These service types, or LockServiceType, keep the service combo disabled;
                ' nothing here re-enables it.
                If _iCurService = PlusDomain.ServiceID.Installation OrElse _iCurService = PlusDomain.ServiceID.ProcessDIEM_ActiveUserONLY OrElse _iCurService = PlusDomain.ServiceID.VehicleReset OrElse _iCurService = PlusDomain.ServiceID.LDVCreationOnly OrElse Me.LockServiceType Then 'locked
                    .cbService.Enabled = False
                End If

                m_isLoading = False
            End With
        End If

        SetNextServiceDateVisibility()

        'Paymenttype
        If Not m_colPaymentTypeList Is Nothing Then
            'list for controlling user and admin access
            'filter based on function codes
            'check function code null OR empty; should be null if blank
            Dim _ColPaymentTypeList = New List(Of cPaymentTypeListDR)
            For Each lPaymentTypeDR In m_colPaymentTypeList
                ' A payment type with a blank or whitespace function code is shown to everyone;
                ' otherwise the user needs that token.
                If String.IsNullOrWhiteSpace(lPaymentTypeDR.FunctionCode) OrElse m_oClientData.HasToken(lPaymentTypeDR.FunctionCode) Then
                    _ColPaymentTypeList.Add(lPaymentTypeDR)
                End If
            Next

            'split into a separate populate method, used elsewhere
            basGeneral.BindCombo(cbPaymentType, _ColPaymentTypeList.ToListDupe, "Description", "PaymentTypeID", False)

        End If

        'Adjustment types
        If Not m_colAdjustmentTypeList Is Nothing Then
            basGeneral.BindCombo(cbAdjustmentType, m_colAdjustmentTypeList.ToListDupe, "Description", "AdjustmentTypeID", False)
        End If

        'Missed Appointment Fee
        basGeneral.NewGridColumn("FeeID", "FeeID", m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.UpdateItems), False, False, "").Visible = False 'Hide for now
        BindMissedAppointmentFee()

        'Grids
        Dim _colClientVehicleSnapshot As cOfflineSnapshotDR = _
            m_oClientData.GetDataLocation(m_iClientLocationID, PlusDomain.JurisdictionID.None).GetSnapshotsForClient(m_iClientID).FirstOrDefault()

        'LocationDR null defaulted in GetSnapshotState function. Insure not null here as well.
        Dim _LocationDR As cLocationDR = m_oClientData.GetLocationDR(m_iClientLocationID)
        If _LocationDR Is Nothing Then
            _LocationDR = New cLocationDR
        End If

        With dgvDetail
            .AutoGenerateColumns = False
            .AutoSize = False 'had to resize anyway, so doesn't seem to slow down loading

            If m_oClientData.IsOnline Then

                'Updating the details items (inventory items) for paid and unpaid items
                'Start off by getting the list of unpaid and unbilled (unbillable too) items

                Dim _colUnInvoiceditems As New List(Of cInvoiceDetail)
                ' The web service returns JSON text; the text "null" deserializes to Nothing,
                ' which the checks below allow for.
                _colUnInvoiceditems = Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of cInvoiceDetail))(m_oClientData.LSWebService.CheckForUnInvoicedItems(m_oClientData.DataWebSession, _
                                                                                                                                                                      m_iClientID, _
                                                                                                                                                                      Me.ServiceID, _
                                                                                                                                                                      m_oClientData.GetJurisdictionID, _
                                                                                                                                                                      m_oClientData.LoginDR.WebUserID))

                'Mark the unpaid items as past due for late payment
                If _colUnInvoiceditems Is Nothing = False Then
                    For Each _oItem As cInvoiceDetail In _colUnInvoiceditems
                        ' Only these two exact descriptions get the past-due prefix; other
                        ' uninvoiced items keep their text.
                        If _oItem.Description = "Daily Monitoring FC100" OrElse _oItem.Description = "Daily Loss Protection Plan" Then

                            Dim _sDescr As String = "PAST DUE: charges on " & CDate(_oItem.UnInvoicedDate).Date & " " & _oItem.Description
                            ' The prefix "PAST DUE: charges on " is 21 characters, plus the date
                            ' text, a space and the description; anything past 70 characters is
                            ' cut off.
                            If _sDescr.Length > 70 Then
                                _oItem.Description = ("PAST DUE: charges on " & CDate(_oItem.UnInvoicedDate).Date & " " & _oItem.Description).Substring(0, 70)
                            Else
                                _oItem.Description = _sDescr
                            End If
                        End If

                    Next
                End If

                'Add the unpaid items to the invoice detail
                If _colUnInvoiceditems IsNot Nothing Then
                    .DataSource = m_oBusi.UpdateDetailsWithUnpaidUnInvoicedItems(_colUnInvoiceditems)
                End If

                Dim IsUnInvoiced As Boolean = False
                ' Without an active card, no two-hour check runs and IsUnInvoiced stays False.
                If bActiveCard = True Then
                    For Each invDetail In m_oBusi.DetailItems
                        If invDetail.Description = "Reset/Violation Reset" Then
                            ' checking if the customer has got Reset Return Fee in last 2 hrs. If not, set the flag to show the invoice screen message to Display Reset Return Fee Hiti-43
                            If m_oClientData.LSWebService.UnInvoicedChargeInLastTwoHours(m_oClientData.DataWebSession, m_iClientID, m_oClientData.GetJurisdictionID, m_oClientData.LoginDR.WebUserID) = False Then
                                IsUnInvoiced = True
                            End If
                        End If
                        ' checking if the customer has got Swap Replace Fee in last 2 hrs. If not, insert Vehicle Swap into
                        ' Uninvoiced table.
                        If invDetail.Description = "Vehicle Swap" Then
                            If (m_oClientData.LSWebService.UnInvoicedChargeInLastTwoHours(m_oClientData.DataWebSession, m_iClientID, m_oClientData.GetJurisdictionID, m_oClientData.LoginDR.WebUserID) = False) Then
                                ' This writes to the uninvoiced table while the form is loading,
                                ' before the user saves anything.
                                m_oClientData.LSWebService.InsertIntoUnInvoiced(m_oClientData.DataWebSession, m_iClientID, m_lVehicleID, invDetail.FeeID, True, m_oClientData.LoginDR.WebUserID, m_oClientData.GetJurisdictionID)
                            End If
                        End If
                    Next
                End If

                .DataSource = m_oBusi.UpdateDetailsForRecurringPaymentsOnline(bActiveCard, IsUnInvoiced, m_colFeeList, _LocationDR.DisallowServicePayments)

            Else
                ' Offline mode takes the card and billing days from the client's snapshot; a client
                ' kept only in the manifest has none, so no active card and no recurring billing days.
                If _colClientVehicleSnapshot Is Nothing Then _colClientVehicleSnapshot = New cOfflineSnapshotDR
                .DataSource = m_oBusi.UpdateDetailsForRecurringPayments(_colClientVehicleSnapshot.ClientHasActiveCard, m_oVehicleSnapshot.PaidToDT, _colClientVehicleSnapshot.RecurringBillingDays, _LocationDR.DisallowServicePayments)
            End If

            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = True
            .RowHeadersVisible = False

            .Columns.Add(basGeneral.NewGridColumn("Description", "Item", m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.Item), True, False, ""))
            .Columns.Add(basGeneral.NewGridColumn("Qty", "Qty", "Qty", False, False, "####"))
            ' The price column is read-only unless m_bAllowEditPrice is set. The format shows 2 to
            ' 4 decimals: 12.5 shows as $12.50 and 1.2345 as $1.2345.
            .Columns.Add(basGeneral.NewGridColumn("UnitPrice", "UnitPrice", m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.Price), Not m_bAllowEditPrice, False, "$###0.00##")) 'leading zeros on format ###0 for more precision
            .Columns.Add(basGeneral.NewGridColumn("LineTotal", "LineTotal", m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.LineTotal), True, False, "C"))
            'Can't find anyplace that uses this column, though in some reports it's called Taxed
            .Columns.Add(basGeneral.NewGridColumnCheckbox("Taxed", "Taxed", m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.Taxed), True, False))

            ' The detail grid gets a Remove button only with this permission; the adjustment and
            ' payment grids always get one.
            If m_bAllowRemoveInvoice Then .Columns.Add(basGeneral.NewGridColumnButton(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.Remove), m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.Remove)))

            .AutoResizeColumns(DataGridViewAutoSizeColumnsMode.DisplayedCells) 'added to try to improve form speed
        End With

        ' This runs after the detail binding, so totals include the past-due and recurring lines.
        m_oBusi.UpdateTotals()

        ' This needs the DataSource to be a list of cInvoiceDetail. It appends without clearing,
        ' so calling BindDropDowns twice repeats every description.
        For Each oDetail As cInvoiceDetail In dgvDetail.DataSource 'Jira-3668 CHNG0008764
            m_FeeList += oDetail.Description + vbCrLf
        Next

        'Not sure if this and the dgvAdjustment part below is the best place to set the visibility
        butShowAdjustment.Visible = m_bAllowViewAdjustment

        'Adjustments
        With dgvAdjustment
            ' The adjustment grid is bound even when hidden, so adjustments still reach m_oBusi.
            .Visible = m_bAllowViewAdjustment
            .AutoGenerateColumns = False
            .DataSource = m_oBusi.Adjustments
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = True
            .RowHeadersVisible = False
            .Columns.Add(basGeneral.NewGridColumn("Description", "Type", m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.Item), False, False, ""))
            .Columns.Add(basGeneral.NewGridColumn("Amt", "Amt", m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.Amount), False, False, "C"))
            .Columns.Add(basGeneral.NewGridColumn("Note", "Note", m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.Note), False, False, ""))
            .Columns.Add(basGeneral.NewGridColumnButton(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.Remove), m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.Remove)))
            .AutoResizeColumns(DataGridViewAutoSizeColumnsMode.DisplayedCells) 'added to try to improve form speed
        End With

        'Payments
        With dgvPayment
            .AutoGenerateColumns = False
            .AutoSize = False 'had to resize anyway, so doesn't seem to slow down loading
            .DataSource = m_oBusi.Payments
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = True
            .RowHeadersVisible = False
            .Columns.Add(basGeneral.NewGridColumn("Description", "Type", m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.Item), False, False, ""))
            .Columns.Add(basGeneral.NewGridColumn("Amt", "Amt", m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.Amount), False, False, "C"))
            .Columns.Add(basGeneral.NewGridColumn("RefNo", "RefNo", m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.Reference), False, False, ""))
            .Columns.Add(basGeneral.NewGridColumnButton(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.Remove), m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.Remove)))
            .AutoResizeColumns(DataGridViewAutoSizeColumnsMode.DisplayedCells) 'added to try to improve form speed
        End With

        'Select taldeto instead of credit card in case there's a conflict with their payment gateways
        If m_bAllowTaldeToPayment Then
            Dim _index As Int32 = cbPaymentType.FindStringExact("TaldeTo Credit Card") 'This should be a language string once TaldeTo CC is available outside of base
            ' FindStringExact returns -1 when nothing matches; the selection changes only for
            ' positions above 0.
            If _index > 0 Then
                cbPaymentType.SelectedIndex = _index
            End If
        End If

    End Sub

End Class
