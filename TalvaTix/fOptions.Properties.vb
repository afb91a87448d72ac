' Edits one device's options file in a form. SetDeviceObject attaches the device, and setting
' FileName loads the file into the device and client option records. On Load the form fills its
' controls, applies security and sets which fields are enabled. Each check box, bypass choice and
' time picker then writes its value straight into those same records, which callers read back
' through DeviceOptions and ClientOptions. The random test list is kept index for index with the
' client record's RandomTestTimes slots, and the device's upload events drive the progress bar.
Imports BRIDEVEL_DeviceCommon.ClsGlobalConst
Imports BRIDEVEL_UNIFIED_AppsCommon
Imports PlusBusi.PersistentDataStore
Imports PlusCommon
Imports PlusDeviceHandler
Imports PlusDomain.Devices
Imports System
Imports System.Windows.Forms
Imports ComponentGo

Partial Public Class fOptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so the OptionsUploadCount handler below is bound to whichever device
    ''' SetDeviceObject assigns last.
    ''' </summary>
    Private WithEvents m_oDevice As PlusDeviceHandler.Device

#Region " Properties "

    ''' <summary>
    ''' Must run before FileName is set, because that setter calls into m_oDevice. The serial number
    ''' is cleared first, so it stays Nothing for device types outside the list or when reading it
    ''' throws.
    ''' </summary>
    Public Sub SetDeviceObject(ByRef oDevice As PlusDeviceHandler.Device)
        m_oDevice = oDevice
        m_sSerialNumber = Nothing

        Try
            ' Or does not short-circuit, so DeviceType is read for every comparison before the
            ' branch is taken.
            If m_oDevice.DeviceType = BRIDEVEL_DeviceCommon.eDeviceType.ILC Or
                m_oDevice.DeviceType = BRIDEVEL_DeviceCommon.eDeviceType.MN_A200C Or
                m_oDevice.DeviceType = BRIDEVEL_DeviceCommon.eDeviceType.A200_MN Or
                m_oDevice.DeviceType = BRIDEVEL_DeviceCommon.eDeviceType.A200C_MN Or
                m_oDevice.DeviceType = BRIDEVEL_DeviceCommon.eDeviceType.A200_BAC Then
                ' Retrieve Serial number from handset
                m_sSerialNumber = m_oDevice.HandsetSerialNumber
            End If
        Catch ex As Exception
            ' Do nothing

            ' Serial Number does not exist
        End Try
    End Sub

    Public Property DeviceOptions() As BRIDEVEL_DeviceCommon.cDeviceOptionDR
        Get
            ' Returns the same object the event handlers edit in place, so the caller sees every
            ' change made in the form.
            Return Me.m_oDeviceSettings
        End Get
        Set(value As BRIDEVEL_DeviceCommon.cDeviceOptionDR)
            ' Setting Nothing makes CheckField_CheckedChanged skip its writes.
            Me.m_oDeviceSettings = value
        End Set
    End Property
    Public Property ClientOptions() As BRIDEVEL_DeviceCommon.cClientOptionDR
        Get
            Return Me.m_oClientSettings
        End Get
        Set(value As BRIDEVEL_DeviceCommon.cClientOptionDR)
            ' Setting Nothing makes the bypass, time and random test writes skip, although
            ' tbtnAdd_Click and tbtnDelete_Click still dereference it.
            Me.m_oClientSettings = value
        End Set
    End Property
    Public Property FileName() As String
        Get
            Return m_sFileName
        End Get
        Set(ByVal sValue As String)
            ' Set this before the form loads, because Load appends m_sFileName to the window
            ' title. It raises a NullReferenceException if SetDeviceObject has not been called.
            m_sFileName = sValue
            m_oDevice.LoadOptionsFile(m_sFileName, m_oDeviceSettings, m_oClientSettings)
        End Set
    End Property
    Public Property AllowEdit() As Boolean
        Get
            Return m_bAllowEdit
        End Get
        Set(ByVal value As Boolean)
            ' Read by UpdateCheckFields, which runs on Load and on each check box or bypass
            ' change. Changing this later does not refresh the fields by itself.
            m_bAllowEdit = value
        End Set
    End Property
    Public Property Progress() As Integer
        Get
            Return m_iProgress
        End Get
        Set(ByVal value As Integer)
            m_iProgress = value
            ' -1 resets the bar to empty. Any other value goes straight to pbUpload, whose
            ' ProgressBar throws if the value lies outside its Minimum to Maximum range.
            If m_iProgress = -1 Then
                pbUpload.Value = 0
            Else
                pbUpload.Value = m_iProgress
            End If
        End Set
    End Property

#End Region


#Region " Form Events "

    Public Sub New(ByVal oClientData As PlusClientData.IClientData)
        InitializeComponent()
        ' The client data is stored before SetupDisplay runs, and after InitializeComponent has
        ' created the controls.
        m_oClientData = oClientData
        SetupDisplay()
    End Sub

    Private Sub fDeviceOptions_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' Values are loaded before UpdateCheckFields, so the enabled state follows the loaded
            ' check boxes. Any failure in these steps shows the load error and closes the form.
            LoadValues()
            ProcessSecurity()
            UpdateCheckFields()
            Me.Text = m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.RES_STRNG_LSAPP_MAIN_DEVICE_OPTIONS) + m_sFileName
        Catch ex As Exception
            MsgBox(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.PRMS_STRNG_LSAPP_OPT_FILE_LOAD_ERROR),
                MsgBoxStyle.OkOnly,
                m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.RES_STRNG_LSAPP_MAIN_INFORMATION_TITLE))
            Me.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Enables each field that one of the check boxes switches on, while editing is allowed.
    ''' </summary>
    Private Sub UpdateCheckFields()
        dtDstStartDate.Enabled = m_bAllowEdit AndAlso chkDstEnabled.Checked
        dtDstStartTime.Enabled = m_bAllowEdit AndAlso chkDstEnabled.Checked
        dtDstEndDate.Enabled = m_bAllowEdit AndAlso chkDstEnabled.Checked
        dtDstEndTime.Enabled = m_bAllowEdit AndAlso chkDstEnabled.Checked
        txtValidTest.Enabled = m_bAllowEdit AndAlso chkVtcStartEnable.Checked
        txtValidRetest.Enabled = m_bAllowEdit AndAlso chkVtcRetestEnable.Checked
        txtMaxLockouts.Enabled = m_bAllowEdit AndAlso chkLockoutViolation.Checked
        txtRelaySanctionTone.Enabled = m_bAllowEdit AndAlso chkSanctionTone.Checked
        txtRelaySanctionHorn.Enabled = m_bAllowEdit AndAlso chkSanctionHorn.Checked
        txtRelaySanctionViolation.Enabled = m_bAllowEdit AndAlso chkSanctionViolation.Checked
        ' A bypass on or after a failure lasts txtLength minutes; a lockout bypass allows txtStarts
        ' starts, shown in txtLength's place. Any bypass has its grace period.
        Dim bLockoutBypass As Boolean = cbxBypass.SelectedIndex = k_iBYPASS_SERVICE_LOCKOUT OrElse cbxBypass.SelectedIndex = k_iBYPASS_ANY_LOCKOUT
        ' Exactly one of txtStarts and txtLength is visible. For a bypass choice other than a
        ' lockout, on or failure, txtLength stays visible but disabled.
        txtStarts.Visible = bLockoutBypass
        txtLength.Visible = Not bLockoutBypass
        txtStarts.Enabled = m_bAllowEdit AndAlso bLockoutBypass
        txtLength.Enabled = m_bAllowEdit AndAlso (cbxBypass.SelectedIndex = k_iBYPASS_ON OrElse cbxBypass.SelectedIndex = k_iBYPASS_FAILURE)
        ' This relies on k_iBYPASS_OFF sorting below every other bypass choice, and on no
        ' selection (-1) not sorting above it.
        txtGracePeriod.Enabled = m_bAllowEdit AndAlso cbxBypass.SelectedIndex > k_iBYPASS_OFF
    End Sub

    ''' <summary>
    ''' Each check box sets its own option (as BuildDataRecord does) and the fields it switches on.
    ''' </summary>
    Private Sub CheckField_CheckedChanged(sender As Object, e As EventArgs) Handles chkDstEnabled.CheckedChanged, chkHighBracVio.CheckedChanged, chkLockoutViolation.CheckedChanged, chkRepeatedRetest.CheckedChanged, chkSanctionHorn.CheckedChanged, chkSanctionTone.CheckedChanged, chkSanctionViolation.CheckedChanged, chkVtcRetestEnable.CheckedChanged, chkVtcStartEnable.CheckedChanged
        ' The fields are refreshed before the null check, so the screen updates even while no
        ' device settings are attached. chkHighBracVio and chkRepeatedRetest switch on no fields
        ' and only set their option.
        UpdateCheckFields()
        If m_oDeviceSettings Is Nothing Then Exit Sub
        ' CType throws InvalidCastException if Settings holds another type.
        With CType(m_oDeviceSettings.Settings, PlusDomain.OptionSettingDO)
            If sender Is chkDstEnabled Then .DstEnabled = chkDstEnabled.Checked
            If sender Is chkHighBracVio Then .High_BrAC_Violation = chkHighBracVio.Checked
            If sender Is chkLockoutViolation Then .Lockout_Violation = chkLockoutViolation.Checked
            If sender Is chkRepeatedRetest Then .Repeated_Retest = chkRepeatedRetest.Checked
            If sender Is chkSanctionHorn Then .SanctionHorn = chkSanctionHorn.Checked
            If sender Is chkSanctionTone Then .SanctionTone = chkSanctionTone.Checked
            If sender Is chkSanctionViolation Then .SanctionViolation = chkSanctionViolation.Checked
            If sender Is chkVtcRetestEnable Then .Valid_Retest_Confirmation_OnOff = chkVtcRetestEnable.Checked
            If sender Is chkVtcStartEnable Then .Valid_Test_Confirmation_OnOff = chkVtcStartEnable.Checked
        End With
    End Sub

    ''' <summary>
    ''' The bypass choice sets its option (as BuildDataRecord does) and the fields it switches on.
    ''' </summary>
    Private Sub cbxBypass_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbxBypass.SelectedIndexChanged
        UpdateCheckFields()
        If m_oClientSettings Is Nothing Then Exit Sub
        ' The combo box index is stored as the option value, so the item order must match the
        ' option's numbering. A cleared selection would store -1.
        m_oClientSettings.EmergencyOverride = cbxBypass.SelectedIndex
    End Sub

    ''' <summary>
    ''' Each time picker sets the client option it stands for, under the same conditions as
    ''' BuildDataRecord; the random test pickers set the selected random test and its line.
    ''' </summary>
    Private Sub TimeField_ValueChanged(sender As Object, e As EventArgs) Handles dtAllowTimesFrom1.ValueChanged, dtAllowTimesFrom2.ValueChanged, dtAllowTimesFrom3.ValueChanged, dtAllowTimesFrom4.ValueChanged, dtAllowTimesFrom5.ValueChanged, dtAllowTimesFrom6.ValueChanged, dtAllowTimesTo1.ValueChanged, dtAllowTimesTo2.ValueChanged, dtAllowTimesTo3.ValueChanged, dtAllowTimesTo4.ValueChanged, dtAllowTimesTo5.ValueChanged, dtAllowTimesTo6.ValueChanged, dtImmoTime.ValueChanged, dtProgTime1.ValueChanged, dtProgTime2.ValueChanged, dtProgTime3.ValueChanged, dtProgTime4.ValueChanged, dtProgTime5.ValueChanged, dtProgTime6.ValueChanged, dtRtEndTime.ValueChanged, dtRtStartTime.ValueChanged, dtWarmup1.ValueChanged, dtWarmup2.ValueChanged, dtWarmup3.ValueChanged
        If m_oClientSettings Is Nothing Then Exit Sub
        With m_oClientSettings
            ' A picker whose enabling check box is cleared changes only on screen, and its record
            ' keeps the old value.
            If chkRestrictedDriving.Checked Then
                If sender Is dtAllowTimesFrom1 Then .RestrictStartTimeA1 = dtAllowTimesFrom1.Value
                If sender Is dtAllowTimesFrom2 Then .RestrictStartTimeA2 = dtAllowTimesFrom2.Value
                If sender Is dtAllowTimesFrom3 Then .RestrictStartTimeA3 = dtAllowTimesFrom3.Value
                If sender Is dtAllowTimesFrom4 Then .RestrictStartTimeB1 = dtAllowTimesFrom4.Value
                If sender Is dtAllowTimesFrom5 Then .RestrictStartTimeB2 = dtAllowTimesFrom5.Value
                If sender Is dtAllowTimesFrom6 Then .RestrictStartTimeB3 = dtAllowTimesFrom6.Value
                If sender Is dtAllowTimesTo1 Then .RestrictEndTimeA1 = dtAllowTimesTo1.Value
                If sender Is dtAllowTimesTo2 Then .RestrictEndTimeA2 = dtAllowTimesTo2.Value
                If sender Is dtAllowTimesTo3 Then .RestrictEndTimeA3 = dtAllowTimesTo3.Value
                If sender Is dtAllowTimesTo4 Then .RestrictEndTimeB1 = dtAllowTimesTo4.Value
                If sender Is dtAllowTimesTo5 Then .RestrictEndTimeB2 = dtAllowTimesTo5.Value
                If sender Is dtAllowTimesTo6 Then .RestrictEndTimeB3 = dtAllowTimesTo6.Value
            End If
            ' The date from dtImmoCal and the time from this picker are joined as text and parsed
            ' back with CDate under the current culture. dtImmoCal is not in the handled events,
            ' so a date change alone is picked up only when the time picker changes.
            If sender Is dtImmoTime AndAlso chkImmobilization.Checked Then .ImmobileDT = CDate(dtImmoCal.Value.ToShortDateString() & " " & dtImmoTime.Value.ToShortTimeString())
            If sender Is dtWarmup1 AndAlso chkEnable1st.Checked Then .WarmTime1 = dtWarmup1.Value
            If sender Is dtWarmup2 AndAlso chkEnable2nd.Checked Then .WarmTime2 = dtWarmup2.Value
            If sender Is dtWarmup3 AndAlso chkEnable3rd.Checked Then .WarmTime3 = dtWarmup3.Value
            Dim oProgTimes() As DateTimePicker = {dtProgTime1, dtProgTime2, dtProgTime3, dtProgTime4, dtProgTime5, dtProgTime6}
            Dim oProgChecks() As CheckBox = {chkProgramTest1, chkProgramTest2, chkProgramTest3, chkProgramTest4, chkProgramTest5, chkProgramTest6}
            ' IndexOf returns -1 for any sender that is not a program-test picker, which skips
            ' this step. For example, dtProgTime3 gives i = 2 and writes ProgramTestTimes(2) when
            ' chkProgramTest3 is checked.
            Dim i As Integer = Array.IndexOf(oProgTimes, sender)
            If i >= 0 AndAlso oProgChecks(i).Checked Then .ProgramTestTimes(i).ProgramTime = oProgTimes(i).Value
            ' The list line index equals the RandomTestTimes slot index; the Add and Delete
            ' handlers keep this true.
            Dim iRt As Integer = lstRandomTimes.SelectedIndex
            If (sender Is dtRtStartTime OrElse sender Is dtRtEndTime) AndAlso iRt >= 0 Then
                If sender Is dtRtStartTime Then .RandomTestTimes(iRt).StartTime = dtRtStartTime.Value
                If sender Is dtRtEndTime Then .RandomTestTimes(iRt).EndTime = dtRtEndTime.Value
                ' The line is rebuilt so the list shows the new start or end time.
                lstRandomTimes.Items(iRt) = RandomTimeText(.RandomTestTimes(iRt))
            End If
        End With
    End Sub

    Private Sub m_oDevice_OptionsUploadCount(ByVal sender As Object, ByVal ea As Device.OptionsUploadArgs) Handles m_oDevice.OptionsUploadCount
        Progress = ea.iPercentComplete
        ' DoEvents lets the form repaint the bar and handle pending messages while the upload
        ' keeps raising events.
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Adds the random test set in the editor: it takes the first slot not listed yet (LoadValues
    ''' fills 24 unlisted slots when none are stored), else a new one, and lists it.
    ''' </summary>
    Private Sub tbtnAdd_Click(sender As Object, e As EventArgs) Handles tbtnAdd.Click
        Dim oTime As New PlusDomain.RandomTestTimeDO()
        oTime.Enable = True
        oTime.StartTime = dtRtStartTime.Value
        oTime.EndTime = dtRtEndTime.Value
        ' CInt throws for empty or non-numeric text, which stops the add with nothing stored.
        oTime.Window = CInt(txtRTWindow.Text)
        oTime.NoPrompt = chkNoPromptRRT.Checked
        ' Each day sets its own bit: Sunday &H80, Monday &H2 through Saturday &H40. For example,
        ' Monday and Friday give &H22.
        If chkRTSunday.Checked Then oTime.Days = oTime.Days Or &H80
        If chkRTMonday.Checked Then oTime.Days = oTime.Days Or &H2
        If chkRTTuesday.Checked Then oTime.Days = oTime.Days Or &H4
        If chkRTWednesday.Checked Then oTime.Days = oTime.Days Or &H8
        If chkRTThursday.Checked Then oTime.Days = oTime.Days Or &H10
        If chkRTFriday.Checked Then oTime.Days = oTime.Days Or &H20
        If chkRTSaturday.Checked Then oTime.Days = oTime.Days Or &H40
        ' The next slot is the number of listed lines. With 3 lines and 24 slots, slot 3 is
        ' overwritten. With 24 lines and 24 slots, a 25th slot is appended.
        Dim iSlot As Integer = lstRandomTimes.Items.Count
        If iSlot < m_oClientSettings.RandomTestTimes.Count Then
            m_oClientSettings.RandomTestTimes(iSlot) = oTime
        Else
            m_oClientSettings.RandomTestTimes.Add(oTime)
        End If
        lstRandomTimes.Items.Add(RandomTimeText(oTime))
    End Sub

    ''' <summary>
    ''' Removes the selected random test and its line; a blank slot takes its place at the end, so
    ''' the slot count stays as the device and the options file expect.
    ''' </summary>
    Private Sub tbtnDelete_Click(sender As Object, e As EventArgs) Handles tbtnDelete.Click
        Dim iRt As Integer = lstRandomTimes.SelectedIndex
        ' Nothing is selected, so there is nothing to remove.
        If iRt < 0 Then Exit Sub
        ' Removing the slot and the line at the same index shifts both the same way. For example,
        ' with 5 lines in 24 slots, deleting index 1 moves slots 2 to 4 down to 1 to 3 and appends
        ' a blank 24th. The next add then fills slot 4.
        m_oClientSettings.RandomTestTimes.RemoveAt(iRt)
        m_oClientSettings.RandomTestTimes.Add(New PlusDomain.RandomTestTimeDO())
        lstRandomTimes.Items.RemoveAt(iRt)
    End Sub

    ''' <summary>
    ''' One random test's line in lstRandomTimes, in LoadValues' format.
    ''' </summary>
    Private Function RandomTimeText(ByVal oTime As PlusDomain.RandomTestTimeDO) As String
        ' In an en-US culture, 8:00 to 10:00 with a 30 minute window on Monday and Friday gives
        ' "8:00 AM-10:00 AM 30 min. M F " followed by the prompt text.
        Dim sTest As String = oTime.StartTime.ToShortTimeString & "-" & oTime.EndTime.ToShortTimeString & " " & oTime.Window & " min. "
        ' Sunday is listed first even though its bit is the highest, matching the order of the day
        ' check boxes.
        If (oTime.Days And &H80) <> 0 Then sTest = sTest & "Su "
        If (oTime.Days And &H2) <> 0 Then sTest = sTest & "M "
        If (oTime.Days And &H4) <> 0 Then sTest = sTest & "Tu "
        If (oTime.Days And &H8) <> 0 Then sTest = sTest & "W "
        If (oTime.Days And &H10) <> 0 Then sTest = sTest & "Th "
        If (oTime.Days And &H20) <> 0 Then sTest = sTest & "F "
        If (oTime.Days And &H40) <> 0 Then sTest = sTest & "Sa "
        ' The line ends with either the no-prompt or the prompt resource text, taken from the
        ' client's language resource.
        If oTime.NoPrompt Then
            Return sTest & m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.NO_PROMPT)
        End If
        Return sTest & m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.PROMPT)
    End Function

#End Region

End Class
