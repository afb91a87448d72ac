<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fSystemMessage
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
        Me.lblSystemMessage = New System.Windows.Forms.Label()
        Me.txtSystemMessage = New System.Windows.Forms.TextBox()
        Me.btnConfirm = New System.Windows.Forms.Button()
        Me.lblFrom = New System.Windows.Forms.Label()
        Me.lblFromName = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lblSystemMessage
        '
        Me.lblSystemMessage.AutoSize = True
        Me.lblSystemMessage.Location = New System.Drawing.Point(13, 26)
        Me.lblSystemMessage.Name = "lblSystemMessage"
        Me.lblSystemMessage.Size = New System.Drawing.Size(53, 13)
        Me.lblSystemMessage.TabIndex = 0
        Me.lblSystemMessage.Text = "Message:"
        Me.lblSystemMessage.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'txtSystemMessage
        '
        Me.txtSystemMessage.Location = New System.Drawing.Point(12, 42)
        Me.txtSystemMessage.Multiline = True
        Me.txtSystemMessage.Name = "txtSystemMessage"
        Me.txtSystemMessage.ReadOnly = True
        Me.txtSystemMessage.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtSystemMessage.Size = New System.Drawing.Size(260, 133)
        Me.txtSystemMessage.TabIndex = 2
        Me.txtSystemMessage.TabStop = False
        '
        'btnConfirm
        '
        Me.btnConfirm.Location = New System.Drawing.Point(41, 181)
        Me.btnConfirm.Name = "btnConfirm"
        Me.btnConfirm.Size = New System.Drawing.Size(204, 29)
        Me.btnConfirm.TabIndex = 0
        Me.btnConfirm.Text = "I confirm to have read this message"
        Me.btnConfirm.UseVisualStyleBackColor = True
        '
        'lblFrom
        '
        Me.lblFrom.AutoSize = True
        Me.lblFrom.Location = New System.Drawing.Point(13, 9)
        Me.lblFrom.Name = "lblFrom"
        Me.lblFrom.Size = New System.Drawing.Size(33, 13)
        Me.lblFrom.TabIndex = 3
        Me.lblFrom.Text = "From:"
        Me.lblFrom.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblFromName
        '
        Me.lblFromName.Location = New System.Drawing.Point(68, 9)
        Me.lblFromName.Name = "lblFromName"
        Me.lblFromName.Size = New System.Drawing.Size(204, 13)
        Me.lblFromName.TabIndex = 4
        Me.lblFromName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'fSystemMessage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 217)
        Me.Controls.Add(Me.lblFromName)
        Me.Controls.Add(Me.lblFrom)
        Me.Controls.Add(Me.btnConfirm)
        Me.Controls.Add(Me.txtSystemMessage)
        Me.Controls.Add(Me.lblSystemMessage)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "fSystemMessage"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "System Message"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblSystemMessage As System.Windows.Forms.Label
    Friend WithEvents txtSystemMessage As System.Windows.Forms.TextBox
    Friend WithEvents btnConfirm As System.Windows.Forms.Button
    Friend WithEvents lblFrom As System.Windows.Forms.Label
    Friend WithEvents lblFromName As System.Windows.Forms.Label

End Class
