Partial Class fOptions
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart6()

        lblRunLevelDesc.TabIndex = 313
        lblRunLevelDesc.Text = "The voltage level at which the engine is considered to be running. This feature wo" & _
            "rks in conjunction with the Ignition Switch and the Run Rise option."
        lblRunLevel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        lblRunLevel.Location = New System.Drawing.Point(31, 598)
        lblRunLevel.Name = "lblRunLevel"
        lblRunLevel.Size = New System.Drawing.Size(131, 40)
        lblRunLevel.TabIndex = 312
        lblRunLevel.Text = "RUN LEVEL"
        Label167.AutoSize = True
        Label167.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label167.Location = New System.Drawing.Point(643, 185)
        Label167.Name = "Label167"
        Label167.Size = New System.Drawing.Size(31, 13)
        Label167.TabIndex = 311
        Label167.Text = "sec."
        txtRelaySanctionViolation.Location = New System.Drawing.Point(602, 178)
        txtRelaySanctionViolation.Name = "txtRelaySanctionViolation"
        txtRelaySanctionViolation.Size = New System.Drawing.Size(35, 20)
        txtRelaySanctionViolation.TabIndex = 310
        txtRelaySanctionViolation.Text = "20"
        Label166.AutoSize = True
        Label166.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label166.Location = New System.Drawing.Point(643, 149)
        Label166.Name = "Label166"
        Label166.Size = New System.Drawing.Size(31, 13)
        Label166.TabIndex = 309
        Label166.Text = "sec."
        txtRelaySanctionHorn.Location = New System.Drawing.Point(602, 142)
        txtRelaySanctionHorn.Name = "txtRelaySanctionHorn"
        txtRelaySanctionHorn.Size = New System.Drawing.Size(35, 20)
        txtRelaySanctionHorn.TabIndex = 308
        txtRelaySanctionHorn.Text = "10"
        Label165.AutoSize = True
        Label165.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label165.Location = New System.Drawing.Point(643, 115)
        Label165.Name = "Label165"
        Label165.Size = New System.Drawing.Size(31, 13)
        Label165.TabIndex = 307
        Label165.Text = "sec."
        txtRelaySanctionTone.Location = New System.Drawing.Point(602, 108)
        txtRelaySanctionTone.Name = "txtRelaySanctionTone"
        txtRelaySanctionTone.Size = New System.Drawing.Size(35, 20)
        txtRelaySanctionTone.TabIndex = 306
        txtRelaySanctionTone.Text = "5"
        chkSanctionViolation.AutoSize = True
        chkSanctionViolation.Location = New System.Drawing.Point(570, 185)
        chkSanctionViolation.Name = "chkSanctionViolation"
        chkSanctionViolation.Size = New System.Drawing.Size(15, 14)
        chkSanctionViolation.TabIndex = 305
        chkSanctionViolation.UseVisualStyleBackColor = True
        lblSanctionViolation.AutoSize = True
        lblSanctionViolation.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        lblSanctionViolation.Location = New System.Drawing.Point(31, 183)
        lblSanctionViolation.Name = "lblSanctionViolation"
        lblSanctionViolation.Size = New System.Drawing.Size(131, 15)
        lblSanctionViolation.TabIndex = 303
        lblSanctionViolation.Text = "SANCTION VIOLATION"
        chkSanctionHorn.AutoSize = True
        chkSanctionHorn.Location = New System.Drawing.Point(570, 149)
        chkSanctionHorn.Name = "chkSanctionHorn"
        chkSanctionHorn.Size = New System.Drawing.Size(15, 14)
        chkSanctionHorn.TabIndex = 302
        chkSanctionHorn.UseVisualStyleBackColor = True
        lblSanctionHorn.AutoSize = True
        lblSanctionHorn.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        lblSanctionHorn.Location = New System.Drawing.Point(31, 147)
        lblSanctionHorn.Name = "lblSanctionHorn"
        lblSanctionHorn.Size = New System.Drawing.Size(106, 15)
        lblSanctionHorn.TabIndex = 300
        lblSanctionHorn.Text = "SANCTION HORN"
        chkSanctionTone.AutoSize = True
        chkSanctionTone.Location = New System.Drawing.Point(570, 115)
        chkSanctionTone.Name = "chkSanctionTone"
        chkSanctionTone.Size = New System.Drawing.Size(15, 14)
        chkSanctionTone.TabIndex = 299
        chkSanctionTone.UseVisualStyleBackColor = True
        lblSanctionTone.AutoSize = True
        lblSanctionTone.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        lblSanctionTone.Location = New System.Drawing.Point(31, 113)
        lblSanctionTone.Name = "lblSanctionTone"
        lblSanctionTone.Size = New System.Drawing.Size(103, 15)
        lblSanctionTone.TabIndex = 297
        lblSanctionTone.Text = "SANCTION TONE"
        Label124.AutoSize = True
        Label124.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label124.Location = New System.Drawing.Point(611, 477)
        Label124.Name = "Label124"
        Label124.Size = New System.Drawing.Size(26, 13)
        Label124.TabIndex = 296
        Label124.Text = "Hz."
        Label123.AutoSize = True
        Label123.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label123.Location = New System.Drawing.Point(611, 385)
        Label123.Name = "Label123"
        Label123.Size = New System.Drawing.Size(31, 13)
        Label123.TabIndex = 295
        Label123.Text = "sec."
        Label122.AutoSize = True
        Label122.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label122.Location = New System.Drawing.Point(611, 227)
        Label122.Name = "Label122"
        Label122.Size = New System.Drawing.Size(31, 13)
        Label122.TabIndex = 294
        Label122.Text = "sec."
        cbxRunDetect.FormattingEnabled = True
        cbxRunDetect.Items.AddRange(New Object() {"Voltage", "Tachometer", "Alternator"})
        cbxRunDetect.Location = New System.Drawing.Point(570, 429)
        cbxRunDetect.Name = "cbxRunDetect"
        cbxRunDetect.Size = New System.Drawing.Size(128, 21)
        cbxRunDetect.TabIndex = 293
        txtMinTachFreq.Location = New System.Drawing.Point(570, 470)
        txtMinTachFreq.Name = "txtMinTachFreq"
        txtMinTachFreq.Size = New System.Drawing.Size(35, 20)
        txtMinTachFreq.TabIndex = 292
        txtMinTachFreq.Text = "114"
        lblMinTachometerFrequencyDesc.Location = New System.Drawing.Point(202, 470)
        lblMinTachometerFrequencyDesc.Name = "lblMinTachometerFrequencyDesc"
        lblMinTachometerFrequencyDesc.Size = New System.Drawing.Size(331, 53)
        lblMinTachometerFrequencyDesc.TabIndex = 291
        lblMinTachometerFrequencyDesc.Text = "When Run Detect is set to Tachometer mode, this setting determines the threshold " & _
            "at which the engine is determined to be running or not."
        lblMinTachometerFrequency.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        lblMinTachometerFrequency.Location = New System.Drawing.Point(31, 468)
        lblMinTachometerFrequency.Name = "lblMinTachometerFrequency"
        lblMinTachometerFrequency.Size = New System.Drawing.Size(131, 40)
        lblMinTachometerFrequency.TabIndex = 290
        lblMinTachometerFrequency.Text = "MIN. TACHOMETER FREQUENCY"
        lblRunDetectDesc.Location = New System.Drawing.Point(202, 432)
        lblRunDetectDesc.Name = "lblRunDetectDesc"
        lblRunDetectDesc.Size = New System.Drawing.Size(331, 38)
        lblRunDetectDesc.TabIndex = 288
        lblRunDetectDesc.Text = "Determines the method by which the Interlock system will determine if the engine " & _
            "is runing."
        lblRunDetect.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        lblRunDetect.Location = New System.Drawing.Point(31, 430)
        lblRunDetect.Name = "lblRunDetect"
        lblRunDetect.Size = New System.Drawing.Size(131, 22)
        lblRunDetect.TabIndex = 287
        lblRunDetect.Text = "RUN DETECT"
        txtIdleProtectTime.Location = New System.Drawing.Point(570, 378)
        txtIdleProtectTime.Name = "txtIdleProtectTime"
        txtIdleProtectTime.Size = New System.Drawing.Size(35, 20)
        txtIdleProtectTime.TabIndex = 286
        txtIdleProtectTime.Text = "120"
        txtMaxHandsetDisconnectTime.Location = New System.Drawing.Point(570, 220)
        txtMaxHandsetDisconnectTime.Name = "txtMaxHandsetDisconnectTime"
        txtMaxHandsetDisconnectTime.Size = New System.Drawing.Size(35, 20)
        txtMaxHandsetDisconnectTime.TabIndex = 277
        txtMaxHandsetDisconnectTime.Text = "300"
        lblIdleProtectTimeDesc.Location = New System.Drawing.Point(202, 378)
        lblIdleProtectTimeDesc.Name = "lblIdleProtectTimeDesc"
        lblIdleProtectTimeDesc.Size = New System.Drawing.Size(331, 38)
        lblIdleProtectTimeDesc.TabIndex = 285
        lblIdleProtectTimeDesc.Text = "The amount of time the Idle Time Protect feature will last before a retest is req" & _
            "uired."
        lblIdleProtectTime.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        lblIdleProtectTime.Location = New System.Drawing.Point(31, 376)
        lblIdleProtectTime.Name = "lblIdleProtectTime"
        lblIdleProtectTime.Size = New System.Drawing.Size(131, 22)
        lblIdleProtectTime.TabIndex = 284
        lblIdleProtectTime.Text = "IDLE PROTECT TIME"
        chkItemTimeProtect.AutoSize = True
        chkItemTimeProtect.Location = New System.Drawing.Point(570, 324)
        chkItemTimeProtect.Name = "chkItemTimeProtect"
        chkItemTimeProtect.Size = New System.Drawing.Size(15, 14)
        chkItemTimeProtect.TabIndex = 283
        chkItemTimeProtect.UseVisualStyleBackColor = True
        lblItemTimeProtectDesc.Location = New System.Drawing.Point(202, 322)
        lblItemTimeProtectDesc.Name = "lblItemTimeProtectDesc"
        lblItemTimeProtectDesc.Size = New System.Drawing.Size(331, 46)
        lblItemTimeProtectDesc.TabIndex = 282
        lblItemTimeProtectDesc.Text = "Enables or disables Idle Time Protect feature in the relay. Allows commercial veh" & _
            "icles to remain running at idle for a set period of time without requiring runni" & _
            "ng retests."
        lblItemTimeProtect.AutoSize = True
        lblItemTimeProtect.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        lblItemTimeProtect.Location = New System.Drawing.Point(31, 322)
        lblItemTimeProtect.Name = "lblItemTimeProtect"
        lblItemTimeProtect.Size = New System.Drawing.Size(125, 15)
        lblItemTimeProtect.TabIndex = 281
        lblItemTimeProtect.Text = "IDLE TIME PROTECT"
        chkIdleProtect.AutoSize = True
        chkIdleProtect.Location = New System.Drawing.Point(570, 269)
        chkIdleProtect.Name = "chkIdleProtect"
        chkIdleProtect.Size = New System.Drawing.Size(15, 14)
        chkIdleProtect.TabIndex = 280
        chkIdleProtect.UseVisualStyleBackColor = True
        lblIdleProtectDesc.Location = New System.Drawing.Point(202, 267)
        lblIdleProtectDesc.Name = "lblIdleProtectDesc"
        lblIdleProtectDesc.Size = New System.Drawing.Size(331, 48)
        lblIdleProtectDesc.TabIndex = 279
        lblIdleProtectDesc.Text = "Enables or disables the Idle Protect feature in the relay. Allows commercial vehi" & _
            "cles to remain running at idle for extended periods of time without requiring ru" & _
            "nning retests."
        lblIdleProtect.AutoSize = True
        lblIdleProtect.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        lblIdleProtect.Location = New System.Drawing.Point(31, 267)
        lblIdleProtect.Name = "lblIdleProtect"
        lblIdleProtect.Size = New System.Drawing.Size(93, 15)
        lblIdleProtect.TabIndex = 278
        lblIdleProtect.Text = "IDLE PROTECT"
        lblMaxHandsetDisconnectTimeDesc.Location = New System.Drawing.Point(202, 220)
        lblMaxHandsetDisconnectTimeDesc.Name = "lblMaxHandsetDisconnectTimeDesc"
        lblMaxHandsetDisconnectTimeDesc.Size = New System.Drawing.Size(317, 47)
        lblMaxHandsetDisconnectTimeDesc.TabIndex = 276
        lblMaxHandsetDisconnectTimeDesc.Text = "Maximum amount of time the handset is allowed to be disconnected from the relay be" & _
            "fore sanctions are started."
        lblMaxHandsetDisconnectTime.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        lblMaxHandsetDisconnectTime.Location = New System.Drawing.Point(31, 218)
        lblMaxHandsetDisconnectTime.Name = "lblMaxHandsetDisconnectTime"
        lblMaxHandsetDisconnectTime.Size = New System.Drawing.Size(121, 34)
        lblMaxHandsetDisconnectTime.TabIndex = 275
        lblMaxHandsetDisconnectTime.Text = "MAX HANDSET DISCONNECT TIME"
        chkSpeaker.AutoSize = True
        chkSpeaker.Location = New System.Drawing.Point(570, 78)
        chkSpeaker.Name = "chkSpeaker"
        chkSpeaker.Size = New System.Drawing.Size(15, 14)
        chkSpeaker.TabIndex = 274
        chkSpeaker.UseVisualStyleBackColor = True
        lblSpeakerDesc.Location = New System.Drawing.Point(202, 76)
        lblSpeakerDesc.Name = "lblSpeakerDesc"
        lblSpeakerDesc.Size = New System.Drawing.Size(317, 28)
        lblSpeakerDesc.TabIndex = 273
        lblSpeakerDesc.Text = "Enables or disables the relay module's internal speaker."
        lblSpeaker.AutoSize = True
        lblSpeaker.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        lblSpeaker.Location = New System.Drawing.Point(31, 76)
        lblSpeaker.Name = "lblSpeaker"
        lblSpeaker.Size = New System.Drawing.Size(63, 15)
        lblSpeaker.TabIndex = 272
        lblSpeaker.Text = "SPEAKER"
        lblRelay.AutoSize = True
        lblRelay.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        lblRelay.Location = New System.Drawing.Point(20, 14)
        lblRelay.Name = "lblRelay"
        lblRelay.Size = New System.Drawing.Size(57, 24)
        lblRelay.TabIndex = 268
        lblRelay.Text = "Relay"
        lblSetting11.AutoSize = True
        lblSetting11.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        lblSetting11.Location = New System.Drawing.Point(31, 48)
        lblSetting11.Name = "lblSetting11"
        lblSetting11.Size = New System.Drawing.Size(56, 16)
        lblSetting11.TabIndex = 269
        lblSetting11.Text = "Setting"
        lblDescription11.AutoSize = True
        lblDescription11.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        lblDescription11.Location = New System.Drawing.Point(253, 48)
        lblDescription11.Name = "lblDescription11"
        lblDescription11.Size = New System.Drawing.Size(87, 16)
        lblDescription11.TabIndex = 270
        lblDescription11.Text = "Description"
        lblValues11.AutoSize = True
        lblValues11.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        lblValues11.Location = New System.Drawing.Point(567, 48)
        lblValues11.Name = "lblValues11"
        lblValues11.Size = New System.Drawing.Size(66, 16)
        lblValues11.TabIndex = 271
        lblValues11.Text = "Value(s)"
        lblSanctionViolationDesc.Location = New System.Drawing.Point(202, 183)
        lblSanctionViolationDesc.Name = "lblSanctionViolationDesc"
        lblSanctionViolationDesc.Size = New System.Drawing.Size(317, 57)
        lblSanctionViolationDesc.TabIndex = 304
        lblSanctionViolationDesc.Text = "Enables or disables the relay module's running retest refused violation sanction " & _
            "timer."
        lblSanctionHornDesc.Location = New System.Drawing.Point(202, 147)
        lblSanctionHornDesc.Name = "lblSanctionHornDesc"
        lblSanctionHornDesc.Size = New System.Drawing.Size(317, 57)
        lblSanctionHornDesc.TabIndex = 301
        lblSanctionHornDesc.Text = "Enables or disables the relay module's running retest refused horn sanction timer" & _
            "."
        lblSanctionToneDesc.Location = New System.Drawing.Point(202, 113)
        lblSanctionToneDesc.Name = "lblSanctionToneDesc"
        lblSanctionToneDesc.Size = New System.Drawing.Size(317, 57)
        lblSanctionToneDesc.TabIndex = 298
        lblSanctionToneDesc.Text = "Enables or disables the relay module's running retest refused tone sanction timer" & _
            "."
        Me.tabPageCamera.Controls.Add(Me.lblRetestRequestImageEnabled)
        Me.tabPageCamera.Controls.Add(Me.chkRrtRequestImage)
        Me.tabPageCamera.Controls.Add(Me.lblRetestRequestImageEnabledDesc)
        Me.tabPageCamera.Controls.Add(Me.chkTrackRetest)
        Me.tabPageCamera.Controls.Add(Me.lblTrackRetestDesc)
        Me.tabPageCamera.Controls.Add(Me.lblTrackRetest)
        Me.tabPageCamera.Controls.Add(Me.chkTrackStartup)
        Me.tabPageCamera.Controls.Add(Me.lblTrackStartupDesc)
        Me.tabPageCamera.Controls.Add(Me.lblTrackStartup)
        Me.tabPageCamera.Controls.Add(Me.lblCamera)
        Me.tabPageCamera.Controls.Add(Me.lblSetting12)
        Me.tabPageCamera.Controls.Add(Me.lblDescription12)
        Me.tabPageCamera.Controls.Add(Me.lblValues12)
        Me.tabPageCamera.Location = New System.Drawing.Point(4, 22)
        Me.tabPageCamera.Name = "tabPageCamera"
        Me.tabPageCamera.Size = New System.Drawing.Size(879, 445)
        Me.tabPageCamera.TabIndex = 12
        Me.tabPageCamera.Text = "Camera"
        Me.tabPageCamera.UseVisualStyleBackColor = True
        'lblRetestRequestImageEnabled
        Me.lblRetestRequestImageEnabled.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRetestRequestImageEnabled.Location = New System.Drawing.Point(33, 156)
        Me.lblRetestRequestImageEnabled.Name = "lblRetestRequestImageEnabled"
        Me.lblRetestRequestImageEnabled.Size = New System.Drawing.Size(138, 31)
        Me.lblRetestRequestImageEnabled.TabIndex = 266
        Me.lblRetestRequestImageEnabled.Text = "RETEST REQUESTED IMAGE ENABLED"
        'chkRrtRequestImage
        Me.chkRrtRequestImage.AutoSize = True
        Me.chkRrtRequestImage.Location = New System.Drawing.Point(572, 164)
        Me.chkRrtRequestImage.Name = "chkRrtRequestImage"
        Me.chkRrtRequestImage.Size = New System.Drawing.Size(15, 14)
        Me.chkRrtRequestImage.TabIndex = 254
        Me.chkRrtRequestImage.UseVisualStyleBackColor = True
        'lblRetestRequestImageEnabledDesc
        Me.lblRetestRequestImageEnabledDesc.Location = New System.Drawing.Point(255, 163)
        Me.lblRetestRequestImageEnabledDesc.Name = "lblRetestRequestImageEnabledDesc"
        Me.lblRetestRequestImageEnabledDesc.Size = New System.Drawing.Size(280, 35)
        Me.lblRetestRequestImageEnabledDesc.TabIndex = 253
        Me.lblRetestRequestImageEnabledDesc.Text = "Enables or disables the camera from taking a picutre when the Retest Requested eve" & _
            "nt is recorded."
        'chkTrackRetest
        Me.chkTrackRetest.AutoSize = True
        Me.chkTrackRetest.Location = New System.Drawing.Point(572, 120)
        Me.chkTrackRetest.Name = "chkTrackRetest"
        Me.chkTrackRetest.Size = New System.Drawing.Size(15, 14)
        Me.chkTrackRetest.TabIndex = 251
        Me.chkTrackRetest.UseVisualStyleBackColor = True
        'lblTrackRetestDesc
        Me.lblTrackRetestDesc.Location = New System.Drawing.Point(255, 119)
        Me.lblTrackRetestDesc.Name = "lblTrackRetestDesc"
        Me.lblTrackRetestDesc.Size = New System.Drawing.Size(280, 24)
        Me.lblTrackRetestDesc.TabIndex = 250
        Me.lblTrackRetestDesc.Text = "Enables or disables target tracking during running retests."
        'lblTrackRetest
        Me.lblTrackRetest.AutoSize = True
        Me.lblTrackRetest.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTrackRetest.Location = New System.Drawing.Point(33, 119)
        Me.lblTrackRetest.Name = "lblTrackRetest"
        Me.lblTrackRetest.Size = New System.Drawing.Size(96, 15)
        Me.lblTrackRetest.TabIndex = 249
        Me.lblTrackRetest.Text = "TRACK RETEST"
        'chkTrackStartup
        Me.chkTrackStartup.AutoSize = True
        Me.chkTrackStartup.Location = New System.Drawing.Point(572, 79)
        Me.chkTrackStartup.Name = "chkTrackStartup"
        Me.chkTrackStartup.Size = New System.Drawing.Size(15, 14)
        Me.chkTrackStartup.TabIndex = 248
        Me.chkTrackStartup.UseVisualStyleBackColor = True
        'lblTrackStartupDesc
        Me.lblTrackStartupDesc.Location = New System.Drawing.Point(255, 77)
        Me.lblTrackStartupDesc.Name = "lblTrackStartupDesc"
        Me.lblTrackStartupDesc.Size = New System.Drawing.Size(280, 31)
        Me.lblTrackStartupDesc.TabIndex = 247
        Me.lblTrackStartupDesc.Text = "Enables or disables target tracking during vehicle startup tests."
        'lblTrackStartup
        Me.lblTrackStartup.AutoSize = True
        Me.lblTrackStartup.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTrackStartup.Location = New System.Drawing.Point(33, 77)
        Me.lblTrackStartup.Name = "lblTrackStartup"
        Me.lblTrackStartup.Size = New System.Drawing.Size(104, 15)
        Me.lblTrackStartup.TabIndex = 246
        Me.lblTrackStartup.Text = "TRACK STARTUP"
        'lblCamera
        Me.lblCamera.AutoSize = True
        Me.lblCamera.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCamera.Location = New System.Drawing.Point(22, 18)
        Me.lblCamera.Name = "lblCamera"
        Me.lblCamera.Size = New System.Drawing.Size(76, 24)
        Me.lblCamera.TabIndex = 242
        Me.lblCamera.Text = "Camera"
        'lblSetting12
        Me.lblSetting12.AutoSize = True
        Me.lblSetting12.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSetting12.Location = New System.Drawing.Point(33, 52)
        Me.lblSetting12.Name = "lblSetting12"
        Me.lblSetting12.Size = New System.Drawing.Size(56, 16)
        Me.lblSetting12.TabIndex = 243
        Me.lblSetting12.Text = "Setting"
        'lblDescription12
        Me.lblDescription12.AutoSize = True
        Me.lblDescription12.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescription12.Location = New System.Drawing.Point(255, 52)
        Me.lblDescription12.Name = "lblDescription12"
        Me.lblDescription12.Size = New System.Drawing.Size(87, 16)
        Me.lblDescription12.TabIndex = 244
        Me.lblDescription12.Text = "Description"
        'lblValues12
        Me.lblValues12.AutoSize = True
        Me.lblValues12.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblValues12.Location = New System.Drawing.Point(569, 52)
        Me.lblValues12.Name = "lblValues12"
        Me.lblValues12.Size = New System.Drawing.Size(66, 16)
        Me.lblValues12.TabIndex = 245
        Me.lblValues12.Text = "Value(s)"
        'tabPageProgramTest
        Me.tabPageProgramTest.Controls.Add(Me.GroupBox6)
        Me.tabPageProgramTest.Controls.Add(Me.chkProgramTest6)
        Me.tabPageProgramTest.Controls.Add(Me.GroupBox5)
        Me.tabPageProgramTest.Controls.Add(Me.chkProgramTest5)
        Me.tabPageProgramTest.Controls.Add(Me.GroupBox4)
        Me.tabPageProgramTest.Controls.Add(Me.chkProgramTest4)
        Me.tabPageProgramTest.Controls.Add(Me.GroupBox3)
        Me.tabPageProgramTest.Controls.Add(Me.GroupBox2)
        Me.tabPageProgramTest.Controls.Add(Me.GroupBox1)
        Me.tabPageProgramTest.Controls.Add(Me.chkProgramTest3)
        Me.tabPageProgramTest.Controls.Add(Me.chkProgramTest2)
        Me.tabPageProgramTest.Controls.Add(Me.chkProgramTest1)
        Me.tabPageProgramTest.Controls.Add(Me.lblProgramTimes)
        Me.tabPageProgramTest.Location = New System.Drawing.Point(4, 22)
        Me.tabPageProgramTest.Name = "tabPageProgramTest"
        Me.tabPageProgramTest.Size = New System.Drawing.Size(879, 445)
        Me.tabPageProgramTest.TabIndex = 13
        Me.tabPageProgramTest.Text = "Program Test"
        Me.tabPageProgramTest.UseVisualStyleBackColor = True
        'GroupBox6
        Me.GroupBox6.Controls.Add(Me.dtProgTime6)
        Me.GroupBox6.Controls.Add(Me.chkSunday6)
        Me.GroupBox6.Controls.Add(Me.chkSaturday6)
        Me.GroupBox6.Controls.Add(Me.chkFriday6)
        Me.GroupBox6.Controls.Add(Me.chkThursday6)
        Me.GroupBox6.Controls.Add(Me.chkWednesday6)
        Me.GroupBox6.Controls.Add(Me.chkTuesday6)
        Me.GroupBox6.Controls.Add(Me.chkMonday6)
        Me.GroupBox6.Controls.Add(Me.lblProgMin6)
        Me.GroupBox6.Controls.Add(Me.txtWindow6)
        Me.GroupBox6.Controls.Add(Me.lblWindow6)
        Me.GroupBox6.Location = New System.Drawing.Point(678, 79)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(124, 237)
        Me.GroupBox6.TabIndex = 99
        Me.GroupBox6.TabStop = False
        'dtProgTime6
        Me.dtProgTime6.CustomFormat = """hh:mm tt"""
        Me.dtProgTime6.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.dtProgTime6.Location = New System.Drawing.Point(6, 20)
        Me.dtProgTime6.Name = "dtProgTime6"
        Me.dtProgTime6.ShowUpDown = True
        Me.dtProgTime6.Size = New System.Drawing.Size(95, 20)
        Me.dtProgTime6.TabIndex = 258
        'chkSunday6
        Me.chkSunday6.AutoSize = True
        Me.chkSunday6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSunday6.Location = New System.Drawing.Point(6, 209)
        Me.chkSunday6.Name = "chkSunday6"
        Me.chkSunday6.Size = New System.Drawing.Size(68, 17)
        Me.chkSunday6.TabIndex = 42
        Me.chkSunday6.Text = "Sunday"
        Me.chkSunday6.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkSunday6.UseVisualStyleBackColor = True
        'chkSaturday6
        Me.chkSaturday6.AutoSize = True
        Me.chkSaturday6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSaturday6.Location = New System.Drawing.Point(6, 186)
        Me.chkSaturday6.Name = "chkSaturday6"
        Me.chkSaturday6.Size = New System.Drawing.Size(76, 17)
        Me.chkSaturday6.TabIndex = 41
        Me.chkSaturday6.Text = "Saturday"
        Me.chkSaturday6.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkSaturday6.UseVisualStyleBackColor = True
        'chkFriday6
        Me.chkFriday6.AutoSize = True
        Me.chkFriday6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkFriday6.Location = New System.Drawing.Point(6, 163)
        Me.chkFriday6.Name = "chkFriday6"
        Me.chkFriday6.Size = New System.Drawing.Size(60, 17)
        Me.chkFriday6.TabIndex = 40
        Me.chkFriday6.Text = "Friday"
        Me.chkFriday6.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkFriday6.UseVisualStyleBackColor = True
        'chkThursday6
        Me.chkThursday6.AutoSize = True
        Me.chkThursday6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkThursday6.Location = New System.Drawing.Point(6, 140)
        Me.chkThursday6.Name = "chkThursday6"
        Me.chkThursday6.Size = New System.Drawing.Size(78, 17)
        Me.chkThursday6.TabIndex = 39
        Me.chkThursday6.Text = "Thursday"
        Me.chkThursday6.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkThursday6.UseVisualStyleBackColor = True
        'chkWednesday6
        Me.chkWednesday6.AutoSize = True
        Me.chkWednesday6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkWednesday6.Location = New System.Drawing.Point(6, 117)
        Me.chkWednesday6.Name = "chkWednesday6"
        Me.chkWednesday6.Size = New System.Drawing.Size(92, 17)
        Me.chkWednesday6.TabIndex = 38
        Me.chkWednesday6.Text = "Wednesday"
        Me.chkWednesday6.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkWednesday6.UseVisualStyleBackColor = True
        'chkTuesday6
        Me.chkTuesday6.AutoSize = True
        Me.chkTuesday6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkTuesday6.Location = New System.Drawing.Point(6, 94)
        Me.chkTuesday6.Name = "chkTuesday6"
        Me.chkTuesday6.Size = New System.Drawing.Size(74, 17)
        Me.chkTuesday6.TabIndex = 37
        Me.chkTuesday6.Text = "Tuesday"
        Me.chkTuesday6.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkTuesday6.UseVisualStyleBackColor = True
        'chkMonday6
        Me.chkMonday6.AutoSize = True
        Me.chkMonday6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkMonday6.Location = New System.Drawing.Point(6, 71)
        Me.chkMonday6.Name = "chkMonday6"
        Me.chkMonday6.Size = New System.Drawing.Size(70, 17)
        Me.chkMonday6.TabIndex = 36
        Me.chkMonday6.Text = "Monday"
        Me.chkMonday6.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkMonday6.UseVisualStyleBackColor = True
        'lblProgMin6
        Me.lblProgMin6.AutoSize = True
        Me.lblProgMin6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProgMin6.Location = New System.Drawing.Point(94, 52)
        Me.lblProgMin6.Name = "lblProgMin6"
        Me.lblProgMin6.Size = New System.Drawing.Size(26, 13)
        Me.lblProgMin6.TabIndex = 35
        Me.lblProgMin6.Text = "min"
        'txtWindow6
        Me.txtWindow6.Location = New System.Drawing.Point(56, 45)
        Me.txtWindow6.Name = "txtWindow6"
        Me.txtWindow6.Size = New System.Drawing.Size(35, 20)
        Me.txtWindow6.TabIndex = 26
        Me.txtWindow6.Text = "10"
        'lblWindow6
        Me.lblWindow6.AutoSize = True
        Me.lblWindow6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWindow6.Location = New System.Drawing.Point(3, 52)
        Me.lblWindow6.Name = "lblWindow6"
        Me.lblWindow6.Size = New System.Drawing.Size(52, 13)
        Me.lblWindow6.TabIndex = 25
        Me.lblWindow6.Text = "Window"
        'chkProgramTest6
        Me.chkProgramTest6.AutoSize = True
        Me.chkProgramTest6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkProgramTest6.Location = New System.Drawing.Point(678, 56)
        Me.chkProgramTest6.Name = "chkProgramTest6"
        Me.chkProgramTest6.Size = New System.Drawing.Size(87, 17)
        Me.chkProgramTest6.TabIndex = 98
        Me.chkProgramTest6.Text = "Enable 6th"
        Me.chkProgramTest6.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkProgramTest6.UseVisualStyleBackColor = True
        'GroupBox5
        Me.GroupBox5.Controls.Add(Me.dtProgTime5)
        Me.GroupBox5.Controls.Add(Me.chkSunday5)
        Me.GroupBox5.Controls.Add(Me.chkSaturday5)
        Me.GroupBox5.Controls.Add(Me.chkFriday5)
        Me.GroupBox5.Controls.Add(Me.chkThursday5)
        Me.GroupBox5.Controls.Add(Me.chkWednesday5)
        Me.GroupBox5.Controls.Add(Me.chkTuesday5)
        Me.GroupBox5.Controls.Add(Me.chkMonday5)
        Me.GroupBox5.Controls.Add(Me.lblProgMin5)
        Me.GroupBox5.Controls.Add(Me.txtWindow5)
        Me.GroupBox5.Controls.Add(Me.lblWindow5)
        Me.GroupBox5.Location = New System.Drawing.Point(546, 79)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(124, 237)
        Me.GroupBox5.TabIndex = 97
        Me.GroupBox5.TabStop = False
        'dtProgTime5
        Me.dtProgTime5.CustomFormat = """hh:mm tt"""
        Me.dtProgTime5.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.dtProgTime5.Location = New System.Drawing.Point(6, 20)
        Me.dtProgTime5.Name = "dtProgTime5"
        Me.dtProgTime5.ShowUpDown = True
        Me.dtProgTime5.Size = New System.Drawing.Size(95, 20)
        Me.dtProgTime5.TabIndex = 258
        'chkSunday5
        Me.chkSunday5.AutoSize = True
        Me.chkSunday5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSunday5.Location = New System.Drawing.Point(6, 209)
        Me.chkSunday5.Name = "chkSunday5"
        Me.chkSunday5.Size = New System.Drawing.Size(68, 17)
        Me.chkSunday5.TabIndex = 42
        Me.chkSunday5.Text = "Sunday"
        Me.chkSunday5.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkSunday5.UseVisualStyleBackColor = True
        'chkSaturday5
        Me.chkSaturday5.AutoSize = True
        Me.chkSaturday5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSaturday5.Location = New System.Drawing.Point(6, 186)
        Me.chkSaturday5.Name = "chkSaturday5"
        Me.chkSaturday5.Size = New System.Drawing.Size(76, 17)
        Me.chkSaturday5.TabIndex = 41
        Me.chkSaturday5.Text = "Saturday"
        Me.chkSaturday5.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkSaturday5.UseVisualStyleBackColor = True
        'chkFriday5
        Me.chkFriday5.AutoSize = True
        Me.chkFriday5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkFriday5.Location = New System.Drawing.Point(6, 163)
        Me.chkFriday5.Name = "chkFriday5"
        Me.chkFriday5.Size = New System.Drawing.Size(60, 17)
        Me.chkFriday5.TabIndex = 40
        Me.chkFriday5.Text = "Friday"
        Me.chkFriday5.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkFriday5.UseVisualStyleBackColor = True
        'chkThursday5
        Me.chkThursday5.AutoSize = True
        Me.chkThursday5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkThursday5.Location = New System.Drawing.Point(6, 140)
        Me.chkThursday5.Name = "chkThursday5"
        Me.chkThursday5.Size = New System.Drawing.Size(78, 17)
        Me.chkThursday5.TabIndex = 39
        Me.chkThursday5.Text = "Thursday"
        Me.chkThursday5.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkThursday5.UseVisualStyleBackColor = True
        'chkWednesday5
        Me.chkWednesday5.AutoSize = True
        Me.chkWednesday5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkWednesday5.Location = New System.Drawing.Point(6, 117)
        Me.chkWednesday5.Name = "chkWednesday5"
        Me.chkWednesday5.Size = New System.Drawing.Size(92, 17)
        Me.chkWednesday5.TabIndex = 38
        Me.chkWednesday5.Text = "Wednesday"
        Me.chkWednesday5.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkWednesday5.UseVisualStyleBackColor = True
        'chkTuesday5
        Me.chkTuesday5.AutoSize = True
        Me.chkTuesday5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkTuesday5.Location = New System.Drawing.Point(6, 94)
        Me.chkTuesday5.Name = "chkTuesday5"
        Me.chkTuesday5.Size = New System.Drawing.Size(74, 17)
        Me.chkTuesday5.TabIndex = 37
        Me.chkTuesday5.Text = "Tuesday"
        Me.chkTuesday5.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkTuesday5.UseVisualStyleBackColor = True
        'chkMonday5
        Me.chkMonday5.AutoSize = True
        Me.chkMonday5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkMonday5.Location = New System.Drawing.Point(6, 71)
        Me.chkMonday5.Name = "chkMonday5"
        Me.chkMonday5.Size = New System.Drawing.Size(70, 17)
        Me.chkMonday5.TabIndex = 36
        Me.chkMonday5.Text = "Monday"
        Me.chkMonday5.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkMonday5.UseVisualStyleBackColor = True
        'lblProgMin5
        Me.lblProgMin5.AutoSize = True
        Me.lblProgMin5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProgMin5.Location = New System.Drawing.Point(94, 52)
        Me.lblProgMin5.Name = "lblProgMin5"
        Me.lblProgMin5.Size = New System.Drawing.Size(26, 13)
        Me.lblProgMin5.TabIndex = 35
        Me.lblProgMin5.Text = "min"
        'txtWindow5
        Me.txtWindow5.Location = New System.Drawing.Point(56, 45)
        Me.txtWindow5.Name = "txtWindow5"
        Me.txtWindow5.Size = New System.Drawing.Size(35, 20)
        Me.txtWindow5.TabIndex = 26
        Me.txtWindow5.Text = "10"
        'lblWindow5
        Me.lblWindow5.AutoSize = True
        Me.lblWindow5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWindow5.Location = New System.Drawing.Point(3, 52)
        Me.lblWindow5.Name = "lblWindow5"
        Me.lblWindow5.Size = New System.Drawing.Size(52, 13)
        Me.lblWindow5.TabIndex = 25
        Me.lblWindow5.Text = "Window"
        'chkProgramTest5
        Me.chkProgramTest5.AutoSize = True
        Me.chkProgramTest5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkProgramTest5.Location = New System.Drawing.Point(546, 56)
        Me.chkProgramTest5.Name = "chkProgramTest5"
        Me.chkProgramTest5.Size = New System.Drawing.Size(87, 17)
        Me.chkProgramTest5.TabIndex = 96
        Me.chkProgramTest5.Text = "Enable 5th"
        Me.chkProgramTest5.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkProgramTest5.UseVisualStyleBackColor = True
        'GroupBox4
        Me.GroupBox4.Controls.Add(Me.dtProgTime4)
        Me.GroupBox4.Controls.Add(Me.chkSunday4)
        Me.GroupBox4.Controls.Add(Me.chkSaturday4)
        Me.GroupBox4.Controls.Add(Me.chkFriday4)
        Me.GroupBox4.Controls.Add(Me.chkThursday4)
        Me.GroupBox4.Controls.Add(Me.chkWednesday4)
        Me.GroupBox4.Controls.Add(Me.chkTuesday4)
        Me.GroupBox4.Controls.Add(Me.chkMonday4)
        Me.GroupBox4.Controls.Add(Me.lblProgMin4)
        Me.GroupBox4.Controls.Add(Me.txtWindow4)
        Me.GroupBox4.Controls.Add(Me.lblWindow4)
        Me.GroupBox4.Location = New System.Drawing.Point(415, 79)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(124, 237)
        Me.GroupBox4.TabIndex = 95
        Me.GroupBox4.TabStop = False
        'dtProgTime4
        Me.dtProgTime4.CustomFormat = """hh:mm tt"""
        Me.dtProgTime4.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.dtProgTime4.Location = New System.Drawing.Point(6, 20)
        Me.dtProgTime4.Name = "dtProgTime4"
        Me.dtProgTime4.ShowUpDown = True
        Me.dtProgTime4.Size = New System.Drawing.Size(95, 20)
        Me.dtProgTime4.TabIndex = 258
        'chkSunday4
        Me.chkSunday4.AutoSize = True
        Me.chkSunday4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSunday4.Location = New System.Drawing.Point(6, 209)
        Me.chkSunday4.Name = "chkSunday4"
        Me.chkSunday4.Size = New System.Drawing.Size(68, 17)
        Me.chkSunday4.TabIndex = 42
        Me.chkSunday4.Text = "Sunday"
        Me.chkSunday4.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkSunday4.UseVisualStyleBackColor = True
        'chkSaturday4
        Me.chkSaturday4.AutoSize = True
        Me.chkSaturday4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSaturday4.Location = New System.Drawing.Point(6, 186)
        Me.chkSaturday4.Name = "chkSaturday4"
        Me.chkSaturday4.Size = New System.Drawing.Size(76, 17)
        Me.chkSaturday4.TabIndex = 41
        Me.chkSaturday4.Text = "Saturday"
        Me.chkSaturday4.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkSaturday4.UseVisualStyleBackColor = True
        'chkFriday4
        Me.chkFriday4.AutoSize = True
        Me.chkFriday4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkFriday4.Location = New System.Drawing.Point(6, 163)
        Me.chkFriday4.Name = "chkFriday4"
        Me.chkFriday4.Size = New System.Drawing.Size(60, 17)
        Me.chkFriday4.TabIndex = 40
        Me.chkFriday4.Text = "Friday"
        Me.chkFriday4.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkFriday4.UseVisualStyleBackColor = True
        'chkThursday4
        Me.chkThursday4.AutoSize = True
        Me.chkThursday4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkThursday4.Location = New System.Drawing.Point(6, 140)
        Me.chkThursday4.Name = "chkThursday4"
        Me.chkThursday4.Size = New System.Drawing.Size(78, 17)
        Me.chkThursday4.TabIndex = 39
        Me.chkThursday4.Text = "Thursday"
        Me.chkThursday4.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkThursday4.UseVisualStyleBackColor = True
        'chkWednesday4
        Me.chkWednesday4.AutoSize = True
        Me.chkWednesday4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkWednesday4.Location = New System.Drawing.Point(6, 117)
        Me.chkWednesday4.Name = "chkWednesday4"
        Me.chkWednesday4.Size = New System.Drawing.Size(92, 17)
        Me.chkWednesday4.TabIndex = 38
        Me.chkWednesday4.Text = "Wednesday"
        Me.chkWednesday4.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkWednesday4.UseVisualStyleBackColor = True
        'chkTuesday4
        Me.chkTuesday4.AutoSize = True
        Me.chkTuesday4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkTuesday4.Location = New System.Drawing.Point(6, 94)
        Me.chkTuesday4.Name = "chkTuesday4"
        Me.chkTuesday4.Size = New System.Drawing.Size(74, 17)
        Me.chkTuesday4.TabIndex = 37
        Me.chkTuesday4.Text = "Tuesday"
        Me.chkTuesday4.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkTuesday4.UseVisualStyleBackColor = True
        'chkMonday4
        Me.chkMonday4.AutoSize = True
        Me.chkMonday4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkMonday4.Location = New System.Drawing.Point(6, 71)
        Me.chkMonday4.Name = "chkMonday4"
        Me.chkMonday4.Size = New System.Drawing.Size(70, 17)
        Me.chkMonday4.TabIndex = 36
        Me.chkMonday4.Text = "Monday"
        Me.chkMonday4.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkMonday4.UseVisualStyleBackColor = True
        'lblProgMin4
        Me.lblProgMin4.AutoSize = True
        Me.lblProgMin4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProgMin4.Location = New System.Drawing.Point(94, 52)
        Me.lblProgMin4.Name = "lblProgMin4"
        Me.lblProgMin4.Size = New System.Drawing.Size(26, 13)
        Me.lblProgMin4.TabIndex = 35
        Me.lblProgMin4.Text = "min"
        'txtWindow4
        Me.txtWindow4.Location = New System.Drawing.Point(56, 45)
        Me.txtWindow4.Name = "txtWindow4"
        Me.txtWindow4.Size = New System.Drawing.Size(35, 20)
        Me.txtWindow4.TabIndex = 26
        Me.txtWindow4.Text = "10"
        'lblWindow4
        Me.lblWindow4.AutoSize = True
        Me.lblWindow4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWindow4.Location = New System.Drawing.Point(3, 52)
        Me.lblWindow4.Name = "lblWindow4"
        Me.lblWindow4.Size = New System.Drawing.Size(52, 13)
        Me.lblWindow4.TabIndex = 25
        Me.lblWindow4.Text = "Window"
        'chkProgramTest4
        Me.chkProgramTest4.AutoSize = True
        Me.chkProgramTest4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkProgramTest4.Location = New System.Drawing.Point(415, 56)
        Me.chkProgramTest4.Name = "chkProgramTest4"
        Me.chkProgramTest4.Size = New System.Drawing.Size(87, 17)
        Me.chkProgramTest4.TabIndex = 94
        Me.chkProgramTest4.Text = "Enable 4th"
        Me.chkProgramTest4.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkProgramTest4.UseVisualStyleBackColor = True
        'GroupBox3
        Me.GroupBox3.Controls.Add(Me.dtProgTime3)
        Me.GroupBox3.Controls.Add(Me.chkSunday3)
        Me.GroupBox3.Controls.Add(Me.chkSaturday3)
        Me.GroupBox3.Controls.Add(Me.chkFriday3)
        Me.GroupBox3.Controls.Add(Me.chkThursday3)
        Me.GroupBox3.Controls.Add(Me.chkWednesday3)
        Me.GroupBox3.Controls.Add(Me.chkTuesday3)
        Me.GroupBox3.Controls.Add(Me.chkMonday3)
        Me.GroupBox3.Controls.Add(Me.lblProgMin3)
        Me.GroupBox3.Controls.Add(Me.txtWindow3)
        Me.GroupBox3.Controls.Add(Me.lblWindow3)
        Me.GroupBox3.Location = New System.Drawing.Point(284, 79)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(124, 237)
        Me.GroupBox3.TabIndex = 93
        Me.GroupBox3.TabStop = False
        'dtProgTime3
        Me.dtProgTime3.CustomFormat = """hh:mm tt"""
        Me.dtProgTime3.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.dtProgTime3.Location = New System.Drawing.Point(6, 20)
        Me.dtProgTime3.Name = "dtProgTime3"
        Me.dtProgTime3.ShowUpDown = True
        Me.dtProgTime3.Size = New System.Drawing.Size(95, 20)
        Me.dtProgTime3.TabIndex = 258
        'chkSunday3
        Me.chkSunday3.AutoSize = True
        Me.chkSunday3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSunday3.Location = New System.Drawing.Point(6, 209)
        Me.chkSunday3.Name = "chkSunday3"
        Me.chkSunday3.Size = New System.Drawing.Size(68, 17)
        Me.chkSunday3.TabIndex = 42
        Me.chkSunday3.Text = "Sunday"
        Me.chkSunday3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkSunday3.UseVisualStyleBackColor = True
        'chkSaturday3
        Me.chkSaturday3.AutoSize = True
        Me.chkSaturday3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSaturday3.Location = New System.Drawing.Point(6, 186)
        Me.chkSaturday3.Name = "chkSaturday3"
        Me.chkSaturday3.Size = New System.Drawing.Size(76, 17)
        Me.chkSaturday3.TabIndex = 41
        Me.chkSaturday3.Text = "Saturday"
        Me.chkSaturday3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkSaturday3.UseVisualStyleBackColor = True
        'chkFriday3
        Me.chkFriday3.AutoSize = True
        Me.chkFriday3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkFriday3.Location = New System.Drawing.Point(6, 163)
        Me.chkFriday3.Name = "chkFriday3"
        Me.chkFriday3.Size = New System.Drawing.Size(60, 17)
        Me.chkFriday3.TabIndex = 40
        Me.chkFriday3.Text = "Friday"
        Me.chkFriday3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkFriday3.UseVisualStyleBackColor = True
        'chkThursday3
        Me.chkThursday3.AutoSize = True
        Me.chkThursday3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkThursday3.Location = New System.Drawing.Point(6, 140)
        Me.chkThursday3.Name = "chkThursday3"
        Me.chkThursday3.Size = New System.Drawing.Size(78, 17)
        Me.chkThursday3.TabIndex = 39
        Me.chkThursday3.Text = "Thursday"
        Me.chkThursday3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkThursday3.UseVisualStyleBackColor = True
        'chkWednesday3
        Me.chkWednesday3.AutoSize = True
        Me.chkWednesday3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkWednesday3.Location = New System.Drawing.Point(6, 117)
        Me.chkWednesday3.Name = "chkWednesday3"
        Me.chkWednesday3.Size = New System.Drawing.Size(92, 17)
        Me.chkWednesday3.TabIndex = 38
        Me.chkWednesday3.Text = "Wednesday"
        Me.chkWednesday3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkWednesday3.UseVisualStyleBackColor = True
        'chkTuesday3
        Me.chkTuesday3.AutoSize = True
        Me.chkTuesday3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkTuesday3.Location = New System.Drawing.Point(6, 94)
        Me.chkTuesday3.Name = "chkTuesday3"
        Me.chkTuesday3.Size = New System.Drawing.Size(74, 17)
        Me.chkTuesday3.TabIndex = 37
        Me.chkTuesday3.Text = "Tuesday"
        Me.chkTuesday3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkTuesday3.UseVisualStyleBackColor = True
        'chkMonday3
        Me.chkMonday3.AutoSize = True
        Me.chkMonday3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkMonday3.Location = New System.Drawing.Point(6, 71)
        Me.chkMonday3.Name = "chkMonday3"
        Me.chkMonday3.Size = New System.Drawing.Size(70, 17)
        Me.chkMonday3.TabIndex = 36
        Me.chkMonday3.Text = "Monday"
        Me.chkMonday3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkMonday3.UseVisualStyleBackColor = True
        'lblProgMin3
        Me.lblProgMin3.AutoSize = True
        Me.lblProgMin3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProgMin3.Location = New System.Drawing.Point(94, 52)
        Me.lblProgMin3.Name = "lblProgMin3"
        Me.lblProgMin3.Size = New System.Drawing.Size(26, 13)
        Me.lblProgMin3.TabIndex = 35
        Me.lblProgMin3.Text = "min"
        'txtWindow3
        Me.txtWindow3.Location = New System.Drawing.Point(56, 45)
        Me.txtWindow3.Name = "txtWindow3"
        Me.txtWindow3.Size = New System.Drawing.Size(35, 20)
        Me.txtWindow3.TabIndex = 26
        Me.txtWindow3.Text = "10"
        'lblWindow3
        Me.lblWindow3.AutoSize = True
        Me.lblWindow3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWindow3.Location = New System.Drawing.Point(3, 52)
        Me.lblWindow3.Name = "lblWindow3"
        Me.lblWindow3.Size = New System.Drawing.Size(52, 13)
        Me.lblWindow3.TabIndex = 25
        Me.lblWindow3.Text = "Window"
        'GroupBox2
        Me.GroupBox2.Controls.Add(Me.dtProgTime2)
        Me.GroupBox2.Controls.Add(Me.chkSunday2)
        Me.GroupBox2.Controls.Add(Me.chkSaturday2)
        Me.GroupBox2.Controls.Add(Me.chkFriday2)
        Me.GroupBox2.Controls.Add(Me.chkThursday2)
        Me.GroupBox2.Controls.Add(Me.chkWednesday2)
        Me.GroupBox2.Controls.Add(Me.chkTuesday2)
        Me.GroupBox2.Controls.Add(Me.chkMonday2)
        Me.GroupBox2.Controls.Add(Me.lblProgMin2)
        Me.GroupBox2.Controls.Add(Me.txtWindow2)
        Me.GroupBox2.Controls.Add(Me.lblWindow2)
        Me.GroupBox2.Location = New System.Drawing.Point(154, 79)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(124, 237)
        Me.GroupBox2.TabIndex = 92
        Me.GroupBox2.TabStop = False
        'dtProgTime2
        Me.dtProgTime2.CustomFormat = """hh:mm tt"""
        Me.dtProgTime2.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.dtProgTime2.Location = New System.Drawing.Point(6, 20)
        Me.dtProgTime2.Name = "dtProgTime2"
        Me.dtProgTime2.ShowUpDown = True
        Me.dtProgTime2.Size = New System.Drawing.Size(95, 20)
        Me.dtProgTime2.TabIndex = 258
        'chkSunday2
        Me.chkSunday2.AutoSize = True
        Me.chkSunday2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSunday2.Location = New System.Drawing.Point(6, 209)
        Me.chkSunday2.Name = "chkSunday2"
        Me.chkSunday2.Size = New System.Drawing.Size(68, 17)
        Me.chkSunday2.TabIndex = 42
        Me.chkSunday2.Text = "Sunday"
        Me.chkSunday2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkSunday2.UseVisualStyleBackColor = True
        'chkSaturday2
        Me.chkSaturday2.AutoSize = True
        Me.chkSaturday2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSaturday2.Location = New System.Drawing.Point(6, 186)
        Me.chkSaturday2.Name = "chkSaturday2"
        Me.chkSaturday2.Size = New System.Drawing.Size(76, 17)
        Me.chkSaturday2.TabIndex = 41
        Me.chkSaturday2.Text = "Saturday"
        Me.chkSaturday2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkSaturday2.UseVisualStyleBackColor = True
        'chkFriday2
        Me.chkFriday2.AutoSize = True
        Me.chkFriday2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkFriday2.Location = New System.Drawing.Point(6, 163)
        Me.chkFriday2.Name = "chkFriday2"
        Me.chkFriday2.Size = New System.Drawing.Size(60, 17)
        Me.chkFriday2.TabIndex = 40
        Me.chkFriday2.Text = "Friday"
        Me.chkFriday2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkFriday2.UseVisualStyleBackColor = True
        'chkThursday2
        Me.chkThursday2.AutoSize = True
        Me.chkThursday2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkThursday2.Location = New System.Drawing.Point(6, 140)
        Me.chkThursday2.Name = "chkThursday2"
        Me.chkThursday2.Size = New System.Drawing.Size(78, 17)
        Me.chkThursday2.TabIndex = 39
        Me.chkThursday2.Text = "Thursday"
        Me.chkThursday2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkThursday2.UseVisualStyleBackColor = True
        'chkWednesday2
        Me.chkWednesday2.AutoSize = True
        Me.chkWednesday2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkWednesday2.Location = New System.Drawing.Point(6, 117)
        Me.chkWednesday2.Name = "chkWednesday2"
        Me.chkWednesday2.Size = New System.Drawing.Size(92, 17)
        Me.chkWednesday2.TabIndex = 38
        Me.chkWednesday2.Text = "Wednesday"
        Me.chkWednesday2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkWednesday2.UseVisualStyleBackColor = True
        'chkTuesday2
        Me.chkTuesday2.AutoSize = True
        Me.chkTuesday2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkTuesday2.Location = New System.Drawing.Point(6, 94)
        Me.chkTuesday2.Name = "chkTuesday2"
        Me.chkTuesday2.Size = New System.Drawing.Size(74, 17)
        Me.chkTuesday2.TabIndex = 37
        Me.chkTuesday2.Text = "Tuesday"
        Me.chkTuesday2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkTuesday2.UseVisualStyleBackColor = True
        'chkMonday2
        Me.chkMonday2.AutoSize = True
        Me.chkMonday2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkMonday2.Location = New System.Drawing.Point(6, 71)
        Me.chkMonday2.Name = "chkMonday2"
        Me.chkMonday2.Size = New System.Drawing.Size(70, 17)
        Me.chkMonday2.TabIndex = 36

    End Sub

End Class
