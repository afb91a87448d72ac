Partial Class fOptions
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart5()
        Me.lblRunningRetest.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRunningRetest.Location = New System.Drawing.Point(20, 18)
        Me.lblRunningRetest.Name = "lblRunningRetest"
        Me.lblRunningRetest.Size = New System.Drawing.Size(139, 24)
        Me.lblRunningRetest.TabIndex = 231
        Me.lblRunningRetest.Text = "Running Retest"
        '
        'txtRetestAttemptViolation
        '
        Me.txtRetestAttemptViolation.Location = New System.Drawing.Point(568, 401)
        Me.txtRetestAttemptViolation.Name = "txtRetestAttemptViolation"
        Me.txtRetestAttemptViolation.Size = New System.Drawing.Size(35, 20)
        Me.txtRetestAttemptViolation.TabIndex = 230
        Me.txtRetestAttemptViolation.Text = "1"
        '
        'txtViolationRecordTimeRetest
        '
        Me.txtViolationRecordTimeRetest.Location = New System.Drawing.Point(568, 356)
        Me.txtViolationRecordTimeRetest.Name = "txtViolationRecordTimeRetest"
        Me.txtViolationRecordTimeRetest.Size = New System.Drawing.Size(35, 20)
        Me.txtViolationRecordTimeRetest.TabIndex = 226
        Me.txtViolationRecordTimeRetest.Text = "60"
        '
        'txtHornBlowTimeRetest
        '
        Me.txtHornBlowTimeRetest.Location = New System.Drawing.Point(568, 316)
        Me.txtHornBlowTimeRetest.Name = "txtHornBlowTimeRetest"
        Me.txtHornBlowTimeRetest.Size = New System.Drawing.Size(35, 20)
        Me.txtHornBlowTimeRetest.TabIndex = 222
        Me.txtHornBlowTimeRetest.Text = "45"
        '
        'txtSubsequentRetestFrom
        '
        Me.txtSubsequentRetestFrom.Location = New System.Drawing.Point(568, 176)
        Me.txtSubsequentRetestFrom.Name = "txtSubsequentRetestFrom"
        Me.txtSubsequentRetestFrom.Size = New System.Drawing.Size(35, 20)
        Me.txtSubsequentRetestFrom.TabIndex = 217
        Me.txtSubsequentRetestFrom.Text = "10"
        '
        'txtSubsequentRetestTo
        '
        Me.txtSubsequentRetestTo.Location = New System.Drawing.Point(631, 176)
        Me.txtSubsequentRetestTo.Name = "txtSubsequentRetestTo"
        Me.txtSubsequentRetestTo.Size = New System.Drawing.Size(35, 20)
        Me.txtSubsequentRetestTo.TabIndex = 215
        Me.txtSubsequentRetestTo.Text = "20"
        '
        'txt2ndRetestFrom
        '
        Me.txt2ndRetestFrom.Location = New System.Drawing.Point(568, 137)
        Me.txt2ndRetestFrom.Name = "txt2ndRetestFrom"
        Me.txt2ndRetestFrom.Size = New System.Drawing.Size(35, 20)
        Me.txt2ndRetestFrom.TabIndex = 213
        Me.txt2ndRetestFrom.Text = "5"
        '
        'txt2ndRetestTo
        '
        Me.txt2ndRetestTo.Location = New System.Drawing.Point(631, 137)
        Me.txt2ndRetestTo.Name = "txt2ndRetestTo"
        Me.txt2ndRetestTo.Size = New System.Drawing.Size(35, 20)
        Me.txt2ndRetestTo.TabIndex = 211
        Me.txt2ndRetestTo.Text = "15"
        '
        'txt1stRetestFrom
        '
        Me.txt1stRetestFrom.Location = New System.Drawing.Point(568, 95)
        Me.txt1stRetestFrom.Name = "txt1stRetestFrom"
        Me.txt1stRetestFrom.Size = New System.Drawing.Size(35, 20)
        Me.txt1stRetestFrom.TabIndex = 209
        Me.txt1stRetestFrom.Text = "2"
        '
        'txt1stRetestTo
        '
        Me.txt1stRetestTo.Location = New System.Drawing.Point(631, 95)
        Me.txt1stRetestTo.Name = "txt1stRetestTo"
        Me.txt1stRetestTo.Size = New System.Drawing.Size(35, 20)
        Me.txt1stRetestTo.TabIndex = 207
        Me.txt1stRetestTo.Text = "10"
        '
        'txtLouderToneTimeRetest
        '
        Me.txtLouderToneTimeRetest.Location = New System.Drawing.Point(568, 270)
        Me.txtLouderToneTimeRetest.Name = "txtLouderToneTimeRetest"
        Me.txtLouderToneTimeRetest.Size = New System.Drawing.Size(35, 20)
        Me.txtLouderToneTimeRetest.TabIndex = 205
        Me.txtLouderToneTimeRetest.Text = "35"
        '
        'lblRetestAttemptViolationDesc
        '
        Me.lblRetestAttemptViolationDesc.Location = New System.Drawing.Point(219, 401)
        Me.lblRetestAttemptViolationDesc.Name = "lblRetestAttemptViolationDesc"
        Me.lblRetestAttemptViolationDesc.Size = New System.Drawing.Size(317, 32)
        Me.lblRetestAttemptViolationDesc.TabIndex = 229
        Me.lblRetestAttemptViolationDesc.Text = "The number of failed running retest allowed before the device records a Running Re" & _
            "test Failed Violation"
        '
        'lblRetestAttemptViolation
        '
        Me.lblRetestAttemptViolation.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRetestAttemptViolation.Location = New System.Drawing.Point(29, 401)
        Me.lblRetestAttemptViolation.Name = "lblRetestAttemptViolation"
        Me.lblRetestAttemptViolation.Size = New System.Drawing.Size(130, 32)
        Me.lblRetestAttemptViolation.TabIndex = 228
        Me.lblRetestAttemptViolation.Text = "RETEST ATTEMPT VIOLATION"
        '
        'sec7
        '
        Me.sec7.AutoSize = True
        Me.sec7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sec7.Location = New System.Drawing.Point(609, 359)
        Me.sec7.Name = "sec7"
        Me.sec7.Size = New System.Drawing.Size(27, 13)
        Me.sec7.TabIndex = 227
        Me.sec7.Text = "sec"
        '
        'lblViolationRecordTimeRetestDesc
        '
        Me.lblViolationRecordTimeRetestDesc.Location = New System.Drawing.Point(219, 356)
        Me.lblViolationRecordTimeRetestDesc.Name = "lblViolationRecordTimeRetestDesc"
        Me.lblViolationRecordTimeRetestDesc.Size = New System.Drawing.Size(317, 32)
        Me.lblViolationRecordTimeRetestDesc.TabIndex = 225
        Me.lblViolationRecordTimeRetestDesc.Text = "The Time after a running retest is first requested and not passed when a running r" & _
            "etest refused violation is recorded"
        '
        'lblViolationRecordTimeRetest
        '
        Me.lblViolationRecordTimeRetest.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblViolationRecordTimeRetest.Location = New System.Drawing.Point(29, 354)
        Me.lblViolationRecordTimeRetest.Name = "lblViolationRecordTimeRetest"
        Me.lblViolationRecordTimeRetest.Size = New System.Drawing.Size(130, 32)
        Me.lblViolationRecordTimeRetest.TabIndex = 224
        Me.lblViolationRecordTimeRetest.Text = "VIOLATION RECORD TIME"
        '
        'sec6
        '
        Me.sec6.AutoSize = True
        Me.sec6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sec6.Location = New System.Drawing.Point(609, 319)
        Me.sec6.Name = "sec6"
        Me.sec6.Size = New System.Drawing.Size(27, 13)
        Me.sec6.TabIndex = 223
        Me.sec6.Text = "sec"
        '
        'lblHornBlowTimeRetestDesc
        '
        Me.lblHornBlowTimeRetestDesc.Location = New System.Drawing.Point(219, 316)
        Me.lblHornBlowTimeRetestDesc.Name = "lblHornBlowTimeRetestDesc"
        Me.lblHornBlowTimeRetestDesc.Size = New System.Drawing.Size(317, 32)
        Me.lblHornBlowTimeRetestDesc.TabIndex = 221
        Me.lblHornBlowTimeRetestDesc.Text = "The Time after a running retest is first requested and not passed when the horn s" & _
            "tarts to blow"
        '
        'lblHornBlowTimeRetest
        '
        Me.lblHornBlowTimeRetest.AutoSize = True
        Me.lblHornBlowTimeRetest.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHornBlowTimeRetest.Location = New System.Drawing.Point(29, 316)
        Me.lblHornBlowTimeRetest.Name = "lblHornBlowTimeRetest"
        Me.lblHornBlowTimeRetest.Size = New System.Drawing.Size(113, 15)
        Me.lblHornBlowTimeRetest.TabIndex = 220
        Me.lblHornBlowTimeRetest.Text = "HORN BLOW TIME"
        '
        'lblRepeatedRetest
        '
        Me.lblRepeatedRetest.AutoSize = True
        Me.lblRepeatedRetest.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRepeatedRetest.Location = New System.Drawing.Point(29, 232)
        Me.lblRepeatedRetest.Name = "lblRepeatedRetest"
        Me.lblRepeatedRetest.Size = New System.Drawing.Size(121, 15)
        Me.lblRepeatedRetest.TabIndex = 219
        Me.lblRepeatedRetest.Text = "REPEATED RETEST"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(609, 179)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(16, 13)
        Me.Label19.TabIndex = 218
        Me.Label19.Text = "to"
        '
        'lblmin6
        '
        Me.lblmin6.AutoSize = True
        Me.lblmin6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblmin6.Location = New System.Drawing.Point(672, 183)
        Me.lblmin6.Name = "lblmin6"
        Me.lblmin6.Size = New System.Drawing.Size(26, 13)
        Me.lblmin6.TabIndex = 216
        Me.lblmin6.Text = "min"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(609, 140)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(16, 13)
        Me.Label17.TabIndex = 214
        Me.Label17.Text = "to"
        '
        'lblmin5
        '
        Me.lblmin5.AutoSize = True
        Me.lblmin5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblmin5.Location = New System.Drawing.Point(672, 144)
        Me.lblmin5.Name = "lblmin5"
        Me.lblmin5.Size = New System.Drawing.Size(26, 13)
        Me.lblmin5.TabIndex = 212
        Me.lblmin5.Text = "min"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(609, 98)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(16, 13)
        Me.Label16.TabIndex = 210
        Me.Label16.Text = "to"
        '
        'lblmin
        '
        Me.lblmin.AutoSize = True
        Me.lblmin.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblmin.Location = New System.Drawing.Point(672, 102)
        Me.lblmin.Name = "lblmin"
        Me.lblmin.Size = New System.Drawing.Size(26, 13)
        Me.lblmin.TabIndex = 208
        Me.lblmin.Text = "min"
        '
        'lblSetting4
        '
        Me.lblSetting4.AutoSize = True
        Me.lblSetting4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSetting4.Location = New System.Drawing.Point(29, 55)
        Me.lblSetting4.Name = "lblSetting4"
        Me.lblSetting4.Size = New System.Drawing.Size(56, 16)
        Me.lblSetting4.TabIndex = 192
        Me.lblSetting4.Text = "Setting"
        '
        'lblDescription4
        '
        Me.lblDescription4.AutoSize = True
        Me.lblDescription4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescription4.Location = New System.Drawing.Point(251, 55)
        Me.lblDescription4.Name = "lblDescription4"
        Me.lblDescription4.Size = New System.Drawing.Size(87, 16)
        Me.lblDescription4.TabIndex = 193
        Me.lblDescription4.Text = "Description"
        '
        'lblValue4
        '
        Me.lblValue4.AutoSize = True
        Me.lblValue4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblValue4.Location = New System.Drawing.Point(565, 55)
        Me.lblValue4.Name = "lblValue4"
        Me.lblValue4.Size = New System.Drawing.Size(66, 16)
        Me.lblValue4.TabIndex = 194
        Me.lblValue4.Text = "Value(s)"
        '
        'lbl1stRetest
        '
        Me.lbl1stRetest.AutoSize = True
        Me.lbl1stRetest.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl1stRetest.Location = New System.Drawing.Point(29, 95)
        Me.lbl1stRetest.Name = "lbl1stRetest"
        Me.lbl1stRetest.Size = New System.Drawing.Size(73, 15)
        Me.lbl1stRetest.TabIndex = 195
        Me.lbl1stRetest.Text = "1st RETEST"
        '
        'lbl1stRetestDesc
        '
        Me.lbl1stRetestDesc.Location = New System.Drawing.Point(219, 88)
        Me.lbl1stRetestDesc.Name = "lbl1stRetestDesc"
        Me.lbl1stRetestDesc.Size = New System.Drawing.Size(298, 32)
        Me.lbl1stRetestDesc.TabIndex = 196
        Me.lbl1stRetestDesc.Text = "The random time limits between which the first retest will occur after the engine " & _
            "has started"
        '
        'lbl2ndRetest
        '
        Me.lbl2ndRetest.AutoSize = True
        Me.lbl2ndRetest.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl2ndRetest.Location = New System.Drawing.Point(29, 137)
        Me.lbl2ndRetest.Name = "lbl2ndRetest"
        Me.lbl2ndRetest.Size = New System.Drawing.Size(78, 15)
        Me.lbl2ndRetest.TabIndex = 197
        Me.lbl2ndRetest.Text = "2nd RETEST"
        '
        'lbl2ndRetestDesc
        '
        Me.lbl2ndRetestDesc.Location = New System.Drawing.Point(219, 125)
        Me.lbl2ndRetestDesc.Name = "lbl2ndRetestDesc"
        Me.lbl2ndRetestDesc.Size = New System.Drawing.Size(302, 32)
        Me.lbl2ndRetestDesc.TabIndex = 198
        Me.lbl2ndRetestDesc.Text = "The random time limits between which the second retest will occur after the engine" & _
            " has started"
        '
        'lblSubsequentRetest
        '
        Me.lblSubsequentRetest.AutoSize = True
        Me.lblSubsequentRetest.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSubsequentRetest.Location = New System.Drawing.Point(29, 181)
        Me.lblSubsequentRetest.Name = "lblSubsequentRetest"
        Me.lblSubsequentRetest.Size = New System.Drawing.Size(140, 15)
        Me.lblSubsequentRetest.TabIndex = 199
        Me.lblSubsequentRetest.Text = "SUBSEQUENT RETEST"
        '
        'lblSubsequentRetestDesc
        '
        Me.lblSubsequentRetestDesc.Location = New System.Drawing.Point(219, 169)
        Me.lblSubsequentRetestDesc.Name = "lblSubsequentRetestDesc"
        Me.lblSubsequentRetestDesc.Size = New System.Drawing.Size(302, 32)
        Me.lblSubsequentRetestDesc.TabIndex = 200
        Me.lblSubsequentRetestDesc.Text = "The random time limits between which the subsequent retests will occur after the " & _
            "engine has started"
        '
        'chkRepeatedRetest
        '
        Me.chkRepeatedRetest.AutoSize = True
        Me.chkRepeatedRetest.Checked = True
        Me.chkRepeatedRetest.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkRepeatedRetest.Location = New System.Drawing.Point(576, 223)
        Me.chkRepeatedRetest.Name = "chkRepeatedRetest"
        Me.chkRepeatedRetest.Size = New System.Drawing.Size(15, 14)
        Me.chkRepeatedRetest.TabIndex = 201
        Me.chkRepeatedRetest.UseVisualStyleBackColor = True
        '
        'lblRepeatedRetestDesc
        '
        Me.lblRepeatedRetestDesc.Location = New System.Drawing.Point(219, 221)
        Me.lblRepeatedRetestDesc.Name = "lblRepeatedRetestDesc"
        Me.lblRepeatedRetestDesc.Size = New System.Drawing.Size(317, 46)
        Me.lblRepeatedRetestDesc.TabIndex = 202
        Me.lblRepeatedRetestDesc.Text = "Allows for more then one running retest violation per running retest experience. " & _
            "Controls which Running Retest Violation Counters are active."
        '
        'lblLouderToneTimeRetest
        '
        Me.lblLouderToneTimeRetest.AutoSize = True
        Me.lblLouderToneTimeRetest.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLouderToneTimeRetest.Location = New System.Drawing.Point(29, 270)
        Me.lblLouderToneTimeRetest.Name = "lblLouderToneTimeRetest"
        Me.lblLouderToneTimeRetest.Size = New System.Drawing.Size(126, 15)
        Me.lblLouderToneTimeRetest.TabIndex = 203
        Me.lblLouderToneTimeRetest.Text = "LOUDER TONE TIME"
        '
        'lblLouderToneTimeRetestDesc
        '
        Me.lblLouderToneTimeRetestDesc.Location = New System.Drawing.Point(219, 270)
        Me.lblLouderToneTimeRetestDesc.Name = "lblLouderToneTimeRetestDesc"
        Me.lblLouderToneTimeRetestDesc.Size = New System.Drawing.Size(317, 32)
        Me.lblLouderToneTimeRetestDesc.TabIndex = 204
        Me.lblLouderToneTimeRetestDesc.Text = "The Time after a running retest is first requested and not passed when the louder" & _
            " tone starts"
        '
        'sec5
        '
        Me.sec5.AutoSize = True
        Me.sec5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sec5.Location = New System.Drawing.Point(609, 273)
        Me.sec5.Name = "sec5"
        Me.sec5.Size = New System.Drawing.Size(27, 13)
        Me.sec5.TabIndex = 206
        Me.sec5.Text = "sec"
        '
        'tabPageStartup
        '
        Me.tabPageStartup.Controls.Add(Me.txtStartViolationRecordTimeRetest)
        Me.tabPageStartup.Controls.Add(Me.txtStartHornBlowTimeRetest)
        Me.tabPageStartup.Controls.Add(Me.txtStartLouderToneTimeRetest)
        Me.tabPageStartup.Controls.Add(Me.lblViolationRecordTimeStartupDesc)
        Me.tabPageStartup.Controls.Add(Me.lblViolationRecordTimeStartup)
        Me.tabPageStartup.Controls.Add(Me.lblHornBlowTimeStartupDesc)
        Me.tabPageStartup.Controls.Add(Me.lblHornBlowTimeStartup)
        Me.tabPageStartup.Controls.Add(Me.lblLouderToneTimeStartupDesc)
        Me.tabPageStartup.Controls.Add(Me.lblLouderToneTimeStartup)
        Me.tabPageStartup.Controls.Add(Me.lblValues3)
        Me.tabPageStartup.Controls.Add(Me.lblDescription3)
        Me.tabPageStartup.Controls.Add(Me.lblSetting3)
        Me.tabPageStartup.Controls.Add(Me.lblStartup)
        Me.tabPageStartup.Location = New System.Drawing.Point(4, 22)
        Me.tabPageStartup.Name = "tabPageStartup"
        Me.tabPageStartup.Padding = New System.Windows.Forms.Padding(3)
        Me.tabPageStartup.Size = New System.Drawing.Size(879, 445)
        Me.tabPageStartup.TabIndex = 2
        Me.tabPageStartup.Text = "Startup"
        Me.tabPageStartup.UseVisualStyleBackColor = True
        '
        'txtStartViolationRecordTimeRetest
        '
        Me.txtStartViolationRecordTimeRetest.Location = New System.Drawing.Point(566, 161)
        Me.txtStartViolationRecordTimeRetest.Name = "txtStartViolationRecordTimeRetest"
        Me.txtStartViolationRecordTimeRetest.Size = New System.Drawing.Size(35, 20)
        Me.txtStartViolationRecordTimeRetest.TabIndex = 144
        '
        'txtStartHornBlowTimeRetest
        '
        Me.txtStartHornBlowTimeRetest.Location = New System.Drawing.Point(566, 124)
        Me.txtStartHornBlowTimeRetest.Name = "txtStartHornBlowTimeRetest"
        Me.txtStartHornBlowTimeRetest.Size = New System.Drawing.Size(35, 20)
        Me.txtStartHornBlowTimeRetest.TabIndex = 141
        '
        'txtStartLouderToneTimeRetest
        '
        Me.txtStartLouderToneTimeRetest.Location = New System.Drawing.Point(566, 83)
        Me.txtStartLouderToneTimeRetest.Name = "txtStartLouderToneTimeRetest"
        Me.txtStartLouderToneTimeRetest.Size = New System.Drawing.Size(35, 20)
        Me.txtStartLouderToneTimeRetest.TabIndex = 138
        '
        'lblViolationRecordTimeStartupDesc
        '
        Me.lblViolationRecordTimeStartupDesc.Location = New System.Drawing.Point(205, 163)
        Me.lblViolationRecordTimeStartupDesc.Name = "lblViolationRecordTimeStartupDesc"
        Me.lblViolationRecordTimeStartupDesc.Size = New System.Drawing.Size(320, 32)
        Me.lblViolationRecordTimeStartupDesc.TabIndex = 143
        Me.lblViolationRecordTimeStartupDesc.Text = "The time after an unauthorized startup test is first requested and not passed when" & _
            " a violation will be recorded."
        '
        'lblViolationRecordTimeStartup
        '
        Me.lblViolationRecordTimeStartup.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblViolationRecordTimeStartup.Location = New System.Drawing.Point(18, 161)
        Me.lblViolationRecordTimeStartup.Name = "lblViolationRecordTimeStartup"
        Me.lblViolationRecordTimeStartup.Size = New System.Drawing.Size(130, 32)
        Me.lblViolationRecordTimeStartup.TabIndex = 142
        Me.lblViolationRecordTimeStartup.Text = "VIOLATION RECORD TIME"
        '
        'lblHornBlowTimeStartupDesc
        '
        Me.lblHornBlowTimeStartupDesc.Location = New System.Drawing.Point(205, 124)
        Me.lblHornBlowTimeStartupDesc.Name = "lblHornBlowTimeStartupDesc"
        Me.lblHornBlowTimeStartupDesc.Size = New System.Drawing.Size(333, 32)
        Me.lblHornBlowTimeStartupDesc.TabIndex = 140
        Me.lblHornBlowTimeStartupDesc.Text = "The time after an unauthorized startup test is first requested and not passed whe" & _
            "n the horn starts to blow."
        '
        'lblHornBlowTimeStartup
        '
        Me.lblHornBlowTimeStartup.AutoSize = True
        Me.lblHornBlowTimeStartup.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHornBlowTimeStartup.Location = New System.Drawing.Point(18, 122)
        Me.lblHornBlowTimeStartup.Name = "lblHornBlowTimeStartup"
        Me.lblHornBlowTimeStartup.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.lblHornBlowTimeStartup.Size = New System.Drawing.Size(113, 15)
        Me.lblHornBlowTimeStartup.TabIndex = 139
        Me.lblHornBlowTimeStartup.Text = "HORN BLOW TIME"
        '
        'lblLouderToneTimeStartupDesc
        '
        Me.lblLouderToneTimeStartupDesc.Location = New System.Drawing.Point(205, 83)
        Me.lblLouderToneTimeStartupDesc.Name = "lblLouderToneTimeStartupDesc"
        Me.lblLouderToneTimeStartupDesc.Size = New System.Drawing.Size(333, 32)
        Me.lblLouderToneTimeStartupDesc.TabIndex = 137
        Me.lblLouderToneTimeStartupDesc.Text = "The time after an unauthorized startup test is first requested and not passed whe" & _
            "n the louder tone starts."
        '
        'lblLouderToneTimeStartup
        '
        Me.lblLouderToneTimeStartup.AutoSize = True
        Me.lblLouderToneTimeStartup.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLouderToneTimeStartup.Location = New System.Drawing.Point(18, 83)
        Me.lblLouderToneTimeStartup.Name = "lblLouderToneTimeStartup"
        Me.lblLouderToneTimeStartup.Size = New System.Drawing.Size(126, 15)
        Me.lblLouderToneTimeStartup.TabIndex = 136
        Me.lblLouderToneTimeStartup.Text = "LOUDER TONE TIME"
        '
        'lblValues3
        '
        Me.lblValues3.AutoSize = True
        Me.lblValues3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblValues3.Location = New System.Drawing.Point(554, 49)
        Me.lblValues3.Name = "lblValues3"
        Me.lblValues3.Size = New System.Drawing.Size(66, 16)
        Me.lblValues3.TabIndex = 135
        Me.lblValues3.Text = "Value(s)"
        '
        'lblDescription3
        '
        Me.lblDescription3.AutoSize = True
        Me.lblDescription3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescription3.Location = New System.Drawing.Point(240, 49)
        Me.lblDescription3.Name = "lblDescription3"
        Me.lblDescription3.Size = New System.Drawing.Size(87, 16)
        Me.lblDescription3.TabIndex = 134
        Me.lblDescription3.Text = "Description"
        '
        'lblSetting3
        '
        Me.lblSetting3.AutoSize = True
        Me.lblSetting3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSetting3.Location = New System.Drawing.Point(18, 49)
        Me.lblSetting3.Name = "lblSetting3"
        Me.lblSetting3.Size = New System.Drawing.Size(56, 16)
        Me.lblSetting3.TabIndex = 133
        Me.lblSetting3.Text = "Setting"
        '
        'lblStartup
        '
        Me.lblStartup.AutoSize = True
        Me.lblStartup.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStartup.Location = New System.Drawing.Point(17, 16)
        Me.lblStartup.Name = "lblStartup"
        Me.lblStartup.Size = New System.Drawing.Size(185, 24)
        Me.lblStartup.TabIndex = 132
        Me.lblStartup.Text = "Unauthorized Startup"
        '
        'tabPageBracLevel
        '
        Me.tabPageBracLevel.Controls.Add(Me.lblBrACNote)
        Me.tabPageBracLevel.Controls.Add(Me.txtHighBracLevel)
        Me.tabPageBracLevel.Controls.Add(Me.txtRetestFailLevel)
        Me.tabPageBracLevel.Controls.Add(Me.txtFailLevel)
        Me.tabPageBracLevel.Controls.Add(Me.txtWarnLevel)
        Me.tabPageBracLevel.Controls.Add(Me.lblHighBracLevelDesc)
        Me.tabPageBracLevel.Controls.Add(Me.lblHighBracLevel)
        Me.tabPageBracLevel.Controls.Add(Me.lblRetestFailLevelDesc)
        Me.tabPageBracLevel.Controls.Add(Me.lblRetestFailLevel)
        Me.tabPageBracLevel.Controls.Add(Me.lblFailLevelDesc)
        Me.tabPageBracLevel.Controls.Add(Me.lblFailLevel)
        Me.tabPageBracLevel.Controls.Add(Me.lblWarnLevelDesc)
        Me.tabPageBracLevel.Controls.Add(Me.lblWarnLevel)
        Me.tabPageBracLevel.Controls.Add(Me.lblValues2)
        Me.tabPageBracLevel.Controls.Add(Me.lblDescription2)
        Me.tabPageBracLevel.Controls.Add(Me.lblBrACLevels)
        Me.tabPageBracLevel.Controls.Add(Me.lblSetting2)
        Me.tabPageBracLevel.Location = New System.Drawing.Point(4, 22)
        Me.tabPageBracLevel.Name = "tabPageBracLevel"
        Me.tabPageBracLevel.Padding = New System.Windows.Forms.Padding(3)
        Me.tabPageBracLevel.Size = New System.Drawing.Size(879, 445)
        Me.tabPageBracLevel.TabIndex = 1
        Me.tabPageBracLevel.Text = "Brac Levels"
        Me.tabPageBracLevel.UseVisualStyleBackColor = True
        '
        'lblBrACNote
        '
        Me.lblBrACNote.AutoSize = True
        Me.lblBrACNote.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBrACNote.Location = New System.Drawing.Point(20, 42)
        Me.lblBrACNote.Name = "lblBrACNote"
        Me.lblBrACNote.Size = New System.Drawing.Size(282, 15)
        Me.lblBrACNote.TabIndex = 115
        Me.lblBrACNote.Text = "NOTE: 'g/210L BrAC - Enter '50' for 0.050% g/210L"
        '
        'txtHighBracLevel
        '
        Me.txtHighBracLevel.Location = New System.Drawing.Point(568, 218)
        Me.txtHighBracLevel.Name = "txtHighBracLevel"
        Me.txtHighBracLevel.Size = New System.Drawing.Size(35, 20)
        Me.txtHighBracLevel.TabIndex = 114
        Me.txtHighBracLevel.Text = "90"
        '
        'txtRetestFailLevel
        '
        Me.txtRetestFailLevel.Location = New System.Drawing.Point(568, 180)
        Me.txtRetestFailLevel.Name = "txtRetestFailLevel"
        Me.txtRetestFailLevel.Size = New System.Drawing.Size(35, 20)
        Me.txtRetestFailLevel.TabIndex = 111
        Me.txtRetestFailLevel.Text = "30"
        '
        'txtFailLevel
        '
        Me.txtFailLevel.Location = New System.Drawing.Point(568, 148)
        Me.txtFailLevel.Name = "txtFailLevel"
        Me.txtFailLevel.Size = New System.Drawing.Size(35, 20)
        Me.txtFailLevel.TabIndex = 108
        Me.txtFailLevel.Text = "20"
        '
        'txtWarnLevel
        '
        Me.txtWarnLevel.Location = New System.Drawing.Point(568, 111)
        Me.txtWarnLevel.Name = "txtWarnLevel"
        Me.txtWarnLevel.Size = New System.Drawing.Size(35, 20)
        Me.txtWarnLevel.TabIndex = 105
        Me.txtWarnLevel.Text = "19"
        '
        'lblHighBracLevelDesc
        '
        Me.lblHighBracLevelDesc.Location = New System.Drawing.Point(207, 215)
        Me.lblHighBracLevelDesc.Name = "lblHighBracLevelDesc"
        Me.lblHighBracLevelDesc.Size = New System.Drawing.Size(333, 32)
        Me.lblHighBracLevelDesc.TabIndex = 113
        Me.lblHighBracLevelDesc.Text = "The BrAC level that will cause a violation to be recorded (if the High BrAC Viola" & _
            "tion on ON) the FAIL light to flash"
        '
        'lblHighBracLevel
        '
        Me.lblHighBracLevel.AutoSize = True
        Me.lblHighBracLevel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHighBracLevel.Location = New System.Drawing.Point(20, 223)
        Me.lblHighBracLevel.Name = "lblHighBracLevel"
        Me.lblHighBracLevel.Size = New System.Drawing.Size(107, 15)
        Me.lblHighBracLevel.TabIndex = 112
        Me.lblHighBracLevel.Text = "HIGH BrAC LEVEL"
        '
        'lblRetestFailLevelDesc
        '
        Me.lblRetestFailLevelDesc.Location = New System.Drawing.Point(207, 183)
        Me.lblRetestFailLevelDesc.Name = "lblRetestFailLevelDesc"
        Me.lblRetestFailLevelDesc.Size = New System.Drawing.Size(333, 32)
        Me.lblRetestFailLevelDesc.TabIndex = 110
        Me.lblRetestFailLevelDesc.Text = "The BrAC level that will cause a FAIL during a running retest"
        '
        'lblRetestFailLevel
        '
        Me.lblRetestFailLevel.AutoSize = True
        Me.lblRetestFailLevel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRetestFailLevel.Location = New System.Drawing.Point(20, 185)
        Me.lblRetestFailLevel.Name = "lblRetestFailLevel"
        Me.lblRetestFailLevel.Size = New System.Drawing.Size(121, 15)
        Me.lblRetestFailLevel.TabIndex = 109
        Me.lblRetestFailLevel.Text = "RETEST FAIL LEVEL"
        '
        'lblFailLevelDesc
        '
        Me.lblFailLevelDesc.Location = New System.Drawing.Point(207, 151)
        Me.lblFailLevelDesc.Name = "lblFailLevelDesc"
        Me.lblFailLevelDesc.Size = New System.Drawing.Size(333, 32)
        Me.lblFailLevelDesc.TabIndex = 107
        Me.lblFailLevelDesc.Text = "The BrAC level that will cause a FAIL and prevent an engine start"
        '
        'lblFailLevel
        '
        Me.lblFailLevel.AutoSize = True
        Me.lblFailLevel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFailLevel.Location = New System.Drawing.Point(20, 149)
        Me.lblFailLevel.Name = "lblFailLevel"
        Me.lblFailLevel.Size = New System.Drawing.Size(71, 15)
        Me.lblFailLevel.TabIndex = 106
        Me.lblFailLevel.Text = "FAIL LEVEL"
        '
        'lblWarnLevelDesc
        '
        Me.lblWarnLevelDesc.Location = New System.Drawing.Point(207, 114)
        Me.lblWarnLevelDesc.Name = "lblWarnLevelDesc"
        Me.lblWarnLevelDesc.Size = New System.Drawing.Size(333, 32)
        Me.lblWarnLevelDesc.TabIndex = 104
        Me.lblWarnLevelDesc.Text = "The BrAC level that will cause a WARN but still allow an engine start"
        '
        'lblWarnLevel
        '
        Me.lblWarnLevel.AutoSize = True
        Me.lblWarnLevel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWarnLevel.Location = New System.Drawing.Point(20, 112)
        Me.lblWarnLevel.Name = "lblWarnLevel"
        Me.lblWarnLevel.Size = New System.Drawing.Size(83, 15)
        Me.lblWarnLevel.TabIndex = 103
        Me.lblWarnLevel.Text = "WARN LEVEL"
        '
        'lblValues2
        '
        Me.lblValues2.AutoSize = True
        Me.lblValues2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblValues2.Location = New System.Drawing.Point(556, 73)
        Me.lblValues2.Name = "lblValues2"
        Me.lblValues2.Size = New System.Drawing.Size(66, 16)
        Me.lblValues2.TabIndex = 102
        Me.lblValues2.Text = "Value(s)"
        '
        'lblDescription2
        '
        Me.lblDescription2.AutoSize = True
        Me.lblDescription2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescription2.Location = New System.Drawing.Point(242, 73)
        Me.lblDescription2.Name = "lblDescription2"
        Me.lblDescription2.Size = New System.Drawing.Size(87, 16)
        Me.lblDescription2.TabIndex = 101
        Me.lblDescription2.Text = "Description"
        '
        'lblBrACLevels
        '
        Me.lblBrACLevels.AutoSize = True
        Me.lblBrACLevels.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBrACLevels.Location = New System.Drawing.Point(19, 18)
        Me.lblBrACLevels.Name = "lblBrACLevels"
        Me.lblBrACLevels.Size = New System.Drawing.Size(245, 24)
        Me.lblBrACLevels.TabIndex = 99
        Me.lblBrACLevels.Text = "BrAC Levels (g/210L Breath)"
        '
        'lblSetting2
        '
        Me.lblSetting2.AutoSize = True
        Me.lblSetting2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSetting2.Location = New System.Drawing.Point(20, 73)
        Me.lblSetting2.Name = "lblSetting2"
        Me.lblSetting2.Size = New System.Drawing.Size(56, 16)
        Me.lblSetting2.TabIndex = 100
        Me.lblSetting2.Text = "Setting"
        '
        'tabPageIndividual
        '
        Me.tabPageIndividual.AutoScroll = True
        Me.tabPageIndividual.Controls.Add(Me.Label139)
        Me.tabPageIndividual.Controls.Add(Me.lblBreathVolumeDesc)
        Me.tabPageIndividual.Controls.Add(Me.lblBreathVolume)
        Me.tabPageIndividual.Controls.Add(Me.txtBreathVolume)
        Me.tabPageIndividual.Controls.Add(Me.lblVTCRunningRetest)
        Me.tabPageIndividual.Controls.Add(Me.lblVTCStartUpRetest)
        Me.tabPageIndividual.Controls.Add(Me.chkVtcRetestEnable)
        Me.tabPageIndividual.Controls.Add(Me.chkVtcStartEnable)
        Me.tabPageIndividual.Controls.Add(Me.lblSec5)
        Me.tabPageIndividual.Controls.Add(Me.lblStartWaitTimeDesc)
        Me.tabPageIndividual.Controls.Add(Me.lblStartWaitTime)
        Me.tabPageIndividual.Controls.Add(Me.txtStartWaitTime)
        Me.tabPageIndividual.Controls.Add(Me.lblSec4)
        Me.tabPageIndividual.Controls.Add(Me.lblBlowWaitTimeDesc)
        Me.tabPageIndividual.Controls.Add(Me.lblBlowWaitTime)
        Me.tabPageIndividual.Controls.Add(Me.lblSec3)
        Me.tabPageIndividual.Controls.Add(Me.lblVTCRunningRetestDesc)
        Me.tabPageIndividual.Controls.Add(Me.lblSec2)
        Me.tabPageIndividual.Controls.Add(Me.lblVTCStartUpRetestDesc)
        Me.tabPageIndividual.Controls.Add(Me.lblSec1)
        Me.tabPageIndividual.Controls.Add(Me.lblStallProtectionTimeDesc)
        Me.tabPageIndividual.Controls.Add(Me.lblDescLockoutViolation)
        Me.tabPageIndividual.Controls.Add(Me.lblDescHighBrACViolation)
        Me.tabPageIndividual.Controls.Add(Me.lblStallProtectionTime)
        Me.tabPageIndividual.Controls.Add(Me.lblLockoutViolation)
        Me.tabPageIndividual.Controls.Add(Me.lblHighBrACViolation)
        Me.tabPageIndividual.Controls.Add(Me.lblValues)
        Me.tabPageIndividual.Controls.Add(Me.lblDescription)
        Me.tabPageIndividual.Controls.Add(Me.lblSettings)
        Me.tabPageIndividual.Controls.Add(Me.lblIndividual)
        Me.tabPageIndividual.Controls.Add(Me.chkHighBracVio)
        Me.tabPageIndividual.Controls.Add(Me.chkLockoutViolation)
        Me.tabPageIndividual.Controls.Add(Me.txtStallProtect)
        Me.tabPageIndividual.Controls.Add(Me.txtValidTest)
        Me.tabPageIndividual.Controls.Add(Me.txtValidRetest)
        Me.tabPageIndividual.Controls.Add(Me.txtBlowWaitTime)
        Me.tabPageIndividual.Location = New System.Drawing.Point(4, 22)
        Me.tabPageIndividual.Name = "tabPageIndividual"
        Me.tabPageIndividual.Padding = New System.Windows.Forms.Padding(3)
        Me.tabPageIndividual.Size = New System.Drawing.Size(879, 445)
        Me.tabPageIndividual.TabIndex = 0
        Me.tabPageIndividual.Text = "Individual"
        Me.tabPageIndividual.UseVisualStyleBackColor = True
        '
        'Label139
        '
        Me.Label139.AutoSize = True
        Me.Label139.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label139.Location = New System.Drawing.Point(609, 390)
        Me.Label139.Name = "Label139"
        Me.Label139.Size = New System.Drawing.Size(14, 13)
        Me.Label139.TabIndex = 229
        Me.Label139.Text = "L"
        '
        'lblBreathVolumeDesc
        '
        Me.lblBreathVolumeDesc.Location = New System.Drawing.Point(199, 383)
        Me.lblBreathVolumeDesc.Name = "lblBreathVolumeDesc"
        Me.lblBreathVolumeDesc.Size = New System.Drawing.Size(319, 34)
        Me.lblBreathVolumeDesc.TabIndex = 228
        Me.lblBreathVolumeDesc.Text = "Liters of air client is required to blow in order for the unit to accept the alco" & _
            "hol test. Must be 1.0 to 1.5 Liters."
        '
        'lblBreathVolume
        '
        Me.lblBreathVolume.AutoSize = True
        Me.lblBreathVolume.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBreathVolume.Location = New System.Drawing.Point(29, 392)
        Me.lblBreathVolume.Name = "lblBreathVolume"
        Me.lblBreathVolume.Size = New System.Drawing.Size(109, 15)
        Me.lblBreathVolume.TabIndex = 227
        Me.lblBreathVolume.Text = "BREATH VOLUME"
        '
        'txtBreathVolume
        '
        Me.txtBreathVolume.Location = New System.Drawing.Point(568, 387)
        Me.txtBreathVolume.Name = "txtBreathVolume"
        Me.txtBreathVolume.Size = New System.Drawing.Size(35, 20)
        Me.txtBreathVolume.TabIndex = 226
        '
        'lblVTCRunningRetest
        '
        Me.lblVTCRunningRetest.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVTCRunningRetest.Location = New System.Drawing.Point(29, 240)
        Me.lblVTCRunningRetest.Name = "lblVTCRunningRetest"
        Me.lblVTCRunningRetest.Size = New System.Drawing.Size(106, 36)
        Me.lblVTCRunningRetest.TabIndex = 224
        Me.lblVTCRunningRetest.Text = "VTC RUNNING RETEST"
        '
        'lblVTCStartUpRetest
        '
        Me.lblVTCStartUpRetest.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVTCStartUpRetest.Location = New System.Drawing.Point(29, 197)
        Me.lblVTCStartUpRetest.Name = "lblVTCStartUpRetest"
        Me.lblVTCStartUpRetest.Size = New System.Drawing.Size(106, 36)
        Me.lblVTCStartUpRetest.TabIndex = 223
        Me.lblVTCStartUpRetest.Text = "VTC STARTUP RETEST"
        '
        'chkVtcRetestEnable
        '
        Me.chkVtcRetestEnable.AutoSize = True
        Me.chkVtcRetestEnable.Location = New System.Drawing.Point(568, 245)
        Me.chkVtcRetestEnable.Name = "chkVtcRetestEnable"
        Me.chkVtcRetestEnable.Size = New System.Drawing.Size(15, 14)
        Me.chkVtcRetestEnable.TabIndex = 222
        Me.chkVtcRetestEnable.UseVisualStyleBackColor = True
        '
        'chkVtcStartEnable
        '
        Me.chkVtcStartEnable.AutoSize = True
        Me.chkVtcStartEnable.Location = New System.Drawing.Point(568, 199)
        Me.chkVtcStartEnable.Name = "chkVtcStartEnable"
        Me.chkVtcStartEnable.Size = New System.Drawing.Size(15, 14)
        Me.chkVtcStartEnable.TabIndex = 221
        Me.chkVtcStartEnable.UseVisualStyleBackColor = True
        '
        'lblSec5
        '
        Me.lblSec5.AutoSize = True
        Me.lblSec5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSec5.Location = New System.Drawing.Point(609, 341)
        Me.lblSec5.Name = "lblSec5"
        Me.lblSec5.Size = New System.Drawing.Size(27, 13)
        Me.lblSec5.TabIndex = 220
        Me.lblSec5.Text = "sec"
        '
        'lblStartWaitTimeDesc
        '
        Me.lblStartWaitTimeDesc.Location = New System.Drawing.Point(199, 334)
        Me.lblStartWaitTimeDesc.Name = "lblStartWaitTimeDesc"
        Me.lblStartWaitTimeDesc.Size = New System.Drawing.Size(319, 34)
        Me.lblStartWaitTimeDesc.TabIndex = 219
        Me.lblStartWaitTimeDesc.Text = "After passing a test, this timer controls the amount of time the user has to star" & _
            "t the vehicle before the device powers down."
        '
        'lblStartWaitTime
        '
        Me.lblStartWaitTime.AutoSize = True
        Me.lblStartWaitTime.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStartWaitTime.Location = New System.Drawing.Point(29, 343)
        Me.lblStartWaitTime.Name = "lblStartWaitTime"
        Me.lblStartWaitTime.Size = New System.Drawing.Size(108, 15)
        Me.lblStartWaitTime.TabIndex = 218
        Me.lblStartWaitTime.Text = "START WAIT TIME"
        '
        'txtStartWaitTime
        '
        Me.txtStartWaitTime.Location = New System.Drawing.Point(568, 338)
        Me.txtStartWaitTime.Name = "txtStartWaitTime"
        Me.txtStartWaitTime.Size = New System.Drawing.Size(35, 20)
        Me.txtStartWaitTime.TabIndex = 217
        '
        'lblSec4
        '
        Me.lblSec4.AutoSize = True
        Me.lblSec4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSec4.Location = New System.Drawing.Point(609, 293)
        Me.lblSec4.Name = "lblSec4"
        Me.lblSec4.Size = New System.Drawing.Size(27, 13)
        Me.lblSec4.TabIndex = 216
        Me.lblSec4.Text = "sec"
        '
        'lblBlowWaitTimeDesc
        '
        Me.lblBlowWaitTimeDesc.Location = New System.Drawing.Point(199, 286)
        Me.lblBlowWaitTimeDesc.Name = "lblBlowWaitTimeDesc"
        Me.lblBlowWaitTimeDesc.Size = New System.Drawing.Size(319, 34)
        Me.lblBlowWaitTimeDesc.TabIndex = 215
        Me.lblBlowWaitTimeDesc.Text = "Controls the amount of time the user has to start blowing into the device before" & _
            " the device powers back down"
        '
        'lblBlowWaitTime
        '
        Me.lblBlowWaitTime.AutoSize = True
        Me.lblBlowWaitTime.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBlowWaitTime.Location = New System.Drawing.Point(29, 295)
        Me.lblBlowWaitTime.Name = "lblBlowWaitTime"
        Me.lblBlowWaitTime.Size = New System.Drawing.Size(105, 15)
        Me.lblBlowWaitTime.TabIndex = 214
        Me.lblBlowWaitTime.Text = "BLOW WAIT TIME"
        '
        'lblSec3
        '
        Me.lblSec3.AutoSize = True
        Me.lblSec3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSec3.Location = New System.Drawing.Point(653, 247)
        Me.lblSec3.Name = "lblSec3"
        Me.lblSec3.Size = New System.Drawing.Size(27, 13)
        Me.lblSec3.TabIndex = 213
        Me.lblSec3.Text = "sec"
        '
        'lblVTCRunningRetestDesc
        '
        Me.lblVTCRunningRetestDesc.Location = New System.Drawing.Point(199, 239)
        Me.lblVTCRunningRetestDesc.Name = "lblVTCRunningRetestDesc"
        Me.lblVTCRunningRetestDesc.Size = New System.Drawing.Size(306, 34)
        Me.lblVTCRunningRetestDesc.TabIndex = 212
        Me.lblVTCRunningRetestDesc.Text = "The amount of time the user has to pass a test during running retest after havin" & _
            "g failed the previous test."
        '
        'lblSec2
        '
        Me.lblSec2.AutoSize = True
        Me.lblSec2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSec2.Location = New System.Drawing.Point(653, 201)
        Me.lblSec2.Name = "lblSec2"
        Me.lblSec2.Size = New System.Drawing.Size(27, 13)
        Me.lblSec2.TabIndex = 211
        Me.lblSec2.Text = "sec"
        '
        'lblVTCStartUpRetestDesc
        '
        Me.lblVTCStartUpRetestDesc.Location = New System.Drawing.Point(199, 196)
        Me.lblVTCStartUpRetestDesc.Name = "lblVTCStartUpRetestDesc"
        Me.lblVTCStartUpRetestDesc.Size = New System.Drawing.Size(288, 34)
        Me.lblVTCStartUpRetestDesc.TabIndex = 210
        Me.lblVTCStartUpRetestDesc.Text = "The amount of time the user has to pass a test during initial startup, after havi" & _
            "ng failed the previous test."
        '
        'lblSec1
        '
        Me.lblSec1.AutoSize = True
        Me.lblSec1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSec1.Location = New System.Drawing.Point(609, 169)
        Me.lblSec1.Name = "lblSec1"
        Me.lblSec1.Size = New System.Drawing.Size(27, 13)
        Me.lblSec1.TabIndex = 207
        Me.lblSec1.Text = "sec"
        '
        'lblStallProtectionTimeDesc
        '
        Me.lblStallProtectionTimeDesc.Location = New System.Drawing.Point(199, 158)
        Me.lblStallProtectionTimeDesc.Name = "lblStallProtectionTimeDesc"
        Me.lblStallProtectionTimeDesc.Size = New System.Drawing.Size(288, 31)
        Me.lblStallProtectionTimeDesc.TabIndex = 122
        Me.lblStallProtectionTimeDesc.Text = "The time after the engine is turned off when a free restart is allowed"
        '
        'lblDescLockoutViolation
        '
        Me.lblDescLockoutViolation.Location = New System.Drawing.Point(199, 118)
        Me.lblDescLockoutViolation.Name = "lblDescLockoutViolation"
        Me.lblDescLockoutViolation.Size = New System.Drawing.Size(306, 31)
        Me.lblDescLockoutViolation.TabIndex = 121
        Me.lblDescLockoutViolation.Text = "Causes a violation to be recorded if a specified number and/or types of temporary" & _
            " lockouts occur within a monitoring period"
        '
        'lblDescHighBrACViolation
        '
        Me.lblDescHighBrACViolation.Location = New System.Drawing.Point(199, 82)
        Me.lblDescHighBrACViolation.Name = "lblDescHighBrACViolation"
        Me.lblDescHighBrACViolation.Size = New System.Drawing.Size(319, 13)
        Me.lblDescHighBrACViolation.TabIndex = 120
        Me.lblDescHighBrACViolation.Text = "Causes a violation to be recorded in the event of a high BrAC test"
        '
        'lblStallProtectionTime
        '
        Me.lblStallProtectionTime.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStallProtectionTime.Location = New System.Drawing.Point(29, 167)
        Me.lblStallProtectionTime.Name = "lblStallProtectionTime"
        Me.lblStallProtectionTime.Size = New System.Drawing.Size(157, 22)
        Me.lblStallProtectionTime.TabIndex = 119
        Me.lblStallProtectionTime.Text = "STALL PROTECTION TIME"
        '
        'lblLockoutViolation
        '
        Me.lblLockoutViolation.AutoSize = True
        Me.lblLockoutViolation.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLockoutViolation.Location = New System.Drawing.Point(29, 118)
        Me.lblLockoutViolation.Name = "lblLockoutViolation"
        Me.lblLockoutViolation.Size = New System.Drawing.Size(128, 15)
        Me.lblLockoutViolation.TabIndex = 118
        Me.lblLockoutViolation.Text = "LOCKOUT VIOLATION"
        '
        'lblHighBrACViolation
        '
        Me.lblHighBrACViolation.AutoSize = True
        Me.lblHighBrACViolation.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHighBrACViolation.Location = New System.Drawing.Point(29, 80)
        Me.lblHighBrACViolation.Name = "lblHighBrACViolation"
        Me.lblHighBrACViolation.Size = New System.Drawing.Size(131, 15)
        Me.lblHighBrACViolation.TabIndex = 117
        Me.lblHighBrACViolation.Text = "HIGH BrAC VIOLATION"
        '
        'lblValues
        '
        Me.lblValues.AutoSize = True
        Me.lblValues.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblValues.Location = New System.Drawing.Point(565, 50)
        Me.lblValues.Name = "lblValues"
        Me.lblValues.Size = New System.Drawing.Size(66, 16)
        Me.lblValues.TabIndex = 113
        Me.lblValues.Text = "Value(s)"
        '
        'lblDescription
        '
        Me.lblDescription.AutoSize = True
        Me.lblDescription.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescription.Location = New System.Drawing.Point(251, 50)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(87, 16)
        Me.lblDescription.TabIndex = 112
        Me.lblDescription.Text = "Description"
        '
        'lblSettings
        '
        Me.lblSettings.AutoSize = True
        Me.lblSettings.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSettings.Location = New System.Drawing.Point(29, 50)
        Me.lblSettings.Name = "lblSettings"
        Me.lblSettings.Size = New System.Drawing.Size(56, 16)
        Me.lblSettings.TabIndex = 111
        Me.lblSettings.Text = "Setting"
        '
        'lblIndividual
        '
        Me.lblIndividual.AutoSize = True
        Me.lblIndividual.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIndividual.Location = New System.Drawing.Point(28, 17)
        Me.lblIndividual.Name = "lblIndividual"
        Me.lblIndividual.Size = New System.Drawing.Size(98, 24)
        Me.lblIndividual.TabIndex = 110
        Me.lblIndividual.Text = "Individuals"
        '
        'chkHighBracVio
        '
        Me.chkHighBracVio.AutoSize = True
        Me.chkHighBracVio.Location = New System.Drawing.Point(568, 82)
        Me.chkHighBracVio.Name = "chkHighBracVio"
        Me.chkHighBracVio.Size = New System.Drawing.Size(15, 14)
        Me.chkHighBracVio.TabIndex = 6
        Me.chkHighBracVio.UseVisualStyleBackColor = True
        '
        'chkLockoutViolation
        '
        Me.chkLockoutViolation.AutoSize = True
        Me.chkLockoutViolation.Checked = True
        Me.chkLockoutViolation.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkLockoutViolation.Location = New System.Drawing.Point(568, 120)
        Me.chkLockoutViolation.Name = "chkLockoutViolation"
        Me.chkLockoutViolation.Size = New System.Drawing.Size(15, 14)
        Me.chkLockoutViolation.TabIndex = 9
        Me.chkLockoutViolation.UseVisualStyleBackColor = True
        '
        'txtStallProtect
        '
        Me.txtStallProtect.Location = New System.Drawing.Point(568, 166)
        Me.txtStallProtect.Name = "txtStallProtect"
        Me.txtStallProtect.Size = New System.Drawing.Size(35, 20)
        Me.txtStallProtect.TabIndex = 36
        '
        'txtValidTest
        '
        Me.txtValidTest.Location = New System.Drawing.Point(612, 198)
        Me.txtValidTest.Name = "txtValidTest"
        Me.txtValidTest.Size = New System.Drawing.Size(35, 20)
        Me.txtValidTest.TabIndex = 42
        '
        'txtValidRetest
        '
        Me.txtValidRetest.Location = New System.Drawing.Point(612, 244)
        Me.txtValidRetest.Name = "txtValidRetest"
        Me.txtValidRetest.Size = New System.Drawing.Size(35, 20)
        Me.txtValidRetest.TabIndex = 45
        '
        'txtBlowWaitTime
        '
        Me.txtBlowWaitTime.Location = New System.Drawing.Point(568, 290)
        Me.txtBlowWaitTime.Name = "txtBlowWaitTime"
        Me.txtBlowWaitTime.Size = New System.Drawing.Size(35, 20)
        Me.txtBlowWaitTime.TabIndex = 49
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.tabPageIndividual)
        Me.TabControl1.Controls.Add(Me.tabPageBracLevel)
        Me.TabControl1.Controls.Add(Me.tabPageStartup)
        Me.TabControl1.Controls.Add(Me.tabPageRetest)
        Me.TabControl1.Controls.Add(Me.tabPageLockout)
        Me.TabControl1.Controls.Add(Me.tabPageRecall)
        Me.TabControl1.Controls.Add(Me.tabPageGrace)
        Me.TabControl1.Controls.Add(Me.tabPageSpecial)
        Me.TabControl1.Controls.Add(Me.tabPageClientOptions)
        Me.TabControl1.Controls.Add(Me.tabPageRelay)
        Me.TabControl1.Controls.Add(Me.tabPageCamera)
        Me.TabControl1.Controls.Add(Me.tabPageProgramTest)
        Me.TabControl1.Controls.Add(Me.tabPageRandomTest)
        Me.TabControl1.Location = New System.Drawing.Point(2, 27)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(887, 471)
        Me.TabControl1.TabIndex = 80
        '
        'tabPageRelay
        '
        Me.tabPageRelay.AutoScroll = True
        Me.tabPageRelay.Controls.Add(Me.Label178)
        Me.tabPageRelay.Controls.Add(Me.txtMaxRunLevel)
        Me.tabPageRelay.Controls.Add(Me.lblMaxRunLevelDesc)
        Me.tabPageRelay.Controls.Add(Me.lblMaxRunLevel)
        Me.tabPageRelay.Controls.Add(Me.Label175)
        Me.tabPageRelay.Controls.Add(Me.txtRunRise)
        Me.tabPageRelay.Controls.Add(Me.lblRunRiseDesc)
        Me.tabPageRelay.Controls.Add(Me.lblRunRise)
        Me.tabPageRelay.Controls.Add(Me.Label172)
        Me.tabPageRelay.Controls.Add(Me.txtRunLevel)
        Me.tabPageRelay.Controls.Add(Me.lblRunLevelDesc)
        Me.tabPageRelay.Controls.Add(Me.lblRunLevel)
        Me.tabPageRelay.Controls.Add(Me.Label167)
        Me.tabPageRelay.Controls.Add(Me.txtRelaySanctionViolation)
        Me.tabPageRelay.Controls.Add(Me.Label166)
        Me.tabPageRelay.Controls.Add(Me.txtRelaySanctionHorn)
        Me.tabPageRelay.Controls.Add(Me.Label165)
        Me.tabPageRelay.Controls.Add(Me.txtRelaySanctionTone)
        Me.tabPageRelay.Controls.Add(Me.chkSanctionViolation)
        Me.tabPageRelay.Controls.Add(Me.lblSanctionViolation)
        Me.tabPageRelay.Controls.Add(Me.chkSanctionHorn)
        Me.tabPageRelay.Controls.Add(Me.lblSanctionHorn)
        Me.tabPageRelay.Controls.Add(Me.chkSanctionTone)
        Me.tabPageRelay.Controls.Add(Me.lblSanctionTone)
        Me.tabPageRelay.Controls.Add(Me.Label124)
        Me.tabPageRelay.Controls.Add(Me.Label123)
        Me.tabPageRelay.Controls.Add(Me.Label122)
        Me.tabPageRelay.Controls.Add(Me.cbxRunDetect)
        Me.tabPageRelay.Controls.Add(Me.txtMinTachFreq)
        Me.tabPageRelay.Controls.Add(Me.lblMinTachometerFrequencyDesc)
        Me.tabPageRelay.Controls.Add(Me.lblMinTachometerFrequency)
        Me.tabPageRelay.Controls.Add(Me.lblRunDetectDesc)
        Me.tabPageRelay.Controls.Add(Me.lblRunDetect)
        Me.tabPageRelay.Controls.Add(Me.txtIdleProtectTime)
        Me.tabPageRelay.Controls.Add(Me.txtMaxHandsetDisconnectTime)
        Me.tabPageRelay.Controls.Add(Me.lblIdleProtectTimeDesc)
        Me.tabPageRelay.Controls.Add(Me.lblIdleProtectTime)
        Me.tabPageRelay.Controls.Add(Me.chkItemTimeProtect)
        Me.tabPageRelay.Controls.Add(Me.lblItemTimeProtectDesc)
        Me.tabPageRelay.Controls.Add(Me.lblItemTimeProtect)
        Me.tabPageRelay.Controls.Add(Me.chkIdleProtect)
        Me.tabPageRelay.Controls.Add(Me.lblIdleProtectDesc)
        Me.tabPageRelay.Controls.Add(Me.lblIdleProtect)
        Me.tabPageRelay.Controls.Add(Me.lblMaxHandsetDisconnectTimeDesc)
        Me.tabPageRelay.Controls.Add(Me.lblMaxHandsetDisconnectTime)
        Me.tabPageRelay.Controls.Add(Me.chkSpeaker)
        Me.tabPageRelay.Controls.Add(Me.lblSpeakerDesc)
        Me.tabPageRelay.Controls.Add(Me.lblSpeaker)
        Me.tabPageRelay.Controls.Add(Me.lblRelay)
        Me.tabPageRelay.Controls.Add(Me.lblSetting11)
        Me.tabPageRelay.Controls.Add(Me.lblDescription11)
        Me.tabPageRelay.Controls.Add(Me.lblValues11)
        Me.tabPageRelay.Controls.Add(Me.lblSanctionViolationDesc)
        Me.tabPageRelay.Controls.Add(Me.lblSanctionHornDesc)
        Me.tabPageRelay.Controls.Add(Me.lblSanctionToneDesc)
        Me.tabPageRelay.Location = New System.Drawing.Point(4, 22)
        Me.tabPageRelay.Name = "tabPageRelay"
        Me.tabPageRelay.Size = New System.Drawing.Size(879, 445)
        Me.tabPageRelay.TabIndex = 11
        Me.tabPageRelay.Text = "Relay"
        Me.tabPageRelay.UseVisualStyleBackColor = True
        '
        'Label178
        '
        Me.Label178.AutoSize = True
        Me.Label178.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label178.Location = New System.Drawing.Point(619, 537)
        Me.Label178.Name = "Label178"
        Me.Label178.Size = New System.Drawing.Size(35, 13)
        Me.Label178.TabIndex = 323
        Me.Label178.Text = "Volts"
        '
        'txtMaxRunLevel
        '
        Me.txtMaxRunLevel.Location = New System.Drawing.Point(570, 530)
        Me.txtMaxRunLevel.Name = "txtMaxRunLevel"
        Me.txtMaxRunLevel.Size = New System.Drawing.Size(43, 20)
        Me.txtMaxRunLevel.TabIndex = 322
        Me.txtMaxRunLevel.Text = "13.5"
        '
        'lblMaxRunLevelDesc
        '
        Me.lblMaxRunLevelDesc.Location = New System.Drawing.Point(202, 530)
        Me.lblMaxRunLevelDesc.Name = "lblMaxRunLevelDesc"
        Me.lblMaxRunLevelDesc.Size = New System.Drawing.Size(331, 53)
        Me.lblMaxRunLevelDesc.TabIndex = 321
        Me.lblMaxRunLevelDesc.Text = "The maximum voltage level at which the engine is considered to be running. This f" & _
            "eature works based on voltage alone."
        '
        'lblMaxRunLevel
        '
        Me.lblMaxRunLevel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMaxRunLevel.Location = New System.Drawing.Point(31, 528)
        Me.lblMaxRunLevel.Name = "lblMaxRunLevel"
        Me.lblMaxRunLevel.Size = New System.Drawing.Size(131, 40)
        Me.lblMaxRunLevel.TabIndex = 320
        Me.lblMaxRunLevel.Text = "MAX. RUN LEVEL"
        '
        'Label175
        '
        Me.Label175.AutoSize = True
        Me.Label175.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label175.Location = New System.Drawing.Point(619, 660)
        Me.Label175.Name = "Label175"
        Me.Label175.Size = New System.Drawing.Size(35, 13)
        Me.Label175.TabIndex = 319
        Me.Label175.Text = "Volts"
        '
        'txtRunRise
        '
        Me.txtRunRise.Location = New System.Drawing.Point(570, 653)
        Me.txtRunRise.Name = "txtRunRise"
        Me.txtRunRise.Size = New System.Drawing.Size(43, 20)
        Me.txtRunRise.TabIndex = 318
        Me.txtRunRise.Text = "0.3"
        '
        'lblRunRiseDesc
        '
        Me.lblRunRiseDesc.Location = New System.Drawing.Point(202, 653)
        Me.lblRunRiseDesc.Name = "lblRunRiseDesc"
        Me.lblRunRiseDesc.Size = New System.Drawing.Size(331, 53)
        Me.lblRunRiseDesc.TabIndex = 317
        Me.lblRunRiseDesc.Text = "The voltage fluctuation threshold by which the engine is considered to be running." & _
            " This feature works in conjunction with the Ignition Switch and the Run Level op" & _
            "tion."
        '
        'lblRunRise
        '
        Me.lblRunRise.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRunRise.Location = New System.Drawing.Point(31, 651)
        Me.lblRunRise.Name = "lblRunRise"
        Me.lblRunRise.Size = New System.Drawing.Size(131, 40)
        Me.lblRunRise.TabIndex = 316
        Me.lblRunRise.Text = "RUN RISE"
        '
        'Label172
        '
        Me.Label172.AutoSize = True
        Me.Label172.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label172.Location = New System.Drawing.Point(619, 607)
        Me.Label172.Name = "Label172"
        Me.Label172.Size = New System.Drawing.Size(35, 13)
        Me.Label172.TabIndex = 315
        Me.Label172.Text = "Volts"
        '
        'txtRunLevel
        '
        Me.txtRunLevel.Location = New System.Drawing.Point(570, 600)
        Me.txtRunLevel.Name = "txtRunLevel"
        Me.txtRunLevel.Size = New System.Drawing.Size(43, 20)
        Me.txtRunLevel.TabIndex = 314
        Me.txtRunLevel.Text = "13.0"
        '
        'lblRunLevelDesc
        '
        Me.lblRunLevelDesc.Location = New System.Drawing.Point(202, 600)
        Me.lblRunLevelDesc.Name = "lblRunLevelDesc"
        Me.lblRunLevelDesc.Size = New System.Drawing.Size(331, 53)
    End Sub

End Class
