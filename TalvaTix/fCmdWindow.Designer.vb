<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fCmdWindow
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
        Me.txtOutput = New System.Windows.Forms.TextBox()
        Me.txtCommand = New System.Windows.Forms.TextBox()
        Me.butSend = New System.Windows.Forms.Button()
        Me.butClose = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'txtOutput
        '
        Me.txtOutput.Location = New System.Drawing.Point(12, 12)
        Me.txtOutput.Size = New System.Drawing.Size(460, 230)
        Me.txtOutput.Multiline = True
        Me.txtOutput.ReadOnly = True
        Me.txtOutput.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtOutput.Font = New System.Drawing.Font("Courier New", 8.25!)
        Me.txtOutput.Name = "txtOutput"
        Me.txtOutput.TabIndex = 0
        '
        'txtCommand
        '
        Me.txtCommand.Location = New System.Drawing.Point(12, 252)
        Me.txtCommand.Size = New System.Drawing.Size(298, 20)
        Me.txtCommand.Name = "txtCommand"
        Me.txtCommand.TabIndex = 1
        '
        'butSend
        '
        Me.butSend.Location = New System.Drawing.Point(316, 250)
        Me.butSend.Size = New System.Drawing.Size(75, 23)
        Me.butSend.Text = "Send"
        Me.butSend.UseVisualStyleBackColor = True
        Me.butSend.Name = "butSend"
        Me.butSend.TabIndex = 2
        '
        'butClose
        '
        Me.butClose.Location = New System.Drawing.Point(397, 250)
        Me.butClose.Size = New System.Drawing.Size(75, 23)
        Me.butClose.Text = "Close"
        Me.butClose.UseVisualStyleBackColor = True
        Me.butClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butClose.Name = "butClose"
        Me.butClose.TabIndex = 3
        '
        'fCmdWindow
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 285)
        Me.Controls.Add(Me.butClose)
        Me.Controls.Add(Me.butSend)
        Me.Controls.Add(Me.txtCommand)
        Me.Controls.Add(Me.txtOutput)
        Me.AcceptButton = Me.butSend
        Me.CancelButton = Me.butClose
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Command Window"
        Me.Name = "fCmdWindow"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtOutput As System.Windows.Forms.TextBox
    Friend WithEvents txtCommand As System.Windows.Forms.TextBox
    Friend WithEvents butSend As System.Windows.Forms.Button
    Friend WithEvents butClose As System.Windows.Forms.Button
End Class
