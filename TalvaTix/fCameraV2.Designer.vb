<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fCameraV2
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
        Me.pbDeviceImage = New System.Windows.Forms.PictureBox()
        Me.butSaveImage = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.butFinish = New System.Windows.Forms.Button()
        Me.btnTakePicture = New System.Windows.Forms.Button()
        Me.lblStatus = New System.Windows.Forms.Label()
        CType(Me.pbDeviceImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pbDeviceImage
        '
        Me.pbDeviceImage.Location = New System.Drawing.Point(9, 33)
        Me.pbDeviceImage.Margin = New System.Windows.Forms.Padding(2)
        Me.pbDeviceImage.Name = "pbDeviceImage"
        Me.pbDeviceImage.Size = New System.Drawing.Size(700, 460)
        Me.pbDeviceImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbDeviceImage.TabIndex = 0
        Me.pbDeviceImage.TabStop = False
        '
        'butSaveImage
        '
        Me.butSaveImage.Enabled = False
        Me.butSaveImage.Location = New System.Drawing.Point(291, 497)
        Me.butSaveImage.Margin = New System.Windows.Forms.Padding(2)
        Me.butSaveImage.Name = "butSaveImage"
        Me.butSaveImage.Size = New System.Drawing.Size(131, 44)
        Me.butSaveImage.TabIndex = 1
        Me.butSaveImage.Text = "Save as Client ID"
        Me.butSaveImage.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(5, 10)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(605, 16)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Click 'Save as Client ID' to store the image. Make sure the client's face is in t" & _
    "he picture."
        '
        'butFinish
        '
        Me.butFinish.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butFinish.Location = New System.Drawing.Point(426, 497)
        Me.butFinish.Margin = New System.Windows.Forms.Padding(2)
        Me.butFinish.Name = "butFinish"
        Me.butFinish.Size = New System.Drawing.Size(81, 44)
        Me.butFinish.TabIndex = 3
        Me.butFinish.Text = "Exit"
        Me.butFinish.UseVisualStyleBackColor = True
        Me.butFinish.Visible = False
        '
        'btnTakePicture
        '
        Me.btnTakePicture.Location = New System.Drawing.Point(206, 497)
        Me.btnTakePicture.Margin = New System.Windows.Forms.Padding(2)
        Me.btnTakePicture.Name = "btnTakePicture"
        Me.btnTakePicture.Size = New System.Drawing.Size(81, 44)
        Me.btnTakePicture.TabIndex = 4
        Me.btnTakePicture.Text = "Take Picture"
        Me.btnTakePicture.UseVisualStyleBackColor = True
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Location = New System.Drawing.Point(524, 530)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(0, 13)
        Me.lblStatus.TabIndex = 5
        '
        'fCameraV2
        '
        Me.AcceptButton = Me.butSaveImage
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.butFinish
        Me.ClientSize = New System.Drawing.Size(720, 551)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.btnTakePicture)
        Me.Controls.Add(Me.butFinish)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.butSaveImage)
        Me.Controls.Add(Me.pbDeviceImage)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(736, 590)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(736, 590)
        Me.Name = "fCameraV2"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Client Image"
        CType(Me.pbDeviceImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pbDeviceImage As System.Windows.Forms.PictureBox
    Friend WithEvents butSaveImage As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents butFinish As System.Windows.Forms.Button
    Friend WithEvents btnTakePicture As System.Windows.Forms.Button
    Friend WithEvents lblStatus As System.Windows.Forms.Label

End Class
