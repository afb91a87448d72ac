' Finds the incomplete invoices for a vehicle, lets the user pick one, and later records that
' invoice's service as complete. GetInvoiceIncompleteList merges invoices from the local manifest
' with those from the web service. SelectExistingInvoice shows that list, checks the device serial
' and loads the chosen invoice into m_oInvServiceItem. OnInvoiceComplete then either runs
' SendServiceComplete, which calls MarkServiceComplete, syncs the manifest and prints, or
' refreshes the service buttons. m_oInvServiceItem is the shared state, so SelectExistingInvoice
' must run before the completion methods read its IDs. Several web call failures switch the client
' offline instead of stopping the flow.
Imports System.Collections.ObjectModel
Imports System.Drawing.Printing
Imports MelmeVan
Imports BRIDEVEL_DeviceCommon
Imports BELVIZA
Imports SELTEZA
Imports PlusBusi
Imports PlusBusiCommon
Imports PlusClientHelper
Imports PlusCommon
Imports PlusDataTransfer
Imports PlusDeviceHandler
Imports PlusDomain
Imports PlusResource
Imports SerDeviceComm
Imports SharedBusi
Imports SharedBusiCommon

Partial Public Class fServiceR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True only when the user picks an invoice that passes the serial check. As side
    ''' effects it replaces m_oInvServiceItem and may set m_iNewVehicleID. It returns False on an
    ''' empty recent list, on no selection, when offline with a serial mismatch, or when the invoice
    ''' has no snapshot ID.
    ''' </summary>
    Private Function SelectExistingInvoice(ByVal iVehicleID As Long) As Boolean
        ' Purpose: Retrieve invoice information whose invoice has NOT been completed
        Dim lstInvoices As List(Of cInvoice_ListIncompleteDR) = Me.GetInvoiceIncompleteList(iVehicleID)
        ' Keeps only invoices dated strictly later than 61 days before now. An invoice 60 days old
        ' is kept; one 62 days old is dropped.
        Dim lstInvoicesByDate As List(Of cInvoice_ListIncompleteDR) = lstInvoices.Where(Function(x) Date.Compare(x.InvoiceDate, Date.Now.AddDays(-61)) > 0).ToList
        If lstInvoicesByDate.Count <= 0 Then Return False

        Dim flstInvoice As New fIncompleteInvoices(m_fMainForm, m_oClientData)
        flstInvoice.IncompletInvoices = lstInvoicesByDate
        flstInvoice.ShowDialog(Me)
        ' A SelectedInvoice of zero is how the dialog reports that nothing was chosen.
        If flstInvoice.SelectedInvoice = 0 Then Return False

        ' The suffix is added to the handset serial sent to the server below. The first matching
        ' branch wins, and when none matches the suffix stays empty, so the serial is sent
        ' unchanged.
        Dim sRemark = ""
        If m_oClientData.LoginDR.BrandId = BrandID.Lion AndAlso TypeOf m_oInterlock Is FC250 Then
            sRemark = " / L250 Sample Head"
        ElseIf m_oClientData.LoginDR.BrandId = BrandID.AMS AndAlso TypeOf m_oInterlock Is FC250 Then
            sRemark = " / AMS2500"
        ElseIf m_oClientData.LoginDR.BrandId = BrandID.QT2 AndAlso TypeOf m_oInterlock Is FC250 Then
            sRemark = " / QT2"
        ElseIf TypeOf m_oInterlock Is FC100 Then
            sRemark = " / FC100"
        ElseIf TypeOf m_oInterlock Is FC200 Then
            sRemark = " / FC200"
        End If

        ' Local and server entries are merged with no repeated invoice, so the first match on the
        ' InvoiceID that fIncompleteInvoices gives is the only one.
        Dim oInvoice = lstInvoicesByDate.FirstOrDefault(Function(i) i.InvoiceID = flstInvoice.SelectedInvoice)
        If oInvoice Is Nothing Then Return False

        'Check if device serial on snapshot differs from invoice serial, if online update it.

        If oInvoice.SerialNumber <> m_sSerialNumber AndAlso Not oInvoice.SerialNumber.Contains(m_sSerialNumber) Then
            MsgBox(String.Format(m_oClientData.LangResource.GetTextC(ResTextClient.NEW_SERIAL_WARN) + " ({0}).", oInvoice.SerialNumber), MsgBoxStyle.YesNo)
            If (m_oClientData.IsOnline = True) Then
                ' Entries built from the local manifest in GetInvoiceIncompleteList never set
                ' InvoiceSnaphotID; only server entries copy it. A serial change on an invoice
                ' without a snapshot ID ends here.
                If (oInvoice.InvoiceSnaphotID = 0) Or (oInvoice.InvoiceSnaphotID = 0) Then
                    MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.UNREGISTERED_ERROR))
                    Return False
                Else

                    Dim iClientSnapshotID As Integer = oInvoice.InvoiceSnaphotID
                    m_oClientData.LSWebService.IID_UpdateInvoiceSnapshotSerial(m_oClientData.DataWebSession, m_oInterlock.HandsetSerialNumber + sRemark, iClientSnapshotID, ClientLocationID, m_oClientData.GetJurisdictionID, oInvoice.InvoiceID)
                End If

            Else
                ' When offline the server serial cannot be updated, so the selection is refused.
                MsgBox(String.Format(m_oClientData.LangResource.GetTextC(ResTextClient.OFFLINE_SERIAL_WARN)))
                Return False
            End If
        End If

        ' A new object is built each time, so nothing from an earlier selection carries over.
        ' MarkServiceComplete and SendServiceComplete read InvoiceID, InvoiceNumber, AppointmentID
        ' and ServiceID from it.
        m_oInvServiceItem = New cInvoiceServiceInfoDR
        With m_oInvServiceItem
            .InvoiceID = oInvoice.InvoiceID
            .AppointmentID = oInvoice.AppointmentID
            .ClientID = m_iClientID
            .VehicleID = m_iVehicleID
            .ServiceID = oInvoice.ServiceID
            .PaidToDate = oInvoice.PaidToDt
            .NextMonitorDate = oInvoice.NextMonitorDate
            .InvoiceNumber = oInvoice.InvoiceNumber
            .Odometer = oInvoice.Odometer
            If m_oClientData.IsOnline Then
                ' Fee lines are loaded only when online. FeeTotal below comes from the list
                ' entry's amount rather than from summing these lines.
                .FeeList = m_oClientData.LSWebService.LoadInvoiceDetails(m_oClientData.DataWebSession, m_oClientData.GetJurisdictionID, oInvoice.InvoiceID)
            End If

            .FeeTotal = oInvoice.InvoiceAmt
        End With

        ' For service ID 28, m_iNewVehicleID is taken from the matching appointment. Local
        ' manifest appointments are searched first, in TransactionDT order. The loop does not stop
        ' at a match, so the last matching appointment wins.
        If oInvoice.ServiceID = 28 Then
            Dim oAppointment As PlusBusi.cAppointment = Nothing
            Dim bFoundAppointment As Boolean = False
            Dim oManifestItems As List(Of cManifestItemDR) = CType(m_oClientData.GetManifestWork(), cManifestDir).LoadManifestIndex(False)

            Dim lstManifestItemDRs As List(Of cManifestItemDR)
            lstManifestItemDRs = (From x As cManifestItemDR In oManifestItems Where x.TransactionType = ManifestItemType.APPOINTMENT
                                  Order By x.TransactionDT).ToList

            For Each oItemDR As cManifestItemDR In lstManifestItemDRs
                oAppointment = CType(m_oClientData.GetManifestWork(), cManifestDir).LoadTransactionObject(Of PlusBusi.cAppointment)(oItemDR)
                If oAppointment IsNot Nothing Then
                    If oAppointment.AppointmentID = m_oInvServiceItem.AppointmentID Then
                        m_iNewVehicleID = oAppointment.NewVehicleID
                        bFoundAppointment = True
                    End If
                End If
            Next

            ' The server is asked only when no local appointment matched.
            If bFoundAppointment = False Then
                If (m_oClientData.IsOnline = True) Then
                    Try
                        ' If the matching server appointment has a NewVehicleID of -1, the code
                        ' falls back to the first appointment whose DeviceSerialCur equals the
                        ' login device serial. On any failure the client goes offline and
                        ' m_iNewVehicleID keeps its earlier value.
                        Dim coDetails = cObject.FromSerialList(Of cAppointmentListDR)(m_oClientData.LSWebService.IID_GetAppointmentList(m_oClientData.DataWebSession, iVehicleID, m_oClientData.GetJurisdictionID))
                        Dim oAppointmentData As cAppointmentListDR = coDetails.FirstOrDefault(Function(appt) appt.AppointmentID = m_oInvServiceItem.AppointmentID)
                        If (oAppointmentData IsNot Nothing) Then
                            If oAppointmentData.NewVehicleID <> -1 Then
                                m_iNewVehicleID = oAppointmentData.NewVehicleID
                            Else
                                Dim oAppointmentDataID = coDetails.FirstOrDefault(Function(appt) appt.DeviceSerialCur = m_oClientData.LoginDR.DeviceSerialNumber)

                                If oAppointmentDataID IsNot Nothing Then
                                    m_iNewVehicleID = oAppointmentDataID.NewVehicleID
                                End If

                            End If

                        End If
                    Catch
                        m_oClientData.SetOnlineStateOff()
                    End Try
                End If
            End If
        End If

        Return True
    End Function
    ''' <summary>
    ''' Builds the list shown by SelectExistingInvoice. Local entries come first, then server
    ''' entries whose InvoiceNumber is not already present, so when both sources hold an invoice the
    ''' local copy wins. The result is never Nothing and is empty when neither source has a match.
    ''' </summary>
    Private Function GetInvoiceIncompleteList(ByVal iVehicleID As Long) As List(Of cInvoice_ListIncompleteDR)
        Dim iInvoiceID As Integer = 1
        Dim oListIncomplete As New List(Of cInvoice_ListIncompleteDR)
        ' Determine if there are incomplete invoices for this vehicle.
        Dim oManifestItems As List(Of cManifestItemDR) = CType(m_oClientData.GetManifestWork(), cManifestDir).LoadManifestIndex(False)

        ' Collect the invoices.
        Dim lstManifestItemDRs As List(Of cManifestItemDR)
        lstManifestItemDRs = (From x As cManifestItemDR In oManifestItems Where x.TransactionType = ManifestItemType.INVOICE
                              Order By x.TransactionDT).ToList

        ' Local entries are numbered 1, 2, 3… in TransactionDT order instead of using their stored
        ' invoice ID. For example, three incomplete invoices for the vehicle get IDs 1 to 3.
        For Each oItemDR As cManifestItemDR In lstManifestItemDRs
            Dim oInvoice = CType(m_oClientData.GetManifestWork(), cManifestDir).LoadTransactionObject(Of PlusBusi.cInvoice)(oItemDR)
            ' Unreadable transaction files are skipped and do not use up a number.
            If oInvoice Is Nothing Then Continue For
            If Not oInvoice.Completed AndAlso oInvoice.VehicleID = iVehicleID Then
                Dim oIncompleteInvoice = New cInvoice_ListIncompleteDR
                oIncompleteInvoice.InvoiceID = iInvoiceID

                ' Conversion failures here are not caught inside this method and pass to the
                ' caller.
                oIncompleteInvoice.InvoiceDate = CDate(oInvoice.InvoiceDate)
                oIncompleteInvoice.AppointmentID = CInt(oInvoice.AppointmentID)
                oIncompleteInvoice.InvoiceAmt = oInvoice.InvoiceAmt
                oIncompleteInvoice.NextMonitorDate = oInvoice.NextMonitorDate
                oIncompleteInvoice.ServiceID = CInt(oInvoice.ServiceID)
                oIncompleteInvoice.PaidToDt = CDate(oInvoice.PaidToDT)
                oIncompleteInvoice.InvoiceNumber = CLng(oInvoice.InvoiceNumber)
                oIncompleteInvoice.Odometer = CInt(oInvoice.Odometer)
                ' The serial is trimmed so that padding does not upset the serial comparison in
                ' SelectExistingInvoice.
                oIncompleteInvoice.SerialNumber = oInvoice.SerialNumber.Trim
                If oInvoice.ServiceDescription IsNot Nothing Then
                    oIncompleteInvoice.ServiceDescription = oInvoice.ServiceDescription
                Else
                    oIncompleteInvoice.ServiceDescription = m_oClientData.LangResource.GetTextC(ResTextClient.INITIAL_SERVICE)
                End If

                oListIncomplete.Add(oIncompleteInvoice)
                iInvoiceID += 1
            End If
        Next

        ' Only the local entries are sorted by date. Server entries are appended after this sort,
        ' so they are not ordered together with the local ones.
        oListIncomplete = oListIncomplete.OrderBy(Function(x) x.InvoiceDate).ToList

        Dim lstIncomplete As List(Of cInvoice_ListIncompleteDR)
        If m_oClientData.IsOnline Then
            Try
                ' m_bNoComm is passed through to the server query.
                lstIncomplete = cObject.FromSerialList(Of cInvoice_ListIncompleteDR)(m_oClientData.LSWebService.IID_GetInvoiceIncompleteList(m_oClientData.DataWebSession, iVehicleID, m_oClientData.GetJurisdictionID, m_bNoComm))
                If lstIncomplete.Count > 0 Then
                    For Each item As cInvoice_ListIncompleteDR In lstIncomplete
                        Dim iInvoiceNumber = item.InvoiceNumber
                        ' Duplicates are detected by InvoiceNumber, not by InvoiceID.
                        If (oListIncomplete.Any(Function(i) ((i.InvoiceNumber = iInvoiceNumber))) = False) Then
                            With item
                                Dim oSelectedService = New cInvoice_ListIncompleteDR
                                oSelectedService.InvoiceID = item.InvoiceID
                                oSelectedService.InvoiceDate = item.InvoiceDate
                                oSelectedService.AppointmentID = item.AppointmentID
                                oSelectedService.InvoiceAmt = item.InvoiceAmt
                                oSelectedService.InvoiceNumber = item.InvoiceNumber
                                oSelectedService.NextMonitorDate = item.NextMonitorDate
                                oSelectedService.PaidToDt = item.PaidToDt
                                oSelectedService.ServiceID = item.ServiceID
                                oSelectedService.Odometer = item.Odometer
                                oSelectedService.SerialNumber = item.SerialNumber.Trim
                                oSelectedService.InvoiceSnaphotID = item.InvoiceSnaphotID
                                If item.ServiceDescription IsNot Nothing Then
                                    oSelectedService.ServiceDescription = item.ServiceDescription
                                Else
                                    oSelectedService.ServiceDescription = m_oClientData.LangResource.GetTextC(ResTextClient.INITIAL_SERVICE)
                                End If
                                oListIncomplete.Add(oSelectedService)
                            End With
                        End If
                    Next
                End If
            Catch ex As Exception
                m_oClientData.SetOnlineStateOff()

            End Try
        End If

        Return oListIncomplete
    End Function

    ''' <summary>
    ''' First reports the completed service to the server when online. A failure there is logged,
    ''' shown as a warning and switches the client offline, but the local manifest is still updated.
    ''' The invoice is then searched for in three stages, and the appointment IDs collected along
    ''' the way are used to mark the matching appointments COMPLETED.
    ''' </summary>
    Private Sub MarkServiceComplete()

        Try
            If m_oClientData.IsOnline = True Then
                m_oClientData.LSWebService.UpdateVehicleLastServiceComplete(m_oClientData.DataWebSession, m_iVehicleID, Date.Now, m_oClientData.GetLocationIDCur(), m_oInvServiceItem.ServiceID, m_oClientData.LoginDR.WebUserID, CType(m_oClientData.GetJurisdictionID(), Integer))
            End If
        Catch ex As Exception
            m_oClientData.LogException(ex, False)
            MsgBox("Working Offline", MsgBoxStyle.Exclamation, "Working Offline")
            m_oClientData.SetOnlineStateOff()
        End Try

        Dim bInvoiceFound As Boolean = False
        Dim aAppointmentIDs = New ArrayList

        Dim oManifestWork = m_oClientData.GetManifestWork()
        Dim lstDR As List(Of cManifestItemDR) = CType(oManifestWork, cManifestDir).LoadManifestIndex(False)
        ' The index is loaded and ordered once, and every pass below reuses it. Files saved during
        ' the loops therefore do not change the list being walked.
        Dim lstTransactions As List(Of cManifestItemDR) = lstDR.OrderBy(Function(x) x.TransactionDT).ToList
        For Each oItemDR As cManifestItemDR In lstTransactions
            If oItemDR.TransactionType = ManifestItemType.INVOICE Then
                Dim oItem As PlusBusi.cInvoice = CType(oManifestWork, cManifestDir).LoadTransactionObject(Of PlusBusi.cInvoice)(oItemDR)
                If oItem IsNot Nothing Then
                    ' Invoices are matched by vehicle and InvoiceNumber. Every match is updated,
                    ' because the loop does not exit.
                    If oItem.VehicleID = m_iVehicleID AndAlso oItem.InvoiceNumber = m_oInvServiceItem.InvoiceNumber Then
                        If m_adjustments IsNot Nothing Then
                            For Each adjustment As cAdjustment In m_adjustments
                                ' The form's adjustments are appended to the invoice's existing
                                ' Adjustments collection.
                                CType(oItem.Adjustments, Collection(Of cAdjustment)).Add(adjustment)
                            Next
                        End If
                        oItem.JurReportGeneric = m_oReport
                        oItem.Completed = True
                        ' The updated invoice is written back to the same transaction file it was
                        ' loaded from.
                        CType(oManifestWork, cManifestDir).SaveManifestFile(oItem, oItemDR.TransactionFile, False)
                        bInvoiceFound = True
                        aAppointmentIDs.Add(oItem.AppointmentID)
                    End If
                End If
            End If
        Next

        If bInvoiceFound = False Then
            For Each oItemDR As cManifestItemDR In lstTransactions
                ' This fallback matches CASE_INVOICE entries by InvoiceID and updates only the
                ' first match.
                If oItemDR.TransactionType = ManifestItemType.CASE_INVOICE Then
                    Dim oItem As PlusBusi.cInvoice = CType(oManifestWork, cManifestDir).LoadTransactionObject(Of PlusBusi.cInvoice)(oItemDR)
                    If oItem IsNot Nothing Then
                        If oItem.InvoiceID = m_oInvServiceItem.InvoiceID Then
                            oItem.JurReportGeneric = m_oReport
                            oItem.LocationID = m_oClientData.GetLocationIDCur()
                            bInvoiceFound = True
                            oManifestWork.SaveManifestObject(ManifestItemType.CASE_INVOICE, (oItem), 0)
                            aAppointmentIDs.Add(oItem.AppointmentID)

                            Exit For
                        End If
                    End If
                End If
            Next

            If bInvoiceFound = False Then
                ' If neither pass found the invoice, a minimal completed invoice is built from
                ' m_oInvServiceItem and saved as a new CASE_INVOICE.
                Dim oInvoice = cPlusBusiBase.Create(Of PlusBusi.cInvoice)(m_oClientData.GetJurInfo, Nothing)
                oInvoice.InvoiceID = m_oInvServiceItem.InvoiceID
                oInvoice.VehicleID = m_iVehicleID
                oInvoice.InvoiceNumber = m_oInvServiceItem.InvoiceNumber
                oInvoice.Completed = True
                oInvoice.JurReportGeneric = m_oReport
                oInvoice.LocationID = m_oClientData.GetLocationIDCur()
                aAppointmentIDs.Add(oInvoice.AppointmentID)

                oManifestWork.SaveManifestObject(ManifestItemType.CASE_INVOICE, (oInvoice), 0)
            End If
        End If

        If lstTransactions.Count > 0 AndAlso aAppointmentIDs.Count > 0 Then
            For Each oItemDR As cManifestItemDR In lstTransactions
                If oItemDR.TransactionType = ManifestItemType.APPOINTMENT Then
                    Dim oAppointment As PlusBusi.cAppointment = CType(oManifestWork, cManifestDir).LoadTransactionObject(Of PlusBusi.cAppointment)(oItemDR)
                    If oAppointment IsNot Nothing Then
                        ' ArrayList.Contains compares with Object.Equals on boxed values. A stored
                        ' ID therefore only matches an appointment ID of the same numeric type.
                        If aAppointmentIDs.Contains(oAppointment.AppointmentID) Then
                            oAppointment.AppointmentStatusID = AppointmentStatusID.COMPLETED
                            CType(oManifestWork, cManifestDir).SaveManifestFile(oAppointment, oItemDR.TransactionFile, False)
                        End If
                    End If
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' The invoice is marked complete before syncing so that the sync includes the completed
    ''' entries. PrintDocuments runs on every path, and m_bNoComm is reset at the end.
    ''' </summary>
    Private Sub SendServiceComplete()
        MarkServiceComplete()

        If m_oClientData.IsOnline Then
            Dim IDMapping = m_oClientData.GetManifestWork.CompleteManifestAndSync()
            ' A non-positive AppointmentID is replaced using the sync's ID mapping. For example,
            ' with a mapping tuple (ID -3, ID2 5120), an AppointmentID of -3 becomes 5120.
            If IDMapping IsNot Nothing AndAlso m_oInvServiceItem.AppointmentID <= 0 Then
                Dim PlusTuple = IDMapping.FirstOrDefault(Function(x) CType(x, cTuple(Of Integer, Integer)).ID = m_oInvServiceItem.AppointmentID)

                If PlusTuple IsNot Nothing Then
                    m_oInvServiceItem.AppointmentID = PlusTuple.ID2
                End If
            End If

        End If


        m_oClientData.WriteLLF("DBG - AppointmentID: " & m_oInvServiceItem.AppointmentID.ToString)
        ' The lease agreement viewer opens only when CheckForLeaseAgreementDisplay returns True,
        ' the client is offline, and the service ID is 1 or 13.
        If CheckForLeaseAgreementDisplay() AndAlso m_oClientData.IsOnline = False Then
            If Not IsNothing(m_oInvServiceItem.ServiceID) Then
                If m_oInvServiceItem.ServiceID = 1 OrElse m_oInvServiceItem.ServiceID = 13 Then

                    Dim frm = New fSSRS_ReportViewer(False, False)
                    frm.client = m_oClientData
                    frm.odometer = m_oInterlock.Odometer
                    frm.LeaseAgreement(m_oInvServiceItem.AppointmentID, m_oInvServiceItem.FeeTotal, m_oInvServiceItem.FeeList, m_oClientSnapshot, m_oLocationMe)
                    frm.ShowDialog(Me)
                End If
            End If
        End If

        PrintDocuments()
        m_bNoComm = False
    End Sub

    ''' <summary>
    ''' On a full install, the service is completed and then this client's snapshot file for the
    ''' serial is removed. Any other status only adjusts m_oInvServiceItem and the odometer fields,
    ''' then rebuilds the service buttons.
    ''' </summary>
    Private Sub OnInvoiceComplete()

        m_oClientData.WriteLLF("DBG - AppointmentID: " & m_oInvServiceItem.AppointmentID)
        If m_iInstallStatus = InstallStatusID.FULL_INSTALL Then
            ' save that the service is complete.
            SendServiceComplete()
            m_oClientData.GetDataLocation(m_iClientLocationID, 0).RemoveSnapshotFileSerial(m_iClientID, m_sSerialNumber)
        Else
            If m_iInstallStatus = InstallStatusID.INSTALL_COMPLETE Then
                ' For INSTALL_COMPLETE, the service ID is set to 127 before the buttons are
                ' rebuilt.
                m_oInvServiceItem.ServiceID = 127
            End If
            ' The invoice odometer is carried over, and marked as accepted, only when it is not
            ' blank.
            If Not String.IsNullOrWhiteSpace(m_oInvServiceItem.Odometer) Then
                m_iOdometer = m_oInvServiceItem.Odometer
                m_bOdometerOK = True
            End If
            SetupServiceButtons()
        End If

    End Sub

End Class
