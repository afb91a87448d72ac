''' <summary>
''' The service console's firmware and toolbar jobs against the back-end stand-in and the handset simulator, on the forms
''' thread of ServiceTests. Runs under Xvfb.
''' </summary>
Public Class ServiceConsoleTests
    Implements IClassFixture(Of ServiceFixture), IDisposable

    ''' <summary>
    ''' The shared fixture that supplies the logged-in client for each console.
    ''' </summary>
    Private ReadOnly m_f As ServiceFixture
    ''' <summary>The forms thread and the closed dialogs' texts.</summary>
    Private ReadOnly m_oService As ServiceTests
    ''' <summary>A handset on firmware 1115, older than any the tests offer it.</summary>
    Private ReadOnly m_oSim As New DeviceSimulator.Simulator(0, 250777, 1115, False, False, 0.08F)

    ''' <summary>
    ''' A fresh instance per test, with its own ServiceTests and started simulator. DEVICE_SIMULATOR
    ''' points at the simulator's port.
    ''' </summary>
    Public Sub New(ByVal f As ServiceFixture)
        m_f = f
        m_oService = New ServiceTests(f)
        m_oSim.Start()
        Environment.SetEnvironmentVariable("DEVICE_SIMULATOR", "127.0.0.1:" & m_oSim.Port)
    End Sub

    ''' <summary>
    ''' Stops the simulator, then disposes ServiceTests.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        m_oSim.Stop()
        m_oService.Dispose()
    End Sub

    <Fact>
    Public Sub ForcedHandsetFirmwareUpdateFlashesTheNewestRevisionOfTheRepository()
        m_oService.OnFormsThread(
            Sub()
                Dim oClientData As PlusClientData.cClientData = m_f.LoggedInClient()
                ' A unique temporary folder holds both the firmware images and the repository file
                ' for this test.
                Dim sFolder As String = IO.Path.Combine(IO.Path.GetTempPath(), "svcfirmware_" & Guid.NewGuid().ToString("N"))
                IO.Directory.CreateDirectory(sFolder)
                oClientData.SettingsGeneral.FirmwareDirAppData = sFolder
                ' Two handset revisions, 990 and the newer 1116 (the store's descriptions are version numbers).
                Dim oRepository As New UnifiedBusiness.FirmwareRevision.FirmwareRevisionRepository With {.JurisdictionID = 1}
                For Each sVersion In {"990", "1116"}
                    ' Each image ends with "Handset " and its version, so the flashed image's tail
                    ' shows which revision was sent.
                    IO.File.WriteAllText(IO.Path.Combine(sFolder, "hs_" & sVersion & ".bin"), "***** GARNOREN FC250 Handset " & sVersion)
                    ' Both revisions are handset firmware and neither is forced. The choice must
                    ' come from the forced call, not the items.
                    oRepository.FirmwareRevisionItems.Add(New UnifiedBusiness.FirmwareRevision.FirmwareRevisionItem With {
                        .DeviceDisplayDescription = sVersion, .FirmwareRevisionDescription = sVersion, .FileName = "hs_" & sVersion & ".bin",
                        .UnitTypeID = PlusDomain.UnitTypeID.HandsetFW, .ForceUpdate = False})
                Next
                ' Keeps the process-wide repository root, so the Finally can restore it for other
                ' tests.
                Dim sRepositoryFolder As String = UnifiedLocalRepository.UnifiedLocalRepositoryManager.UnifiedLocalRepositoryRootFolder
                UnifiedLocalRepository.UnifiedLocalRepositoryManager.UnifiedLocalRepositoryRootFolder = sFolder
                Try
                    ' Written after the root is redirected, into the folder the repository is now
                    ' read from.
                    IO.File.WriteAllText(IO.Path.Combine(sFolder, "FirmwareRevisions.json"), Newtonsoft.Json.JsonConvert.SerializeObject(oRepository))
                    Using f As TalvaTix.fServiceR = m_oService.ServiceConsole(oClientData)
                        ' Calls the console's private ForceFwUpdate for handset firmware; it must
                        ' return True.
                        Dim oForce As Reflection.MethodInfo = GetType(TalvaTix.fServiceR).GetMethod("ForceFwUpdate", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                        Assert.True(CBool(oForce.Invoke(f, New Object() {PlusDomain.UnitTypeID.HandsetFW})))
                    End Using
                Finally
                    UnifiedLocalRepository.UnifiedLocalRepositoryManager.UnifiedLocalRepositoryRootFolder = sRepositoryFolder
                End Try
                ' The simulator's image decoded as ASCII must end with 1116, the newer revision,
                ' and not 990.
                Assert.EndsWith("Handset 1116", Text.Encoding.ASCII.GetString(m_oSim.Handset.FirmwareImage))
            End Sub)
    End Sub

    <Fact>
    Public Sub OptionsButtonOfAConnectedConsoleStaysOffWithoutTheOptionUpdatesRight()
        m_oService.OnFormsThread(
            Sub()
                ' The seeded technician holds no OptionUpdates right.
                Dim oClientData As PlusClientData.cClientData = m_f.LoggedInClient()
                ' Checked first, so the assert below is about the missing right.
                Assert.False(oClientData.HasToken(PlusDomain.SecTokID.OptionUpdates))
                Using f As TalvaTix.fServiceR = m_oService.ServiceConsole(oClientData)
                    ' The console is connected, yet its Options button stays disabled.
                    Assert.False(ServiceTests.ToolItem(f, "tbutOption").Enabled)
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub OptionsUploadKeepsTheMaxLockoutsTypedOnTheLockoutPage()
        m_oService.OnFormsThread(
            Sub()
                Dim oClientData As PlusClientData.cClientData = m_f.LoggedInClient()
                Dim oDevice As PlusDeviceHandler.Device = PlusDeviceHandler.cDeviceFactory.GetFC250(oClientData, False)
                Assert.True(oDevice.Connect("", "", False, True, True, False))
                ' Assigns the device to vehicle 500201 before its options are downloaded.
                oDevice.VehicleID = 500201
                ' The vehicle's unit's options as the console's Download Options opens them; its early recall on lockout violations is off.
                Using f As New TalvaTix.fOptions(oClientData)
                    f.DeviceOptions = oDevice.DownloadDeviceOptions()
                    f.ClientOptions = oDevice.DownloadClientOptions()
                    f.SetDeviceObject(oDevice)
                    f.AllowEdit = True
                    f.Show()
                    Application.DoEvents()
                    ' Turns on recall on lockout violations and types 4 as the maximum.
                    CType(ServiceTests.Find(f, "chkLockoutViolation"), CheckBox).Checked = True
                    ServiceTests.Find(f, "txtMaxLockouts").Text = "4"
                    ServiceTests.Click(ServiceTests.ToolItem(f, "tbutUploadOptions"))
                    ' Exactly one message, the upload's completion.
                    Assert.Equal({"UploadComplete"}, m_oService.m_rMessages)
                    ' The form's own DeviceOptions must hold the typed 4 after the upload.
                    Assert.Equal(4, f.DeviceOptions.Settings.Max_Lockout_vio)
                End Using
                oDevice.Disconnect()
            End Sub)
    End Sub

    <Fact>
    Public Sub NoCommConnectTakesTheSerialNumberTypedAtItsPrompt()
        m_oService.OnFormsThread(
            Sub()
                ' The console and the answering timer share one Using, so both are disposed
                ' together.
                Using f As TalvaTix.fServiceR = m_oService.ServiceConsole(m_f.LoggedInClient()), tAnswer As New Timer With {.Interval = 250, .Enabled = True}
                    ' The serial prompt is answered as soon as it shows.
                    AddHandler tAnswer.Tick,
                        Sub()
                            ' Only visible prompts are answered, and the list is copied so
                            ' clicking OK can close a form while it is walked.
                            For Each fSerial As TalvaTix.fSerial In Application.OpenForms.OfType(Of TalvaTix.fSerial)().Where(Function(x) x.Visible).ToList()
                                ServiceTests.Find(fSerial, "txtSerialNumber").Text = "fc100999"
                                ServiceTests.Click(ServiceTests.Find(fSerial, "butOK"))
                            Next
                        End Sub
                    Const eMember As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
                    ' Calls the console's private OnConnect with True. The prompt is answered by
                    ' the timer while the call is running.
                    GetType(TalvaTix.fServiceR).GetMethod("OnConnect", eMember).Invoke(f, New Object() {True})
                    Assert.Equal("FC100999", CStr(GetType(TalvaTix.fServiceR).GetField("m_sSerialNumber", eMember).GetValue(f)))
                End Using
            End Sub)
    End Sub

End Class
