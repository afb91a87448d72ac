<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fRemovalReason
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
        Me.cbReason = New System.Windows.Forms.ComboBox()
        Me.butOK = New System.Windows.Forms.Button()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.lblReason = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'cbReason
        '
        Me.cbReason.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbReason.FormattingEnabled = True
        Me.cbReason.Items.AddRange(New Object() {"Interlock Requirement Over - End of Program", "Under Restraint", "Customer Changing Vendor", "Customer Does Not Wish to Continue Program", "Customer Moving Out of State", "Deceased", "Customer Non-compliant", "Divorce/Separation", "Vehicle Change/Sold", "Vehicle in Accident/Not Drivable"})
        Me.cbReason.Location = New System.Drawing.Point(13, 53)
        Me.cbReason.Name = "cbReason"
        Me.cbReason.Size = New System.Drawing.Size(324, 21)
        Me.cbReason.TabIndex = 0
        '
        'butOK
        '
        Me.butOK.Location = New System.Drawing.Point(13, 80)
        Me.butOK.Name = "butOK"
        Me.butOK.Size = New System.Drawing.Size(75, 23)
        Me.butOK.TabIndex = 1
        Me.butOK.Text = "OK"
        Me.butOK.UseVisualStyleBackColor = True
        '
        'butCancel
        '
        Me.butCancel.Location = New System.Drawing.Point(262, 80)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(75, 23)
        Me.butCancel.TabIndex = 2
        Me.butCancel.Text = "Cancel"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'lblReason
        '
        Me.lblReason.AutoSize = True
        Me.lblReason.Location = New System.Drawing.Point(13, 13)
        Me.lblReason.Name = "lblReason"
        Me.lblReason.Size = New System.Drawing.Size(270, 13)
        Me.lblReason.TabIndex = 3
        Me.lblReason.Text = "Please select the reason the interlock is being removed."
        '
        'fRemovalReason
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(349, 115)
        Me.Controls.Add(Me.lblReason)
        Me.Controls.Add(Me.butCancel)
        Me.Controls.Add(Me.butOK)
        Me.Controls.Add(Me.cbReason)
        Me.Name = "fRemovalReason"
        Me.Text = "fRemovalReason"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cbReason As System.Windows.Forms.ComboBox
    Friend WithEvents butOK As System.Windows.Forms.Button
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents lblReason As System.Windows.Forms.Label
End Class
