''' <summary>
''' The main window's login (the Login form fMain shows) and its file transfer queue, against stubs/BackEnd
''' started on a free loopback port.
''' </summary>
Public Class MainWindowTests

    ''' <summary>The Login form's check, as fMain's automatic re-login makes it (no message box).</summary>
    Private Shared Function TryLogin(ByVal oClientData As PlusClientData.cClientData, ByVal sUser As String, ByVal sPassword As String) As TalvaTix.Login
        Dim fLogin As New TalvaTix.Login(Nothing, oClientData)
        ' The form installed WinForms' context on this thread; the program replaces it (My.MyApplication) so that
        ' its web service calls do not wait on this thread: so does the test.
        Threading.SynchronizationContext.SetSynchronizationContext(Nothing)
        fLogin.ProcessLogin(sUser, sPassword, True)
        Return fLogin
    End Function

    <Fact>
    Public Sub LoginFormTakesTheSeededUserOnlineAndRefusesAWrongPassword()
        Dim oBackEnd As Diagnostics.Process = ServiceFixture.StartBackEnd(IO.Path.Combine(IO.Path.GetTempPath(), "mainbackend_" & Guid.NewGuid().ToString("N")), False)
        Try
            Dim oClientData As New PlusClientData.cClientData("test")
            Dim fLogin As TalvaTix.Login = TryLogin(oClientData, "tech", "wrong")
            Assert.False(fLogin.Passed())
            Assert.Null(fLogin.LoginDR)
            fLogin = TryLogin(oClientData, "tech", "tech123")
            Assert.True(fLogin.Passed())
            Assert.True(oClientData.IsOnline())
            Assert.Equal(101, fLogin.LoginDR.WebUserID)
        Finally
            oBackEnd.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub WithTheBackEndDownOnlyTheLastOnlineLoginOfThisPcPasses()
        Dim oBackEnd As Diagnostics.Process = ServiceFixture.StartBackEnd(IO.Path.Combine(IO.Path.GetTempPath(), "mainbackend_" & Guid.NewGuid().ToString("N")), False)
        Dim oClientData As New PlusClientData.cClientData("test")
        Dim iPCID As Integer
        Try
            Assert.True(TryLogin(oClientData, "tech", "tech123").Passed())
            iPCID = oClientData.VerifyTerminalInfo().PCID
        Finally
            oBackEnd.Kill()
            oBackEnd.WaitForExit()
        End Try

        Assert.False(TryLogin(oClientData, "tech", "wrong").Passed())
        Assert.False(oClientData.IsOnline())
        Assert.False(TryLogin(oClientData, "admin", "admin123").Passed())
        Dim fLogin As TalvaTix.Login = TryLogin(oClientData, "tech", "tech123")
        Assert.True(fLogin.Passed())
        Assert.Equal("tech", fLogin.LoginDR.UserName)
        ' fMain's start asks for the terminal after every login: offline it is the one this PC was given.
        Assert.Equal(iPCID, oClientData.VerifyTerminalInfo().PCID)
    End Sub

    <Fact>
    Public Sub QueuedUploadsReachTheBackEndAndAreMovedToTheArchive()
        Dim sDataDir As String = IO.Path.Combine(IO.Path.GetTempPath(), "mainbackend_" & Guid.NewGuid().ToString("N"))
        Dim oBackEnd As Diagnostics.Process = ServiceFixture.StartBackEnd(sDataDir, False)
        Try
            Dim oClientData As New PlusClientData.cClientData("test")
            Assert.True(TryLogin(oClientData, "tech", "tech123").Passed())
            Dim sArchive As String = oClientData.GetPath("o7")
            Dim oQueue As New PlusClientData.cFileTransferQueue(oClientData)
            For Each sName As String In {"12_1_a_ErrorLog.dat", "12_1_b_ErrorLog.dat"}
                IO.File.WriteAllText(oClientData.GetPath(sName), sName)
                Assert.True(oQueue.UploadFile(oClientData.GetPath(sName), PlusDomain.FileArea.ErrorLog, "", True, sArchive))
            Next

            ' The queue sends one file after the other; each sent file is moved to the archive folder.
            Dim dtUntil As Date = Now.AddSeconds(30)
            While (oQueue.IsBusy OrElse Not IO.File.Exists(IO.Path.Combine(sArchive, "12_1_b_ErrorLog.dat"))) AndAlso Now < dtUntil
                Threading.Thread.Sleep(100)
            End While
            For Each sName As String In {"12_1_a_ErrorLog.dat", "12_1_b_ErrorLog.dat"}
                Assert.Equal(sName, IO.File.ReadAllText(IO.Path.Combine(sDataDir, "files", "ErrorLog", sName)))
                Assert.False(IO.File.Exists(oClientData.GetPath(sName)))
                Assert.True(IO.File.Exists(IO.Path.Combine(sArchive, sName)))
            Next
        Finally
            oBackEnd.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub DeclinedCardChargeEndsTheWaitDialogAndLeavesItsOwnerUsable()
        Dim oBackEnd As Diagnostics.Process = ServiceFixture.StartBackEnd(IO.Path.Combine(IO.Path.GetTempPath(), "mainbackend_" & Guid.NewGuid().ToString("N")), False)
        Try
            ' The gateway stand-in of the back end, with its merchant account (stubs/BackEnd App.config).
            Dim oTransact As New TaldeTo.Transact() With {.transURL = Configuration.ConfigurationManager.AppSettings("WebServicesURL").Replace("/LSWebService.svc", "")}
            Dim oRequest As New TaldeTo.Transact.ProcessTransactionRequest() With {.username = "talvatix", .password = "local-merchant", .transtype = "SALE",
                .amount = "25.00", .cc = "4111111111111111", .expdate = "1229", .name = "DANA DRIVER", .custid = "5001"}
            Using oOwner As New Form()
                oOwner.Show()
                Using fWait As New TalvaTix.fCreditCardSwipeWait(Nothing, oTransact, oRequest)
                    ' The dialog sends the charge when it loads and ends itself when the gateway answers.
                    fWait.ShowDialog(oOwner)
                    Assert.Equal("DECLINED", fWait.Reply.response)
                End Using
                Assert.True(oOwner.Enabled)
            End Using
        Finally
            oBackEnd.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub CardChargeThatThrowsEndsTheWaitDialogWithNoReply()
        ' A blank gateway address makes the charge throw in the worker (a file request where HTTP is expected).
        Dim oTransact As New TaldeTo.Transact() With {.transURL = ""}
        Dim oRequest As New TaldeTo.Transact.ProcessTransactionRequest() With {.username = "talvatix", .password = "local-merchant", .transtype = "SALE",
            .amount = "25.00", .cc = "4111111111111111", .expdate = "1229", .name = "DANA DRIVER", .custid = "5001"}
        ' Mono's WindowsFormsSynchronizationContext posts the worker's completion to one control: as in the program,
        ' one of the thread that shows the dialog.
        Dim oPostTo As Reflection.FieldInfo = GetType(WindowsFormsSynchronizationContext).GetField("invoke_control", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic)
        Dim oPrevious As Object = oPostTo.GetValue(Nothing)
        Dim oControl As New Control()
        oControl.CreateControl()
        oPostTo.SetValue(Nothing, oControl)
        Dim bForced As Boolean = False
        Using fWait As New TalvaTix.fCreditCardSwipeWait(Nothing, oTransact, oRequest), oTimer As New Timer() With {.Interval = 15000}
            ' The dialog has no close box: if it does not end itself, the test ends it after 15 s.
            AddHandler oTimer.Tick, Sub()
                                        bForced = True
                                        fWait.Close()
                                    End Sub
            oTimer.Start()
            fWait.ShowDialog()
            oPostTo.SetValue(Nothing, oPrevious)
            Assert.False(bForced, "Still waiting after 15 s.")
            ' fCreditCardSwipe reports a missing reply as no answer from the gateway.
            Assert.Null(fWait.Reply)
        End Using
    End Sub

End Class
