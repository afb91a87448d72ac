''' <summary>
''' fOptions' handlers, on a form given a client's options as the service console gives them, and
''' fEngineRunType's list.
''' Runs under Xvfb.
''' </summary>
Public Class TalvaTixTests

    ''' <summary>
    ''' The form gets the same option objects the test goes on to check, so whatever the form's
    ''' handlers write shows up directly on oDevice and oClient.
    ''' </summary>
    Private Shared Function NewOptionsForm(ByVal oDevice As BRIDEVEL_DeviceCommon.cDeviceOptionDR, ByVal oClient As BRIDEVEL_DeviceCommon.cClientOptionDR) As TalvaTix.fOptions
        Dim f As New TalvaTix.fOptions(New PlusClientData.cClientData("test"))
        f.DeviceOptions = oDevice
        f.ClientOptions = oClient
        f.AllowEdit = True
        Return f
    End Function

    ''' <summary>
    ''' Controls.Find with True also searches nested containers, and Single throws unless exactly
    ''' one control has that name, so a renamed or duplicated control fails here.
    ''' </summary>
    Private Shared Function Find(ByVal f As Form, ByVal sName As String) As Control
        Return f.Controls.Find(sName, True).Single()
    End Function

    <Fact>
    Public Sub SanctionCheckBoxSetsItsOptionAndSwitchesItsTime()
        Dim oDevice As New BRIDEVEL_DeviceCommon.cDeviceOptionDR()
        Using f As TalvaTix.fOptions = NewOptionsForm(oDevice, New BRIDEVEL_DeviceCommon.cClientOptionDR())
            Dim chk As CheckBox = Find(f, "chkSanctionTone")
            ' Checking the box should set SanctionTone on the device settings and enable the relay
            ' time box; unchecking it should undo both.
            chk.Checked = True
            Assert.True(oDevice.Settings.SanctionTone)
            Assert.True(Find(f, "txtRelaySanctionTone").Enabled)
            chk.Checked = False
            Assert.False(oDevice.Settings.SanctionTone)
            Assert.False(Find(f, "txtRelaySanctionTone").Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub WarmupTimeIsKeptOnlyWhileItsSlotIsEnabled()
        Dim oClient As New BRIDEVEL_DeviceCommon.cClientOptionDR()
        Using f As TalvaTix.fOptions = NewOptionsForm(New BRIDEVEL_DeviceCommon.cDeviceOptionDR(), oClient)
            Dim dt As DateTimePicker = Find(f, "dtWarmup1")
            ' While chkEnable1st is unchecked, 7:30 is not stored in WarmTime1; once it is
            ' checked, setting 8:15 is stored.
            dt.Value = New Date(2024, 5, 6, 7, 30, 0)
            Assert.NotEqual(dt.Value, oClient.WarmTime1)
            CType(Find(f, "chkEnable1st"), CheckBox).Checked = True
            dt.Value = New Date(2024, 5, 6, 8, 15, 0)
            Assert.Equal(New Date(2024, 5, 6, 8, 15, 0), oClient.WarmTime1)
        End Using
    End Sub

    <Fact>
    Public Sub AddedRandomTestTakesTheFirstUnlistedSlotAndDeleteKeepsTheSlotCount()
        Dim oClient As New BRIDEVEL_DeviceCommon.cClientOptionDR()
        ' Adds 24 blank slots, 0 through 23. After the add, the list box shows one item and the
        ' count is still 24, so the add fills a slot instead of appending.
        For i As Integer = 0 To 23
            oClient.RandomTestTimes.Add(New PlusDomain.RandomTestTimeDO())
        Next
        Using f As TalvaTix.fOptions = NewOptionsForm(New BRIDEVEL_DeviceCommon.cDeviceOptionDR(), oClient)
            CType(Find(f, "dtRtStartTime"), DateTimePicker).Value = New Date(2024, 5, 6, 8, 0, 0)
            CType(Find(f, "dtRtEndTime"), DateTimePicker).Value = New Date(2024, 5, 6, 9, 30, 0)
            Find(f, "txtRTWindow").Text = "15"
            CType(Find(f, "chkRTMonday"), CheckBox).Checked = True
            CType(Find(f, "chkRTFriday"), CheckBox).Checked = True
            Click(Find(f, "tbtnAdd"))

            Dim lst As CheckedListBox = Find(f, "lstRandomTimes")
            Assert.Equal(1, lst.Items.Count)
            Assert.Equal(24, oClient.RandomTestTimes.Count)
            Dim oAdded As PlusDomain.RandomTestTimeDO = oClient.RandomTestTimes(0)
            Assert.True(oAdded.Enable)
            Assert.Equal(15, oAdded.Window)
            ' Monday is &H2 and Friday is &H20, so the expected mask is 2 Or 32 = 34.
            Assert.Equal(&H2 Or &H20, oAdded.Days)
            ' The expected text is built from the stored times rather than fixed strings, so the
            ' culture's short time format cannot break the match, e.g. "8:00 AM-9:30 AM 15 min. M
            ' F ".
            Assert.StartsWith(oAdded.StartTime.ToShortTimeString & "-" & oAdded.EndTime.ToShortTimeString & " 15 min. M F ", lst.Items(0).ToString)

            lst.SelectedIndex = 0
            ' Delete must empty the list but keep all 24 slots, only clearing Enable on the
            ' deleted one.
            Click(Find(f, "tbtnDelete"))
            Assert.Equal(0, lst.Items.Count)
            Assert.Equal(24, oClient.RandomTestTimes.Count)
            Assert.False(oClient.RandomTestTimes(0).Enable)
        End Using
    End Sub

    <Fact>
    Public Sub BypassChoiceSetsItsOptionAndSwitchesItsFields()
        Dim oClient As New BRIDEVEL_DeviceCommon.cClientOptionDR()
        Using f As TalvaTix.fOptions = NewOptionsForm(New BRIDEVEL_DeviceCommon.cDeviceOptionDR(), oClient)
            Dim cbx As ComboBox = Find(f, "cbxBypass")
            ' Index 4 stores 4, enables txtStarts and disables txtLength; index 1 enables
            ' txtLength and txtGracePeriod; index 0 disables txtGracePeriod again.
            cbx.SelectedIndex = 4
            Assert.Equal(4, oClient.EmergencyOverride)
            Assert.True(Find(f, "txtStarts").Enabled)
            Assert.False(Find(f, "txtLength").Enabled)
            cbx.SelectedIndex = 1
            Assert.Equal(1, oClient.EmergencyOverride)
            Assert.True(Find(f, "txtLength").Enabled)
            Assert.True(Find(f, "txtGracePeriod").Enabled)
            cbx.SelectedIndex = 0
            Assert.False(Find(f, "txtGracePeriod").Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub EngineRunTypeListHasOneEntryPerType()
        Using f As New TalvaTix.fEngineRunType(New PlusClientData.cClientData("test"))
            Dim cb As ComboBox = Find(f, "cbEngineRunType")
            ' The engine run type combo should list exactly four entries.
            Assert.Equal(4, cb.Items.Count)
        End Using
    End Sub

    ' A button of a form not shown cannot be clicked by PerformClick; its Click is raised directly.
    Private Shared Sub Click(ByVal oButton As Control)
        ' OnClick is protected, so it is looked up with NonPublic Or Instance; Invoke dispatches
        ' to the control's own override, which raises Click to the form's handler.
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oButton, New Object() {EventArgs.Empty})
    End Sub

End Class
