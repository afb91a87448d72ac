<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fCreditCardSwipe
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
        Me.lblAmount = New System.Windows.Forms.Label()
        Me.txtAmount = New System.Windows.Forms.TextBox()
        Me.lblSwipe = New System.Windows.Forms.Label()
        Me.txtSwipe = New System.Windows.Forms.TextBox()
        Me.lblCardNumber = New System.Windows.Forms.Label()
        Me.txtCardNumber = New System.Windows.Forms.TextBox()
        Me.lblExpiry = New System.Windows.Forms.Label()
        Me.txtExpiry = New System.Windows.Forms.TextBox()
        Me.lblName = New System.Windows.Forms.Label()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.butCharge = New System.Windows.Forms.Button()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblAmount
        '
        Me.lblAmount.AutoSize = True
        Me.lblAmount.Location = New System.Drawing.Point(12, 15)
        Me.lblAmount.Size = New System.Drawing.Size(0, 13)
        Me.lblAmount.Text = "Amount"
        Me.lblAmount.Name = "lblAmount"
        Me.lblAmount.TabIndex = 0
        '
        'txtAmount
        '
        Me.txtAmount.Location = New System.Drawing.Point(110, 12)
        Me.txtAmount.Size = New System.Drawing.Size(100, 20)
        Me.txtAmount.Name = "txtAmount"
        Me.txtAmount.TabIndex = 1
        '
        'lblSwipe
        '
        Me.lblSwipe.AutoSize = True
        Me.lblSwipe.Location = New System.Drawing.Point(12, 45)
        Me.lblSwipe.Size = New System.Drawing.Size(0, 13)
        Me.lblSwipe.Text = "Swipe the card"
        Me.lblSwipe.Name = "lblSwipe"
        Me.lblSwipe.TabIndex = 2
        '
        'txtSwipe
        '
        Me.txtSwipe.Location = New System.Drawing.Point(110, 42)
        Me.txtSwipe.Size = New System.Drawing.Size(220, 20)
        Me.txtSwipe.UseSystemPasswordChar = True
        Me.txtSwipe.Name = "txtSwipe"
        Me.txtSwipe.TabIndex = 3
        '
        'lblCardNumber
        '
        Me.lblCardNumber.AutoSize = True
        Me.lblCardNumber.Location = New System.Drawing.Point(12, 75)
        Me.lblCardNumber.Size = New System.Drawing.Size(0, 13)
        Me.lblCardNumber.Text = "Card number"
        Me.lblCardNumber.Name = "lblCardNumber"
        Me.lblCardNumber.TabIndex = 4
        '
        'txtCardNumber
        '
        Me.txtCardNumber.Location = New System.Drawing.Point(110, 72)
        Me.txtCardNumber.Size = New System.Drawing.Size(220, 20)
        Me.txtCardNumber.MaxLength = 19
        Me.txtCardNumber.Name = "txtCardNumber"
        Me.txtCardNumber.TabIndex = 5
        '
        'lblExpiry
        '
        Me.lblExpiry.AutoSize = True
        Me.lblExpiry.Location = New System.Drawing.Point(12, 105)
        Me.lblExpiry.Size = New System.Drawing.Size(0, 13)
        Me.lblExpiry.Text = "Expiry (MMYY)"
        Me.lblExpiry.Name = "lblExpiry"
        Me.lblExpiry.TabIndex = 6
        '
        'txtExpiry
        '
        Me.txtExpiry.Location = New System.Drawing.Point(110, 102)
        Me.txtExpiry.Size = New System.Drawing.Size(60, 20)
        Me.txtExpiry.MaxLength = 4
        Me.txtExpiry.Name = "txtExpiry"
        Me.txtExpiry.TabIndex = 7
        '
        'lblName
        '
        Me.lblName.AutoSize = True
        Me.lblName.Location = New System.Drawing.Point(12, 135)
        Me.lblName.Size = New System.Drawing.Size(0, 13)
        Me.lblName.Text = "Name on card"
        Me.lblName.Name = "lblName"
        Me.lblName.TabIndex = 8
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(110, 132)
        Me.txtName.Size = New System.Drawing.Size(220, 20)
        Me.txtName.Name = "txtName"
        Me.txtName.TabIndex = 9
        '
        'butCharge
        '
        Me.butCharge.Location = New System.Drawing.Point(174, 165)
        Me.butCharge.Size = New System.Drawing.Size(75, 23)
        Me.butCharge.Text = "Charge"
        Me.butCharge.UseVisualStyleBackColor = True
        Me.butCharge.Name = "butCharge"
        Me.butCharge.TabIndex = 10
        '
        'butCancel
        '
        Me.butCancel.Location = New System.Drawing.Point(255, 165)
        Me.butCancel.Size = New System.Drawing.Size(75, 23)
        Me.butCancel.Text = "Cancel"
        Me.butCancel.UseVisualStyleBackColor = True
        Me.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butCancel.Name = "butCancel"
        Me.butCancel.TabIndex = 11
        '
        'fCreditCardSwipe
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(344, 200)
        Me.Controls.Add(Me.butCancel)
        Me.Controls.Add(Me.butCharge)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.lblName)
        Me.Controls.Add(Me.txtExpiry)
        Me.Controls.Add(Me.lblExpiry)
        Me.Controls.Add(Me.txtCardNumber)
        Me.Controls.Add(Me.lblCardNumber)
        Me.Controls.Add(Me.txtSwipe)
        Me.Controls.Add(Me.lblSwipe)
        Me.Controls.Add(Me.txtAmount)
        Me.Controls.Add(Me.lblAmount)
        Me.CancelButton = Me.butCancel
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.TopMost = True
        Me.Text = "Card Payment"
        Me.Name = "fCreditCardSwipe"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblAmount As System.Windows.Forms.Label
    Friend WithEvents txtAmount As System.Windows.Forms.TextBox
    Friend WithEvents lblSwipe As System.Windows.Forms.Label
    Friend WithEvents txtSwipe As System.Windows.Forms.TextBox
    Friend WithEvents lblCardNumber As System.Windows.Forms.Label
    Friend WithEvents txtCardNumber As System.Windows.Forms.TextBox
    Friend WithEvents lblExpiry As System.Windows.Forms.Label
    Friend WithEvents txtExpiry As System.Windows.Forms.TextBox
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents butCharge As System.Windows.Forms.Button
    Friend WithEvents butCancel As System.Windows.Forms.Button
End Class
