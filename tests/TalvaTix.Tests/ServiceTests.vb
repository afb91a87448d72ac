Imports Newtonsoft.Json.Linq

''' <summary>
''' The back-end stand-in (stubs/BackEnd, started on a free loopback port with its own data folder) and the
''' handset simulator, with the program's settings pointed at both and a technician logged in.
''' </summary>
Public Class ServiceFixture
    Implements IDisposable

    Public ReadOnly Sim As DeviceSimulator.Simulator
    Public ReadOnly DataDir As String = IO.Path.Combine(IO.Path.GetTempPath(), "svcbackend_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly m_oBackEnd As Process

    Public Sub New()
        Sim = New DeviceSimulator.Simulator(0, 250779, 1115, False, False, 0.08F)
        Sim.Start()
        Environment.SetEnvironmentVariable("DEVICE_SIMULATOR", "127.0.0.1:" & Sim.Port)

        ' The seed, and the steps the back end gives a Quick Service install in the seed's jurisdiction.
        Dim sBin As String = IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../stubs/BackEnd/bin/Debug/net48"))
        Dim oState As JObject = JObject.Parse(IO.File.ReadAllText(IO.Path.Combine(sBin, "seed.json")))
        Dim aSteps As JArray = oState("QSServiceSteps")
        For Each oStep In {Tuple.Create(8, "Clock sync"), Tuple.Create(4, "Calibration"), Tuple.Create(15, "Store client info"), Tuple.Create(13, "Set service date")}
            aSteps.Add(New JObject From {{"QSServiceStepID", oStep.Item1}, {"Name", oStep.Item2}, {"QSServiceID", CInt(PlusDomain.QSServiceID.InstallService)}, {"JurisdictionID", 1}})
        Next
        IO.Directory.CreateDirectory(DataDir)
        IO.File.WriteAllText(IO.Path.Combine(DataDir, "state.json"), oState.ToString())

        Dim oPort As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        oPort.Start()
        Dim iPort As Integer = CType(oPort.LocalEndpoint, Net.IPEndPoint).Port
        oPort.Stop()
        m_oBackEnd = Process.Start(New ProcessStartInfo("mono", "BackEnd.exe --port " & iPort & " --data """ & DataDir & """") With {
            .WorkingDirectory = sBin, .UseShellExecute = False, .RedirectStandardOutput = True})
        Assert.StartsWith("BackEnd listening", m_oBackEnd.StandardOutput.ReadLine())

        Dim sBase As String = "http://127.0.0.1:" & iPort & "/"
        Dim oConfig As Configuration.Configuration = Configuration.ConfigurationManager.OpenExeConfiguration(Configuration.ConfigurationUserLevel.None)
        For Each oSetting In {Tuple.Create("ConfigMode", "TEST", True), Tuple.Create("CryptKey", "test-key", True),
                              Tuple.Create("ClientDataDirectory", IO.Path.Combine(IO.Path.GetTempPath(), "svcclient_" & Guid.NewGuid().ToString("N")), True),
                              Tuple.Create("WebServicesURL", sBase & "LSWebService.svc", False), Tuple.Create("Plus2WebServicesURL", sBase & "Plus2/LSA_Service.asmx", False),
                              Tuple.Create("FileTransferURL", sBase & "files", False)}
            ' Mode, key and folder keep a value another fixture wrote; the addresses are this back end's.
            Dim sValue As String = If(If(oSetting.Item3, oConfig.AppSettings.Settings(oSetting.Item1)?.Value, Nothing), oSetting.Item2)
            oConfig.AppSettings.Settings.Remove(oSetting.Item1)
            oConfig.AppSettings.Settings.Add(oSetting.Item1, sValue)
        Next
        oConfig.Save(Configuration.ConfigurationSaveMode.Modified)
        Configuration.ConfigurationManager.RefreshSection("appSettings")
        If Configuration.ConfigurationManager.AppSettings("WebServicesURL") <> sBase & "LSWebService.svc" Then
            ' Mono's RefreshSection reloads nothing once the settings were read: drop its cached configuration.
            Dim oSystem As Object = GetType(Configuration.ConfigurationManager).GetField("configSystem", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic)?.GetValue(Nothing)
            oSystem?.GetType().GetField("cfg", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)?.SetValue(oSystem, Nothing)
        End If
    End Sub

    ''' <summary>A client logged in as the seeded technician, at the seeded location.</summary>
    Public Function LoggedInClient() As PlusClientData.cClientData
        Dim oClientData As New PlusClientData.cClientData("1.0")
        Assert.Null(oClientData.SetLogin(oClientData.Login("tech", "tech123")))
        Return oClientData
    End Function

    ''' <summary>A handset connected to the simulator.</summary>
    Public Function ConnectedDevice(ByVal oClientData As PlusClientData.IClientData) As PlusDeviceHandler.FC250
        Dim oDevice = CType(PlusDeviceHandler.cDeviceFactory.GetFC250(oClientData, False), PlusDeviceHandler.FC250)
        Assert.True(oDevice.Connect("", "", False, True, True, False))
        Return oDevice
    End Function

    ''' <summary>A table of the back end's stored state.</summary>
    Public Function Rows(ByVal sTable As String) As IEnumerable(Of JObject)
        Return JObject.Parse(IO.File.ReadAllText(IO.Path.Combine(DataDir, "state.json")))(sTable).OfType(Of JObject)()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        m_oBackEnd.Kill()
        Sim.Stop()
    End Sub
End Class

''' <summary>
''' The service jobs of the program against the back-end stand-in and the handset simulator. Runs under Xvfb.
''' </summary>
Public Class ServiceTests
    Implements IClassFixture(Of ServiceFixture)

    Private ReadOnly m_f As ServiceFixture

    Public Sub New(ByVal f As ServiceFixture)
        m_f = f
    End Sub

    <Fact>
    Public Sub QuickServiceInstallRunsItsStepsOnTheUnitAndSavesTheInvoice()
        Dim oClientData As PlusClientData.cClientData = m_f.LoggedInClient()
        Dim oDevice As PlusDeviceHandler.FC250 = m_f.ConnectedDevice(oClientData)
        Const lClientID As Long = 5002, lVehicleID As Long = 500201
        Dim iAppointmentID As Integer = oClientData.LSWebService.QS_CreateApp(lVehicleID, PlusDomain.ServiceID.Install, oClientData.DataWebSession)

        ' The invoice the install opens (fQS_ServiceSelect.CreateInvoice), paid in cash and saved.
        Dim oItems As New PlusBusi.cQuickService.QSInvoiceItems With {.ClientID = lClientID, .PaidToDT = Date.Today, .MonIntvl = 30, .FeeGroupID = 1}
        Using fInvoice As New TalvaTix.fQSInvoice(Nothing, oClientData, PlusDomain.ServiceID.Install, oItems)
            fInvoice.AppointmentID = iAppointmentID
            fInvoice.ClientLocationID = 12
            fInvoice.SerialNumber = oDevice.HandsetSerialNumber
            fInvoice.ClientID = lClientID
            fInvoice.VehicleID = lVehicleID
            fInvoice.NextInvoiceNumber = 1
            fInvoice.Show()
            Application.DoEvents()
            Find(fInvoice, "txtPaymentAmt").Text = "80"
            Click(Find(fInvoice, "butAddPayment"))
            Click(Find(fInvoice, "butSave"))
        End Using
        Dim oInvoice As JObject = m_f.Rows("Invoices").Single(Function(x) CInt(x("AppointmentID")) = iAppointmentID)
        Assert.Equal("Install", CStr(oInvoice("DetailItems")(0)("Description")))

        ' The service the invoice is followed by, with the unit's serials and the client's items.
        Dim oArgs As New PlusDeviceHandler.Device.QuickServiceArgs With {
            .ServiceID = PlusDomain.ServiceID.Install, .ClientID = lClientID, .VehicleID = lVehicleID, .AppointmentID = iAppointmentID, .JurisdictionID = 1, .LocationID = 12,
            .WebUserID = 101, .ClientFirstName = "Sam", .ClientLastName = "Sober", .HandsetSerial = oDevice.HandsetSerialNumber, .RelaySerial = oDevice.RelaySerialNumber,
            .CameraSerial = oDevice.CameraSerialNumber, .IsHandsetOnlyService = True, .ForceCalibration = True, .NextServiceDate = Date.Today.AddDays(30),
            .CalibrationInfo = New SerDeviceComm.cCalibrationProperties With {.Solution = 0.08D, .Tolerance = 0.005D, .DryGasEnable = True}}
        Dim oService As New TalvaTix.QSService(oDevice, oClientData, oArgs, PlusDomain.QSServiceID.InstallService, oClientData.LSWebService, 1, Nothing, True)
        Dim rSteps As List(Of TalvaTix.ServiceStep) = oService.Steps
        Assert.Equal(PlusDeviceHandler.Device.eDeviceReturnValue.SUCCESSFUL, oService.RunService(rSteps, False))

        Assert.All(rSteps, Sub(s) Assert.Equal(TalvaTix.eServiceStepResult.Success, s.Result.Result))
        Assert.Equal(2, CInt(m_f.Rows("Appointments").Single(Function(x) CInt(x("AppointmentID")) = iAppointmentID)("AppointmentStatusID")))
        Assert.Contains(m_f.Rows("Calibrations"), Function(x) CStr(x("Serial")) = oArgs.HandsetSerial AndAlso CBool(x("IsPass")))
        oDevice.Connect("", "", False, True, True, False)
        Assert.Equal(lVehicleID, oDevice.VehicleID)
        Assert.Equal(oArgs.NextServiceDate.Date, oDevice.ServiceDate.Date)
        oDevice.Disconnect()
    End Sub

    Private Shared Function Find(ByVal f As Form, ByVal sName As String) As Control
        Return f.Controls.Find(sName, True).Single()
    End Function

    ' A button of a form not in front cannot be clicked by PerformClick; its Click is raised directly.
    Private Shared Sub Click(ByVal oButton As Control)
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oButton, New Object() {EventArgs.Empty})
    End Sub

End Class
