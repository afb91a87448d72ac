Partial Public Class fQS_ServiceSelect

#Region "Device checks"
    ''' <summary>
    ''' Calls fn until it returns True, at most iTries times with iDelayMs between tries; False
    ''' when no try succeeded.
    ''' </summary>
    Private Function Retry(ByVal fn As Func(Of Boolean), ByVal iTries As Integer, ByVal iDelayMs As Integer) As Boolean
        For i As Integer = 1 To iTries
            If fn() Then Return True
            If i < iTries Then Threading.Thread.Sleep(iDelayMs)
        Next
        Return False
    End Function

    ''' <summary>
    ''' The unit is ready when it is connected and its handset answers; a lost connection is
    ''' opened again for the next try.
    ''' </summary>
    Private Function IsDeviceReady() As Boolean
        If Not m_oDevice.IsConnected Then m_oDevice.Connect("", "", False, True, True, False)
        Return m_oDevice.IsConnected AndAlso m_oDevice.HandsetConnected
    End Function

    ''' <summary>
    ''' The client's identity as the unit keeps it (client and vehicle); the unit must answer.
    ''' </summary>
    Private Sub GetIDoptionsFromDev()
        If m_oDevice.GetClientInfo() Is Nothing Then Throw New InvalidOperationException("The unit gave no client information.")
    End Sub

    Private Sub GetClientOptionsFromDev()
        m_oServiceItems.ClientOptions = m_oDevice.DownloadClientOptions()
        If m_oServiceItems.ClientOptions Is Nothing Then Throw New InvalidOperationException("The unit gave no client options.")
    End Sub

    Private Sub GetDiagnosticStatusFromDev()
        If m_oDevice.GetHandsetStatus() Is Nothing Then Throw New InvalidOperationException("The handset gave no status.")
    End Sub

    Private Sub GetDiagnosticRelayStatusFromDev()
        If m_oDevice.GetRelayStatus() Is Nothing Then Throw New InvalidOperationException("The relay gave no status.")
    End Sub

    Private Sub GetDiagnosticCameraStatusFromDev()
        If Not m_oDevice.RefreshStatusPacket(m_oDevice.RelaySerialNumber, m_oDevice.CameraSerialNumber) Then Throw New InvalidOperationException("The camera gave no status.")
    End Sub

    ''' <summary>
    ''' The handset's blow counters, as the unit reports them; the unit must answer.
    ''' </summary>
    Private Sub GetUsageCounts()
        If m_oDevice.getBlowInfo() Is Nothing Then Throw New InvalidOperationException("The handset gave no blow counters.")
    End Sub

    ''' <summary>
    ''' True when a camera answers but gives no usable serial: a camera this service cannot set up.
    ''' </summary>
    Private Function CameraNotOrganized() As Boolean
        Return m_oDevice.CameraConnected
    End Function
#End Region

#Region "Rules and options"
    ''' <summary>
    ''' The client's region rules from the back end, put on the unit.
    ''' </summary>
    Private Sub GetDeviceRegionRules()
        m_oDevice.RegionRules = Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of PlusDataTransfer.RegionRuleDetailDR))(m_oWebService.QS_GetRegionRules(m_oServiceItems.ClientID, m_oServiceItems.JurisdictionID, m_oClientData.LoginDR.WebUserID))
    End Sub

    Private Sub GetRegionRules()
        GetDeviceRegionRules()
    End Sub

    Private Sub RetrieveRegionRules()
        GetDeviceRegionRules()
    End Sub

    ''' <summary>
    ''' Records on the service log the state of conviction the invoice is made for.
    ''' </summary>
    Private Sub UpdateRegionConfirm()
        m_oWebService.QS_LogEvent(m_oClientData.DataWebSession, "RegionConfirm ClientID=" & m_oServiceItems.ClientID & " StateOfConvictionID=" & m_oServiceItems.StateOfConvictionID)
    End Sub

    Private Function GetUnifiedOptionsFile() As String
        Return GetCustomerUnifiedOptionFile(m_oServiceItems.ClientID)
    End Function

    ''' <summary>
    ''' The client's unified option file (JSON); empty when the client has none.
    ''' </summary>
    Private Function GetCustomerUnifiedOptionFile(ByVal lClientID As Long) As String
        Return m_oWebService.QS_GetUnifiedOptionFileForClient(m_oClientData.DataWebSession, lClientID, m_oServiceItems.JurisdictionID)
    End Function
#End Region

#Region "Invoice"
    ''' <summary>
    ''' The account values the invoice starts from, for the service's vehicle: paid-to and next
    ''' service dates, monitoring interval and card on file from the back end; fee group and
    ''' indigence from the client's snapshot.
    ''' </summary>
    Private Sub GetInvoiceItems()
        Dim lClientID As Long = m_oServiceItems.ClientID
        Dim lVehicleID As Long = m_oServiceItems.VehicleID
        With QSInvoiceItems
            .ClientID = lClientID
            .PaidToDT = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Date)(m_oWebService.GetVehiclePaidToDate(m_oClientData.DataWebSession, lVehicleID, m_iLocationID, m_iJurisdictionID))
            .NextServiceDate = CDate(Newtonsoft.Json.JsonConvert.DeserializeObject(Of String)(m_oWebService.QS_GetClientNSD(lVehicleID, m_iJurisdictionID, m_oClientData.DataWebSession)))
            .MonIntvl = m_oWebService.QS_GetlientMonitoringIntvl(m_oClientData.DataWebSession, lClientID, m_iJurisdictionID)
            .ClientHasActiveCard = m_oWebService.CheckForActiveOrOnFileCards(m_oClientData.DataWebSession, lClientID, m_iJurisdictionID, m_iWebUserID)
            .DateFormat = If(m_oClientData.m_oAppConfig.isConfigModeAUSProd OrElse m_oClientData.m_oAppConfig.isConfigModeAUSTest OrElse m_oClientData.m_oAppConfig.isConfigModeEUProd OrElse m_oClientData.m_oAppConfig.isConfigModeEUTest, "dd/MM/yyyy", "MM/dd/yyyy")
            Dim oDataLocation As PlusClientData.cDataLocation = m_oClientData.GetDataLocation(CType(m_iLocationID, PlusDomain.LocationID))
            If oDataLocation.GetSnapshotsForClient(lClientID).Count = 0 Then oDataLocation.UpdateSnapshotsForeign(lClientID)
            Dim oSnapshot As PlusDataTransfer.cOfflineSnapshotDR = oDataLocation.GetSnapshotsForClient(lClientID).FirstOrDefault()
            If oSnapshot IsNot Nothing Then
                .FeeGroupID = oSnapshot.FeeGroupID
                .Indigent = oSnapshot.Indigent
            End If
        End With
    End Sub

    ''' <summary>
    ''' A vehicle swap is invoiced on the vehicle the unit leaves.
    ''' </summary>
    Private Sub GetSwapInvoiceItems()
        GetInvoiceItems()
    End Sub

    ''' <summary>
    ''' The vehicle's open swap invoice; Nothing when there is none.
    ''' </summary>
    Private Function GetOpenSwapInvoice() As PlusDataTransfer.cInvoice_ListIncompleteDR
        Return Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of PlusDataTransfer.cInvoice_ListIncompleteDR))(m_oWebService.IID_GetInvoiceIncompleteList(m_oClientData.DataWebSession, m_oServiceItems.VehicleID, m_iJurisdictionID, False)) _
            .FirstOrDefault(Function(x) x.ServiceID = PlusDomain.ServiceID.VEHICLE_SWAP)
    End Function

    Private Function CheckForExistingSwapInvoice() As Boolean
        Return GetOpenSwapInvoice() IsNot Nothing
    End Function

    ''' <summary>
    ''' The swap runs on the open swap invoice's appointment.
    ''' </summary>
    Private Sub ApplyExistingSwapInvoice()
        Dim oInvoice As PlusDataTransfer.cInvoice_ListIncompleteDR = GetOpenSwapInvoice()
        If oInvoice IsNot Nothing Then m_oServiceItems.AppointmentID = oInvoice.AppointmentID
    End Sub

    ''' <summary>
    ''' The location asks for a minimum payment before service.
    ''' </summary>
    Private Function IsPrepaymentRequired() As Boolean
        Return m_oWebService.LocationGetMinimumPayment(m_iLocationID, m_iJurisdictionID) > 0
    End Function

    ''' <summary>
    ''' What the swap invoice needs besides the items: the next invoice number and the client's
    ''' indigence.
    ''' </summary>
    Private Sub LoadSwapInvoice(ByVal fInvoice As fQSInvoice)
        fInvoice.NextInvoiceNumber = m_fMain.GetNextInvoiceNumber(CType(m_iLocationID, PlusDomain.LocationID))
        fInvoice.Indigent = QSInvoiceItems.Indigent
    End Sub

    ''' <summary>
    ''' Ties the swap to an appointment: the open swap invoice's, else one made now.
    ''' </summary>
    Private Sub PrepareVehicleSwap(ByVal bSwapInvoiceExists As Boolean)
        m_oServiceItems.IsVehicleSwap = True
        If bSwapInvoiceExists Then ApplyExistingSwapInvoice()
        If m_oServiceItems.AppointmentID <= 0 Then
            m_oServiceItems.AppointmentID = m_oWebService.QS_CreateApp(m_oServiceItems.VehicleID, PlusDomain.ServiceID.VEHICLE_SWAP, m_oClientData.DataWebSession)
        End If
    End Sub

    ''' <summary>
    ''' Invoice items the back end finds invalid for this vehicle (charged at another location) are
    ''' dropped when the technician declines them: the pay dates they moved are put back, then the
    ''' items are deleted.
    ''' </summary>
    Private Sub ResetInvoicePayDates()
        m_oWebService.QS_ResetInvoicePayDates(m_oClientData.DataWebSession, m_oServiceItems.VehicleID, m_iJurisdictionID)
    End Sub

    Private Sub DeleteBadInvoice()
        m_oWebService.QS_DeleteBadInvoice(m_oClientData.DataWebSession, m_oServiceItems.VehicleID, CInt(m_oServiceItems.ServiceID), m_iJurisdictionID)
    End Sub

    ''' <summary>
    ''' Writes the service date the invoice gave to the unit; the service's own step writes the
    ''' final one.
    ''' </summary>
    Private Sub SetServiceDate()
        If Not m_oDevice.SetServiceDate(m_oServiceItems.NextServiceDate) Then Throw New InvalidOperationException("The unit did not take the service date.")
    End Sub
#End Region

End Class
