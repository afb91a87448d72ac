<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fOptionsSimulator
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
        Me.btnLoadOptions = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'txtOutput
        '
        Me.txtOutput.Location = New System.Drawing.Point(12, 41)
        Me.txtOutput.Multiline = True
        Me.txtOutput.Name = "txtOutput"
        Me.txtOutput.ReadOnly = True
        Me.txtOutput.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtOutput.Size = New System.Drawing.Size(447, 611)
        Me.txtOutput.TabIndex = 3
        '
        'btnLoadOptions
        '
        Me.btnLoadOptions.Location = New System.Drawing.Point(12, 12)
        Me.btnLoadOptions.Name = "btnLoadOptions"
        Me.btnLoadOptions.Size = New System.Drawing.Size(120, 23)
        Me.btnLoadOptions.TabIndex = 4
        Me.btnLoadOptions.Text = "Load Options"
        Me.btnLoadOptions.UseVisualStyleBackColor = True
        '
        'fOptionsSimulator
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(471, 660)
        Me.Controls.Add(Me.btnLoadOptions)
        Me.Controls.Add(Me.txtOutput)
        Me.Name = "fOptionsSimulator"
        Me.Text = "L250 Options"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtOutput As System.Windows.Forms.TextBox
    Friend WithEvents btnLoadOptions As System.Windows.Forms.Button
End Class
