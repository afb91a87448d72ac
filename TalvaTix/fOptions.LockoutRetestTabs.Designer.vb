Partial Class fOptions
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart4()
        '
        'lblMaxSubsequentLockouts
        '
        Me.lblMaxSubsequentLockouts.Text = "MAXIMUM SUBSEQUENT LOCKOUTS"
        '
        'chkTooManyFails
        '
        Me.chkTooManyFails.AutoSize = True
        Me.chkTooManyFails.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkTooManyFails.Location = New System.Drawing.Point(653, 381)
        Me.chkTooManyFails.Name = "chkTooManyFails"
        Me.chkTooManyFails.Size = New System.Drawing.Size(15, 14)
        Me.chkTooManyFails.TabIndex = 275
        Me.chkTooManyFails.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkTooManyFails.UseVisualStyleBackColor = True
        '
        'Label59
        '
        Me.Label59.Location = New System.Drawing.Point(207, 373)
        Me.Label59.Name = "Label59"
        Me.Label59.Size = New System.Drawing.Size(409, 32)
        Me.Label59.TabIndex = 274
        Me.Label59.Text = "The max. number of test over the FAIL level that can be recorded before the user " & _
            "has to return to the service center for early recall."
        '
        'lblTooManyFails
        '
        Me.lblTooManyFails.AutoSize = True
        Me.lblTooManyFails.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTooManyFails.Location = New System.Drawing.Point(19, 376)
        Me.lblTooManyFails.Name = "lblTooManyFails"
        Me.lblTooManyFails.Size = New System.Drawing.Size(104, 15)
        Me.lblTooManyFails.TabIndex = 273
        Me.lblTooManyFails.Text = "TOO MANY FAILS"
        '
        'chkMaxDisconnects
        '
        Me.chkMaxDisconnects.AutoSize = True
        Me.chkMaxDisconnects.Checked = True
        Me.chkMaxDisconnects.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkMaxDisconnects.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkMaxDisconnects.Location = New System.Drawing.Point(653, 347)
        Me.chkMaxDisconnects.Name = "chkMaxDisconnects"
        Me.chkMaxDisconnects.Size = New System.Drawing.Size(15, 14)
        Me.chkMaxDisconnects.TabIndex = 271
        Me.chkMaxDisconnects.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkMaxDisconnects.UseVisualStyleBackColor = True
        '
        'Label58
        '
        Me.Label58.Location = New System.Drawing.Point(207, 339)
        Me.Label58.Name = "Label58"
        Me.Label58.Size = New System.Drawing.Size(409, 30)
        Me.Label58.TabIndex = 270
        Me.Label58.Text = "The max. number of power disconnect violations that can be recorded before the use" & _
            "r has to return to the service center for early recall."
        '
        'lblMaxDisconnects
        '
        Me.lblMaxDisconnects.AutoSize = True
        Me.lblMaxDisconnects.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMaxDisconnects.Location = New System.Drawing.Point(19, 349)
        Me.lblMaxDisconnects.Name = "lblMaxDisconnects"
        Me.lblMaxDisconnects.Size = New System.Drawing.Size(156, 15)
        Me.lblMaxDisconnects.TabIndex = 269
        Me.lblMaxDisconnects.Text = "MAXIMUM DISCONNECTS"
        '
        'chkMaxLockoutsViolations
        '
        Me.chkMaxLockoutsViolations.AutoSize = True
        Me.chkMaxLockoutsViolations.Checked = True
        Me.chkMaxLockoutsViolations.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkMaxLockoutsViolations.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkMaxLockoutsViolations.Location = New System.Drawing.Point(653, 309)
        Me.chkMaxLockoutsViolations.Name = "chkMaxLockoutsViolations"
        Me.chkMaxLockoutsViolations.Size = New System.Drawing.Size(15, 14)
        Me.chkMaxLockoutsViolations.TabIndex = 267
        Me.chkMaxLockoutsViolations.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkMaxLockoutsViolations.UseVisualStyleBackColor = True
        '
        'Label57
        '
        Me.Label57.Location = New System.Drawing.Point(207, 302)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(409, 27)
        Me.Label57.TabIndex = 266
        Me.Label57.Text = "The max. number of lockout violations that can be recorded before the user has to " & _
            "return to the service center for early recall."
        '
        'lblMaxLockoutsViolations
        '
        Me.lblMaxLockoutsViolations.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMaxLockoutsViolations.Location = New System.Drawing.Point(19, 302)
        Me.lblMaxLockoutsViolations.Name = "lblMaxLockoutsViolations"
        Me.lblMaxLockoutsViolations.Size = New System.Drawing.Size(138, 31)
        Me.lblMaxLockoutsViolations.TabIndex = 265
        Me.lblMaxLockoutsViolations.Text = "MAXIMUM LOCKOUT VIOLATIONS"
        '
        'chkRetestRefusedViolation
        '
        Me.chkRetestRefusedViolation.AutoSize = True
        Me.chkRetestRefusedViolation.Checked = True
        Me.chkRetestRefusedViolation.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkRetestRefusedViolation.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRetestRefusedViolation.Location = New System.Drawing.Point(653, 273)
        Me.chkRetestRefusedViolation.Name = "chkRetestRefusedViolation"
        Me.chkRetestRefusedViolation.Size = New System.Drawing.Size(15, 14)
        Me.chkRetestRefusedViolation.TabIndex = 263
        Me.chkRetestRefusedViolation.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkRetestRefusedViolation.UseVisualStyleBackColor = True
        '
        'Label56
        '
        Me.Label56.Location = New System.Drawing.Point(207, 264)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(409, 32)
        Me.Label56.TabIndex = 262
        Me.Label56.Text = "The max. number of retest refused violations that can be recorded before the user " & _
            "has to return to the service center for early recall."
        '
        'lblRetestRefusedViolation
        '
        Me.lblRetestRefusedViolation.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRetestRefusedViolation.Location = New System.Drawing.Point(19, 265)
        Me.lblRetestRefusedViolation.Name = "lblRetestRefusedViolation"
        Me.lblRetestRefusedViolation.Size = New System.Drawing.Size(122, 31)
        Me.lblRetestRefusedViolation.TabIndex = 261
        Me.lblRetestRefusedViolation.Text = "RETEST REFUSED VIOLATION"
        '
        'chkRetestFailedViolation
        '
        Me.chkRetestFailedViolation.AutoSize = True
        Me.chkRetestFailedViolation.Checked = True
        Me.chkRetestFailedViolation.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkRetestFailedViolation.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRetestFailedViolation.Location = New System.Drawing.Point(653, 236)
        Me.chkRetestFailedViolation.Name = "chkRetestFailedViolation"
        Me.chkRetestFailedViolation.Size = New System.Drawing.Size(15, 14)
        Me.chkRetestFailedViolation.TabIndex = 259
        Me.chkRetestFailedViolation.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkRetestFailedViolation.UseVisualStyleBackColor = True
        '
        'Label55
        '
        Me.Label55.Location = New System.Drawing.Point(207, 227)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(409, 27)
        Me.Label55.TabIndex = 258
        Me.Label55.Text = "The max. number of retest failed violations that can be recorded before the user " & _
            "has to return to the service center for early recall."
        '
        'lblRetestFailedViolation
        '
        Me.lblRetestFailedViolation.AutoSize = True
        Me.lblRetestFailedViolation.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRetestFailedViolation.Location = New System.Drawing.Point(17, 233)
        Me.lblRetestFailedViolation.Name = "lblRetestFailedViolation"
        Me.lblRetestFailedViolation.Size = New System.Drawing.Size(162, 15)
        Me.lblRetestFailedViolation.TabIndex = 257
        Me.lblRetestFailedViolation.Text = "RETEST FAILED VIOLATION"
        '
        'chkMaxRunningRetestViolations
        '
        Me.chkMaxRunningRetestViolations.AutoSize = True
        Me.chkMaxRunningRetestViolations.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkMaxRunningRetestViolations.Location = New System.Drawing.Point(653, 191)
        Me.chkMaxRunningRetestViolations.Name = "chkMaxRunningRetestViolations"
        Me.chkMaxRunningRetestViolations.Size = New System.Drawing.Size(15, 14)
        Me.chkMaxRunningRetestViolations.TabIndex = 255
        Me.chkMaxRunningRetestViolations.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkMaxRunningRetestViolations.UseVisualStyleBackColor = True
        '
        'Label54
        '
        Me.Label54.Location = New System.Drawing.Point(207, 181)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(430, 33)
        Me.Label54.TabIndex = 254
        Me.Label54.Text = "The max. number of running retest violations - both failed and refused - that can" & _
            " be recorded before the user has to return to the service center for early recal" & _
            "l."
        '
        'lblMaxRunningRetestViolations
        '
        Me.lblMaxRunningRetestViolations.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMaxRunningRetestViolations.Location = New System.Drawing.Point(19, 182)
        Me.lblMaxRunningRetestViolations.Name = "lblMaxRunningRetestViolations"
        Me.lblMaxRunningRetestViolations.Size = New System.Drawing.Size(179, 32)
        Me.lblMaxRunningRetestViolations.TabIndex = 253
        Me.lblMaxRunningRetestViolations.Text = "MAXIMUM RUNNING RETEST VIOLATIONS"
        '
        'chkMaxStartupViolations
        '
        Me.chkMaxStartupViolations.AutoSize = True
        Me.chkMaxStartupViolations.Checked = True
        Me.chkMaxStartupViolations.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkMaxStartupViolations.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkMaxStartupViolations.Location = New System.Drawing.Point(653, 150)
        Me.chkMaxStartupViolations.Name = "chkMaxStartupViolations"
        Me.chkMaxStartupViolations.Size = New System.Drawing.Size(15, 14)
        Me.chkMaxStartupViolations.TabIndex = 251
        Me.chkMaxStartupViolations.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkMaxStartupViolations.UseVisualStyleBackColor = True
        '
        'Label43
        '
        Me.Label43.Location = New System.Drawing.Point(206, 142)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(410, 30)
        Me.Label43.TabIndex = 250
        Me.Label43.Text = "The max. number of unauthorized startup violations that can be recorded before the" & _
            " user has to return to the service center for early recall."
        '
        'lblMaxStartupViolations
        '
        Me.lblMaxStartupViolations.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMaxStartupViolations.Location = New System.Drawing.Point(19, 139)
        Me.lblMaxStartupViolations.Name = "lblMaxStartupViolations"
        Me.lblMaxStartupViolations.Size = New System.Drawing.Size(179, 32)
        Me.lblMaxStartupViolations.TabIndex = 249
        Me.lblMaxStartupViolations.Text = "MAXIMUM UNAUTHORIZED STARTUP VIOLATIONS"
        '
        'chkMaxHighBracsEarlyRecall
        '
        Me.chkMaxHighBracsEarlyRecall.AutoSize = True
        Me.chkMaxHighBracsEarlyRecall.Checked = True
        Me.chkMaxHighBracsEarlyRecall.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkMaxHighBracsEarlyRecall.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkMaxHighBracsEarlyRecall.Location = New System.Drawing.Point(653, 110)
        Me.chkMaxHighBracsEarlyRecall.Name = "chkMaxHighBracsEarlyRecall"
        Me.chkMaxHighBracsEarlyRecall.Size = New System.Drawing.Size(15, 14)
        Me.chkMaxHighBracsEarlyRecall.TabIndex = 247
        Me.chkMaxHighBracsEarlyRecall.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkMaxHighBracsEarlyRecall.UseVisualStyleBackColor = True
        '
        'Label42
        '
        Me.Label42.Location = New System.Drawing.Point(207, 104)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(409, 31)
        Me.Label42.TabIndex = 246
        Me.Label42.Text = "The max. number of high BrAC violations that can be recorded before the user has t" & _
            "o return to the service center for early recall."
        '
        'lblMaxHighBracsEarlyRecall
        '
        Me.lblMaxHighBracsEarlyRecall.AutoSize = True
        Me.lblMaxHighBracsEarlyRecall.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMaxHighBracsEarlyRecall.Location = New System.Drawing.Point(17, 111)
        Me.lblMaxHighBracsEarlyRecall.Name = "lblMaxHighBracsEarlyRecall"
        Me.lblMaxHighBracsEarlyRecall.Size = New System.Drawing.Size(138, 15)
        Me.lblMaxHighBracsEarlyRecall.TabIndex = 245
        Me.lblMaxHighBracsEarlyRecall.Text = "MAXIMUM HIGH BrACS"
        '
        'Label41
        '
        Me.Label41.Location = New System.Drawing.Point(207, 64)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(330, 34)
        Me.Label41.TabIndex = 243
        Me.Label41.Text = "The max. number of allowable violations before the interlock goes into the early r" & _
            "ecall."
        '
        'lblCounterForAllViolations
        '
        Me.lblCounterForAllViolations.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCounterForAllViolations.Location = New System.Drawing.Point(17, 66)
        Me.lblCounterForAllViolations.Name = "lblCounterForAllViolations"
        Me.lblCounterForAllViolations.Size = New System.Drawing.Size(169, 32)
        Me.lblCounterForAllViolations.TabIndex = 242
        Me.lblCounterForAllViolations.Text = "RECALL COUNTER FOR ALL VIOLATIONS"
        '
        'lblValues7
        '
        Me.lblValues7.AutoSize = True
        Me.lblValues7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblValues7.Location = New System.Drawing.Point(633, 45)
        Me.lblValues7.Name = "lblValues7"
        Me.lblValues7.Size = New System.Drawing.Size(137, 16)
        Me.lblValues7.TabIndex = 241
        Me.lblValues7.Text = "On/Off  Max  Grace"
        '
        'lblDescription7
        '
        Me.lblDescription7.AutoSize = True
        Me.lblDescription7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescription7.Location = New System.Drawing.Point(239, 45)
        Me.lblDescription7.Name = "lblDescription7"
        Me.lblDescription7.Size = New System.Drawing.Size(87, 16)
        Me.lblDescription7.TabIndex = 240
        Me.lblDescription7.Text = "Description"
        '
        'lblSetting7
        '
        Me.lblSetting7.AutoSize = True
        Me.lblSetting7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSetting7.Location = New System.Drawing.Point(17, 45)
        Me.lblSetting7.Name = "lblSetting7"
        Me.lblSetting7.Size = New System.Drawing.Size(56, 16)
        Me.lblSetting7.TabIndex = 239
        Me.lblSetting7.Text = "Setting"
        '
        'lblEarlyRecallDueToViolations
        '
        Me.lblEarlyRecallDueToViolations.AutoSize = True
        Me.lblEarlyRecallDueToViolations.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEarlyRecallDueToViolations.Location = New System.Drawing.Point(16, 16)
        Me.lblEarlyRecallDueToViolations.Name = "lblEarlyRecallDueToViolations"
        Me.lblEarlyRecallDueToViolations.Size = New System.Drawing.Size(255, 24)
        Me.lblEarlyRecallDueToViolations.TabIndex = 238
        Me.lblEarlyRecallDueToViolations.Text = "Early Recall Due to Violations"
        '
        'tabPageLockout
        '
        Me.tabPageLockout.AutoScroll = True
        Me.tabPageLockout.Controls.Add(Me.Label186)
        Me.tabPageLockout.Controls.Add(Me.txtFailBracTime)
        Me.tabPageLockout.Controls.Add(Me.lblFailBracTimeDesc)
        Me.tabPageLockout.Controls.Add(Me.lblFailBracTime)
        Me.tabPageLockout.Controls.Add(Me.txtFailBracCount)
        Me.tabPageLockout.Controls.Add(Me.lblFailBracCountDesc)
        Me.tabPageLockout.Controls.Add(Me.lblFailBracCount)
        Me.tabPageLockout.Controls.Add(Me.Label198)
        Me.tabPageLockout.Controls.Add(Me.txtHighBracTime)
        Me.tabPageLockout.Controls.Add(Me.lblHighBracTimeDesc)
        Me.tabPageLockout.Controls.Add(Me.lblHighBracTime)
        Me.tabPageLockout.Controls.Add(Me.txtHighBracCount)
        Me.tabPageLockout.Controls.Add(Me.lblHighBracCountDesc)
        Me.tabPageLockout.Controls.Add(Me.lblHighBracCount)
        Me.tabPageLockout.Controls.Add(Me.txtSubsequentLockoutResetTime)
        Me.tabPageLockout.Controls.Add(Me.Label157)
        Me.tabPageLockout.Controls.Add(Me.lblSubsequentLockoutResetTimeDesc)
        Me.tabPageLockout.Controls.Add(Me.lblSubsequentLockoutResetTime)
        Me.tabPageLockout.Controls.Add(Me.txtWaitTimeAfterMaxAborts)
        Me.tabPageLockout.Controls.Add(Me.Label159)
        Me.tabPageLockout.Controls.Add(Me.lblWaitTimeAfterMaxAbortDesc)
        Me.tabPageLockout.Controls.Add(Me.lblWaitTimeAfterMaxAbort)
        Me.tabPageLockout.Controls.Add(Me.txtWaitTimeAfterInitialAbort)
        Me.tabPageLockout.Controls.Add(Me.Label77)
        Me.tabPageLockout.Controls.Add(Me.lblWaitTimeAfterInitialAbortDesc)
        Me.tabPageLockout.Controls.Add(Me.lblWaitTimeAfterInitialAbort)
        Me.tabPageLockout.Controls.Add(Me.txtThirdLockoutTime)
        Me.tabPageLockout.Controls.Add(Me.Label133)
        Me.tabPageLockout.Controls.Add(Me.lblThirdLockoutTimeDesc)
        Me.tabPageLockout.Controls.Add(Me.lblThirdLockoutTime)
        Me.tabPageLockout.Controls.Add(Me.txtSecondLockoutTime)
        Me.tabPageLockout.Controls.Add(Me.Label130)
        Me.tabPageLockout.Controls.Add(Me.lblSecondLockoutTimeDesc)
        Me.tabPageLockout.Controls.Add(Me.lblSecondLockoutTime)
        Me.tabPageLockout.Controls.Add(Me.txtMaxCameraAttempts)
        Me.tabPageLockout.Controls.Add(Me.txtSubsequentLockoutTime)
        Me.tabPageLockout.Controls.Add(Me.txtFirstLockoutTime)
        Me.tabPageLockout.Controls.Add(Me.txtWaitTimeAfterRetestFail)
        Me.tabPageLockout.Controls.Add(Me.txtWaitTimeAfterInitialFail)
        Me.tabPageLockout.Controls.Add(Me.txtMaxAborts)
        Me.tabPageLockout.Controls.Add(Me.txtMaxAttempts)
        Me.tabPageLockout.Controls.Add(Me.txtMaxLockouts)
        Me.tabPageLockout.Controls.Add(Me.txtMaxHighBracs)
        Me.tabPageLockout.Controls.Add(Me.txtHighBracLockoutTime)
        Me.tabPageLockout.Controls.Add(Me.Label53)
        Me.tabPageLockout.Controls.Add(Me.lblMaxCameraAttemptsDesc)
        Me.tabPageLockout.Controls.Add(Me.lblMaxCameraAttempts)
        Me.tabPageLockout.Controls.Add(Me.Label52)
        Me.tabPageLockout.Controls.Add(Me.lblSubsequentLockoutTimeDesc)
        Me.tabPageLockout.Controls.Add(Me.lblSubsequentLockoutTime)
        Me.tabPageLockout.Controls.Add(Me.Label49)
        Me.tabPageLockout.Controls.Add(Me.lblFirstLockoutTimeDesc)
        Me.tabPageLockout.Controls.Add(Me.lblFirstLockoutTime)
        Me.tabPageLockout.Controls.Add(Me.Label46)
        Me.tabPageLockout.Controls.Add(Me.lblWaitTimeAfterRetestFailDesc)
        Me.tabPageLockout.Controls.Add(Me.lblWaitTimeAfterRetestFail)
        Me.tabPageLockout.Controls.Add(Me.Label44)
        Me.tabPageLockout.Controls.Add(Me.lblWaitTimeAfterInitialFailDesc)
        Me.tabPageLockout.Controls.Add(Me.lblWaitTimeAfterInitialFail)
        Me.tabPageLockout.Controls.Add(Me.Label40)
        Me.tabPageLockout.Controls.Add(Me.lblMaxAbortsDesc)
        Me.tabPageLockout.Controls.Add(Me.lblMaxAborts)
        Me.tabPageLockout.Controls.Add(Me.Label38)
        Me.tabPageLockout.Controls.Add(Me.lblMaxAttemptsDesc)
        Me.tabPageLockout.Controls.Add(Me.lblMaxAttempts)
        Me.tabPageLockout.Controls.Add(Me.lblMaxLockoutsDesc)
        Me.tabPageLockout.Controls.Add(Me.lblMaxLockouts)
        Me.tabPageLockout.Controls.Add(Me.lblMaxHighBracsTempLockDesc)
        Me.tabPageLockout.Controls.Add(Me.lblMaxHighBracsTempLock)
        Me.tabPageLockout.Controls.Add(Me.Label32)
        Me.tabPageLockout.Controls.Add(Me.lblHighBracLockoutTimeDesc)
        Me.tabPageLockout.Controls.Add(Me.lblHighBracLockoutTime)
        Me.tabPageLockout.Controls.Add(Me.chkHighBracLockout)
        Me.tabPageLockout.Controls.Add(Me.lblHighBracLockoutdDesc)
        Me.tabPageLockout.Controls.Add(Me.lblHighBracLockout)
        Me.tabPageLockout.Controls.Add(Me.lblValue5)
        Me.tabPageLockout.Controls.Add(Me.lblDescription5)
        Me.tabPageLockout.Controls.Add(Me.lblSetting5)
        Me.tabPageLockout.Controls.Add(Me.lblTemporaryLockout)
        Me.tabPageLockout.Location = New System.Drawing.Point(4, 22)
        Me.tabPageLockout.Name = "tabPageLockout"
        Me.tabPageLockout.Padding = New System.Windows.Forms.Padding(3)
        Me.tabPageLockout.Size = New System.Drawing.Size(879, 445)
        Me.tabPageLockout.TabIndex = 4
        Me.tabPageLockout.Text = "Lockout"
        Me.tabPageLockout.UseVisualStyleBackColor = True
        '
        'Label186
        '
        Me.Label186.AutoSize = True
        Me.Label186.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label186.Location = New System.Drawing.Point(607, 749)
        Me.Label186.Name = "Label186"
        Me.Label186.Size = New System.Drawing.Size(27, 13)
        Me.Label186.TabIndex = 269
        Me.Label186.Text = "sec"
        '
        'txtFailBracTime
        '
        Me.txtFailBracTime.Location = New System.Drawing.Point(563, 742)
        Me.txtFailBracTime.Name = "txtFailBracTime"
        Me.txtFailBracTime.Size = New System.Drawing.Size(35, 20)
        Me.txtFailBracTime.TabIndex = 268
        Me.txtFailBracTime.Text = "3"
        '
        'lblFailBracTimeDesc
        '
        Me.lblFailBracTimeDesc.Location = New System.Drawing.Point(206, 748)
        Me.lblFailBracTimeDesc.Name = "lblFailBracTimeDesc"
        Me.lblFailBracTimeDesc.Size = New System.Drawing.Size(330, 32)
        Me.lblFailBracTimeDesc.TabIndex = 267
        Me.lblFailBracTimeDesc.Text = "The device will enter lockout when the number of Fail BrACs meets or exceeds the " & _
            "Fail BrAC Count within this amount of time."
        '
        'lblFailBracTime
        '
        Me.lblFailBracTime.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFailBracTime.Location = New System.Drawing.Point(16, 745)
        Me.lblFailBracTime.Name = "lblFailBracTime"
        Me.lblFailBracTime.Size = New System.Drawing.Size(152, 32)
        Me.lblFailBracTime.TabIndex = 266
        Me.lblFailBracTime.Text = "FAIL BRAC TIME"
        '
        'txtFailBracCount
        '
        Me.txtFailBracCount.Location = New System.Drawing.Point(563, 710)
        Me.txtFailBracCount.Name = "txtFailBracCount"
        Me.txtFailBracCount.Size = New System.Drawing.Size(35, 20)
        Me.txtFailBracCount.TabIndex = 265
        Me.txtFailBracCount.Text = "3"
        '
        'lblFailBracCountDesc
        '
        Me.lblFailBracCountDesc.Location = New System.Drawing.Point(206, 716)
        Me.lblFailBracCountDesc.Name = "lblFailBracCountDesc"
        Me.lblFailBracCountDesc.Size = New System.Drawing.Size(330, 32)
        Me.lblFailBracCountDesc.TabIndex = 264
        Me.lblFailBracCountDesc.Text = "The device will enter lockout when this number of Fail BrACs occur within the Fai" & _
            "l BrAC Time."
        '
        'lblFailBracCount
        '
        Me.lblFailBracCount.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFailBracCount.Location = New System.Drawing.Point(16, 713)
        Me.lblFailBracCount.Name = "lblFailBracCount"
        Me.lblFailBracCount.Size = New System.Drawing.Size(152, 32)
        Me.lblFailBracCount.TabIndex = 263
        Me.lblFailBracCount.Text = "FAIL BRAC COUNT"
        '
        'Label198
        '
        Me.Label198.AutoSize = True
        Me.Label198.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label198.Location = New System.Drawing.Point(607, 685)
        Me.Label198.Name = "Label198"
        Me.Label198.Size = New System.Drawing.Size(27, 13)
        Me.Label198.TabIndex = 262
        Me.Label198.Text = "sec"
        '
        'txtHighBracTime
        '
        Me.txtHighBracTime.Location = New System.Drawing.Point(563, 678)
        Me.txtHighBracTime.Name = "txtHighBracTime"
        Me.txtHighBracTime.Size = New System.Drawing.Size(35, 20)
        Me.txtHighBracTime.TabIndex = 261
        Me.txtHighBracTime.Text = "3"
        '
        'lblHighBracTimeDesc
        '
        Me.lblHighBracTimeDesc.Location = New System.Drawing.Point(206, 684)
        Me.lblHighBracTimeDesc.Name = "lblHighBracTimeDesc"
        Me.lblHighBracTimeDesc.Size = New System.Drawing.Size(330, 32)
        Me.lblHighBracTimeDesc.TabIndex = 260
        Me.lblHighBracTimeDesc.Text = "The device will enter lockout when the number of High BrACs meets or exceeds the " & _
            "High BrAC Count within this amount of time."
        '
        'lblHighBracTime
        '
        Me.lblHighBracTime.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHighBracTime.Location = New System.Drawing.Point(16, 681)
        Me.lblHighBracTime.Name = "lblHighBracTime"
        Me.lblHighBracTime.Size = New System.Drawing.Size(152, 32)
        Me.lblHighBracTime.TabIndex = 259
        Me.lblHighBracTime.Text = "HIGH BRAC TIME"
        '
        'txtHighBracCount
        '
        Me.txtHighBracCount.Location = New System.Drawing.Point(563, 646)
        Me.txtHighBracCount.Name = "txtHighBracCount"
        Me.txtHighBracCount.Size = New System.Drawing.Size(35, 20)
        Me.txtHighBracCount.TabIndex = 258
        Me.txtHighBracCount.Text = "3"
        '
        'lblHighBracCountDesc
        '
        Me.lblHighBracCountDesc.Location = New System.Drawing.Point(206, 652)
        Me.lblHighBracCountDesc.Name = "lblHighBracCountDesc"
        Me.lblHighBracCountDesc.Size = New System.Drawing.Size(330, 32)
        Me.lblHighBracCountDesc.TabIndex = 257
        Me.lblHighBracCountDesc.Text = "The device will enter lockout when this number of High BrACs occur within the Hig" & _
            "h Brac Time."
        '
        'lblHighBracCount
        '
        Me.lblHighBracCount.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHighBracCount.Location = New System.Drawing.Point(16, 649)
        Me.lblHighBracCount.Name = "lblHighBracCount"
        Me.lblHighBracCount.Size = New System.Drawing.Size(152, 32)
        Me.lblHighBracCount.TabIndex = 256
        Me.lblHighBracCount.Text = "HIGH BRAC COUNT"
        '
        'txtSubsequentLockoutResetTime
        '
        Me.txtSubsequentLockoutResetTime.Location = New System.Drawing.Point(565, 565)
        Me.txtSubsequentLockoutResetTime.Name = "txtSubsequentLockoutResetTime"
        Me.txtSubsequentLockoutResetTime.Size = New System.Drawing.Size(51, 20)
        Me.txtSubsequentLockoutResetTime.TabIndex = 254
        Me.txtSubsequentLockoutResetTime.Text = "2"
        '
        'Label157
        '
        Me.Label157.AutoSize = True
        Me.Label157.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label157.Location = New System.Drawing.Point(622, 568)
        Me.Label157.Name = "Label157"
        Me.Label157.Size = New System.Drawing.Size(27, 13)
        Me.Label157.TabIndex = 255
        Me.Label157.Text = "sec"
        '
        'lblSubsequentLockoutResetTimeDesc
        '
        Me.lblSubsequentLockoutResetTimeDesc.Location = New System.Drawing.Point(208, 568)
        Me.lblSubsequentLockoutResetTimeDesc.Name = "lblSubsequentLockoutResetTimeDesc"
        Me.lblSubsequentLockoutResetTimeDesc.Size = New System.Drawing.Size(330, 40)
        Me.lblSubsequentLockoutResetTimeDesc.TabIndex = 253
        Me.lblSubsequentLockoutResetTimeDesc.Text = "The amount of time, in seconds, within which the user must avoid blowing a second " & _
            "failed BrAC test in order to not get a subsequent lockout violation."
        '
        'lblSubsequentLockoutResetTime
        '
        Me.lblSubsequentLockoutResetTime.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSubsequentLockoutResetTime.Location = New System.Drawing.Point(18, 565)
        Me.lblSubsequentLockoutResetTime.Name = "lblSubsequentLockoutResetTime"
        Me.lblSubsequentLockoutResetTime.Size = New System.Drawing.Size(152, 32)
        Me.lblSubsequentLockoutResetTime.TabIndex = 252
        Me.lblSubsequentLockoutResetTime.Text = "SUBSEQUENT LOCKOUT RESET TIME"
        '
        'txtWaitTimeAfterMaxAborts
        '
        Me.txtWaitTimeAfterMaxAborts.Location = New System.Drawing.Point(565, 277)
        Me.txtWaitTimeAfterMaxAborts.Name = "txtWaitTimeAfterMaxAborts"
        Me.txtWaitTimeAfterMaxAborts.Size = New System.Drawing.Size(35, 20)
        Me.txtWaitTimeAfterMaxAborts.TabIndex = 250
        Me.txtWaitTimeAfterMaxAborts.Text = "300"
        '
        'Label159
        '
        Me.Label159.AutoSize = True
        Me.Label159.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label159.Location = New System.Drawing.Point(606, 280)
        Me.Label159.Name = "Label159"
        Me.Label159.Size = New System.Drawing.Size(27, 13)
        Me.Label159.TabIndex = 251
        Me.Label159.Text = "sec"
        '
        'lblWaitTimeAfterMaxAbortDesc
        '
        Me.lblWaitTimeAfterMaxAbortDesc.Location = New System.Drawing.Point(208, 280)
        Me.lblWaitTimeAfterMaxAbortDesc.Name = "lblWaitTimeAfterMaxAbortDesc"
        Me.lblWaitTimeAfterMaxAbortDesc.Size = New System.Drawing.Size(317, 32)
        Me.lblWaitTimeAfterMaxAbortDesc.TabIndex = 249
        Me.lblWaitTimeAfterMaxAbortDesc.Text = "The amount of time the user must wait to take another test after the maximum numb" & _
            "er of aborted tests has been reached."
        '
        'lblWaitTimeAfterMaxAbort
        '
        Me.lblWaitTimeAfterMaxAbort.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWaitTimeAfterMaxAbort.Location = New System.Drawing.Point(18, 277)
        Me.lblWaitTimeAfterMaxAbort.Name = "lblWaitTimeAfterMaxAbort"
        Me.lblWaitTimeAfterMaxAbort.Size = New System.Drawing.Size(113, 32)
        Me.lblWaitTimeAfterMaxAbort.TabIndex = 248
        Me.lblWaitTimeAfterMaxAbort.Text = "WAIT TIME AFTER MAX. ABORTS"
        '
        'txtWaitTimeAfterInitialAbort
        '
        Me.txtWaitTimeAfterInitialAbort.Location = New System.Drawing.Point(565, 313)
        Me.txtWaitTimeAfterInitialAbort.Name = "txtWaitTimeAfterInitialAbort"
        Me.txtWaitTimeAfterInitialAbort.Size = New System.Drawing.Size(35, 20)
        Me.txtWaitTimeAfterInitialAbort.TabIndex = 246
        Me.txtWaitTimeAfterInitialAbort.Text = "45"
        '
        'Label77
        '
        Me.Label77.AutoSize = True
        Me.Label77.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label77.Location = New System.Drawing.Point(606, 316)
        Me.Label77.Name = "Label77"
        Me.Label77.Size = New System.Drawing.Size(27, 13)
        Me.Label77.TabIndex = 247
        Me.Label77.Text = "sec"
        '
        'lblWaitTimeAfterInitialAbortDesc
        '
        Me.lblWaitTimeAfterInitialAbortDesc.Location = New System.Drawing.Point(208, 316)
        Me.lblWaitTimeAfterInitialAbortDesc.Name = "lblWaitTimeAfterInitialAbortDesc"
        Me.lblWaitTimeAfterInitialAbortDesc.Size = New System.Drawing.Size(317, 32)
        Me.lblWaitTimeAfterInitialAbortDesc.TabIndex = 245
        Me.lblWaitTimeAfterInitialAbortDesc.Text = "The time after an aborted test before allowing the user to attempt another test."
        '
        'lblWaitTimeAfterInitialAbort
        '
        Me.lblWaitTimeAfterInitialAbort.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWaitTimeAfterInitialAbort.Location = New System.Drawing.Point(18, 313)
        Me.lblWaitTimeAfterInitialAbort.Name = "lblWaitTimeAfterInitialAbort"
        Me.lblWaitTimeAfterInitialAbort.Size = New System.Drawing.Size(113, 32)
        Me.lblWaitTimeAfterInitialAbort.TabIndex = 244
        Me.lblWaitTimeAfterInitialAbort.Text = "WAIT TIME AFTER INITIAL ABORT"
        '
        'txtThirdLockoutTime
        '
        Me.txtThirdLockoutTime.Location = New System.Drawing.Point(565, 493)
        Me.txtThirdLockoutTime.Name = "txtThirdLockoutTime"
        Me.txtThirdLockoutTime.Size = New System.Drawing.Size(35, 20)
        Me.txtThirdLockoutTime.TabIndex = 242
        Me.txtThirdLockoutTime.Text = "2"
        '
        'Label133
        '
        Me.Label133.AutoSize = True
        Me.Label133.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label133.Location = New System.Drawing.Point(606, 496)
        Me.Label133.Name = "Label133"
        Me.Label133.Size = New System.Drawing.Size(26, 13)
        Me.Label133.TabIndex = 243
        Me.Label133.Text = "min"
        '
        'lblThirdLockoutTimeDesc
        '
        Me.lblThirdLockoutTimeDesc.Location = New System.Drawing.Point(208, 496)
        Me.lblThirdLockoutTimeDesc.Name = "lblThirdLockoutTimeDesc"
        Me.lblThirdLockoutTimeDesc.Size = New System.Drawing.Size(317, 32)
        Me.lblThirdLockoutTimeDesc.TabIndex = 241
        Me.lblThirdLockoutTimeDesc.Text = "The time after the third series of failed tests when the device will not accept a" & _
            " test or allow an engine start"
        '
        'lblThirdLockoutTime
        '
        Me.lblThirdLockoutTime.AutoSize = True
        Me.lblThirdLockoutTime.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblThirdLockoutTime.Location = New System.Drawing.Point(18, 498)
        Me.lblThirdLockoutTime.Name = "lblThirdLockoutTime"
        Me.lblThirdLockoutTime.Size = New System.Drawing.Size(136, 15)
        Me.lblThirdLockoutTime.TabIndex = 240
        Me.lblThirdLockoutTime.Text = "THIRD LOCKOUT TIME"
        '
        'txtSecondLockoutTime
        '
        Me.txtSecondLockoutTime.Location = New System.Drawing.Point(565, 459)
        Me.txtSecondLockoutTime.Name = "txtSecondLockoutTime"
        Me.txtSecondLockoutTime.Size = New System.Drawing.Size(35, 20)
        Me.txtSecondLockoutTime.TabIndex = 238
        Me.txtSecondLockoutTime.Text = "2"
        '
        'Label130
        '
        Me.Label130.AutoSize = True
        Me.Label130.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label130.Location = New System.Drawing.Point(606, 462)
        Me.Label130.Name = "Label130"
        Me.Label130.Size = New System.Drawing.Size(26, 13)
        Me.Label130.TabIndex = 239
        Me.Label130.Text = "min"
        '
        'lblSecondLockoutTimeDesc
        '
        Me.lblSecondLockoutTimeDesc.Location = New System.Drawing.Point(208, 462)
        Me.lblSecondLockoutTimeDesc.Name = "lblSecondLockoutTimeDesc"
        Me.lblSecondLockoutTimeDesc.Size = New System.Drawing.Size(317, 32)
        Me.lblSecondLockoutTimeDesc.TabIndex = 237
        Me.lblSecondLockoutTimeDesc.Text = "The time after the second series of failed tests when the device will not accept " & _
            "a test or allow an engine start"
        '
        'lblSecondLockoutTime
        '
        Me.lblSecondLockoutTime.AutoSize = True
        Me.lblSecondLockoutTime.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSecondLockoutTime.Location = New System.Drawing.Point(18, 464)
        Me.lblSecondLockoutTime.Name = "lblSecondLockoutTime"
        Me.lblSecondLockoutTime.Size = New System.Drawing.Size(150, 15)
        Me.lblSecondLockoutTime.TabIndex = 236
        Me.lblSecondLockoutTime.Text = "SECOND LOCKOUT TIME"
        '
        'txtMaxCameraAttempts
        '
        Me.txtMaxCameraAttempts.Location = New System.Drawing.Point(565, 611)
        Me.txtMaxCameraAttempts.Name = "txtMaxCameraAttempts"
        Me.txtMaxCameraAttempts.Size = New System.Drawing.Size(35, 20)
        Me.txtMaxCameraAttempts.TabIndex = 234
        Me.txtMaxCameraAttempts.Text = "3"
        '
        'txtSubsequentLockoutTime
        '
        Me.txtSubsequentLockoutTime.Location = New System.Drawing.Point(565, 529)
        Me.txtSubsequentLockoutTime.Name = "txtSubsequentLockoutTime"
        Me.txtSubsequentLockoutTime.Size = New System.Drawing.Size(35, 20)
        Me.txtSubsequentLockoutTime.TabIndex = 230
        Me.txtSubsequentLockoutTime.Text = "2"
        '
        'txtFirstLockoutTime
        '
        Me.txtFirstLockoutTime.Location = New System.Drawing.Point(565, 423)
        Me.txtFirstLockoutTime.Name = "txtFirstLockoutTime"
        Me.txtFirstLockoutTime.Size = New System.Drawing.Size(35, 20)
        Me.txtFirstLockoutTime.TabIndex = 226
        Me.txtFirstLockoutTime.Text = "2"
        '
        'txtWaitTimeAfterRetestFail
        '
        Me.txtWaitTimeAfterRetestFail.Location = New System.Drawing.Point(565, 385)
        Me.txtWaitTimeAfterRetestFail.Name = "txtWaitTimeAfterRetestFail"
        Me.txtWaitTimeAfterRetestFail.Size = New System.Drawing.Size(35, 20)
        Me.txtWaitTimeAfterRetestFail.TabIndex = 222
        Me.txtWaitTimeAfterRetestFail.Text = "45"
        '
        'txtWaitTimeAfterInitialFail
        '
        Me.txtWaitTimeAfterInitialFail.Location = New System.Drawing.Point(565, 349)
        Me.txtWaitTimeAfterInitialFail.Name = "txtWaitTimeAfterInitialFail"
        Me.txtWaitTimeAfterInitialFail.Size = New System.Drawing.Size(35, 20)
        Me.txtWaitTimeAfterInitialFail.TabIndex = 218
        Me.txtWaitTimeAfterInitialFail.Text = "45"
        '
        'txtMaxAborts
        '
        Me.txtMaxAborts.Location = New System.Drawing.Point(565, 245)
        Me.txtMaxAborts.Name = "txtMaxAborts"
        Me.txtMaxAborts.Size = New System.Drawing.Size(35, 20)
        Me.txtMaxAborts.TabIndex = 214
        Me.txtMaxAborts.Text = "3"
        '
        'txtMaxAttempts
        '
        Me.txtMaxAttempts.Location = New System.Drawing.Point(565, 208)
        Me.txtMaxAttempts.Name = "txtMaxAttempts"
        Me.txtMaxAttempts.Size = New System.Drawing.Size(35, 20)
        Me.txtMaxAttempts.TabIndex = 210
        Me.txtMaxAttempts.Text = "3"
        '
        'txtMaxLockouts
        '
        Me.txtMaxLockouts.Location = New System.Drawing.Point(565, 172)
        Me.txtMaxLockouts.Name = "txtMaxLockouts"
        Me.txtMaxLockouts.Size = New System.Drawing.Size(35, 20)
        Me.txtMaxLockouts.TabIndex = 207
        Me.txtMaxLockouts.Text = "2"
        '
        'txtMaxHighBracs
        '
        Me.txtMaxHighBracs.Location = New System.Drawing.Point(565, 137)
        Me.txtMaxHighBracs.Name = "txtMaxHighBracs"
        Me.txtMaxHighBracs.Size = New System.Drawing.Size(35, 20)
        Me.txtMaxHighBracs.TabIndex = 204
        Me.txtMaxHighBracs.Text = "1"
        '
        'txtHighBracLockoutTime
        '
        Me.txtHighBracLockoutTime.Location = New System.Drawing.Point(565, 104)
        Me.txtHighBracLockoutTime.Name = "txtHighBracLockoutTime"
        Me.txtHighBracLockoutTime.Size = New System.Drawing.Size(35, 20)
        Me.txtHighBracLockoutTime.TabIndex = 200
        Me.txtHighBracLockoutTime.Text = "5"
        '
        'Label53
        '
        Me.Label53.AutoSize = True
        Me.Label53.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label53.Location = New System.Drawing.Point(606, 618)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(56, 13)
        Me.Label53.TabIndex = 235
        Me.Label53.Text = "Attempts"
        '
        'lblMaxCameraAttemptsDesc
        '
        Me.lblMaxCameraAttemptsDesc.Location = New System.Drawing.Point(208, 615)
        Me.lblMaxCameraAttemptsDesc.Name = "lblMaxCameraAttemptsDesc"
        Me.lblMaxCameraAttemptsDesc.Size = New System.Drawing.Size(330, 32)
        Me.lblMaxCameraAttemptsDesc.TabIndex = 233
        Me.lblMaxCameraAttemptsDesc.Text = "The number of consecutive camera aborts/attempts allowed before the Interlock wil" & _
            "l fail the Camera sensor."
        '
        'lblMaxCameraAttempts
        '
        Me.lblMaxCameraAttempts.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMaxCameraAttempts.Location = New System.Drawing.Point(18, 612)
        Me.lblMaxCameraAttempts.Name = "lblMaxCameraAttempts"
        Me.lblMaxCameraAttempts.Size = New System.Drawing.Size(152, 32)
        Me.lblMaxCameraAttempts.TabIndex = 232
        Me.lblMaxCameraAttempts.Text = "MAXIMUM CAMERA ATTEMPTS"
        '
        'Label52
        '
        Me.Label52.AutoSize = True
        Me.Label52.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label52.Location = New System.Drawing.Point(606, 532)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(26, 13)
        Me.Label52.TabIndex = 231
        Me.Label52.Text = "min"
        '
        'lblSubsequentLockoutTimeDesc
        '
        Me.lblSubsequentLockoutTimeDesc.Location = New System.Drawing.Point(208, 532)
        Me.lblSubsequentLockoutTimeDesc.Name = "lblSubsequentLockoutTimeDesc"
        Me.lblSubsequentLockoutTimeDesc.Size = New System.Drawing.Size(330, 32)
        Me.lblSubsequentLockoutTimeDesc.TabIndex = 229
        Me.lblSubsequentLockoutTimeDesc.Text = "The time after all sequential series of failed tests when the device will not acc" & _
            "ept a test or allow an engine start."
        '
        'lblSubsequentLockoutTime
        '
        Me.lblSubsequentLockoutTime.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSubsequentLockoutTime.Location = New System.Drawing.Point(18, 529)
        Me.lblSubsequentLockoutTime.Name = "lblSubsequentLockoutTime"
        Me.lblSubsequentLockoutTime.Size = New System.Drawing.Size(152, 32)
        Me.lblSubsequentLockoutTime.TabIndex = 228
        Me.lblSubsequentLockoutTime.Text = "SUBSEQUENT LOCKOUT TIME"
        '
        'Label49
        '
        Me.Label49.AutoSize = True
        Me.Label49.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label49.Location = New System.Drawing.Point(606, 426)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(26, 13)
        Me.Label49.TabIndex = 227
        Me.Label49.Text = "min"
        '
        'lblFirstLockoutTimeDesc
        '
        Me.lblFirstLockoutTimeDesc.Location = New System.Drawing.Point(208, 426)
        Me.lblFirstLockoutTimeDesc.Name = "lblFirstLockoutTimeDesc"
        Me.lblFirstLockoutTimeDesc.Size = New System.Drawing.Size(317, 32)
        Me.lblFirstLockoutTimeDesc.TabIndex = 225
        Me.lblFirstLockoutTimeDesc.Text = "The time after the first series of failed tests when the device will not accept a" & _
            " test or allow an engine start"
        '
        'lblFirstLockoutTime
        '
        Me.lblFirstLockoutTime.AutoSize = True
        Me.lblFirstLockoutTime.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFirstLockoutTime.Location = New System.Drawing.Point(18, 428)
        Me.lblFirstLockoutTime.Name = "lblFirstLockoutTime"
        Me.lblFirstLockoutTime.Size = New System.Drawing.Size(133, 15)
        Me.lblFirstLockoutTime.TabIndex = 224
        Me.lblFirstLockoutTime.Text = "FIRST LOCKOUT TIME"
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label46.Location = New System.Drawing.Point(606, 388)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(27, 13)
        Me.Label46.TabIndex = 223
        Me.Label46.Text = "sec"
        '
        'lblWaitTimeAfterRetestFailDesc
        '
        Me.lblWaitTimeAfterRetestFailDesc.Location = New System.Drawing.Point(208, 388)
        Me.lblWaitTimeAfterRetestFailDesc.Name = "lblWaitTimeAfterRetestFailDesc"
        Me.lblWaitTimeAfterRetestFailDesc.Size = New System.Drawing.Size(317, 32)
        Me.lblWaitTimeAfterRetestFailDesc.TabIndex = 221
        Me.lblWaitTimeAfterRetestFailDesc.Text = "The time after a failed retest finishes before allowing the user to attempt anothe" & _
            "r test."
        '
        'lblWaitTimeAfterRetestFail
        '
        Me.lblWaitTimeAfterRetestFail.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWaitTimeAfterRetestFail.Location = New System.Drawing.Point(18, 385)
        Me.lblWaitTimeAfterRetestFail.Name = "lblWaitTimeAfterRetestFail"
        Me.lblWaitTimeAfterRetestFail.Size = New System.Drawing.Size(113, 32)
        Me.lblWaitTimeAfterRetestFail.TabIndex = 220
        Me.lblWaitTimeAfterRetestFail.Text = "WAIT TIME AFTER RETEST FAIL"
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label44.Location = New System.Drawing.Point(606, 352)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(27, 13)
        Me.Label44.TabIndex = 219
        Me.Label44.Text = "sec"
        '
        'lblWaitTimeAfterInitialFailDesc
        '
        Me.lblWaitTimeAfterInitialFailDesc.Location = New System.Drawing.Point(208, 352)
        Me.lblWaitTimeAfterInitialFailDesc.Name = "lblWaitTimeAfterInitialFailDesc"
        Me.lblWaitTimeAfterInitialFailDesc.Size = New System.Drawing.Size(317, 32)
        Me.lblWaitTimeAfterInitialFailDesc.TabIndex = 217
        Me.lblWaitTimeAfterInitialFailDesc.Text = "The time after a failed test finishes with the engine off, before allowing the use" & _
            "r to attempt another test."
        '
        'lblWaitTimeAfterInitialFail
        '
        Me.lblWaitTimeAfterInitialFail.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWaitTimeAfterInitialFail.Location = New System.Drawing.Point(18, 349)
        Me.lblWaitTimeAfterInitialFail.Name = "lblWaitTimeAfterInitialFail"
        Me.lblWaitTimeAfterInitialFail.Size = New System.Drawing.Size(113, 32)
        Me.lblWaitTimeAfterInitialFail.TabIndex = 216
        Me.lblWaitTimeAfterInitialFail.Text = "WAIT TIME AFTER INITIAL FAIL"
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label40.Location = New System.Drawing.Point(606, 248)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(43, 13)
        Me.Label40.TabIndex = 215
        Me.Label40.Text = "Aborts"
        '
        'lblMaxAbortsDesc
        '
        Me.lblMaxAbortsDesc.Location = New System.Drawing.Point(208, 245)
        Me.lblMaxAbortsDesc.Name = "lblMaxAbortsDesc"
        Me.lblMaxAbortsDesc.Size = New System.Drawing.Size(328, 33)
        Me.lblMaxAbortsDesc.TabIndex = 213
        Me.lblMaxAbortsDesc.Text = "The number of consecutive aborts allowed before the interlock will enter temporar" & _
            "y Wait. The Wait light will flash during this time."
        '
        'lblMaxAborts
        '
        Me.lblMaxAborts.AutoSize = True
        Me.lblMaxAborts.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMaxAborts.Location = New System.Drawing.Point(18, 245)
        Me.lblMaxAborts.Name = "lblMaxAborts"
        Me.lblMaxAborts.Size = New System.Drawing.Size(118, 15)
        Me.lblMaxAborts.TabIndex = 212
        Me.lblMaxAborts.Text = "MAXIMUM ABORTS"
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label38.Location = New System.Drawing.Point(606, 211)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(56, 13)
        Me.Label38.TabIndex = 211
        Me.Label38.Text = "Attempts"
        '
        'lblMaxAttemptsDesc
        '
        Me.lblMaxAttemptsDesc.Location = New System.Drawing.Point(208, 209)
        Me.lblMaxAttemptsDesc.Name = "lblMaxAttemptsDesc"
        Me.lblMaxAttemptsDesc.Size = New System.Drawing.Size(317, 32)
        Me.lblMaxAttemptsDesc.TabIndex = 209
        Me.lblMaxAttemptsDesc.Text = "The number of failed tests allowed before the interlock will enter the temporary " & _
            "lockout state."
        '
        'lblMaxAttempts
        '
        Me.lblMaxAttempts.AutoSize = True
        Me.lblMaxAttempts.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMaxAttempts.Location = New System.Drawing.Point(18, 209)
        Me.lblMaxAttempts.Name = "lblMaxAttempts"
        Me.lblMaxAttempts.Size = New System.Drawing.Size(133, 15)
        Me.lblMaxAttempts.TabIndex = 208
        Me.lblMaxAttempts.Text = "MAXIMUM ATTEMPTS"
        '
        'lblMaxLockoutsDesc
        '
        Me.lblMaxLockoutsDesc.Location = New System.Drawing.Point(208, 172)
        Me.lblMaxLockoutsDesc.Name = "lblMaxLockoutsDesc"
        Me.lblMaxLockoutsDesc.Size = New System.Drawing.Size(328, 32)
        Me.lblMaxLockoutsDesc.TabIndex = 206
        Me.lblMaxLockoutsDesc.Text = "The number of lockouts allowed in a monitoring periods before the interlock recor" & _
            "ds a lockout violation (Lockout Violation must be ON)"
        '
        'lblMaxLockouts
        '
        Me.lblMaxLockouts.AutoSize = True
        Me.lblMaxLockouts.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMaxLockouts.Location = New System.Drawing.Point(18, 172)
        Me.lblMaxLockouts.Name = "lblMaxLockouts"
        Me.lblMaxLockouts.Size = New System.Drawing.Size(135, 15)
        Me.lblMaxLockouts.TabIndex = 205
        Me.lblMaxLockouts.Text = "MAXIMUM LOCKOUTS"
        '
        'lblMaxHighBracsTempLockDesc
        '
        Me.lblMaxHighBracsTempLockDesc.Location = New System.Drawing.Point(208, 137)
        Me.lblMaxHighBracsTempLockDesc.Name = "lblMaxHighBracsTempLockDesc"
        Me.lblMaxHighBracsTempLockDesc.Size = New System.Drawing.Size(317, 32)
        Me.lblMaxHighBracsTempLockDesc.TabIndex = 203
        Me.lblMaxHighBracsTempLockDesc.Text = "The number of successive high BrAC allowed before the interlock goes into a high " & _
            "Lockout (High BrAC Lockout must be ON)"
        '
        'lblMaxHighBracsTempLock
        '
        Me.lblMaxHighBracsTempLock.AutoSize = True
        Me.lblMaxHighBracsTempLock.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMaxHighBracsTempLock.Location = New System.Drawing.Point(18, 142)
        Me.lblMaxHighBracsTempLock.Name = "lblMaxHighBracsTempLock"
        Me.lblMaxHighBracsTempLock.Size = New System.Drawing.Size(138, 15)
        Me.lblMaxHighBracsTempLock.TabIndex = 202
        Me.lblMaxHighBracsTempLock.Text = "MAXIMUM HIGH BrACS"
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label32.Location = New System.Drawing.Point(606, 111)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(26, 13)
        Me.Label32.TabIndex = 201
        Me.Label32.Text = "min"
        '
        'lblHighBracLockoutTimeDesc
        '
        Me.lblHighBracLockoutTimeDesc.Location = New System.Drawing.Point(208, 104)
        Me.lblHighBracLockoutTimeDesc.Name = "lblHighBracLockoutTimeDesc"
        Me.lblHighBracLockoutTimeDesc.Size = New System.Drawing.Size(328, 29)
        Me.lblHighBracLockoutTimeDesc.TabIndex = 199
        Me.lblHighBracLockoutTimeDesc.Text = "The time after a series of high BrAC tests when the device will not accept a test" & _
            " or allow an engine start."
        '
        'lblHighBracLockoutTime
        '
        Me.lblHighBracLockoutTime.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHighBracLockoutTime.Location = New System.Drawing.Point(18, 102)
        Me.lblHighBracLockoutTime.Name = "lblHighBracLockoutTime"
        Me.lblHighBracLockoutTime.Size = New System.Drawing.Size(127, 31)
        Me.lblHighBracLockoutTime.TabIndex = 198
        Me.lblHighBracLockoutTime.Text = "HIGH BrAC LOCKOUT TIME"
        '
        'chkHighBracLockout
        '
        Me.chkHighBracLockout.AutoSize = True
        Me.chkHighBracLockout.Checked = True
        Me.chkHighBracLockout.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkHighBracLockout.Location = New System.Drawing.Point(565, 74)
        Me.chkHighBracLockout.Name = "chkHighBracLockout"
        Me.chkHighBracLockout.Size = New System.Drawing.Size(15, 14)
        Me.chkHighBracLockout.TabIndex = 197
        Me.chkHighBracLockout.UseVisualStyleBackColor = True
        '
        'lblHighBracLockoutdDesc
        '
        Me.lblHighBracLockoutdDesc.Location = New System.Drawing.Point(208, 72)
        Me.lblHighBracLockoutdDesc.Name = "lblHighBracLockoutdDesc"
        Me.lblHighBracLockoutdDesc.Size = New System.Drawing.Size(317, 32)
        Me.lblHighBracLockoutdDesc.TabIndex = 196
        Me.lblHighBracLockoutdDesc.Text = "Causes an extended lockout in the event of a specified number of sequential high " & _
            "BrAC tests"
        '
        'lblHighBracLockout
        '
        Me.lblHighBracLockout.AutoSize = True
        Me.lblHighBracLockout.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHighBracLockout.Location = New System.Drawing.Point(18, 72)
        Me.lblHighBracLockout.Name = "lblHighBracLockout"
        Me.lblHighBracLockout.Size = New System.Drawing.Size(127, 15)
        Me.lblHighBracLockout.TabIndex = 195
        Me.lblHighBracLockout.Text = "HIGH BrAC LOCKOUT"
        '
        'lblValue5
        '
        Me.lblValue5.AutoSize = True
        Me.lblValue5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblValue5.Location = New System.Drawing.Point(554, 49)
        Me.lblValue5.Name = "lblValue5"
        Me.lblValue5.Size = New System.Drawing.Size(66, 16)
        Me.lblValue5.TabIndex = 194
        Me.lblValue5.Text = "Value(s)"
        '
        'lblDescription5
        '
        Me.lblDescription5.AutoSize = True
        Me.lblDescription5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescription5.Location = New System.Drawing.Point(240, 49)
        Me.lblDescription5.Name = "lblDescription5"
        Me.lblDescription5.Size = New System.Drawing.Size(87, 16)
        Me.lblDescription5.TabIndex = 193
        Me.lblDescription5.Text = "Description"
        '
        'lblSetting5
        '
        Me.lblSetting5.AutoSize = True
        Me.lblSetting5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSetting5.Location = New System.Drawing.Point(18, 49)
        Me.lblSetting5.Name = "lblSetting5"
        Me.lblSetting5.Size = New System.Drawing.Size(56, 16)
        Me.lblSetting5.TabIndex = 192
        Me.lblSetting5.Text = "Setting"
        '
        'lblTemporaryLockout
        '
        Me.lblTemporaryLockout.AutoSize = True
        Me.lblTemporaryLockout.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTemporaryLockout.Location = New System.Drawing.Point(17, 16)
        Me.lblTemporaryLockout.Name = "lblTemporaryLockout"
        Me.lblTemporaryLockout.Size = New System.Drawing.Size(173, 24)
        Me.lblTemporaryLockout.TabIndex = 191
        Me.lblTemporaryLockout.Text = "Temporary Lockout"
        '
        'tabPageRetest
        '
        Me.tabPageRetest.AutoScroll = True
        Me.tabPageRetest.Controls.Add(Me.lblRunningRetest)
        Me.tabPageRetest.Controls.Add(Me.txtRetestAttemptViolation)
        Me.tabPageRetest.Controls.Add(Me.txtViolationRecordTimeRetest)
        Me.tabPageRetest.Controls.Add(Me.txtHornBlowTimeRetest)
        Me.tabPageRetest.Controls.Add(Me.txtSubsequentRetestFrom)
        Me.tabPageRetest.Controls.Add(Me.txtSubsequentRetestTo)
        Me.tabPageRetest.Controls.Add(Me.txt2ndRetestFrom)
        Me.tabPageRetest.Controls.Add(Me.txt2ndRetestTo)
        Me.tabPageRetest.Controls.Add(Me.txt1stRetestFrom)
        Me.tabPageRetest.Controls.Add(Me.txt1stRetestTo)
        Me.tabPageRetest.Controls.Add(Me.txtLouderToneTimeRetest)
        Me.tabPageRetest.Controls.Add(Me.lblRetestAttemptViolationDesc)
        Me.tabPageRetest.Controls.Add(Me.lblRetestAttemptViolation)
        Me.tabPageRetest.Controls.Add(Me.sec7)
        Me.tabPageRetest.Controls.Add(Me.lblViolationRecordTimeRetestDesc)
        Me.tabPageRetest.Controls.Add(Me.lblViolationRecordTimeRetest)
        Me.tabPageRetest.Controls.Add(Me.sec6)
        Me.tabPageRetest.Controls.Add(Me.lblHornBlowTimeRetestDesc)
        Me.tabPageRetest.Controls.Add(Me.lblHornBlowTimeRetest)
        Me.tabPageRetest.Controls.Add(Me.lblRepeatedRetest)
        Me.tabPageRetest.Controls.Add(Me.Label19)
        Me.tabPageRetest.Controls.Add(Me.lblmin6)
        Me.tabPageRetest.Controls.Add(Me.Label17)
        Me.tabPageRetest.Controls.Add(Me.lblmin5)
        Me.tabPageRetest.Controls.Add(Me.Label16)
        Me.tabPageRetest.Controls.Add(Me.lblmin)
        Me.tabPageRetest.Controls.Add(Me.lblSetting4)
        Me.tabPageRetest.Controls.Add(Me.lblDescription4)
        Me.tabPageRetest.Controls.Add(Me.lblValue4)
        Me.tabPageRetest.Controls.Add(Me.lbl1stRetest)
        Me.tabPageRetest.Controls.Add(Me.lbl1stRetestDesc)
        Me.tabPageRetest.Controls.Add(Me.lbl2ndRetest)
        Me.tabPageRetest.Controls.Add(Me.lbl2ndRetestDesc)
        Me.tabPageRetest.Controls.Add(Me.lblSubsequentRetest)
        Me.tabPageRetest.Controls.Add(Me.lblSubsequentRetestDesc)
        Me.tabPageRetest.Controls.Add(Me.chkRepeatedRetest)
        Me.tabPageRetest.Controls.Add(Me.lblRepeatedRetestDesc)
        Me.tabPageRetest.Controls.Add(Me.lblLouderToneTimeRetest)
        Me.tabPageRetest.Controls.Add(Me.lblLouderToneTimeRetestDesc)
        Me.tabPageRetest.Controls.Add(Me.sec5)
        Me.tabPageRetest.Location = New System.Drawing.Point(4, 22)
        Me.tabPageRetest.Name = "tabPageRetest"
        Me.tabPageRetest.Padding = New System.Windows.Forms.Padding(3)
        Me.tabPageRetest.Size = New System.Drawing.Size(879, 445)
        Me.tabPageRetest.TabIndex = 3
        Me.tabPageRetest.Text = "Retest"
        Me.tabPageRetest.UseVisualStyleBackColor = True
        '
        'lblRunningRetest
        '
        Me.lblRunningRetest.AutoSize = True
    End Sub

End Class
