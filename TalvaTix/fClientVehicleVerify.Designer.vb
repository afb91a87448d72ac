<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fClientVehicleVerify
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
        Me.lblClient = New System.Windows.Forms.Label()
        Me.lblDetails = New System.Windows.Forms.Label()
        Me.lblSerial = New System.Windows.Forms.Label()
        Me.lblVehicles = New System.Windows.Forms.Label()
        Me.lstVehicles = New System.Windows.Forms.ListBox()
        Me.lblQuestion = New System.Windows.Forms.Label()
        Me.butCorrect = New System.Windows.Forms.Button()
        Me.butNotCorrect = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblClient
        '
        Me.lblClient.AutoSize = True
        Me.lblClient.Location = New System.Drawing.Point(12, 12)
        Me.lblClient.Size = New System.Drawing.Size(0, 13)
        Me.lblClient.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblClient.Name = "lblClient"
        Me.lblClient.TabIndex = 0
        '
        'lblDetails
        '
        Me.lblDetails.AutoSize = True
        Me.lblDetails.Location = New System.Drawing.Point(12, 36)
        Me.lblDetails.Size = New System.Drawing.Size(0, 13)
        Me.lblDetails.Name = "lblDetails"
        Me.lblDetails.TabIndex = 1
        '
        'lblSerial
        '
        Me.lblSerial.AutoSize = True
        Me.lblSerial.Location = New System.Drawing.Point(12, 56)
        Me.lblSerial.Size = New System.Drawing.Size(0, 13)
        Me.lblSerial.Name = "lblSerial"
        Me.lblSerial.TabIndex = 2
        '
        'lblVehicles
        '
        Me.lblVehicles.AutoSize = True
        Me.lblVehicles.Location = New System.Drawing.Point(12, 80)
        Me.lblVehicles.Size = New System.Drawing.Size(0, 13)
        Me.lblVehicles.Text = "Vehicle"
        Me.lblVehicles.Name = "lblVehicles"
        Me.lblVehicles.TabIndex = 3
        '
        'lstVehicles
        '
        Me.lstVehicles.Location = New System.Drawing.Point(15, 98)
        Me.lstVehicles.Size = New System.Drawing.Size(330, 95)
        Me.lstVehicles.FormattingEnabled = True
        Me.lstVehicles.Name = "lstVehicles"
        Me.lstVehicles.TabIndex = 4
        '
        'lblQuestion
        '
        Me.lblQuestion.AutoSize = True
        Me.lblQuestion.Location = New System.Drawing.Point(12, 203)
        Me.lblQuestion.Size = New System.Drawing.Size(0, 13)
        Me.lblQuestion.Text = "Is this the client, and the vehicle being serviced?"
        Me.lblQuestion.Name = "lblQuestion"
        Me.lblQuestion.TabIndex = 5
        '
        'butCorrect
        '
        Me.butCorrect.Location = New System.Drawing.Point(189, 225)
        Me.butCorrect.Size = New System.Drawing.Size(75, 23)
        Me.butCorrect.Text = "Correct"
        Me.butCorrect.UseVisualStyleBackColor = True
        Me.butCorrect.Name = "butCorrect"
        Me.butCorrect.TabIndex = 6
        '
        'butNotCorrect
        '
        Me.butNotCorrect.Location = New System.Drawing.Point(270, 225)
        Me.butNotCorrect.Size = New System.Drawing.Size(75, 23)
        Me.butNotCorrect.Text = "Not correct"
        Me.butNotCorrect.UseVisualStyleBackColor = True
        Me.butNotCorrect.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butNotCorrect.Name = "butNotCorrect"
        Me.butNotCorrect.TabIndex = 7
        '
        'fClientVehicleVerify
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(360, 260)
        Me.Controls.Add(Me.butNotCorrect)
        Me.Controls.Add(Me.butCorrect)
        Me.Controls.Add(Me.lblQuestion)
        Me.Controls.Add(Me.lstVehicles)
        Me.Controls.Add(Me.lblVehicles)
        Me.Controls.Add(Me.lblSerial)
        Me.Controls.Add(Me.lblDetails)
        Me.Controls.Add(Me.lblClient)
        Me.AcceptButton = Me.butCorrect
        Me.CancelButton = Me.butNotCorrect
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Verify Client and Vehicle"
        Me.Name = "fClientVehicleVerify"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblClient As System.Windows.Forms.Label
    Friend WithEvents lblDetails As System.Windows.Forms.Label
    Friend WithEvents lblSerial As System.Windows.Forms.Label
    Friend WithEvents lblVehicles As System.Windows.Forms.Label
    Friend WithEvents lstVehicles As System.Windows.Forms.ListBox
    Friend WithEvents lblQuestion As System.Windows.Forms.Label
    Friend WithEvents butCorrect As System.Windows.Forms.Button
    Friend WithEvents butNotCorrect As System.Windows.Forms.Button
End Class
