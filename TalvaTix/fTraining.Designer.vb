<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fTraining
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
        Me.lstMessages = New System.Windows.Forms.ListBox()
        Me.butStart = New System.Windows.Forms.Button()
        Me.butClose = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lstMessages
        '
        Me.lstMessages.Location = New System.Drawing.Point(12, 12)
        Me.lstMessages.Size = New System.Drawing.Size(360, 199)
        Me.lstMessages.FormattingEnabled = True
        Me.lstMessages.HorizontalScrollbar = True
        Me.lstMessages.Name = "lstMessages"
        Me.lstMessages.TabIndex = 0
        '
        'butStart
        '
        Me.butStart.Location = New System.Drawing.Point(216, 220)
        Me.butStart.Size = New System.Drawing.Size(75, 23)
        Me.butStart.Text = "Start"
        Me.butStart.UseVisualStyleBackColor = True
        Me.butStart.Name = "butStart"
        Me.butStart.TabIndex = 1
        '
        'butClose
        '
        Me.butClose.Location = New System.Drawing.Point(297, 220)
        Me.butClose.Size = New System.Drawing.Size(75, 23)
        Me.butClose.Text = "Close"
        Me.butClose.UseVisualStyleBackColor = True
        Me.butClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butClose.Name = "butClose"
        Me.butClose.TabIndex = 2
        '
        'fTraining
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(384, 255)
        Me.Controls.Add(Me.butClose)
        Me.Controls.Add(Me.butStart)
        Me.Controls.Add(Me.lstMessages)
        Me.CancelButton = Me.butClose
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Training"
        Me.Name = "fTraining"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lstMessages As System.Windows.Forms.ListBox
    Friend WithEvents butStart As System.Windows.Forms.Button
    Friend WithEvents butClose As System.Windows.Forms.Button
End Class
