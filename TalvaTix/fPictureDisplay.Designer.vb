<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fPictureDisplay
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
        Me.pbImage = New System.Windows.Forms.PictureBox()
        Me.Label1 = New System.Windows.Forms.Label()
        CType(Me.pbImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pbImage
        '
        Me.pbImage.Image = My.Resources.Resources.AnimatedSpinner
        Me.pbImage.Location = New System.Drawing.Point(12, 12)
        Me.pbImage.MinimumSize = New System.Drawing.Size(50, 50)
        Me.pbImage.Name = "pbImage"
        Me.pbImage.Size = New System.Drawing.Size(500, 361)
        Me.pbImage.TabIndex = 0
        Me.pbImage.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(27, 376)
        Me.Label1.MaximumSize = New System.Drawing.Size(388, 200)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(386, 34)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "This is the last image from the eventlog. Confirm the camera is pointing in the c" & _
    "orrect orientation and direction."
        '
        'fPictureDisplay
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(517, 419)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.pbImage)
        Me.Name = "fPictureDisplay"
        Me.Text = "Image"
        CType(Me.pbImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pbImage As System.Windows.Forms.PictureBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
