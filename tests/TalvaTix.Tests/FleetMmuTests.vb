''' <summary>
''' Fleet Service's client selection, the MMU Service's client check, its reference photo and its invoice, against the back-end stand-in (ServiceFixture).
''' Runs under Xvfb.
''' </summary>
Public Class FleetMmuTests
    Implements IClassFixture(Of ServiceFixture), IDisposable

    ''' <summary>
    ''' One fixture object serves every test of the class: LoggedInClient gives a logged-in
    ''' cClientData, and Rows reads what the back end stored in a table such as Invoices or
    ''' Vehicles.
    ''' </summary>
    Private ReadOnly m_f As ServiceFixture
    ''' <summary>Message boxes shown while a test runs: their text; each is closed so that the run goes on.</summary>
    Private ReadOnly m_rMessages As New List(Of String)
    ''' <summary>
    ''' A WinForms timer ticks only while the UI thread pumps messages, so CloseMessages runs inside
    ''' modal loops and the tests' DoEvents calls, sweeping the open windows every 250 ms.
    ''' </summary>
    Private WithEvents m_tMessages As New Timer With {.Interval = 250, .Enabled = True}
    ''' <summary>The client and vehicle each client/vehicle check showed; the check is then declined (confirmed while m_bConfirm).</summary>
    Private ReadOnly m_rVerified As New List(Of Long())
    ''' <summary>
    ''' False by default, so checks are declined; the one test that sets it clears it again in its
    ''' Finally.
    ''' </summary>
    Private m_bConfirm As Boolean

    Public Sub New(ByVal f As ServiceFixture)
        m_f = f
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_tMessages.Dispose()
        ' The list is copied first because closing a form removes it from Application.OpenForms,
        ' so the next test's scans find no leftover windows.
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            f.Close()
        Next
    End Sub

    Private Sub CloseMessages(sender As Object, e As EventArgs) Handles m_tMessages.Tick
        ' The message box class is matched by type name because it is not public; its text comes
        ' from the non-public msgbox_text field, and if that field is absent ?. gives Nothing,
        ' which is recorded while the box is still closed.
        For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x.GetType().Name = "MessageBoxForm").ToList()
            m_rMessages.Add(CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)?.GetValue(f)))
            f.Close()
        Next
        ' Only visible checks are answered, so one that is created but not yet shown waits for a
        ' later tick; each is recorded as {ClientID, VehicleID} before its button is clicked.
        For Each f As TalvaTix.fClientVehicleVerify In Application.OpenForms.OfType(Of TalvaTix.fClientVehicleVerify)().Where(Function(x) x.Visible).ToList()
            m_rVerified.Add({f.ClientID, f.VehicleID})
            ' Clicking through OnClick lets the form's own handlers set its answer and close it,
            ' as a user's click would.
            Click(Find(f, If(m_bConfirm, "butCorrect", "butNotCorrect")))
        Next
        ' A client not on file makes the check open the client selection: it is left unanswered.
        For Each f As TalvaTix.fClientSelection In Application.OpenForms.OfType(Of TalvaTix.fClientSelection)().ToList()
            f.Close()
        Next
    End Sub

    <Fact>
    Public Sub FleetClientSelectionOffersTheFleetClientsAndReturnsThePickedOne()
        Dim oClientData As PlusClientData.cClientData = m_f.LoggedInClient()
        Using f As New TalvaTix.fFleetClientSelection(Nothing, oClientData, 0, PlusDomain.ClientSelectionType.AnyClient, oClientData.LSWebService)
            f.Show()
            Application.DoEvents()
            Dim lstClients As ListBox = CType(Find(f, "lstClients"), ListBox)
            ' Only the location's clients of the fleet program types (36, 37) with no unit installed.
            Assert.Equal({5003L}, lstClients.Items.Cast(Of PlusCommon.cTupleLong)().Select(Function(x) x.ID))
            ' Selecting the only item and clicking OK must put its ID in ClientID and close the
            ' form with DialogResult.OK.
            lstClients.SelectedIndex = 0
            Click(Find(f, "butOK"))
            Assert.Equal(5003L, f.ClientID)
            Assert.Equal(DialogResult.OK, f.DialogResult)
        End Using
    End Sub

    <Fact>
    Public Sub MmuInvoiceChargesTheMonitorMonthsAndSavesThePayment()
        Dim oClientData As PlusClientData.cClientData = m_f.LoggedInClient()
        Dim oMain As New TalvaTix.fMain()
        oMain.m_oClientData = oClientData
        ' MmuMonitorArgs creates a new instant appointment on each call, so the invoice found by
        ' AppointmentID below belongs to this test alone, even though other tests also invoice
        ' client 5002.
        Dim oArgs As PlusDeviceHandler.Device.MMUServiceArgs = MmuMonitorArgs(oClientData)
        Using f As New TalvaTix.fHmuInvoice(oMain, oClientData, PlusDomain.ServiceID.PAM_MonthlyMonitor, oArgs)
            f.Show()
            Application.DoEvents()
            Dim dgvDetail As DataGridView = CType(Find(f, "dgvDetail"), DataGridView)
            ' Single fails if the monitor service puts anything other than one line on the
            ' invoice.
            Assert.Equal("MMU Monitor Months", CStr(dgvDetail.Rows.Cast(Of DataGridViewRow)().Single().Cells(0).Value))
            ' The amount is typed straight into the text box, then added and saved; the back end
            ' is read only after the form is disposed.
            Find(f, "txtPaymentAmt").Text = "30"
            Click(Find(f, "butAddPayment"))
            Click(Find(f, "butSave"))
        End Using
        Dim oInvoice As JObject = m_f.Rows("Invoices").Single(Function(x) CInt(x("AppointmentID")) = oArgs.AppointmentID)
        Assert.Equal(5002L, CLng(oInvoice("ClientID")))
        Assert.Equal(30D, CDec(oInvoice("Payments")(0)("Amt")))
        ' One month paid: the MMU is paid 30 days further (fHmuInvoice.RefreshGrid).
        Assert.Equal(CDate(oInvoice("BeginPaidToDT")).AddDays(30).Date, CDate(oInvoice("MMUPaidToDT")).Date)
        ' The vehicle is paid to the date the invoice paid the MMU through.
        Assert.Equal(CDate(oInvoice("MMUPaidToDT")), CDate(m_f.Rows("Vehicles").Single(Function(x) CLng(x("VehicleID")) = 500201)("PaidToDT")))
        oMain.Dispose()
    End Sub

    <Fact>
    Public Sub MmuInvoiceTotalsFollowTheMonitorMonths()
        Dim oClientData As PlusClientData.cClientData = m_f.LoggedInClient()
        Dim oMain As New TalvaTix.fMain()
        oMain.m_oClientData = oClientData
        Dim oArgs As PlusDeviceHandler.Device.MMUServiceArgs = MmuMonitorArgs(oClientData)
        Using f As New TalvaTix.fHmuInvoice(oMain, oClientData, PlusDomain.ServiceID.PAM_MonthlyMonitor, oArgs)
            f.Show()
            Application.DoEvents()
            ' Three months of the 120.00 monthly fee, taxed at 6.25%.
            CType(Find(f, "dgvDetail"), DataGridView).Rows(0).Cells(1).Value = CShort(3)
            Find(f, "txtPaymentAmt").Text = "30"
            Click(Find(f, "butAddPayment"))
            Click(Find(f, "butSave"))
        End Using
        Dim oInvoice As JObject = m_f.Rows("Invoices").Single(Function(x) CInt(x("AppointmentID")) = oArgs.AppointmentID)
        Assert.Equal(360D, CDec(oInvoice("TaxableAmt")))
        Assert.Equal(382.5D, CDec(oInvoice("InvoiceAmt")))
        oMain.Dispose()
    End Sub

    ''' <summary>What fHMU_ConnectPrompt hands the invoice after an MMU monitor of client 5002's vehicle.</summary>
    Private Shared Function MmuMonitorArgs(ByVal oClientData As PlusClientData.cClientData) As PlusDeviceHandler.Device.MMUServiceArgs
        ' The appointment is created through the web service with the logged-in session, so each
        ' call yields a different AppointmentID.
        Return New PlusDeviceHandler.Device.MMUServiceArgs With {
            .ServiceID = PlusDomain.ServiceID.PAM_MonthlyMonitor, .ClientID = 5002, .VehicleID = 500201, .LocationID = ServiceFixture.k_Location, .JurisdictionID = 1,
            .WebUserID = 101, .FeeGroupID = 1, .MMU_MonitorInterval = 30, .MMU_MonitorIntervalUnit = "D", .MMU_BaseSerial = "0250126",
            .AppointmentID = oClientData.LSWebService.QS_CreateInstantAppointment(oClientData.DataWebSession, 1, 500201, Date.Now, PlusDomain.ServiceID.PAM_MonthlyMonitor, 12, 101)}
    End Function

    ''' <summary>A client logged in after client 5002's vehicle 770001 (a number not made of the client's, paid to 1/31/2030) got the MMU's sampler 0250123.</summary>
    Private Function LoggedInWithTheSamplerInstalled() As PlusClientData.cClientData
        Dim oClientData As PlusClientData.cClientData = m_f.LoggedInClient()
        Dim oVehicle As PlusBusi.cVehicle = PlusBusi.cPlusBusiBase.Create(Of PlusBusi.cVehicle)(oClientData.GetJurInfo())
        ' The vehicle goes to the manifest and is synced at once, so the back end has vehicle
        ' 770001 before the install is recorded against it.
        oVehicle.VehicleID = 770001L : oVehicle.ClientID = 5002L : oVehicle.VehYear = "2021" : oVehicle.Model = "Escape" : oVehicle.PaidToDt = #1/31/2030#
        oClientData.GetManifestWork().SaveManifestObject(PlusBusi.ManifestItemType.Vehicle, oVehicle)
        oClientData.GetManifestWork().CompleteManifestAndSync()
        ' The install is recorded straight through the web service; UpdateSnapshot then refreshes
        ' the location's data on the client side so that sampler 0250123 shows on the vehicle.
        oClientData.LSWebService.RecordInstallChange(oClientData.DataWebSession, oClientData.GetJurisdictionID(), New PlusDataTransfer.cInstallChangeDR With {
            .Action = PlusDataTransfer.eInstallChangeType.INSTALL, .ClientID = 5002, .VehicleID = 770001, .Serial = "0250123", .LocationID = ServiceFixture.k_Location, .WebUserID = 101, .dtChangeDate = Date.Now})
        oClientData.GetDataLocation(ServiceFixture.k_Location).UpdateSnapshot()
        Return oClientData
    End Function

    <Fact>
    Public Sub MmuMonitorOfAnInstalledUnitChecksTheClientOfItsVehicle()
        Dim oClientData As PlusClientData.cClientData = LoggedInWithTheSamplerInstalled()
        ' The simulator is given 250123, the number of the sampler installed above, and
        ' DEVICE_SIMULATOR passes its loopback address and port to the device code that
        ' fHMU_ConnectPrompt connects through.
        Dim oSim As New DeviceSimulator.Simulator(0, 250123, 0, False, False, 0.08F, True)
        oSim.Start()
        Environment.SetEnvironmentVariable("DEVICE_SIMULATOR", "127.0.0.1:" & oSim.Port)
        Dim oMain As New TalvaTix.fMain()
        oMain.m_oClientData = oClientData
        Try
            Dim f As New TalvaTix.fHMU_ConnectPrompt(oMain, oClientData, oClientData.LSWebService)
            ' Connect must succeed first; the monitor button then raises the client/vehicle check,
            ' which CloseMessages records and declines.
            Assert.True(f.Connect())
            Click(Find(f, "butMonitor"))
            ' The check shows the vehicle's client with the vehicle.
            Assert.Equal({5002L, 770001L}, m_rVerified.Single())
            f.Close()
        Finally
            ' The Finally disposes fMain and stops the simulator even when an assert fails, so the
            ' next test can start a simulator of its own.
            oMain.Dispose()
            oSim.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub MmuServiceAfterAnMmuInvoiceOfTheSessionStartsFromTheVehiclesNewPaidToDate()
        Dim oClientData As PlusClientData.cClientData = LoggedInWithTheSamplerInstalled()
        Dim oSim As New DeviceSimulator.Simulator(0, 250123, 0, False, False, 0.08F, True)
        oSim.Start()
        Environment.SetEnvironmentVariable("DEVICE_SIMULATOR", "127.0.0.1:" & oSim.Port)
        Dim oMain As New TalvaTix.fMain()
        oMain.m_oClientData = oClientData
        ' Here the check is confirmed rather than declined; the Finally clears the flag again.
        m_bConfirm = True
        Try
            Dim f As New TalvaTix.fHMU_ConnectPrompt(oMain, oClientData, oClientData.LSWebService)
            Assert.True(f.Connect())
            ' GetServiceArgs is private, so it is reached by reflection to get the args the prompt
            ' builds for a given service without going through its buttons.
            Dim oServiceArgs As Reflection.MethodInfo = GetType(TalvaTix.fHMU_ConnectPrompt).GetMethod("GetServiceArgs", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            ' A monitor's invoice, one month paid, moves the vehicle's paid-to date in the back end.
            Dim oArgs = CType(oServiceArgs.Invoke(f, New Object() {PlusDomain.ServiceID.PAM_MonthlyMonitor}), PlusDeviceHandler.Device.MMUServiceArgs)
            Using fInvoice As New TalvaTix.fHmuInvoice(oMain, oClientData, PlusDomain.ServiceID.PAM_MonthlyMonitor, oArgs)
                fInvoice.Show()
                Application.DoEvents()
                Find(fInvoice, "txtPaymentAmt").Text = "30"
                Click(Find(fInvoice, "butAddPayment"))
                Click(Find(fInvoice, "butSave"))
            End Using
            ' The de-install that follows in the session starts from that date, not from the one read at login.
            oArgs = CType(oServiceArgs.Invoke(f, New Object() {PlusDomain.ServiceID.PAM_Deinstall}), PlusDeviceHandler.Device.MMUServiceArgs)
            ' The de-install args must carry the paid-to date the back end now holds for vehicle
            ' 770001, which is the date the invoice just moved.
            Assert.Equal(CDate(m_f.Rows("Vehicles").Single(Function(x) CLng(x("VehicleID")) = 770001)("PaidToDT")), oArgs.MMU_PaidToDate.Value)
            f.Close()
        Finally
            m_bConfirm = False
            oMain.Dispose()
            oSim.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub MmuReferencePhotoOfTheCellAppIsShownAndCanBeSaved()
        Dim oClientData As PlusClientData.cClientData = m_f.LoggedInClient()
        ' The photo the cell app took of client 5002, as it reaches the back end.
        Using oPhoto As New Drawing.Bitmap(8, 6), ms As New IO.MemoryStream()
            oPhoto.Save(ms, Drawing.Imaging.ImageFormat.Png)
            oClientData.LSWebService.UploadReferenceImage(oClientData.DataWebSession, 1, 5002, ms.ToArray())
        End Using
        Using f As New TalvaTix.fCameraV2(Nothing, oClientData)
            f.ClientID = 5002
            f.SetDeviceObject(PlusDeviceHandler.cDeviceFactory.GetFC250(oClientData, False))
            f.Show()
            Dim pbPhoto As PictureBox = CType(Find(f, "pbDeviceImage"), PictureBox), butSave As Control = Find(f, "butSaveImage")
            ' Taking the picture is expected to load the uploaded reference photo for client 5002
            ' into pbDeviceImage and enable butSaveImage; saving it then sets PhotoSaved.
            Click(Find(f, "btnTakePicture"))
            Assert.NotNull(pbPhoto.Image)
            Assert.True(butSave.Enabled)
            Click(butSave)
            Assert.True(f.PhotoSaved)
        End Using
    End Sub

    Private Shared Function Find(ByVal f As Control, ByVal sName As String) As Control
        ' Searches nested controls too; Single throws when the name is missing or appears twice,
        ' so a renamed control fails the test at once.
        Return f.Controls.Find(sName, True).Single()
    End Function

    Private Shared Sub Click(ByVal oItem As Object)
        ' Invokes the protected OnClick(EventArgs) found on the object's runtime type, which
        ' raises Click as a user's click would but with no mouse input or focus change.
        oItem.GetType().GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance, Nothing, {GetType(EventArgs)}, Nothing).Invoke(oItem, New Object() {EventArgs.Empty})
    End Sub

End Class
