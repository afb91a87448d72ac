<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fFLT_ServiceSelect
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtHandsetSerial = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtRelaySerial = New System.Windows.Forms.TextBox()
        Me.txtCameraSerial = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblCurrentlyAssigned = New System.Windows.Forms.Label()
        Me.lblAssignedName = New System.Windows.Forms.Label()
        Me.btnInstall = New System.Windows.Forms.Button()
        Me.btnMonitor = New System.Windows.Forms.Button()
        Me.btnDeinstall = New System.Windows.Forms.Button()
        Me.btnEarlyRecall = New System.Windows.Forms.Button()
        Me.btnInterlockExchange = New System.Windows.Forms.Button()
        Me.optYes = New System.Windows.Forms.RadioButton()
        Me.optNo = New System.Windows.Forms.RadioButton()
        Me.pnlTampering = New System.Windows.Forms.Panel()
        Me.lblTampering = New System.Windows.Forms.Label()
        Me.txtTechnicianComments = New System.Windows.Forms.TextBox()
        Me.lblTechnicianComments = New System.Windows.Forms.Label()
        Me.lblClientComments = New System.Windows.Forms.Label()
        Me.grpComments = New System.Windows.Forms.GroupBox()
        Me.lblTamperingComments = New System.Windows.Forms.Label()
        Me.txtTamperingComments = New System.Windows.Forms.TextBox()
        Me.txtClientComments = New System.Windows.Forms.TextBox()
        Me.butChangeEngineRunType = New System.Windows.Forms.Button()
        Me.lblRecall = New System.Windows.Forms.Label()
        Me.lblCurNSD = New System.Windows.Forms.Label()
        Me.btnReceiveMail = New System.Windows.Forms.Button()
        Me.btnSendMail = New System.Windows.Forms.Button()
        Me.pnlTampering.SuspendLayout()
        Me.grpComments.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(17, 16)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 17)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Handset:"
        '
        'txtHandsetSerial
        '
        Me.txtHandsetSerial.Location = New System.Drawing.Point(80, 12)
        Me.txtHandsetSerial.Margin = New System.Windows.Forms.Padding(4)
        Me.txtHandsetSerial.Name = "txtHandsetSerial"
        Me.txtHandsetSerial.ReadOnly = True
        Me.txtHandsetSerial.Size = New System.Drawing.Size(132, 22)
        Me.txtHandsetSerial.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(221, 16)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(48, 17)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Relay:"
        '
        'txtRelaySerial
        '
        Me.txtRelaySerial.Location = New System.Drawing.Point(269, 12)
        Me.txtRelaySerial.Margin = New System.Windows.Forms.Padding(4)
        Me.txtRelaySerial.Name = "txtRelaySerial"
        Me.txtRelaySerial.ReadOnly = True
        Me.txtRelaySerial.Size = New System.Drawing.Size(132, 22)
        Me.txtRelaySerial.TabIndex = 3
        '
        'txtCameraSerial
        '
        Me.txtCameraSerial.Location = New System.Drawing.Point(471, 12)
        Me.txtCameraSerial.Margin = New System.Windows.Forms.Padding(4)
        Me.txtCameraSerial.Name = "txtCameraSerial"
        Me.txtCameraSerial.ReadOnly = True
        Me.txtCameraSerial.Size = New System.Drawing.Size(132, 22)
        Me.txtCameraSerial.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(411, 16)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(61, 17)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Camera:"
        '
        'lblCurrentlyAssigned
        '
        Me.lblCurrentlyAssigned.AutoSize = True
        Me.lblCurrentlyAssigned.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCurrentlyAssigned.Location = New System.Drawing.Point(147, 54)
        Me.lblCurrentlyAssigned.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCurrentlyAssigned.Name = "lblCurrentlyAssigned"
        Me.lblCurrentlyAssigned.Size = New System.Drawing.Size(321, 25)
        Me.lblCurrentlyAssigned.TabIndex = 6
        Me.lblCurrentlyAssigned.Text = "This device is currently assigned to:"
        '
        'lblAssignedName
        '
        Me.lblAssignedName.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAssignedName.Location = New System.Drawing.Point(21, 80)
        Me.lblAssignedName.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblAssignedName.Name = "lblAssignedName"
        Me.lblAssignedName.Size = New System.Drawing.Size(583, 30)
        Me.lblAssignedName.TabIndex = 7
        Me.lblAssignedName.Text = "FIRSTNAME LASTNAME"
        Me.lblAssignedName.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'btnInstall
        '
        Me.btnInstall.Enabled = False
        Me.btnInstall.Location = New System.Drawing.Point(13, 161)
        Me.btnInstall.Margin = New System.Windows.Forms.Padding(4)
        Me.btnInstall.Name = "btnInstall"
        Me.btnInstall.Size = New System.Drawing.Size(140, 50)
        Me.btnInstall.TabIndex = 8
        Me.btnInstall.Text = "Install Device"
        Me.btnInstall.UseVisualStyleBackColor = True
        '
        'btnMonitor
        '
        Me.btnMonitor.Enabled = False
        Me.btnMonitor.Location = New System.Drawing.Point(170, 161)
        Me.btnMonitor.Margin = New System.Windows.Forms.Padding(4)
        Me.btnMonitor.Name = "btnMonitor"
        Me.btnMonitor.Size = New System.Drawing.Size(140, 50)
        Me.btnMonitor.TabIndex = 9
        Me.btnMonitor.Text = "Monitor Device"
        Me.btnMonitor.UseVisualStyleBackColor = True
        '
        'btnDeinstall
        '
        Me.btnDeinstall.Enabled = False
        Me.btnDeinstall.Location = New System.Drawing.Point(13, 228)
        Me.btnDeinstall.Margin = New System.Windows.Forms.Padding(4)
        Me.btnDeinstall.Name = "btnDeinstall"
        Me.btnDeinstall.Size = New System.Drawing.Size(140, 50)
        Me.btnDeinstall.TabIndex = 10
        Me.btnDeinstall.Text = "Deinstall Device"
        Me.btnDeinstall.UseVisualStyleBackColor = True
        '
        'btnEarlyRecall
        '
        Me.btnEarlyRecall.Enabled = False
        Me.btnEarlyRecall.Location = New System.Drawing.Point(170, 228)
        Me.btnEarlyRecall.Margin = New System.Windows.Forms.Padding(4)
        Me.btnEarlyRecall.Name = "btnEarlyRecall"
        Me.btnEarlyRecall.Size = New System.Drawing.Size(140, 50)
        Me.btnEarlyRecall.TabIndex = 11
        Me.btnEarlyRecall.Text = "Early Recall"
        Me.btnEarlyRecall.UseVisualStyleBackColor = True
        '
        'btnInterlockExchange
        '
        Me.btnInterlockExchange.Enabled = False
        Me.btnInterlockExchange.Location = New System.Drawing.Point(332, 161)
        Me.btnInterlockExchange.Margin = New System.Windows.Forms.Padding(4)
        Me.btnInterlockExchange.Name = "btnInterlockExchange"
        Me.btnInterlockExchange.Size = New System.Drawing.Size(140, 50)
        Me.btnInterlockExchange.TabIndex = 12
        Me.btnInterlockExchange.Text = "Interlock Exchange"
        Me.btnInterlockExchange.UseVisualStyleBackColor = True
        '
        'optYes
        '
        Me.optYes.AutoSize = True
        Me.optYes.Location = New System.Drawing.Point(4, 4)
        Me.optYes.Margin = New System.Windows.Forms.Padding(4)
        Me.optYes.Name = "optYes"
        Me.optYes.Size = New System.Drawing.Size(53, 21)
        Me.optYes.TabIndex = 13
        Me.optYes.Text = "Yes"
        Me.optYes.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.optYes.UseVisualStyleBackColor = True
        '
        'optNo
        '
        Me.optNo.AutoSize = True
        Me.optNo.Checked = True
        Me.optNo.Location = New System.Drawing.Point(69, 4)
        Me.optNo.Margin = New System.Windows.Forms.Padding(4)
        Me.optNo.Name = "optNo"
        Me.optNo.Size = New System.Drawing.Size(47, 21)
        Me.optNo.TabIndex = 14
        Me.optNo.TabStop = True
        Me.optNo.Text = "No"
        Me.optNo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.optNo.UseVisualStyleBackColor = True
        '
        'pnlTampering
        '
        Me.pnlTampering.Controls.Add(Me.optYes)
        Me.pnlTampering.Controls.Add(Me.optNo)
        Me.pnlTampering.Location = New System.Drawing.Point(320, 286)
        Me.pnlTampering.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlTampering.Name = "pnlTampering"
        Me.pnlTampering.Size = New System.Drawing.Size(124, 34)
        Me.pnlTampering.TabIndex = 15
        '
        'lblTampering
        '
        Me.lblTampering.AutoSize = True
        Me.lblTampering.Location = New System.Drawing.Point(36, 292)
        Me.lblTampering.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblTampering.Name = "lblTampering"
        Me.lblTampering.Size = New System.Drawing.Size(274, 17)
        Me.lblTampering.TabIndex = 16
        Me.lblTampering.Text = "Does the device show signs of tampering?"
        '
        'txtTechnicianComments
        '
        Me.txtTechnicianComments.Location = New System.Drawing.Point(17, 39)
        Me.txtTechnicianComments.Margin = New System.Windows.Forms.Padding(4)
        Me.txtTechnicianComments.Multiline = True
        Me.txtTechnicianComments.Name = "txtTechnicianComments"
        Me.txtTechnicianComments.Size = New System.Drawing.Size(393, 54)
        Me.txtTechnicianComments.TabIndex = 17
        '
        'lblTechnicianComments
        '
        Me.lblTechnicianComments.AutoSize = True
        Me.lblTechnicianComments.Location = New System.Drawing.Point(13, 22)
        Me.lblTechnicianComments.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblTechnicianComments.Name = "lblTechnicianComments"
        Me.lblTechnicianComments.Size = New System.Drawing.Size(151, 17)
        Me.lblTechnicianComments.TabIndex = 19
        Me.lblTechnicianComments.Text = "Technician Comments:"
        '
        'lblClientComments
        '
        Me.lblClientComments.AutoSize = True
        Me.lblClientComments.Location = New System.Drawing.Point(13, 98)
        Me.lblClientComments.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblClientComments.Name = "lblClientComments"
        Me.lblClientComments.Size = New System.Drawing.Size(117, 17)
        Me.lblClientComments.TabIndex = 20
        Me.lblClientComments.Text = "Client Comments:"
        '
        'grpComments
        '
        Me.grpComments.Controls.Add(Me.lblTamperingComments)
        Me.grpComments.Controls.Add(Me.txtTamperingComments)
        Me.grpComments.Controls.Add(Me.txtClientComments)
        Me.grpComments.Controls.Add(Me.lblClientComments)
        Me.grpComments.Controls.Add(Me.lblTechnicianComments)
        Me.grpComments.Controls.Add(Me.txtTechnicianComments)
        Me.grpComments.Location = New System.Drawing.Point(23, 337)
        Me.grpComments.Margin = New System.Windows.Forms.Padding(4)
        Me.grpComments.Name = "grpComments"
        Me.grpComments.Padding = New System.Windows.Forms.Padding(4)
        Me.grpComments.Size = New System.Drawing.Size(421, 258)
        Me.grpComments.TabIndex = 21
        Me.grpComments.TabStop = False
        Me.grpComments.Text = "Comments"
        '
        'lblTamperingComments
        '
        Me.lblTamperingComments.AutoSize = True
        Me.lblTamperingComments.Location = New System.Drawing.Point(13, 177)
        Me.lblTamperingComments.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblTamperingComments.Name = "lblTamperingComments"
        Me.lblTamperingComments.Size = New System.Drawing.Size(150, 17)
        Me.lblTamperingComments.TabIndex = 22
        Me.lblTamperingComments.Text = "Tampering Comments:"
        '
        'txtTamperingComments
        '
        Me.txtTamperingComments.Location = New System.Drawing.Point(17, 197)
        Me.txtTamperingComments.Margin = New System.Windows.Forms.Padding(4)
        Me.txtTamperingComments.Multiline = True
        Me.txtTamperingComments.Name = "txtTamperingComments"
        Me.txtTamperingComments.Size = New System.Drawing.Size(393, 54)
        Me.txtTamperingComments.TabIndex = 22
        '
        'txtClientComments
        '
        Me.txtClientComments.Location = New System.Drawing.Point(17, 118)
        Me.txtClientComments.Margin = New System.Windows.Forms.Padding(4)
        Me.txtClientComments.Multiline = True
        Me.txtClientComments.Name = "txtClientComments"
        Me.txtClientComments.Size = New System.Drawing.Size(393, 54)
        Me.txtClientComments.TabIndex = 21
        '
        'butChangeEngineRunType
        '
        Me.butChangeEngineRunType.Location = New System.Drawing.Point(490, 228)
        Me.butChangeEngineRunType.Margin = New System.Windows.Forms.Padding(4)
        Me.butChangeEngineRunType.Name = "butChangeEngineRunType"
        Me.butChangeEngineRunType.Size = New System.Drawing.Size(140, 50)
        Me.butChangeEngineRunType.TabIndex = 22
        Me.butChangeEngineRunType.Text = "Change Engine Run Type"
        Me.butChangeEngineRunType.UseVisualStyleBackColor = True
        '
        'lblRecall
        '
        Me.lblRecall.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRecall.ForeColor = System.Drawing.Color.Red
        Me.lblRecall.Location = New System.Drawing.Point(23, 110)
        Me.lblRecall.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblRecall.Name = "lblRecall"
        Me.lblRecall.Size = New System.Drawing.Size(583, 30)
        Me.lblRecall.TabIndex = 23
        Me.lblRecall.Text = "Recall Label"
        Me.lblRecall.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblCurNSD
        '
        Me.lblCurNSD.AutoSize = True
        Me.lblCurNSD.Location = New System.Drawing.Point(188, 130)
        Me.lblCurNSD.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCurNSD.Name = "lblCurNSD"
        Me.lblCurNSD.Size = New System.Drawing.Size(246, 17)
        Me.lblCurNSD.TabIndex = 24
        Me.lblCurNSD.Text = "Current next service date: 01/01/2020"
        Me.lblCurNSD.Visible = False
        '
        'btnReceiveMail
        '
        Me.btnReceiveMail.Enabled = False
        Me.btnReceiveMail.Location = New System.Drawing.Point(332, 228)
        Me.btnReceiveMail.Margin = New System.Windows.Forms.Padding(4)
        Me.btnReceiveMail.Name = "btnReceiveMail"
        Me.btnReceiveMail.Size = New System.Drawing.Size(140, 50)
        Me.btnReceiveMail.TabIndex = 25
        Me.btnReceiveMail.Text = "Receive Mail"
        Me.btnReceiveMail.UseVisualStyleBackColor = True
        '
        'btnSendMail
        '
        Me.btnSendMail.Enabled = False
        Me.btnSendMail.Location = New System.Drawing.Point(490, 161)
        Me.btnSendMail.Margin = New System.Windows.Forms.Padding(4)
        Me.btnSendMail.Name = "btnSendMail"
        Me.btnSendMail.Size = New System.Drawing.Size(140, 50)
        Me.btnSendMail.TabIndex = 26
        Me.btnSendMail.Text = "Send Mail"
        Me.btnSendMail.UseVisualStyleBackColor = True
        '
        'fFLT_ServiceSelect
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(643, 592)
        Me.Controls.Add(Me.btnSendMail)
        Me.Controls.Add(Me.btnReceiveMail)
        Me.Controls.Add(Me.lblCurNSD)
        Me.Controls.Add(Me.lblRecall)
        Me.Controls.Add(Me.butChangeEngineRunType)
        Me.Controls.Add(Me.grpComments)
        Me.Controls.Add(Me.lblTampering)
        Me.Controls.Add(Me.pnlTampering)
        Me.Controls.Add(Me.btnInterlockExchange)
        Me.Controls.Add(Me.btnEarlyRecall)
        Me.Controls.Add(Me.btnDeinstall)
        Me.Controls.Add(Me.btnMonitor)
        Me.Controls.Add(Me.btnInstall)
        Me.Controls.Add(Me.lblAssignedName)
        Me.Controls.Add(Me.lblCurrentlyAssigned)
        Me.Controls.Add(Me.txtCameraSerial)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtRelaySerial)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtHandsetSerial)
        Me.Controls.Add(Me.Label1)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "fFLT_ServiceSelect"
        Me.Text = "Fleet Service"
        Me.pnlTampering.ResumeLayout(False)
        Me.pnlTampering.PerformLayout()
        Me.grpComments.ResumeLayout(False)
        Me.grpComments.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtHandsetSerial As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtRelaySerial As System.Windows.Forms.TextBox
    Friend WithEvents txtCameraSerial As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblCurrentlyAssigned As System.Windows.Forms.Label
    Friend WithEvents lblAssignedName As System.Windows.Forms.Label
    Friend WithEvents btnInstall As System.Windows.Forms.Button
    Friend WithEvents btnMonitor As System.Windows.Forms.Button
    Friend WithEvents btnDeinstall As System.Windows.Forms.Button
    Friend WithEvents btnEarlyRecall As System.Windows.Forms.Button
    Friend WithEvents btnInterlockExchange As System.Windows.Forms.Button
    Friend WithEvents optYes As System.Windows.Forms.RadioButton
    Friend WithEvents optNo As System.Windows.Forms.RadioButton
    Friend WithEvents pnlTampering As System.Windows.Forms.Panel
    Friend WithEvents lblTampering As System.Windows.Forms.Label
    Friend WithEvents txtTechnicianComments As System.Windows.Forms.TextBox
    Friend WithEvents lblTechnicianComments As System.Windows.Forms.Label
    Friend WithEvents lblClientComments As System.Windows.Forms.Label
    Friend WithEvents grpComments As System.Windows.Forms.GroupBox
    Friend WithEvents lblTamperingComments As System.Windows.Forms.Label
    Friend WithEvents txtTamperingComments As System.Windows.Forms.TextBox
    Friend WithEvents txtClientComments As System.Windows.Forms.TextBox
    Friend WithEvents butChangeEngineRunType As System.Windows.Forms.Button
    Friend WithEvents lblRecall As System.Windows.Forms.Label
    Friend WithEvents lblCurNSD As System.Windows.Forms.Label
    Friend WithEvents btnReceiveMail As System.Windows.Forms.Button
    Friend WithEvents btnSendMail As System.Windows.Forms.Button
End Class
