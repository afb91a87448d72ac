''' <summary>
''' The back-end stand-in (stubs/BackEnd, started on a free loopback port with its own data folder), with the
''' program's settings pointed at it.
''' </summary>
Public Class ServiceFixture
    Implements IDisposable

    ''' <summary>
    ''' Every login, invoice, service, booking and snapshot in the tests uses this one location, so
    ''' the back end's seed data must hold it.
    ''' </summary>
    Public Const k_Location As PlusDomain.LocationID = PlusDomain.LocationID.NEMA_Attleboro
    ''' <summary>
    ''' A new GUID in "N" form (32 hex digits, no hyphens) gives each fixture its own data folder.
    ''' Rows reads state.json from this folder, so one fixture never sees another's stored state.
    ''' </summary>
    Public ReadOnly DataDir As String = IO.Path.Combine(IO.Path.GetTempPath(), "svcbackend_" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' The back end's process is kept here so that Dispose can end it when the fixture goes away.
    ''' </summary>
    Private ReadOnly m_oBackEnd As Process

    Public Sub New()
        ' xUnit builds a class fixture once for all tests of the class that asks for it, so a
        ' single back end serves every test in ServiceTests. True lets an earlier fixture's client
        ' folder stay in the settings.
        m_oBackEnd = StartBackEnd(DataDir, True)
    End Sub

    ''' <summary>Starts stubs/BackEnd on a free port with its data in sDataDir and points the settings at it; the client
    ''' folder is a new one unless bKeepClientFolder and another fixture set one.</summary>
    Public Shared Function StartBackEnd(ByVal sDataDir As String, ByVal bKeepClientFolder As Boolean) As Process
        ' The five ".." steps climb from the test assembly's output folder to the folder that
        ' holds stubs. If the test project's output depth changes, this path must change with it.
        Dim sBin As String = IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../stubs/BackEnd/bin/Debug/net48"))
        ' A listener on port 0 gets a free loopback port from the operating system. Its number is
        ' read and the listener stopped, so that the back end can bind the port itself.
        Dim oPort As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        oPort.Start()
        Dim iPort As Integer = CType(oPort.LocalEndpoint, Net.IPEndPoint).Port
        oPort.Stop()
        ' The back end runs under mono with the port and its data folder. The folder is quoted so
        ' that a temp path with spaces stays one argument. Standard output must be redirected to
        ' read the ready line below, and redirection needs UseShellExecute off.
        Dim oBackEnd As Process = Process.Start(New ProcessStartInfo("mono", "BackEnd.exe --port " & iPort & " --data """ & sDataDir & """") With {
            .WorkingDirectory = sBin, .UseShellExecute = False, .RedirectStandardOutput = True})
        ' ReadLine blocks until the back end prints its first line, so nothing is pointed at it
        ' before it listens. If the process exits first, ReadLine gives Nothing and the assertion
        ' fails.
        Assert.StartsWith("BackEnd listening", oBackEnd.StandardOutput.ReadLine())

        ' The base ends in a slash, so each endpoint below is just appended to it.
        Dim sBase As String = "http://127.0.0.1:" & iPort & "/"
        ' The test host's own application-level configuration file is opened, because
        ' ConfigurationManager.AppSettings is read from it.
        Dim oConfig As Configuration.Configuration = Configuration.ConfigurationManager.OpenExeConfiguration(Configuration.ConfigurationUserLevel.None)
        ' Each tuple is key, fresh value, and whether an existing value wins. ConfigMode and
        ' CryptKey always keep a value already saved. ClientDataDirectory keeps one only when
        ' bKeepClientFolder is True. Otherwise, as with the three addresses, it takes the fresh
        ' value. For example, with bKeepClientFolder False the folder becomes a new svcclient_
        ' path even if one is saved. With True and a saved folder, the saved folder stays.
        For Each oSetting In {Tuple.Create("ConfigMode", "TEST", True), Tuple.Create("CryptKey", "test-key", True),
                              Tuple.Create("ClientDataDirectory", IO.Path.Combine(IO.Path.GetTempPath(), "svcclient_" & Guid.NewGuid().ToString("N")), bKeepClientFolder),
                              Tuple.Create("WebServicesURL", sBase & "LSWebService.svc", False), Tuple.Create("Plus2WebServicesURL", sBase & "Plus2/LSA_Service.asmx", False),
                              Tuple.Create("FileTransferURL", sBase & "files", False)}
            ' Mode, key and folder keep a value another fixture wrote; the addresses are this back end's.
            Dim sValue As String = If(If(oSetting.Item3, oConfig.AppSettings.Settings(oSetting.Item1)?.Value, Nothing), oSetting.Item2)
            ' The old entry is removed before the add, so each key ends with exactly one entry,
            ' holding sValue.
            oConfig.AppSettings.Settings.Remove(oSetting.Item1)
            oConfig.AppSettings.Settings.Add(oSetting.Item1, sValue)
        Next
        ' Saving only the modified sections writes the new appSettings to disk. RefreshSection
        ' then asks the next AppSettings read to load them from the file.
        oConfig.Save(Configuration.ConfigurationSaveMode.Modified)
        Configuration.ConfigurationManager.RefreshSection("appSettings")
        ' Reading back one of the addresses just written shows whether the refresh took effect. It
        ' is compared with this back end's own address.
        If Configuration.ConfigurationManager.AppSettings("WebServicesURL") <> sBase & "LSWebService.svc" Then
            ' Mono's RefreshSection reloads nothing once the settings were read: drop its cached configuration.
            Dim oSystem As Object = GetType(Configuration.ConfigurationManager).GetField("configSystem", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic)?.GetValue(Nothing)
            ' The null-conditional calls make this step do nothing when either private field is
            ' not found. Once the cached object is cleared, the next read of the settings loads
            ' the saved file.
            oSystem?.GetType().GetField("cfg", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)?.SetValue(oSystem, Nothing)
        End If
        ' The caller owns the returned process and must end it; the fixture does so in Dispose.
        Return oBackEnd
    End Function

    ''' <summary>A client logged in as the seeded technician, with the location's data downloaded as the login does.</summary>
    Public Function LoggedInClient() As PlusClientData.cClientData
        ' A new client object on each call keeps one test's session and downloaded data out of the
        ' next.
        Dim oClientData As New PlusClientData.cClientData("1.0")
        ' The test takes a Nothing result from SetLogin as a login that succeeded. Any returned
        ' value fails the test here and is shown in the failure.
        Assert.Null(oClientData.SetLogin(oClientData.Login("tech", "tech123")))
        ' Static data is loaded before the location snapshot, the same order as the login.
        oClientData.GetDataStatic().UpdateStaticData(k_Location, True)
        oClientData.GetDataLocation(k_Location).UpdateSnapshot()
        Return oClientData
    End Function

    ''' <summary>A table of the back end's stored state.</summary>
    Public Function Rows(ByVal sTable As String) As IEnumerable(Of JObject)
        ' The whole state.json file is read again on each call, so the rows match what the back
        ' end has stored at that moment. Only the object entries of the named top-level table are
        ' kept. A table name absent from the file gives Nothing, and the OfType call then fails.
        Return JObject.Parse(IO.File.ReadAllText(IO.Path.Combine(DataDir, "state.json")))(sTable).OfType(Of JObject)()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Killing the process ends the back end at once. Its data folder stays on disk.
        m_oBackEnd.Kill()
    End Sub
End Class

''' <summary>
''' The service jobs of the program against the back-end stand-in and the handset simulator. Runs under Xvfb.
''' </summary>
Public Class ServiceTests
    Implements IClassFixture(Of ServiceFixture), IDisposable

    ''' <summary>
    ''' The shared fixture is injected by xUnit. Its back end and settings live across tests, while
    ''' this class is built anew for each test.
    ''' </summary>
    Private ReadOnly m_f As ServiceFixture
    ''' <summary>A handset on the firmware the back end's repository holds (1116, hs_1116.bin), with no relay or camera.</summary>
    Private ReadOnly m_oSim As New DeviceSimulator.Simulator(0, 250779, 1116, False, False, 0.08F)
    ''' <summary>Message boxes and error messages shown while a test runs: their text; each is closed so that the run goes on.</summary>
    Friend ReadOnly m_rMessages As New List(Of String)
    ''' <summary>
    ''' OnFormsThread creates a new timer for each run on the test's own thread. Because the field
    ''' is declared WithEvents, each assignment connects the new timer's Tick to CloseDialogs.
    ''' </summary>
    Private WithEvents m_tMessages As Timer

    ''' <summary>The event log report's count of events, read when the report viewer opens.</summary>
    Private m_sReportTotalEvents As String

    ''' <summary>
    ''' xUnit makes a new instance for each test, so each test gets its own simulator, message list
    ''' and report count.
    ''' </summary>
    Public Sub New(ByVal f As ServiceFixture)
        m_f = f
        ' The simulator is started before its port is known. After that, device connections made
        ' in the test go to the address in DEVICE_SIMULATOR, which the exchange test changes
        ' partway through.
        m_oSim.Start()
        Environment.SetEnvironmentVariable("DEVICE_SIMULATOR", "127.0.0.1:" & m_oSim.Port)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The simulator is stopped after each test, to match the per-test start in the
        ' constructor.
        m_oSim.Stop()
    End Sub

    ''' <summary>
    ''' Runs a test on a thread of its own, its dialogs closed by a timer of that thread; a test still running after
    ''' 90 s fails instead of hanging. Mono's WindowsFormsSynchronizationContext posts to one control, made by the first
    ''' thread that used it: for the workers of the test's forms and device to report back, it is made on this thread.
    ''' </summary>
    Friend Sub OnFormsThread(ByVal aTest As Action)
        ' An exception thrown on the test thread is held here and thrown again on the calling
        ' thread after the join.
        Dim oError As Exception = Nothing
        ' The private static field is looked up once, outside the thread, and then read and
        ' written from inside it.
        Dim oPostTo As Reflection.FieldInfo = GetType(WindowsFormsSynchronizationContext).GetField("invoke_control", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic)
        Dim oThread As New Threading.Thread(
            Sub()
                ' The earlier control is saved so that it can be put back after the test, leaving
                ' the shared static as it was.
                Dim oPrevious As Object = oPostTo.GetValue(Nothing)
                Dim oControl As New Control()
                oControl.CreateControl()   ' also gives the thread the message queue Mono's timers need
                ' From this point, work that the forms or the device post through the
                ' synchronization context runs on this thread.
                oPostTo.SetValue(Nothing, oControl)
                ' The timer belongs to this thread. Its Tick fires only while the thread pumps
                ' messages, that is in DoEvents or in a modal dialog's own loop, at most every 250
                ' ms.
                m_tMessages = New Timer With {.Interval = 250, .Enabled = True}
                ' The exception is caught rather than left to escape, because an unhandled
                ' exception on this thread would end the whole test process.
                Try
                    aTest()
                Catch ex As Exception
                    oError = ex
                End Try
                ' The timer is disposed and the control restored after the catch, so both happen
                ' whether the test passed or threw.
                m_tMessages.Dispose()
                oPostTo.SetValue(Nothing, oPrevious)
            End Sub) With {.IsBackground = True}
        ' Windows Forms controls and dialogs need a single-threaded apartment, and it must be set
        ' before Start.
        oThread.SetApartmentState(Threading.ApartmentState.STA)
        oThread.Start()
        ' As a background thread, a test that hangs past the timeout cannot keep the test process
        ' alive. The failure message lists the dialogs collected so far.
        Assert.True(oThread.Join(TimeSpan.FromSeconds(90)), "Still running after 90 s. " & String.Join(vbLf, m_rMessages))
        ' Throwing through ExceptionDispatchInfo keeps the original stack trace of the test
        ' thread's exception.
        If oError IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(oError).Throw()
    End Sub

    ''' <summary>
    ''' Runs on each Tick of the test thread's timer. It records and closes message boxes and error
    ''' dialogs, confirms the vehicle check, and takes the report's event count before closing the
    ''' viewer.
    ''' </summary>
    Private Sub CloseDialogs(sender As Object, e As EventArgs) Handles m_tMessages.Tick
        ' The timer is stopped during the sweep, so that a Close or a click that pumps messages
        ' cannot start another sweep inside this one.
        m_tMessages.Stop()
        ' ToList copies the open forms first, because closing a form changes Application.OpenForms
        ' while it is being walked.
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            ' The message box form is matched by type name and its text read from a private field,
            ' since neither is public.
            If f.GetType().Name = "MessageBoxForm" Then
                m_rMessages.Add(CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)?.GetValue(f)))
                f.Close()
            ElseIf TypeOf f Is TalvaTix.fErrorMessage Then
                ' For the error dialog, the full error text is recorded rather than the short one.
                m_rMessages.Add(Find(f, "txtFullError").Text)
                f.Close()
            ElseIf TypeOf f Is TalvaTix.fClientVehicleVerify AndAlso f.Visible Then
                Click(Find(f, "butCorrect"))
            ElseIf TypeOf f Is MelmeVan.fSSRS_ReportViewer Then
                ' The count is taken from the first row of the event log data set's grid before
                ' the viewer is closed. EventLogDownloadedAtTheServiceConsoleReachesTheReport
                ' compares it with the handset's log.
                m_sReportTotalEvents = CStr(ReportGrid(f, "usp_Rpt_EvtLogDetail_Client").Rows(0).Cells("TotalEvents").Value)
                f.Close()
            End If
        Next
        ' The timer is restarted only after every open form has been handled.
        m_tMessages.Start()
    End Sub

    Private Function ConnectedDevice(ByVal oClientData As PlusClientData.IClientData) As PlusDeviceHandler.FC250
        ' The device object is built for the logged-in client. The handset it reaches is the one
        ' DEVICE_SIMULATOR points to at the moment of Connect.
        Dim oDevice = CType(PlusDeviceHandler.cDeviceFactory.GetFC250(oClientData, False), PlusDeviceHandler.FC250)
        ' A connection that fails stops the test here, before any service step depends on the
        ' device.
        Assert.True(oDevice.Connect("", "", False, True, True, False))
        Return oDevice
    End Function

    ''' <summary>
    ''' The service console, shown, with the simulator's handset as the unit it connected and its toolbar set as its
    ''' Connect leaves it (Connect itself takes the device type from the main window).
    ''' </summary>
    Friend Function ServiceConsole(ByVal oClientData As PlusClientData.cClientData) As TalvaTix.fServiceR
        ' No owner window is passed, so the console stands alone, with the given client's data.
        Dim f As New TalvaTix.fServiceR(Nothing, oClientData)
        ' Showing the console and pumping messages lets its loading finish before the private
        ' state below is set.
        f.Show()
        Application.DoEvents()
        Const eMember As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        ' These go in a fixed order: the device, then the connected flag, then the toolbar update.
        ' The toolbar update reads both, so calling it earlier would leave the buttons as for an
        ' unconnected console.
        GetType(TalvaTix.fServiceR).GetProperty("m_oInterlock", eMember).SetValue(f, ConnectedDevice(oClientData))
        GetType(TalvaTix.fServiceR).GetField("m_bConnected", eMember).SetValue(f, True)
        GetType(TalvaTix.fServiceR).GetMethod("ToggleToolbarButtons", eMember).Invoke(f, Nothing)
        Return f
    End Function

    <Fact>
    Public Sub QuickServiceInstallRunsItsStepsOnTheUnitAndSavesTheInvoice()
        OnFormsThread(
            Sub()
                ' Each test logs in anew against the shared back end.
                Dim oClientData As PlusClientData.cClientData = m_f.LoggedInClient()
                Dim oDevice As PlusDeviceHandler.FC250 = ConnectedDevice(oClientData)
                ' These are the client and vehicle of the back end's seed that the invoice, the
                ' service and the assertions refer to.
                Const lClientID As Long = 5002, lVehicleID As Long = 500201
                ' The appointment is created in the back end first. The invoice and the service
                ' both carry its ID, and the assertions find their rows by it.
                Dim iAppointmentID As Integer = oClientData.LSWebService.QS_CreateApp(lVehicleID, PlusDomain.ServiceID.Install, oClientData.DataWebSession)

                ' The invoice the install opens (fQS_ServiceSelect.CreateInvoice), paid in cash and saved.
                Dim oItems As New PlusBusi.cQuickService.QSInvoiceItems With {.ClientID = lClientID, .PaidToDT = Date.Today, .MonIntvl = 30, .FeeGroupID = 1}
                ' Disposing the invoice form at the end of Using closes it once the save is done.
                Using fInvoice As New TalvaTix.fQSInvoice(Nothing, oClientData, PlusDomain.ServiceID.Install, oItems)
                    ' The invoice's appointment, location, serial, client and vehicle are set
                    ' before Show, so the form can use them when it loads.
                    fInvoice.AppointmentID = iAppointmentID
                    fInvoice.ClientLocationID = ServiceFixture.k_Location
                    fInvoice.SerialNumber = oDevice.HandsetSerialNumber
                    fInvoice.ClientID = lClientID
                    fInvoice.VehicleID = lVehicleID
                    fInvoice.NextInvoiceNumber = 1
                    fInvoice.Show()
                    Application.DoEvents()
                    ' Fields are filled in directly and buttons pressed through Click. This raises
                    ' their handlers even when the form is not in front.
                    Find(fInvoice, "txtOdometer").Text = "48210"
                    Find(fInvoice, "txtAdjustmentAmt").Text = "5"
                    Click(Find(fInvoice, "butAddAdjustment"))
                    Find(fInvoice, "txtPaymentAmt").Text = "80"
                    Click(Find(fInvoice, "butAddPayment"))
                    Click(Find(fInvoice, "butSave"))
                End Using
                ' Nothing may have been shown while saving: no message box and no error dialog.
                Assert.Empty(m_rMessages)
                ' Single also checks that the save stored exactly one invoice for this
                ' appointment.
                Dim oInvoice As JObject = m_f.Rows("Invoices").Single(Function(x) CInt(x("AppointmentID")) = iAppointmentID)
                Assert.Equal("Install", CStr(oInvoice("DetailItems")(0)("Description")))
                ' The adjustment counts with its type's sign (a courtesy credit takes 5 off).
                Assert.Equal(-1, CInt(oInvoice("Adjustments").Single()("Factor")))
                ' The vehicle keeps the invoice's odometer: the next service's reading is checked against it.
                oClientData.GetDataLocation(ServiceFixture.k_Location).UpdateSnapshot()
                ' The snapshot was downloaded again just above, so the vehicle read here is the
                ' back end's copy, not a local one.
                Assert.Equal(48210, CInt(oClientData.GetVehicleLocal(lVehicleID, ServiceFixture.k_Location).Odometer))

                ' The service the invoice is followed by, with the unit's serials, the client's items and the location's address.
                Dim oLocation As PlusDataTransfer.cLocationDR = oClientData.GetLocationDR(ServiceFixture.k_Location)
                ' The location's City, State and Zip are joined as "City, ST 12345". The handset,
                ' relay and camera serials come from the connected device. The next service date
                ' is 30 days out, and the handset checks it against this date after the run.
                Dim oArgs As New PlusDeviceHandler.Device.QuickServiceArgs With {
                    .location_address1 = oLocation.Address1, .location_address2 = oLocation.Address2, .location_cityStateZip = oLocation.City & ", " & oLocation.State & " " & oLocation.Zip,
                    .location_phone = oLocation.Phone2, .ClientBrandID = PlusDomain.BrandID.CydeZo, .FirmwareRepo = oClientData.LoginDR.FWRepo,
                    .Options = Newtonsoft.Json.JsonConvert.DeserializeObject(Of SortedDictionary(Of String, Object))(oClientData.LSWebService.QS_GetUnifiedOptionFileForClient(oClientData.DataWebSession, lClientID, 1)),
                    .ServiceID = PlusDomain.ServiceID.Install, .ClientID = lClientID, .VehicleID = lVehicleID, .AppointmentID = iAppointmentID, .JurisdictionID = 1, .LocationID = ServiceFixture.k_Location,
                    .WebUserID = 101, .ClientFirstName = "Sam", .ClientLastName = "Sober", .HandsetSerial = oDevice.HandsetSerialNumber, .RelaySerial = oDevice.RelaySerialNumber,
                    .CameraSerial = oDevice.CameraSerialNumber, .IsHandsetOnlyService = True, .ForceCalibration = True, .NextServiceDate = Date.Today.AddDays(30),
                    .CalibrationInfo = New SerDeviceComm.cCalibrationProperties With {.Solution = 0.08D, .Tolerance = 0.005D, .DryGasEnable = True}}
                ' The service takes the connected device and the client data.
                Dim oService As New TalvaTix.QSService(oDevice, oClientData, oArgs, PlusDomain.QSServiceID.InstallService, oClientData.LSWebService, 1, Nothing, True)
                ' The step list is taken before the run. RunService runs the list it is given and
                ' records each step's outcome on that step, which the assertions read afterwards.
                Dim rSteps As List(Of TalvaTix.ServiceStep) = oService.Steps
                Dim rStatus As New List(Of String)
                ' Status lines and message requests from the service are collected so that a
                ' failed run shows them.
                AddHandler oService.ServiceStatusMessage, Sub(s, e) rStatus.Add(e.message)
                AddHandler oService.MessageBox, Sub(s, e) rStatus.Add(e.message)
                ' The failure text joins the service's own messages with the closed dialogs' text.
                Assert.True(oService.RunService(rSteps, False) = PlusDeviceHandler.Device.eDeviceReturnValue.SUCCESSFUL, String.Join(vbLf, rStatus.Concat(m_rMessages)))

                Assert.Empty(m_rMessages)
                ' Each step, not only the run as a whole, must have ended in Success.
                Assert.All(rSteps, Sub(s) Assert.Equal(TalvaTix.eServiceStepResult.Success, s.Result.Result))
                ' After the service, the appointment's stored status ID must be 2.
                Assert.Equal(2, CInt(m_f.Rows("Appointments").Single(Function(x) CInt(x("AppointmentID")) = iAppointmentID)("AppointmentStatusID")))
                ' A passed calibration must be stored for the handset. Its install row has no
                ' removal date, so it counts as still installed.
                Assert.Contains(m_f.Rows("Calibrations"), Function(x) CStr(x("Serial")) = oArgs.HandsetSerial AndAlso CBool(x("IsPass")))
                Assert.Contains(m_f.Rows("Installs"), Function(x) CStr(x("Serial")) = oArgs.HandsetSerial AndAlso CLng(x("VehicleID")) = lVehicleID AndAlso x("RemDate").Type = JTokenType.Null)
                ' Connecting again reads what the service wrote to the handset: its vehicle and
                ' its next service date, compared by date only.
                oDevice.Connect("", "", False, True, True, False)
                Assert.Equal(lVehicleID, oDevice.VehicleID)
                Assert.Equal(oArgs.NextServiceDate.Date, oDevice.ServiceDate.Date)
                oDevice.Disconnect()
            End Sub)
    End Sub

    <Fact>
    Public Sub QuickServiceInterlockExchangeRemovesTheOldUnitsAndInstallsTheNewOnes()
        ' The installed handset and relay (seed's 0250123/4), and the new ones (0250140/1) plugged in at the Swap device step.
        Dim oOld As New DeviceSimulator.Simulator(0, 250123, 1116, True, False, 0.08F), oNew As New DeviceSimulator.Simulator(0, 250140, 1116, True, False, 0.08F)
        ' Both units run for the whole test. DEVICE_SIMULATOR first points at the old one, so the
        ' first connection reaches it.
        oOld.Start()
        oNew.Start()
        Environment.SetEnvironmentVariable("DEVICE_SIMULATOR", "127.0.0.1:" & oOld.Port)
        OnFormsThread(
            Sub()
                Dim oClientData As PlusClientData.cClientData = m_f.LoggedInClient()
                Const lVehicleID As Long = 500201
                ' The old handset and relay are recorded in the back end as installed on the
                ' vehicle, so the exchange has units to remove.
                oClientData.LSWebService.QS_ProcessInstallChanges(oClientData.DataWebSession, Newtonsoft.Json.JsonConvert.SerializeObject({"0250123", "0250124"}.Select(
                    Function(s) New PlusDataTransfer.cInstallChangeDR With {.Action = PlusDataTransfer.eInstallChangeType.ComponentInstall, .Serial = s, .VehicleID = lVehicleID, .dtChangeDate = Date.Now})), 1)
                ' This connection reaches the old unit, because the variable still points at it.
                Dim oDevice As PlusDeviceHandler.FC250 = ConnectedDevice(oClientData)
                Dim oLocation As PlusDataTransfer.cLocationDR = oClientData.GetLocationDR(ServiceFixture.k_Location)
                ' The handset and relay serials are those of the old unit, the one being
                ' exchanged. The appointment is created in the back end as part of the arguments.
                Dim oArgs As New PlusDeviceHandler.Device.QuickServiceArgs With {
                    .location_address1 = oLocation.Address1, .location_address2 = oLocation.Address2, .location_cityStateZip = oLocation.City, .location_phone = oLocation.Phone2,
                    .Options = Newtonsoft.Json.JsonConvert.DeserializeObject(Of SortedDictionary(Of String, Object))(oClientData.LSWebService.QS_GetUnifiedOptionFileForClient(oClientData.DataWebSession, 5002, 1)),
                    .ClientBrandID = PlusDomain.BrandID.CydeZo, .ClientFirstName = "Sam", .ClientLastName = "Sober", .ServiceID = PlusDomain.ServiceID.Interlock_Exchange, .ClientID = 5002, .VehicleID = lVehicleID, .JurisdictionID = 1, .LocationID = ServiceFixture.k_Location, .WebUserID = 101,
                    .AppointmentID = oClientData.LSWebService.QS_CreateApp(lVehicleID, PlusDomain.ServiceID.Interlock_Exchange, oClientData.DataWebSession), .EventLogServiceID = 3,
                    .HandsetSerial = "0250123", .RelaySerial = "0250124", .CameraSerial = oDevice.CameraSerialNumber, .NextServiceDate = Date.Today.AddDays(30),
                    .CalibrationInfo = New SerDeviceComm.cCalibrationProperties With {.Solution = 0.08D, .Tolerance = 0.005D, .DryGasEnable = True}}
                ' An empty tampering comments record is passed, and the last argument is False
                ' here where the install passed True.
                Dim oService As New TalvaTix.QSService(oDevice, oClientData, oArgs, PlusDomain.QSServiceID.Exchange, oClientData.LSWebService, 1, New PlusDataTransfer.cTamperingCommentsDR(), False)
                ' When the step named "Swap device" reports progress, the variable is switched to
                ' the new simulator. Every connection after that reaches the new unit, as if it
                ' had been plugged in.
                AddHandler oService.UpdateProgress, Sub(s, e) If e.name = "Swap device" Then Environment.SetEnvironmentVariable("DEVICE_SIMULATOR", "127.0.0.1:" & oNew.Port)
                ' Download event log uploads over SFTP, which the fixture leaves unset.
                Dim rSteps As List(Of TalvaTix.ServiceStep) = oService.Steps.Where(Function(x) x.Name <> "Download event log").ToList()
                ' Only the steps kept in rSteps are run. The failure text shows the dialogs
                ' collected.
                Assert.True(oService.RunService(rSteps, False) = PlusDeviceHandler.Device.eDeviceReturnValue.SUCCESSFUL, String.Join(vbLf, m_rMessages))
                oDevice.Disconnect()
                ' Connected again, as the next Quick Service does (fQS_ServiceSelect takes the client's name from it), the new unit gives its client.
                Dim oAgain As PlusDeviceHandler.FC250 = ConnectedDevice(oClientData)
                ' The name the new unit reports must be the client's first and last names joined
                ' by one space.
                Assert.Equal("Sam Sober", oAgain.FirstName & " " & oAgain.LastName)
                oAgain.Disconnect()
            End Sub)
        ' The simulators are stopped only after OnFormsThread has joined the test thread. The back
        ' end's rows are then checked outside that thread.
        oOld.Stop()
        oNew.Stop()
        ' The "02501" prefix covers both the old serials and the new ones on this vehicle, and
        ' excludes other units of the seed.
        Dim rInstalls As List(Of JObject) = m_f.Rows("Installs").Where(Function(x) CLng(x("VehicleID")) = 500201 AndAlso x("Serial").ToString().StartsWith("02501")).ToList()
        ' The removed units have a removal date and the new ones none, each in the order the back
        ' end stored them.
        Assert.Equal({"0250123", "0250124"}, rInstalls.Where(Function(x) x("RemDate").Type <> JTokenType.Null).Select(Function(x) CStr(x("Serial"))))
        Assert.Equal({"0250140", "0250141"}, rInstalls.Where(Function(x) x("RemDate").Type = JTokenType.Null).Select(Function(x) CStr(x("Serial"))))
        ' The new handset must have a passed calibration, which the exchange's steps store.
        Assert.Contains(m_f.Rows("Calibrations"), Function(x) CStr(x("Serial")) = "0250140" AndAlso CBool(x("IsPass")))
    End Sub

    <Fact>
    Public Sub QuickServiceCalculateDaysBillsTheAddedMonitoringDaysAndTheInvoiceSaves()
        OnFormsThread(
            Sub()
                Dim oClientData As PlusClientData.cClientData = m_f.LoggedInClient()
                ' The appointment is made for the seeded vehicle, and the invoice is found by its
                ' ID afterwards.
                Dim iAppointmentID As Integer = oClientData.LSWebService.QS_CreateApp(500201, PlusDomain.ServiceID.Install, oClientData.DataWebSession)
                Dim oItems As New PlusBusi.cQuickService.QSInvoiceItems With {.ClientID = 5002, .PaidToDT = Date.Today, .MonIntvl = 30, .FeeGroupID = 1}
                Using fInvoice As New TalvaTix.fQSInvoice(Nothing, oClientData, PlusDomain.ServiceID.Install, oItems)
                    fInvoice.AppointmentID = iAppointmentID
                    fInvoice.ClientLocationID = ServiceFixture.k_Location
                    fInvoice.SerialNumber = "0250779"
                    fInvoice.ClientID = 5002
                    fInvoice.VehicleID = 500201
                    fInvoice.NextInvoiceNumber = 1
                    fInvoice.Show()
                    Application.DoEvents()
                    Find(fInvoice, "txtOdometer").Text = "48210"
                    ' Monitoring check, 45.00 a day and taxed at 6.25 %: 100.00 buys 2 days.
                    CType(Find(fInvoice, "cbFee"), ComboBox).SelectedValue = 2
                    ' The selected fee is added as a line before the day count is calculated for
                    ' it.
                    Click(Find(fInvoice, "butAddService"))
                    ' At 45.00 × 1.0625 = 47.8125 a day, 100 / 47.8125 ≈ 2.09, which gives 2 whole
                    ' days.
                    Find(fInvoice, "txtCalculateDay").Text = "100"
                    Click(Find(fInvoice, "butCalculateDays"))
                    ' A payment of 200 is more than the billed lines, so the save is not held back
                    ' by an unpaid balance.
                    Find(fInvoice, "txtPaymentAmt").Text = "200"
                    Click(Find(fInvoice, "butAddPayment"))
                    Click(Find(fInvoice, "butSave"))
                End Using
                Assert.Empty(m_rMessages)
                Dim oInvoice As JObject = m_f.Rows("Invoices").Single(Function(x) CInt(x("AppointmentID")) = iAppointmentID)
                ' The count is read from the stored invoice, so it checks what was saved, not only
                ' what the form showed.
                Assert.Equal(2, CInt(oInvoice("DetailItems").Single(Function(d) CStr(d("Description")) = "Monitoring check")("Qty")))
            End Sub)
    End Sub

    <Fact>
    Public Sub QuickServiceLeaseAddedToAMonitoringTakesTheDaysCalculated()
        OnFormsThread(
            Sub()
                Dim oClientData As PlusClientData.cClientData = m_f.LoggedInClient()
                Dim oItems As New PlusBusi.cQuickService.QSInvoiceItems With {.ClientID = 5001, .PaidToDT = Date.Today, .MonIntvl = 30, .FeeGroupID = 2}
                ' The Quick Service monitor's invoice is a scheduled calibration (fQS_ServiceSelect.btnMonitor_Click).
                Using fInvoice As New TalvaTix.fQSInvoice(Nothing, oClientData, PlusDomain.ServiceID.SCHEDULED_CAL, oItems)
                    ' The appointment is created in the back end and set on the form before Show.
                    fInvoice.AppointmentID = oClientData.LSWebService.QS_CreateApp(500101, PlusDomain.ServiceID.SCHEDULED_CAL, oClientData.DataWebSession)
                    fInvoice.ClientLocationID = ServiceFixture.k_Location
                    fInvoice.SerialNumber = "0250130"
                    fInvoice.ClientID = 5001
                    fInvoice.VehicleID = 500101
                    fInvoice.NextInvoiceNumber = 1
                    fInvoice.Show()
                    Application.DoEvents()
                    ' Lease (daily), the location's fee linked to the days of a monitoring; 200.00 buys 3 days of the camera monitoring check (55.00 taxed at 6.25 %).
                    CType(Find(fInvoice, "cbFee"), ComboBox).SelectedValue = 4
                    ' The lease line must be on the invoice before Calculate days can set its
                    ' quantity.
                    Click(Find(fInvoice, "butAddService"))
                    ' At 55.00 × 1.0625 = 58.4375 a day, 200 / 58.4375 ≈ 3.42, which gives 3 whole
                    ' days.
                    Find(fInvoice, "txtCalculateDay").Text = "200"
                    Click(Find(fInvoice, "butCalculateDays"))
                    ' The lines are read from the detail grid's bound items, that is from the form
                    ' before any save.
                    Dim rLines = CType(Find(fInvoice, "dgvDetail"), DataGridView).Rows.Cast(Of DataGridViewRow)().Select(Function(r) CType(r.DataBoundItem, PlusDataTransfer.cInvoiceDetail))
                    Assert.Equal(3, CInt(rLines.Single(Function(d) d.Description = "Lease (daily)").Qty))
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub AppointmentOfAThirtyMinuteServiceEndsThirtyMinutesAfterItsStart()
        OnFormsThread(
            Sub()
                ' The main window is created but never shown. The appointment dialog needs it only
                ' as its owner and as the holder of the client data.
                Dim oMain As New TalvaTix.fMain()
                oMain.m_oClientData = m_f.LoggedInClient()
                ' 09:00 tomorrow, so the slot is never in the past.
                Dim dtBegin As Date = Date.Today.AddDays(1).AddHours(9)
                Using f As New TalvaTix.fAppointment(oMain, oMain.m_oClientData, Nothing, 5002, ServiceFixture.k_Location, PlusDomain.InstallStatusID.Installed)
                    f.VehicleID = 500201
                    f.DefaultDate = dtBegin
                    f.Show()
                    Application.DoEvents()
                    ' Monitoring check: 30 minutes in the location's fee list.
                    CType(Find(f, "cbService"), ComboBox).SelectedValue = CInt(PlusDomain.ServiceID.Monitoring)
                    Dim oCalendar As Control = Find(f, "dcSelTime")
                    ' The calendar's private DateTimeClick delegate is called directly with
                    ' dtBegin, as a click on that time would. This selects the slot without any
                    ' mouse input.
                    CType(oCalendar.GetType().GetField("DateTimeClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(oCalendar), [Delegate]).DynamicInvoke(oCalendar, New ComponentGo.Calendars.DateTimeClickEventArgs(dtBegin, 0))
                    Click(Find(f, "btnSave"))
                    Assert.Empty(m_rMessages)
                    ' With a 30-minute service starting at 09:00, the saved end is 09:30.
                    Assert.Equal(dtBegin.AddMinutes(30), CDate(f.Appointment.EndDT))
                End Using
                ' The main window is disposed by hand, since it is not in a Using block.
                oMain.Dispose()
            End Sub)
    End Sub

    <Fact>
    Public Sub EventLogDownloadedAtTheServiceConsoleReachesTheReport()
        OnFormsThread(
            Sub()
                Dim oClientData As PlusClientData.cClientData = m_f.LoggedInClient()
                ' A new, unique folder for event logs keeps this run's downloads apart from
                ' earlier ones.
                oClientData.SettingsGeneral.EventLogDirAppData = IO.Path.Combine(IO.Path.GetTempPath(), "svclogs_" & Guid.NewGuid().ToString("N"))
                Using f As TalvaTix.fServiceR = ServiceConsole(oClientData)
                    ' The download opens the report viewer. CloseDialogs reads that viewer's
                    ' TotalEvents and closes it.
                    Click(ToolItem(f, "tbutDownloadEventlog"))
                    Assert.Empty(m_rMessages)
                    ' The handset's event count is compared as text with the value taken from the
                    ' report's grid.
                    Assert.Equal(m_oSim.Handset.EventLog.Count.ToString(), m_sReportTotalEvents)
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub ConsoleInstallForAClientWithNoOptionsOnFileKeepsTheUnifiedBreathVolume()
        OnFormsThread(
            Sub()
                Dim oClientData As PlusClientData.cClientData = m_f.LoggedInClient()
                ' A unique event log folder is set, as in the other console tests.
                oClientData.SettingsGeneral.EventLogDirAppData = IO.Path.Combine(IO.Path.GetTempPath(), "svclogs_" & Guid.NewGuid().ToString("N"))
                Using f As TalvaTix.fServiceR = ServiceConsole(oClientData)
                    Const eMember As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
                    Dim oForm As Type = GetType(TalvaTix.fServiceR)
                    ' The location must be set before the options are looked up and reviewed.
                    f.ClientLocationID = ServiceFixture.k_Location
                    ' Client 5002 has no options on file; the install takes the console's option set and then saves what changed.
                    oForm.GetMethod("GetOptionFilePath", eMember).Invoke(f, New Object() {5002L, 500201L})
                    ' The options are reviewed after the file path is set, and the install uses
                    ' the form's private option and device settings objects that this leaves.
                    oForm.GetMethod("ReviewClientOptions", eMember).Invoke(f, Nothing)
                    Dim oDevice = CType(oForm.GetProperty("m_oInterlock", eMember).GetValue(f), PlusDeviceHandler.FC250)
                    ' The install writes those options to the handset. After that the console
                    ' saves what changed.
                    Assert.Equal(PlusDeviceHandler.Device.eDeviceReturnValue.Success, oDevice.Install(New PlusDeviceHandler.Device.cIIDInstallObjs With {.iClientID = 5002, .iVehicleID = 500201,
                        .oClientOptions = CType(oForm.GetField("m_oClientOption", eMember).GetValue(f), LSA_DeviceCommon.cClientOptionDR),
                        .oDeviceOptions = CType(oForm.GetField("m_oDeviceSettings", eMember).GetValue(f), LSA_DeviceCommon.cDeviceOptionDR)}))
                    ' The save comes after the install, as the console does it.
                    oForm.GetMethod("SaveClientOption", eMember).Invoke(f, Nothing)
                    ' The unified option set's breath volume, 1.5 L, stays on the unit.
                    Assert.Equal(15, CInt(oDevice.DownloadClientOptions().FlowAmount))
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub ConsoleServiceAfterAnotherOfTheSessionTakesTheVehiclesNewOdometerAsThePreviousReading()
        OnFormsThread(
            Sub()
                ' Logged in anew; the vehicle is changed below, only after this login.
                Dim oClientData As PlusClientData.cClientData = m_f.LoggedInClient()
                ' A service after the login leaves reading 41250 on the vehicle (the vehicle as fInvoice saves it for a swap).
                Dim oVehicle As PlusBusi.cVehicle = oClientData.GetVehicleLocal(500201, ServiceFixture.k_Location)
                ' The reading is changed on the local vehicle. It is then saved to the manifest
                ' and synced, so the back end holds it before the console opens.
                oVehicle.Odometer = "41250"
                oClientData.GetManifestWork().SaveManifestObject(PlusBusi.ManifestItemType.Vehicle, oVehicle)
                ' Completing the manifest sends the saved vehicle to the back end.
                oClientData.GetManifestWork().CompleteManifestAndSync()
                ' The console opens after the sync.
                Using f As TalvaTix.fServiceR = ServiceConsole(oClientData)
                    Const eMember As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
                    ' The client ID field is a Long, so it is set with a Long value.
                    GetType(TalvaTix.fServiceR).GetField("m_iClientID", eMember).SetValue(f, 5002L)
                    ' The next service's client and vehicle check, confirmed, gives the reading the invoice checks the new one against.
                    Assert.True(CBool(GetType(TalvaTix.fServiceR).GetMethod("VerifyClientDlg", eMember).Invoke(f, New Object() {500201L})))
                    ' The console takes the vehicle's newest reading, not the one downloaded at
                    ' login.
                    Assert.Equal(41250, CInt(GetType(TalvaTix.fServiceR).GetField("m_iOdometer", eMember).GetValue(f)))
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub CalibrationAtTheServiceConsoleIsSavedForTheBackEnd()
        OnFormsThread(
            Sub()
                Dim oClientData As PlusClientData.cClientData = m_f.LoggedInClient()
                ' The solution value set here is the calibration result the back end must later
                ' show.
                oClientData.SettingsGeneral.SolutionValue = 80
                Using f As TalvaTix.fServiceR = ServiceConsole(oClientData)
                    ' The menu item is clicked through its protected OnClick, since the menu is
                    ' not open.
                    Click(ToolItem(f, "tsmiDebugCalibration_Calibrate"))
                    Assert.Empty(m_rMessages)
                    ' The calibration reaches the back end only when the manifest is completed and
                    ' synced.
                    oClientData.GetManifestWork().CompleteManifestAndSync()
                    ' The stored row must be for the simulator's handset serial, with a result of
                    ' 80 and a pass.
                    Assert.Contains(m_f.Rows("Calibrations"), Function(x) CStr(x("Serial")) = "0250779" AndAlso CInt(x("Result")) = 80 AndAlso CBool(x("IsPass")))
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub InventoryReceiveConnectsTheOlderUnitAndStocksItAtTheLocation()
        OnFormsThread(
            Sub()
                ' The variable sets the serial the older unit reports. It is cleared right after
                ' Connect, before the assertion, so a failed connect cannot leave it set for later
                ' tests.
                Environment.SetEnvironmentVariable("SERIAL_DEVICE_SERIAL", "FC100123")
                Using f As New TalvaTix.fInventoryReceive(Nothing, m_f.LoggedInClient())
                    f.Show()
                    Const eMember As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
                    ' The form's private interlock object is used for the connection, as the form
                    ' would use it.
                    Dim oInterlock As TalvaTix.cLSAXR = CType(GetType(TalvaTix.fInventoryReceive).GetProperty("m_oInterlock", eMember).GetValue(f), TalvaTix.cLSAXR)
                    Dim bConnected As Boolean = oInterlock.Connect("COM1", "FC100123", IO.Path.GetTempPath())
                    Environment.SetEnvironmentVariable("SERIAL_DEVICE_SERIAL", Nothing)
                    Assert.True(bConnected)
                    ' OnConnect is called as if the form had seen the connection itself, so it
                    ' fills in the connected unit.
                    GetType(TalvaTix.fInventoryReceive).GetMethod("OnConnect", eMember).Invoke(f, Nothing)
                    Click(Find(f, "butReceive"))
                End Using
                ' The one dialog shown must be the receive confirmation, with exactly this text.
                Assert.Equal({"Inventoryisreceived"}, m_rMessages)
                ' The unit must now exist in the back end, with status ID 1.
                Assert.Equal(1, CInt(m_f.Rows("Units").Single(Function(x) CStr(x("Serial")) = "FC100123")("UnitStatusID")))
            End Sub)
    End Sub

    ''' <summary>
    ''' The search goes through all nested children. Single fails the test when no control, or more
    ''' than one, has the name.
    ''' </summary>
    Friend Shared Function Find(ByVal f As Control, ByVal sName As String) As Control
        Return f.Controls.Find(sName, True).Single()
    End Function

    Friend Shared Function ToolItem(ByVal f As Form, ByVal sName As String) As ToolStripItem
        ' The item is read from the form's private field named with a leading underscore before
        ' the item's name. It fails when no such field exists.
        Return CType(f.GetType().GetField("_" & sName, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f), ToolStripItem)
    End Function

    ''' <summary>The grid of the report viewer's page for the data set, brought to the front.</summary>
    Private Shared Function ReportGrid(ByVal f As Form, ByVal sDataSet As String) As DataGridView
        ' Exactly one tab page must be titled with the data set's name.
        Dim oPage As TabPage = Descendants(f).OfType(Of TabPage)().Single(Function(p) p.Text = sDataSet)
        ' Selecting the page and pumping messages lets its contents be created before the grid is
        ' looked up.
        CType(oPage.Parent, TabControl).SelectedTab = oPage
        Application.DoEvents()
        ' The first grid found in the page's descendants is returned.
        Return Descendants(oPage).OfType(Of DataGridView)().First()
    End Function

    Private Shared Function Descendants(ByVal oParent As Control) As IEnumerable(Of Control)
        ' Walks the tree lazily in depth-first order, each control coming before its own
        ' descendants. It is re-walked each time it is enumerated.
        Return oParent.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(Descendants(c)))
    End Function

    ' A control or menu item of a form not in front cannot be clicked by PerformClick; its Click is raised directly.
    Friend Shared Sub Click(ByVal oItem As Object)
        ' The protected OnClick that takes EventArgs is looked up on the item's runtime type,
        ' which works for both controls and tool strip items.
        oItem.GetType().GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance, Nothing, {GetType(EventArgs)}, Nothing).Invoke(oItem, New Object() {EventArgs.Empty})
    End Sub

    <Fact>
    Public Sub ConsoleStatusLineShowsTheFirstFiftyCharactersOfALongDeviceMessage()
        OnFormsThread(
            Sub()
                Using f As TalvaTix.fServiceR = ServiceConsole(m_f.LoggedInClient())
                    Const eMember As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
                    ' A 70-character message: 50 "a" characters followed by 20 "b" characters.
                    Dim sMessage As String = New String("a"c, 50) & New String("b"c, 20)
                    ' The String overload of InterlockStatus is picked by its parameter types,
                    ' since a lookup by name alone could match more than one.
                    GetType(TalvaTix.fServiceR).GetMethod("InterlockStatus", eMember, Nothing, {GetType(String)}, Nothing).Invoke(f, New Object() {sMessage})
                    ' All 20 "b" characters must be cut off, leaving exactly the first 50.
                    Assert.Equal(New String("a"c, 50), Find(f, "lblUnitStatus").Text)
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub ComplianceLettersOfARemovalAndAReinstallSavedTogetherAreBothKept()
        OnFormsThread(
            Sub()
                Dim oClientData As PlusClientData.cClientData = m_f.LoggedInClient()
                ' The folder is created here, unlike the test below, so the letters can be
                ' written.
                oClientData.SettingsGeneral.EventLogDirAppData = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "svcletters_" & Guid.NewGuid().ToString("N"))).FullName
                Using f As TalvaTix.fServiceR = ServiceConsole(oClientData)
                    Const eMember As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
                    ' The save method takes the list of paths, the letter's bytes and a third
                    ' argument, passed here as Nothing.
                    Dim oSave As Reflection.MethodInfo = GetType(TalvaTix.fServiceR).GetMethod("SaveServicingComplianceDocs", eMember)
                    Dim rPdfs As New List(Of String)
                    ' A company changeout saves the removal's letter and then the reinstall's, as a rule within one second.
                    oSave.Invoke(f, New Object() {rPdfs, New Byte() {1, 1, 1, 1}, Nothing})
                    oSave.Invoke(f, New Object() {rPdfs, New Byte() {2, 2}, Nothing})
                    ' Two distinct paths mean the second save did not reuse, and so overwrite, the
                    ' first letter's file.
                    Assert.Equal(2, rPdfs.Distinct().Count())
                    ' Each path holds its own letter, in the order they were saved.
                    Assert.Equal({1, 1, 1, 1}, IO.File.ReadAllBytes(rPdfs(0)).Select(Function(b) CInt(b)))
                    Assert.Equal({2, 2}, IO.File.ReadAllBytes(rPdfs(1)).Select(Function(b) CInt(b)))
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub ComplianceLetterThatCouldNotBeSavedIsNotListedForViewing()
        OnFormsThread(
            Sub()
                Dim oClientData As PlusClientData.cClientData = m_f.LoggedInClient()
                ' The letters' folder does not exist, so the letter cannot be written.
                oClientData.SettingsGeneral.EventLogDirAppData = IO.Path.Combine(IO.Path.GetTempPath(), "svcletters_" & Guid.NewGuid().ToString("N"))
                Using f As TalvaTix.fServiceR = ServiceConsole(oClientData)
                    Const eMember As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
                    Dim rPdfs As New List(Of String)
                    ' The folder set above was never created, so the write fails.
                    GetType(TalvaTix.fServiceR).GetMethod("SaveServicingComplianceDocs", eMember).Invoke(f, New Object() {rPdfs, New Byte() {1, 2, 3}, Nothing})
                    ' A letter that was not written adds no path to the list.
                    Assert.Empty(rPdfs)
                End Using
            End Sub)
    End Sub

    ''' <summary>The current time rounded down to the quarter hour, where the dialogs start looking for a free bay.</summary>
    Private Shared Function QuarterHourNow() As Date
        ' Integer division of the ticks by the ticks in 15 minutes, then multiplying back, drops
        ' any part of a quarter hour. For example, 10:47:30 gives 10:45:00.
        Return New Date((Date.Now.Ticks \ TimeSpan.FromMinutes(15).Ticks) * TimeSpan.FromMinutes(15).Ticks)
    End Function

    ''' <summary>A booking of client 5002 in a bay of the location (bays 1 and 2), stored in the back end.</summary>
    Private Shared Sub Book(ByVal oClientData As PlusClientData.cClientData, ByVal iBayID As Integer, ByVal dtBegin As Date, ByVal dtEnd As Date)
        ' The booking is stored straight in the back end, as a scheduled monitoring check for the
        ' seeded client and vehicle. Dialogs see it only after a snapshot or their own lookup.
        oClientData.LSWebService.CreateAppointment(oClientData.DataWebSession, 1, New PlusDataTransfer.cAppointmentDR With {
            .ClientID = 5002, .VehicleID = 500201, .BayID = iBayID, .ServiceID = PlusDomain.ServiceID.Monitoring, .BeginDT = dtBegin, .EndDT = dtEnd,
            .AppointmentStatusID = PlusDomain.AppointmentStatusID.Scheduled, .Note = ""}, 101)
    End Sub

    ''' <summary>The appointment the dialog made on Load.</summary>
    Private Shared Function NewAppointment(ByVal f As Form) As PlusBusi.cAppointment
        ' The appointment is read from the dialog's private field, which its Load fills in.
        Return CType(f.GetType().GetField("m_oAppointment", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f), PlusBusi.cAppointment)
    End Function

    <Fact>
    Public Sub NewAppointmentIsNotPlacedOverBookingsStillRunning()
        OnFormsThread(
            Sub()
                Dim oMain As New TalvaTix.fMain()
                oMain.m_oClientData = m_f.LoggedInClient()
                ' Both bays are taken from before the current quarter hour until an hour after it.
                Dim dtEnd As Date = QuarterHourNow().AddHours(1)
                For Each iBayID As Integer In {1, 2}
                    ' Each booking starts at the later of 15 minutes before the quarter hour and
                    ' midnight today, so it never starts yesterday. For example, at 00:05 the
                    ' quarter hour is 00:00 and 15 minutes before is 23:45 yesterday, so 00:00 is
                    ' used.
                    Book(oMain.m_oClientData, iBayID, {QuarterHourNow().AddMinutes(-15), Date.Today}.Max(), dtEnd)
                Next
                ' The snapshot is downloaded again, so the dialog sees the two new bookings.
                oMain.m_oClientData.GetDataLocation(ServiceFixture.k_Location).UpdateSnapshot()
                ' No default date is set, so the dialog picks the first free slot itself on Load.
                Using f As New TalvaTix.fAppointment(oMain, oMain.m_oClientData, Nothing, 5002, ServiceFixture.k_Location, PlusDomain.InstallStatusID.Installed)
                    f.Show()
                    Application.DoEvents()
                    Dim oAppt As PlusBusi.cAppointment = NewAppointment(f)
                    ' The new appointment must start no earlier than the end of both bookings, in
                    ' whichever bay it lands.
                    Assert.True(CDate(oAppt.BeginDT) >= dtEnd, "Placed in bay " & oAppt.BayID & " at " & CDate(oAppt.BeginDT).ToString("HH:mm"))
                End Using
                oMain.Dispose()
            End Sub)
    End Sub

    <Fact>
    Public Sub HmuAppointmentIsNotPlacedInABayBookedAtTheCurrentQuarterHour()
        OnFormsThread(
            Sub()
                Dim oMain As New TalvaTix.fMain()
                oMain.m_oClientData = m_f.LoggedInClient()
                Dim dtBegin As Date = QuarterHourNow()
                ' Bay 1 is booked from the current quarter hour for one hour, with no snapshot
                ' taken afterwards.
                Book(oMain.m_oClientData, 1, dtBegin, dtBegin.AddHours(1))
                Using f As New TalvaTix.fHmuAppointment(oMain, oMain.m_oClientData, 5002, ServiceFixture.k_Location, 1)
                    f.Show()
                    Application.DoEvents()
                    Dim oAppt As PlusBusi.cAppointment = NewAppointment(f)
                    ' Any bay other than 1 passes, and so does bay 1 from the end of the booking
                    ' on.
                    Assert.False(oAppt.BayID = 1 AndAlso CDate(oAppt.BeginDT) < dtBegin.AddHours(1), "Placed in bay 1 at " & CDate(oAppt.BeginDT).ToString("HH:mm"))
                End Using
                oMain.Dispose()
            End Sub)
    End Sub

    <Fact>
    Public Sub CapitalQTypedInTheAppointmentNoteLeavesTheChosenSlot()
        OnFormsThread(
            Sub()
                Dim oMain As New TalvaTix.fMain()
                oMain.m_oClientData = m_f.LoggedInClient()
                ' 10:00 two days ahead, a slot no test books.
                Dim dtBegin As Date = Date.Today.AddDays(2).AddHours(10)
                Using f As New TalvaTix.fAppointment(oMain, oMain.m_oClientData, Nothing, 5002, ServiceFixture.k_Location, PlusDomain.InstallStatusID.Installed)
                    f.Show()
                    Application.DoEvents()
                    Dim oCalendar As Control = Find(f, "dcSelTime")
                    ' The calendar is clicked at dtBegin through its private delegate, which sets
                    ' the slot the note typing must keep.
                    CType(oCalendar.GetType().GetField("DateTimeClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(oCalendar), [Delegate]).DynamicInvoke(oCalendar, New ComponentGo.Calendars.DateTimeClickEventArgs(dtBegin, 0))
                    ' Typed as the window system delivers it: a WM_CHAR message to the note box for each key.
                    Dim oNote As Control = Find(f, "txtNote")
                    For Each c As Char In "Quarterly check"
                        ' Each character goes to the note box's own WndProc, with its character
                        ' code as wParam and the box's handle, as the window system would send it.
                        GetType(TextBoxBase).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oNote, {Message.Create(oNote.Handle, &H102, New IntPtr(AscW(c)), IntPtr.Zero)})
                    Next
                    ' Pumping after the typing lets anything the keys caused run before the
                    ' checks.
                    Application.DoEvents()
                    ' The whole text must arrive, capital Q included, and the chosen slot must
                    ' stay unchanged.
                    Assert.Equal("Quarterly check", oNote.Text)
                    Assert.Equal(dtBegin, CDate(NewAppointment(f).BeginDT))
                End Using
                oMain.Dispose()
            End Sub)
    End Sub

    <Fact>
    Public Sub ClientIDWithADecimalPointIsNotSetOnTheHandset()
        OnFormsThread(
            Sub()
                Dim oClientData As PlusClientData.cClientData = m_f.LoggedInClient()
                ' The device is created but not connected, so only its ClientID property is
                ' involved.
                Dim oDevice = CType(PlusDeviceHandler.cDeviceFactory.GetFC250(oClientData, False), PlusDeviceHandler.FC250)
                ' 5002 is set first, so an ID that does get through would show as a change.
                oDevice.ClientID = 5002
                Using f As New TalvaTix.fSetClientID(oDevice, oClientData, TalvaTix.fSetClientID.eSetType.CLIENT)
                    ' Eleven characters, but not eleven digits.
                    ServiceTests.Find(f, "txtClientID").Text = "1234567890."
                    ' The save handler is called directly, as the dialog's Save would call it.
                    f.onSaveClick()
                End Using
                ' The ID must still be 5002, showing that the entered value was rejected.
                Assert.Equal(5002L, oDevice.ClientID)
            End Sub)
    End Sub

    <Fact>
    Public Sub OfflineClientEnrollListsTheFeeGroupsOfTheChosenTypeByName()
        OnFormsThread(
            Sub()
                Dim oClientData As PlusClientData.cClientData = m_f.LoggedInClient()
                Using f As New TalvaTix.fClientEnroll(Nothing, oClientData)
                    ' Shown with its client lists bound and the location's fee groups as its Load keeps them (the rest of the Load is left out).
                    Const eMember As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
                    ' A delegate with the same target and method as the form's own Load handler is
                    ' built, so that RemoveEventHandler finds and removes that handler. Show then
                    ' runs without it.
                    GetType(Form).GetEvent("Load").RemoveEventHandler(f, [Delegate].CreateDelegate(GetType(EventHandler), f, GetType(TalvaTix.fClientEnroll).GetMethod("fClientEnroll_Load", eMember)))
                    f.Show()
                    ' The fee groups are set after Show, in the field the Load would fill, before
                    ' the drop-downs are bound.
                    GetType(TalvaTix.fClientEnroll).GetField("m_feeGroups", eMember).SetValue(f, oClientData.GetDataStatic().GetFeeGroupListByLocation(ServiceFixture.k_Location))
                    GetType(TalvaTix.fClientEnroll).GetMethod("BindClientDropDowns", eMember).Invoke(f, Nothing)
                    ' Choosing fee group type 4 makes the fee group list show only the groups of
                    ' that type.
                    CType(Find(f, "cbFeeGroupType"), ComboBox).SelectedValue = 4
                    Dim cb As ComboBox = CType(Find(f, "cbFeeGroup"), ComboBox)
                    ' The list must be the "none" entry from the language resources, followed by
                    ' the groups' names, read as the combo box displays them.
                    Assert.Equal({oClientData.LangResource.GetTextC(PlusResource.ResTextClient.ClientFeeGroupNone), "Standard", "Camera"}, cb.Items.Cast(Of Object)().Select(Function(x) cb.GetItemText(x)))
                End Using
            End Sub)
    End Sub

End Class
