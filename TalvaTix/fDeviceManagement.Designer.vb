<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fDeviceManagement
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
        Me.butDiagnostic = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.butReceive = New System.Windows.Forms.Button()
        Me.butViewOwner = New System.Windows.Forms.Button()
        Me.butInventoryReceive = New System.Windows.Forms.Button()
        Me.grpDeviceMsg = New System.Windows.Forms.GroupBox()
        Me.lblTimeTillBlow = New System.Windows.Forms.Label()
        Me.lblCountDown = New System.Windows.Forms.Label()
        Me.txtDeviceMessage = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.chkEventlogExists = New System.Windows.Forms.CheckBox()
        Me.txtSerial = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtProgram = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtOdometer = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtLastCalDate = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtLocationID = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtLastName = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtFirstName = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtClientID = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cbDiagnostic = New System.Windows.Forms.ComboBox()
        Me.GroupBox1.SuspendLayout()
        Me.grpDeviceMsg.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'butDiagnostic
        '
        Me.butDiagnostic.Location = New System.Drawing.Point(29, 240)
        Me.butDiagnostic.Name = "butDiagnostic"
        Me.butDiagnostic.Size = New System.Drawing.Size(134, 23)
        Me.butDiagnostic.TabIndex = 9
        Me.butDiagnostic.Text = "Diagnostic"
        Me.butDiagnostic.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.butReceive)
        Me.GroupBox1.Controls.Add(Me.butViewOwner)
        Me.GroupBox1.Controls.Add(Me.butInventoryReceive)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(170, 173)
        Me.GroupBox1.TabIndex = 27
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Action"
        '
        'butReceive
        '
        Me.butReceive.Location = New System.Drawing.Point(17, 59)
        Me.butReceive.Name = "butReceive"
        Me.butReceive.Size = New System.Drawing.Size(134, 23)
        Me.butReceive.TabIndex = 12
        Me.butReceive.Text = "Receive Device"
        Me.butReceive.UseVisualStyleBackColor = True
        '
        'butViewOwner
        '
        Me.butViewOwner.Location = New System.Drawing.Point(17, 93)
        Me.butViewOwner.Name = "butViewOwner"
        Me.butViewOwner.Size = New System.Drawing.Size(134, 23)
        Me.butViewOwner.TabIndex = 11
        Me.butViewOwner.Text = "View Device Details"
        Me.butViewOwner.UseVisualStyleBackColor = True
        '
        'butInventoryReceive
        '
        Me.butInventoryReceive.Location = New System.Drawing.Point(17, 127)
        Me.butInventoryReceive.Name = "butInventoryReceive"
        Me.butInventoryReceive.Size = New System.Drawing.Size(134, 23)
        Me.butInventoryReceive.TabIndex = 10
        Me.butInventoryReceive.Text = "Inventory Receive"
        Me.butInventoryReceive.UseVisualStyleBackColor = True
        '
        'grpDeviceMsg
        '
        Me.grpDeviceMsg.Controls.Add(Me.lblTimeTillBlow)
        Me.grpDeviceMsg.Controls.Add(Me.lblCountDown)
        Me.grpDeviceMsg.Controls.Add(Me.txtDeviceMessage)
        Me.grpDeviceMsg.Enabled = False
        Me.grpDeviceMsg.Location = New System.Drawing.Point(442, 12)
        Me.grpDeviceMsg.Name = "grpDeviceMsg"
        Me.grpDeviceMsg.Size = New System.Drawing.Size(253, 369)
        Me.grpDeviceMsg.TabIndex = 28
        Me.grpDeviceMsg.TabStop = False
        Me.grpDeviceMsg.Text = "Device Messages"
        '
        'lblTimeTillBlow
        '
        Me.lblTimeTillBlow.AutoSize = True
        Me.lblTimeTillBlow.Location = New System.Drawing.Point(13, 337)
        Me.lblTimeTillBlow.Name = "lblTimeTillBlow"
        Me.lblTimeTillBlow.Size = New System.Drawing.Size(70, 13)
        Me.lblTimeTillBlow.TabIndex = 11
        Me.lblTimeTillBlow.Text = "Time till blow:"
        '
        'lblCountDown
        '
        Me.lblCountDown.AutoSize = True
        Me.lblCountDown.Location = New System.Drawing.Point(80, 337)
        Me.lblCountDown.Name = "lblCountDown"
        Me.lblCountDown.Size = New System.Drawing.Size(29, 13)
        Me.lblCountDown.TabIndex = 10
        Me.lblCountDown.Text = "timer"
        '
        'txtDeviceMessage
        '
        Me.txtDeviceMessage.Location = New System.Drawing.Point(16, 20)
        Me.txtDeviceMessage.Multiline = True
        Me.txtDeviceMessage.Name = "txtDeviceMessage"
        Me.txtDeviceMessage.ReadOnly = True
        Me.txtDeviceMessage.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtDeviceMessage.Size = New System.Drawing.Size(222, 310)
        Me.txtDeviceMessage.TabIndex = 9
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.chkEventlogExists)
        Me.GroupBox2.Controls.Add(Me.txtSerial)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.txtProgram)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.txtOdometer)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.txtLastCalDate)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.txtLocationID)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.txtLastName)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.txtFirstName)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.txtClientID)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Location = New System.Drawing.Point(201, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(222, 293)
        Me.GroupBox2.TabIndex = 29
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Device Details"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(50, 263)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(106, 13)
        Me.Label9.TabIndex = 18
        Me.Label9.Text = "Eventlogs in device?"
        '
        'chkEventlogExists
        '
        Me.chkEventlogExists.AutoSize = True
        Me.chkEventlogExists.Enabled = False
        Me.chkEventlogExists.Location = New System.Drawing.Point(29, 263)
        Me.chkEventlogExists.Name = "chkEventlogExists"
        Me.chkEventlogExists.Size = New System.Drawing.Size(15, 14)
        Me.chkEventlogExists.TabIndex = 17
        Me.chkEventlogExists.UseVisualStyleBackColor = True
        '
        'txtSerial
        '
        Me.txtSerial.Location = New System.Drawing.Point(100, 153)
        Me.txtSerial.Name = "txtSerial"
        Me.txtSerial.ReadOnly = True
        Me.txtSerial.Size = New System.Drawing.Size(59, 20)
        Me.txtSerial.TabIndex = 15
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(97, 137)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(73, 13)
        Me.Label8.TabIndex = 14
        Me.Label8.Text = "Serial Number"
        '
        'txtProgram
        '
        Me.txtProgram.Location = New System.Drawing.Point(98, 231)
        Me.txtProgram.Name = "txtProgram"
        Me.txtProgram.ReadOnly = True
        Me.txtProgram.Size = New System.Drawing.Size(97, 20)
        Me.txtProgram.TabIndex = 13
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(95, 215)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(86, 13)
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "Program Number"
        '
        'txtOdometer
        '
        Me.txtOdometer.Location = New System.Drawing.Point(22, 231)
        Me.txtOdometer.Name = "txtOdometer"
        Me.txtOdometer.ReadOnly = True
        Me.txtOdometer.Size = New System.Drawing.Size(55, 20)
        Me.txtOdometer.TabIndex = 11
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(19, 215)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(53, 13)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "Odometer"
        '
        'txtLastCalDate
        '
        Me.txtLastCalDate.Location = New System.Drawing.Point(22, 192)
        Me.txtLastCalDate.Name = "txtLastCalDate"
        Me.txtLastCalDate.ReadOnly = True
        Me.txtLastCalDate.Size = New System.Drawing.Size(134, 20)
        Me.txtLastCalDate.TabIndex = 9
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(19, 176)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(105, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Last Calibration Date"
        '
        'txtLocationID
        '
        Me.txtLocationID.Location = New System.Drawing.Point(22, 153)
        Me.txtLocationID.Name = "txtLocationID"
        Me.txtLocationID.ReadOnly = True
        Me.txtLocationID.Size = New System.Drawing.Size(50, 20)
        Me.txtLocationID.TabIndex = 7
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(19, 137)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(62, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Location ID"
        '
        'txtLastName
        '
        Me.txtLastName.Location = New System.Drawing.Point(22, 114)
        Me.txtLastName.Name = "txtLastName"
        Me.txtLastName.ReadOnly = True
        Me.txtLastName.Size = New System.Drawing.Size(134, 20)
        Me.txtLastName.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(19, 98)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(58, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Last Name"
        '
        'txtFirstName
        '
        Me.txtFirstName.Location = New System.Drawing.Point(22, 75)
        Me.txtFirstName.Name = "txtFirstName"
        Me.txtFirstName.ReadOnly = True
        Me.txtFirstName.Size = New System.Drawing.Size(134, 20)
        Me.txtFirstName.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(19, 59)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(57, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "First Name"
        '
        'txtClientID
        '
        Me.txtClientID.Location = New System.Drawing.Point(22, 36)
        Me.txtClientID.Name = "txtClientID"
        Me.txtClientID.ReadOnly = True
        Me.txtClientID.Size = New System.Drawing.Size(94, 20)
        Me.txtClientID.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(19, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(47, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Client ID"
        '
        'cbDiagnostic
        '
        Me.cbDiagnostic.FormattingEnabled = True
        Me.cbDiagnostic.Location = New System.Drawing.Point(42, 213)
        Me.cbDiagnostic.Name = "cbDiagnostic"
        Me.cbDiagnostic.Size = New System.Drawing.Size(121, 21)
        Me.cbDiagnostic.TabIndex = 30
        '
        'fDeviceManagement
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(707, 394)
        Me.Controls.Add(Me.cbDiagnostic)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.grpDeviceMsg)
        Me.Controls.Add(Me.butDiagnostic)
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "fDeviceManagement"
        Me.Text = "Device Management"
        Me.GroupBox1.ResumeLayout(False)
        Me.grpDeviceMsg.ResumeLayout(False)
        Me.grpDeviceMsg.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents butDiagnostic As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents grpDeviceMsg As System.Windows.Forms.GroupBox
    Friend WithEvents lblTimeTillBlow As System.Windows.Forms.Label
    Friend WithEvents lblCountDown As System.Windows.Forms.Label
    Friend WithEvents txtDeviceMessage As System.Windows.Forms.TextBox
    Friend WithEvents butInventoryReceive As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtClientID As System.Windows.Forms.TextBox
    Friend WithEvents butViewOwner As System.Windows.Forms.Button
    Friend WithEvents txtLocationID As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtLastName As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtFirstName As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtSerial As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtProgram As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtOdometer As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtLastCalDate As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents chkEventlogExists As System.Windows.Forms.CheckBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents butReceive As System.Windows.Forms.Button
    Friend WithEvents cbDiagnostic As System.Windows.Forms.ComboBox
End Class
