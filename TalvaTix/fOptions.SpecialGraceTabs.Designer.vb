Partial Class fOptions
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart2()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fOptions))
        Me.dtAllowTimesTo1.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.dtAllowTimesTo1.Location = New System.Drawing.Point(741, 83)
        Me.dtAllowTimesTo1.Name = "dtAllowTimesTo1"
        Me.dtAllowTimesTo1.ShowUpDown = True
        Me.dtAllowTimesTo1.Size = New System.Drawing.Size(95, 20)
        Me.dtAllowTimesTo1.TabIndex = 246
        '
        'dtAllowTimesFrom1
        '
        Me.dtAllowTimesFrom1.CustomFormat = """hh:mm tt"""
        Me.dtAllowTimesFrom1.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.dtAllowTimesFrom1.Location = New System.Drawing.Point(618, 83)
        Me.dtAllowTimesFrom1.Name = "dtAllowTimesFrom1"
        Me.dtAllowTimesFrom1.ShowUpDown = True
        Me.dtAllowTimesFrom1.Size = New System.Drawing.Size(95, 20)
        Me.dtAllowTimesFrom1.TabIndex = 245
        '
        'dtImmoTime
        '
        Me.dtImmoTime.CustomFormat = """hh:mm tt"""
        Me.dtImmoTime.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.dtImmoTime.Location = New System.Drawing.Point(215, 341)
        Me.dtImmoTime.Name = "dtImmoTime"
        Me.dtImmoTime.ShowUpDown = True
        Me.dtImmoTime.Size = New System.Drawing.Size(95, 20)
        Me.dtImmoTime.TabIndex = 244
        '
        'chkDisplayFailBrac
        '
        Me.chkDisplayFailBrac.AutoSize = True
        Me.chkDisplayFailBrac.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkDisplayFailBrac.Location = New System.Drawing.Point(22, 441)
        Me.chkDisplayFailBrac.Name = "chkDisplayFailBrac"
        Me.chkDisplayFailBrac.Size = New System.Drawing.Size(123, 17)
        Me.chkDisplayFailBrac.TabIndex = 243
        Me.chkDisplayFailBrac.Text = "Display Fail BrAC"
        Me.chkDisplayFailBrac.UseVisualStyleBackColor = True
        '
        'chkDisplayWarnBrac
        '
        Me.chkDisplayWarnBrac.AutoSize = True
        Me.chkDisplayWarnBrac.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkDisplayWarnBrac.Location = New System.Drawing.Point(22, 418)
        Me.chkDisplayWarnBrac.Name = "chkDisplayWarnBrac"
        Me.chkDisplayWarnBrac.Size = New System.Drawing.Size(133, 17)
        Me.chkDisplayWarnBrac.TabIndex = 242
        Me.chkDisplayWarnBrac.Text = "Display Warn BrAC"
        Me.chkDisplayWarnBrac.UseVisualStyleBackColor = True
        '
        'chkDisplayPassBrac
        '
        Me.chkDisplayPassBrac.AutoSize = True
        Me.chkDisplayPassBrac.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkDisplayPassBrac.Location = New System.Drawing.Point(22, 395)
        Me.chkDisplayPassBrac.Name = "chkDisplayPassBrac"
        Me.chkDisplayPassBrac.Size = New System.Drawing.Size(130, 17)
        Me.chkDisplayPassBrac.TabIndex = 241
        Me.chkDisplayPassBrac.Text = "Display Pass BrAC"
        Me.chkDisplayPassBrac.UseVisualStyleBackColor = True
        '
        'dtImmoCal
        '
        Me.dtImmoCal.Location = New System.Drawing.Point(15, 341)
        Me.dtImmoCal.Name = "dtImmoCal"
        Me.dtImmoCal.Size = New System.Drawing.Size(180, 20)
        Me.dtImmoCal.TabIndex = 240
        '
        'Label109
        '
        Me.Label109.AutoSize = True
        Me.Label109.Location = New System.Drawing.Point(720, 258)
        Me.Label109.Name = "Label109"
        Me.Label109.Size = New System.Drawing.Size(16, 13)
        Me.Label109.TabIndex = 238
        Me.Label109.Text = "to"
        '
        'Label110
        '
        Me.Label110.AutoSize = True
        Me.Label110.Location = New System.Drawing.Point(720, 231)
        Me.Label110.Name = "Label110"
        Me.Label110.Size = New System.Drawing.Size(16, 13)
        Me.Label110.TabIndex = 235
        Me.Label110.Text = "to"
        '
        'Label111
        '
        Me.Label111.AutoSize = True
        Me.Label111.Location = New System.Drawing.Point(720, 204)
        Me.Label111.Name = "Label111"
        Me.Label111.Size = New System.Drawing.Size(16, 13)
        Me.Label111.TabIndex = 232
        Me.Label111.Text = "to"
        '
        'lblSecondDriveTimes
        '
        Me.lblSecondDriveTimes.AutoSize = True
        Me.lblSecondDriveTimes.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSecondDriveTimes.Location = New System.Drawing.Point(617, 170)
        Me.lblSecondDriveTimes.Name = "lblSecondDriveTimes"
        Me.lblSecondDriveTimes.Size = New System.Drawing.Size(121, 13)
        Me.lblSecondDriveTimes.TabIndex = 230
        Me.lblSecondDriveTimes.Text = "Second Drive Times"
        '
        'chkRestSunday2
        '
        Me.chkRestSunday2.AutoSize = True
        Me.chkRestSunday2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRestSunday2.Location = New System.Drawing.Point(395, 186)
        Me.chkRestSunday2.Name = "chkRestSunday2"
        Me.chkRestSunday2.Size = New System.Drawing.Size(68, 17)
        Me.chkRestSunday2.TabIndex = 229
        Me.chkRestSunday2.Text = "Sunday"
        Me.chkRestSunday2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkRestSunday2.UseVisualStyleBackColor = True
        '
        'chkRestSaturday2
        '
        Me.chkRestSaturday2.AutoSize = True
        Me.chkRestSaturday2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRestSaturday2.Location = New System.Drawing.Point(476, 255)
        Me.chkRestSaturday2.Name = "chkRestSaturday2"
        Me.chkRestSaturday2.Size = New System.Drawing.Size(76, 17)
        Me.chkRestSaturday2.TabIndex = 228
        Me.chkRestSaturday2.Text = "Saturday"
        Me.chkRestSaturday2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkRestSaturday2.UseVisualStyleBackColor = True
        '
        'chkRestFriday2
        '
        Me.chkRestFriday2.AutoSize = True
        Me.chkRestFriday2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRestFriday2.Location = New System.Drawing.Point(476, 232)
        Me.chkRestFriday2.Name = "chkRestFriday2"
        Me.chkRestFriday2.Size = New System.Drawing.Size(60, 17)
        Me.chkRestFriday2.TabIndex = 227
        Me.chkRestFriday2.Text = "Friday"
        Me.chkRestFriday2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkRestFriday2.UseVisualStyleBackColor = True
        '
        'chkRestThursday2
        '
        Me.chkRestThursday2.AutoSize = True
        Me.chkRestThursday2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRestThursday2.Location = New System.Drawing.Point(476, 209)
        Me.chkRestThursday2.Name = "chkRestThursday2"
        Me.chkRestThursday2.Size = New System.Drawing.Size(78, 17)
        Me.chkRestThursday2.TabIndex = 226
        Me.chkRestThursday2.Text = "Thursday"
        Me.chkRestThursday2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkRestThursday2.UseVisualStyleBackColor = True
        '
        'chkRestWednesday2
        '
        Me.chkRestWednesday2.AutoSize = True
        Me.chkRestWednesday2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRestWednesday2.Location = New System.Drawing.Point(476, 186)
        Me.chkRestWednesday2.Name = "chkRestWednesday2"
        Me.chkRestWednesday2.Size = New System.Drawing.Size(92, 17)
        Me.chkRestWednesday2.TabIndex = 225
        Me.chkRestWednesday2.Text = "Wednesday"
        Me.chkRestWednesday2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkRestWednesday2.UseVisualStyleBackColor = True
        '
        'chkRestTuesday2
        '
        Me.chkRestTuesday2.AutoSize = True
        Me.chkRestTuesday2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRestTuesday2.Location = New System.Drawing.Point(395, 232)
        Me.chkRestTuesday2.Name = "chkRestTuesday2"
        Me.chkRestTuesday2.Size = New System.Drawing.Size(74, 17)
        Me.chkRestTuesday2.TabIndex = 224
        Me.chkRestTuesday2.Text = "Tuesday"
        Me.chkRestTuesday2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkRestTuesday2.UseVisualStyleBackColor = True
        '
        'chkRestMonday2
        '
        Me.chkRestMonday2.AutoSize = True
        Me.chkRestMonday2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRestMonday2.Location = New System.Drawing.Point(395, 209)
        Me.chkRestMonday2.Name = "chkRestMonday2"
        Me.chkRestMonday2.Size = New System.Drawing.Size(70, 17)
        Me.chkRestMonday2.TabIndex = 223
        Me.chkRestMonday2.Text = "Monday"
        Me.chkRestMonday2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkRestMonday2.UseVisualStyleBackColor = True
        '
        'lblSecondDriveDays
        '
        Me.lblSecondDriveDays.AutoSize = True
        Me.lblSecondDriveDays.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSecondDriveDays.Location = New System.Drawing.Point(392, 170)
        Me.lblSecondDriveDays.Name = "lblSecondDriveDays"
        Me.lblSecondDriveDays.Size = New System.Drawing.Size(116, 13)
        Me.lblSecondDriveDays.TabIndex = 222
        Me.lblSecondDriveDays.Text = "Second Drive Days"
        '
        'Label108
        '
        Me.Label108.AutoSize = True
        Me.Label108.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label108.Location = New System.Drawing.Point(725, 307)
        Me.Label108.Name = "Label108"
        Me.Label108.Size = New System.Drawing.Size(26, 13)
        Me.Label108.TabIndex = 221
        Me.Label108.Text = "min"
        '
        'txtAllowTimeBeforeAfterService
        '
        Me.txtAllowTimeBeforeAfterService.Location = New System.Drawing.Point(684, 304)
        Me.txtAllowTimeBeforeAfterService.Name = "txtAllowTimeBeforeAfterService"
        Me.txtAllowTimeBeforeAfterService.Size = New System.Drawing.Size(35, 20)
        Me.txtAllowTimeBeforeAfterService.TabIndex = 220
        '
        'txtGracePeriod
        '
        Me.txtGracePeriod.Location = New System.Drawing.Point(267, 131)
        Me.txtGracePeriod.Name = "txtGracePeriod"
        Me.txtGracePeriod.Size = New System.Drawing.Size(43, 20)
        Me.txtGracePeriod.TabIndex = 52
        '
        'txtLength
        '
        Me.txtLength.Location = New System.Drawing.Point(185, 131)
        Me.txtLength.Name = "txtLength"
        Me.txtLength.Size = New System.Drawing.Size(43, 20)
        Me.txtLength.TabIndex = 51
        '
        'lblAllowDriveTimeBNADS
        '
        Me.lblAllowDriveTimeBNADS.AutoSize = True
        Me.lblAllowDriveTimeBNADS.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAllowDriveTimeBNADS.Location = New System.Drawing.Point(385, 307)
        Me.lblAllowDriveTimeBNADS.Name = "lblAllowDriveTimeBNADS"
        Me.lblAllowDriveTimeBNADS.Size = New System.Drawing.Size(293, 13)
        Me.lblAllowDriveTimeBNADS.TabIndex = 219
        Me.lblAllowDriveTimeBNADS.Text = "Allowable drive time before and after service date:"
        '
        'Label106
        '
        Me.Label106.AutoSize = True
        Me.Label106.Location = New System.Drawing.Point(719, 143)
        Me.Label106.Name = "Label106"
        Me.Label106.Size = New System.Drawing.Size(16, 13)
        Me.Label106.TabIndex = 217
        Me.Label106.Text = "to"
        '
        'Label105
        '
        Me.Label105.AutoSize = True
        Me.Label105.Location = New System.Drawing.Point(719, 116)
        Me.Label105.Name = "Label105"
        Me.Label105.Size = New System.Drawing.Size(16, 13)
        Me.Label105.TabIndex = 214
        Me.Label105.Text = "to"
        '
        'Label104
        '
        Me.Label104.AutoSize = True
        Me.Label104.Location = New System.Drawing.Point(719, 89)
        Me.Label104.Name = "Label104"
        Me.Label104.Size = New System.Drawing.Size(16, 13)
        Me.Label104.TabIndex = 211
        Me.Label104.Text = "to"
        '
        'lblFirstDriveTime
        '
        Me.lblFirstDriveTime.AutoSize = True
        Me.lblFirstDriveTime.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFirstDriveTime.Location = New System.Drawing.Point(616, 55)
        Me.lblFirstDriveTime.Name = "lblFirstDriveTime"
        Me.lblFirstDriveTime.Size = New System.Drawing.Size(102, 13)
        Me.lblFirstDriveTime.TabIndex = 90
        Me.lblFirstDriveTime.Text = "First Drive Times"
        '
        'chkRestSunday1
        '
        Me.chkRestSunday1.AutoSize = True
        Me.chkRestSunday1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRestSunday1.Location = New System.Drawing.Point(395, 71)
        Me.chkRestSunday1.Name = "chkRestSunday1"
        Me.chkRestSunday1.Size = New System.Drawing.Size(68, 17)
        Me.chkRestSunday1.TabIndex = 89
        Me.chkRestSunday1.Text = "Sunday"
        Me.chkRestSunday1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkRestSunday1.UseVisualStyleBackColor = True
        '
        'chkRestSaturday1
        '
        Me.chkRestSaturday1.AutoSize = True
        Me.chkRestSaturday1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRestSaturday1.Location = New System.Drawing.Point(476, 140)
        Me.chkRestSaturday1.Name = "chkRestSaturday1"
        Me.chkRestSaturday1.Size = New System.Drawing.Size(76, 17)
        Me.chkRestSaturday1.TabIndex = 88
        Me.chkRestSaturday1.Text = "Saturday"
        Me.chkRestSaturday1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkRestSaturday1.UseVisualStyleBackColor = True
        '
        'chkRestFriday1
        '
        Me.chkRestFriday1.AutoSize = True
        Me.chkRestFriday1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRestFriday1.Location = New System.Drawing.Point(476, 117)
        Me.chkRestFriday1.Name = "chkRestFriday1"
        Me.chkRestFriday1.Size = New System.Drawing.Size(60, 17)
        Me.chkRestFriday1.TabIndex = 87
        Me.chkRestFriday1.Text = "Friday"
        Me.chkRestFriday1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkRestFriday1.UseVisualStyleBackColor = True
        '
        'chkRestThursday1
        '
        Me.chkRestThursday1.AutoSize = True
        Me.chkRestThursday1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRestThursday1.Location = New System.Drawing.Point(476, 94)
        Me.chkRestThursday1.Name = "chkRestThursday1"
        Me.chkRestThursday1.Size = New System.Drawing.Size(78, 17)
        Me.chkRestThursday1.TabIndex = 86
        Me.chkRestThursday1.Text = "Thursday"
        Me.chkRestThursday1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkRestThursday1.UseVisualStyleBackColor = True
        '
        'chkRestWednesday1
        '
        Me.chkRestWednesday1.AutoSize = True
        Me.chkRestWednesday1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRestWednesday1.Location = New System.Drawing.Point(476, 71)
        Me.chkRestWednesday1.Name = "chkRestWednesday1"
        Me.chkRestWednesday1.Size = New System.Drawing.Size(92, 17)
        Me.chkRestWednesday1.TabIndex = 85
        Me.chkRestWednesday1.Text = "Wednesday"
        Me.chkRestWednesday1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkRestWednesday1.UseVisualStyleBackColor = True
        '
        'chkRestTuesday1
        '
        Me.chkRestTuesday1.AutoSize = True
        Me.chkRestTuesday1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRestTuesday1.Location = New System.Drawing.Point(395, 117)
        Me.chkRestTuesday1.Name = "chkRestTuesday1"
        Me.chkRestTuesday1.Size = New System.Drawing.Size(74, 17)
        Me.chkRestTuesday1.TabIndex = 84
        Me.chkRestTuesday1.Text = "Tuesday"
        Me.chkRestTuesday1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkRestTuesday1.UseVisualStyleBackColor = True
        '
        'chkRestMonday1
        '
        Me.chkRestMonday1.AutoSize = True
        Me.chkRestMonday1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRestMonday1.Location = New System.Drawing.Point(395, 94)
        Me.chkRestMonday1.Name = "chkRestMonday1"
        Me.chkRestMonday1.Size = New System.Drawing.Size(70, 17)
        Me.chkRestMonday1.TabIndex = 83
        Me.chkRestMonday1.Text = "Monday"
        Me.chkRestMonday1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkRestMonday1.UseVisualStyleBackColor = True
        '
        'lblFirstDriveDays
        '
        Me.lblFirstDriveDays.AutoSize = True
        Me.lblFirstDriveDays.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFirstDriveDays.Location = New System.Drawing.Point(392, 55)
        Me.lblFirstDriveDays.Name = "lblFirstDriveDays"
        Me.lblFirstDriveDays.Size = New System.Drawing.Size(97, 13)
        Me.lblFirstDriveDays.TabIndex = 82
        Me.lblFirstDriveDays.Text = "First Drive Days"
        '
        'chkRestrictedDriving
        '
        Me.chkRestrictedDriving.AutoSize = True
        Me.chkRestrictedDriving.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRestrictedDriving.Location = New System.Drawing.Point(395, 35)
        Me.chkRestrictedDriving.Name = "chkRestrictedDriving"
        Me.chkRestrictedDriving.Size = New System.Drawing.Size(65, 17)
        Me.chkRestrictedDriving.TabIndex = 78
        Me.chkRestrictedDriving.Text = "Enable"
        Me.chkRestrictedDriving.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkRestrictedDriving.UseVisualStyleBackColor = True
        '
        'lblRestrictedDriving
        '
        Me.lblRestrictedDriving.AutoSize = True
        Me.lblRestrictedDriving.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRestrictedDriving.Location = New System.Drawing.Point(388, 12)
        Me.lblRestrictedDriving.Name = "lblRestrictedDriving"
        Me.lblRestrictedDriving.Size = New System.Drawing.Size(152, 20)
        Me.lblRestrictedDriving.TabIndex = 77
        Me.lblRestrictedDriving.Text = "Restricted Driving"
        '
        'chkImmobilization
        '
        Me.chkImmobilization.AutoSize = True
        Me.chkImmobilization.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkImmobilization.Location = New System.Drawing.Point(22, 318)
        Me.chkImmobilization.Name = "chkImmobilization"
        Me.chkImmobilization.Size = New System.Drawing.Size(65, 17)
        Me.chkImmobilization.TabIndex = 76
        Me.chkImmobilization.Text = "Enable"
        Me.chkImmobilization.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkImmobilization.UseVisualStyleBackColor = True
        '
        'lblImmobilization
        '
        Me.lblImmobilization.AutoSize = True
        Me.lblImmobilization.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblImmobilization.Location = New System.Drawing.Point(15, 295)
        Me.lblImmobilization.Name = "lblImmobilization"
        Me.lblImmobilization.Size = New System.Drawing.Size(124, 20)
        Me.lblImmobilization.TabIndex = 75
        Me.lblImmobilization.Text = "Immobilization"
        '
        'chkEnable3rd
        '
        Me.chkEnable3rd.AutoSize = True
        Me.chkEnable3rd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkEnable3rd.Location = New System.Drawing.Point(264, 239)
        Me.chkEnable3rd.Name = "chkEnable3rd"
        Me.chkEnable3rd.Size = New System.Drawing.Size(87, 17)
        Me.chkEnable3rd.TabIndex = 74
        Me.chkEnable3rd.Text = "Enable 3rd"
        Me.chkEnable3rd.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkEnable3rd.UseVisualStyleBackColor = True
        '
        'chkEnable2nd
        '
        Me.chkEnable2nd.AutoSize = True
        Me.chkEnable2nd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkEnable2nd.Location = New System.Drawing.Point(142, 239)
        Me.chkEnable2nd.Name = "chkEnable2nd"
        Me.chkEnable2nd.Size = New System.Drawing.Size(90, 17)
        Me.chkEnable2nd.TabIndex = 72
        Me.chkEnable2nd.Text = "Enable 2nd"
        Me.chkEnable2nd.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkEnable2nd.UseVisualStyleBackColor = True
        '
        'chkEnable1st
        '
        Me.chkEnable1st.AutoSize = True
        Me.chkEnable1st.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkEnable1st.Location = New System.Drawing.Point(19, 239)
        Me.chkEnable1st.Name = "chkEnable1st"
        Me.chkEnable1st.Size = New System.Drawing.Size(86, 17)
        Me.chkEnable1st.TabIndex = 70
        Me.chkEnable1st.Text = "Enable 1st"
        Me.chkEnable1st.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkEnable1st.UseVisualStyleBackColor = True
        '
        'lblWarmupTimes
        '
        Me.lblWarmupTimes.AutoSize = True
        Me.lblWarmupTimes.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWarmupTimes.Location = New System.Drawing.Point(15, 216)
        Me.lblWarmupTimes.Name = "lblWarmupTimes"
        Me.lblWarmupTimes.Size = New System.Drawing.Size(127, 20)
        Me.lblWarmupTimes.TabIndex = 69
        Me.lblWarmupTimes.Text = "Warmup Times"
        '
        'lblBypass
        '
        Me.lblBypass.AutoSize = True
        Me.lblBypass.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBypass.Location = New System.Drawing.Point(16, 115)
        Me.lblBypass.Name = "lblBypass"
        Me.lblBypass.Size = New System.Drawing.Size(47, 13)
        Me.lblBypass.TabIndex = 68
        Me.lblBypass.Text = "Bypass"
        '
        'lblMin2
        '
        Me.lblMin2.AutoSize = True
        Me.lblMin2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMin2.Location = New System.Drawing.Point(319, 138)
        Me.lblMin2.Name = "lblMin2"
        Me.lblMin2.Size = New System.Drawing.Size(26, 13)
        Me.lblMin2.TabIndex = 67
        Me.lblMin2.Text = "min"
        '
        'lblGracePeriod
        '
        Me.lblGracePeriod.AutoSize = True
        Me.lblGracePeriod.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGracePeriod.Location = New System.Drawing.Point(264, 115)
        Me.lblGracePeriod.Name = "lblGracePeriod"
        Me.lblGracePeriod.Size = New System.Drawing.Size(81, 13)
        Me.lblGracePeriod.TabIndex = 66
        Me.lblGracePeriod.Text = "Grace Period"
        '
        'lblMin1
        '
        Me.lblMin1.AutoSize = True
        Me.lblMin1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMin1.Location = New System.Drawing.Point(231, 138)
        Me.lblMin1.Name = "lblMin1"
        Me.lblMin1.Size = New System.Drawing.Size(26, 13)
        Me.lblMin1.TabIndex = 65
        Me.lblMin1.Text = "min"
        '
        'lblLength
        '
        Me.lblLength.AutoSize = True
        Me.lblLength.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLength.Location = New System.Drawing.Point(182, 115)
        Me.lblLength.Name = "lblLength"
        Me.lblLength.Size = New System.Drawing.Size(46, 13)
        Me.lblLength.TabIndex = 64
        Me.lblLength.Text = "Length"
        '
        'lblEmergency
        '
        Me.lblEmergency.AutoSize = True
        Me.lblEmergency.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEmergency.Location = New System.Drawing.Point(15, 86)
        Me.lblEmergency.Name = "lblEmergency"
        Me.lblEmergency.Size = New System.Drawing.Size(98, 20)
        Me.lblEmergency.TabIndex = 62
        Me.lblEmergency.Text = "Emergency"
        '
        'chkRunningRetest
        '
        Me.chkRunningRetest.AutoSize = True
        Me.chkRunningRetest.Location = New System.Drawing.Point(202, 60)
        Me.chkRunningRetest.Name = "chkRunningRetest"
        Me.chkRunningRetest.Size = New System.Drawing.Size(15, 14)
        Me.chkRunningRetest.TabIndex = 61
        Me.chkRunningRetest.UseVisualStyleBackColor = True
        '
        'chkEasyBlow
        '
        Me.chkEasyBlow.AutoSize = True
        Me.chkEasyBlow.Enabled = False
        Me.chkEasyBlow.Location = New System.Drawing.Point(115, 60)
        Me.chkEasyBlow.Name = "chkEasyBlow"
        Me.chkEasyBlow.Size = New System.Drawing.Size(15, 14)
        Me.chkEasyBlow.TabIndex = 60
        Me.chkEasyBlow.UseVisualStyleBackColor = True
        '
        'chkHorn
        '
        Me.chkHorn.AutoSize = True
        Me.chkHorn.Location = New System.Drawing.Point(65, 60)
        Me.chkHorn.Name = "chkHorn"
        Me.chkHorn.Size = New System.Drawing.Size(15, 14)
        Me.chkHorn.TabIndex = 59
        Me.chkHorn.UseVisualStyleBackColor = True
        '
        'chkHum
        '
        Me.chkHum.AutoSize = True
        Me.chkHum.Location = New System.Drawing.Point(25, 60)
        Me.chkHum.Name = "chkHum"
        Me.chkHum.Size = New System.Drawing.Size(15, 14)
        Me.chkHum.TabIndex = 58
        Me.chkHum.UseVisualStyleBackColor = True
        '
        'lblRunRetest
        '
        Me.lblRunRetest.AutoSize = True
        Me.lblRunRetest.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRunRetest.Location = New System.Drawing.Point(161, 44)
        Me.lblRunRetest.Name = "lblRunRetest"
        Me.lblRunRetest.Size = New System.Drawing.Size(95, 13)
        Me.lblRunRetest.TabIndex = 57
        Me.lblRunRetest.Text = "Running Retest"
        '
        'lblEasyBlow
        '
        Me.lblEasyBlow.AutoSize = True
        Me.lblEasyBlow.Enabled = False
        Me.lblEasyBlow.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEasyBlow.Location = New System.Drawing.Point(90, 44)
        Me.lblEasyBlow.Name = "lblEasyBlow"
        Me.lblEasyBlow.Size = New System.Drawing.Size(65, 13)
        Me.lblEasyBlow.TabIndex = 56
        Me.lblEasyBlow.Text = "Easy Blow"
        '
        'lblHorn
        '
        Me.lblHorn.AutoSize = True
        Me.lblHorn.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHorn.Location = New System.Drawing.Point(54, 44)
        Me.lblHorn.Name = "lblHorn"
        Me.lblHorn.Size = New System.Drawing.Size(34, 13)
        Me.lblHorn.TabIndex = 55
        Me.lblHorn.Text = "Horn"
        '
        'lblHum
        '
        Me.lblHum.AutoSize = True
        Me.lblHum.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHum.Location = New System.Drawing.Point(16, 44)
        Me.lblHum.Name = "lblHum"
        Me.lblHum.Size = New System.Drawing.Size(32, 13)
        Me.lblHum.TabIndex = 54
        Me.lblHum.Text = "Hum"
        '
        'lblClientOptions
        '
        Me.lblClientOptions.AutoSize = True
        Me.lblClientOptions.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblClientOptions.Location = New System.Drawing.Point(15, 12)
        Me.lblClientOptions.Name = "lblClientOptions"
        Me.lblClientOptions.Size = New System.Drawing.Size(122, 20)
        Me.lblClientOptions.TabIndex = 53
        Me.lblClientOptions.Text = "Client Options"
        '
        'cbxBypass
        '
        Me.cbxBypass.FormattingEnabled = True
        Me.cbxBypass.Items.AddRange(New Object() {"Off", "On", "Fail", "Service Lockout", "Any Lockout"})
        Me.cbxBypass.Location = New System.Drawing.Point(19, 130)
        Me.cbxBypass.Name = "cbxBypass"
        Me.cbxBypass.Size = New System.Drawing.Size(148, 21)
        Me.cbxBypass.TabIndex = 49
        '
        'tabPageSpecial
        '
        Me.tabPageSpecial.AutoScroll = True
        Me.tabPageSpecial.Controls.Add(Me.txtRetestBrACWaitTime)
        Me.tabPageSpecial.Controls.Add(Me.Label209)
        Me.tabPageSpecial.Controls.Add(Me.lblRetestBrACWaitTimeDesc)
        Me.tabPageSpecial.Controls.Add(Me.lblRetestBrACWaitTime)
        Me.tabPageSpecial.Controls.Add(Me.lblDSTEndDesc)
        Me.tabPageSpecial.Controls.Add(Me.lblDSTEnd)
        Me.tabPageSpecial.Controls.Add(Me.lblDSTStartDesc)
        Me.tabPageSpecial.Controls.Add(Me.lblDSTStart)
        Me.tabPageSpecial.Controls.Add(Me.dtDstEndTime)
        Me.tabPageSpecial.Controls.Add(Me.dtDstEndDate)
        Me.tabPageSpecial.Controls.Add(Me.dtDstStartTime)
        Me.tabPageSpecial.Controls.Add(Me.dtDstStartDate)
        Me.tabPageSpecial.Controls.Add(Me.chkDstEnabled)
        Me.tabPageSpecial.Controls.Add(Me.lblDSTEnableDesc)
        Me.tabPageSpecial.Controls.Add(Me.lblDSTEnable)
        Me.tabPageSpecial.Controls.Add(Me.chkNoReattemptsUntilRetest)
        Me.tabPageSpecial.Controls.Add(Me.lblNoReAttemptsUntilRetestDesc)
        Me.tabPageSpecial.Controls.Add(Me.lblNoReAttemptsUntilRetest)
        Me.tabPageSpecial.Controls.Add(Me.chkLockoutAfterRetest)
        Me.tabPageSpecial.Controls.Add(Me.lblLockoutAfterRetestEnableDesc)
        Me.tabPageSpecial.Controls.Add(Me.lblLockoutAfterRetestEnable)
        Me.tabPageSpecial.Controls.Add(Me.chkCountAborts)
        Me.tabPageSpecial.Controls.Add(Me.lblCountAbortsAsAttemptsDesc)
        Me.tabPageSpecial.Controls.Add(Me.lblCountAbortsAsAttempts)
        Me.tabPageSpecial.Controls.Add(Me.chkBracFailEngineOffHornOff)
        Me.tabPageSpecial.Controls.Add(Me.lblBrACFailEngineOffHornOffDesc)
        Me.tabPageSpecial.Controls.Add(Me.lblBrACFailEngineOffHornOff)
        Me.tabPageSpecial.Controls.Add(Me.chkBracFailHornEnable)
        Me.tabPageSpecial.Controls.Add(Me.lblBrACFailHornEnableDesc)
        Me.tabPageSpecial.Controls.Add(Me.lblBrACFailHornEnable)
        Me.tabPageSpecial.Controls.Add(Me.chkEngineOffViolationAfterRunningRetest)
        Me.tabPageSpecial.Controls.Add(Me.lblEngineOffViolationAfterRunningRetestDesc)
        Me.tabPageSpecial.Controls.Add(Me.lblEngineOffViolationAfterRunningRetest)
        Me.tabPageSpecial.Controls.Add(Me.chkViolationDisablesStallProtect)
        Me.tabPageSpecial.Controls.Add(Me.lblViolationDisablesStallProtectDesc)
        Me.tabPageSpecial.Controls.Add(Me.lblViolationDisablesStallProtect)
        Me.tabPageSpecial.Controls.Add(Me.lblValues10)
        Me.tabPageSpecial.Controls.Add(Me.lblDescription10)
        Me.tabPageSpecial.Controls.Add(Me.lblSetting10)
        Me.tabPageSpecial.Controls.Add(Me.lblSpecialSettings)
        Me.tabPageSpecial.Location = New System.Drawing.Point(4, 22)
        Me.tabPageSpecial.Name = "tabPageSpecial"
        Me.tabPageSpecial.Padding = New System.Windows.Forms.Padding(3)
        Me.tabPageSpecial.Size = New System.Drawing.Size(879, 445)
        Me.tabPageSpecial.TabIndex = 7
        Me.tabPageSpecial.Text = "Special"
        Me.tabPageSpecial.UseVisualStyleBackColor = True
        '
        'txtRetestBrACWaitTime
        '
        Me.txtRetestBrACWaitTime.Location = New System.Drawing.Point(579, 165)
        Me.txtRetestBrACWaitTime.Name = "txtRetestBrACWaitTime"
        Me.txtRetestBrACWaitTime.Size = New System.Drawing.Size(35, 20)
        Me.txtRetestBrACWaitTime.TabIndex = 263
        Me.txtRetestBrACWaitTime.Text = "1"
        '
        'Label209
        '
        Me.Label209.AutoSize = True
        Me.Label209.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label209.Location = New System.Drawing.Point(620, 168)
        Me.Label209.Name = "Label209"
        Me.Label209.Size = New System.Drawing.Size(31, 13)
        Me.Label209.TabIndex = 264
        Me.Label209.Text = "sec."
        '
        'lblRetestBrACWaitTimeDesc
        '
        Me.lblRetestBrACWaitTimeDesc.Location = New System.Drawing.Point(222, 165)
        Me.lblRetestBrACWaitTimeDesc.Name = "lblRetestBrACWaitTimeDesc"
        Me.lblRetestBrACWaitTimeDesc.Size = New System.Drawing.Size(333, 32)
        Me.lblRetestBrACWaitTimeDesc.TabIndex = 262
        Me.lblRetestBrACWaitTimeDesc.Text = "The amount of time in between the Retest Requested and the Running Retest BrAC Re" & _
    "quest."
        '
        'lblRetestBrACWaitTime
        '
        Me.lblRetestBrACWaitTime.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRetestBrACWaitTime.Location = New System.Drawing.Point(32, 165)
        Me.lblRetestBrACWaitTime.Name = "lblRetestBrACWaitTime"
        Me.lblRetestBrACWaitTime.Size = New System.Drawing.Size(148, 19)
        Me.lblRetestBrACWaitTime.TabIndex = 261
        Me.lblRetestBrACWaitTime.Text = "RETEST BrAC WAIT TIME"
        '
        'lblDSTEndDesc
        '
        Me.lblDSTEndDesc.Location = New System.Drawing.Point(222, 471)
        Me.lblDSTEndDesc.Name = "lblDSTEndDesc"
        Me.lblDSTEndDesc.Size = New System.Drawing.Size(317, 30)
        Me.lblDSTEndDesc.TabIndex = 260
        Me.lblDSTEndDesc.Text = "The date and time when the device will adjust it's clock -1 hour. ***This is for F" & _
    "C200 v1.001+***"
        '
        'lblDSTEnd
        '
        Me.lblDSTEnd.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDSTEnd.Location = New System.Drawing.Point(32, 469)
        Me.lblDSTEnd.Name = "lblDSTEnd"
        Me.lblDSTEnd.Size = New System.Drawing.Size(159, 32)
        Me.lblDSTEnd.TabIndex = 259
        Me.lblDSTEnd.Text = "DST END"
        '
        'lblDSTStartDesc
        '
        Me.lblDSTStartDesc.Location = New System.Drawing.Point(222, 441)
        Me.lblDSTStartDesc.Name = "lblDSTStartDesc"
        Me.lblDSTStartDesc.Size = New System.Drawing.Size(317, 30)
        Me.lblDSTStartDesc.TabIndex = 258
        Me.lblDSTStartDesc.Text = "The date and time when the device will adjust it's clock +1 hour. ***This is for F" & _
    "C200 v1.001+***"
        '
        'lblDSTStart
        '
        Me.lblDSTStart.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDSTStart.Location = New System.Drawing.Point(32, 439)
        Me.lblDSTStart.Name = "lblDSTStart"
        Me.lblDSTStart.Size = New System.Drawing.Size(159, 32)
        Me.lblDSTStart.TabIndex = 257
        Me.lblDSTStart.Text = "DST START"
        '
        'dtDstEndTime
        '
        Me.dtDstEndTime.CustomFormat = """hh:mm tt"""
        Me.dtDstEndTime.Enabled = False
        Me.dtDstEndTime.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.dtDstEndTime.Location = New System.Drawing.Point(702, 471)
        Me.dtDstEndTime.Name = "dtDstEndTime"
        Me.dtDstEndTime.ShowUpDown = True
        Me.dtDstEndTime.Size = New System.Drawing.Size(95, 20)
        Me.dtDstEndTime.TabIndex = 255
        Me.dtDstEndTime.Value = New Date(2014, 11, 2, 2, 0, 0, 0)
        '
        'dtDstEndDate
        '
        Me.dtDstEndDate.CustomFormat = ""
        Me.dtDstEndDate.Enabled = False
        Me.dtDstEndDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtDstEndDate.Location = New System.Drawing.Point(571, 471)
        Me.dtDstEndDate.Name = "dtDstEndDate"
        Me.dtDstEndDate.Size = New System.Drawing.Size(125, 20)
        Me.dtDstEndDate.TabIndex = 254
        Me.dtDstEndDate.Value = New Date(2014, 11, 2, 0, 0, 0, 0)
        '
        'dtDstStartTime
        '
        Me.dtDstStartTime.CustomFormat = """hh:mm tt"""
        Me.dtDstStartTime.Enabled = False
        Me.dtDstStartTime.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.dtDstStartTime.Location = New System.Drawing.Point(702, 439)
        Me.dtDstStartTime.Name = "dtDstStartTime"
        Me.dtDstStartTime.ShowUpDown = True
        Me.dtDstStartTime.Size = New System.Drawing.Size(95, 20)
        Me.dtDstStartTime.TabIndex = 252
        Me.dtDstStartTime.Value = New Date(2014, 3, 9, 2, 0, 0, 0)
        '
        'dtDstStartDate
        '
        Me.dtDstStartDate.CustomFormat = ""
        Me.dtDstStartDate.Enabled = False
        Me.dtDstStartDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtDstStartDate.Location = New System.Drawing.Point(571, 439)
        Me.dtDstStartDate.Name = "dtDstStartDate"
        Me.dtDstStartDate.Size = New System.Drawing.Size(125, 20)
        Me.dtDstStartDate.TabIndex = 251
        Me.dtDstStartDate.Value = New Date(2014, 3, 9, 0, 0, 0, 0)
        '
        'chkDstEnabled
        '
        Me.chkDstEnabled.AutoSize = True
        Me.chkDstEnabled.Location = New System.Drawing.Point(579, 400)
        Me.chkDstEnabled.Name = "chkDstEnabled"
        Me.chkDstEnabled.Size = New System.Drawing.Size(15, 14)
        Me.chkDstEnabled.TabIndex = 250
        Me.chkDstEnabled.UseVisualStyleBackColor = True
        '
        'lblDSTEnableDesc
        '
        Me.lblDSTEnableDesc.Location = New System.Drawing.Point(222, 398)
        Me.lblDSTEnableDesc.Name = "lblDSTEnableDesc"
        Me.lblDSTEnableDesc.Size = New System.Drawing.Size(317, 40)
        Me.lblDSTEnableDesc.TabIndex = 249
        Me.lblDSTEnableDesc.Text = "If enabled, this allows the device to automatically update it's internal clock whe" & _
    "n Daylight Savings Time begins and ends. ***This is for FC200 v1.001+***"
        '
        'lblDSTEnable
        '
        Me.lblDSTEnable.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDSTEnable.Location = New System.Drawing.Point(32, 396)
        Me.lblDSTEnable.Name = "lblDSTEnable"
        Me.lblDSTEnable.Size = New System.Drawing.Size(159, 32)
        Me.lblDSTEnable.TabIndex = 248
        Me.lblDSTEnable.Text = "DST ENABLED"
        '
        'chkNoReattemptsUntilRetest
        '
        Me.chkNoReattemptsUntilRetest.AutoSize = True
        Me.chkNoReattemptsUntilRetest.Location = New System.Drawing.Point(579, 365)
        Me.chkNoReattemptsUntilRetest.Name = "chkNoReattemptsUntilRetest"
        Me.chkNoReattemptsUntilRetest.Size = New System.Drawing.Size(15, 14)
        Me.chkNoReattemptsUntilRetest.TabIndex = 241
        Me.chkNoReattemptsUntilRetest.UseVisualStyleBackColor = True
        '
        'lblNoReAttemptsUntilRetestDesc
        '
        Me.lblNoReAttemptsUntilRetestDesc.Location = New System.Drawing.Point(222, 363)
        Me.lblNoReAttemptsUntilRetestDesc.Name = "lblNoReAttemptsUntilRetestDesc"
        Me.lblNoReAttemptsUntilRetestDesc.Size = New System.Drawing.Size(317, 30)
        Me.lblNoReAttemptsUntilRetestDesc.TabIndex = 240
        Me.lblNoReAttemptsUntilRetestDesc.Text = "If enabled, the device will not allow the user to attempt another alcohol test unt" & _
    "il the next running retest time."
        '
        'lblNoReAttemptsUntilRetest
        '
        Me.lblNoReAttemptsUntilRetest.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNoReAttemptsUntilRetest.Location = New System.Drawing.Point(32, 361)
        Me.lblNoReAttemptsUntilRetest.Name = "lblNoReAttemptsUntilRetest"
        Me.lblNoReAttemptsUntilRetest.Size = New System.Drawing.Size(159, 32)
        Me.lblNoReAttemptsUntilRetest.TabIndex = 239
        Me.lblNoReAttemptsUntilRetest.Text = "NO RE-ATTEMPTS UNTIL RETEST"
        '
        'chkLockoutAfterRetest
        '
        Me.chkLockoutAfterRetest.AutoSize = True
        Me.chkLockoutAfterRetest.Checked = True
        Me.chkLockoutAfterRetest.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkLockoutAfterRetest.Location = New System.Drawing.Point(579, 332)
        Me.chkLockoutAfterRetest.Name = "chkLockoutAfterRetest"
        Me.chkLockoutAfterRetest.Size = New System.Drawing.Size(15, 14)
        Me.chkLockoutAfterRetest.TabIndex = 238
        Me.chkLockoutAfterRetest.UseVisualStyleBackColor = True
        '
        'lblLockoutAfterRetestEnableDesc
        '
        Me.lblLockoutAfterRetestEnableDesc.Location = New System.Drawing.Point(222, 330)
        Me.lblLockoutAfterRetestEnableDesc.Name = "lblLockoutAfterRetestEnableDesc"
        Me.lblLockoutAfterRetestEnableDesc.Size = New System.Drawing.Size(317, 30)
        Me.lblLockoutAfterRetestEnableDesc.TabIndex = 237
        Me.lblLockoutAfterRetestEnableDesc.Text = "Enables the device to enter lockout after the max. number of running retest attem" & _
    "pts."
        '
        'lblLockoutAfterRetestEnable
        '
        Me.lblLockoutAfterRetestEnable.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLockoutAfterRetestEnable.Location = New System.Drawing.Point(32, 328)
        Me.lblLockoutAfterRetestEnable.Name = "lblLockoutAfterRetestEnable"
        Me.lblLockoutAfterRetestEnable.Size = New System.Drawing.Size(159, 32)
        Me.lblLockoutAfterRetestEnable.TabIndex = 236
        Me.lblLockoutAfterRetestEnable.Text = "LOCKOUT AFTER RETEST ENABLE"
        '
        'chkCountAborts
        '
        Me.chkCountAborts.AutoSize = True
        Me.chkCountAborts.Checked = True
        Me.chkCountAborts.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCountAborts.Location = New System.Drawing.Point(579, 293)
        Me.chkCountAborts.Name = "chkCountAborts"
        Me.chkCountAborts.Size = New System.Drawing.Size(15, 14)
        Me.chkCountAborts.TabIndex = 235
        Me.chkCountAborts.UseVisualStyleBackColor = True
        '
        'lblCountAbortsAsAttemptsDesc
        '
        Me.lblCountAbortsAsAttemptsDesc.Location = New System.Drawing.Point(222, 291)
        Me.lblCountAbortsAsAttemptsDesc.Name = "lblCountAbortsAsAttemptsDesc"
        Me.lblCountAbortsAsAttemptsDesc.Size = New System.Drawing.Size(317, 30)
        Me.lblCountAbortsAsAttemptsDesc.TabIndex = 234
        Me.lblCountAbortsAsAttemptsDesc.Text = "Enables the device to count aborted alcohol tests as attempts, which in turn coun" & _
    "t towards lockouts."
        '
        'lblCountAbortsAsAttempts
        '
        Me.lblCountAbortsAsAttempts.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCountAbortsAsAttempts.Location = New System.Drawing.Point(32, 289)
        Me.lblCountAbortsAsAttempts.Name = "lblCountAbortsAsAttempts"
        Me.lblCountAbortsAsAttempts.Size = New System.Drawing.Size(159, 32)
        Me.lblCountAbortsAsAttempts.TabIndex = 233
        Me.lblCountAbortsAsAttempts.Text = "COUNT ABORTS AS ATTEMPTS"
        '
        'chkBracFailEngineOffHornOff
        '
        Me.chkBracFailEngineOffHornOff.AutoSize = True
        Me.chkBracFailEngineOffHornOff.Checked = True
        Me.chkBracFailEngineOffHornOff.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkBracFailEngineOffHornOff.Location = New System.Drawing.Point(579, 234)
        Me.chkBracFailEngineOffHornOff.Name = "chkBracFailEngineOffHornOff"
        Me.chkBracFailEngineOffHornOff.Size = New System.Drawing.Size(15, 14)
        Me.chkBracFailEngineOffHornOff.TabIndex = 232
        Me.chkBracFailEngineOffHornOff.UseVisualStyleBackColor = True
        '
        'lblBrACFailEngineOffHornOffDesc
        '
        Me.lblBrACFailEngineOffHornOffDesc.Location = New System.Drawing.Point(222, 232)
        Me.lblBrACFailEngineOffHornOffDesc.Name = "lblBrACFailEngineOffHornOffDesc"
        Me.lblBrACFailEngineOffHornOffDesc.Size = New System.Drawing.Size(317, 58)
        Me.lblBrACFailEngineOffHornOffDesc.TabIndex = 231
        Me.lblBrACFailEngineOffHornOffDesc.Text = resources.GetString("lblBrACFailEngineOffHornOffDesc.Text")
        '
        'lblBrACFailEngineOffHornOff
        '
        Me.lblBrACFailEngineOffHornOff.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBrACFailEngineOffHornOff.Location = New System.Drawing.Point(32, 230)
        Me.lblBrACFailEngineOffHornOff.Name = "lblBrACFailEngineOffHornOff"
        Me.lblBrACFailEngineOffHornOff.Size = New System.Drawing.Size(159, 32)
        Me.lblBrACFailEngineOffHornOff.TabIndex = 230
        Me.lblBrACFailEngineOffHornOff.Text = "BrAC FAIL ENGINE OFF HORN OFF"
        '
        'chkBracFailHornEnable
        '
        Me.chkBracFailHornEnable.AutoSize = True
        Me.chkBracFailHornEnable.Checked = True
        Me.chkBracFailHornEnable.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkBracFailHornEnable.Location = New System.Drawing.Point(579, 200)
        Me.chkBracFailHornEnable.Name = "chkBracFailHornEnable"
        Me.chkBracFailHornEnable.Size = New System.Drawing.Size(15, 14)
        Me.chkBracFailHornEnable.TabIndex = 229
        Me.chkBracFailHornEnable.UseVisualStyleBackColor = True
        '
        'lblBrACFailHornEnableDesc
        '
        Me.lblBrACFailHornEnableDesc.Location = New System.Drawing.Point(222, 198)
        Me.lblBrACFailHornEnableDesc.Name = "lblBrACFailHornEnableDesc"
        Me.lblBrACFailHornEnableDesc.Size = New System.Drawing.Size(317, 30)
        Me.lblBrACFailHornEnableDesc.TabIndex = 228
        Me.lblBrACFailHornEnableDesc.Text = "Toggles the horn on and off if a failed BrAC test is taken during Running Retest." & _
    ""
        '
        'lblBrACFailHornEnable
        '
        Me.lblBrACFailHornEnable.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBrACFailHornEnable.Location = New System.Drawing.Point(32, 196)
        Me.lblBrACFailHornEnable.Name = "lblBrACFailHornEnable"
        Me.lblBrACFailHornEnable.Size = New System.Drawing.Size(159, 32)
        Me.lblBrACFailHornEnable.TabIndex = 227
        Me.lblBrACFailHornEnable.Text = "BrAC FAIL HORN ENABLE"
        '
        'chkEngineOffViolationAfterRunningRetest
        '
        Me.chkEngineOffViolationAfterRunningRetest.AutoSize = True
        Me.chkEngineOffViolationAfterRunningRetest.Checked = True
        Me.chkEngineOffViolationAfterRunningRetest.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkEngineOffViolationAfterRunningRetest.Location = New System.Drawing.Point(579, 129)
        Me.chkEngineOffViolationAfterRunningRetest.Name = "chkEngineOffViolationAfterRunningRetest"
        Me.chkEngineOffViolationAfterRunningRetest.Size = New System.Drawing.Size(15, 14)
        Me.chkEngineOffViolationAfterRunningRetest.TabIndex = 226
        Me.chkEngineOffViolationAfterRunningRetest.UseVisualStyleBackColor = True
        '
        'lblEngineOffViolationAfterRunningRetestDesc
        '
        Me.lblEngineOffViolationAfterRunningRetestDesc.Location = New System.Drawing.Point(222, 127)
        Me.lblEngineOffViolationAfterRunningRetestDesc.Name = "lblEngineOffViolationAfterRunningRetestDesc"
        Me.lblEngineOffViolationAfterRunningRetestDesc.Size = New System.Drawing.Size(317, 32)
        Me.lblEngineOffViolationAfterRunningRetestDesc.TabIndex = 225
        Me.lblEngineOffViolationAfterRunningRetestDesc.Text = "Logs a running retest refused violation if the engine is turned off during a runn" & _
    "ing retest."
        '
        'lblEngineOffViolationAfterRunningRetest
        '
        Me.lblEngineOffViolationAfterRunningRetest.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEngineOffViolationAfterRunningRetest.Location = New System.Drawing.Point(32, 125)
        Me.lblEngineOffViolationAfterRunningRetest.Name = "lblEngineOffViolationAfterRunningRetest"
        Me.lblEngineOffViolationAfterRunningRetest.Size = New System.Drawing.Size(159, 32)
        Me.lblEngineOffViolationAfterRunningRetest.TabIndex = 224
        Me.lblEngineOffViolationAfterRunningRetest.Text = "ENGINE OFF VIOLATION AFTER RUNNING RETEST"
        '
        'chkViolationDisablesStallProtect
        '
        Me.chkViolationDisablesStallProtect.AutoSize = True
        Me.chkViolationDisablesStallProtect.Checked = True
        Me.chkViolationDisablesStallProtect.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkViolationDisablesStallProtect.Enabled = False
        Me.chkViolationDisablesStallProtect.Location = New System.Drawing.Point(579, 91)
        Me.chkViolationDisablesStallProtect.Name = "chkViolationDisablesStallProtect"
        Me.chkViolationDisablesStallProtect.Size = New System.Drawing.Size(15, 14)
        Me.chkViolationDisablesStallProtect.TabIndex = 223
        Me.chkViolationDisablesStallProtect.UseVisualStyleBackColor = True
        '
        'lblViolationDisablesStallProtectDesc
        '
        Me.lblViolationDisablesStallProtectDesc.Location = New System.Drawing.Point(222, 89)
        Me.lblViolationDisablesStallProtectDesc.Name = "lblViolationDisablesStallProtectDesc"
        Me.lblViolationDisablesStallProtectDesc.Size = New System.Drawing.Size(317, 32)
        Me.lblViolationDisablesStallProtectDesc.TabIndex = 222
        Me.lblViolationDisablesStallProtectDesc.Text = "Disables Stall protect when the engine is turned off if a violation has previously" & _
    " been recorded"
        '
        'lblViolationDisablesStallProtect
        '
        Me.lblViolationDisablesStallProtect.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblViolationDisablesStallProtect.Location = New System.Drawing.Point(32, 89)
        Me.lblViolationDisablesStallProtect.Name = "lblViolationDisablesStallProtect"
        Me.lblViolationDisablesStallProtect.Size = New System.Drawing.Size(130, 32)
        Me.lblViolationDisablesStallProtect.TabIndex = 221
        Me.lblViolationDisablesStallProtect.Text = "VIOLATION DISABLES STALL PROTECT"
        '
        'lblValues10
        '
        Me.lblValues10.AutoSize = True
        Me.lblValues10.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblValues10.Location = New System.Drawing.Point(568, 48)
        Me.lblValues10.Name = "lblValues10"
        Me.lblValues10.Size = New System.Drawing.Size(66, 16)
        Me.lblValues10.TabIndex = 220
        Me.lblValues10.Text = "Value(s)"
        '
        'lblDescription10
        '
        Me.lblDescription10.AutoSize = True
        Me.lblDescription10.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescription10.Location = New System.Drawing.Point(254, 48)
        Me.lblDescription10.Name = "lblDescription10"
        Me.lblDescription10.Size = New System.Drawing.Size(87, 16)
        Me.lblDescription10.TabIndex = 219
        Me.lblDescription10.Text = "Description"
        '
        'lblSetting10
        '
        Me.lblSetting10.AutoSize = True
        Me.lblSetting10.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSetting10.Location = New System.Drawing.Point(32, 48)
        Me.lblSetting10.Name = "lblSetting10"
        Me.lblSetting10.Size = New System.Drawing.Size(56, 16)
        Me.lblSetting10.TabIndex = 218
        Me.lblSetting10.Text = "Setting"
        '
        'lblSpecialSettings
        '
        Me.lblSpecialSettings.AutoSize = True
        Me.lblSpecialSettings.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSpecialSettings.Location = New System.Drawing.Point(19, 15)
        Me.lblSpecialSettings.Name = "lblSpecialSettings"
        Me.lblSpecialSettings.Size = New System.Drawing.Size(143, 24)
        Me.lblSpecialSettings.TabIndex = 217
        Me.lblSpecialSettings.Text = "Special Settings"
        '
        'tabPageGrace
        '
        Me.tabPageGrace.Controls.Add(Me.Label73)
        Me.tabPageGrace.Controls.Add(Me.txtEventsLogNinetyFull)
        Me.tabPageGrace.Controls.Add(Me.txtAfterDeviceMalfunction)
        Me.tabPageGrace.Controls.Add(Me.txtAfterViolations)
        Me.tabPageGrace.Controls.Add(Me.txtAfterServiceDate)
        Me.tabPageGrace.Controls.Add(Me.txtBeforeServiceDate)
        Me.tabPageGrace.Controls.Add(Me.lblEventsLogNinetyFullDesc)
        Me.tabPageGrace.Controls.Add(Me.lblEventsLogNinetyFull)
        Me.tabPageGrace.Controls.Add(Me.Label71)
        Me.tabPageGrace.Controls.Add(Me.lblAfterDeviceMalfunctionDesc)
        Me.tabPageGrace.Controls.Add(Me.lblAfterDeviceMalfunction)
        Me.tabPageGrace.Controls.Add(Me.Label69)
        Me.tabPageGrace.Controls.Add(Me.lblAfterViolationsDesc)
        Me.tabPageGrace.Controls.Add(Me.lblAfterViolations)
        Me.tabPageGrace.Controls.Add(Me.Label67)
        Me.tabPageGrace.Controls.Add(Me.lblAfterServiceDateDesc)
        Me.tabPageGrace.Controls.Add(Me.lblAfterServiceDate)
        Me.tabPageGrace.Controls.Add(Me.Label66)
        Me.tabPageGrace.Controls.Add(Me.lblBeforeServiceDateDesc)
        Me.tabPageGrace.Controls.Add(Me.lblBeforeServiceDate)
        Me.tabPageGrace.Controls.Add(Me.lblValues9)
        Me.tabPageGrace.Controls.Add(Me.lblDescription9)
        Me.tabPageGrace.Controls.Add(Me.lblSetting9)
        Me.tabPageGrace.Controls.Add(Me.lblGraceWarningPeriodDays)
        Me.tabPageGrace.Location = New System.Drawing.Point(4, 22)
        Me.tabPageGrace.Name = "tabPageGrace"
        Me.tabPageGrace.Padding = New System.Windows.Forms.Padding(3)
        Me.tabPageGrace.Size = New System.Drawing.Size(879, 445)
        Me.tabPageGrace.TabIndex = 6
        Me.tabPageGrace.Text = "Grace"
        Me.tabPageGrace.UseVisualStyleBackColor = True
        '
        'Label73
        '
        Me.Label73.AutoSize = True
        Me.Label73.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label73.Location = New System.Drawing.Point(608, 203)
        Me.Label73.Name = "Label73"
        Me.Label73.Size = New System.Drawing.Size(33, 13)
        Me.Label73.TabIndex = 230
        Me.Label73.Text = "days"
        '
        'txtEventsLogNinetyFull
        '
        Me.txtEventsLogNinetyFull.Location = New System.Drawing.Point(567, 200)
        Me.txtEventsLogNinetyFull.Name = "txtEventsLogNinetyFull"
        Me.txtEventsLogNinetyFull.Size = New System.Drawing.Size(35, 20)
        Me.txtEventsLogNinetyFull.TabIndex = 229
        Me.txtEventsLogNinetyFull.Text = "1"
        '
        'txtAfterDeviceMalfunction
        '
        Me.txtAfterDeviceMalfunction.Location = New System.Drawing.Point(567, 153)
        Me.txtAfterDeviceMalfunction.Name = "txtAfterDeviceMalfunction"
        Me.txtAfterDeviceMalfunction.Size = New System.Drawing.Size(35, 20)
        Me.txtAfterDeviceMalfunction.TabIndex = 225
        Me.txtAfterDeviceMalfunction.Text = "1"
        '
        'txtAfterViolations
        '
        Me.txtAfterViolations.Location = New System.Drawing.Point(567, 254)
        Me.txtAfterViolations.Name = "txtAfterViolations"
        Me.txtAfterViolations.Size = New System.Drawing.Size(35, 20)
        Me.txtAfterViolations.TabIndex = 221
        Me.txtAfterViolations.Text = "1"
        Me.txtAfterViolations.Visible = False
        '
        'txtAfterServiceDate
        '
        Me.txtAfterServiceDate.Location = New System.Drawing.Point(567, 111)
        Me.txtAfterServiceDate.Name = "txtAfterServiceDate"
        Me.txtAfterServiceDate.Size = New System.Drawing.Size(35, 20)
        Me.txtAfterServiceDate.TabIndex = 217
        Me.txtAfterServiceDate.Text = "1"
        '
        'txtBeforeServiceDate
        '
        Me.txtBeforeServiceDate.Location = New System.Drawing.Point(567, 75)
        Me.txtBeforeServiceDate.Name = "txtBeforeServiceDate"
        Me.txtBeforeServiceDate.Size = New System.Drawing.Size(35, 20)
        Me.txtBeforeServiceDate.TabIndex = 213
        Me.txtBeforeServiceDate.Text = "1"
        '
        'lblEventsLogNinetyFullDesc
        '
        Me.lblEventsLogNinetyFullDesc.Location = New System.Drawing.Point(218, 200)
        Me.lblEventsLogNinetyFullDesc.Name = "lblEventsLogNinetyFullDesc"
        Me.lblEventsLogNinetyFullDesc.Size = New System.Drawing.Size(333, 32)
        Me.lblEventsLogNinetyFullDesc.TabIndex = 228
        Me.lblEventsLogNinetyFullDesc.Text = "The time after the events log is close to full during which the user has to retur" & _
    "n to the service center for an early recall."
        '
        'lblEventsLogNinetyFull
        '
        Me.lblEventsLogNinetyFull.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEventsLogNinetyFull.Location = New System.Drawing.Point(28, 200)
        Me.lblEventsLogNinetyFull.Name = "lblEventsLogNinetyFull"
        Me.lblEventsLogNinetyFull.Size = New System.Drawing.Size(148, 19)
        Me.lblEventsLogNinetyFull.TabIndex = 227
        Me.lblEventsLogNinetyFull.Text = "EVENTS LOG FULL"
        '
        'Label71
        '
        Me.Label71.AutoSize = True
        Me.Label71.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label71.Location = New System.Drawing.Point(608, 156)
        Me.Label71.Name = "Label71"
        Me.Label71.Size = New System.Drawing.Size(33, 13)
        Me.Label71.TabIndex = 226
        Me.Label71.Text = "days"
        '
        'lblAfterDeviceMalfunctionDesc
        '
        Me.lblAfterDeviceMalfunctionDesc.Location = New System.Drawing.Point(218, 153)
        Me.lblAfterDeviceMalfunctionDesc.Name = "lblAfterDeviceMalfunctionDesc"
        Me.lblAfterDeviceMalfunctionDesc.Size = New System.Drawing.Size(333, 32)
        Me.lblAfterDeviceMalfunctionDesc.TabIndex = 224
        Me.lblAfterDeviceMalfunctionDesc.Text = "The time after a device malfunction has been detected during which the user has t" & _
    "o return to the service center for an early recall."
        '
        'lblAfterDeviceMalfunction
        '
        Me.lblAfterDeviceMalfunction.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAfterDeviceMalfunction.Location = New System.Drawing.Point(28, 151)
        Me.lblAfterDeviceMalfunction.Name = "lblAfterDeviceMalfunction"
        Me.lblAfterDeviceMalfunction.Size = New System.Drawing.Size(99, 32)
        Me.lblAfterDeviceMalfunction.TabIndex = 223
        Me.lblAfterDeviceMalfunction.Text = "AFTER DEVICE MALFUNCTION"
        '
        'Label69
        '
        Me.Label69.AutoSize = True
        Me.Label69.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label69.Location = New System.Drawing.Point(608, 257)
        Me.Label69.Name = "Label69"
        Me.Label69.Size = New System.Drawing.Size(33, 13)
        Me.Label69.TabIndex = 222
        Me.Label69.Text = "days"
        Me.Label69.Visible = False
        '
        'lblAfterViolationsDesc
        '
        Me.lblAfterViolationsDesc.Location = New System.Drawing.Point(218, 242)
        Me.lblAfterViolationsDesc.Name = "lblAfterViolationsDesc"
        Me.lblAfterViolationsDesc.Size = New System.Drawing.Size(330, 42)
        Me.lblAfterViolationsDesc.TabIndex = 220
        Me.lblAfterViolationsDesc.Text = "The time after the total number or maximum specific number of violations has been" & _
    " reached during which the user has to return to the service center for an early " & _
    "recall."
        Me.lblAfterViolationsDesc.Visible = False
        '
        'lblAfterViolations
        '
        Me.lblAfterViolations.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAfterViolations.Location = New System.Drawing.Point(28, 242)
        Me.lblAfterViolations.Name = "lblAfterViolations"
        Me.lblAfterViolations.Size = New System.Drawing.Size(121, 19)
        Me.lblAfterViolations.TabIndex = 219
        Me.lblAfterViolations.Text = "AFTER VIOLATIONS"
        Me.lblAfterViolations.Visible = False
        '
        'Label67
        '
        Me.Label67.AutoSize = True
        Me.Label67.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label67.Location = New System.Drawing.Point(608, 114)
        Me.Label67.Name = "Label67"
        Me.Label67.Size = New System.Drawing.Size(33, 13)
        Me.Label67.TabIndex = 218
        Me.Label67.Text = "days"
        '
        'lblAfterServiceDateDesc
        '
        Me.lblAfterServiceDateDesc.Location = New System.Drawing.Point(218, 111)
        Me.lblAfterServiceDateDesc.Name = "lblAfterServiceDateDesc"
        Me.lblAfterServiceDateDesc.Size = New System.Drawing.Size(333, 32)
        Me.lblAfterServiceDateDesc.TabIndex = 216
    End Sub


End Class
