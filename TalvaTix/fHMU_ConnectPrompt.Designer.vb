<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fHMU_ConnectPrompt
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
        Me.lblDevice = New System.Windows.Forms.Label()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.butInstall = New System.Windows.Forms.Button()
        Me.butMonitor = New System.Windows.Forms.Button()
        Me.butDeinstall = New System.Windows.Forms.Button()
        Me.butInterlockExchange = New System.Windows.Forms.Button()
        Me.butEarlyRecallReset = New System.Windows.Forms.Button()
        Me.butClose = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblDevice
        '
        Me.lblDevice.AutoSize = True
        Me.lblDevice.Location = New System.Drawing.Point(12, 12)
        Me.lblDevice.Size = New System.Drawing.Size(0, 13)
        Me.lblDevice.Name = "lblDevice"
        Me.lblDevice.TabIndex = 0
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Location = New System.Drawing.Point(12, 34)
        Me.lblStatus.Size = New System.Drawing.Size(0, 13)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.TabIndex = 1
        '
        'butInstall
        '
        Me.butInstall.Location = New System.Drawing.Point(15, 62)
        Me.butInstall.Size = New System.Drawing.Size(150, 23)
        Me.butInstall.Text = "Install"
        Me.butInstall.UseVisualStyleBackColor = True
        Me.butInstall.Name = "butInstall"
        Me.butInstall.TabIndex = 2
        '
        'butMonitor
        '
        Me.butMonitor.Location = New System.Drawing.Point(15, 91)
        Me.butMonitor.Size = New System.Drawing.Size(150, 23)
        Me.butMonitor.Text = "Monitor"
        Me.butMonitor.UseVisualStyleBackColor = True
        Me.butMonitor.Name = "butMonitor"
        Me.butMonitor.TabIndex = 3
        '
        'butDeinstall
        '
        Me.butDeinstall.Location = New System.Drawing.Point(15, 120)
        Me.butDeinstall.Size = New System.Drawing.Size(150, 23)
        Me.butDeinstall.Text = "De-install"
        Me.butDeinstall.UseVisualStyleBackColor = True
        Me.butDeinstall.Name = "butDeinstall"
        Me.butDeinstall.TabIndex = 4
        '
        'butInterlockExchange
        '
        Me.butInterlockExchange.Location = New System.Drawing.Point(175, 62)
        Me.butInterlockExchange.Size = New System.Drawing.Size(150, 23)
        Me.butInterlockExchange.Text = "Interlock Exchange"
        Me.butInterlockExchange.UseVisualStyleBackColor = True
        Me.butInterlockExchange.Name = "butInterlockExchange"
        Me.butInterlockExchange.TabIndex = 5
        '
        'butEarlyRecallReset
        '
        Me.butEarlyRecallReset.Location = New System.Drawing.Point(175, 91)
        Me.butEarlyRecallReset.Size = New System.Drawing.Size(150, 23)
        Me.butEarlyRecallReset.Text = "Early Recall Reset"
        Me.butEarlyRecallReset.UseVisualStyleBackColor = True
        Me.butEarlyRecallReset.Name = "butEarlyRecallReset"
        Me.butEarlyRecallReset.TabIndex = 6
        '
        'butClose
        '
        Me.butClose.Location = New System.Drawing.Point(175, 120)
        Me.butClose.Size = New System.Drawing.Size(150, 23)
        Me.butClose.Text = "Close"
        Me.butClose.UseVisualStyleBackColor = True
        Me.butClose.Name = "butClose"
        Me.butClose.TabIndex = 7
        '
        'fHMU_ConnectPrompt
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(344, 158)
        Me.Controls.Add(Me.butClose)
        Me.Controls.Add(Me.butEarlyRecallReset)
        Me.Controls.Add(Me.butInterlockExchange)
        Me.Controls.Add(Me.butDeinstall)
        Me.Controls.Add(Me.butMonitor)
        Me.Controls.Add(Me.butInstall)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.lblDevice)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.ShowIcon = False
        Me.Text = "MMU Service"
        Me.Name = "fHMU_ConnectPrompt"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblDevice As System.Windows.Forms.Label
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents butInstall As System.Windows.Forms.Button
    Friend WithEvents butMonitor As System.Windows.Forms.Button
    Friend WithEvents butDeinstall As System.Windows.Forms.Button
    Friend WithEvents butInterlockExchange As System.Windows.Forms.Button
    Friend WithEvents butEarlyRecallReset As System.Windows.Forms.Button
    Friend WithEvents butClose As System.Windows.Forms.Button
End Class
