' Edits the restricted-driving and immobilisation options held in a cClientOptionDR object and,
' when allowed, sends them to a device. On load it sets localized captions, fills every time
' dropdown with quarter-hour times, then copies the option values into the controls; OK copies the
' controls back into the same object, uploads it if AllowSave is true, and hides the form.
' ClientOption must be assigned before the form loads for values to appear, and before OK is
' pressed, since btnOK_Click writes through it. The two enable check boxes switch their group
' boxes and the shared drive-time panel.
Imports PlusClientData
Imports BRIDEVEL_DeviceCommon
Imports PlusResource
Imports SerDeviceComm
Imports PlusCommon
Public Class fRestrictedDriving
    Private ReadOnly m_fMainForm As fMain
    Private ReadOnly m_oClientData As IClientData
    ''' <summary>
    ''' Set by the constructor or replaced by SetDeviceObject; the shown code uses it only to upload
    ''' options from btnOK_Click.
    ''' </summary>
    Private WithEvents m_oDevice As PlusDeviceHandler.Device
    Private m_oClientOption As cClientOptionDR
    ''' <summary>
    ''' Gates the device upload in btnOK_Click; when False, OK only changes the option object in
    ''' memory.
    ''' </summary>
    Private m_bAllowSave As Boolean

    Public Property AllowSave As Boolean
        Set(ByVal Value As Boolean)
            m_bAllowSave = Value
        End Set
        Get
            Return (m_bAllowSave)
        End Get
    End Property

    ''' <summary>
    ''' Declared without a return type, so it returns Object; it always returns True and overrides
    ''' the device given to the constructor.
    ''' </summary>
    Public Function SetDeviceObject(ByVal oDevice As PlusDeviceHandler.Device)
        m_oDevice = oDevice
        Return True
    End Function

    ''' <summary>
    ''' Both handlers compute the panel state from both boxes, so the panel stays enabled while
    ''' either feature is on, whichever box changed last.
    ''' </summary>
    Private Sub chkImmobile_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkImmobile.CheckedChanged
        grpImmobile.Enabled = chkImmobile.Checked
        pnlServiceDriveTime.Enabled = (chkImmobile.Checked OrElse chkRestrict.Checked)
    End Sub

    Private Sub chkRestrict_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRestrict.CheckedChanged
        grpRestrict.Enabled = chkRestrict.Checked
        pnlServiceDriveTime.Enabled = (chkImmobile.Checked OrElse chkRestrict.Checked)
    End Sub

    ''' <summary>
    ''' LoadTimes must run before LoadSettings, because binding a DataSource selects the first item
    ''' and would overwrite any text already loaded. An exception is logged and the form still
    ''' shows, possibly half filled.
    ''' </summary>
    Private Sub fRestrictedDriving_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            SetupDisplay()
            LoadTimes()

            LoadSettings()
        Catch ex As Exception
            m_oClientData.LogException(ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' With no option object the controls keep their designer defaults. Day and time values are
    ''' loaded only for enabled features. Setting Checked raises CheckedChanged when the value
    ''' changes, which enables the matching group.
    ''' </summary>
    Private Sub LoadSettings()
        If (Not m_oClientOption Is Nothing) Then
            With m_oClientOption
                chkRestrict.Checked = .RestrictEnable
                If (chkRestrict.Checked) Then
                    chkASunday.Checked = .RestrictSundayA
                    chkAMonday.Checked = .RestrictMondayA
                    chkATuesday.Checked = .RestrictTuesdayA
                    chkAWednesday.Checked = .RestrictWednesdayA
                    chkAThursday.Checked = .RestrictThursdayA
                    chkAFriday.Checked = .RestrictFridayA
                    chkASaturday.Checked = .RestrictSaturdayA
                    ' ToShortTimeString uses the current culture, the same format LoadTimes used
                    ' for the list, so a time on a quarter hour matches an item. For example,
                    ' 13:30 shows as "1:30 PM" under US settings.
                    cboA1Start.Text = .RestrictStartTimeA1.ToShortTimeString
                    cboA1End.Text = .RestrictEndTimeA1.ToShortTimeString
                    cboA2Start.Text = .RestrictStartTimeA2.ToShortTimeString
                    cboA2End.Text = .RestrictEndTimeA2.ToShortTimeString
                    cboA3Start.Text = .RestrictStartTimeA3.ToShortTimeString
                    cboA3End.Text = .RestrictEndTimeA3.ToShortTimeString

                    chkBSunday.Checked = .RestrictSundayB
                    chkBMonday.Checked = .RestrictMondayB
                    chkBTuesday.Checked = .RestrictTuesdayB
                    chkBWednesday.Checked = .RestrictWednesdayB
                    chkBThursday.Checked = .RestrictThursdayB
                    chkBFriday.Checked = .RestrictFridayB
                    chkBSaturday.Checked = .RestrictSaturdayB
                    cboB1Start.Text = .RestrictStartTimeB1.ToShortTimeString
                    cboB1End.Text = .RestrictEndTimeB1.ToShortTimeString
                    cboB2Start.Text = .RestrictStartTimeB2.ToShortTimeString
                    cboB2End.Text = .RestrictEndTimeB2.ToShortTimeString
                    cboB3Start.Text = .RestrictStartTimeB3.ToShortTimeString
                    cboB3End.Text = .RestrictEndTimeB3.ToShortTimeString

                End If

                chkImmobile.Checked = .ImmobileEnable
                If (chkImmobile.Checked) Then

                    ' One stored DateTime is split into the date picker and the time combo;
                    ' btnOK_Click joins them again.
                    dtImmobleDate.Value = .ImmobileDT
                    cboImmobleTime.Text = .ImmobileDT.ToShortTimeString

                End If

                ' The allowed drive time is loaded whether or not either feature is enabled.
                txtAllowableDriveTime.Text = CStr(.RestrictAllowDriveTime)
            End With
        End If
    End Sub

    ''' <summary>
    ''' Builds the time strings shared by all combos, one every 15 minutes from
    ''' SQLHelper.SqlSmallDateTimeMin up to 11:59 PM on 1/1/1900. If the start is midnight of that
    ''' day, this gives 96 entries, 12:00 AM through 11:45 PM.
    ''' </summary>
    Private Sub LoadTimes()
        Dim oDates As New ArrayList
        Dim bDone As Boolean = False
        Dim dtStart As Date = SQLHelper.SqlSmallDateTimeMin
        Dim dtEnd As Date = #1/1/1900 11:59:00 PM#


        Do Until bDone
            oDates.Add(dtStart.ToShortTimeString)
            dtStart = dtStart.AddMinutes(15)
            ' The test follows the Add, so the start time is always in the list even if it lies
            ' after dtEnd.
            If (dtStart > dtEnd) Then bDone = True
        Loop

        cboImmobleTime.DataSource = oDates
        ' Each combo gets its own copy because combos bound to the same list object share one
        ' binding position on the form, and picking a time in one would change all of them.
        cboA1Start.DataSource = oDates.Clone
        cboA2Start.DataSource = oDates.Clone
        cboA3Start.DataSource = oDates.Clone
        cboA1End.DataSource = oDates.Clone
        cboA2End.DataSource = oDates.Clone
        cboA3End.DataSource = oDates.Clone

        cboB1Start.DataSource = oDates.Clone
        cboB2Start.DataSource = oDates.Clone
        cboB3Start.DataSource = oDates.Clone
        cboB1End.DataSource = oDates.Clone
        cboB2End.DataSource = oDates.Clone
        cboB3End.DataSource = oDates.Clone
    End Sub

    Public Property ClientOption As cClientOptionDR
        Set(ByVal Value As cClientOptionDR)
            m_oClientOption = Value
        End Set
        Get
            Return m_oClientOption
        End Get
    End Property

    ''' <summary>
    ''' Only stores references; ClientOption and AllowSave are set separately through their
    ''' properties.
    ''' </summary>
    Public Sub New(ByVal fMainForm As fMain, ByVal oClientData As PlusClientData.IClientData, ByVal oInterlock As PlusDeviceHandler.Device)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        m_fMainForm = fMainForm

        m_oClientData = oClientData
        m_oDevice = oInterlock
    End Sub

    ''' <summary>
    ''' The A and B day boxes use the same resource keys, so both groups show identical day names.
    ''' </summary>
    Private Sub SetupDisplay()
        Me.Text = m_oClientData.LangResource.GetTextC(ResTextClient.TXT_RESTRICT_TITLE)
        chkAFriday.Text = m_oClientData.LangResource.GetTextC(ResTextClient.TXT_RESTRICT_CHKFRIDAY)
        chkAMonday.Text = m_oClientData.LangResource.GetTextC(ResTextClient.TXT_RESTRICT_CHKMONDAY)
        chkASaturday.Text = m_oClientData.LangResource.GetTextC(ResTextClient.TXT_RESTRICT_CHKSATURDAY)
        chkASunday.Text = m_oClientData.LangResource.GetTextC(ResTextClient.TXT_RESTRICT_CHKSUNDAY)
        chkAThursday.Text = m_oClientData.LangResource.GetTextC(ResTextClient.TXT_RESTRICT_CHKTHRUSDAY)
        chkATuesday.Text = m_oClientData.LangResource.GetTextC(ResTextClient.TXT_RESTRICT_CHKTUESDAY)
        chkAWednesday.Text = m_oClientData.LangResource.GetTextC(ResTextClient.TXT_RESTRICT_CHKWEDNESDAY)

        chkBFriday.Text = m_oClientData.LangResource.GetTextC(ResTextClient.TXT_RESTRICT_CHKFRIDAY)
        chkBMonday.Text = m_oClientData.LangResource.GetTextC(ResTextClient.TXT_RESTRICT_CHKMONDAY)
        chkBSaturday.Text = m_oClientData.LangResource.GetTextC(ResTextClient.TXT_RESTRICT_CHKSATURDAY)
        chkBSunday.Text = m_oClientData.LangResource.GetTextC(ResTextClient.TXT_RESTRICT_CHKSUNDAY)
        chkBThursday.Text = m_oClientData.LangResource.GetTextC(ResTextClient.TXT_RESTRICT_CHKTHRUSDAY)
        chkBTuesday.Text = m_oClientData.LangResource.GetTextC(ResTextClient.TXT_RESTRICT_CHKTUESDAY)
        chkBWednesday.Text = m_oClientData.LangResource.GetTextC(ResTextClient.TXT_RESTRICT_CHKWEDNESDAY)

        lblDate.Text = m_oClientData.LangResource.GetTextC(ResTextClient.TXT_RESTRICT_LBLDATE)
        lblbImmoTime.Text = m_oClientData.LangResource.GetTextC(ResTextClient.TXT_RESTRICT_LBLDIMMOTIME)
        lblAllowable.Text = m_oClientData.LangResource.GetTextC(ResTextClient.TXT_RESTRICT_LBLALLOWABLE)
        lblAllowDriveTime1.Text = m_oClientData.LangResource.GetTextC(ResTextClient.TXT_RESTRICT_LBLALLOWTIME)
        lblAllowDriveTime2.Text = m_oClientData.LangResource.GetTextC(ResTextClient.TXT_RESTRICT_LBLALLOWTIME)
        grpFirstResDays.Text = m_oClientData.LangResource.GetTextC(ResTextClient.TXT_RESTRICT_FRESTCADAYS)
        grpSecondResDays.Text = m_oClientData.LangResource.GetTextC(ResTextClient.TXT_RESTRICT_FRESTCBDAYS)
        chkImmobile.Text = m_oClientData.LangResource.GetTextC(ResTextClient.TXT_RESTRICT_CHKIMMOBILE)
        ' The restrict check box reuses the window title text.
        chkRestrict.Text = m_oClientData.LangResource.GetTextC(ResTextClient.TXT_RESTRICT_TITLE)

    End Sub

    ''' <summary>
    ''' Only enabled sections are written back; a disabled feature keeps its earlier stored days and
    ''' times while its enable flag is cleared.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            With m_oClientOption
                .RestrictEnable = chkRestrict.Checked
                If (chkRestrict.Checked) Then
                    .RestrictSundayA = chkASunday.Checked
                    .RestrictMondayA = chkAMonday.Checked
                    .RestrictTuesdayA = chkATuesday.Checked
                    .RestrictWednesdayA = chkAWednesday.Checked
                    .RestrictThursdayA = chkAThursday.Checked
                    .RestrictFridayA = chkAFriday.Checked
                    .RestrictSaturdayA = chkASaturday.Checked
                    ' Times are rebuilt on the base date 1/1/1900 and parsed with the current
                    ' culture. Text that is not a valid time throws; the error is logged, the form
                    ' stays open, and the fields already assigned stay changed.
                    .RestrictStartTimeA1 = CDate("1/1/1900 " & cboA1Start.Text)
                    .RestrictEndTimeA1 = CDate("1/1/1900 " & cboA1End.Text)
                    .RestrictStartTimeA2 = CDate("1/1/1900 " & cboA2Start.Text)
                    .RestrictEndTimeA2 = CDate("1/1/1900 " & cboA2End.Text)
                    .RestrictStartTimeA3 = CDate("1/1/1900 " & cboA3Start.Text)
                    .RestrictEndTimeA3 = CDate("1/1/1900 " & cboA3End.Text)

                    .RestrictSundayB = chkBSunday.Checked
                    .RestrictMondayB = chkBMonday.Checked
                    .RestrictTuesdayB = chkBTuesday.Checked
                    .RestrictWednesdayB = chkBWednesday.Checked
                    .RestrictThursdayB = chkBThursday.Checked
                    .RestrictFridayB = chkBFriday.Checked
                    .RestrictSaturdayB = chkBSaturday.Checked
                    .RestrictStartTimeB1 = CDate("1/1/1900 " & cboB1Start.Text)
                    .RestrictEndTimeB1 = CDate("1/1/1900 " & cboB1End.Text)
                    .RestrictStartTimeB2 = CDate("1/1/1900 " & cboB2Start.Text)
                    .RestrictEndTimeB2 = CDate("1/1/1900 " & cboB2End.Text)
                    .RestrictStartTimeB3 = CDate("1/1/1900 " & cboB3Start.Text)
                    .RestrictEndTimeB3 = CDate("1/1/1900 " & cboB3End.Text)

                End If

                .ImmobileEnable = chkImmobile.Checked
                If (chkImmobile.Checked) Then
                    ' Joins the picker's date and the combo's time, both as culture-formatted
                    ' text, into one DateTime.
                    .ImmobileDT = CDate(dtImmobleDate.Value.ToShortDateString & " " & cboImmobleTime.Text)
                End If

                If (chkRestrict.Checked OrElse chkImmobile.Checked) Then
                    ' CInt throws on empty or non-numeric text and rounds decimals to the nearest
                    ' even integer, so "2.5" becomes 2.
                    .RestrictAllowDriveTime = CInt(txtAllowableDriveTime.Text)
                End If

            End With

            If (m_bAllowSave) Then
                ' Sends the whole option object, including any values that were not changed on
                ' this form.
                m_oDevice.UploadClientOptions(m_oClientOption)
            End If

            ' Hide keeps the form instance and its ClientOption available to the caller after OK.
            Me.Hide()
        Catch ex As Exception
            m_oClientData.LogException(ex, False)
        End Try
    End Sub

End Class
