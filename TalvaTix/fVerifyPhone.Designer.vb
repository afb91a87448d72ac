<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fVerifyPhone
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
        Me.lblHomePhone = New System.Windows.Forms.Label()
        Me.butOK = New System.Windows.Forms.Button()
        Me.txtHomePhone = New System.Windows.Forms.MaskedTextBox()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.lblError = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lblHomePhone
        '
        Me.lblHomePhone.AutoSize = True
        Me.lblHomePhone.Location = New System.Drawing.Point(32, 9)
        Me.lblHomePhone.Name = "lblHomePhone"
        Me.lblHomePhone.Size = New System.Drawing.Size(222, 13)
        Me.lblHomePhone.TabIndex = 0
        Me.lblHomePhone.Text = "Please enter the client's home phone number."
        '
        'butOK
        '
        Me.butOK.Location = New System.Drawing.Point(35, 51)
        Me.butOK.Name = "butOK"
        Me.butOK.Size = New System.Drawing.Size(77, 26)
        Me.butOK.TabIndex = 21
        Me.butOK.Text = "&OK"
        Me.butOK.UseVisualStyleBackColor = True
        '
        'txtHomePhone
        '
        Me.txtHomePhone.Location = New System.Drawing.Point(93, 25)
        Me.txtHomePhone.Mask = "000-000-0000"
        Me.txtHomePhone.Name = "txtHomePhone"
        Me.txtHomePhone.Size = New System.Drawing.Size(100, 20)
        Me.txtHomePhone.TabIndex = 1
        '
        'butCancel
        '
        Me.butCancel.Location = New System.Drawing.Point(179, 54)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(75, 23)
        Me.butCancel.TabIndex = 23
        Me.butCancel.Text = "&Cancel"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'lblError
        '
        Me.lblError.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblError.ForeColor = System.Drawing.Color.Red
        Me.lblError.Location = New System.Drawing.Point(35, 95)
        Me.lblError.Name = "lblError"
        Me.lblError.Size = New System.Drawing.Size(219, 40)
        Me.lblError.TabIndex = 24
        Me.lblError.Text = "place holder"
        '
        'fVerifyPhone
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(292, 144)
        Me.Controls.Add(Me.lblError)
        Me.Controls.Add(Me.butCancel)
        Me.Controls.Add(Me.txtHomePhone)
        Me.Controls.Add(Me.butOK)
        Me.Controls.Add(Me.lblHomePhone)
        Me.Name = "fVerifyPhone"
        Me.Text = "Verify Home Phone"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblHomePhone As System.Windows.Forms.Label
    Friend WithEvents butOK As System.Windows.Forms.Button
    Friend WithEvents txtHomePhone As System.Windows.Forms.MaskedTextBox
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents lblError As System.Windows.Forms.Label
End Class
