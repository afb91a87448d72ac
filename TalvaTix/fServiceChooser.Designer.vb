<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fServiceChooser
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
        Me.butSwapIn = New System.Windows.Forms.Button()
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.butSendMail = New System.Windows.Forms.Button()
        Me.butInstall = New System.Windows.Forms.Button()
        Me.butReinstate = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'butSwapIn
        '
        Me.butSwapIn.Location = New System.Drawing.Point(15, 60)
        Me.butSwapIn.Name = "butSwapIn"
        Me.butSwapIn.Size = New System.Drawing.Size(75, 23)
        Me.butSwapIn.TabIndex = 1
        Me.butSwapIn.Text = "Swap In"
        Me.butSwapIn.UseVisualStyleBackColor = True
        '
        'lblMessage
        '
        Me.lblMessage.Location = New System.Drawing.Point(12, 9)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(301, 48)
        Me.lblMessage.TabIndex = 2
        Me.lblMessage.Text = "message"
        '
        'butSendMail
        '
        Me.butSendMail.Location = New System.Drawing.Point(96, 60)
        Me.butSendMail.Name = "butSendMail"
        Me.butSendMail.Size = New System.Drawing.Size(75, 23)
        Me.butSendMail.TabIndex = 3
        Me.butSendMail.Text = "Send Mail"
        Me.butSendMail.UseVisualStyleBackColor = True
        '
        'butInstall
        '
        Me.butInstall.Location = New System.Drawing.Point(177, 60)
        Me.butInstall.Name = "butInstall"
        Me.butInstall.Size = New System.Drawing.Size(75, 23)
        Me.butInstall.TabIndex = 4
        Me.butInstall.Text = "Install"
        Me.butInstall.UseVisualStyleBackColor = True
        '
        'butReinstate
        '
        Me.butReinstate.Location = New System.Drawing.Point(258, 60)
        Me.butReinstate.Name = "butReinstate"
        Me.butReinstate.Size = New System.Drawing.Size(75, 23)
        Me.butReinstate.TabIndex = 5
        Me.butReinstate.Text = "Re-instate"
        Me.butReinstate.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(339, 60)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 23)
        Me.ButtonCancel.TabIndex = 6
        Me.ButtonCancel.Text = "Cancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'fServiceChooser
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(430, 95)
        Me.ControlBox = False
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.butReinstate)
        Me.Controls.Add(Me.butInstall)
        Me.Controls.Add(Me.butSendMail)
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.butSwapIn)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fServiceChooser"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Choose a Service"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents butSwapIn As System.Windows.Forms.Button
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents butSendMail As System.Windows.Forms.Button
    Friend WithEvents butInstall As System.Windows.Forms.Button
    Friend WithEvents butReinstate As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
End Class
