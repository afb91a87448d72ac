''' <summary>
''' The service invoice (fInvoice) against the back-end stand-in (ServiceFixture). Runs under Xvfb.
''' </summary>
Public Class InvoiceFormTests
    Implements IClassFixture(Of ServiceFixture), IDisposable

    ''' <summary>
    ''' One fixture object serves every test of the class; each test logs in through LoggedInClient.
    ''' </summary>
    Private ReadOnly m_f As ServiceFixture

    Public Sub New(ByVal f As ServiceFixture)
        m_f = f
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Closes forms a failed test left open; the list is copied because closing removes a form
        ' from Application.OpenForms.
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            f.Close()
        Next
    End Sub

    <Fact>
    Public Sub InvoiceAfterAMissedAppointmentLoadsAtALocationWithNoMissedAppointmentFee()
        Dim oClientData As PlusClientData.cClientData = m_f.LoggedInClient()
        Dim oMain As New TalvaTix.fMain()
        oMain.m_oClientData = oClientData
        Dim rErrors As New List(Of String)
        ' Every ClientDataMessage raised from here on is collected, so Assert.Empty fails on any
        ' message the invoice reports while loading.
        AddHandler oClientData.ClientDataMessage, Sub(iLevel, sMessage, sDetails) rErrors.Add(sMessage)
        ' As the service console opens it (fServiceR.CreateInvoice) for a vehicle whose appointment three days ago was missed;
        ' the location's fee list has no "Missed Appt Charge".
        Using f As New TalvaTix.fInvoice(oMain, Nothing, oClientData, Nothing)
            f.ClientID = 5002
            f.VehicleID = 500201
            f.ClientLocationID = ServiceFixture.k_Location
            f.SerialNumber = "0250779"
            f.NextInvoiceNumber = 1
            f.AppointmentID = 0
            ' A missed-appointment date from three days ago makes the form look for a
            ' missed-appointment fee, which this location's fee list lacks; loading must neither
            ' report that nor add a line for it.
            f.MissedAppointmentDT = Date.Today.AddDays(-3)
            f.Odometer = 48210
            ' SCHEDULED_CAL gives the single Scheduled calibration line checked below.
            f.ServiceID = PlusDomain.ServiceID.SCHEDULED_CAL
            f.DefaultDate = Date.Now
            f.Show()
            ' DoEvents lets Load run in full before the messages and the grid are checked.
            Application.DoEvents()
            Assert.Empty(rErrors)
            ' The service's line is on the invoice, with no missed-appointment fee.
            Assert.Equal({"Scheduled calibration"}, CType(ServiceTests.Find(f, "dgvDetail"), DataGridView).Rows.Cast(Of DataGridViewRow)().Select(Function(r) CType(r.DataBoundItem, PlusDataTransfer.cInvoiceDetail).Description))
        End Using
        oMain.Dispose()
    End Sub

    <Fact>
    Public Sub InvoiceOfflineLoadsForAClientAndVehicleKeptOnlyInTheManifest()
        Dim oClientData As PlusClientData.cClientData = m_f.LoggedInClient()
        Dim oMain As New TalvaTix.fMain()
        oMain.m_oClientData = oClientData
        Dim rErrors As New List(Of String)
        AddHandler oClientData.ClientDataMessage, Sub(iLevel, sMessage, sDetails) rErrors.Add(sMessage)
        ' A client and vehicle made offline: in the manifest, with no snapshot at the location.
        Dim oClient As PlusBusi.cClient = PlusBusi.cPlusBusiBase.Create(Of PlusBusi.cClient)(oClientData.GetJurInfo(), Nothing)
        oClient.ClientID = 5009L : oClient.LocationID = CInt(ServiceFixture.k_Location) : oClient.FeeGroupID = 1 : oClient.FirstName = "Olive" : oClient.LastName = "Offline"
        Dim oVehicle As PlusBusi.cVehicle = PlusBusi.cPlusBusiBase.Create(Of PlusBusi.cVehicle)(oClientData.GetJurInfo())
        oVehicle.VehicleID = 500901L : oVehicle.ClientID = 5009L : oVehicle.VehYear = "2020" : oVehicle.Model = "Golf" : oVehicle.PaidToDt = Date.Today.AddDays(30)
        ' Both are kept in the manifest only and are not synced until the Finally, so the back end
        ' has no client 5009 while the form loads.
        oClientData.GetManifestWork().SaveManifestObject(PlusBusi.ManifestItemType.Client, oClient)
        oClientData.GetManifestWork().SaveManifestObject(PlusBusi.ManifestItemType.Vehicle, oVehicle)
        ' With the client data offline, the form has to find the client and vehicle in the
        ' manifest.
        oClientData.SetOnlineStateOff()
        Try
            ' The Using block ends before the Finally, so the form is disposed while the client
            ' data is still offline.
            Using f As New TalvaTix.fInvoice(oMain, Nothing, oClientData, Nothing)
                f.ClientID = 5009
                f.VehicleID = 500901
                f.ClientLocationID = ServiceFixture.k_Location
                f.SerialNumber = "0250123"
                f.NextInvoiceNumber = 1
                f.AppointmentID = 0
                f.Odometer = 1200
                f.ServiceID = PlusDomain.ServiceID.SCHEDULED_CAL
                f.DefaultDate = Date.Now
                f.Show()
                Application.DoEvents()
                Assert.Empty(rErrors)
                ' The descriptions come from each row's bound cInvoiceDetail, so the check is on
                ' the data and not on the cell text.
                Assert.Equal({"Scheduled calibration"}, CType(ServiceTests.Find(f, "dgvDetail"), DataGridView).Rows.Cast(Of DataGridViewRow)().Select(Function(r) CType(r.DataBoundItem, PlusDataTransfer.cInvoiceDetail).Description))
            End Using
        Finally
            ' Back online, the manifest is sent so that no other test finds the client.
            oClientData.OnlineCheck()
            oClientData.GetManifestWork().CompleteManifestAndSync()
            oMain.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub MmuInvoiceForAOneMonthIntervalSetsTheNextServiceDateAMonthOn()
        Dim oClientData As PlusClientData.cClientData = m_f.LoggedInClient()
        Dim oMain As New TalvaTix.fMain()
        oMain.m_oClientData = oClientData
        ' As fHMU_ConnectPrompt hands it over for a client monitored every month; one month is paid.
        Dim oArgs As New PlusDeviceHandler.Device.MMUServiceArgs With {
            .ServiceID = PlusDomain.ServiceID.PAM_MonthlyMonitor, .ClientID = 5002, .VehicleID = 500201, .LocationID = ServiceFixture.k_Location, .JurisdictionID = 1,
            .WebUserID = 101, .FeeGroupID = 1, .MMU_MonitorInterval = 1, .MMU_MonitorIntervalUnit = "M", .MMU_BaseSerial = "0250126"}
        ' Nothing is saved and no appointment is created: the test only reads the date the form
        ' proposes when it loads.
        Using f As New TalvaTix.fHmuInvoice(oMain, oClientData, PlusDomain.ServiceID.PAM_MonthlyMonitor, oArgs)
            f.Show()
            Application.DoEvents()
            ' An interval of 1 with unit "M" is expected to give today plus 30 days, not the same
            ' day next month.
            Assert.Equal(Date.Today.AddDays(30), CType(ServiceTests.Find(f, "dtNextServiceDate"), DateTimePicker).Value.Date)
        End Using
        oMain.Dispose()
    End Sub

    <Fact>
    Public Sub InvoiceOfflineLoadsWithNoRecordOfTheLocation()
        Dim oClientData As PlusClientData.cClientData = m_f.LoggedInClient()
        Dim oMain As New TalvaTix.fMain()
        oMain.m_oClientData = oClientData
        Dim rErrors As New List(Of String)
        AddHandler oClientData.ClientDataMessage, Sub(iLevel, sMessage, sDetails) rErrors.Add(sMessage)
        ' Offline, with no record of the location on disk (the next login downloads it again).
        IO.File.Delete(oClientData.GetLocationPath(ServiceFixture.k_Location, "static/Location.json"))
        oClientData.SetOnlineStateOff()
        Try
            Using f As New TalvaTix.fInvoice(oMain, Nothing, oClientData, Nothing)
                f.ClientID = 5002
                f.VehicleID = 500201
                f.ClientLocationID = ServiceFixture.k_Location
                f.SerialNumber = "0250779"
                f.NextInvoiceNumber = 1
                f.ServiceID = PlusDomain.ServiceID.SCHEDULED_CAL
                f.DefaultDate = Date.Now
                f.Show()
                Application.DoEvents()
                Assert.Empty(rErrors)
            End Using
        Finally
            ' OnlineCheck puts the client data back online for the tests that follow; the deleted
            ' location record is not rewritten here.
            oClientData.OnlineCheck()
            oMain.Dispose()
        End Try
    End Sub

End Class
