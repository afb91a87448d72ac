<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fQS_Service
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlAdvancedOptions = New System.Windows.Forms.Panel()
        Me.gbDeviceMessages = New System.Windows.Forms.GroupBox()
        Me.tbxDeviceMessages = New System.Windows.Forms.TextBox()
        Me.msMonitor = New System.Windows.Forms.MenuStrip()
        Me.EventLogToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DownloadFromDeviceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FirmwareToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ForceFirmwareUpdateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HandsetToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RelayToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CameraToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PrintFirmwareVersionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CalibrateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CalibrateToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.StabilityTestToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DryGasToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DetectDryGasToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PurgeDryGasToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PrintCalibrationVariablesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WirelessToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CheckForGPSLockToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CheckForWirelessPacketsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeviceInfoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HandsetToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.GetHandsetInformationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CameraToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.GetCameraInformationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RelayToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.GetRelayInformationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ClientInformationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.dgvServiceItems = New System.Windows.Forms.DataGridView()
        Me.colServiceStep = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colProgress = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tbxRunningService = New System.Windows.Forms.TextBox()
        Me.btnMoreOptions = New System.Windows.Forms.Button()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.butExecuteStep = New System.Windows.Forms.Button()
        Me.chkAutoExecute = New System.Windows.Forms.CheckBox()
        Me.lbClientName = New System.Windows.Forms.Label()
        Me.lbDeviceInfo = New System.Windows.Forms.Label()
        Me.pnlAdvancedOptions.SuspendLayout()
        Me.gbDeviceMessages.SuspendLayout()
        Me.msMonitor.SuspendLayout()
        CType(Me.dgvServiceItems, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlAdvancedOptions
        '
        Me.pnlAdvancedOptions.Controls.Add(Me.gbDeviceMessages)
        Me.pnlAdvancedOptions.Controls.Add(Me.msMonitor)
        Me.pnlAdvancedOptions.Location = New System.Drawing.Point(325, 12)
        Me.pnlAdvancedOptions.Name = "pnlAdvancedOptions"
        Me.pnlAdvancedOptions.Size = New System.Drawing.Size(399, 440)
        Me.pnlAdvancedOptions.TabIndex = 0
        '
        'gbDeviceMessages
        '
        Me.gbDeviceMessages.Controls.Add(Me.tbxDeviceMessages)
        Me.gbDeviceMessages.Location = New System.Drawing.Point(3, 27)
        Me.gbDeviceMessages.Name = "gbDeviceMessages"
        Me.gbDeviceMessages.Size = New System.Drawing.Size(393, 409)
        Me.gbDeviceMessages.TabIndex = 0
        Me.gbDeviceMessages.TabStop = False
        Me.gbDeviceMessages.Text = "Device Messages"
        '
        'tbxDeviceMessages
        '
        Me.tbxDeviceMessages.BackColor = System.Drawing.SystemColors.Control
        Me.tbxDeviceMessages.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tbxDeviceMessages.Location = New System.Drawing.Point(6, 19)
        Me.tbxDeviceMessages.Multiline = True
        Me.tbxDeviceMessages.Name = "tbxDeviceMessages"
        Me.tbxDeviceMessages.ReadOnly = True
        Me.tbxDeviceMessages.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tbxDeviceMessages.Size = New System.Drawing.Size(384, 384)
        Me.tbxDeviceMessages.TabIndex = 0
        '
        'msMonitor
        '
        Me.msMonitor.AllowMerge = False
        Me.msMonitor.BackColor = System.Drawing.SystemColors.Control
        Me.msMonitor.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EventLogToolStripMenuItem, Me.FirmwareToolStripMenuItem, Me.CalibrateToolStripMenuItem, Me.WirelessToolStripMenuItem, Me.DeviceInfoToolStripMenuItem})
        Me.msMonitor.Location = New System.Drawing.Point(0, 0)
        Me.msMonitor.Name = "msMonitor"
        Me.msMonitor.Size = New System.Drawing.Size(399, 24)
        Me.msMonitor.TabIndex = 1
        Me.msMonitor.Text = "MenuStrip1"
        '
        'EventLogToolStripMenuItem
        '
        Me.EventLogToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenFileToolStripMenuItem, Me.DownloadFromDeviceToolStripMenuItem})
        Me.EventLogToolStripMenuItem.Name = "EventLogToolStripMenuItem"
        Me.EventLogToolStripMenuItem.Size = New System.Drawing.Size(71, 20)
        Me.EventLogToolStripMenuItem.Text = "Event Log"
        '
        'OpenFileToolStripMenuItem
        '
        Me.OpenFileToolStripMenuItem.Name = "OpenFileToolStripMenuItem"
        Me.OpenFileToolStripMenuItem.Size = New System.Drawing.Size(197, 22)
        Me.OpenFileToolStripMenuItem.Text = "Open File"
        '
        'DownloadFromDeviceToolStripMenuItem
        '
        Me.DownloadFromDeviceToolStripMenuItem.Name = "DownloadFromDeviceToolStripMenuItem"
        Me.DownloadFromDeviceToolStripMenuItem.Size = New System.Drawing.Size(197, 22)
        Me.DownloadFromDeviceToolStripMenuItem.Text = "Download From Device"
        '
        'FirmwareToolStripMenuItem
        '
        Me.FirmwareToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ForceFirmwareUpdateToolStripMenuItem, Me.PrintFirmwareVersionsToolStripMenuItem})
        Me.FirmwareToolStripMenuItem.Name = "FirmwareToolStripMenuItem"
        Me.FirmwareToolStripMenuItem.Size = New System.Drawing.Size(68, 20)
        Me.FirmwareToolStripMenuItem.Text = "Firmware"
        '
        'ForceFirmwareUpdateToolStripMenuItem
        '
        Me.ForceFirmwareUpdateToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HandsetToolStripMenuItem, Me.RelayToolStripMenuItem, Me.CameraToolStripMenuItem})
        Me.ForceFirmwareUpdateToolStripMenuItem.Name = "ForceFirmwareUpdateToolStripMenuItem"
        Me.ForceFirmwareUpdateToolStripMenuItem.Size = New System.Drawing.Size(198, 22)
        Me.ForceFirmwareUpdateToolStripMenuItem.Text = "Force Firmware Update"
        '
        'HandsetToolStripMenuItem
        '
        Me.HandsetToolStripMenuItem.Name = "HandsetToolStripMenuItem"
        Me.HandsetToolStripMenuItem.Size = New System.Drawing.Size(118, 22)
        Me.HandsetToolStripMenuItem.Text = "Handset"
        '
        'RelayToolStripMenuItem
        '
        Me.RelayToolStripMenuItem.Name = "RelayToolStripMenuItem"
        Me.RelayToolStripMenuItem.Size = New System.Drawing.Size(118, 22)
        Me.RelayToolStripMenuItem.Text = "Relay"
        '
        'CameraToolStripMenuItem
        '
        Me.CameraToolStripMenuItem.Name = "CameraToolStripMenuItem"
        Me.CameraToolStripMenuItem.Size = New System.Drawing.Size(118, 22)
        Me.CameraToolStripMenuItem.Text = "Camera"
        '
        'PrintFirmwareVersionsToolStripMenuItem
        '
        Me.PrintFirmwareVersionsToolStripMenuItem.Name = "PrintFirmwareVersionsToolStripMenuItem"
        Me.PrintFirmwareVersionsToolStripMenuItem.Size = New System.Drawing.Size(198, 22)
        Me.PrintFirmwareVersionsToolStripMenuItem.Text = "Print Firmware Versions"
        '
        'CalibrateToolStripMenuItem
        '
        Me.CalibrateToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CalibrateToolStripMenuItem1, Me.StabilityTestToolStripMenuItem, Me.DryGasToolStripMenuItem, Me.PrintCalibrationVariablesToolStripMenuItem})
        Me.CalibrateToolStripMenuItem.Name = "CalibrateToolStripMenuItem"
        Me.CalibrateToolStripMenuItem.Size = New System.Drawing.Size(66, 20)
        Me.CalibrateToolStripMenuItem.Text = "Calibrate"
        '
        'CalibrateToolStripMenuItem1
        '
        Me.CalibrateToolStripMenuItem1.Name = "CalibrateToolStripMenuItem1"
        Me.CalibrateToolStripMenuItem1.Size = New System.Drawing.Size(210, 22)
        Me.CalibrateToolStripMenuItem1.Text = "Calibrate"
        '
        'StabilityTestToolStripMenuItem
        '
        Me.StabilityTestToolStripMenuItem.Name = "StabilityTestToolStripMenuItem"
        Me.StabilityTestToolStripMenuItem.Size = New System.Drawing.Size(210, 22)
        Me.StabilityTestToolStripMenuItem.Text = "Stability Test"
        '
        'DryGasToolStripMenuItem
        '
        Me.DryGasToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DetectDryGasToolStripMenuItem, Me.PurgeDryGasToolStripMenuItem})
        Me.DryGasToolStripMenuItem.Name = "DryGasToolStripMenuItem"
        Me.DryGasToolStripMenuItem.Size = New System.Drawing.Size(210, 22)
        Me.DryGasToolStripMenuItem.Text = "Dry Gas"
        '
        'DetectDryGasToolStripMenuItem
        '
        Me.DetectDryGasToolStripMenuItem.Name = "DetectDryGasToolStripMenuItem"
        Me.DetectDryGasToolStripMenuItem.Size = New System.Drawing.Size(151, 22)
        Me.DetectDryGasToolStripMenuItem.Text = "Detect Dry Gas"
        '
        'PurgeDryGasToolStripMenuItem
        '
        Me.PurgeDryGasToolStripMenuItem.Name = "PurgeDryGasToolStripMenuItem"
        Me.PurgeDryGasToolStripMenuItem.Size = New System.Drawing.Size(151, 22)
        Me.PurgeDryGasToolStripMenuItem.Text = "Purge Dry Gas"
        '
        'PrintCalibrationVariablesToolStripMenuItem
        '
        Me.PrintCalibrationVariablesToolStripMenuItem.Name = "PrintCalibrationVariablesToolStripMenuItem"
        Me.PrintCalibrationVariablesToolStripMenuItem.Size = New System.Drawing.Size(210, 22)
        Me.PrintCalibrationVariablesToolStripMenuItem.Text = "Print Calibration Variables"
        '
        'WirelessToolStripMenuItem
        '
        Me.WirelessToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CheckForGPSLockToolStripMenuItem, Me.CheckForWirelessPacketsToolStripMenuItem})
        Me.WirelessToolStripMenuItem.Name = "WirelessToolStripMenuItem"
        Me.WirelessToolStripMenuItem.Size = New System.Drawing.Size(62, 20)
        Me.WirelessToolStripMenuItem.Text = "Wireless"
        '
        'CheckForGPSLockToolStripMenuItem
        '
        Me.CheckForGPSLockToolStripMenuItem.Name = "CheckForGPSLockToolStripMenuItem"
        Me.CheckForGPSLockToolStripMenuItem.Size = New System.Drawing.Size(216, 22)
        Me.CheckForGPSLockToolStripMenuItem.Text = "Check For GPS Lock"
        '
        'CheckForWirelessPacketsToolStripMenuItem
        '
        Me.CheckForWirelessPacketsToolStripMenuItem.Name = "CheckForWirelessPacketsToolStripMenuItem"
        Me.CheckForWirelessPacketsToolStripMenuItem.Size = New System.Drawing.Size(216, 22)
        Me.CheckForWirelessPacketsToolStripMenuItem.Text = "Check For Wireless Packets"
        '
        'DeviceInfoToolStripMenuItem
        '
        Me.DeviceInfoToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HandsetToolStripMenuItem1, Me.CameraToolStripMenuItem1, Me.RelayToolStripMenuItem1, Me.ClientInformationToolStripMenuItem})
        Me.DeviceInfoToolStripMenuItem.Name = "DeviceInfoToolStripMenuItem"
        Me.DeviceInfoToolStripMenuItem.Size = New System.Drawing.Size(78, 20)
        Me.DeviceInfoToolStripMenuItem.Text = "Device Info"
        '
        'HandsetToolStripMenuItem1
        '
        Me.HandsetToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GetHandsetInformationToolStripMenuItem})
        Me.HandsetToolStripMenuItem1.Name = "HandsetToolStripMenuItem1"
        Me.HandsetToolStripMenuItem1.Size = New System.Drawing.Size(171, 22)
        Me.HandsetToolStripMenuItem1.Text = "Handset"
        '
        'GetHandsetInformationToolStripMenuItem
        '
        Me.GetHandsetInformationToolStripMenuItem.Name = "GetHandsetInformationToolStripMenuItem"
        Me.GetHandsetInformationToolStripMenuItem.Size = New System.Drawing.Size(183, 22)
        Me.GetHandsetInformationToolStripMenuItem.Text = "Get Unit Information"
        '
        'CameraToolStripMenuItem1
        '
        Me.CameraToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GetCameraInformationToolStripMenuItem})
        Me.CameraToolStripMenuItem1.Name = "CameraToolStripMenuItem1"
        Me.CameraToolStripMenuItem1.Size = New System.Drawing.Size(171, 22)
        Me.CameraToolStripMenuItem1.Text = "Camera"
        '
        'GetCameraInformationToolStripMenuItem
        '
        Me.GetCameraInformationToolStripMenuItem.Name = "GetCameraInformationToolStripMenuItem"
        Me.GetCameraInformationToolStripMenuItem.Size = New System.Drawing.Size(183, 22)
        Me.GetCameraInformationToolStripMenuItem.Text = "Get Unit Information"
        '
        'RelayToolStripMenuItem1
        '
        Me.RelayToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GetRelayInformationToolStripMenuItem})
        Me.RelayToolStripMenuItem1.Name = "RelayToolStripMenuItem1"
        Me.RelayToolStripMenuItem1.Size = New System.Drawing.Size(171, 22)
        Me.RelayToolStripMenuItem1.Text = "Relay"
        '
        'GetRelayInformationToolStripMenuItem
        '
        Me.GetRelayInformationToolStripMenuItem.Name = "GetRelayInformationToolStripMenuItem"
        Me.GetRelayInformationToolStripMenuItem.Size = New System.Drawing.Size(183, 22)
        Me.GetRelayInformationToolStripMenuItem.Text = "Get Unit Information"
        '
        'ClientInformationToolStripMenuItem
        '
        Me.ClientInformationToolStripMenuItem.Name = "ClientInformationToolStripMenuItem"
        Me.ClientInformationToolStripMenuItem.Size = New System.Drawing.Size(171, 22)
        Me.ClientInformationToolStripMenuItem.Text = "Client Information"
        '
        'dgvServiceItems
        '
        Me.dgvServiceItems.AllowUserToAddRows = False
        Me.dgvServiceItems.AllowUserToDeleteRows = False
        Me.dgvServiceItems.AllowUserToResizeColumns = False
        Me.dgvServiceItems.AllowUserToResizeRows = False
        Me.dgvServiceItems.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvServiceItems.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colServiceStep, Me.colProgress})
        Me.dgvServiceItems.Location = New System.Drawing.Point(11, 58)
        Me.dgvServiceItems.Name = "dgvServiceItems"
        Me.dgvServiceItems.Size = New System.Drawing.Size(305, 390)
        Me.dgvServiceItems.TabIndex = 1
        '
        'colServiceStep
        '
        Me.colServiceStep.HeaderText = "Service Step"
        Me.colServiceStep.Name = "colServiceStep"
        Me.colServiceStep.ReadOnly = True
        Me.colServiceStep.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'colProgress
        '
        Me.colProgress.HeaderText = "Progress"
        Me.colProgress.Name = "colProgress"
        Me.colProgress.ReadOnly = True
        Me.colProgress.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colProgress.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'tbxRunningService
        '
        Me.tbxRunningService.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tbxRunningService.Location = New System.Drawing.Point(12, 7)
        Me.tbxRunningService.Name = "tbxRunningService"
        Me.tbxRunningService.ReadOnly = True
        Me.tbxRunningService.Size = New System.Drawing.Size(179, 13)
        Me.tbxRunningService.TabIndex = 2
        Me.tbxRunningService.Text = "txtRunningService"
        '
        'btnMoreOptions
        '
        Me.btnMoreOptions.Location = New System.Drawing.Point(237, 454)
        Me.btnMoreOptions.Name = "btnMoreOptions"
        Me.btnMoreOptions.Size = New System.Drawing.Size(75, 23)
        Me.btnMoreOptions.TabIndex = 4
        Me.btnMoreOptions.Text = ">>>"
        Me.btnMoreOptions.UseVisualStyleBackColor = True
        '
        'butExecuteStep
        '
        Me.butExecuteStep.Enabled = False
        Me.butExecuteStep.Location = New System.Drawing.Point(369, 454)
        Me.butExecuteStep.Name = "butExecuteStep"
        Me.butExecuteStep.Size = New System.Drawing.Size(97, 23)
        Me.butExecuteStep.TabIndex = 7
        Me.butExecuteStep.Text = "Execute Step"
        Me.butExecuteStep.UseVisualStyleBackColor = True
        '
        'chkAutoExecute
        '
        Me.chkAutoExecute.AutoSize = True
        Me.chkAutoExecute.Enabled = False
        Me.chkAutoExecute.Location = New System.Drawing.Point(469, 458)
        Me.chkAutoExecute.Name = "chkAutoExecute"
        Me.chkAutoExecute.Size = New System.Drawing.Size(123, 17)
        Me.chkAutoExecute.TabIndex = 8
        Me.chkAutoExecute.Text = "Automatic Execution"
        Me.chkAutoExecute.UseVisualStyleBackColor = True
        '
        'lbClientName
        '
        Me.lbClientName.AutoSize = True
        Me.lbClientName.Location = New System.Drawing.Point(9, 23)
        Me.lbClientName.Name = "lbClientName"
        Me.lbClientName.Size = New System.Drawing.Size(59, 13)
        Me.lbClientName.TabIndex = 9
        Me.lbClientName.Text = "lbClientInfo"
        '
        'lbDeviceInfo
        '
        Me.lbDeviceInfo.AutoSize = True
        Me.lbDeviceInfo.Location = New System.Drawing.Point(9, 39)
        Me.lbDeviceInfo.Name = "lbDeviceInfo"
        Me.lbDeviceInfo.Size = New System.Drawing.Size(67, 13)
        Me.lbDeviceInfo.TabIndex = 10
        Me.lbDeviceInfo.Text = "lbDeviceInfo"
        '
        'fQS_Service
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(736, 479)
        Me.Controls.Add(Me.lbDeviceInfo)
        Me.Controls.Add(Me.lbClientName)
        Me.Controls.Add(Me.tbxRunningService)
        Me.Controls.Add(Me.chkAutoExecute)
        Me.Controls.Add(Me.butExecuteStep)
        Me.Controls.Add(Me.btnMoreOptions)
        Me.Controls.Add(Me.dgvServiceItems)
        Me.Controls.Add(Me.pnlAdvancedOptions)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MainMenuStrip = Me.msMonitor
        Me.Name = "fQS_Service"
        Me.Text = "QuickService - Monitor"
        Me.pnlAdvancedOptions.ResumeLayout(False)
        Me.pnlAdvancedOptions.PerformLayout()
        Me.gbDeviceMessages.ResumeLayout(False)
        Me.gbDeviceMessages.PerformLayout()
        Me.msMonitor.ResumeLayout(False)
        Me.msMonitor.PerformLayout()
        CType(Me.dgvServiceItems, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pnlAdvancedOptions As System.Windows.Forms.Panel
    Friend WithEvents gbDeviceMessages As System.Windows.Forms.GroupBox
    Friend WithEvents tbxDeviceMessages As System.Windows.Forms.TextBox
    Friend WithEvents msMonitor As System.Windows.Forms.MenuStrip
    Friend WithEvents EventLogToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FirmwareToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CalibrateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WirelessToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeviceInfoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents dgvServiceItems As System.Windows.Forms.DataGridView
    Friend WithEvents tbxRunningService As System.Windows.Forms.TextBox
    Friend WithEvents btnMoreOptions As System.Windows.Forms.Button
    Friend WithEvents CalibrateToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StabilityTestToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DryGasToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrintCalibrationVariablesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DownloadFromDeviceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ForceFirmwareUpdateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HandsetToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RelayToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CameraToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrintFirmwareVersionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DetectDryGasToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PurgeDryGasToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CheckForGPSLockToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CheckForWirelessPacketsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HandsetToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GetHandsetInformationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CameraToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GetCameraInformationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RelayToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GetRelayInformationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ClientInformationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents butExecuteStep As System.Windows.Forms.Button
    Friend WithEvents chkAutoExecute As System.Windows.Forms.CheckBox
    Friend WithEvents lbClientName As System.Windows.Forms.Label
    Friend WithEvents lbDeviceInfo As System.Windows.Forms.Label
    Friend WithEvents colServiceStep As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colProgress As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
