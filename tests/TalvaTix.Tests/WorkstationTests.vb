''' <summary>
''' The main window's log upload that the periodic sync runs and the manual event log upload when offline, against the
''' back-end stand-in, on the forms thread of ServiceTests. Runs under Xvfb.
''' </summary>
Public Class WorkstationTests
    Implements IClassFixture(Of ServiceFixture), IDisposable

    Private Const k_Member As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
    Private ReadOnly m_f As ServiceFixture
    ''' <summary>The forms thread and the closed dialogs' texts.</summary>
    Private ReadOnly m_oService As ServiceTests

    Public Sub New(ByVal f As ServiceFixture)
        m_f = f
        m_oService = New ServiceTests(f)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_oService.Dispose()
    End Sub

    ''' <summary>The main window, shown, logged in as the seeded technician; its Load (the program's start) is left out.</summary>
    Private Function LoggedInMain() As TalvaTix.fMain
        Dim oMain As New TalvaTix.fMain() With {.m_oClientData = m_f.LoggedInClient()}
        GetType(Form).GetEvent("Load").RemoveEventHandler(oMain, [Delegate].CreateDelegate(GetType(EventHandler), oMain, GetType(TalvaTix.fMain).GetMethod("fMain_Load", k_Member)))
        GetType(TalvaTix.fMain).GetMethod("InitializecbxDevice", k_Member).Invoke(oMain, Nothing)
        oMain.Show()
        Application.DoEvents()
        Return oMain
    End Function

    <Fact>
    Public Sub LogFolderThatCannotBeMadeLeavesTheNextSyncFree()
        m_oService.OnFormsThread(
            Sub()
                Dim oMain As TalvaTix.fMain = LoggedInMain()
                ' The settings folder is a file here, so the log folder under it cannot be made.
                Dim sConfig As String = IO.Path.Combine(IO.Path.GetTempPath(), "xdgfile_" & Guid.NewGuid().ToString("N"))
                IO.File.WriteAllText(sConfig, "")
                Dim sBefore As String = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")
                Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", sConfig)
                Try
                    GetType(TalvaTix.fMain).GetMethod("UploadLLFFiles", k_Member, Nothing, {GetType(Boolean)}, Nothing).Invoke(oMain, New Object() {False})
                Finally
                    Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", sBefore)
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
                tViewer.Dispose()
                CType(ServiceTests.Find(f, "dtNextSvcDate"), DateTimePicker).Value = Date.Today.AddDays(30)
                ServiceTests.Click(ServiceTests.Find(f, "butProcess"))
                Application.DoEvents()
                ' The unit check's message is the only one, and the form is done.
                Assert.Equal(oMain.m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient._1976), m_oService.m_rMessages.Single())
                Assert.True(f.IsDisposed)
                Assert.False(IO.File.Exists(IO.Path.Combine(m_f.DataDir, "files", "EventLogError", IO.Path.GetFileName(sLog))))
                oMain.Dispose()
            End Sub)
    End Sub

End Class
