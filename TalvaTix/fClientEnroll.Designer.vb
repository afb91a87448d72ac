Partial Class fClientEnroll
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fClientEnroll))
        Me.grpClient = New System.Windows.Forms.GroupBox
        Me.cbFeeGroupType = New System.Windows.Forms.ComboBox
        Me.lblFeeGroupType = New System.Windows.Forms.Label
        Me.txtReferral = New System.Windows.Forms.TextBox
        Me.cbPreferredContact = New System.Windows.Forms.ComboBox
        Me.lblPreferredContact = New System.Windows.Forms.Label
        Me.txtMonInt = New System.Windows.Forms.TextBox
        Me.cbMonitoringInterval = New System.Windows.Forms.ComboBox
        Me.lblMonInterval = New System.Windows.Forms.Label
        Me.cbMonitorDiscount = New System.Windows.Forms.ComboBox
        Me.cbPromo = New System.Windows.Forms.ComboBox
        Me.txtRemovalFee = New System.Windows.Forms.TextBox
        Me.txtMonitorFee = New System.Windows.Forms.TextBox
        Me.txtInstallFee = New System.Windows.Forms.TextBox
        Me.txtPeriod = New System.Windows.Forms.TextBox
        Me.cbPreferredLanguage = New System.Windows.Forms.ComboBox
        Me.txtComments = New System.Windows.Forms.TextBox
        Me.txtCourtName = New System.Windows.Forms.TextBox
        Me.cbConvictedCounty = New System.Windows.Forms.ComboBox
        Me.cbConvictedState = New System.Windows.Forms.ComboBox
        Me.cbHearAbout = New System.Windows.Forms.ComboBox
        Me.txtEmployer = New System.Windows.Forms.TextBox
        Me.txtEmail = New System.Windows.Forms.TextBox
        Me.lblPromotion = New System.Windows.Forms.Label
        Me.ckIndigent = New System.Windows.Forms.CheckBox
        Me.lblHowHear = New System.Windows.Forms.Label
        Me.lblRemovalFee = New System.Windows.Forms.Label
        Me.dtProgEOPEligibleDate = New System.Windows.Forms.DateTimePicker
        Me.lblPerfLanguage = New System.Windows.Forms.Label
        Me.lblMonitorFee = New System.Windows.Forms.Label
        Me.dtProgApprovalDate = New System.Windows.Forms.DateTimePicker
        Me.lblInstallFee = New System.Windows.Forms.Label
        Me.lblMonitorDiscount = New System.Windows.Forms.Label
        Me.lblStateConviction = New System.Windows.Forms.Label
        Me.lblPeriod = New System.Windows.Forms.Label
        Me.lblReferral = New System.Windows.Forms.Label
        Me.lblCourtName = New System.Windows.Forms.Label
        Me.txtWorkPhone = New System.Windows.Forms.MaskedTextBox
        Me.lblProgEOPEligibleDate = New System.Windows.Forms.Label
        Me.txtCellPhone = New System.Windows.Forms.MaskedTextBox
        Me.cbOptionSetting = New System.Windows.Forms.ComboBox
        Me.lblEmployer = New System.Windows.Forms.Label
        Me.lblOptionFile = New System.Windows.Forms.Label
        Me.lblCountyConviction = New System.Windows.Forms.Label
        Me.lblFeeGroup = New System.Windows.Forms.Label
        Me.cbFeeGroup = New System.Windows.Forms.ComboBox
        Me.txtHomePhone = New System.Windows.Forms.MaskedTextBox
        Me.ckLossProtection = New System.Windows.Forms.CheckBox
        Me.cbHomeCountry = New System.Windows.Forms.ComboBox
        Me.lblCaseNum = New System.Windows.Forms.Label
        Me.txtCaseNum = New System.Windows.Forms.TextBox
        Me.lblProgApprovalDate = New System.Windows.Forms.Label
        Me.lblCountry = New System.Windows.Forms.Label
        Me.lblEmail = New System.Windows.Forms.Label
        Me.lblProgType = New System.Windows.Forms.Label
        Me.cbProgramType = New System.Windows.Forms.ComboBox
        Me.cbIssueState = New System.Windows.Forms.ComboBox
        Me.cbHomeState = New System.Windows.Forms.ComboBox
        Me.txtFName = New System.Windows.Forms.TextBox
        Me.lblDL = New System.Windows.Forms.Label
        Me.txtHomeCity = New System.Windows.Forms.TextBox
        Me.txtDL = New System.Windows.Forms.TextBox
        Me.txtLName = New System.Windows.Forms.TextBox
        Me.lblIssueState = New System.Windows.Forms.Label
        Me.lblComments = New System.Windows.Forms.Label
        Me.lblState = New System.Windows.Forms.Label
        Me.lblLastName = New System.Windows.Forms.Label
        Me.txtHomeAddress2 = New System.Windows.Forms.TextBox
        Me.lblSuffix = New System.Windows.Forms.Label
        Me.lblHomePhone = New System.Windows.Forms.Label
        Me.dtDOB = New System.Windows.Forms.DateTimePicker
        Me.txtMName = New System.Windows.Forms.TextBox
        Me.lblCellPhone = New System.Windows.Forms.Label
        Me.lblCity = New System.Windows.Forms.Label
        Me.lblDOB = New System.Windows.Forms.Label
        Me.lblWorkPhone = New System.Windows.Forms.Label
        Me.lblMidName = New System.Windows.Forms.Label
        Me.lblZip = New System.Windows.Forms.Label
        Me.txtWorkExt = New System.Windows.Forms.TextBox
        Me.lblSex = New System.Windows.Forms.Label
        Me.lblExt = New System.Windows.Forms.Label
        Me.txtHomeAddress1 = New System.Windows.Forms.TextBox
        Me.cbSuffix = New System.Windows.Forms.ComboBox
        Me.cbSex = New System.Windows.Forms.ComboBox
        Me.lblAddress = New System.Windows.Forms.Label
        Me.txtHomeZip = New System.Windows.Forms.TextBox
        Me.lblFirstName = New System.Windows.Forms.Label
        Me.cbBillCountry = New System.Windows.Forms.ComboBox
        Me.lblBillCountry = New System.Windows.Forms.Label
        Me.cbBillState = New System.Windows.Forms.ComboBox
        Me.lblBillState = New System.Windows.Forms.Label
        Me.lblBillAddress = New System.Windows.Forms.Label
        Me.txtBillZip = New System.Windows.Forms.TextBox
        Me.txtBillAddress1 = New System.Windows.Forms.TextBox
        Me.txtBillCity = New System.Windows.Forms.TextBox
        Me.txtBillAddress2 = New System.Windows.Forms.TextBox
        Me.lblBillZip = New System.Windows.Forms.Label
        Me.lblBillCity = New System.Windows.Forms.Label
        Me.grpVehicle = New System.Windows.Forms.GroupBox
        Me.ckRemoteStart = New System.Windows.Forms.CheckBox
        Me.cbEngineRun = New System.Windows.Forms.ComboBox
        Me.lblEngineRun = New System.Windows.Forms.Label
        Me.cbPlateState = New System.Windows.Forms.ComboBox
        Me.cbMakeID = New System.Windows.Forms.ComboBox
        Me.lblMake = New System.Windows.Forms.Label
        Me.lblYear = New System.Windows.Forms.Label
        Me.txtYear = New System.Windows.Forms.TextBox
        Me.lblPlateState = New System.Windows.Forms.Label
        Me.lblModel = New System.Windows.Forms.Label
        Me.txtRegisteredTo = New System.Windows.Forms.TextBox
        Me.txtModel = New System.Windows.Forms.TextBox
        Me.lblRegisteredTo = New System.Windows.Forms.Label
        Me.lblColor = New System.Windows.Forms.Label
        Me.txtLicPlate = New System.Windows.Forms.TextBox
        Me.txtColor = New System.Windows.Forms.TextBox
        Me.lblLicPlate = New System.Windows.Forms.Label
        Me.txtVIN = New System.Windows.Forms.TextBox
        Me.lblVIN = New System.Windows.Forms.Label
        Me.grpBilling = New System.Windows.Forms.GroupBox
        Me.butCancel = New System.Windows.Forms.Button
        Me.lblBlank = New System.Windows.Forms.Label
        Me.butSave = New System.Windows.Forms.Button
        Me.grpClient.SuspendLayout()
        Me.grpVehicle.SuspendLayout()
        Me.grpBilling.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpClient
        '
        Me.grpClient.Controls.Add(Me.cbFeeGroupType)
        Me.grpClient.Controls.Add(Me.lblFeeGroupType)
        Me.grpClient.Controls.Add(Me.txtReferral)
        Me.grpClient.Controls.Add(Me.cbPreferredContact)
        Me.grpClient.Controls.Add(Me.lblPreferredContact)
        Me.grpClient.Controls.Add(Me.txtMonInt)
        Me.grpClient.Controls.Add(Me.cbMonitoringInterval)
        Me.grpClient.Controls.Add(Me.lblMonInterval)
        Me.grpClient.Controls.Add(Me.cbMonitorDiscount)
        Me.grpClient.Controls.Add(Me.cbPromo)
        Me.grpClient.Controls.Add(Me.txtRemovalFee)
        Me.grpClient.Controls.Add(Me.txtMonitorFee)
        Me.grpClient.Controls.Add(Me.txtInstallFee)
        Me.grpClient.Controls.Add(Me.txtPeriod)
        Me.grpClient.Controls.Add(Me.cbPreferredLanguage)
        Me.grpClient.Controls.Add(Me.txtComments)
        Me.grpClient.Controls.Add(Me.txtCourtName)
        Me.grpClient.Controls.Add(Me.cbConvictedCounty)
        Me.grpClient.Controls.Add(Me.cbConvictedState)
        Me.grpClient.Controls.Add(Me.cbHearAbout)
        Me.grpClient.Controls.Add(Me.txtEmployer)
        Me.grpClient.Controls.Add(Me.txtEmail)
        Me.grpClient.Controls.Add(Me.lblPromotion)
        Me.grpClient.Controls.Add(Me.ckIndigent)
        Me.grpClient.Controls.Add(Me.lblHowHear)
        Me.grpClient.Controls.Add(Me.lblRemovalFee)
        Me.grpClient.Controls.Add(Me.dtProgEOPEligibleDate)
        Me.grpClient.Controls.Add(Me.lblPerfLanguage)
        Me.grpClient.Controls.Add(Me.lblMonitorFee)
        Me.grpClient.Controls.Add(Me.dtProgApprovalDate)
        Me.grpClient.Controls.Add(Me.lblInstallFee)
        Me.grpClient.Controls.Add(Me.lblMonitorDiscount)
        Me.grpClient.Controls.Add(Me.lblStateConviction)
        Me.grpClient.Controls.Add(Me.lblPeriod)
        Me.grpClient.Controls.Add(Me.lblReferral)
        Me.grpClient.Controls.Add(Me.lblCourtName)
        Me.grpClient.Controls.Add(Me.txtWorkPhone)
        Me.grpClient.Controls.Add(Me.lblProgEOPEligibleDate)
        Me.grpClient.Controls.Add(Me.txtCellPhone)
        Me.grpClient.Controls.Add(Me.cbOptionSetting)
        Me.grpClient.Controls.Add(Me.lblEmployer)
        Me.grpClient.Controls.Add(Me.lblOptionFile)
        Me.grpClient.Controls.Add(Me.lblCountyConviction)
        Me.grpClient.Controls.Add(Me.lblFeeGroup)
        Me.grpClient.Controls.Add(Me.cbFeeGroup)
        Me.grpClient.Controls.Add(Me.txtHomePhone)
        Me.grpClient.Controls.Add(Me.ckLossProtection)
        Me.grpClient.Controls.Add(Me.cbHomeCountry)
        Me.grpClient.Controls.Add(Me.lblCaseNum)
        Me.grpClient.Controls.Add(Me.txtCaseNum)
        Me.grpClient.Controls.Add(Me.lblProgApprovalDate)
        Me.grpClient.Controls.Add(Me.lblCountry)
        Me.grpClient.Controls.Add(Me.lblEmail)
        Me.grpClient.Controls.Add(Me.lblProgType)
        Me.grpClient.Controls.Add(Me.cbProgramType)
        Me.grpClient.Controls.Add(Me.cbIssueState)
        Me.grpClient.Controls.Add(Me.cbHomeState)
        Me.grpClient.Controls.Add(Me.txtFName)
        Me.grpClient.Controls.Add(Me.lblDL)
        Me.grpClient.Controls.Add(Me.txtHomeCity)
        Me.grpClient.Controls.Add(Me.txtDL)
        Me.grpClient.Controls.Add(Me.txtLName)
        Me.grpClient.Controls.Add(Me.lblIssueState)
        Me.grpClient.Controls.Add(Me.lblComments)
        Me.grpClient.Controls.Add(Me.lblState)
        Me.grpClient.Controls.Add(Me.lblLastName)
        Me.grpClient.Controls.Add(Me.txtHomeAddress2)
        Me.grpClient.Controls.Add(Me.lblSuffix)
        Me.grpClient.Controls.Add(Me.lblHomePhone)
        Me.grpClient.Controls.Add(Me.dtDOB)
        Me.grpClient.Controls.Add(Me.txtMName)
        Me.grpClient.Controls.Add(Me.lblCellPhone)
        Me.grpClient.Controls.Add(Me.lblCity)
        Me.grpClient.Controls.Add(Me.lblDOB)
        Me.grpClient.Controls.Add(Me.lblWorkPhone)
        Me.grpClient.Controls.Add(Me.lblMidName)
        Me.grpClient.Controls.Add(Me.lblZip)
        Me.grpClient.Controls.Add(Me.txtWorkExt)
        Me.grpClient.Controls.Add(Me.lblSex)
        Me.grpClient.Controls.Add(Me.lblExt)
        Me.grpClient.Controls.Add(Me.txtHomeAddress1)
        Me.grpClient.Controls.Add(Me.cbSuffix)
        Me.grpClient.Controls.Add(Me.cbSex)
        Me.grpClient.Controls.Add(Me.lblAddress)
        Me.grpClient.Controls.Add(Me.txtHomeZip)
        Me.grpClient.Controls.Add(Me.lblFirstName)
        Me.grpClient.Location = New System.Drawing.Point(16, 15)
        Me.grpClient.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grpClient.Name = "grpClient"
        Me.grpClient.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grpClient.Size = New System.Drawing.Size(856, 651)
        Me.grpClient.TabIndex = 0
        Me.grpClient.TabStop = False
        Me.grpClient.Text = "Client Information"
        '
        'cbFeeGroupType
        '
        Me.cbFeeGroupType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbFeeGroupType.FormattingEnabled = True
        Me.cbFeeGroupType.Location = New System.Drawing.Point(24, 479)
        Me.cbFeeGroupType.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cbFeeGroupType.Name = "cbFeeGroupType"
        Me.cbFeeGroupType.Size = New System.Drawing.Size(141, 24)
        Me.cbFeeGroupType.TabIndex = 67
        '
        'lblFeeGroupType
        '
        Me.lblFeeGroupType.AutoSize = True
        Me.lblFeeGroupType.Location = New System.Drawing.Point(23, 460)
        Me.lblFeeGroupType.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblFeeGroupType.Name = "lblFeeGroupType"
        Me.lblFeeGroupType.Size = New System.Drawing.Size(116, 17)
        Me.lblFeeGroupType.TabIndex = 66
        Me.lblFeeGroupType.Text = "Fee Group Type:"
        '
        'txtReferral
        '
        Me.txtReferral.Location = New System.Drawing.Point(27, 428)
        Me.txtReferral.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtReferral.Name = "txtReferral"
        Me.txtReferral.Size = New System.Drawing.Size(132, 22)
        Me.txtReferral.TabIndex = 56
        '
        'cbPreferredContact
        '
        Me.cbPreferredContact.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPreferredContact.FormattingEnabled = True
        Me.cbPreferredContact.Location = New System.Drawing.Point(507, 332)
        Me.cbPreferredContact.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cbPreferredContact.Name = "cbPreferredContact"
        Me.cbPreferredContact.Size = New System.Drawing.Size(144, 24)
        Me.cbPreferredContact.TabIndex = 44
        '
        'lblPreferredContact
        '
        Me.lblPreferredContact.AutoSize = True
        Me.lblPreferredContact.Location = New System.Drawing.Point(503, 313)
        Me.lblPreferredContact.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblPreferredContact.Name = "lblPreferredContact"
        Me.lblPreferredContact.Size = New System.Drawing.Size(124, 17)
        Me.lblPreferredContact.TabIndex = 43
        Me.lblPreferredContact.Text = "Preferred Contact:"
        '
        'txtMonInt
        '
        Me.txtMonInt.Location = New System.Drawing.Point(655, 430)
        Me.txtMonInt.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtMonInt.Name = "txtMonInt"
        Me.txtMonInt.Size = New System.Drawing.Size(47, 22)
        Me.txtMonInt.TabIndex = 64
        '
        'cbMonitoringInterval
        '
        Me.cbMonitoringInterval.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbMonitoringInterval.FormattingEnabled = True
        Me.cbMonitoringInterval.Location = New System.Drawing.Point(711, 428)
        Me.cbMonitoringInterval.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cbMonitoringInterval.Name = "cbMonitoringInterval"
        Me.cbMonitoringInterval.Size = New System.Drawing.Size(91, 24)
        Me.cbMonitoringInterval.TabIndex = 65
        '
        'lblMonInterval
        '
        Me.lblMonInterval.AutoSize = True
        Me.lblMonInterval.Location = New System.Drawing.Point(651, 411)
        Me.lblMonInterval.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblMonInterval.Name = "lblMonInterval"
        Me.lblMonInterval.Size = New System.Drawing.Size(128, 17)
        Me.lblMonInterval.TabIndex = 63
        Me.lblMonInterval.Text = "Monitoring Interval:"
        '
        'cbMonitorDiscount
        '
        Me.cbMonitorDiscount.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbMonitorDiscount.FormattingEnabled = True
        Me.cbMonitorDiscount.Location = New System.Drawing.Point(655, 479)
        Me.cbMonitorDiscount.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cbMonitorDiscount.Name = "cbMonitorDiscount"
        Me.cbMonitorDiscount.Size = New System.Drawing.Size(99, 24)
        Me.cbMonitorDiscount.TabIndex = 75
        '
        'cbPromo
        '
        Me.cbPromo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPromo.FormattingEnabled = True
        Me.cbPromo.Location = New System.Drawing.Point(371, 479)
        Me.cbPromo.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cbPromo.Name = "cbPromo"
        Me.cbPromo.Size = New System.Drawing.Size(99, 24)
        Me.cbPromo.TabIndex = 71
        '
        'txtRemovalFee
        '
        Me.txtRemovalFee.Location = New System.Drawing.Point(375, 528)
        Me.txtRemovalFee.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtRemovalFee.Name = "txtRemovalFee"
        Me.txtRemovalFee.Size = New System.Drawing.Size(95, 22)
        Me.txtRemovalFee.TabIndex = 83
        '
        'txtMonitorFee
        '
        Me.txtMonitorFee.Location = New System.Drawing.Point(263, 528)
        Me.txtMonitorFee.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtMonitorFee.Name = "txtMonitorFee"
        Me.txtMonitorFee.Size = New System.Drawing.Size(95, 22)
        Me.txtMonitorFee.TabIndex = 81
        '
        'txtInstallFee
        '
        Me.txtInstallFee.Location = New System.Drawing.Point(147, 528)
        Me.txtInstallFee.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtInstallFee.Name = "txtInstallFee"
        Me.txtInstallFee.Size = New System.Drawing.Size(95, 22)
        Me.txtInstallFee.TabIndex = 79
        '
        'txtPeriod
        '
        Me.txtPeriod.Location = New System.Drawing.Point(25, 528)
        Me.txtPeriod.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtPeriod.Name = "txtPeriod"
        Me.txtPeriod.Size = New System.Drawing.Size(95, 22)
        Me.txtPeriod.TabIndex = 77
        '
        'cbPreferredLanguage
        '
        Me.cbPreferredLanguage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPreferredLanguage.FormattingEnabled = True
        Me.cbPreferredLanguage.Location = New System.Drawing.Point(24, 236)
        Me.cbPreferredLanguage.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cbPreferredLanguage.Name = "cbPreferredLanguage"
        Me.cbPreferredLanguage.Size = New System.Drawing.Size(99, 24)
        Me.cbPreferredLanguage.TabIndex = 22
        '
        'txtComments
        '
        Me.txtComments.Location = New System.Drawing.Point(27, 583)
        Me.txtComments.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtComments.Multiline = True
        Me.txtComments.Name = "txtComments"
        Me.txtComments.Size = New System.Drawing.Size(624, 46)
        Me.txtComments.TabIndex = 85
        '
        'txtCourtName
        '
        Me.txtCourtName.Location = New System.Drawing.Point(181, 428)
        Me.txtCourtName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtCourtName.Name = "txtCourtName"
        Me.txtCourtName.Size = New System.Drawing.Size(132, 22)
        Me.txtCourtName.TabIndex = 58
        '
        'cbConvictedCounty
        '
        Me.cbConvictedCounty.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbConvictedCounty.FormattingEnabled = True
        Me.cbConvictedCounty.Location = New System.Drawing.Point(655, 380)
        Me.cbConvictedCounty.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cbConvictedCounty.Name = "cbConvictedCounty"
        Me.cbConvictedCounty.Size = New System.Drawing.Size(171, 24)
        Me.cbConvictedCounty.TabIndex = 54
        '
        'cbConvictedState
        '
        Me.cbConvictedState.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbConvictedState.FormattingEnabled = True
        Me.cbConvictedState.Location = New System.Drawing.Point(507, 382)
        Me.cbConvictedState.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cbConvictedState.Name = "cbConvictedState"
        Me.cbConvictedState.Size = New System.Drawing.Size(124, 24)
        Me.cbConvictedState.TabIndex = 52
        '
        'cbHearAbout
        '
        Me.cbHearAbout.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbHearAbout.FormattingEnabled = True
        Me.cbHearAbout.Location = New System.Drawing.Point(312, 332)
        Me.cbHearAbout.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cbHearAbout.Name = "cbHearAbout"
        Me.cbHearAbout.Size = New System.Drawing.Size(99, 24)
        Me.cbHearAbout.TabIndex = 42
        '
        'txtEmployer
        '
        Me.txtEmployer.Location = New System.Drawing.Point(168, 334)
        Me.txtEmployer.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtEmployer.Name = "txtEmployer"
        Me.txtEmployer.Size = New System.Drawing.Size(132, 22)
        Me.txtEmployer.TabIndex = 40
        '
        'txtEmail
        '
        Me.txtEmail.Location = New System.Drawing.Point(27, 334)
        Me.txtEmail.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.Size = New System.Drawing.Size(132, 22)
        Me.txtEmail.TabIndex = 38
        '
        'lblPromotion
        '
        Me.lblPromotion.AutoSize = True
        Me.lblPromotion.Location = New System.Drawing.Point(367, 460)
        Me.lblPromotion.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblPromotion.Name = "lblPromotion"
        Me.lblPromotion.Size = New System.Drawing.Size(76, 17)
        Me.lblPromotion.TabIndex = 70
        Me.lblPromotion.Text = "Promotion:"
        '
        'ckIndigent
        '
        Me.ckIndigent.AutoSize = True
        Me.ckIndigent.Location = New System.Drawing.Point(557, 481)
        Me.ckIndigent.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ckIndigent.Name = "ckIndigent"
        Me.ckIndigent.Size = New System.Drawing.Size(80, 21)
        Me.ckIndigent.TabIndex = 73
        Me.ckIndigent.Text = "Indigent"
        Me.ckIndigent.UseVisualStyleBackColor = True
        '
        'lblHowHear
        '
        Me.lblHowHear.AutoSize = True
        Me.lblHowHear.Location = New System.Drawing.Point(309, 313)
        Me.lblHowHear.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblHowHear.Name = "lblHowHear"
        Me.lblHowHear.Size = New System.Drawing.Size(122, 17)
        Me.lblHowHear.TabIndex = 41
        Me.lblHowHear.Text = "How Did you Hear"
        '
        'lblRemovalFee
        '
        Me.lblRemovalFee.AutoSize = True
        Me.lblRemovalFee.Location = New System.Drawing.Point(371, 508)
        Me.lblRemovalFee.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblRemovalFee.Name = "lblRemovalFee"
        Me.lblRemovalFee.Size = New System.Drawing.Size(91, 17)
        Me.lblRemovalFee.TabIndex = 82
        Me.lblRemovalFee.Text = "Removal Fee"
        '
        'dtProgEOPEligibleDate
        '
        Me.dtProgEOPEligibleDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtProgEOPEligibleDate.Location = New System.Drawing.Point(344, 382)
        Me.dtProgEOPEligibleDate.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.dtProgEOPEligibleDate.Name = "dtProgEOPEligibleDate"
        Me.dtProgEOPEligibleDate.ShowCheckBox = True
        Me.dtProgEOPEligibleDate.Size = New System.Drawing.Size(140, 22)
        Me.dtProgEOPEligibleDate.TabIndex = 50
        Me.dtProgEOPEligibleDate.Value = New Date(2006, 6, 29, 8, 17, 0, 0)
        '
        'lblPerfLanguage
        '
        Me.lblPerfLanguage.AutoSize = True
        Me.lblPerfLanguage.Location = New System.Drawing.Point(21, 217)
        Me.lblPerfLanguage.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblPerfLanguage.Name = "lblPerfLanguage"
        Me.lblPerfLanguage.Size = New System.Drawing.Size(136, 17)
        Me.lblPerfLanguage.TabIndex = 21
        Me.lblPerfLanguage.Text = "Preferred Language"
        '
        'lblMonitorFee
        '
        Me.lblMonitorFee.AutoSize = True
        Me.lblMonitorFee.Location = New System.Drawing.Point(259, 508)
        Me.lblMonitorFee.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblMonitorFee.Name = "lblMonitorFee"
        Me.lblMonitorFee.Size = New System.Drawing.Size(83, 17)
        Me.lblMonitorFee.TabIndex = 80
        Me.lblMonitorFee.Text = "Monitor Fee"
        '
        'dtProgApprovalDate
        '
        Me.dtProgApprovalDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtProgApprovalDate.Location = New System.Drawing.Point(189, 382)
        Me.dtProgApprovalDate.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.dtProgApprovalDate.Name = "dtProgApprovalDate"
        Me.dtProgApprovalDate.ShowCheckBox = True
        Me.dtProgApprovalDate.Size = New System.Drawing.Size(140, 22)
        Me.dtProgApprovalDate.TabIndex = 48
        Me.dtProgApprovalDate.Value = New Date(2006, 6, 29, 8, 17, 0, 0)
        '
        'lblInstallFee
        '
        Me.lblInstallFee.AutoSize = True
        Me.lblInstallFee.Location = New System.Drawing.Point(143, 508)
        Me.lblInstallFee.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblInstallFee.Name = "lblInstallFee"
        Me.lblInstallFee.Size = New System.Drawing.Size(72, 17)
        Me.lblInstallFee.TabIndex = 78
        Me.lblInstallFee.Text = "Install Fee"
        '
        'lblMonitorDiscount
        '
        Me.lblMonitorDiscount.AutoSize = True
        Me.lblMonitorDiscount.Location = New System.Drawing.Point(651, 460)
        Me.lblMonitorDiscount.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblMonitorDiscount.Name = "lblMonitorDiscount"
        Me.lblMonitorDiscount.Size = New System.Drawing.Size(114, 17)
        Me.lblMonitorDiscount.TabIndex = 74
        Me.lblMonitorDiscount.Text = "Monitor Discount"
        '
        'lblStateConviction
        '
        Me.lblStateConviction.AutoSize = True
        Me.lblStateConviction.Location = New System.Drawing.Point(503, 362)
        Me.lblStateConviction.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblStateConviction.Name = "lblStateConviction"
        Me.lblStateConviction.Size = New System.Drawing.Size(126, 17)
        Me.lblStateConviction.TabIndex = 51
        Me.lblStateConviction.Text = "State of Conviction"
        '
        'lblPeriod
        '
        Me.lblPeriod.AutoSize = True
        Me.lblPeriod.Location = New System.Drawing.Point(20, 508)
        Me.lblPeriod.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblPeriod.Name = "lblPeriod"
        Me.lblPeriod.Size = New System.Drawing.Size(49, 17)
        Me.lblPeriod.TabIndex = 76
        Me.lblPeriod.Text = "Period"
        '
        'lblReferral
        '
        Me.lblReferral.AutoSize = True
        Me.lblReferral.Location = New System.Drawing.Point(20, 410)
        Me.lblReferral.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblReferral.Name = "lblReferral"
        Me.lblReferral.Size = New System.Drawing.Size(59, 17)
        Me.lblReferral.TabIndex = 55
        Me.lblReferral.Text = "Referral"
        '
        'lblCourtName
        '
        Me.lblCourtName.AutoSize = True
        Me.lblCourtName.Location = New System.Drawing.Point(180, 409)
        Me.lblCourtName.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCourtName.Name = "lblCourtName"
        Me.lblCourtName.Size = New System.Drawing.Size(83, 17)
        Me.lblCourtName.TabIndex = 57
        Me.lblCourtName.Text = "Court Name"
        '
        'txtWorkPhone
        '
        Me.txtWorkPhone.Location = New System.Drawing.Point(308, 236)
        Me.txtWorkPhone.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtWorkPhone.Mask = "000-000-0000"
        Me.txtWorkPhone.Name = "txtWorkPhone"
        Me.txtWorkPhone.Size = New System.Drawing.Size(111, 22)
        Me.txtWorkPhone.TabIndex = 26
        Me.txtWorkPhone.TextMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
        '
        'lblProgEOPEligibleDate
        '
        Me.lblProgEOPEligibleDate.AutoSize = True
        Me.lblProgEOPEligibleDate.Location = New System.Drawing.Point(340, 362)
        Me.lblProgEOPEligibleDate.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblProgEOPEligibleDate.Name = "lblProgEOPEligibleDate"
        Me.lblProgEOPEligibleDate.Size = New System.Drawing.Size(144, 17)
        Me.lblProgEOPEligibleDate.TabIndex = 49
        Me.lblProgEOPEligibleDate.Text = "Program EOP Eligible"
        '
        'txtCellPhone
        '
        Me.txtCellPhone.Location = New System.Drawing.Point(536, 236)
        Me.txtCellPhone.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtCellPhone.Mask = "000-000-0000"
        Me.txtCellPhone.Name = "txtCellPhone"
        Me.txtCellPhone.Size = New System.Drawing.Size(111, 22)
        Me.txtCellPhone.TabIndex = 30
        Me.txtCellPhone.TextMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
        '
        'cbOptionSetting
        '
        Me.cbOptionSetting.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbOptionSetting.FormattingEnabled = True
        Me.cbOptionSetting.Location = New System.Drawing.Point(471, 428)
        Me.cbOptionSetting.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cbOptionSetting.Name = "cbOptionSetting"
        Me.cbOptionSetting.Size = New System.Drawing.Size(160, 24)
        Me.cbOptionSetting.TabIndex = 62
        '
        'lblEmployer
        '
        Me.lblEmployer.AutoSize = True
        Me.lblEmployer.Location = New System.Drawing.Point(167, 314)
        Me.lblEmployer.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblEmployer.Name = "lblEmployer"
        Me.lblEmployer.Size = New System.Drawing.Size(67, 17)
        Me.lblEmployer.TabIndex = 39
        Me.lblEmployer.Text = "Employer"
        '
        'lblOptionFile
        '
        Me.lblOptionFile.AutoSize = True
        Me.lblOptionFile.Location = New System.Drawing.Point(467, 409)
        Me.lblOptionFile.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblOptionFile.Name = "lblOptionFile"
        Me.lblOptionFile.Size = New System.Drawing.Size(80, 17)
        Me.lblOptionFile.TabIndex = 61
        Me.lblOptionFile.Text = "Option File:"
        '
        'lblCountyConviction
        '
        Me.lblCountyConviction.AutoSize = True
        Me.lblCountyConviction.Location = New System.Drawing.Point(651, 362)
        Me.lblCountyConviction.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCountyConviction.Name = "lblCountyConviction"
        Me.lblCountyConviction.Size = New System.Drawing.Size(137, 17)
        Me.lblCountyConviction.TabIndex = 53
        Me.lblCountyConviction.Text = "County of Conviction"
        '
        'lblFeeGroup
        '
        Me.lblFeeGroup.AutoSize = True
        Me.lblFeeGroup.Location = New System.Drawing.Point(191, 460)
        Me.lblFeeGroup.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblFeeGroup.Name = "lblFeeGroup"
        Me.lblFeeGroup.Size = New System.Drawing.Size(80, 17)
        Me.lblFeeGroup.TabIndex = 68
        Me.lblFeeGroup.Text = "Fee Group:"
        '
        'cbFeeGroup
        '
        Me.cbFeeGroup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbFeeGroup.FormattingEnabled = True
        Me.cbFeeGroup.Location = New System.Drawing.Point(195, 479)
        Me.cbFeeGroup.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cbFeeGroup.Name = "cbFeeGroup"
        Me.cbFeeGroup.Size = New System.Drawing.Size(153, 24)
        Me.cbFeeGroup.TabIndex = 69
        '
        'txtHomePhone
        '
        Me.txtHomePhone.Location = New System.Drawing.Point(171, 236)
        Me.txtHomePhone.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtHomePhone.Mask = "000-000-0000"
        Me.txtHomePhone.Name = "txtHomePhone"
        Me.txtHomePhone.Size = New System.Drawing.Size(111, 22)
        Me.txtHomePhone.TabIndex = 24
        Me.txtHomePhone.TextMaskFormat = System.Windows.Forms.MaskFormat.ExcludePromptAndLiterals
        '
        'ckLossProtection
        '
        Me.ckLossProtection.AutoSize = True
        Me.ckLossProtection.Location = New System.Drawing.Point(485, 481)
        Me.ckLossProtection.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ckLossProtection.Name = "ckLossProtection"
        Me.ckLossProtection.Size = New System.Drawing.Size(56, 21)
        Me.ckLossProtection.TabIndex = 72
        Me.ckLossProtection.Text = "LPP"
        Me.ckLossProtection.UseVisualStyleBackColor = True
        '
        'cbHomeCountry
        '
        Me.cbHomeCountry.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbHomeCountry.FormattingEnabled = True
        Me.cbHomeCountry.Location = New System.Drawing.Point(359, 176)
        Me.cbHomeCountry.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cbHomeCountry.Name = "cbHomeCountry"
        Me.cbHomeCountry.Size = New System.Drawing.Size(132, 24)
        Me.cbHomeCountry.TabIndex = 20
        '
        'lblCaseNum
        '
        Me.lblCaseNum.AutoSize = True
        Me.lblCaseNum.Location = New System.Drawing.Point(319, 409)
        Me.lblCaseNum.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCaseNum.Name = "lblCaseNum"
        Me.lblCaseNum.Size = New System.Drawing.Size(56, 17)
        Me.lblCaseNum.TabIndex = 59
        Me.lblCaseNum.Text = "Case #:"
        '
        'txtCaseNum
        '
        Me.txtCaseNum.Location = New System.Drawing.Point(323, 428)
        Me.txtCaseNum.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtCaseNum.Name = "txtCaseNum"
        Me.txtCaseNum.Size = New System.Drawing.Size(132, 22)
        Me.txtCaseNum.TabIndex = 60
        '
        'lblProgApprovalDate
        '
        Me.lblProgApprovalDate.AutoSize = True
        Me.lblProgApprovalDate.Location = New System.Drawing.Point(185, 362)
        Me.lblProgApprovalDate.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblProgApprovalDate.Name = "lblProgApprovalDate"
        Me.lblProgApprovalDate.Size = New System.Drawing.Size(122, 17)
        Me.lblProgApprovalDate.TabIndex = 47
        Me.lblProgApprovalDate.Text = "Program Approval"
        '
        'lblCountry
        '
        Me.lblCountry.AutoSize = True
        Me.lblCountry.Location = New System.Drawing.Point(355, 156)
        Me.lblCountry.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCountry.Name = "lblCountry"
        Me.lblCountry.Size = New System.Drawing.Size(57, 17)
        Me.lblCountry.TabIndex = 19
        Me.lblCountry.Text = "Country"
        '
        'lblEmail
        '
        Me.lblEmail.AutoSize = True
        Me.lblEmail.Location = New System.Drawing.Point(21, 314)
        Me.lblEmail.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblEmail.Name = "lblEmail"
        Me.lblEmail.Size = New System.Drawing.Size(42, 17)
        Me.lblEmail.TabIndex = 37
        Me.lblEmail.Text = "Email"
        '
        'lblProgType
        '
        Me.lblProgType.AutoSize = True
        Me.lblProgType.Location = New System.Drawing.Point(20, 362)
        Me.lblProgType.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblProgType.Name = "lblProgType"
        Me.lblProgType.Size = New System.Drawing.Size(102, 17)
        Me.lblProgType.TabIndex = 45
        Me.lblProgType.Text = "Program Type:"
        '
        'cbProgramType
        '
        Me.cbProgramType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbProgramType.FormattingEnabled = True
        Me.cbProgramType.Location = New System.Drawing.Point(24, 380)
        Me.cbProgramType.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cbProgramType.Name = "cbProgramType"
        Me.cbProgramType.Size = New System.Drawing.Size(144, 24)
        Me.cbProgramType.TabIndex = 46
        '
        'cbIssueState
        '
        Me.cbIssueState.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbIssueState.FormattingEnabled = True
        Me.cbIssueState.Location = New System.Drawing.Point(327, 284)
        Me.cbIssueState.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cbIssueState.Name = "cbIssueState"
        Me.cbIssueState.Size = New System.Drawing.Size(99, 24)
        Me.cbIssueState.TabIndex = 36
        '
        'cbHomeState
        '
        Me.cbHomeState.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbHomeState.FormattingEnabled = True
        Me.cbHomeState.Location = New System.Drawing.Point(168, 177)
        Me.cbHomeState.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cbHomeState.Name = "cbHomeState"
        Me.cbHomeState.Size = New System.Drawing.Size(99, 24)
        Me.cbHomeState.TabIndex = 16
        '
        'txtFName
        '
        Me.txtFName.Location = New System.Drawing.Point(27, 49)
        Me.txtFName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtFName.Name = "txtFName"
        Me.txtFName.Size = New System.Drawing.Size(132, 22)
        Me.txtFName.TabIndex = 1
        '
        'lblDL
        '
        Me.lblDL.AutoSize = True
        Me.lblDL.Location = New System.Drawing.Point(172, 265)
        Me.lblDL.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblDL.Name = "lblDL"
        Me.lblDL.Size = New System.Drawing.Size(110, 17)
        Me.lblDL.TabIndex = 33
        Me.lblDL.Text = "Drivers License:"
        '
        'txtHomeCity
        '
        Me.txtHomeCity.Location = New System.Drawing.Point(27, 177)
        Me.txtHomeCity.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtHomeCity.Name = "txtHomeCity"
        Me.txtHomeCity.Size = New System.Drawing.Size(132, 22)
        Me.txtHomeCity.TabIndex = 14
        '
        'txtDL
        '
        Me.txtDL.Location = New System.Drawing.Point(176, 284)
        Me.txtDL.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtDL.Name = "txtDL"
        Me.txtDL.Size = New System.Drawing.Size(132, 22)
        Me.txtDL.TabIndex = 34
        '
        'txtLName
        '
        Me.txtLName.Location = New System.Drawing.Point(276, 49)
        Me.txtLName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtLName.Name = "txtLName"
        Me.txtLName.Size = New System.Drawing.Size(132, 22)
        Me.txtLName.TabIndex = 5
        '
        'lblIssueState
        '
        Me.lblIssueState.AutoSize = True
        Me.lblIssueState.Location = New System.Drawing.Point(323, 265)
        Me.lblIssueState.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblIssueState.Name = "lblIssueState"
        Me.lblIssueState.Size = New System.Drawing.Size(93, 17)
        Me.lblIssueState.TabIndex = 35
        Me.lblIssueState.Text = "Issuing State:"
        '
        'lblComments
        '
        Me.lblComments.AutoSize = True
        Me.lblComments.Location = New System.Drawing.Point(20, 564)
        Me.lblComments.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblComments.Name = "lblComments"
        Me.lblComments.Size = New System.Drawing.Size(67, 17)
        Me.lblComments.TabIndex = 84
        Me.lblComments.Text = "Comment"
        '
        'lblState
        '
        Me.lblState.AutoSize = True
        Me.lblState.Location = New System.Drawing.Point(164, 158)
        Me.lblState.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblState.Name = "lblState"
        Me.lblState.Size = New System.Drawing.Size(41, 17)
        Me.lblState.TabIndex = 15
        Me.lblState.Text = "State"
        '
        'lblLastName
        '
        Me.lblLastName.AutoSize = True
        Me.lblLastName.Location = New System.Drawing.Point(276, 31)
        Me.lblLastName.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLastName.Name = "lblLastName"
        Me.lblLastName.Size = New System.Drawing.Size(76, 17)
        Me.lblLastName.TabIndex = 4
        Me.lblLastName.Text = "Last Name"
        '
        'txtHomeAddress2
        '
        Me.txtHomeAddress2.Location = New System.Drawing.Point(27, 129)
        Me.txtHomeAddress2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtHomeAddress2.Name = "txtHomeAddress2"
        Me.txtHomeAddress2.Size = New System.Drawing.Size(277, 22)
        Me.txtHomeAddress2.TabIndex = 12
        '
        'lblSuffix
        '
        Me.lblSuffix.AutoSize = True
        Me.lblSuffix.Location = New System.Drawing.Point(420, 30)
        Me.lblSuffix.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSuffix.Name = "lblSuffix"
        Me.lblSuffix.Size = New System.Drawing.Size(42, 17)
        Me.lblSuffix.TabIndex = 6
        Me.lblSuffix.Text = "Suffix"
        '
        'lblHomePhone
        '
        Me.lblHomePhone.AutoSize = True
        Me.lblHomePhone.Location = New System.Drawing.Point(171, 217)
        Me.lblHomePhone.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblHomePhone.Name = "lblHomePhone"
        Me.lblHomePhone.Size = New System.Drawing.Size(94, 17)
        Me.lblHomePhone.TabIndex = 23
        Me.lblHomePhone.Text = "Home Phone:"
        '
        'dtDOB
        '
        Me.dtDOB.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtDOB.Location = New System.Drawing.Point(24, 284)
        Me.dtDOB.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.dtDOB.Name = "dtDOB"
        Me.dtDOB.ShowCheckBox = True
        Me.dtDOB.Size = New System.Drawing.Size(139, 22)
        Me.dtDOB.TabIndex = 32
        Me.dtDOB.Value = New Date(2006, 6, 29, 8, 17, 0, 0)
        '
        'txtMName
        '
        Me.txtMName.Location = New System.Drawing.Point(168, 49)
        Me.txtMName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtMName.Name = "txtMName"
        Me.txtMName.Size = New System.Drawing.Size(96, 22)
        Me.txtMName.TabIndex = 3
        '
        'lblCellPhone
        '
        Me.lblCellPhone.AutoSize = True
        Me.lblCellPhone.Location = New System.Drawing.Point(532, 217)
        Me.lblCellPhone.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCellPhone.Name = "lblCellPhone"
        Me.lblCellPhone.Size = New System.Drawing.Size(80, 17)
        Me.lblCellPhone.TabIndex = 29
        Me.lblCellPhone.Text = "Cell Phone:"
        '
        'lblCity
        '
        Me.lblCity.AutoSize = True
        Me.lblCity.Location = New System.Drawing.Point(23, 158)
        Me.lblCity.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCity.Name = "lblCity"
        Me.lblCity.Size = New System.Drawing.Size(31, 17)
        Me.lblCity.TabIndex = 13
        Me.lblCity.Text = "City"
        '
        'lblDOB
        '
        Me.lblDOB.AutoSize = True
        Me.lblDOB.Location = New System.Drawing.Point(20, 265)
        Me.lblDOB.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblDOB.Name = "lblDOB"
        Me.lblDOB.Size = New System.Drawing.Size(42, 17)
        Me.lblDOB.TabIndex = 31
        Me.lblDOB.Text = "DOB:"
        '
        'lblWorkPhone
        '
        Me.lblWorkPhone.AutoSize = True
        Me.lblWorkPhone.Location = New System.Drawing.Point(304, 217)
        Me.lblWorkPhone.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblWorkPhone.Name = "lblWorkPhone"
        Me.lblWorkPhone.Size = New System.Drawing.Size(98, 17)
        Me.lblWorkPhone.TabIndex = 25
        Me.lblWorkPhone.Text = "Work Phone:_"
        '
        'lblMidName
        '
        Me.lblMidName.AutoSize = True
        Me.lblMidName.Location = New System.Drawing.Point(168, 31)
        Me.lblMidName.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblMidName.Name = "lblMidName"
        Me.lblMidName.Size = New System.Drawing.Size(90, 17)
        Me.lblMidName.TabIndex = 2
        Me.lblMidName.Text = "Middle Name"
        '
        'lblZip
        '
        Me.lblZip.AutoSize = True
        Me.lblZip.Location = New System.Drawing.Point(280, 158)
        Me.lblZip.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblZip.Name = "lblZip"
        Me.lblZip.Size = New System.Drawing.Size(28, 17)
        Me.lblZip.TabIndex = 17
        Me.lblZip.Text = "Zip"
        '
        'txtWorkExt
        '
        Me.txtWorkExt.Location = New System.Drawing.Point(449, 236)
        Me.txtWorkExt.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtWorkExt.Name = "txtWorkExt"
        Me.txtWorkExt.Size = New System.Drawing.Size(51, 22)
        Me.txtWorkExt.TabIndex = 28
        '
        'lblSex
        '
        Me.lblSex.AutoSize = True
        Me.lblSex.Location = New System.Drawing.Point(561, 27)
        Me.lblSex.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSex.Name = "lblSex"
        Me.lblSex.Size = New System.Drawing.Size(31, 17)
        Me.lblSex.TabIndex = 8
        Me.lblSex.Text = "Sex"
        '
        'lblExt
        '
        Me.lblExt.AutoSize = True
        Me.lblExt.Location = New System.Drawing.Point(445, 217)
        Me.lblExt.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblExt.Name = "lblExt"
        Me.lblExt.Size = New System.Drawing.Size(31, 17)
        Me.lblExt.TabIndex = 27
        Me.lblExt.Text = "Ext:"
        '
        'txtHomeAddress1
        '
        Me.txtHomeAddress1.Location = New System.Drawing.Point(27, 97)
        Me.txtHomeAddress1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtHomeAddress1.Name = "txtHomeAddress1"
        Me.txtHomeAddress1.Size = New System.Drawing.Size(277, 22)
        Me.txtHomeAddress1.TabIndex = 11
        '
        'cbSuffix
        '
        Me.cbSuffix.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbSuffix.FormattingEnabled = True
        Me.cbSuffix.Location = New System.Drawing.Point(424, 48)
        Me.cbSuffix.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cbSuffix.Name = "cbSuffix"
        Me.cbSuffix.Size = New System.Drawing.Size(121, 24)
        Me.cbSuffix.TabIndex = 7
        '
        'cbSex
        '
        Me.cbSex.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbSex.FormattingEnabled = True
        Me.cbSex.Location = New System.Drawing.Point(565, 48)
        Me.cbSex.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cbSex.Name = "cbSex"
        Me.cbSex.Size = New System.Drawing.Size(99, 24)
        Me.cbSex.TabIndex = 9
        '
        'lblAddress
        '
        Me.lblAddress.AutoSize = True
        Me.lblAddress.Location = New System.Drawing.Point(23, 78)
        Me.lblAddress.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblAddress.Name = "lblAddress"
        Me.lblAddress.Size = New System.Drawing.Size(64, 17)
        Me.lblAddress.TabIndex = 10
        Me.lblAddress.Text = "Address:"
        '
        'txtHomeZip
        '
        Me.txtHomeZip.Location = New System.Drawing.Point(284, 177)
        Me.txtHomeZip.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtHomeZip.Name = "txtHomeZip"
        Me.txtHomeZip.Size = New System.Drawing.Size(49, 22)
        Me.txtHomeZip.TabIndex = 18
        '
        'lblFirstName
        '
        Me.lblFirstName.AutoSize = True
        Me.lblFirstName.Location = New System.Drawing.Point(23, 30)
        Me.lblFirstName.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblFirstName.Name = "lblFirstName"
        Me.lblFirstName.Size = New System.Drawing.Size(76, 17)
        Me.lblFirstName.TabIndex = 0
        Me.lblFirstName.Text = "First Name"
        '
        'cbBillCountry
        '
        Me.cbBillCountry.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbBillCountry.FormattingEnabled = True
        Me.cbBillCountry.Location = New System.Drawing.Point(36, 177)
        Me.cbBillCountry.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cbBillCountry.Name = "cbBillCountry"
        Me.cbBillCountry.Size = New System.Drawing.Size(132, 24)
        Me.cbBillCountry.TabIndex = 10
        '
        'lblBillCountry
        '
        Me.lblBillCountry.AutoSize = True
        Me.lblBillCountry.Location = New System.Drawing.Point(32, 158)
        Me.lblBillCountry.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblBillCountry.Name = "lblBillCountry"
        Me.lblBillCountry.Size = New System.Drawing.Size(57, 17)
        Me.lblBillCountry.TabIndex = 9
        Me.lblBillCountry.Text = "Country"
        '
        'cbBillState
        '
        Me.cbBillState.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbBillState.FormattingEnabled = True
        Me.cbBillState.Location = New System.Drawing.Point(177, 128)
        Me.cbBillState.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cbBillState.Name = "cbBillState"
        Me.cbBillState.Size = New System.Drawing.Size(99, 24)
        Me.cbBillState.TabIndex = 6
        '
        'lblBillState
        '
        Me.lblBillState.AutoSize = True
        Me.lblBillState.Location = New System.Drawing.Point(173, 110)
        Me.lblBillState.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblBillState.Name = "lblBillState"
        Me.lblBillState.Size = New System.Drawing.Size(41, 17)
        Me.lblBillState.TabIndex = 5
        Me.lblBillState.Text = "State"
        '
        'lblBillAddress
        '
        Me.lblBillAddress.AutoSize = True
        Me.lblBillAddress.Location = New System.Drawing.Point(32, 30)
        Me.lblBillAddress.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblBillAddress.Name = "lblBillAddress"
        Me.lblBillAddress.Size = New System.Drawing.Size(105, 17)
        Me.lblBillAddress.TabIndex = 0
        Me.lblBillAddress.Text = "Billing Address:"
        '
        'txtBillZip
        '
        Me.txtBillZip.Location = New System.Drawing.Point(293, 129)
        Me.txtBillZip.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtBillZip.Name = "txtBillZip"
        Me.txtBillZip.Size = New System.Drawing.Size(55, 22)
        Me.txtBillZip.TabIndex = 8
        '
        'txtBillAddress1
        '
        Me.txtBillAddress1.Location = New System.Drawing.Point(36, 49)
        Me.txtBillAddress1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtBillAddress1.Name = "txtBillAddress1"
        Me.txtBillAddress1.Size = New System.Drawing.Size(277, 22)
        Me.txtBillAddress1.TabIndex = 1
        '
        'txtBillCity
        '
        Me.txtBillCity.Location = New System.Drawing.Point(36, 129)
        Me.txtBillCity.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtBillCity.Name = "txtBillCity"
        Me.txtBillCity.Size = New System.Drawing.Size(132, 22)
        Me.txtBillCity.TabIndex = 4
        '
        'txtBillAddress2
        '
        Me.txtBillAddress2.Location = New System.Drawing.Point(36, 81)
        Me.txtBillAddress2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtBillAddress2.Name = "txtBillAddress2"
        Me.txtBillAddress2.Size = New System.Drawing.Size(277, 22)
        Me.txtBillAddress2.TabIndex = 2
        '
        'lblBillZip
        '
        Me.lblBillZip.AutoSize = True
        Me.lblBillZip.Location = New System.Drawing.Point(289, 110)
        Me.lblBillZip.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblBillZip.Name = "lblBillZip"
        Me.lblBillZip.Size = New System.Drawing.Size(28, 17)
        Me.lblBillZip.TabIndex = 7
        Me.lblBillZip.Text = "Zip"
        '
        'lblBillCity
        '
        Me.lblBillCity.AutoSize = True
        Me.lblBillCity.Location = New System.Drawing.Point(32, 110)
        Me.lblBillCity.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblBillCity.Name = "lblBillCity"
        Me.lblBillCity.Size = New System.Drawing.Size(31, 17)
        Me.lblBillCity.TabIndex = 3
        Me.lblBillCity.Text = "City"
        '
        'grpVehicle
        '
        Me.grpVehicle.Controls.Add(Me.ckRemoteStart)
        Me.grpVehicle.Controls.Add(Me.cbEngineRun)
        Me.grpVehicle.Controls.Add(Me.lblEngineRun)
        Me.grpVehicle.Controls.Add(Me.cbPlateState)
        Me.grpVehicle.Controls.Add(Me.cbMakeID)
        Me.grpVehicle.Controls.Add(Me.lblMake)
        Me.grpVehicle.Controls.Add(Me.lblYear)
        Me.grpVehicle.Controls.Add(Me.txtYear)
        Me.grpVehicle.Controls.Add(Me.lblPlateState)
        Me.grpVehicle.Controls.Add(Me.lblModel)
        Me.grpVehicle.Controls.Add(Me.txtRegisteredTo)
        Me.grpVehicle.Controls.Add(Me.txtModel)
        Me.grpVehicle.Controls.Add(Me.lblRegisteredTo)
        Me.grpVehicle.Controls.Add(Me.lblColor)
        Me.grpVehicle.Controls.Add(Me.txtLicPlate)
        Me.grpVehicle.Controls.Add(Me.txtColor)
        Me.grpVehicle.Controls.Add(Me.lblLicPlate)
        Me.grpVehicle.Controls.Add(Me.txtVIN)
        Me.grpVehicle.Controls.Add(Me.lblVIN)
        Me.grpVehicle.Location = New System.Drawing.Point(16, 694)
        Me.grpVehicle.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grpVehicle.Name = "grpVehicle"
        Me.grpVehicle.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grpVehicle.Size = New System.Drawing.Size(856, 183)
        Me.grpVehicle.TabIndex = 1
        Me.grpVehicle.TabStop = False
        Me.grpVehicle.Text = "Vehicle"
        '
        'ckRemoteStart
        '
        Me.ckRemoteStart.AutoSize = True
        Me.ckRemoteStart.Location = New System.Drawing.Point(471, 89)
        Me.ckRemoteStart.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ckRemoteStart.Name = "ckRemoteStart"
        Me.ckRemoteStart.Size = New System.Drawing.Size(113, 21)
        Me.ckRemoteStart.TabIndex = 12
        Me.ckRemoteStart.Text = "Remote Start"
        Me.ckRemoteStart.UseVisualStyleBackColor = True
        '
        'cbEngineRun
        '
        Me.cbEngineRun.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbEngineRun.FormattingEnabled = True
        Me.cbEngineRun.Location = New System.Drawing.Point(372, 150)
        Me.cbEngineRun.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cbEngineRun.Name = "cbEngineRun"
        Me.cbEngineRun.Size = New System.Drawing.Size(160, 24)
        Me.cbEngineRun.TabIndex = 18
        '
        'lblEngineRun
        '
        Me.lblEngineRun.AutoSize = True
        Me.lblEngineRun.Location = New System.Drawing.Point(368, 132)
        Me.lblEngineRun.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblEngineRun.Name = "lblEngineRun"
        Me.lblEngineRun.Size = New System.Drawing.Size(122, 17)
        Me.lblEngineRun.TabIndex = 17
        Me.lblEngineRun.Text = "Engine Run Type:"
        '
        'cbPlateState
        '
        Me.cbPlateState.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPlateState.FormattingEnabled = True
        Me.cbPlateState.Location = New System.Drawing.Point(27, 150)
        Me.cbPlateState.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cbPlateState.Name = "cbPlateState"
        Me.cbPlateState.Size = New System.Drawing.Size(160, 24)
        Me.cbPlateState.TabIndex = 14
        '
        'cbMakeID
        '
        Me.cbMakeID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbMakeID.FormattingEnabled = True
        Me.cbMakeID.Location = New System.Drawing.Point(177, 37)
        Me.cbMakeID.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cbMakeID.Name = "cbMakeID"
        Me.cbMakeID.Size = New System.Drawing.Size(160, 24)
        Me.cbMakeID.TabIndex = 3
        '
        'lblMake
        '
        Me.lblMake.AutoSize = True
        Me.lblMake.Location = New System.Drawing.Point(173, 18)
        Me.lblMake.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblMake.Name = "lblMake"
        Me.lblMake.Size = New System.Drawing.Size(42, 17)
        Me.lblMake.TabIndex = 2
        Me.lblMake.Text = "Make"
        '
        'lblYear
        '
        Me.lblYear.AutoSize = True
        Me.lblYear.Location = New System.Drawing.Point(20, 18)
        Me.lblYear.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblYear.Name = "lblYear"
        Me.lblYear.Size = New System.Drawing.Size(38, 17)
        Me.lblYear.TabIndex = 0
        Me.lblYear.Text = "Year"
        '
        'txtYear
        '
        Me.txtYear.Location = New System.Drawing.Point(27, 38)
        Me.txtYear.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtYear.Name = "txtYear"
        Me.txtYear.Size = New System.Drawing.Size(132, 22)
        Me.txtYear.TabIndex = 1
        '
        'lblPlateState
        '
        Me.lblPlateState.AutoSize = True
        Me.lblPlateState.Location = New System.Drawing.Point(23, 132)
        Me.lblPlateState.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblPlateState.Name = "lblPlateState"
        Me.lblPlateState.Size = New System.Drawing.Size(129, 17)
        Me.lblPlateState.TabIndex = 13
        Me.lblPlateState.Text = "Plate Issuing State:"
        '
        'lblModel
        '
        Me.lblModel.AutoSize = True
        Me.lblModel.Location = New System.Drawing.Point(355, 18)
        Me.lblModel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblModel.Name = "lblModel"
        Me.lblModel.Size = New System.Drawing.Size(46, 17)
        Me.lblModel.TabIndex = 4
        Me.lblModel.Text = "Model"
        '
        'txtRegisteredTo
        '
        Me.txtRegisteredTo.Location = New System.Drawing.Point(27, 90)
        Me.txtRegisteredTo.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtRegisteredTo.Name = "txtRegisteredTo"
        Me.txtRegisteredTo.Size = New System.Drawing.Size(195, 22)
        Me.txtRegisteredTo.TabIndex = 9
        '
        'txtModel
        '
        Me.txtModel.Location = New System.Drawing.Point(359, 37)
        Me.txtModel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtModel.Name = "txtModel"
        Me.txtModel.Size = New System.Drawing.Size(132, 22)
        Me.txtModel.TabIndex = 5
        '
        'lblRegisteredTo
        '
        Me.lblRegisteredTo.AutoSize = True
        Me.lblRegisteredTo.Location = New System.Drawing.Point(23, 70)
        Me.lblRegisteredTo.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblRegisteredTo.Name = "lblRegisteredTo"
        Me.lblRegisteredTo.Size = New System.Drawing.Size(152, 17)
        Me.lblRegisteredTo.TabIndex = 8
        Me.lblRegisteredTo.Text = "Vehicle Registered To:"
        '
        'lblColor
        '
        Me.lblColor.AutoSize = True
        Me.lblColor.Location = New System.Drawing.Point(505, 18)
        Me.lblColor.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblColor.Name = "lblColor"
        Me.lblColor.Size = New System.Drawing.Size(41, 17)
        Me.lblColor.TabIndex = 6
        Me.lblColor.Text = "Color"
        '
        'txtLicPlate
        '
        Me.txtLicPlate.Location = New System.Drawing.Point(219, 150)
        Me.txtLicPlate.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtLicPlate.Name = "txtLicPlate"
        Me.txtLicPlate.Size = New System.Drawing.Size(132, 22)
        Me.txtLicPlate.TabIndex = 16
        '
        'txtColor
        '
        Me.txtColor.Location = New System.Drawing.Point(509, 37)
        Me.txtColor.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtColor.Name = "txtColor"
        Me.txtColor.Size = New System.Drawing.Size(132, 22)
        Me.txtColor.TabIndex = 7
        '
        'lblLicPlate
        '
        Me.lblLicPlate.AutoSize = True
        Me.lblLicPlate.Location = New System.Drawing.Point(216, 132)
        Me.lblLicPlate.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicPlate.Name = "lblLicPlate"
        Me.lblLicPlate.Size = New System.Drawing.Size(97, 17)
        Me.lblLicPlate.TabIndex = 15
        Me.lblLicPlate.Text = "License Plate:"
        '
        'txtVIN
        '
        Me.txtVIN.Location = New System.Drawing.Point(253, 89)
        Me.txtVIN.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtVIN.Name = "txtVIN"
        Me.txtVIN.Size = New System.Drawing.Size(132, 22)
        Me.txtVIN.TabIndex = 11
        '
        'lblVIN
        '
        Me.lblVIN.AutoSize = True
        Me.lblVIN.Location = New System.Drawing.Point(249, 70)
        Me.lblVIN.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblVIN.Name = "lblVIN"
        Me.lblVIN.Size = New System.Drawing.Size(30, 17)
        Me.lblVIN.TabIndex = 10
        Me.lblVIN.Text = "VIN"
        '
        'grpBilling
        '
        Me.grpBilling.Controls.Add(Me.lblBillAddress)
        Me.grpBilling.Controls.Add(Me.cbBillCountry)
        Me.grpBilling.Controls.Add(Me.lblBillCountry)
        Me.grpBilling.Controls.Add(Me.cbBillState)
        Me.grpBilling.Controls.Add(Me.lblBillCity)
        Me.grpBilling.Controls.Add(Me.lblBillState)
        Me.grpBilling.Controls.Add(Me.lblBillZip)
        Me.grpBilling.Controls.Add(Me.txtBillZip)
        Me.grpBilling.Controls.Add(Me.txtBillAddress2)
        Me.grpBilling.Controls.Add(Me.txtBillAddress1)
        Me.grpBilling.Controls.Add(Me.txtBillCity)
        Me.grpBilling.Location = New System.Drawing.Point(16, 897)
        Me.grpBilling.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grpBilling.Name = "grpBilling"
        Me.grpBilling.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grpBilling.Size = New System.Drawing.Size(856, 220)
        Me.grpBilling.TabIndex = 2
        Me.grpBilling.TabStop = False
        Me.grpBilling.Text = "Billing Information"
        '
        'butCancel
        '
        Me.butCancel.Location = New System.Drawing.Point(508, 1140)
        Me.butCancel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(115, 27)
        Me.butCancel.TabIndex = 4
        Me.butCancel.Text = "Cancel"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'lblBlank
        '
        Me.lblBlank.AutoSize = True
        Me.lblBlank.Location = New System.Drawing.Point(820, 1172)
        Me.lblBlank.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblBlank.Name = "lblBlank"
        Me.lblBlank.Size = New System.Drawing.Size(12, 17)
        Me.lblBlank.TabIndex = 83
        Me.lblBlank.Text = "."
        '
        'butSave
        '
        Me.butSave.Location = New System.Drawing.Point(232, 1140)
        Me.butSave.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.butSave.Name = "butSave"
        Me.butSave.Size = New System.Drawing.Size(115, 27)
        Me.butSave.TabIndex = 3
        Me.butSave.Text = "Save"
        Me.butSave.UseVisualStyleBackColor = True
        '
        'fClientEnroll
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(932, 982)
        Me.Controls.Add(Me.butSave)
        Me.Controls.Add(Me.lblBlank)
        Me.Controls.Add(Me.butCancel)
        Me.Controls.Add(Me.grpBilling)
        Me.Controls.Add(Me.grpVehicle)
        Me.Controls.Add(Me.grpClient)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Name = "fClientEnroll"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Client Enroll"
        Me.grpClient.ResumeLayout(False)
        Me.grpClient.PerformLayout()
        Me.grpVehicle.ResumeLayout(False)
        Me.grpVehicle.PerformLayout()
        Me.grpBilling.ResumeLayout(False)
        Me.grpBilling.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
