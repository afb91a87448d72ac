<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fSettingsGeneral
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
        Me.butCancel = New System.Windows.Forms.Button()
        Me.butSave = New System.Windows.Forms.Button()
        Me.lblComm = New System.Windows.Forms.Label()
        Me.lblLSWeb = New System.Windows.Forms.Label()
        Me.lblInterval = New System.Windows.Forms.Label()
        Me.lblLogDir = New System.Windows.Forms.Label()
        Me.lblPCID = New System.Windows.Forms.Label()
        Me.chkRemoveLog = New System.Windows.Forms.CheckBox()
        Me.chkStatic = New System.Windows.Forms.CheckBox()
        Me.chkSnapshot = New System.Windows.Forms.CheckBox()
        Me.lblInterval2 = New System.Windows.Forms.Label()
        Me.txtPCID = New System.Windows.Forms.TextBox()
        Me.txtLSWebsite = New System.Windows.Forms.TextBox()
        Me.txtSnapshotInterval = New System.Windows.Forms.TextBox()
        Me.txtStaticInterval = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblMaxSnapshotRecordCount = New System.Windows.Forms.Label()
        Me.txtMaxSnapshotRecordCount = New System.Windows.Forms.TextBox()
        Me.txtLogDirectory = New System.Windows.Forms.TextBox()
        Me.butBrowseLofDir = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.cboDryGasComm = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtTerminalId = New System.Windows.Forms.TextBox()
        Me.chkTimeSyncDisable = New System.Windows.Forms.CheckBox()
        Me.chkUseLASXReplacement = New System.Windows.Forms.CheckBox()
        Me.lblSelLang = New System.Windows.Forms.Label()
        Me.cboLanguage = New System.Windows.Forms.ComboBox()
        Me.chkShowHelp = New System.Windows.Forms.CheckBox()
        Me.cboHandsetComm = New System.Windows.Forms.ComboBox()
        Me.txtLastLogin = New System.Windows.Forms.TextBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'butCancel
        '
        Me.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butCancel.Location = New System.Drawing.Point(216, 425)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(75, 23)
        Me.butCancel.TabIndex = 3
        Me.butCancel.Text = "Cancel"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'butSave
        '
        Me.butSave.Location = New System.Drawing.Point(111, 425)
        Me.butSave.Name = "butSave"
        Me.butSave.Size = New System.Drawing.Size(75, 23)
        Me.butSave.TabIndex = 2
        Me.butSave.Text = "Save"
        Me.butSave.UseVisualStyleBackColor = True
        '
        'lblComm
        '
        Me.lblComm.AutoSize = True
        Me.lblComm.Location = New System.Drawing.Point(164, 16)
        Me.lblComm.Name = "lblComm"
        Me.lblComm.Size = New System.Drawing.Size(98, 13)
        Me.lblComm.TabIndex = 50
        Me.lblComm.Text = "Handset Serial Port"
        '
        'lblLSWeb
        '
        Me.lblLSWeb.AutoSize = True
        Me.lblLSWeb.Location = New System.Drawing.Point(21, 61)
        Me.lblLSWeb.Name = "lblLSWeb"
        Me.lblLSWeb.Size = New System.Drawing.Size(132, 13)
        Me.lblLSWeb.TabIndex = 51
        Me.lblLSWeb.Text = "CydeZo Website Address"
        '
        'lblInterval
        '
        Me.lblInterval.Location = New System.Drawing.Point(6, 39)
        Me.lblInterval.Name = "lblInterval"
        Me.lblInterval.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInterval.Size = New System.Drawing.Size(103, 17)
        Me.lblInterval.TabIndex = 52
        Me.lblInterval.Text = "Interval (minutes)"
        Me.lblInterval.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblLogDir
        '
        Me.lblLogDir.AutoSize = True
        Me.lblLogDir.Location = New System.Drawing.Point(21, 143)
        Me.lblLogDir.Name = "lblLogDir"
        Me.lblLogDir.Size = New System.Drawing.Size(70, 13)
        Me.lblLogDir.TabIndex = 54
        Me.lblLogDir.Text = "Log Directory"
        '
        'lblPCID
        '
        Me.lblPCID.AutoSize = True
        Me.lblPCID.Location = New System.Drawing.Point(21, 16)
        Me.lblPCID.Name = "lblPCID"
        Me.lblPCID.Size = New System.Drawing.Size(35, 13)
        Me.lblPCID.TabIndex = 56
        Me.lblPCID.Text = "PC ID"
        '
        'chkRemoveLog
        '
        Me.chkRemoveLog.AutoSize = True
        Me.chkRemoveLog.Location = New System.Drawing.Point(24, 114)
        Me.chkRemoveLog.Name = "chkRemoveLog"
        Me.chkRemoveLog.Size = New System.Drawing.Size(118, 17)
        Me.chkRemoveLog.TabIndex = 5
        Me.chkRemoveLog.Text = "Remove Event Log"
        Me.chkRemoveLog.UseVisualStyleBackColor = True
        '
        'chkStatic
        '
        Me.chkStatic.AutoSize = True
        Me.chkStatic.Checked = True
        Me.chkStatic.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkStatic.Location = New System.Drawing.Point(25, 74)
        Me.chkStatic.Name = "chkStatic"
        Me.chkStatic.Size = New System.Drawing.Size(132, 17)
        Me.chkStatic.TabIndex = 2
        Me.chkStatic.Text = "Enable Static data pull"
        Me.chkStatic.UseVisualStyleBackColor = True
        '
        'chkSnapshot
        '
        Me.chkSnapshot.AutoSize = True
        Me.chkSnapshot.Checked = True
        Me.chkSnapshot.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSnapshot.Location = New System.Drawing.Point(25, 19)
        Me.chkSnapshot.Name = "chkSnapshot"
        Me.chkSnapshot.Size = New System.Drawing.Size(150, 17)
        Me.chkSnapshot.TabIndex = 0
        Me.chkSnapshot.Text = "Enable Snapshot data pull"
        Me.chkSnapshot.UseVisualStyleBackColor = True
        '
        'lblInterval2
        '
        Me.lblInterval2.Location = New System.Drawing.Point(9, 94)
        Me.lblInterval2.Name = "lblInterval2"
        Me.lblInterval2.Size = New System.Drawing.Size(101, 17)
        Me.lblInterval2.TabIndex = 61
        Me.lblInterval2.Text = "Interval (minutes)"
        Me.lblInterval2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtPCID
        '
        Me.txtPCID.Enabled = False
        Me.txtPCID.Location = New System.Drawing.Point(24, 32)
        Me.txtPCID.Name = "txtPCID"
        Me.txtPCID.Size = New System.Drawing.Size(57, 20)
        Me.txtPCID.TabIndex = 1
        '
        'txtLSWebsite
        '
        Me.txtLSWebsite.Location = New System.Drawing.Point(24, 79)
        Me.txtLSWebsite.Name = "txtLSWebsite"
        Me.txtLSWebsite.Size = New System.Drawing.Size(255, 20)
        Me.txtLSWebsite.TabIndex = 4
        '
        'txtSnapshotInterval
        '
        Me.txtSnapshotInterval.Location = New System.Drawing.Point(112, 36)
        Me.txtSnapshotInterval.Name = "txtSnapshotInterval"
        Me.txtSnapshotInterval.Size = New System.Drawing.Size(61, 20)
        Me.txtSnapshotInterval.TabIndex = 1
        '
        'txtStaticInterval
        '
        Me.txtStaticInterval.Location = New System.Drawing.Point(116, 91)
        Me.txtStaticInterval.Name = "txtStaticInterval"
        Me.txtStaticInterval.Size = New System.Drawing.Size(57, 20)
        Me.txtStaticInterval.TabIndex = 3
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblMaxSnapshotRecordCount)
        Me.GroupBox1.Controls.Add(Me.txtMaxSnapshotRecordCount)
        Me.GroupBox1.Controls.Add(Me.chkSnapshot)
        Me.GroupBox1.Controls.Add(Me.txtStaticInterval)
        Me.GroupBox1.Controls.Add(Me.lblInterval)
        Me.GroupBox1.Controls.Add(Me.txtSnapshotInterval)
        Me.GroupBox1.Controls.Add(Me.chkStatic)
        Me.GroupBox1.Controls.Add(Me.lblInterval2)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 293)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(435, 124)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Offline Settings"
        '
        'lblMaxSnapshotRecordCount
        '
        Me.lblMaxSnapshotRecordCount.Location = New System.Drawing.Point(181, 36)
        Me.lblMaxSnapshotRecordCount.Name = "lblMaxSnapshotRecordCount"
        Me.lblMaxSnapshotRecordCount.Size = New System.Drawing.Size(103, 17)
        Me.lblMaxSnapshotRecordCount.TabIndex = 63
        Me.lblMaxSnapshotRecordCount.Text = "Max records to pull"
        Me.lblMaxSnapshotRecordCount.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtMaxSnapshotRecordCount
        '
        Me.txtMaxSnapshotRecordCount.Location = New System.Drawing.Point(287, 33)
        Me.txtMaxSnapshotRecordCount.Name = "txtMaxSnapshotRecordCount"
        Me.txtMaxSnapshotRecordCount.Size = New System.Drawing.Size(61, 20)
        Me.txtMaxSnapshotRecordCount.TabIndex = 62
        '
        'txtLogDirectory
        '
        Me.txtLogDirectory.Location = New System.Drawing.Point(24, 162)
        Me.txtLogDirectory.Name = "txtLogDirectory"
        Me.txtLogDirectory.Size = New System.Drawing.Size(268, 20)
        Me.txtLogDirectory.TabIndex = 8
        '
        'butBrowseLofDir
        '
        Me.butBrowseLofDir.Location = New System.Drawing.Point(298, 162)
        Me.butBrowseLofDir.Name = "butBrowseLofDir"
        Me.butBrowseLofDir.Size = New System.Drawing.Size(70, 20)
        Me.butBrowseLofDir.TabIndex = 9
        Me.butBrowseLofDir.Text = "Browse"
        Me.butBrowseLofDir.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cboDryGasComm)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.txtTerminalId)
        Me.GroupBox2.Controls.Add(Me.chkTimeSyncDisable)
        Me.GroupBox2.Controls.Add(Me.chkUseLASXReplacement)
        Me.GroupBox2.Controls.Add(Me.lblSelLang)
        Me.GroupBox2.Controls.Add(Me.cboLanguage)
        Me.GroupBox2.Controls.Add(Me.chkShowHelp)
        Me.GroupBox2.Controls.Add(Me.cboHandsetComm)
        Me.GroupBox2.Controls.Add(Me.lblPCID)
        Me.GroupBox2.Controls.Add(Me.butBrowseLofDir)
        Me.GroupBox2.Controls.Add(Me.chkRemoveLog)
        Me.GroupBox2.Controls.Add(Me.lblComm)
        Me.GroupBox2.Controls.Add(Me.lblLSWeb)
        Me.GroupBox2.Controls.Add(Me.lblLogDir)
        Me.GroupBox2.Controls.Add(Me.txtLogDirectory)
        Me.GroupBox2.Controls.Add(Me.txtLSWebsite)
        Me.GroupBox2.Controls.Add(Me.txtPCID)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(435, 276)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "General"
        '
        'cboDryGasComm
        '
        Me.cboDryGasComm.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDryGasComm.FormattingEnabled = True
        Me.cboDryGasComm.Location = New System.Drawing.Point(287, 32)
        Me.cboDryGasComm.Name = "cboDryGasComm"
        Me.cboDryGasComm.Size = New System.Drawing.Size(79, 21)
        Me.cboDryGasComm.TabIndex = 64
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(284, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(96, 13)
        Me.Label2.TabIndex = 65
        Me.Label2.Text = "Dry Gas Serial Port"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(87, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(61, 13)
        Me.Label1.TabIndex = 63
        Me.Label1.Text = "Terminal ID"
        '
        'txtTerminalId
        '
        Me.txtTerminalId.Enabled = False
        Me.txtTerminalId.Location = New System.Drawing.Point(90, 32)
        Me.txtTerminalId.Name = "txtTerminalId"
        Me.txtTerminalId.Size = New System.Drawing.Size(58, 20)
        Me.txtTerminalId.TabIndex = 2
        '
        'chkTimeSyncDisable
        '
        Me.chkTimeSyncDisable.AutoSize = True
        Me.chkTimeSyncDisable.Location = New System.Drawing.Point(171, 197)
        Me.chkTimeSyncDisable.Name = "chkTimeSyncDisable"
        Me.chkTimeSyncDisable.Size = New System.Drawing.Size(148, 17)
        Me.chkTimeSyncDisable.TabIndex = 61
        Me.chkTimeSyncDisable.Text = "Disable Server Time Sync"
        Me.chkTimeSyncDisable.UseVisualStyleBackColor = True
        '
        'chkUseLASXReplacement
        '
        Me.chkUseLASXReplacement.AutoSize = True
        Me.chkUseLASXReplacement.Location = New System.Drawing.Point(171, 114)
        Me.chkUseLASXReplacement.Name = "chkUseLASXReplacement"
        Me.chkUseLASXReplacement.Size = New System.Drawing.Size(135, 17)
        Me.chkUseLASXReplacement.TabIndex = 60
        Me.chkUseLASXReplacement.Text = "Use LSAX Replacment"
        Me.chkUseLASXReplacement.UseVisualStyleBackColor = True
        Me.chkUseLASXReplacement.Visible = False
        '
        'lblSelLang
        '
        Me.lblSelLang.AutoSize = True
        Me.lblSelLang.Location = New System.Drawing.Point(21, 228)
        Me.lblSelLang.Name = "lblSelLang"
        Me.lblSelLang.Size = New System.Drawing.Size(88, 13)
        Me.lblSelLang.TabIndex = 59
        Me.lblSelLang.Text = "Select Language"
        '
        'cboLanguage
        '
        Me.cboLanguage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLanguage.FormattingEnabled = True
        Me.cboLanguage.Location = New System.Drawing.Point(24, 244)
        Me.cboLanguage.Name = "cboLanguage"
        Me.cboLanguage.Size = New System.Drawing.Size(207, 21)
        Me.cboLanguage.TabIndex = 58
        '
        'chkShowHelp
        '
        Me.chkShowHelp.AutoSize = True
        Me.chkShowHelp.Location = New System.Drawing.Point(24, 197)
        Me.chkShowHelp.Name = "chkShowHelp"
        Me.chkShowHelp.Size = New System.Drawing.Size(118, 17)
        Me.chkShowHelp.TabIndex = 57
        Me.chkShowHelp.Text = "Show Help screens"
        Me.chkShowHelp.UseVisualStyleBackColor = True
        '
        'cboHandsetComm
        '
        Me.cboHandsetComm.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboHandsetComm.FormattingEnabled = True
        Me.cboHandsetComm.Location = New System.Drawing.Point(167, 32)
        Me.cboHandsetComm.Name = "cboHandsetComm"
        Me.cboHandsetComm.Size = New System.Drawing.Size(77, 21)
        Me.cboHandsetComm.TabIndex = 3
        '
        'txtLastLogin
        '
        Me.txtLastLogin.Location = New System.Drawing.Point(310, 425)
        Me.txtLastLogin.Name = "txtLastLogin"
        Me.txtLastLogin.Size = New System.Drawing.Size(70, 20)
        Me.txtLastLogin.TabIndex = 4
        Me.txtLastLogin.Visible = False
        '
        'fSettingsGeneral
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.butCancel
        Me.ClientSize = New System.Drawing.Size(459, 456)
        Me.Controls.Add(Me.txtLastLogin)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.butCancel)
        Me.Controls.Add(Me.butSave)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fSettingsGeneral"
        Me.Text = "Settings"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents butSave As System.Windows.Forms.Button
    Friend WithEvents lblComm As System.Windows.Forms.Label
    Friend WithEvents lblLSWeb As System.Windows.Forms.Label
    Friend WithEvents lblInterval As System.Windows.Forms.Label
    Friend WithEvents lblLogDir As System.Windows.Forms.Label
    Friend WithEvents lblPCID As System.Windows.Forms.Label
    Friend WithEvents chkRemoveLog As System.Windows.Forms.CheckBox
    Friend WithEvents chkStatic As System.Windows.Forms.CheckBox
    Friend WithEvents chkSnapshot As System.Windows.Forms.CheckBox
    Friend WithEvents lblInterval2 As System.Windows.Forms.Label
    Friend WithEvents txtPCID As System.Windows.Forms.TextBox
    Friend WithEvents txtLSWebsite As System.Windows.Forms.TextBox
    Friend WithEvents txtSnapshotInterval As System.Windows.Forms.TextBox
    Friend WithEvents txtStaticInterval As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtLogDirectory As System.Windows.Forms.TextBox
    Friend WithEvents butBrowseLofDir As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cboHandsetComm As System.Windows.Forms.ComboBox
    Friend WithEvents chkShowHelp As System.Windows.Forms.CheckBox
    Friend WithEvents lblSelLang As System.Windows.Forms.Label
    Friend WithEvents cboLanguage As System.Windows.Forms.ComboBox
    Friend WithEvents chkUseLASXReplacement As System.Windows.Forms.CheckBox
    Friend WithEvents txtLastLogin As System.Windows.Forms.TextBox
    Friend WithEvents lblMaxSnapshotRecordCount As System.Windows.Forms.Label
    Friend WithEvents txtMaxSnapshotRecordCount As System.Windows.Forms.TextBox
    Friend WithEvents chkTimeSyncDisable As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtTerminalId As System.Windows.Forms.TextBox
    Friend WithEvents cboDryGasComm As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class
