<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fRestrictedDriving
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.chkRestrict = New System.Windows.Forms.CheckBox()
        Me.chkImmobile = New System.Windows.Forms.CheckBox()
        Me.grpImmobile = New System.Windows.Forms.GroupBox()
        Me.cboImmobleTime = New System.Windows.Forms.ComboBox()
        Me.lblDate = New System.Windows.Forms.Label()
        Me.dtImmobleDate = New System.Windows.Forms.DateTimePicker()
        Me.lblbImmoTime = New System.Windows.Forms.Label()
        Me.txtAllowableDriveTime = New System.Windows.Forms.TextBox()
        Me.lblAllowable = New System.Windows.Forms.Label()
        Me.grpRestrict = New System.Windows.Forms.GroupBox()
        Me.grpSecondResDays = New System.Windows.Forms.GroupBox()
        Me.lblTo6 = New System.Windows.Forms.Label()
        Me.chkBSaturday = New System.Windows.Forms.CheckBox()
        Me.lblAllowDriveTime2 = New System.Windows.Forms.Label()
        Me.chkBTuesday = New System.Windows.Forms.CheckBox()
        Me.cboB3End = New System.Windows.Forms.ComboBox()
        Me.chkBWednesday = New System.Windows.Forms.CheckBox()
        Me.cboB1Start = New System.Windows.Forms.ComboBox()
        Me.cboB3Start = New System.Windows.Forms.ComboBox()
        Me.chkBSunday = New System.Windows.Forms.CheckBox()
        Me.cboB1End = New System.Windows.Forms.ComboBox()
        Me.chkBThursday = New System.Windows.Forms.CheckBox()
        Me.lblTo5 = New System.Windows.Forms.Label()
        Me.chkBFriday = New System.Windows.Forms.CheckBox()
        Me.lblTo4 = New System.Windows.Forms.Label()
        Me.chkBMonday = New System.Windows.Forms.CheckBox()
        Me.cboB2End = New System.Windows.Forms.ComboBox()
        Me.cboB2Start = New System.Windows.Forms.ComboBox()
        Me.grpFirstResDays = New System.Windows.Forms.GroupBox()
        Me.lblTo3 = New System.Windows.Forms.Label()
        Me.chkASaturday = New System.Windows.Forms.CheckBox()
        Me.lblAllowDriveTime1 = New System.Windows.Forms.Label()
        Me.cboA3End = New System.Windows.Forms.ComboBox()
        Me.chkATuesday = New System.Windows.Forms.CheckBox()
        Me.cboA1Start = New System.Windows.Forms.ComboBox()
        Me.chkAWednesday = New System.Windows.Forms.CheckBox()
        Me.cboA3Start = New System.Windows.Forms.ComboBox()
        Me.chkASunday = New System.Windows.Forms.CheckBox()
        Me.cboA1End = New System.Windows.Forms.ComboBox()
        Me.chkAThursday = New System.Windows.Forms.CheckBox()
        Me.lblTo2 = New System.Windows.Forms.Label()
        Me.chkAFriday = New System.Windows.Forms.CheckBox()
        Me.lblTo1 = New System.Windows.Forms.Label()
        Me.chkAMonday = New System.Windows.Forms.CheckBox()
        Me.cboA2End = New System.Windows.Forms.ComboBox()
        Me.cboA2Start = New System.Windows.Forms.ComboBox()
        Me.pnlServiceDriveTime = New System.Windows.Forms.Panel()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.grpImmobile.SuspendLayout()
        Me.grpRestrict.SuspendLayout()
        Me.grpSecondResDays.SuspendLayout()
        Me.grpFirstResDays.SuspendLayout()
        Me.pnlServiceDriveTime.SuspendLayout()
        Me.SuspendLayout()
        '
        'chkRestrict
        '
        Me.chkRestrict.AutoSize = True
        Me.chkRestrict.Location = New System.Drawing.Point(37, 143)
        Me.chkRestrict.Margin = New System.Windows.Forms.Padding(4)
        Me.chkRestrict.Name = "chkRestrict"
        Me.chkRestrict.Size = New System.Drawing.Size(142, 21)
        Me.chkRestrict.TabIndex = 4
        Me.chkRestrict.Text = "Restricted Driving"
        Me.chkRestrict.UseVisualStyleBackColor = True
        '
        'chkImmobile
        '
        Me.chkImmobile.AutoSize = True
        Me.chkImmobile.Location = New System.Drawing.Point(37, 15)
        Me.chkImmobile.Margin = New System.Windows.Forms.Padding(4)
        Me.chkImmobile.Name = "chkImmobile"
        Me.chkImmobile.Size = New System.Drawing.Size(118, 21)
        Me.chkImmobile.TabIndex = 1
        Me.chkImmobile.Text = "Immobilization"
        Me.chkImmobile.UseVisualStyleBackColor = True
        '
        'grpImmobile
        '
        Me.grpImmobile.Controls.Add(Me.cboImmobleTime)
        Me.grpImmobile.Controls.Add(Me.lblDate)
        Me.grpImmobile.Controls.Add(Me.dtImmobleDate)
        Me.grpImmobile.Controls.Add(Me.lblbImmoTime)
        Me.grpImmobile.Enabled = False
        Me.grpImmobile.Location = New System.Drawing.Point(29, 15)
        Me.grpImmobile.Margin = New System.Windows.Forms.Padding(4)
        Me.grpImmobile.Name = "grpImmobile"
        Me.grpImmobile.Padding = New System.Windows.Forms.Padding(4)
        Me.grpImmobile.Size = New System.Drawing.Size(553, 121)
        Me.grpImmobile.TabIndex = 4
        Me.grpImmobile.TabStop = False
        '
        'cboImmobleTime
        '
        Me.cboImmobleTime.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.cboImmobleTime.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cboImmobleTime.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboImmobleTime.FormattingEnabled = True
        Me.cboImmobleTime.Items.AddRange(New Object() {"12:00 AM", "12:15 AM", "12:30 AM"})
        Me.cboImmobleTime.Location = New System.Drawing.Point(197, 76)
        Me.cboImmobleTime.Margin = New System.Windows.Forms.Padding(4)
        Me.cboImmobleTime.Name = "cboImmobleTime"
        Me.cboImmobleTime.Size = New System.Drawing.Size(92, 24)
        Me.cboImmobleTime.TabIndex = 3
        '
        'lblDate
        '
        Me.lblDate.AutoSize = True
        Me.lblDate.Location = New System.Drawing.Point(28, 44)
        Me.lblDate.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblDate.Name = "lblDate"
        Me.lblDate.Size = New System.Drawing.Size(38, 17)
        Me.lblDate.TabIndex = 5
        Me.lblDate.Text = "Date"
        '
        'dtImmobleDate
        '
        Me.dtImmobleDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtImmobleDate.Location = New System.Drawing.Point(164, 44)
        Me.dtImmobleDate.Margin = New System.Windows.Forms.Padding(4)
        Me.dtImmobleDate.Name = "dtImmobleDate"
        Me.dtImmobleDate.Size = New System.Drawing.Size(125, 22)
        Me.dtImmobleDate.TabIndex = 2
        '
        'lblbImmoTime
        '
        Me.lblbImmoTime.Location = New System.Drawing.Point(28, 76)
        Me.lblbImmoTime.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblbImmoTime.Name = "lblbImmoTime"
        Me.lblbImmoTime.Size = New System.Drawing.Size(161, 26)
        Me.lblbImmoTime.TabIndex = 9
        Me.lblbImmoTime.Text = "Immobilization Time"
        '
        'txtAllowableDriveTime
        '
        Me.txtAllowableDriveTime.Location = New System.Drawing.Point(209, 0)
        Me.txtAllowableDriveTime.Margin = New System.Windows.Forms.Padding(4)
        Me.txtAllowableDriveTime.Name = "txtAllowableDriveTime"
        Me.txtAllowableDriveTime.Size = New System.Drawing.Size(52, 22)
        Me.txtAllowableDriveTime.TabIndex = 31
        Me.txtAllowableDriveTime.Text = "60"
        '
        'lblAllowable
        '
        Me.lblAllowable.Location = New System.Drawing.Point(4, 0)
        Me.lblAllowable.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblAllowable.Name = "lblAllowable"
        Me.lblAllowable.Size = New System.Drawing.Size(200, 46)
        Me.lblAllowable.TabIndex = 7
        Me.lblAllowable.Text = "Allowable drive time before and after service date (min)"
        '
        'grpRestrict
        '
        Me.grpRestrict.Controls.Add(Me.grpSecondResDays)
        Me.grpRestrict.Controls.Add(Me.grpFirstResDays)
        Me.grpRestrict.Enabled = False
        Me.grpRestrict.Location = New System.Drawing.Point(29, 143)
        Me.grpRestrict.Margin = New System.Windows.Forms.Padding(4)
        Me.grpRestrict.Name = "grpRestrict"
        Me.grpRestrict.Padding = New System.Windows.Forms.Padding(4)
        Me.grpRestrict.Size = New System.Drawing.Size(553, 310)
        Me.grpRestrict.TabIndex = 5
        Me.grpRestrict.TabStop = False
        '
        'grpSecondResDays
        '
        Me.grpSecondResDays.Controls.Add(Me.lblTo6)
        Me.grpSecondResDays.Controls.Add(Me.chkBSaturday)
        Me.grpSecondResDays.Controls.Add(Me.lblAllowDriveTime2)
        Me.grpSecondResDays.Controls.Add(Me.chkBTuesday)
        Me.grpSecondResDays.Controls.Add(Me.cboB3End)
        Me.grpSecondResDays.Controls.Add(Me.chkBWednesday)
        Me.grpSecondResDays.Controls.Add(Me.cboB1Start)
        Me.grpSecondResDays.Controls.Add(Me.cboB3Start)
        Me.grpSecondResDays.Controls.Add(Me.chkBSunday)
        Me.grpSecondResDays.Controls.Add(Me.cboB1End)
        Me.grpSecondResDays.Controls.Add(Me.chkBThursday)
        Me.grpSecondResDays.Controls.Add(Me.lblTo5)
        Me.grpSecondResDays.Controls.Add(Me.chkBFriday)
        Me.grpSecondResDays.Controls.Add(Me.lblTo4)
        Me.grpSecondResDays.Controls.Add(Me.chkBMonday)
        Me.grpSecondResDays.Controls.Add(Me.cboB2End)
        Me.grpSecondResDays.Controls.Add(Me.cboB2Start)
        Me.grpSecondResDays.Location = New System.Drawing.Point(280, 41)
        Me.grpSecondResDays.Margin = New System.Windows.Forms.Padding(4)
        Me.grpSecondResDays.Name = "grpSecondResDays"
        Me.grpSecondResDays.Padding = New System.Windows.Forms.Padding(4)
        Me.grpSecondResDays.Size = New System.Drawing.Size(248, 255)
        Me.grpSecondResDays.TabIndex = 0
        Me.grpSecondResDays.TabStop = False
        Me.grpSecondResDays.Text = "Second set of Restricted Days"
        '
        'lblTo6
        '
        Me.lblTo6.AutoSize = True
        Me.lblTo6.Location = New System.Drawing.Point(115, 218)
        Me.lblTo6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblTo6.Name = "lblTo6"
        Me.lblTo6.Size = New System.Drawing.Size(20, 17)
        Me.lblTo6.TabIndex = 16
        Me.lblTo6.Text = "to"
        '
        'chkBSaturday
        '
        Me.chkBSaturday.AutoSize = True
        Me.chkBSaturday.Location = New System.Drawing.Point(129, 108)
        Me.chkBSaturday.Margin = New System.Windows.Forms.Padding(4)
        Me.chkBSaturday.Name = "chkBSaturday"
        Me.chkBSaturday.Size = New System.Drawing.Size(87, 21)
        Me.chkBSaturday.TabIndex = 24
        Me.chkBSaturday.Text = "Saturday"
        Me.chkBSaturday.UseVisualStyleBackColor = True
        '
        'lblAllowDriveTime2
        '
        Me.lblAllowDriveTime2.AutoSize = True
        Me.lblAllowDriveTime2.Location = New System.Drawing.Point(13, 128)
        Me.lblAllowDriveTime2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblAllowDriveTime2.Name = "lblAllowDriveTime2"
        Me.lblAllowDriveTime2.Size = New System.Drawing.Size(146, 17)
        Me.lblAllowDriveTime2.TabIndex = 10
        Me.lblAllowDriveTime2.Text = "Allowable Drive Times"
        '
        'chkBTuesday
        '
        Me.chkBTuesday.AutoSize = True
        Me.chkBTuesday.Location = New System.Drawing.Point(13, 80)
        Me.chkBTuesday.Margin = New System.Windows.Forms.Padding(4)
        Me.chkBTuesday.Name = "chkBTuesday"
        Me.chkBTuesday.Size = New System.Drawing.Size(85, 21)
        Me.chkBTuesday.TabIndex = 20
        Me.chkBTuesday.Text = "Tuesday"
        Me.chkBTuesday.UseVisualStyleBackColor = True
        '
        'cboB3End
        '
        Me.cboB3End.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.cboB3End.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cboB3End.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboB3End.FormattingEnabled = True
        Me.cboB3End.Items.AddRange(New Object() {"12:00 AM", "12:15 AM", "12:30 AM"})
        Me.cboB3End.Location = New System.Drawing.Point(144, 214)
        Me.cboB3End.Margin = New System.Windows.Forms.Padding(4)
        Me.cboB3End.Name = "cboB3End"
        Me.cboB3End.Size = New System.Drawing.Size(92, 24)
        Me.cboB3End.TabIndex = 30
        '
        'chkBWednesday
        '
        Me.chkBWednesday.AutoSize = True
        Me.chkBWednesday.Location = New System.Drawing.Point(129, 23)
        Me.chkBWednesday.Margin = New System.Windows.Forms.Padding(4)
        Me.chkBWednesday.Name = "chkBWednesday"
        Me.chkBWednesday.Size = New System.Drawing.Size(105, 21)
        Me.chkBWednesday.TabIndex = 21
        Me.chkBWednesday.Text = "Wednesday"
        Me.chkBWednesday.UseVisualStyleBackColor = True
        '
        'cboB1Start
        '
        Me.cboB1Start.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.cboB1Start.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cboB1Start.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboB1Start.FormattingEnabled = True
        Me.cboB1Start.Items.AddRange(New Object() {"12:00 AM", "12:15 AM", "12:30 AM"})
        Me.cboB1Start.Location = New System.Drawing.Point(13, 148)
        Me.cboB1Start.Margin = New System.Windows.Forms.Padding(4)
        Me.cboB1Start.Name = "cboB1Start"
        Me.cboB1Start.Size = New System.Drawing.Size(92, 24)
        Me.cboB1Start.TabIndex = 25
        '
        'cboB3Start
        '
        Me.cboB3Start.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.cboB3Start.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cboB3Start.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboB3Start.FormattingEnabled = True
        Me.cboB3Start.Items.AddRange(New Object() {"12:00 AM", "12:15 AM", "12:30 AM"})
        Me.cboB3Start.Location = New System.Drawing.Point(13, 214)
        Me.cboB3Start.Margin = New System.Windows.Forms.Padding(4)
        Me.cboB3Start.Name = "cboB3Start"
        Me.cboB3Start.Size = New System.Drawing.Size(92, 24)
        Me.cboB3Start.TabIndex = 29
        '
        'chkBSunday
        '
        Me.chkBSunday.AutoSize = True
        Me.chkBSunday.Location = New System.Drawing.Point(13, 23)
        Me.chkBSunday.Margin = New System.Windows.Forms.Padding(4)
        Me.chkBSunday.Name = "chkBSunday"
        Me.chkBSunday.Size = New System.Drawing.Size(78, 21)
        Me.chkBSunday.TabIndex = 18
        Me.chkBSunday.Text = "Sunday"
        Me.chkBSunday.UseVisualStyleBackColor = True
        '
        'cboB1End
        '
        Me.cboB1End.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.cboB1End.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cboB1End.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboB1End.FormattingEnabled = True
        Me.cboB1End.Items.AddRange(New Object() {"12:00 AM", "12:15 AM", "12:30 AM"})
        Me.cboB1End.Location = New System.Drawing.Point(144, 148)
        Me.cboB1End.Margin = New System.Windows.Forms.Padding(4)
        Me.cboB1End.Name = "cboB1End"
        Me.cboB1End.Size = New System.Drawing.Size(92, 24)
        Me.cboB1End.TabIndex = 26
        '
        'chkBThursday
        '
        Me.chkBThursday.AutoSize = True
        Me.chkBThursday.Location = New System.Drawing.Point(129, 52)
        Me.chkBThursday.Margin = New System.Windows.Forms.Padding(4)
        Me.chkBThursday.Name = "chkBThursday"
        Me.chkBThursday.Size = New System.Drawing.Size(90, 21)
        Me.chkBThursday.TabIndex = 22
        Me.chkBThursday.Text = "Thrusday"
        Me.chkBThursday.UseVisualStyleBackColor = True
        '
        'lblTo5
        '
        Me.lblTo5.AutoSize = True
        Me.lblTo5.Location = New System.Drawing.Point(115, 185)
        Me.lblTo5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblTo5.Name = "lblTo5"
        Me.lblTo5.Size = New System.Drawing.Size(20, 17)
        Me.lblTo5.TabIndex = 13
        Me.lblTo5.Text = "to"
        '
        'chkBFriday
        '
        Me.chkBFriday.AutoSize = True
        Me.chkBFriday.Location = New System.Drawing.Point(129, 80)
        Me.chkBFriday.Margin = New System.Windows.Forms.Padding(4)
        Me.chkBFriday.Name = "chkBFriday"
        Me.chkBFriday.Size = New System.Drawing.Size(69, 21)
        Me.chkBFriday.TabIndex = 23
        Me.chkBFriday.Text = "Friday"
        Me.chkBFriday.UseVisualStyleBackColor = True
        '
        'lblTo4
        '
        Me.lblTo4.AutoSize = True
        Me.lblTo4.Location = New System.Drawing.Point(115, 151)
        Me.lblTo4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblTo4.Name = "lblTo4"
        Me.lblTo4.Size = New System.Drawing.Size(20, 17)
        Me.lblTo4.TabIndex = 9
        Me.lblTo4.Text = "to"
        '
        'chkBMonday
        '
        Me.chkBMonday.AutoSize = True
        Me.chkBMonday.Location = New System.Drawing.Point(13, 52)
        Me.chkBMonday.Margin = New System.Windows.Forms.Padding(4)
        Me.chkBMonday.Name = "chkBMonday"
        Me.chkBMonday.Size = New System.Drawing.Size(80, 21)
        Me.chkBMonday.TabIndex = 19
        Me.chkBMonday.Text = "Monday"
        Me.chkBMonday.UseVisualStyleBackColor = True
        '
        'cboB2End
        '
        Me.cboB2End.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.cboB2End.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cboB2End.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboB2End.FormattingEnabled = True
        Me.cboB2End.Items.AddRange(New Object() {"12:00 AM", "12:15 AM", "12:30 AM"})
        Me.cboB2End.Location = New System.Drawing.Point(144, 181)
        Me.cboB2End.Margin = New System.Windows.Forms.Padding(4)
        Me.cboB2End.Name = "cboB2End"
        Me.cboB2End.Size = New System.Drawing.Size(92, 24)
        Me.cboB2End.TabIndex = 28
        '
        'cboB2Start
        '
        Me.cboB2Start.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.cboB2Start.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cboB2Start.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboB2Start.FormattingEnabled = True
        Me.cboB2Start.Items.AddRange(New Object() {"12:00 AM", "12:15 AM", "12:30 AM"})
        Me.cboB2Start.Location = New System.Drawing.Point(13, 181)
        Me.cboB2Start.Margin = New System.Windows.Forms.Padding(4)
        Me.cboB2Start.Name = "cboB2Start"
        Me.cboB2Start.Size = New System.Drawing.Size(92, 24)
        Me.cboB2Start.TabIndex = 27
        '
        'grpFirstResDays
        '
        Me.grpFirstResDays.Controls.Add(Me.lblTo3)
        Me.grpFirstResDays.Controls.Add(Me.chkASaturday)
        Me.grpFirstResDays.Controls.Add(Me.lblAllowDriveTime1)
        Me.grpFirstResDays.Controls.Add(Me.cboA3End)
        Me.grpFirstResDays.Controls.Add(Me.chkATuesday)
        Me.grpFirstResDays.Controls.Add(Me.cboA1Start)
        Me.grpFirstResDays.Controls.Add(Me.chkAWednesday)
        Me.grpFirstResDays.Controls.Add(Me.cboA3Start)
        Me.grpFirstResDays.Controls.Add(Me.chkASunday)
        Me.grpFirstResDays.Controls.Add(Me.cboA1End)
        Me.grpFirstResDays.Controls.Add(Me.chkAThursday)
        Me.grpFirstResDays.Controls.Add(Me.lblTo2)
        Me.grpFirstResDays.Controls.Add(Me.chkAFriday)
        Me.grpFirstResDays.Controls.Add(Me.lblTo1)
        Me.grpFirstResDays.Controls.Add(Me.chkAMonday)
        Me.grpFirstResDays.Controls.Add(Me.cboA2End)
        Me.grpFirstResDays.Controls.Add(Me.cboA2Start)
        Me.grpFirstResDays.Location = New System.Drawing.Point(24, 41)
        Me.grpFirstResDays.Margin = New System.Windows.Forms.Padding(4)
        Me.grpFirstResDays.Name = "grpFirstResDays"
        Me.grpFirstResDays.Padding = New System.Windows.Forms.Padding(4)
        Me.grpFirstResDays.Size = New System.Drawing.Size(248, 255)
        Me.grpFirstResDays.TabIndex = 0
        Me.grpFirstResDays.TabStop = False
        Me.grpFirstResDays.Text = "First set of Restricted Days"
        '
        'lblTo3
        '
        Me.lblTo3.AutoSize = True
        Me.lblTo3.Location = New System.Drawing.Point(111, 218)
        Me.lblTo3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblTo3.Name = "lblTo3"
        Me.lblTo3.Size = New System.Drawing.Size(20, 17)
        Me.lblTo3.TabIndex = 16
        Me.lblTo3.Text = "to"
        '
        'chkASaturday
        '
        Me.chkASaturday.AutoSize = True
        Me.chkASaturday.Location = New System.Drawing.Point(129, 108)
        Me.chkASaturday.Margin = New System.Windows.Forms.Padding(4)
        Me.chkASaturday.Name = "chkASaturday"
        Me.chkASaturday.Size = New System.Drawing.Size(87, 21)
        Me.chkASaturday.TabIndex = 11
        Me.chkASaturday.Text = "Saturday"
        Me.chkASaturday.UseVisualStyleBackColor = True
        '
        'lblAllowDriveTime1
        '
        Me.lblAllowDriveTime1.AutoSize = True
        Me.lblAllowDriveTime1.Location = New System.Drawing.Point(9, 128)
        Me.lblAllowDriveTime1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblAllowDriveTime1.Name = "lblAllowDriveTime1"
        Me.lblAllowDriveTime1.Size = New System.Drawing.Size(146, 17)
        Me.lblAllowDriveTime1.TabIndex = 10
        Me.lblAllowDriveTime1.Text = "Allowable Drive Times"
        '
        'cboA3End
        '
        Me.cboA3End.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.cboA3End.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cboA3End.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboA3End.FormattingEnabled = True
        Me.cboA3End.Items.AddRange(New Object() {"12:00 AM", "12:15 AM", "12:30 AM"})
        Me.cboA3End.Location = New System.Drawing.Point(140, 214)
        Me.cboA3End.Margin = New System.Windows.Forms.Padding(4)
        Me.cboA3End.Name = "cboA3End"
        Me.cboA3End.Size = New System.Drawing.Size(92, 24)
        Me.cboA3End.TabIndex = 17
        '
        'chkATuesday
        '
        Me.chkATuesday.AutoSize = True
        Me.chkATuesday.Location = New System.Drawing.Point(13, 80)
        Me.chkATuesday.Margin = New System.Windows.Forms.Padding(4)
        Me.chkATuesday.Name = "chkATuesday"
        Me.chkATuesday.Size = New System.Drawing.Size(85, 21)
        Me.chkATuesday.TabIndex = 7
        Me.chkATuesday.Text = "Tuesday"
        Me.chkATuesday.UseVisualStyleBackColor = True
        '
        'cboA1Start
        '
        Me.cboA1Start.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.cboA1Start.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cboA1Start.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboA1Start.FormattingEnabled = True
        Me.cboA1Start.Items.AddRange(New Object() {"12:00 AM", "12:15 AM", "12:30 AM"})
        Me.cboA1Start.Location = New System.Drawing.Point(9, 148)
        Me.cboA1Start.Margin = New System.Windows.Forms.Padding(4)
        Me.cboA1Start.Name = "cboA1Start"
        Me.cboA1Start.Size = New System.Drawing.Size(92, 24)
        Me.cboA1Start.TabIndex = 12
        '
        'chkAWednesday
        '
        Me.chkAWednesday.AutoSize = True
        Me.chkAWednesday.Location = New System.Drawing.Point(129, 23)
        Me.chkAWednesday.Margin = New System.Windows.Forms.Padding(4)
        Me.chkAWednesday.Name = "chkAWednesday"
        Me.chkAWednesday.Size = New System.Drawing.Size(105, 21)
        Me.chkAWednesday.TabIndex = 8
        Me.chkAWednesday.Text = "Wednesday"
        Me.chkAWednesday.UseVisualStyleBackColor = True
        '
        'cboA3Start
        '
        Me.cboA3Start.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.cboA3Start.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cboA3Start.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboA3Start.FormattingEnabled = True
        Me.cboA3Start.Items.AddRange(New Object() {"12:00 AM", "12:15 AM", "12:30 AM"})
        Me.cboA3Start.Location = New System.Drawing.Point(9, 214)
        Me.cboA3Start.Margin = New System.Windows.Forms.Padding(4)
        Me.cboA3Start.Name = "cboA3Start"
        Me.cboA3Start.Size = New System.Drawing.Size(92, 24)
        Me.cboA3Start.TabIndex = 16
        '
        'chkASunday
        '
        Me.chkASunday.AutoSize = True
        Me.chkASunday.Location = New System.Drawing.Point(13, 23)
        Me.chkASunday.Margin = New System.Windows.Forms.Padding(4)
        Me.chkASunday.Name = "chkASunday"
        Me.chkASunday.Size = New System.Drawing.Size(78, 21)
        Me.chkASunday.TabIndex = 5
        Me.chkASunday.Text = "Sunday"
        Me.chkASunday.UseVisualStyleBackColor = True
        '
        'cboA1End
        '
        Me.cboA1End.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.cboA1End.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cboA1End.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboA1End.FormattingEnabled = True
        Me.cboA1End.Items.AddRange(New Object() {"12:00 AM", "12:15 AM", "12:30 AM"})
        Me.cboA1End.Location = New System.Drawing.Point(140, 148)
        Me.cboA1End.Margin = New System.Windows.Forms.Padding(4)
        Me.cboA1End.Name = "cboA1End"
        Me.cboA1End.Size = New System.Drawing.Size(92, 24)
        Me.cboA1End.TabIndex = 13
        '
        'chkAThursday
        '
        Me.chkAThursday.AutoSize = True
        Me.chkAThursday.Location = New System.Drawing.Point(129, 52)
        Me.chkAThursday.Margin = New System.Windows.Forms.Padding(4)
        Me.chkAThursday.Name = "chkAThursday"
        Me.chkAThursday.Size = New System.Drawing.Size(90, 21)
        Me.chkAThursday.TabIndex = 9
        Me.chkAThursday.Text = "Thrusday"
        Me.chkAThursday.UseVisualStyleBackColor = True
        '
        'lblTo2
        '
        Me.lblTo2.AutoSize = True
        Me.lblTo2.Location = New System.Drawing.Point(111, 185)
        Me.lblTo2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblTo2.Name = "lblTo2"
        Me.lblTo2.Size = New System.Drawing.Size(20, 17)
        Me.lblTo2.TabIndex = 13
        Me.lblTo2.Text = "to"
        '
        'chkAFriday
        '
        Me.chkAFriday.AutoSize = True
        Me.chkAFriday.Location = New System.Drawing.Point(129, 80)
        Me.chkAFriday.Margin = New System.Windows.Forms.Padding(4)
        Me.chkAFriday.Name = "chkAFriday"
        Me.chkAFriday.Size = New System.Drawing.Size(69, 21)
        Me.chkAFriday.TabIndex = 10
        Me.chkAFriday.Text = "Friday"
        Me.chkAFriday.UseVisualStyleBackColor = True
        '
        'lblTo1
        '
        Me.lblTo1.AutoSize = True
        Me.lblTo1.Location = New System.Drawing.Point(111, 151)
        Me.lblTo1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblTo1.Name = "lblTo1"
        Me.lblTo1.Size = New System.Drawing.Size(20, 17)
        Me.lblTo1.TabIndex = 9
        Me.lblTo1.Text = "to"
        '
        'chkAMonday
        '
        Me.chkAMonday.AutoSize = True
        Me.chkAMonday.Location = New System.Drawing.Point(13, 52)
        Me.chkAMonday.Margin = New System.Windows.Forms.Padding(4)
        Me.chkAMonday.Name = "chkAMonday"
        Me.chkAMonday.Size = New System.Drawing.Size(80, 21)
        Me.chkAMonday.TabIndex = 6
        Me.chkAMonday.Text = "Monday"
        Me.chkAMonday.UseVisualStyleBackColor = True
        '
        'cboA2End
        '
        Me.cboA2End.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.cboA2End.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cboA2End.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboA2End.FormattingEnabled = True
        Me.cboA2End.Items.AddRange(New Object() {"12:00 AM", "12:15 AM", "12:30 AM"})
        Me.cboA2End.Location = New System.Drawing.Point(140, 181)
        Me.cboA2End.Margin = New System.Windows.Forms.Padding(4)
        Me.cboA2End.Name = "cboA2End"
        Me.cboA2End.Size = New System.Drawing.Size(92, 24)
        Me.cboA2End.TabIndex = 15
        '
        'cboA2Start
        '
        Me.cboA2Start.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.cboA2Start.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cboA2Start.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboA2Start.FormattingEnabled = True
        Me.cboA2Start.Items.AddRange(New Object() {"12:00 AM", "12:15 AM", "12:30 AM"})
        Me.cboA2Start.Location = New System.Drawing.Point(9, 181)
        Me.cboA2Start.Margin = New System.Windows.Forms.Padding(4)
        Me.cboA2Start.Name = "cboA2Start"
        Me.cboA2Start.Size = New System.Drawing.Size(92, 24)
        Me.cboA2Start.TabIndex = 14
        '
        'pnlServiceDriveTime
        '
        Me.pnlServiceDriveTime.Controls.Add(Me.lblAllowable)
        Me.pnlServiceDriveTime.Controls.Add(Me.txtAllowableDriveTime)
        Me.pnlServiceDriveTime.Enabled = False
        Me.pnlServiceDriveTime.Location = New System.Drawing.Point(53, 460)
        Me.pnlServiceDriveTime.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlServiceDriveTime.Name = "pnlServiceDriveTime"
        Me.pnlServiceDriveTime.Size = New System.Drawing.Size(300, 44)
        Me.pnlServiceDriveTime.TabIndex = 8
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(239, 540)
        Me.btnOK.Margin = New System.Windows.Forms.Padding(4)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(100, 28)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'fRestrictedDriving
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(612, 583)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.pnlServiceDriveTime)
        Me.Controls.Add(Me.chkRestrict)
        Me.Controls.Add(Me.chkImmobile)
        Me.Controls.Add(Me.grpImmobile)
        Me.Controls.Add(Me.grpRestrict)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fRestrictedDriving"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Restricted Driving"
        Me.grpImmobile.ResumeLayout(False)
        Me.grpImmobile.PerformLayout()
        Me.grpRestrict.ResumeLayout(False)
        Me.grpSecondResDays.ResumeLayout(False)
        Me.grpSecondResDays.PerformLayout()
        Me.grpFirstResDays.ResumeLayout(False)
        Me.grpFirstResDays.PerformLayout()
        Me.pnlServiceDriveTime.ResumeLayout(False)
        Me.pnlServiceDriveTime.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents chkRestrict As CheckBox
    Friend WithEvents chkImmobile As CheckBox
    Friend WithEvents grpImmobile As GroupBox
    Friend WithEvents lblDate As Label
    Friend WithEvents dtImmobleDate As DateTimePicker
    Friend WithEvents grpRestrict As GroupBox
    Friend WithEvents grpFirstResDays As GroupBox
    Friend WithEvents chkASaturday As CheckBox
    Friend WithEvents chkATuesday As CheckBox
    Friend WithEvents chkAWednesday As CheckBox
    Friend WithEvents chkASunday As CheckBox
    Friend WithEvents chkAThursday As CheckBox
    Friend WithEvents chkAFriday As CheckBox
    Friend WithEvents chkAMonday As CheckBox
    Friend WithEvents txtAllowableDriveTime As TextBox
    Friend WithEvents lblAllowable As Label
    Friend WithEvents cboA1Start As ComboBox
    Friend WithEvents lblTo3 As Label
    Friend WithEvents cboA3End As ComboBox
    Friend WithEvents cboA3Start As ComboBox
    Friend WithEvents lblTo2 As Label
    Friend WithEvents cboA2End As ComboBox
    Friend WithEvents cboA2Start As ComboBox
    Friend WithEvents lblAllowDriveTime1 As Label
    Friend WithEvents lblTo1 As Label
    Friend WithEvents cboA1End As ComboBox
    Friend WithEvents grpSecondResDays As GroupBox
    Friend WithEvents lblTo6 As Label
    Friend WithEvents cboB3End As ComboBox
    Friend WithEvents cboB3Start As ComboBox
    Friend WithEvents lblTo5 As Label
    Friend WithEvents cboB2End As ComboBox
    Friend WithEvents cboB2Start As ComboBox
    Friend WithEvents lblAllowDriveTime2 As Label
    Friend WithEvents lblTo4 As Label
    Friend WithEvents cboB1End As ComboBox
    Friend WithEvents cboB1Start As ComboBox
    Friend WithEvents chkBSaturday As CheckBox
    Friend WithEvents chkBTuesday As CheckBox
    Friend WithEvents chkBWednesday As CheckBox
    Friend WithEvents chkBSunday As CheckBox
    Friend WithEvents chkBThursday As CheckBox
    Friend WithEvents chkBFriday As CheckBox
    Friend WithEvents chkBMonday As CheckBox
    Friend WithEvents cboImmobleTime As ComboBox
    Friend WithEvents lblbImmoTime As Label
    Friend WithEvents pnlServiceDriveTime As Panel
    Friend WithEvents btnOK As Button
End Class
