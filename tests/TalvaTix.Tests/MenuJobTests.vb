''' <summary>
''' The main window's menu jobs (File › Settings, Debug, Change Solution, Help › Welcome, Manual Event Log Upload), the periodic sync's log upload and
''' PlusClientHelper's presenters with their views, against the back-end stand-in and the handset simulator, on the
''' forms thread of ServiceTests. Runs under Xvfb.
''' </summary>
Public Class MenuJobTests
    Implements IClassFixture(Of ServiceFixture), IDisposable

    ''' <summary>
    ''' The shared fixture. Tests take the logged-in client from it, read the back end's stored rows
    ''' with Rows, and find the saved files under DataDir.
    ''' </summary>
    Private ReadOnly m_f As ServiceFixture
    ''' <summary>The forms thread and the closed dialogs' texts.</summary>
    Private ReadOnly m_oService As ServiceTests
    ''' <summary>A handset the back end holds in stock at the location (0250123), on the repository's firmware.</summary>
    Private ReadOnly m_oSim As New DeviceSimulator.Simulator(0, 250123, 1116, False, False, 0.08F)

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own ServiceTests and a
    ''' started simulator, and Dispose undoes both after the test.
    ''' </summary>
    Public Sub New(ByVal f As ServiceFixture)
        m_f = f
        ' Built over the same fixture. Its OnFormsThread runs each test body, and every test
        ' checks its m_rMessages list.
        m_oService = New ServiceTests(f)
        m_oSim.Start()
        ' Points DEVICE_SIMULATOR at this simulator's loopback port. The test that starts a second
        ' simulator sets this value back in its Finally.
        Environment.SetEnvironmentVariable("DEVICE_SIMULATOR", "127.0.0.1:" & m_oSim.Port)
    End Sub

    ''' <summary>
    ''' Stops the simulator before ServiceTests is disposed, after each test.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        m_oSim.Stop()
        m_oService.Dispose()
    End Sub

    ''' <summary>
    ''' The main window, shown, logged in as the seeded technician, its device type list made as the login makes it;
    ''' its Load (the program's start: login, update, offline data) is left out.
    ''' </summary>
    Private Function LoggedInMain() As TalvaTix.fMain
        ' Private instance members: the Load handler, InitializecbxDevice and the web service
        ' field are all reached through reflection.
        Const eMember As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        ' The object initializer sets the client data after the constructor has run and before
        ' anything is shown.
        Dim oMain As New TalvaTix.fMain() With {.m_oClientData = m_f.LoggedInClient()}
        ' Builds a delegate with the same target and method as the one wired to Load and removes
        ' it, so Show below skips fMain_Load. Delegates with equal target and method compare
        ' equal, which is why the removal matches. If no such handler is attached, the removal
        ' silently does nothing.
        GetType(Form).GetEvent("Load").RemoveEventHandler(oMain, [Delegate].CreateDelegate(GetType(EventHandler), oMain, GetType(TalvaTix.fMain).GetMethod("fMain_Load", eMember)))
        ' Fills cbxDevice, whose SelectedValue the Debug tests set to a device type, in the same
        ' way the login would have.
        GetType(TalvaTix.fMain).GetMethod("InitializecbxDevice", eMember).Invoke(oMain, Nothing)
        oMain.Show()
        ' Lets pending messages run so the shown window's controls exist before a test reaches
        ' them.
        Application.DoEvents()
        Return oMain
    End Function

    ''' <summary>While it runs, each open dialog of type T is handed to aAct, which closes it.</summary>
    Private Shared Function OnDialog(Of T As Form)(ByVal aAct As Action(Of T)) As Timer
        ' A forms Timer, so Tick runs on the forms thread whenever its message loop pumps,
        ' including while a dialog is open. It fires every 250 ms until the caller's Using
        ' disposes it.
        Dim tDialog As New Timer With {.Interval = 250, .Enabled = True}
        ' ToList copies the open forms first, so aAct can close a form without changing the
        ' collection being walked.
        AddHandler tDialog.Tick, Sub() Application.OpenForms.OfType(Of T)().ToList().ForEach(aAct)
        Return tDialog
    End Function

    ''' <summary>The Debug window connected to the simulator's handset with its Connect button, as the 250 series.</summary>
    Private Function ConnectedDebug(ByVal oMain As TalvaTix.fMain) As TalvaTix.fDebug
        ' A bottle of the location's solution opened today: the window asks for no other.
        oMain.m_oClientData.SettingsGeneral.SolutionValue = oMain.m_oClientData.GetLocationDR(ServiceFixture.k_Location).SolutionValue
        ' Together with the solution value above, this means the window asks for no other
        ' solution.
        oMain.m_oClientData.SettingsGeneral.SolutionOpenDT = Date.Now
        ' The combo's values are the type's integer written as a string, so the enum is converted
        ' to Integer and then to String.
        CType(ServiceTests.Find(oMain, "cbxDeviceType"), ComboBox).SelectedValue = CStr(CInt(PlusDomain.DeviceTypeID.ND_Ser250))
        Dim f As New TalvaTix.fDebug(oMain, oMain.m_oClientData)
        f.Show()
        Application.DoEvents()
        ServiceTests.Click(ServiceTests.Find(f, "butConnect"))
        Assert.Empty(m_oService.m_rMessages)
        Return f
    End Function

    <Fact>
    Public Sub SettingsSavedAreReadBackAtTheNextStart()
        m_oService.OnFormsThread(
            Sub()
                Dim oMain As TalvaTix.fMain = LoggedInMain()
                ' The settings file shared with the other tests. Its path and original text
                ' (Nothing if it is missing) are kept so the Finally can put it back.
                Dim sFile As String = oMain.m_oClientData.SettingsGeneral.FilePath
                Dim sBefore As String = If(IO.File.Exists(sFile), IO.File.ReadAllText(sFile), Nothing)
                ' A unique folder name, so the value read back can only come from this save.
                Dim sLogDir As String = IO.Path.Combine(IO.Path.GetTempPath(), "menulogs_" & Guid.NewGuid().ToString("N"))
                Try
                    ' Using disposes the first dialog after Save, before a second client reads the
                    ' file.
                    Using f As New TalvaTix.fSettingsGeneral(oMain, oMain.m_oClientData)
                        f.Show()
                        Application.DoEvents()
                        CType(ServiceTests.Find(f, "cboLanguage"), ComboBox).Text = "French"
                        ServiceTests.Find(f, "cboHandsetComm").Text = "USB"
                        ServiceTests.Find(f, "txtLogDirectory").Text = sLogDir
                        ServiceTests.Click(ServiceTests.Find(f, "butSave"))
                    End Using
                    ' The next start's client reads them, and the dialog shows them.
                    Using f As New TalvaTix.fSettingsGeneral(oMain, New PlusClientData.cClientData("1.0"))
                        f.Show()
                        Application.DoEvents()
                        Assert.Equal("French", ServiceTests.Find(f, "cboLanguage").Text)
                        Assert.Equal("USB", ServiceTests.Find(f, "cboHandsetComm").Text)
                        ' The stored directory comes back with a trailing backslash appended, so
                        ' the expected value adds one.
                        Assert.Equal(sLogDir & "\", ServiceTests.Find(f, "txtLogDirectory").Text)
                    End Using
                    ' Neither save nor reload showed any dialog.
                    Assert.Empty(m_oService.m_rMessages)
                Finally
                    ' The client folder is shared with the other tests: its settings are put back.
                    If sBefore Is Nothing Then IO.File.Delete(sFile) Else IO.File.WriteAllText(sFile, sBefore)
                End Try
                ' The main window is disposed outside the Try. The settings file is restored
                ' whether or not the asserts pass.
                oMain.Dispose()
            End Sub)
    End Sub

    <Fact>
    Public Sub DebugCalibrationOfTheConnectedHandsetIsSavedForTheBackEnd()
        m_oService.OnFormsThread(
            Sub()
                Dim oMain As TalvaTix.fMain = LoggedInMain()
                ' ConnectedDebug has already clicked Connect and checked that no message appeared.
                ' The Using disposes the window after the calibration.
                Using f As TalvaTix.fDebug = ConnectedDebug(oMain)
                    ServiceTests.Click(ServiceTests.ToolItem(f, "tsmiDebugCalibration_Calibrate"))
                End Using
                Assert.Empty(m_oService.m_rMessages)
                ' Calibrations reach the back end only through this manifest completion and sync,
                ' so the row below appears only after it.
                oMain.m_oClientData.GetManifestWork().CompleteManifestAndSync()
                ' Expects a stored row for the connected handset with result 80 and IsPass set.
                Assert.Contains(m_f.Rows("Calibrations"), Function(x) CStr(x("Serial")) = "0250123" AndAlso CInt(x("Result")) = 80 AndAlso CBool(x("IsPass")))
                oMain.Dispose()
            End Sub)
    End Sub

    <Fact>
    Public Sub EngineRunTypeSavedInItsViewIsWrittenToTheHandset()
        m_oService.OnFormsThread(
            Sub()
                Dim oMain As TalvaTix.fMain = LoggedInMain()
                Dim f As TalvaTix.fDebug = ConnectedDebug(oMain)
                ' While the timer runs, each engine run type dialog opened by the menu item is set
                ' to TACH with a minimum of 1200 and saved. The Using stops the timer once the
                ' click returns.
                Using OnDialog(Of TalvaTix.fEngineRunType)(
                    Sub(v)
                        CType(ServiceTests.Find(v, "cbEngineRunType"), ComboBox).SelectedItem = PlusDeviceHandler.FC250.eEngineRunType.TACH
                        CType(ServiceTests.Find(v, "nudMinTach"), NumericUpDown).Value = 1200
                        ServiceTests.Click(ServiceTests.Find(v, "butSave"))
                    End Sub)
                    ServiceTests.Click(ServiceTests.ToolItem(f, "SwitchEngineRunTypeToolStripMenuItem"))
                End Using
                ' The Debug window is closed here, not disposed by a Using, before the handset is
                ' read again from a new device.
                f.Close()
                Assert.Empty(m_oService.m_rMessages)
                ' The handset read again.
                Dim oDevice = CType(PlusDeviceHandler.cDeviceFactory.GetFC250(oMain.m_oClientData, False), PlusDeviceHandler.FC250)
                Assert.True(oDevice.Connect("", "", False, True, True, False))
                Assert.Equal(PlusDeviceHandler.FC250.eEngineRunType.TACH, oDevice.EngineRunType)
                ' MinTach is compared as the string "1200".
                Assert.Equal("1200", oDevice.MinTach)
                oDevice.Disconnect()
                oMain.Dispose()
            End Sub)
    End Sub

    <Fact>
    Public Sub QuickServiceClosedWithItsCloseBoxLetsTheNextConnectFindTheHandset()
        m_oService.OnFormsThread(
            Sub()
                Dim oMain As TalvaTix.fMain = LoggedInMain()
                ' Gives the private m_oWebService field the client's web service before the Quick
                ' Service button's job runs.
                GetType(TalvaTix.fMain).GetField("m_oWebService", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(oMain, oMain.m_oClientData.LSWebService)
                ServiceTests.Click(ServiceTests.ToolItem(oMain, "tButQuickService"))
                ' Exactly one service-select MDI child must be open. It is closed as the close box
                ' would close it.
                oMain.MdiChildren.OfType(Of TalvaTix.fQS_ServiceSelect)().Single().Close()
                Dim oDevice = CType(PlusDeviceHandler.cDeviceFactory.GetFC250(oMain.m_oClientData, False), PlusDeviceHandler.FC250)
                ' The next connect must succeed and find the same handset serial.
                Assert.True(oDevice.Connect("", "", False, True, True, False))
                Assert.Equal("0250123", oDevice.HandsetSerialNumber)
                oDevice.Disconnect()
                oMain.Dispose()
            End Sub)
    End Sub

    <Fact>
    Public Sub ChangedSolutionIsSavedAtTheBackEndAndKeptForTheNextStart()
        m_oService.OnFormsThread(
            Sub()
                Dim oMain As TalvaTix.fMain = LoggedInMain()
                Using f As New TalvaTix.fSolution(oMain, oMain.m_oClientData)
                    f.Show()
                    Application.DoEvents()
                    ' The standard is set through the combo's text; the manufacturer is set by
                    ' index, taking the first entry.
                    ServiceTests.Find(f, "cbxStandardUsed").Text = "Wet Bath"
                    CType(ServiceTests.Find(f, "cbxManufacturer"), ComboBox).SelectedIndex = 0
                    ServiceTests.Find(f, "txtLotNumber").Text = "L-2291"
                    ServiceTests.Find(f, "txtBottleNumber").Text = "17"
                    ServiceTests.Click(ServiceTests.Find(f, "butSave"))
                End Using
                Assert.Empty(m_oService.m_rMessages)
                ' Single requires exactly one back-end solution row with the typed lot number.
                Dim oSolution As JObject = m_f.Rows("Solutions").Single(Function(x) CStr(x("LotNumber")) = "L-2291")
                ' The first manufacturer in the list is expected to be Guth.
                Assert.Equal("Guth", CStr(oSolution("Manufacturer")))
                ' A fresh client reads the saved settings. Its solution ID must be the back end's
                ' new row, and its blow count must start at 0.
                Dim oSettings As PlusClientData.cSettingsGeneral = New PlusClientData.cClientData("1.0").SettingsGeneral
                Assert.Equal(CInt(oSolution("SolutionID")), oSettings.SolutionID)
                Assert.Equal(0, oSettings.SolutionBlows)
                oMain.Dispose()
            End Sub)
    End Sub

    <Fact>
    Public Sub WelcomeGreetsTheTechnicianAtTheLocationAndItsCheckBoxIsKept()
        m_oService.OnFormsThread(
            Sub()
                Dim oMain As TalvaTix.fMain = LoggedInMain()
                Using f As New TalvaTix.fWelcome(oMain, oMain.m_oClientData)
                    f.Show()
                    Application.DoEvents()
                    Assert.Equal("Welcome, " & oMain.m_oClientData.LoginDR.FullName, ServiceTests.Find(f, "lblWelcome").Text)
                    Assert.Equal(oMain.m_oClientData.GetLocationDR(ServiceFixture.k_Location).Name, ServiceTests.Find(f, "lblLocation").Text)
                    CType(ServiceTests.Find(f, "chkShowWelcome"), CheckBox).Checked = False
                End Using
                Assert.False(New PlusClientData.cClientData("1.0").SettingsGeneral.ShowWelcome)
                ' Puts ShowWelcome back to True and saves it, because the settings file is shared
                ' with the other tests.
                oMain.m_oClientData.SettingsGeneral.ShowWelcome = True
                oMain.m_oClientData.SettingsGeneral.SaveSettingsGen()
                oMain.Dispose()
            End Sub)
    End Sub

    <Fact>
    Public Sub ManualEventLogUploadIsShownThenProcessedByTheBackEnd()
        m_oService.OnFormsThread(
            Sub()
                Dim oMain As TalvaTix.fMain = LoggedInMain()
                ' A log of the seeded unit installed in client 5001's vehicle, as a service writes it.
                Dim sLog As String = IO.Path.Combine(IO.Path.GetTempPath(), "manual_" & Guid.NewGuid().ToString("N") & ".evt")
                ' The log's odometer of 48210 is what the back end must store as Mileage.
                Dim oLog As New LSA_DeviceCommon.cEventLogSerializable With {.HandsetSerialNumber = "0250130", .RelaySerialNumber = "R200001", .ClientID = 5001,
                    .VehicleID = 500101, .Odometer = 48210, .LocationID = ServiceFixture.k_Location, .ClientFirstName = "Dana", .ClientLastName = "Driver", .ServiceDate = DateTimeOffset.Now}
                ' One power-on event, dated an hour before the log is written.
                oLog.Events.Add(New LSA_DeviceCommon.SerializableEventLogDetailItem With {.EventCode = CInt(PlusDomain.EventLogCodeID.PwrOn), .EventDate = DateTimeOffset.Now.AddHours(-1)})
                ' The log is written encrypted to the temporary .evt file, as the upload form
                ' expects to read it.
                LSA_DeviceCommon.cEventLogSerializable.EncryptEventlog(oLog, sLog)
                Dim sShown As String = Nothing
                ' Records the file the viewer was opened on, then closes the viewer so processing
                ' can go on.
                Using OnDialog(Of TalvaTix.fEventLogView)(Sub(v)
                                                              sShown = v.EventLogFile
                                                              v.Close()
                                                          End Sub)
                    Using f As New TalvaTix.fEventLogUpload(oMain, oMain.m_oClientData)
                        f.Show()
                        Application.DoEvents()
                        ' What Browse does with the picked file.
                        ServiceTests.Find(f, "txtEventLogPath").Text = sLog
                        ' SetupDisplay reads the typed path; Browse would otherwise have done
                        ' this.
                        f.SetupDisplay()
                        ' A next service date 30 days out.
                        CType(ServiceTests.Find(f, "dtNextSvcDate"), DateTimePicker).Value = Date.Today.AddDays(30)
                        ServiceTests.Click(ServiceTests.Find(f, "butProcess"))
                    End Using
                End Using
                Assert.Equal(sLog, sShown)
                ' Exactly one dialog text is expected from processing.
                Assert.Single(m_oService.m_rMessages)
                ' The stored row is found by the file's name alone, without its folder.
                Dim oStored As JObject = m_f.Rows("EventLogs").Single(Function(x) CStr(x("FileName")) = IO.Path.GetFileName(sLog))
                Assert.Equal("Success", CStr(oStored("Result")))
                Assert.Equal(48210, CInt(oStored("Mileage")))
                ' After processing, a copy of the file is expected under the data folder's
                ' files/EventLogError.
                Assert.True(IO.File.Exists(IO.Path.Combine(m_f.DataDir, "files", "EventLogError", IO.Path.GetFileName(sLog))))
                oMain.Dispose()
            End Sub)
    End Sub

    <Fact>
    Public Sub DebugConnectsTheOlderUnitWithTheHandlerChosenForIt()
        m_oService.OnFormsThread(
            Sub()
                Dim oMain As TalvaTix.fMain = LoggedInMain()
                oMain.m_oClientData.SettingsGeneral.SolutionValue = oMain.m_oClientData.GetLocationDR(ServiceFixture.k_Location).SolutionValue
                oMain.m_oClientData.SettingsGeneral.SolutionOpenDT = Date.Now
                ' Selects the LSA100 handler type's value instead of the 250 series.
                CType(ServiceTests.Find(oMain, "cbxDeviceType"), ComboBox).SelectedValue = CStr(CInt(PlusDeviceHandler.Device.eDeviceHandlerType.LSA100))
                ' The serial the older unit answers with. It is cleared in the Finally so no other
                ' test sees it.
                Environment.SetEnvironmentVariable("SERIAL_DEVICE_SERIAL", "FC100123")
                Try
                    Using f As New TalvaTix.fDebug(oMain, oMain.m_oClientData)
                        f.Show()
                        Application.DoEvents()
                        ServiceTests.Click(ServiceTests.Find(f, "butConnect"))
                        ' Connecting must not report the device type as invalid.
                        Assert.DoesNotContain("INVALID_DEVICE_TYPE_SELECTED", m_oService.m_rMessages)
                        ' The Connect button is expected to be disabled once connected.
                        Assert.False(ServiceTests.Find(f, "butConnect").Enabled)
                    End Using
                Finally
                    Environment.SetEnvironmentVariable("SERIAL_DEVICE_SERIAL", Nothing)
                End Try
                oMain.Dispose()
            End Sub)
    End Sub

    <Fact>
    Public Sub OptionsWithLettersForTheBreathVolumeAreRefusedAndTheLoadedOnesUploaded()
        ' Client 5001's handset, installed on vehicle 500101.
        Dim oSim As New DeviceSimulator.Simulator(0, 250130, 1116, False, False, 0.08F, False, 500101)
        oSim.Start()
        ' Device connections made in this test go to the second simulator.
        Environment.SetEnvironmentVariable("DEVICE_SIMULATOR", "127.0.0.1:" & oSim.Port)
        Try
            m_oService.OnFormsThread(
                Sub()
                    Dim oMain As TalvaTix.fMain = LoggedInMain()
                    Dim oDevice As PlusDeviceHandler.Device = PlusDeviceHandler.cDeviceFactory.GetFC250(oMain.m_oClientData, False)
                    Assert.True(oDevice.Connect("", "", False, True, True, False))
                    Using f As New TalvaTix.fOptions(oMain.m_oClientData)
                        ' The form gets the options as downloaded from the unit, the device to
                        ' upload to, and editing rights, the way it is filled before it is shown.
                        f.DeviceOptions = oDevice.DownloadDeviceOptions()
                        f.ClientOptions = oDevice.DownloadClientOptions()
                        f.SetDeviceObject(oDevice)
                        f.AllowEdit = True
                        f.Show()
                        Application.DoEvents()
                        ' Keeps the loaded volume so it can be typed back for the second upload.
                        Dim sVolume As String = ServiceTests.Find(f, "txtBreathVolume").Text
                        ServiceTests.Find(f, "txtBreathVolume").Text = "ab"
                        ServiceTests.Click(ServiceTests.ToolItem(f, "tbutUploadOptions"))
                        ' Letters stop the upload at validation with exactly one message.
                        Assert.Equal({"RES_ID_E_INVALIDVOLUME"}, m_oService.m_rMessages)
                        ServiceTests.Find(f, "txtBreathVolume").Text = sVolume
                        ServiceTests.Click(ServiceTests.ToolItem(f, "tbutUploadOptions"))
                        ' Messages accumulate, so the second upload's UploadComplete follows the
                        ' earlier refusal.
                        Assert.Equal({"RES_ID_E_INVALIDVOLUME", "UploadComplete"}, m_oService.m_rMessages)
                    End Using
                    oDevice.Disconnect()
                    oMain.Dispose()
                End Sub)
        Finally
            ' Points DEVICE_SIMULATOR back at the fixture's simulator, which Dispose will stop,
            ' before this test's simulator is stopped.
            Environment.SetEnvironmentVariable("DEVICE_SIMULATOR", "127.0.0.1:" & m_oSim.Port)
            oSim.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub LogFolderThatCannotBeMadeLeavesTheNextSyncFree()
        m_oService.OnFormsThread(
            Sub()
                Dim oMain As TalvaTix.fMain = LoggedInMain()
                ' The settings folder is a file here, so the log folder under it cannot be made.
                Dim sConfig As String = IO.Path.Combine(IO.Path.GetTempPath(), "xdgfile_" & Guid.NewGuid().ToString("N"))
                ' Creates a plain file where the settings folder is expected.
                IO.File.WriteAllText(sConfig, "")
                ' Keeps the old XDG_CONFIG_HOME (which may be Nothing) so the Finally restores it
                ' exactly.
                Dim sBefore As String = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")
                Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", sConfig)
                Try
                    ' Picks the private UploadLLFFiles overload that takes one Boolean and calls
                    ' it with False.
                    GetType(TalvaTix.fMain).GetMethod("UploadLLFFiles", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance, Nothing, {GetType(Boolean)}, Nothing).Invoke(oMain, New Object() {False})
                Finally
                    Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", sBefore)
                    ' The file is deleted only after XDG_CONFIG_HOME no longer points at it.
                    IO.File.Delete(sConfig)
                End Try
                ' The timer's next tick sends and syncs only when no transfer is marked running.
                Assert.False(oMain.IsFileTransfering)
                oMain.Dispose()
            End Sub)
    End Sub

    <Fact>
    Public Sub ManualEventLogUploadOfflineSaysTheUnitIsNotFound()
        m_oService.OnFormsThread(
            Sub()
                Dim oMain As TalvaTix.fMain = LoggedInMain()
                ' A log of the seeded unit installed in client 5001's vehicle, as a service writes it.
                Dim sLog As String = IO.Path.Combine(IO.Path.GetTempPath(), "offline_" & Guid.NewGuid().ToString("N") & ".evt")
                Dim oLog As New LSA_DeviceCommon.cEventLogSerializable With {.HandsetSerialNumber = "0250130", .RelaySerialNumber = "R200001", .ClientID = 5001,
                    .VehicleID = 500101, .Odometer = 48210, .LocationID = ServiceFixture.k_Location, .ClientFirstName = "Dana", .ClientLastName = "Driver", .ServiceDate = DateTimeOffset.Now}
                oLog.Events.Add(New LSA_DeviceCommon.SerializableEventLogDetailItem With {.EventCode = CInt(PlusDomain.EventLogCodeID.PwrOn), .EventDate = DateTimeOffset.Now.AddHours(-1)})
                LSA_DeviceCommon.cEventLogSerializable.EncryptEventlog(oLog, sLog)
                ' Offline, the location's jurisdiction cannot be looked up.
                oMain.m_oClientData.SetOnlineStateOff()
                Dim f As New TalvaTix.fEventLogUpload(oMain, oMain.m_oClientData)
                ' The viewer the read log is shown in is closed as it opens.
                Dim tViewer As New Timer With {.Interval = 250, .Enabled = True}
                AddHandler tViewer.Tick, Sub() Application.OpenForms.OfType(Of TalvaTix.fEventLogView)().ToList().ForEach(Sub(v) v.Close())
                f.Show()
                Application.DoEvents()
                ' What Browse does with the picked file.
                ServiceTests.Find(f, "txtEventLogPath").Text = sLog
                f.SetupDisplay()
                ' Disposing the timer stops it once SetupDisplay has shown and closed the viewer.
                tViewer.Dispose()
                CType(ServiceTests.Find(f, "dtNextSvcDate"), DateTimePicker).Value = Date.Today.AddDays(30)
                ServiceTests.Click(ServiceTests.Find(f, "butProcess"))
                ' Lets the form's closing run before the asserts.
                Application.DoEvents()
                ' The unit check's message is the only one, and the form is done.
                Assert.Equal(oMain.m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient._1976), m_oService.m_rMessages.Single())
                Assert.True(f.IsDisposed)
                ' Unlike the online upload, no copy is made in EventLogError.
                Assert.False(IO.File.Exists(IO.Path.Combine(m_f.DataDir, "files", "EventLogError", IO.Path.GetFileName(sLog))))
                oMain.Dispose()
            End Sub)
    End Sub

End Class
