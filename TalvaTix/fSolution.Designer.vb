<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fSolution
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fSolution))
        Me.dtManufactureDate = New System.Windows.Forms.DateTimePicker()
        Me.dtExpirationDate = New System.Windows.Forms.DateTimePicker()
        Me.lblManufactureDate = New System.Windows.Forms.Label()
        Me.lblExpirationDate = New System.Windows.Forms.Label()
        Me.lblManu = New System.Windows.Forms.Label()
        Me.lblStandardUsed = New System.Windows.Forms.Label()
        Me.lblLotNum = New System.Windows.Forms.Label()
        Me.lblBottleNum = New System.Windows.Forms.Label()
        Me.lblSolValue = New System.Windows.Forms.Label()
        Me.txtLotNumber = New System.Windows.Forms.TextBox()
        Me.txtBottleNumber = New System.Windows.Forms.TextBox()
        Me.txtSolutionValue = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cbxManufacturer = New System.Windows.Forms.ComboBox()
        Me.cbxStandardUsed = New System.Windows.Forms.ComboBox()
        Me.butSave = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'dtManufactureDate
        '
        Me.dtManufactureDate.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.dtManufactureDate.Location = New System.Drawing.Point(159, 93)
        Me.dtManufactureDate.Margin = New System.Windows.Forms.Padding(4)
        Me.dtManufactureDate.Name = "dtManufactureDate"
        Me.dtManufactureDate.Size = New System.Drawing.Size(120, 22)
        Me.dtManufactureDate.TabIndex = 0
        '
        'dtExpirationDate
        '
        Me.dtExpirationDate.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.dtExpirationDate.Location = New System.Drawing.Point(159, 123)
        Me.dtExpirationDate.Margin = New System.Windows.Forms.Padding(4)
        Me.dtExpirationDate.Name = "dtExpirationDate"
        Me.dtExpirationDate.Size = New System.Drawing.Size(120, 22)
        Me.dtExpirationDate.TabIndex = 1
        '
        'lblManufactureDate
        '
        Me.lblManufactureDate.AutoSize = True
        Me.lblManufactureDate.Location = New System.Drawing.Point(15, 98)
        Me.lblManufactureDate.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblManufactureDate.Name = "lblManufactureDate"
        Me.lblManufactureDate.Size = New System.Drawing.Size(112, 16)
        Me.lblManufactureDate.TabIndex = 2
        Me.lblManufactureDate.Text = "Manufacture Date"
        '
        'lblExpirationDate
        '
        Me.lblExpirationDate.AutoSize = True
        Me.lblExpirationDate.Location = New System.Drawing.Point(15, 128)
        Me.lblExpirationDate.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblExpirationDate.Name = "lblExpirationDate"
        Me.lblExpirationDate.Size = New System.Drawing.Size(98, 16)
        Me.lblExpirationDate.TabIndex = 3
        Me.lblExpirationDate.Text = "Expiration Date"
        '
        'lblManu
        '
        Me.lblManu.AutoSize = True
        Me.lblManu.Location = New System.Drawing.Point(15, 66)
        Me.lblManu.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblManu.Name = "lblManu"
        Me.lblManu.Size = New System.Drawing.Size(84, 16)
        Me.lblManu.TabIndex = 4
        Me.lblManu.Text = "Manufacturer"
        '
        'lblStandardUsed
        '
        Me.lblStandardUsed.AutoSize = True
        Me.lblStandardUsed.Location = New System.Drawing.Point(15, 36)
        Me.lblStandardUsed.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblStandardUsed.Name = "lblStandardUsed"
        Me.lblStandardUsed.Size = New System.Drawing.Size(98, 16)
        Me.lblStandardUsed.TabIndex = 5
        Me.lblStandardUsed.Text = "Standard Used"
        '
        'lblLotNum
        '
        Me.lblLotNum.AutoSize = True
        Me.lblLotNum.Location = New System.Drawing.Point(15, 156)
        Me.lblLotNum.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLotNum.Name = "lblLotNum"
        Me.lblLotNum.Size = New System.Drawing.Size(76, 16)
        Me.lblLotNum.TabIndex = 6
        Me.lblLotNum.Text = "Lot Number"
        '
        'lblBottleNum
        '
        Me.lblBottleNum.AutoSize = True
        Me.lblBottleNum.Location = New System.Drawing.Point(15, 186)
        Me.lblBottleNum.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblBottleNum.Name = "lblBottleNum"
        Me.lblBottleNum.Size = New System.Drawing.Size(92, 16)
        Me.lblBottleNum.TabIndex = 7
        Me.lblBottleNum.Text = "Bottle Number"
        '
        'lblSolValue
        '
        Me.lblSolValue.AutoSize = True
        Me.lblSolValue.Location = New System.Drawing.Point(15, 221)
        Me.lblSolValue.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSolValue.Name = "lblSolValue"
        Me.lblSolValue.Size = New System.Drawing.Size(143, 16)
        Me.lblSolValue.TabIndex = 8
        Me.lblSolValue.Text = "Solution Value (20-100)"
        '
        'txtLotNumber
        '
        Me.txtLotNumber.AcceptsReturn = True
        Me.txtLotNumber.Location = New System.Drawing.Point(159, 153)
        Me.txtLotNumber.Margin = New System.Windows.Forms.Padding(4)
        Me.txtLotNumber.Name = "txtLotNumber"
        Me.txtLotNumber.Size = New System.Drawing.Size(132, 22)
        Me.txtLotNumber.TabIndex = 11
        '
        'txtBottleNumber
        '
        Me.txtBottleNumber.Location = New System.Drawing.Point(159, 183)
        Me.txtBottleNumber.Margin = New System.Windows.Forms.Padding(4)
        Me.txtBottleNumber.Name = "txtBottleNumber"
        Me.txtBottleNumber.Size = New System.Drawing.Size(132, 22)
        Me.txtBottleNumber.TabIndex = 12
        '
        'txtSolutionValue
        '
        Me.txtSolutionValue.Location = New System.Drawing.Point(181, 218)
        Me.txtSolutionValue.Margin = New System.Windows.Forms.Padding(4)
        Me.txtSolutionValue.Name = "txtSolutionValue"
        Me.txtSolutionValue.Size = New System.Drawing.Size(32, 22)
        Me.txtSolutionValue.TabIndex = 13
        Me.txtSolutionValue.Text = "30"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cbxManufacturer)
        Me.GroupBox1.Controls.Add(Me.cbxStandardUsed)
        Me.GroupBox1.Controls.Add(Me.txtSolutionValue)
        Me.GroupBox1.Controls.Add(Me.txtBottleNumber)
        Me.GroupBox1.Controls.Add(Me.lblManufactureDate)
        Me.GroupBox1.Controls.Add(Me.txtLotNumber)
        Me.GroupBox1.Controls.Add(Me.dtManufactureDate)
        Me.GroupBox1.Controls.Add(Me.lblSolValue)
        Me.GroupBox1.Controls.Add(Me.lblBottleNum)
        Me.GroupBox1.Controls.Add(Me.lblLotNum)
        Me.GroupBox1.Controls.Add(Me.lblStandardUsed)
        Me.GroupBox1.Controls.Add(Me.lblManu)
        Me.GroupBox1.Controls.Add(Me.lblExpirationDate)
        Me.GroupBox1.Controls.Add(Me.dtExpirationDate)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 15)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Size = New System.Drawing.Size(315, 266)
        Me.GroupBox1.TabIndex = 14
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Solution Details"
        '
        'cbxManufacturer
        '
        Me.cbxManufacturer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxManufacturer.FormattingEnabled = True
        Me.cbxManufacturer.Location = New System.Drawing.Point(158, 63)
        Me.cbxManufacturer.Name = "cbxManufacturer"
        Me.cbxManufacturer.Size = New System.Drawing.Size(133, 24)
        Me.cbxManufacturer.TabIndex = 15
        '
        'cbxStandardUsed
        '
        Me.cbxStandardUsed.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxStandardUsed.FormattingEnabled = True
        Me.cbxStandardUsed.Items.AddRange(New Object() {"Dry Gas", "Wet Bath"})
        Me.cbxStandardUsed.Location = New System.Drawing.Point(158, 33)
        Me.cbxStandardUsed.Name = "cbxStandardUsed"
        Me.cbxStandardUsed.Size = New System.Drawing.Size(133, 24)
        Me.cbxStandardUsed.TabIndex = 14
        '
        'butSave
        '
        Me.butSave.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butSave.Location = New System.Drawing.Point(56, 289)
        Me.butSave.Margin = New System.Windows.Forms.Padding(4)
        Me.butSave.Name = "butSave"
        Me.butSave.Size = New System.Drawing.Size(100, 28)
        Me.butSave.TabIndex = 15
        Me.butSave.Text = "OK"
        Me.butSave.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(175, 289)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(4)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(100, 28)
        Me.btnCancel.TabIndex = 16
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'fSolution
        '
        Me.AcceptButton = Me.butSave
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(351, 356)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.butSave)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "fSolution"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Solution"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dtManufactureDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtExpirationDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblManufactureDate As System.Windows.Forms.Label
    Friend WithEvents lblExpirationDate As System.Windows.Forms.Label
    Friend WithEvents lblManu As System.Windows.Forms.Label
    Friend WithEvents lblStandardUsed As System.Windows.Forms.Label
    Friend WithEvents lblLotNum As System.Windows.Forms.Label
    Friend WithEvents lblBottleNum As System.Windows.Forms.Label
    Friend WithEvents lblSolValue As System.Windows.Forms.Label
    Friend WithEvents txtLotNumber As System.Windows.Forms.TextBox
    Friend WithEvents txtBottleNumber As System.Windows.Forms.TextBox
    Friend WithEvents txtSolutionValue As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents butSave As System.Windows.Forms.Button
    Friend WithEvents cbxManufacturer As System.Windows.Forms.ComboBox
    Friend WithEvents cbxStandardUsed As System.Windows.Forms.ComboBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
