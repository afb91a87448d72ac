<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fEventLogUpload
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
        Me.lblSvcIDs = New System.Windows.Forms.Label()
        Me.lblLastname = New System.Windows.Forms.Label()
        Me.lblFirstName = New System.Windows.Forms.Label()
        Me.lblSerial = New System.Windows.Forms.Label()
        Me.lblRelay = New System.Windows.Forms.Label()
        Me.lblTechName = New System.Windows.Forms.Label()
        Me.lblTechNo = New System.Windows.Forms.Label()
        Me.lblNxtSvcDt = New System.Windows.Forms.Label()
        Me.lblOdometer = New System.Windows.Forms.Label()
        Me.lblTamperComment = New System.Windows.Forms.Label()
        Me.lblTechComment = New System.Windows.Forms.Label()
        Me.lblClientComment = New System.Windows.Forms.Label()
        Me.lblVehicleID = New System.Windows.Forms.Label()
        Me.lblClientID = New System.Windows.Forms.Label()
        Me.lblService = New System.Windows.Forms.Label()
        Me.lblEvtLogPath = New System.Windows.Forms.Label()
        Me.dtNextSvcDate = New System.Windows.Forms.DateTimePicker()
        Me.txtLastName = New System.Windows.Forms.TextBox()
        Me.txtFirstName = New System.Windows.Forms.TextBox()
        Me.txtSerial = New System.Windows.Forms.TextBox()
        Me.txtRelay = New System.Windows.Forms.TextBox()
        Me.txtTechName = New System.Windows.Forms.TextBox()
        Me.txtTechNumber = New System.Windows.Forms.TextBox()
        Me.txtOdometer = New System.Windows.Forms.TextBox()
        Me.chkTampering = New System.Windows.Forms.CheckBox()
        Me.txtTamperComment = New System.Windows.Forms.TextBox()
        Me.txtTechComment = New System.Windows.Forms.TextBox()
        Me.txtClientComment = New System.Windows.Forms.TextBox()
        Me.txtVehicleID = New System.Windows.Forms.TextBox()
        Me.txtClientID = New System.Windows.Forms.TextBox()
        Me.txtEventLogPath = New System.Windows.Forms.TextBox()
        Me.butBrowse = New System.Windows.Forms.Button()
        Me.cboServiceID = New System.Windows.Forms.ComboBox()
        Me.lblServiceDate = New System.Windows.Forms.Label()
        Me.dtSvcDate = New System.Windows.Forms.DateTimePicker()
        Me.chkOverrideServiceDate = New System.Windows.Forms.CheckBox()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.tslStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tslDetail = New System.Windows.Forms.ToolStripStatusLabel()
        Me.butProcess = New System.Windows.Forms.Button()
        Me.butBatchZip = New System.Windows.Forms.Button()
        Me.butBatchEvt = New System.Windows.Forms.Button()
        Me.lblLocation = New System.Windows.Forms.Label()
        Me.lblJuridiction = New System.Windows.Forms.Label()
        Me.txtJurisdiction = New System.Windows.Forms.TextBox()
        Me.cboLocations = New System.Windows.Forms.ComboBox()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblSvcIDs
        '
        Me.lblSvcIDs.AutoSize = True
        Me.lblSvcIDs.Location = New System.Drawing.Point(391, 220)
        Me.lblSvcIDs.Name = "lblSvcIDs"
        Me.lblSvcIDs.Size = New System.Drawing.Size(115, 156)
        Me.lblSvcIDs.TabIndex = 68
        Me.lblSvcIDs.Text = "ServiceIDs:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Install - 0" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "M" & _
            "onitoring Check - 1" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Deinstall - 2" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Swap Out - 3" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Early " & _
            "Recall Reset - 4" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Swap In - 5" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Receive Mail - 6" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Send M" & _
            "ail - 7" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Diagnostics - 8" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "None - 9" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Inventory R" & _
            "eceive - 10"
        Me.lblSvcIDs.Visible = False
        '
        'lblLastname
        '
        Me.lblLastname.AutoSize = True
        Me.lblLastname.Location = New System.Drawing.Point(42, 403)
        Me.lblLastname.Name = "lblLastname"
        Me.lblLastname.Size = New System.Drawing.Size(61, 13)
        Me.lblLastname.TabIndex = 66
        Me.lblLastname.Text = "Last Name:"
        '
        'lblFirstName
        '
        Me.lblFirstName.AutoSize = True
        Me.lblFirstName.Location = New System.Drawing.Point(43, 377)
        Me.lblFirstName.Name = "lblFirstName"
        Me.lblFirstName.Size = New System.Drawing.Size(60, 13)
        Me.lblFirstName.TabIndex = 65
        Me.lblFirstName.Text = "First Name:"
        '
        'lblSerial
        '
        Me.lblSerial.AutoSize = True
        Me.lblSerial.Location = New System.Drawing.Point(67, 351)
        Me.lblSerial.Name = "lblSerial"
        Me.lblSerial.Size = New System.Drawing.Size(36, 13)
        Me.lblSerial.TabIndex = 64
        Me.lblSerial.Text = "Serial:"
        '
        'lblRelay
        '
        Me.lblRelay.AutoSize = True
        Me.lblRelay.Location = New System.Drawing.Point(66, 325)
        Me.lblRelay.Name = "lblRelay"
        Me.lblRelay.Size = New System.Drawing.Size(37, 13)
        Me.lblRelay.TabIndex = 63
        Me.lblRelay.Text = "Relay:"
        '
        'lblTechName
        '
        Me.lblTechName.AutoSize = True
        Me.lblTechName.Location = New System.Drawing.Point(37, 299)
        Me.lblTechName.Name = "lblTechName"
        Me.lblTechName.Size = New System.Drawing.Size(66, 13)
        Me.lblTechName.TabIndex = 62
        Me.lblTechName.Text = "Tech Name:"
        '
        'lblTechNo
        '
        Me.lblTechNo.AutoSize = True
        Me.lblTechNo.Location = New System.Drawing.Point(28, 275)
        Me.lblTechNo.Name = "lblTechNo"
        Me.lblTechNo.Size = New System.Drawing.Size(75, 13)
        Me.lblTechNo.TabIndex = 61
        Me.lblTechNo.Text = "Tech Number:"
        '
        'lblNxtSvcDt
        '
        Me.lblNxtSvcDt.AutoSize = True
        Me.lblNxtSvcDt.Location = New System.Drawing.Point(20, 250)
        Me.lblNxtSvcDt.Name = "lblNxtSvcDt"
        Me.lblNxtSvcDt.Size = New System.Drawing.Size(83, 13)
        Me.lblNxtSvcDt.TabIndex = 60
        Me.lblNxtSvcDt.Text = "Next Svc. Date:"
        '
        'lblOdometer
        '
        Me.lblOdometer.AutoSize = True
        Me.lblOdometer.Location = New System.Drawing.Point(47, 195)
        Me.lblOdometer.Name = "lblOdometer"
        Me.lblOdometer.Size = New System.Drawing.Size(56, 13)
        Me.lblOdometer.TabIndex = 59
        Me.lblOdometer.Text = "Odometer:"
        '
        'lblTamperComment
        '
        Me.lblTamperComment.AutoSize = True
        Me.lblTamperComment.Location = New System.Drawing.Point(10, 169)
        Me.lblTamperComment.Name = "lblTamperComment"
        Me.lblTamperComment.Size = New System.Drawing.Size(93, 13)
        Me.lblTamperComment.TabIndex = 58
        Me.lblTamperComment.Text = "Tamper Comment:"
        '
        'lblTechComment
        '
        Me.lblTechComment.AutoSize = True
        Me.lblTechComment.Location = New System.Drawing.Point(21, 143)
        Me.lblTechComment.Name = "lblTechComment"
        Me.lblTechComment.Size = New System.Drawing.Size(82, 13)
        Me.lblTechComment.TabIndex = 57
        Me.lblTechComment.Text = "Tech Comment:"
        '
        'lblClientComment
        '
        Me.lblClientComment.AutoSize = True
        Me.lblClientComment.Location = New System.Drawing.Point(20, 117)
        Me.lblClientComment.Name = "lblClientComment"
        Me.lblClientComment.Size = New System.Drawing.Size(83, 13)
        Me.lblClientComment.TabIndex = 56
        Me.lblClientComment.Text = "Client Comment:"
        '
        'lblVehicleID
        '
        Me.lblVehicleID.AutoSize = True
        Me.lblVehicleID.Location = New System.Drawing.Point(47, 68)
        Me.lblVehicleID.Name = "lblVehicleID"
        Me.lblVehicleID.Size = New System.Drawing.Size(56, 13)
        Me.lblVehicleID.TabIndex = 55
        Me.lblVehicleID.Text = "VehicleID:"
        '
        'lblClientID
        '
        Me.lblClientID.AutoSize = True
        Me.lblClientID.Location = New System.Drawing.Point(56, 92)
        Me.lblClientID.Name = "lblClientID"
        Me.lblClientID.Size = New System.Drawing.Size(47, 13)
        Me.lblClientID.TabIndex = 54
        Me.lblClientID.Text = "ClientID:"
        '
        'lblService
        '
        Me.lblService.AutoSize = True
        Me.lblService.Location = New System.Drawing.Point(57, 41)
        Me.lblService.Name = "lblService"
        Me.lblService.Size = New System.Drawing.Size(46, 13)
        Me.lblService.TabIndex = 53
        Me.lblService.Text = "Service:"
        '
        'lblEvtLogPath
        '
        Me.lblEvtLogPath.AutoSize = True
        Me.lblEvtLogPath.Location = New System.Drawing.Point(19, 14)
        Me.lblEvtLogPath.Name = "lblEvtLogPath"
        Me.lblEvtLogPath.Size = New System.Drawing.Size(84, 13)
        Me.lblEvtLogPath.TabIndex = 52
        Me.lblEvtLogPath.Text = "Event Log Path:"
        '
        'dtNextSvcDate
        '
        Me.dtNextSvcDate.Location = New System.Drawing.Point(109, 244)
        Me.dtNextSvcDate.Name = "dtNextSvcDate"
        Me.dtNextSvcDate.Size = New System.Drawing.Size(200, 20)
        Me.dtNextSvcDate.TabIndex = 44
        '
        'txtLastName
        '
        Me.txtLastName.Location = New System.Drawing.Point(109, 400)
        Me.txtLastName.Name = "txtLastName"
        Me.txtLastName.Size = New System.Drawing.Size(143, 20)
        Me.txtLastName.TabIndex = 50
        '
        'txtFirstName
        '
        Me.txtFirstName.Location = New System.Drawing.Point(109, 374)
        Me.txtFirstName.Name = "txtFirstName"
        Me.txtFirstName.Size = New System.Drawing.Size(143, 20)
        Me.txtFirstName.TabIndex = 49
        '
        'txtSerial
        '
        Me.txtSerial.Location = New System.Drawing.Point(109, 348)
        Me.txtSerial.Name = "txtSerial"
        Me.txtSerial.Size = New System.Drawing.Size(143, 20)
        Me.txtSerial.TabIndex = 48
        '
        'txtRelay
        '
        Me.txtRelay.Location = New System.Drawing.Point(109, 322)
        Me.txtRelay.Name = "txtRelay"
        Me.txtRelay.Size = New System.Drawing.Size(143, 20)
        Me.txtRelay.TabIndex = 47
        '
        'txtTechName
        '
        Me.txtTechName.Location = New System.Drawing.Point(109, 296)
        Me.txtTechName.Name = "txtTechName"
        Me.txtTechName.Size = New System.Drawing.Size(143, 20)
        Me.txtTechName.TabIndex = 46
        '
        'txtTechNumber
        '
        Me.txtTechNumber.Location = New System.Drawing.Point(109, 270)
        Me.txtTechNumber.Name = "txtTechNumber"
        Me.txtTechNumber.Size = New System.Drawing.Size(143, 20)
        Me.txtTechNumber.TabIndex = 45
        '
        'txtOdometer
        '
        Me.txtOdometer.Location = New System.Drawing.Point(109, 192)
        Me.txtOdometer.Name = "txtOdometer"
        Me.txtOdometer.Size = New System.Drawing.Size(143, 20)
        Me.txtOdometer.TabIndex = 43
        '
        'chkTampering
        '
        Me.chkTampering.AutoSize = True
        Me.chkTampering.Location = New System.Drawing.Point(305, 195)
        Me.chkTampering.Name = "chkTampering"
        Me.chkTampering.Size = New System.Drawing.Size(76, 17)
        Me.chkTampering.TabIndex = 41
        Me.chkTampering.Text = "Tampering"
        Me.chkTampering.UseVisualStyleBackColor = True
        '
        'txtTamperComment
        '
        Me.txtTamperComment.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTamperComment.Enabled = False
        Me.txtTamperComment.Location = New System.Drawing.Point(109, 166)
        Me.txtTamperComment.Name = "txtTamperComment"
        Me.txtTamperComment.Size = New System.Drawing.Size(523, 20)
        Me.txtTamperComment.TabIndex = 42
        '
        'txtTechComment
        '
        Me.txtTechComment.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTechComment.Location = New System.Drawing.Point(109, 140)
        Me.txtTechComment.Name = "txtTechComment"
        Me.txtTechComment.Size = New System.Drawing.Size(523, 20)
        Me.txtTechComment.TabIndex = 40
        '
        'txtClientComment
        '
        Me.txtClientComment.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtClientComment.Location = New System.Drawing.Point(109, 114)
        Me.txtClientComment.Name = "txtClientComment"
        Me.txtClientComment.Size = New System.Drawing.Size(523, 20)
        Me.txtClientComment.TabIndex = 39
        '
        'txtVehicleID
        '
        Me.txtVehicleID.Location = New System.Drawing.Point(109, 65)
        Me.txtVehicleID.Name = "txtVehicleID"
        Me.txtVehicleID.Size = New System.Drawing.Size(143, 20)
        Me.txtVehicleID.TabIndex = 38
        '
        'txtClientID
        '
        Me.txtClientID.BackColor = System.Drawing.SystemColors.Control
        Me.txtClientID.Enabled = False
        Me.txtClientID.Location = New System.Drawing.Point(109, 89)
        Me.txtClientID.Name = "txtClientID"
        Me.txtClientID.Size = New System.Drawing.Size(143, 20)
        Me.txtClientID.TabIndex = 37
        '
        'txtEventLogPath
        '
        Me.txtEventLogPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtEventLogPath.Location = New System.Drawing.Point(109, 11)
        Me.txtEventLogPath.Name = "txtEventLogPath"
        Me.txtEventLogPath.Size = New System.Drawing.Size(489, 20)
        Me.txtEventLogPath.TabIndex = 35
        '
        'butBrowse
        '
        Me.butBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butBrowse.Location = New System.Drawing.Point(604, 11)
        Me.butBrowse.Name = "butBrowse"
        Me.butBrowse.Size = New System.Drawing.Size(28, 23)
        Me.butBrowse.TabIndex = 70
        Me.butBrowse.Text = "..."
        Me.butBrowse.UseVisualStyleBackColor = True
        '
        'cboServiceID
        '
        Me.cboServiceID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboServiceID.FormattingEnabled = True
        Me.cboServiceID.Location = New System.Drawing.Point(109, 38)
        Me.cboServiceID.Name = "cboServiceID"
        Me.cboServiceID.Size = New System.Drawing.Size(143, 21)
        Me.cboServiceID.TabIndex = 71
        '
        'lblServiceDate
        '
        Me.lblServiceDate.AutoSize = True
        Me.lblServiceDate.Location = New System.Drawing.Point(31, 220)
        Me.lblServiceDate.Name = "lblServiceDate"
        Me.lblServiceDate.Size = New System.Drawing.Size(72, 13)
        Me.lblServiceDate.TabIndex = 72
        Me.lblServiceDate.Text = "Service Date:"
        '
        'dtSvcDate
        '
        Me.dtSvcDate.Location = New System.Drawing.Point(181, 218)
        Me.dtSvcDate.Name = "dtSvcDate"
        Me.dtSvcDate.Size = New System.Drawing.Size(200, 20)
        Me.dtSvcDate.TabIndex = 73
        Me.dtSvcDate.Visible = False
        '
        'chkOverrideServiceDate
        '
        Me.chkOverrideServiceDate.AutoSize = True
        Me.chkOverrideServiceDate.Location = New System.Drawing.Point(109, 219)
        Me.chkOverrideServiceDate.Name = "chkOverrideServiceDate"
        Me.chkOverrideServiceDate.Size = New System.Drawing.Size(66, 17)
        Me.chkOverrideServiceDate.TabIndex = 76
        Me.chkOverrideServiceDate.Text = "Override"
        Me.chkOverrideServiceDate.UseVisualStyleBackColor = True
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tslStatus, Me.tslDetail})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 430)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(639, 22)
        Me.StatusStrip1.TabIndex = 78
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'tslStatus
        '
        Me.tslStatus.AutoSize = False
        Me.tslStatus.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.tslStatus.BorderStyle = System.Windows.Forms.Border3DStyle.Etched
        Me.tslStatus.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tslStatus.Name = "tslStatus"
        Me.tslStatus.Size = New System.Drawing.Size(250, 17)
        '
        'tslDetail
        '
        Me.tslDetail.AutoSize = False
        Me.tslDetail.BorderStyle = System.Windows.Forms.Border3DStyle.Etched
        Me.tslDetail.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tslDetail.Name = "tslDetail"
        Me.tslDetail.Size = New System.Drawing.Size(250, 17)
        Me.tslDetail.Text = "                                                                               "
        '
        'butProcess
        '
        Me.butProcess.Location = New System.Drawing.Point(512, 220)
        Me.butProcess.Name = "butProcess"
        Me.butProcess.Size = New System.Drawing.Size(120, 23)
        Me.butProcess.TabIndex = 79
        Me.butProcess.Text = "Process"
        Me.butProcess.UseVisualStyleBackColor = True
        '
        'butBatchZip
        '
        Me.butBatchZip.Location = New System.Drawing.Point(512, 270)
        Me.butBatchZip.Name = "butBatchZip"
        Me.butBatchZip.Size = New System.Drawing.Size(120, 23)
        Me.butBatchZip.TabIndex = 80
        Me.butBatchZip.Text = "Batch Process (.zip)"
        Me.butBatchZip.UseVisualStyleBackColor = True
        Me.butBatchZip.Visible = False
        '
        'butBatchEvt
        '
        Me.butBatchEvt.Location = New System.Drawing.Point(512, 320)
        Me.butBatchEvt.Name = "butBatchEvt"
        Me.butBatchEvt.Size = New System.Drawing.Size(120, 23)
        Me.butBatchEvt.TabIndex = 81
        Me.butBatchEvt.Text = "Batch Process (.evt)"
        Me.butBatchEvt.UseVisualStyleBackColor = True
        Me.butBatchEvt.Visible = False
        '
        'lblLocation
        '
        Me.lblLocation.AutoSize = True
        Me.lblLocation.Location = New System.Drawing.Point(274, 41)
        Me.lblLocation.Name = "lblLocation"
        Me.lblLocation.Size = New System.Drawing.Size(51, 13)
        Me.lblLocation.TabIndex = 83
        Me.lblLocation.Text = "Location:"
        '
        'lblJuridiction
        '
        Me.lblJuridiction.AutoSize = True
        Me.lblJuridiction.Location = New System.Drawing.Point(263, 68)
        Me.lblJuridiction.Name = "lblJuridiction"
        Me.lblJuridiction.Size = New System.Drawing.Size(62, 13)
        Me.lblJuridiction.TabIndex = 85
        Me.lblJuridiction.Text = "Jurisdiction:"
        '
        'txtJurisdiction
        '
        Me.txtJurisdiction.BackColor = System.Drawing.SystemColors.Control
        Me.txtJurisdiction.Enabled = False
        Me.txtJurisdiction.Location = New System.Drawing.Point(331, 65)
        Me.txtJurisdiction.Name = "txtJurisdiction"
        Me.txtJurisdiction.Size = New System.Drawing.Size(267, 20)
        Me.txtJurisdiction.TabIndex = 84
        '
        'cboLocations
        '
        Me.cboLocations.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLocations.FormattingEnabled = True
        Me.cboLocations.Location = New System.Drawing.Point(330, 38)
        Me.cboLocations.Name = "cboLocations"
        Me.cboLocations.Size = New System.Drawing.Size(268, 21)
        Me.cboLocations.TabIndex = 86
        '
        'fEventLogUpload
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(639, 452)
        Me.Controls.Add(Me.cboLocations)
        Me.Controls.Add(Me.lblJuridiction)
        Me.Controls.Add(Me.txtJurisdiction)
        Me.Controls.Add(Me.lblLocation)
        Me.Controls.Add(Me.butBatchEvt)
        Me.Controls.Add(Me.butBatchZip)
        Me.Controls.Add(Me.butProcess)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.chkOverrideServiceDate)
        Me.Controls.Add(Me.dtSvcDate)
        Me.Controls.Add(Me.lblServiceDate)
        Me.Controls.Add(Me.cboServiceID)
        Me.Controls.Add(Me.butBrowse)
        Me.Controls.Add(Me.lblSvcIDs)
        Me.Controls.Add(Me.lblLastname)
        Me.Controls.Add(Me.lblFirstName)
        Me.Controls.Add(Me.lblSerial)
        Me.Controls.Add(Me.lblRelay)
        Me.Controls.Add(Me.lblTechName)
        Me.Controls.Add(Me.lblTechNo)
        Me.Controls.Add(Me.lblNxtSvcDt)
        Me.Controls.Add(Me.lblOdometer)
        Me.Controls.Add(Me.lblTamperComment)
        Me.Controls.Add(Me.lblTechComment)
        Me.Controls.Add(Me.lblClientComment)
        Me.Controls.Add(Me.lblVehicleID)
        Me.Controls.Add(Me.lblClientID)
        Me.Controls.Add(Me.lblService)
        Me.Controls.Add(Me.lblEvtLogPath)
        Me.Controls.Add(Me.dtNextSvcDate)
        Me.Controls.Add(Me.txtLastName)
        Me.Controls.Add(Me.txtFirstName)
        Me.Controls.Add(Me.txtSerial)
        Me.Controls.Add(Me.txtRelay)
        Me.Controls.Add(Me.txtTechName)
        Me.Controls.Add(Me.txtTechNumber)
        Me.Controls.Add(Me.txtOdometer)
        Me.Controls.Add(Me.chkTampering)
        Me.Controls.Add(Me.txtTamperComment)
        Me.Controls.Add(Me.txtTechComment)
        Me.Controls.Add(Me.txtClientComment)
        Me.Controls.Add(Me.txtVehicleID)
        Me.Controls.Add(Me.txtClientID)
        Me.Controls.Add(Me.txtEventLogPath)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(1278, 550)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(577, 470)
        Me.Name = "fEventLogUpload"
        Me.Text = "Event Log Upload"
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblSvcIDs As System.Windows.Forms.Label
    Friend WithEvents lblLastname As System.Windows.Forms.Label
    Friend WithEvents lblFirstName As System.Windows.Forms.Label
    Friend WithEvents lblSerial As System.Windows.Forms.Label
    Friend WithEvents lblRelay As System.Windows.Forms.Label
    Friend WithEvents lblTechName As System.Windows.Forms.Label
    Friend WithEvents lblTechNo As System.Windows.Forms.Label
    Friend WithEvents lblNxtSvcDt As System.Windows.Forms.Label
    Friend WithEvents lblOdometer As System.Windows.Forms.Label
    Friend WithEvents lblTamperComment As System.Windows.Forms.Label
    Friend WithEvents lblTechComment As System.Windows.Forms.Label
    Friend WithEvents lblClientComment As System.Windows.Forms.Label
    Friend WithEvents lblVehicleID As System.Windows.Forms.Label
    Friend WithEvents lblClientID As System.Windows.Forms.Label
    Friend WithEvents lblService As System.Windows.Forms.Label
    Friend WithEvents lblEvtLogPath As System.Windows.Forms.Label
    Friend WithEvents dtNextSvcDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents txtLastName As System.Windows.Forms.TextBox
    Friend WithEvents txtFirstName As System.Windows.Forms.TextBox
    Friend WithEvents txtSerial As System.Windows.Forms.TextBox
    Friend WithEvents txtRelay As System.Windows.Forms.TextBox
    Friend WithEvents txtTechName As System.Windows.Forms.TextBox
    Friend WithEvents txtTechNumber As System.Windows.Forms.TextBox
    Friend WithEvents txtOdometer As System.Windows.Forms.TextBox
    Friend WithEvents chkTampering As System.Windows.Forms.CheckBox
    Friend WithEvents txtTamperComment As System.Windows.Forms.TextBox
    Friend WithEvents txtTechComment As System.Windows.Forms.TextBox
    Friend WithEvents txtClientComment As System.Windows.Forms.TextBox
    Friend WithEvents txtVehicleID As System.Windows.Forms.TextBox
    Friend WithEvents txtClientID As System.Windows.Forms.TextBox
    Friend WithEvents txtEventLogPath As System.Windows.Forms.TextBox
    Friend WithEvents butBrowse As System.Windows.Forms.Button
    Friend WithEvents cboServiceID As System.Windows.Forms.ComboBox
    Friend WithEvents lblServiceDate As System.Windows.Forms.Label
    Friend WithEvents dtSvcDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents chkOverrideServiceDate As System.Windows.Forms.CheckBox
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents tslStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tslDetail As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents butProcess As System.Windows.Forms.Button
    Friend WithEvents butBatchZip As System.Windows.Forms.Button
    Friend WithEvents butBatchEvt As System.Windows.Forms.Button
    Friend WithEvents lblLocation As System.Windows.Forms.Label
    Friend WithEvents lblJuridiction As System.Windows.Forms.Label
    Friend WithEvents txtJurisdiction As System.Windows.Forms.TextBox
    Friend WithEvents cboLocations As System.Windows.Forms.ComboBox
End Class
