Partial Class fOptions
    Inherits System.Windows.Forms.Form

    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbutPrint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbutClose As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents tabPageClientOptions As System.Windows.Forms.TabPage
    Friend WithEvents dtImmoCal As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label109 As System.Windows.Forms.Label
    Friend WithEvents Label110 As System.Windows.Forms.Label
    Friend WithEvents Label111 As System.Windows.Forms.Label
    Friend WithEvents lblSecondDriveTimes As System.Windows.Forms.Label
    Friend WithEvents chkRestSunday2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkRestSaturday2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkRestFriday2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkRestThursday2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkRestWednesday2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkRestTuesday2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkRestMonday2 As System.Windows.Forms.CheckBox
    Friend WithEvents lblSecondDriveDays As System.Windows.Forms.Label
    Friend WithEvents Label108 As System.Windows.Forms.Label
    Friend WithEvents txtAllowTimeBeforeAfterService As System.Windows.Forms.TextBox
    Friend WithEvents txtGracePeriod As System.Windows.Forms.TextBox
    Friend WithEvents txtLength As System.Windows.Forms.TextBox
    Friend WithEvents lblAllowDriveTimeBNADS As System.Windows.Forms.Label
    Friend WithEvents Label106 As System.Windows.Forms.Label
    Friend WithEvents Label105 As System.Windows.Forms.Label
    Friend WithEvents Label104 As System.Windows.Forms.Label
    Friend WithEvents lblFirstDriveTime As System.Windows.Forms.Label
    Friend WithEvents chkRestSunday1 As System.Windows.Forms.CheckBox
    Friend WithEvents chkRestSaturday1 As System.Windows.Forms.CheckBox
    Friend WithEvents chkRestFriday1 As System.Windows.Forms.CheckBox
    Friend WithEvents chkRestThursday1 As System.Windows.Forms.CheckBox
    Friend WithEvents chkRestWednesday1 As System.Windows.Forms.CheckBox
    Friend WithEvents chkRestTuesday1 As System.Windows.Forms.CheckBox
    Friend WithEvents chkRestMonday1 As System.Windows.Forms.CheckBox
    Friend WithEvents lblFirstDriveDays As System.Windows.Forms.Label
    Friend WithEvents chkRestrictedDriving As System.Windows.Forms.CheckBox
    Friend WithEvents lblRestrictedDriving As System.Windows.Forms.Label
    Friend WithEvents chkImmobilization As System.Windows.Forms.CheckBox
    Friend WithEvents lblImmobilization As System.Windows.Forms.Label
    Friend WithEvents chkEnable3rd As System.Windows.Forms.CheckBox
    Friend WithEvents chkEnable2nd As System.Windows.Forms.CheckBox
    Friend WithEvents chkEnable1st As System.Windows.Forms.CheckBox
    Friend WithEvents lblWarmupTimes As System.Windows.Forms.Label
    Friend WithEvents lblBypass As System.Windows.Forms.Label
    Friend WithEvents lblMin2 As System.Windows.Forms.Label
    Friend WithEvents lblGracePeriod As System.Windows.Forms.Label
    Friend WithEvents lblMin1 As System.Windows.Forms.Label
    Friend WithEvents lblLength As System.Windows.Forms.Label
    Friend WithEvents lblEmergency As System.Windows.Forms.Label
    Friend WithEvents chkRunningRetest As System.Windows.Forms.CheckBox
    Friend WithEvents chkEasyBlow As System.Windows.Forms.CheckBox
    Friend WithEvents chkHorn As System.Windows.Forms.CheckBox
    Friend WithEvents chkHum As System.Windows.Forms.CheckBox
    Friend WithEvents lblRunRetest As System.Windows.Forms.Label
    Friend WithEvents lblEasyBlow As System.Windows.Forms.Label
    Friend WithEvents lblHorn As System.Windows.Forms.Label
    Friend WithEvents lblHum As System.Windows.Forms.Label
    Friend WithEvents lblClientOptions As System.Windows.Forms.Label
    Friend WithEvents cbxBypass As System.Windows.Forms.ComboBox
    Friend WithEvents tabPageSpecial As System.Windows.Forms.TabPage
    Friend WithEvents chkEngineOffViolationAfterRunningRetest As System.Windows.Forms.CheckBox
    Friend WithEvents lblEngineOffViolationAfterRunningRetestDesc As System.Windows.Forms.Label
    Friend WithEvents lblEngineOffViolationAfterRunningRetest As System.Windows.Forms.Label
    Friend WithEvents chkViolationDisablesStallProtect As System.Windows.Forms.CheckBox
    Friend WithEvents lblViolationDisablesStallProtectDesc As System.Windows.Forms.Label
    Friend WithEvents lblViolationDisablesStallProtect As System.Windows.Forms.Label
    Friend WithEvents lblValues10 As System.Windows.Forms.Label
    Friend WithEvents lblDescription10 As System.Windows.Forms.Label
    Friend WithEvents lblSetting10 As System.Windows.Forms.Label
    Friend WithEvents lblSpecialSettings As System.Windows.Forms.Label
    Friend WithEvents tabPageGrace As System.Windows.Forms.TabPage

    'The end of the designer's layout: the last program-test and random-test controls, the form,
    'and the layouts suspended in InitializeComponent.
    Private Sub InitializeComponentPart7()
        Me.chkMonday2.Text = "Monday"
        Me.chkMonday2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkMonday2.UseVisualStyleBackColor = True
        'lblProgMin2
        Me.lblProgMin2.AutoSize = True
        Me.lblProgMin2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProgMin2.Location = New System.Drawing.Point(94, 52)
        Me.lblProgMin2.Name = "lblProgMin2"
        Me.lblProgMin2.Size = New System.Drawing.Size(26, 13)
        Me.lblProgMin2.TabIndex = 35
        Me.lblProgMin2.Text = "min"
        'txtWindow2
        Me.txtWindow2.Location = New System.Drawing.Point(56, 45)
        Me.txtWindow2.Name = "txtWindow2"
        Me.txtWindow2.Size = New System.Drawing.Size(35, 20)
        Me.txtWindow2.TabIndex = 26
        Me.txtWindow2.Text = "10"
        'lblWindow2
        Me.lblWindow2.AutoSize = True
        Me.lblWindow2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWindow2.Location = New System.Drawing.Point(3, 52)
        Me.lblWindow2.Name = "lblWindow2"
        Me.lblWindow2.Size = New System.Drawing.Size(52, 13)
        Me.lblWindow2.TabIndex = 25
        Me.lblWindow2.Text = "Window"
        'GroupBox1
        Me.GroupBox1.Controls.Add(Me.dtProgTime1)
        Me.GroupBox1.Controls.Add(Me.chkSunday1)
        Me.GroupBox1.Controls.Add(Me.chkSaturday1)
        Me.GroupBox1.Controls.Add(Me.chkFriday1)
        Me.GroupBox1.Controls.Add(Me.chkThursday1)
        Me.GroupBox1.Controls.Add(Me.chkWednesday1)
        Me.GroupBox1.Controls.Add(Me.chkTuesday1)
        Me.GroupBox1.Controls.Add(Me.chkMonday1)
        Me.GroupBox1.Controls.Add(Me.lblProgMin1)
        Me.GroupBox1.Controls.Add(Me.txtWindow1)
        Me.GroupBox1.Controls.Add(Me.lblWindow1)
        Me.GroupBox1.Location = New System.Drawing.Point(23, 79)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(124, 237)
        Me.GroupBox1.TabIndex = 88
        Me.GroupBox1.TabStop = False
        'dtProgTime1
        Me.dtProgTime1.CustomFormat = """hh:mm tt"""
        Me.dtProgTime1.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.dtProgTime1.Location = New System.Drawing.Point(6, 20)
        Me.dtProgTime1.Name = "dtProgTime1"
        Me.dtProgTime1.ShowUpDown = True
        Me.dtProgTime1.Size = New System.Drawing.Size(95, 20)
        Me.dtProgTime1.TabIndex = 258
        'chkSunday1
        Me.chkSunday1.AutoSize = True
        Me.chkSunday1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSunday1.Location = New System.Drawing.Point(6, 209)
        Me.chkSunday1.Name = "chkSunday1"
        Me.chkSunday1.Size = New System.Drawing.Size(68, 17)
        Me.chkSunday1.TabIndex = 42
        Me.chkSunday1.Text = "Sunday"
        Me.chkSunday1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkSunday1.UseVisualStyleBackColor = True
        'chkSaturday1
        Me.chkSaturday1.AutoSize = True
        Me.chkSaturday1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSaturday1.Location = New System.Drawing.Point(6, 186)
        Me.chkSaturday1.Name = "chkSaturday1"
        Me.chkSaturday1.Size = New System.Drawing.Size(76, 17)
        Me.chkSaturday1.TabIndex = 41
        Me.chkSaturday1.Text = "Saturday"
        Me.chkSaturday1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkSaturday1.UseVisualStyleBackColor = True
        'chkFriday1
        Me.chkFriday1.AutoSize = True
        Me.chkFriday1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkFriday1.Location = New System.Drawing.Point(6, 163)
        Me.chkFriday1.Name = "chkFriday1"
        Me.chkFriday1.Size = New System.Drawing.Size(60, 17)
        Me.chkFriday1.TabIndex = 40
        Me.chkFriday1.Text = "Friday"
        Me.chkFriday1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkFriday1.UseVisualStyleBackColor = True
        'chkThursday1
        Me.chkThursday1.AutoSize = True
        Me.chkThursday1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkThursday1.Location = New System.Drawing.Point(6, 140)
        Me.chkThursday1.Name = "chkThursday1"
        Me.chkThursday1.Size = New System.Drawing.Size(78, 17)
        Me.chkThursday1.TabIndex = 39
        Me.chkThursday1.Text = "Thursday"
        Me.chkThursday1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkThursday1.UseVisualStyleBackColor = True
        'chkWednesday1
        Me.chkWednesday1.AutoSize = True
        Me.chkWednesday1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkWednesday1.Location = New System.Drawing.Point(6, 117)
        Me.chkWednesday1.Name = "chkWednesday1"
        Me.chkWednesday1.Size = New System.Drawing.Size(92, 17)
        Me.chkWednesday1.TabIndex = 38
        Me.chkWednesday1.Text = "Wednesday"
        Me.chkWednesday1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkWednesday1.UseVisualStyleBackColor = True
        'chkTuesday1
        Me.chkTuesday1.AutoSize = True
        Me.chkTuesday1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkTuesday1.Location = New System.Drawing.Point(6, 94)
        Me.chkTuesday1.Name = "chkTuesday1"
        Me.chkTuesday1.Size = New System.Drawing.Size(74, 17)
        Me.chkTuesday1.TabIndex = 37
        Me.chkTuesday1.Text = "Tuesday"
        Me.chkTuesday1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkTuesday1.UseVisualStyleBackColor = True
        'chkMonday1
        Me.chkMonday1.AutoSize = True
        Me.chkMonday1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkMonday1.Location = New System.Drawing.Point(6, 71)
        Me.chkMonday1.Name = "chkMonday1"
        Me.chkMonday1.Size = New System.Drawing.Size(70, 17)
        Me.chkMonday1.TabIndex = 36
        Me.chkMonday1.Text = "Monday"
        Me.chkMonday1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkMonday1.UseVisualStyleBackColor = True
        'lblProgMin1
        Me.lblProgMin1.AutoSize = True
        Me.lblProgMin1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProgMin1.Location = New System.Drawing.Point(94, 52)
        Me.lblProgMin1.Name = "lblProgMin1"
        Me.lblProgMin1.Size = New System.Drawing.Size(26, 13)
        Me.lblProgMin1.TabIndex = 35
        Me.lblProgMin1.Text = "min"
        'txtWindow1
        Me.txtWindow1.Location = New System.Drawing.Point(56, 45)
        Me.txtWindow1.Name = "txtWindow1"
        Me.txtWindow1.Size = New System.Drawing.Size(35, 20)
        Me.txtWindow1.TabIndex = 26
        Me.txtWindow1.Text = "10"
        'lblWindow1
        Me.lblWindow1.AutoSize = True
        Me.lblWindow1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWindow1.Location = New System.Drawing.Point(3, 52)
        Me.lblWindow1.Name = "lblWindow1"
        Me.lblWindow1.Size = New System.Drawing.Size(52, 13)
        Me.lblWindow1.TabIndex = 25
        Me.lblWindow1.Text = "Window"
        'chkProgramTest3
        Me.chkProgramTest3.AutoSize = True
        Me.chkProgramTest3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkProgramTest3.Location = New System.Drawing.Point(284, 56)
        Me.chkProgramTest3.Name = "chkProgramTest3"
        Me.chkProgramTest3.Size = New System.Drawing.Size(87, 17)
        Me.chkProgramTest3.TabIndex = 91
        Me.chkProgramTest3.Text = "Enable 3rd"
        Me.chkProgramTest3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkProgramTest3.UseVisualStyleBackColor = True
        'chkProgramTest2
        Me.chkProgramTest2.AutoSize = True
        Me.chkProgramTest2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkProgramTest2.Location = New System.Drawing.Point(154, 56)
        Me.chkProgramTest2.Name = "chkProgramTest2"
        Me.chkProgramTest2.Size = New System.Drawing.Size(87, 17)
        Me.chkProgramTest2.TabIndex = 90
        Me.chkProgramTest2.Text = "Enable 2nd"
        Me.chkProgramTest2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkProgramTest2.UseVisualStyleBackColor = True
        'chkProgramTest1
        Me.chkProgramTest1.AutoSize = True
        Me.chkProgramTest1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkProgramTest1.Location = New System.Drawing.Point(23, 56)
        Me.chkProgramTest1.Name = "chkProgramTest1"
        Me.chkProgramTest1.Size = New System.Drawing.Size(87, 17)
        Me.chkProgramTest1.TabIndex = 89
        Me.chkProgramTest1.Text = "Enable 1st"
        Me.chkProgramTest1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkProgramTest1.UseVisualStyleBackColor = True
        'lblProgramTimes
        Me.lblProgramTimes.AutoSize = True
        Me.lblProgramTimes.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProgramTimes.Location = New System.Drawing.Point(20, 18)
        Me.lblProgramTimes.Name = "lblProgramTimes"
        Me.lblProgramTimes.Size = New System.Drawing.Size(130, 24)
        Me.lblProgramTimes.TabIndex = 87
        'tabPageRandomTest
        Me.tabPageRandomTest.Controls.Add(Me.dtRtEndTime)
        Me.tabPageRandomTest.Controls.Add(Me.dtRtStartTime)
        Me.tabPageRandomTest.Controls.Add(Me.chkNoPromptRRT)
        Me.tabPageRandomTest.Controls.Add(Me.lstRandomTimes)
        Me.tabPageRandomTest.Controls.Add(Me.tbtnDelete)
        Me.tabPageRandomTest.Controls.Add(Me.tbtnAdd)
        Me.tabPageRandomTest.Controls.Add(Me.lblEndTime)
        Me.tabPageRandomTest.Controls.Add(Me.lblStartTime)
        Me.tabPageRandomTest.Controls.Add(Me.chkRTSunday)
        Me.tabPageRandomTest.Controls.Add(Me.chkRTSaturday)
        Me.tabPageRandomTest.Controls.Add(Me.chkRTFriday)
        Me.tabPageRandomTest.Controls.Add(Me.chkRTThursday)
        Me.tabPageRandomTest.Controls.Add(Me.chkRTWednesday)
        Me.tabPageRandomTest.Controls.Add(Me.chkRTTuesday)
        Me.tabPageRandomTest.Controls.Add(Me.chkRTMonday)
        Me.tabPageRandomTest.Controls.Add(Me.lblmin10)
        Me.tabPageRandomTest.Controls.Add(Me.txtRTWindow)
        Me.tabPageRandomTest.Controls.Add(Me.lblwindow)
        Me.tabPageRandomTest.Location = New System.Drawing.Point(4, 22)
        Me.tabPageRandomTest.Name = "tabPageRandomTest"
        Me.tabPageRandomTest.Size = New System.Drawing.Size(879, 445)
        Me.tabPageRandomTest.TabIndex = 14
        Me.tabPageRandomTest.UseVisualStyleBackColor = True
        'lstRandomTimes
        Me.lstRandomTimes.FormattingEnabled = True
        Me.lstRandomTimes.Location = New System.Drawing.Point(23, 20)
        Me.lstRandomTimes.Name = "lstRandomTimes"
        Me.lstRandomTimes.Size = New System.Drawing.Size(420, 394)
        Me.lstRandomTimes.TabIndex = 0
        'lblStartTime
        Me.lblStartTime.AutoSize = True
        Me.lblStartTime.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStartTime.Location = New System.Drawing.Point(470, 24)
        Me.lblStartTime.Name = "lblStartTime"
        Me.lblStartTime.TabIndex = 1
        'dtRtStartTime
        Me.dtRtStartTime.CustomFormat = """hh:mm tt"""
        Me.dtRtStartTime.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.dtRtStartTime.Location = New System.Drawing.Point(580, 20)
        Me.dtRtStartTime.Name = "dtRtStartTime"
        Me.dtRtStartTime.ShowUpDown = True
        Me.dtRtStartTime.Size = New System.Drawing.Size(95, 20)
        Me.dtRtStartTime.TabIndex = 2
        'lblEndTime
        Me.lblEndTime.AutoSize = True
        Me.lblEndTime.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEndTime.Location = New System.Drawing.Point(470, 54)
        Me.lblEndTime.Name = "lblEndTime"
        Me.lblEndTime.TabIndex = 3
        'dtRtEndTime
        Me.dtRtEndTime.CustomFormat = """hh:mm tt"""
        Me.dtRtEndTime.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.dtRtEndTime.Location = New System.Drawing.Point(580, 50)
        Me.dtRtEndTime.Name = "dtRtEndTime"
        Me.dtRtEndTime.ShowUpDown = True
        Me.dtRtEndTime.Size = New System.Drawing.Size(95, 20)
        Me.dtRtEndTime.TabIndex = 4
        'lblwindow
        Me.lblwindow.AutoSize = True
        Me.lblwindow.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblwindow.Location = New System.Drawing.Point(470, 84)
        Me.lblwindow.Name = "lblwindow"
        Me.lblwindow.TabIndex = 5
        'txtRTWindow
        Me.txtRTWindow.Location = New System.Drawing.Point(580, 80)
        Me.txtRTWindow.Name = "txtRTWindow"
        Me.txtRTWindow.Size = New System.Drawing.Size(35, 20)
        Me.txtRTWindow.TabIndex = 6
        Me.txtRTWindow.Text = "10"
        'lblmin10
        Me.lblmin10.AutoSize = True
        Me.lblmin10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblmin10.Location = New System.Drawing.Point(620, 84)
        Me.lblmin10.Name = "lblmin10"
        Me.lblmin10.TabIndex = 7
        'chkRTMonday
        Me.chkRTMonday.AutoSize = True
        Me.chkRTMonday.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRTMonday.Location = New System.Drawing.Point(470, 114)
        Me.chkRTMonday.Name = "chkRTMonday"
        Me.chkRTMonday.TabIndex = 8
        Me.chkRTMonday.UseVisualStyleBackColor = True
        'chkRTTuesday
        Me.chkRTTuesday.AutoSize = True
        Me.chkRTTuesday.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRTTuesday.Location = New System.Drawing.Point(470, 137)
        Me.chkRTTuesday.Name = "chkRTTuesday"
        Me.chkRTTuesday.TabIndex = 9
        Me.chkRTTuesday.UseVisualStyleBackColor = True
        'chkRTWednesday
        Me.chkRTWednesday.AutoSize = True
        Me.chkRTWednesday.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRTWednesday.Location = New System.Drawing.Point(470, 160)
        Me.chkRTWednesday.Name = "chkRTWednesday"
        Me.chkRTWednesday.TabIndex = 10
        Me.chkRTWednesday.UseVisualStyleBackColor = True
        'chkRTThursday
        Me.chkRTThursday.AutoSize = True
        Me.chkRTThursday.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRTThursday.Location = New System.Drawing.Point(470, 183)
        Me.chkRTThursday.Name = "chkRTThursday"
        Me.chkRTThursday.TabIndex = 11
        Me.chkRTThursday.UseVisualStyleBackColor = True
        'chkRTFriday
        Me.chkRTFriday.AutoSize = True
        Me.chkRTFriday.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRTFriday.Location = New System.Drawing.Point(470, 206)
        Me.chkRTFriday.Name = "chkRTFriday"
        Me.chkRTFriday.TabIndex = 12
        Me.chkRTFriday.UseVisualStyleBackColor = True
        'chkRTSaturday
        Me.chkRTSaturday.AutoSize = True
        Me.chkRTSaturday.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRTSaturday.Location = New System.Drawing.Point(470, 229)
        Me.chkRTSaturday.Name = "chkRTSaturday"
        Me.chkRTSaturday.TabIndex = 13
        Me.chkRTSaturday.UseVisualStyleBackColor = True
        'chkRTSunday
        Me.chkRTSunday.AutoSize = True
        Me.chkRTSunday.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRTSunday.Location = New System.Drawing.Point(470, 252)
        Me.chkRTSunday.Name = "chkRTSunday"
        Me.chkRTSunday.TabIndex = 14
        Me.chkRTSunday.UseVisualStyleBackColor = True
        'chkNoPromptRRT
        Me.chkNoPromptRRT.AutoSize = True
        Me.chkNoPromptRRT.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkNoPromptRRT.Location = New System.Drawing.Point(470, 282)
        Me.chkNoPromptRRT.Name = "chkNoPromptRRT"
        Me.chkNoPromptRRT.TabIndex = 15
        Me.chkNoPromptRRT.UseVisualStyleBackColor = True
        'tbtnAdd
        Me.tbtnAdd.Location = New System.Drawing.Point(470, 318)
        Me.tbtnAdd.Name = "tbtnAdd"
        Me.tbtnAdd.Size = New System.Drawing.Size(95, 23)
        Me.tbtnAdd.TabIndex = 16
        Me.tbtnAdd.UseVisualStyleBackColor = True
        'tbtnDelete
        Me.tbtnDelete.Location = New System.Drawing.Point(580, 318)
        Me.tbtnDelete.Name = "tbtnDelete"
        Me.tbtnDelete.Size = New System.Drawing.Size(95, 23)
        Me.tbtnDelete.TabIndex = 17
        Me.tbtnDelete.UseVisualStyleBackColor = True
        'PrintDialog1
        Me.PrintDialog1.Document = Me.PrintDocument1
        Me.PrintDialog1.UseEXDialog = True
        'lblProgress
        Me.lblProgress.AutoSize = True
        Me.lblProgress.Location = New System.Drawing.Point(4, 507)
        Me.lblProgress.Name = "lblProgress"
        Me.lblProgress.TabIndex = 82
        'pbUpload
        Me.pbUpload.Location = New System.Drawing.Point(300, 503)
        Me.pbUpload.Name = "pbUpload"
        Me.pbUpload.Size = New System.Drawing.Size(587, 20)
        Me.pbUpload.TabIndex = 83
        'fOptions
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(889, 528)
        Me.Controls.Add(Me.pbUpload)
        Me.Controls.Add(Me.lblProgress)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "fOptions"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.tabPageClientOptions.ResumeLayout(False)
        Me.tabPageClientOptions.PerformLayout()
        Me.tabPageSpecial.ResumeLayout(False)
        Me.tabPageSpecial.PerformLayout()
        Me.tabPageGrace.ResumeLayout(False)
        Me.tabPageGrace.PerformLayout()
        Me.tabPageRecall.ResumeLayout(False)
        Me.tabPageRecall.PerformLayout()
        Me.tabPageLockout.ResumeLayout(False)
        Me.tabPageLockout.PerformLayout()
        Me.tabPageRetest.ResumeLayout(False)
        Me.tabPageRetest.PerformLayout()
        Me.tabPageStartup.ResumeLayout(False)
        Me.tabPageStartup.PerformLayout()
        Me.tabPageBracLevel.ResumeLayout(False)
        Me.tabPageBracLevel.PerformLayout()
        Me.tabPageIndividual.ResumeLayout(False)
        Me.tabPageIndividual.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.tabPageRelay.ResumeLayout(False)
        Me.tabPageRelay.PerformLayout()
        Me.tabPageCamera.ResumeLayout(False)
        Me.tabPageCamera.PerformLayout()
        Me.tabPageProgramTest.ResumeLayout(False)
        Me.tabPageProgramTest.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.tabPageRandomTest.ResumeLayout(False)
        Me.tabPageRandomTest.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
End Class
