Partial Class fHmuInvoice
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fHmuInvoice))
        Me.grpInvoice = New System.Windows.Forms.GroupBox()
        Me.lblClientMonitorInterval = New System.Windows.Forms.Label()
        Me.txtMonInt = New System.Windows.Forms.TextBox()
        Me.dtNextServiceDate = New System.Windows.Forms.DateTimePicker()
        Me.lblNextServiceDate = New System.Windows.Forms.Label()
        Me.grpNextAppointment = New System.Windows.Forms.GroupBox()
        Me.butNextAppt = New System.Windows.Forms.Button()
        Me.lblNextApptDT = New System.Windows.Forms.Label()
        Me.grpTotals = New System.Windows.Forms.GroupBox()
        Me.lblAlertText = New System.Windows.Forms.Label()
        Me.txtSubtotal = New System.Windows.Forms.TextBox()
        Me.lblTitleTaxes = New System.Windows.Forms.Label()
        Me.lblTitleTotalPayments = New System.Windows.Forms.Label()
        Me.txtTotalPayments = New System.Windows.Forms.TextBox()
        Me.txtTaxes = New System.Windows.Forms.TextBox()
        Me.txtTotalAdjustments = New System.Windows.Forms.TextBox()
        Me.lblTitleTotalAdjustments = New System.Windows.Forms.Label()
        Me.lblTitlePreviousBalance = New System.Windows.Forms.Label()
        Me.lblTitleNewAccountBalance = New System.Windows.Forms.Label()
        Me.lblTitleSubtotal = New System.Windows.Forms.Label()
        Me.txtPreviousBalance = New System.Windows.Forms.TextBox()
        Me.txtInvoiceTotal = New System.Windows.Forms.TextBox()
        Me.lblTitleInvoiceTotal = New System.Windows.Forms.Label()
        Me.txtNewAccountBalance = New System.Windows.Forms.TextBox()
        Me.grpCalculateDay = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.butCalendar = New System.Windows.Forms.Button()
        Me.butCalculateDays = New System.Windows.Forms.Button()
        Me.txtCalculateDay = New System.Windows.Forms.TextBox()
        Me.lblCalculateDay = New System.Windows.Forms.Label()
        Me.butSave = New System.Windows.Forms.Button()
        Me.butShowAdjustment = New System.Windows.Forms.Button()
        Me.lblService = New System.Windows.Forms.Label()
        Me.lblPaidThru = New System.Windows.Forms.Label()
        Me.cbService = New System.Windows.Forms.ComboBox()
        Me.butAddService = New System.Windows.Forms.Button()
        Me.grpAddPayment = New System.Windows.Forms.GroupBox()
        Me.grpTaldeTo = New System.Windows.Forms.GroupBox()
        Me.txtTaldeToAmount = New System.Windows.Forms.TextBox()
        Me.butTaldeToPayment = New System.Windows.Forms.Button()
        Me.butAddPayment = New System.Windows.Forms.Button()
        Me.dgvPayment = New System.Windows.Forms.DataGridView()
        Me.lblPaymentReference = New System.Windows.Forms.Label()
        Me.lblPaymentType = New System.Windows.Forms.Label()
        Me.lblPaymentAmt = New System.Windows.Forms.Label()
        Me.cbPaymentType = New System.Windows.Forms.ComboBox()
        Me.txtPaymentReference = New System.Windows.Forms.TextBox()
        Me.txtPaymentAmt = New System.Windows.Forms.TextBox()
        Me.grpAdjustment = New System.Windows.Forms.GroupBox()
        Me.lblAdjustmentError = New System.Windows.Forms.Label()
        Me.butAddAdjustment = New System.Windows.Forms.Button()
        Me.dgvAdjustment = New System.Windows.Forms.DataGridView()
        Me.lblAdjustmentInfo = New System.Windows.Forms.Label()
        Me.lblAdjustmentNote = New System.Windows.Forms.Label()
        Me.lblAdjustmentAmt = New System.Windows.Forms.Label()
        Me.txtAdjustmentNote = New System.Windows.Forms.TextBox()
        Me.txtAdjustmentAmt = New System.Windows.Forms.TextBox()
        Me.lblAdjustmentType = New System.Windows.Forms.Label()
        Me.cbAdjustmentType = New System.Windows.Forms.ComboBox()
        Me.lblNote = New System.Windows.Forms.Label()
        Me.txtNote = New System.Windows.Forms.TextBox()
        Me.lblFee = New System.Windows.Forms.Label()
        Me.dgvDetail = New System.Windows.Forms.DataGridView()
        Me.cbFee = New System.Windows.Forms.ComboBox()
        Me.grpInvoice.SuspendLayout()
        Me.grpNextAppointment.SuspendLayout()
        Me.grpTotals.SuspendLayout()
        Me.grpCalculateDay.SuspendLayout()
        Me.grpAddPayment.SuspendLayout()
        Me.grpTaldeTo.SuspendLayout()
        CType(Me.dgvPayment, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpAdjustment.SuspendLayout()
        CType(Me.dgvAdjustment, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvDetail, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpInvoice
        '
        Me.grpInvoice.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpInvoice.Controls.Add(Me.lblClientMonitorInterval)
        Me.grpInvoice.Controls.Add(Me.txtMonInt)
        Me.grpInvoice.Controls.Add(Me.dtNextServiceDate)
        Me.grpInvoice.Controls.Add(Me.lblNextServiceDate)
        Me.grpInvoice.Controls.Add(Me.grpNextAppointment)
        Me.grpInvoice.Controls.Add(Me.grpTotals)
        Me.grpInvoice.Controls.Add(Me.grpCalculateDay)
        Me.grpInvoice.Controls.Add(Me.butSave)
        Me.grpInvoice.Controls.Add(Me.butShowAdjustment)
        Me.grpInvoice.Controls.Add(Me.lblService)
        Me.grpInvoice.Controls.Add(Me.lblPaidThru)
        Me.grpInvoice.Controls.Add(Me.cbService)
        Me.grpInvoice.Controls.Add(Me.butAddService)
        Me.grpInvoice.Controls.Add(Me.grpAddPayment)
        Me.grpInvoice.Controls.Add(Me.grpAdjustment)
        Me.grpInvoice.Controls.Add(Me.lblNote)
        Me.grpInvoice.Controls.Add(Me.txtNote)
        Me.grpInvoice.Controls.Add(Me.lblFee)
        Me.grpInvoice.Controls.Add(Me.dgvDetail)
        Me.grpInvoice.Controls.Add(Me.cbFee)
        Me.grpInvoice.Location = New System.Drawing.Point(12, 12)
        Me.grpInvoice.Name = "grpInvoice"
        Me.grpInvoice.Size = New System.Drawing.Size(1112, 654)
        Me.grpInvoice.TabIndex = 0
        Me.grpInvoice.TabStop = False
        Me.grpInvoice.Text = "Invoice Details"
        '
        'lblClientMonitorInterval
        '
        Me.lblClientMonitorInterval.AutoSize = True
        Me.lblClientMonitorInterval.Location = New System.Drawing.Point(591, 25)
        Me.lblClientMonitorInterval.Name = "lblClientMonitorInterval"
        Me.lblClientMonitorInterval.Size = New System.Drawing.Size(109, 13)
        Me.lblClientMonitorInterval.TabIndex = 51
        Me.lblClientMonitorInterval.Text = "Client Monitor Interval"
        Me.lblClientMonitorInterval.Visible = False
        '
        'txtMonInt
        '
        Me.txtMonInt.Location = New System.Drawing.Point(593, 39)
        Me.txtMonInt.Name = "txtMonInt"
        Me.txtMonInt.Size = New System.Drawing.Size(100, 20)
        Me.txtMonInt.TabIndex = 50
        Me.txtMonInt.Text = "d"
        Me.txtMonInt.Visible = False
        '
        'dtNextServiceDate
        '
        Me.dtNextServiceDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtNextServiceDate.Location = New System.Drawing.Point(280, 39)
        Me.dtNextServiceDate.Name = "dtNextServiceDate"
        Me.dtNextServiceDate.Size = New System.Drawing.Size(91, 20)
        Me.dtNextServiceDate.TabIndex = 42
        Me.dtNextServiceDate.Value = New Date(2011, 9, 6, 10, 43, 6, 0)
        Me.dtNextServiceDate.Visible = False
        '
        'lblNextServiceDate
        '
        Me.lblNextServiceDate.AutoSize = True
        Me.lblNextServiceDate.Location = New System.Drawing.Point(279, 22)
        Me.lblNextServiceDate.Name = "lblNextServiceDate"
        Me.lblNextServiceDate.Size = New System.Drawing.Size(94, 13)
        Me.lblNextServiceDate.TabIndex = 41
        Me.lblNextServiceDate.Text = "Next Service Date"
        Me.lblNextServiceDate.Visible = False
        '
        'grpNextAppointment
        '
        Me.grpNextAppointment.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpNextAppointment.Controls.Add(Me.butNextAppt)
        Me.grpNextAppointment.Controls.Add(Me.lblNextApptDT)
        Me.grpNextAppointment.Location = New System.Drawing.Point(17, 518)
        Me.grpNextAppointment.Name = "grpNextAppointment"
        Me.grpNextAppointment.Size = New System.Drawing.Size(676, 48)
        Me.grpNextAppointment.TabIndex = 40
        Me.grpNextAppointment.TabStop = False
        Me.grpNextAppointment.Text = "Add Appointment"
        '
        'butNextAppt
        '
        Me.butNextAppt.Location = New System.Drawing.Point(13, 19)
        Me.butNextAppt.Name = "butNextAppt"
        Me.butNextAppt.Size = New System.Drawing.Size(104, 21)
        Me.butNextAppt.TabIndex = 1
        Me.butNextAppt.Text = "Add"
        Me.butNextAppt.UseVisualStyleBackColor = True
        '
        'lblNextApptDT
        '
        Me.lblNextApptDT.AutoSize = True
        Me.lblNextApptDT.Location = New System.Drawing.Point(123, 23)
        Me.lblNextApptDT.Name = "lblNextApptDT"
        Me.lblNextApptDT.Size = New System.Drawing.Size(43, 13)
        Me.lblNextApptDT.TabIndex = 2
        Me.lblNextApptDT.Text = "Not Set"
        '
        'grpTotals
        '
        Me.grpTotals.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpTotals.Controls.Add(Me.lblAlertText)
        Me.grpTotals.Controls.Add(Me.txtSubtotal)
        Me.grpTotals.Controls.Add(Me.lblTitleTaxes)
        Me.grpTotals.Controls.Add(Me.lblTitleTotalPayments)
        Me.grpTotals.Controls.Add(Me.txtTotalPayments)
        Me.grpTotals.Controls.Add(Me.txtTaxes)
        Me.grpTotals.Controls.Add(Me.txtTotalAdjustments)
        Me.grpTotals.Controls.Add(Me.lblTitleTotalAdjustments)
        Me.grpTotals.Controls.Add(Me.lblTitlePreviousBalance)
        Me.grpTotals.Controls.Add(Me.lblTitleNewAccountBalance)
        Me.grpTotals.Controls.Add(Me.lblTitleSubtotal)
        Me.grpTotals.Controls.Add(Me.txtPreviousBalance)
        Me.grpTotals.Controls.Add(Me.txtInvoiceTotal)
        Me.grpTotals.Controls.Add(Me.lblTitleInvoiceTotal)
        Me.grpTotals.Controls.Add(Me.txtNewAccountBalance)
        Me.grpTotals.Location = New System.Drawing.Point(699, 68)
        Me.grpTotals.Name = "grpTotals"
        Me.grpTotals.Size = New System.Drawing.Size(398, 184)
        Me.grpTotals.TabIndex = 39
        Me.grpTotals.TabStop = False
        Me.grpTotals.Text = "Totals"
        '
        'lblAlertText
        '
        Me.lblAlertText.Location = New System.Drawing.Point(200, 16)
        Me.lblAlertText.Name = "lblAlertText"
        Me.lblAlertText.Size = New System.Drawing.Size(116, 149)
        Me.lblAlertText.TabIndex = 47
        '
        'txtSubtotal
        '
        Me.txtSubtotal.Location = New System.Drawing.Point(15, 19)
        Me.txtSubtotal.Name = "txtSubtotal"
        Me.txtSubtotal.ReadOnly = True
        Me.txtSubtotal.Size = New System.Drawing.Size(50, 20)
        Me.txtSubtotal.TabIndex = 27
        Me.txtSubtotal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblTitleTaxes
        '
        Me.lblTitleTaxes.AutoSize = True
        Me.lblTitleTaxes.Location = New System.Drawing.Point(71, 43)
        Me.lblTitleTaxes.Name = "lblTitleTaxes"
        Me.lblTitleTaxes.Size = New System.Drawing.Size(36, 13)
        Me.lblTitleTaxes.TabIndex = 21
        Me.lblTitleTaxes.Text = "Taxes"
        '
        'lblTitleTotalPayments
        '
        Me.lblTitleTotalPayments.AutoSize = True
        Me.lblTitleTotalPayments.Location = New System.Drawing.Point(72, 127)
        Me.lblTitleTotalPayments.Name = "lblTitleTotalPayments"
        Me.lblTitleTotalPayments.Size = New System.Drawing.Size(80, 13)
        Me.lblTitleTotalPayments.TabIndex = 25
        Me.lblTitleTotalPayments.Text = "Total Payments"
        '
        'txtTotalPayments
        '
        Me.txtTotalPayments.Location = New System.Drawing.Point(15, 124)
        Me.txtTotalPayments.Name = "txtTotalPayments"
        Me.txtTotalPayments.ReadOnly = True
        Me.txtTotalPayments.Size = New System.Drawing.Size(50, 20)
        Me.txtTotalPayments.TabIndex = 32
        Me.txtTotalPayments.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtTaxes
        '
        Me.txtTaxes.Location = New System.Drawing.Point(15, 40)
        Me.txtTaxes.Name = "txtTaxes"
        Me.txtTaxes.ReadOnly = True
        Me.txtTaxes.Size = New System.Drawing.Size(50, 20)
        Me.txtTaxes.TabIndex = 28
        Me.txtTaxes.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtTotalAdjustments
        '
        Me.txtTotalAdjustments.Location = New System.Drawing.Point(15, 103)
        Me.txtTotalAdjustments.Name = "txtTotalAdjustments"
        Me.txtTotalAdjustments.ReadOnly = True
        Me.txtTotalAdjustments.Size = New System.Drawing.Size(50, 20)
        Me.txtTotalAdjustments.TabIndex = 31
        Me.txtTotalAdjustments.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblTitleTotalAdjustments
        '
        Me.lblTitleTotalAdjustments.AutoSize = True
        Me.lblTitleTotalAdjustments.Location = New System.Drawing.Point(72, 106)
        Me.lblTitleTotalAdjustments.Name = "lblTitleTotalAdjustments"
        Me.lblTitleTotalAdjustments.Size = New System.Drawing.Size(91, 13)
        Me.lblTitleTotalAdjustments.TabIndex = 24
        Me.lblTitleTotalAdjustments.Text = "Total Adjustments"
        '
        'lblTitlePreviousBalance
        '
        Me.lblTitlePreviousBalance.AutoSize = True
        Me.lblTitlePreviousBalance.Location = New System.Drawing.Point(71, 64)
        Me.lblTitlePreviousBalance.Name = "lblTitlePreviousBalance"
        Me.lblTitlePreviousBalance.Size = New System.Drawing.Size(90, 13)
        Me.lblTitlePreviousBalance.TabIndex = 22
        Me.lblTitlePreviousBalance.Text = "Previous Balance"
        '
        'lblTitleNewAccountBalance
        '
        Me.lblTitleNewAccountBalance.AutoSize = True
        Me.lblTitleNewAccountBalance.Location = New System.Drawing.Point(72, 148)
        Me.lblTitleNewAccountBalance.Name = "lblTitleNewAccountBalance"
        Me.lblTitleNewAccountBalance.Size = New System.Drawing.Size(114, 13)
        Me.lblTitleNewAccountBalance.TabIndex = 26
        Me.lblTitleNewAccountBalance.Text = "New Account Balance"
        '
        'lblTitleSubtotal
        '
        Me.lblTitleSubtotal.AutoSize = True
        Me.lblTitleSubtotal.Location = New System.Drawing.Point(71, 22)
        Me.lblTitleSubtotal.Name = "lblTitleSubtotal"
        Me.lblTitleSubtotal.Size = New System.Drawing.Size(46, 13)
        Me.lblTitleSubtotal.TabIndex = 20
        Me.lblTitleSubtotal.Text = "Subtotal"
        '
        'txtPreviousBalance
        '
        Me.txtPreviousBalance.Location = New System.Drawing.Point(15, 61)
        Me.txtPreviousBalance.Name = "txtPreviousBalance"
        Me.txtPreviousBalance.ReadOnly = True
        Me.txtPreviousBalance.Size = New System.Drawing.Size(50, 20)
        Me.txtPreviousBalance.TabIndex = 29
        Me.txtPreviousBalance.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtInvoiceTotal
        '
        Me.txtInvoiceTotal.Location = New System.Drawing.Point(15, 82)
        Me.txtInvoiceTotal.Name = "txtInvoiceTotal"
        Me.txtInvoiceTotal.ReadOnly = True
        Me.txtInvoiceTotal.Size = New System.Drawing.Size(50, 20)
        Me.txtInvoiceTotal.TabIndex = 30
        Me.txtInvoiceTotal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblTitleInvoiceTotal
        '
        Me.lblTitleInvoiceTotal.AutoSize = True
        Me.lblTitleInvoiceTotal.Location = New System.Drawing.Point(72, 85)
        Me.lblTitleInvoiceTotal.Name = "lblTitleInvoiceTotal"
        Me.lblTitleInvoiceTotal.Size = New System.Drawing.Size(69, 13)
        Me.lblTitleInvoiceTotal.TabIndex = 23
        Me.lblTitleInvoiceTotal.Text = "Invoice Total"
        '
        'txtNewAccountBalance
        '
        Me.txtNewAccountBalance.Location = New System.Drawing.Point(15, 145)
        Me.txtNewAccountBalance.Name = "txtNewAccountBalance"
        Me.txtNewAccountBalance.ReadOnly = True
        Me.txtNewAccountBalance.Size = New System.Drawing.Size(50, 20)
        Me.txtNewAccountBalance.TabIndex = 33
        Me.txtNewAccountBalance.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'grpCalculateDay
        '
        Me.grpCalculateDay.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpCalculateDay.Controls.Add(Me.Label1)
        Me.grpCalculateDay.Controls.Add(Me.butCalendar)
        Me.grpCalculateDay.Controls.Add(Me.butCalculateDays)
        Me.grpCalculateDay.Controls.Add(Me.txtCalculateDay)
        Me.grpCalculateDay.Controls.Add(Me.lblCalculateDay)
        Me.grpCalculateDay.Location = New System.Drawing.Point(17, 574)
        Me.grpCalculateDay.Name = "grpCalculateDay"
        Me.grpCalculateDay.Size = New System.Drawing.Size(676, 48)
        Me.grpCalculateDay.TabIndex = 38
        Me.grpCalculateDay.TabStop = False
        Me.grpCalculateDay.Text = "Calculate Days"
        Me.grpCalculateDay.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(398, 21)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(16, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "or"
        '
        'butCalendar
        '
        Me.butCalendar.Location = New System.Drawing.Point(423, 15)
        Me.butCalendar.Name = "butCalendar"
        Me.butCalendar.Size = New System.Drawing.Size(88, 23)
        Me.butCalendar.TabIndex = 3
        Me.butCalendar.Text = "Use Calendar"
        Me.butCalendar.UseVisualStyleBackColor = True
        '
        'butCalculateDays
        '
        Me.butCalculateDays.Location = New System.Drawing.Point(290, 16)
        Me.butCalculateDays.Name = "butCalculateDays"
        Me.butCalculateDays.Size = New System.Drawing.Size(99, 23)
        Me.butCalculateDays.TabIndex = 2
        Me.butCalculateDays.Text = "Calculate Days"
        Me.butCalculateDays.UseVisualStyleBackColor = True
        '
        'txtCalculateDay
        '
        Me.txtCalculateDay.Location = New System.Drawing.Point(211, 18)
        Me.txtCalculateDay.Name = "txtCalculateDay"
        Me.txtCalculateDay.Size = New System.Drawing.Size(64, 20)
        Me.txtCalculateDay.TabIndex = 1
        '
        'lblCalculateDay
        '
        Me.lblCalculateDay.AutoSize = True
        Me.lblCalculateDay.Location = New System.Drawing.Point(11, 21)
        Me.lblCalculateDay.Name = "lblCalculateDay"
        Me.lblCalculateDay.Size = New System.Drawing.Size(194, 13)
        Me.lblCalculateDay.TabIndex = 0
        Me.lblCalculateDay.Text = "How much does the client want to pay?"
        '
        'butSave
        '
        Me.butSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butSave.Location = New System.Drawing.Point(1014, 619)
        Me.butSave.Name = "butSave"
        Me.butSave.Size = New System.Drawing.Size(83, 29)
        Me.butSave.TabIndex = 4
        Me.butSave.Text = "Save Invoice"
        Me.butSave.UseVisualStyleBackColor = True
        '
        'butShowAdjustment
        '
        Me.butShowAdjustment.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butShowAdjustment.Location = New System.Drawing.Point(699, 258)
        Me.butShowAdjustment.Name = "butShowAdjustment"
        Me.butShowAdjustment.Size = New System.Drawing.Size(120, 23)
        Me.butShowAdjustment.TabIndex = 37
        Me.butShowAdjustment.Text = "Show Adjustments"
        Me.butShowAdjustment.UseVisualStyleBackColor = True
        '
        'lblService
        '
        Me.lblService.AutoSize = True
        Me.lblService.Location = New System.Drawing.Point(449, 22)
        Me.lblService.Name = "lblService"
        Me.lblService.Size = New System.Drawing.Size(126, 13)
        Me.lblService.TabIndex = 36
        Me.lblService.Text = "Service To Be Performed"
        Me.lblService.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblPaidThru
        '
        Me.lblPaidThru.AutoSize = True
        Me.lblPaidThru.ForeColor = System.Drawing.Color.Red
        Me.lblPaidThru.Location = New System.Drawing.Point(13, 63)
        Me.lblPaidThru.Name = "lblPaidThru"
        Me.lblPaidThru.Size = New System.Drawing.Size(60, 13)
        Me.lblPaidThru.TabIndex = 12
        Me.lblPaidThru.Text = "lblPaidThru"
        '
        'cbService
        '
        Me.cbService.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbService.Enabled = False
        Me.cbService.FormattingEnabled = True
        Me.cbService.Location = New System.Drawing.Point(395, 39)
        Me.cbService.Name = "cbService"
        Me.cbService.Size = New System.Drawing.Size(180, 21)
        Me.cbService.TabIndex = 35
        '
        'butAddService
        '
        Me.butAddService.Location = New System.Drawing.Point(183, 37)
        Me.butAddService.Name = "butAddService"
        Me.butAddService.Size = New System.Drawing.Size(75, 23)
        Me.butAddService.TabIndex = 11
        Me.butAddService.Text = "Add"
        Me.butAddService.UseVisualStyleBackColor = True
        '
        'grpAddPayment
        '
        Me.grpAddPayment.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpAddPayment.Controls.Add(Me.grpTaldeTo)
        Me.grpAddPayment.Controls.Add(Me.butAddPayment)
        Me.grpAddPayment.Controls.Add(Me.dgvPayment)
        Me.grpAddPayment.Controls.Add(Me.lblPaymentReference)
        Me.grpAddPayment.Controls.Add(Me.lblPaymentType)
        Me.grpAddPayment.Controls.Add(Me.lblPaymentAmt)
        Me.grpAddPayment.Controls.Add(Me.cbPaymentType)
        Me.grpAddPayment.Controls.Add(Me.txtPaymentReference)
        Me.grpAddPayment.Controls.Add(Me.txtPaymentAmt)
        Me.grpAddPayment.Location = New System.Drawing.Point(16, 359)
        Me.grpAddPayment.Name = "grpAddPayment"
        Me.grpAddPayment.Size = New System.Drawing.Size(677, 152)
        Me.grpAddPayment.TabIndex = 10
        Me.grpAddPayment.TabStop = False
        Me.grpAddPayment.Text = "Add Payment"
        '
        'grpTaldeTo
        '
        Me.grpTaldeTo.Controls.Add(Me.txtTaldeToAmount)
        Me.grpTaldeTo.Controls.Add(Me.butTaldeToPayment)
        Me.grpTaldeTo.Location = New System.Drawing.Point(466, 103)
        Me.grpTaldeTo.Name = "grpTaldeTo"
        Me.grpTaldeTo.Size = New System.Drawing.Size(206, 43)
        Me.grpTaldeTo.TabIndex = 43
        Me.grpTaldeTo.TabStop = False
        Me.grpTaldeTo.Text = "Enter TaldeTo Amount"
        '
        'txtTaldeToAmount
        '
        Me.txtTaldeToAmount.Location = New System.Drawing.Point(6, 17)
        Me.txtTaldeToAmount.Name = "txtTaldeToAmount"
        Me.txtTaldeToAmount.Size = New System.Drawing.Size(100, 20)
        Me.txtTaldeToAmount.TabIndex = 1
        '
        'butTaldeToPayment
        '
        Me.butTaldeToPayment.Location = New System.Drawing.Point(112, 15)
        Me.butTaldeToPayment.Name = "butTaldeToPayment"
        Me.butTaldeToPayment.Size = New System.Drawing.Size(90, 23)
        Me.butTaldeToPayment.TabIndex = 0
        Me.butTaldeToPayment.Text = "TaldeTo Process"
        Me.butTaldeToPayment.UseVisualStyleBackColor = True
        '
        'butAddPayment
        '
        Me.butAddPayment.Location = New System.Drawing.Point(385, 117)
        Me.butAddPayment.Name = "butAddPayment"
        Me.butAddPayment.Size = New System.Drawing.Size(75, 23)
        Me.butAddPayment.TabIndex = 17
        Me.butAddPayment.Text = "Add"
        Me.butAddPayment.UseVisualStyleBackColor = True
        '
        'dgvPayment
        '
        Me.dgvPayment.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvPayment.BackgroundColor = System.Drawing.SystemColors.ActiveBorder
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvPayment.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvPayment.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvPayment.DefaultCellStyle = DataGridViewCellStyle2
        Me.dgvPayment.Location = New System.Drawing.Point(13, 19)
        Me.dgvPayment.Name = "dgvPayment"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvPayment.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.dgvPayment.Size = New System.Drawing.Size(664, 81)
        Me.dgvPayment.TabIndex = 14
        '
        'lblPaymentReference
        '
        Me.lblPaymentReference.AutoSize = True
        Me.lblPaymentReference.Location = New System.Drawing.Point(272, 107)
        Me.lblPaymentReference.Name = "lblPaymentReference"
        Me.lblPaymentReference.Size = New System.Drawing.Size(97, 13)
        Me.lblPaymentReference.TabIndex = 16
        Me.lblPaymentReference.Text = "Reference Number"
        '
        'lblPaymentType
        '
        Me.lblPaymentType.AutoSize = True
        Me.lblPaymentType.Location = New System.Drawing.Point(12, 103)
        Me.lblPaymentType.Name = "lblPaymentType"
        Me.lblPaymentType.Size = New System.Drawing.Size(31, 13)
        Me.lblPaymentType.TabIndex = 9
        Me.lblPaymentType.Text = "Type"
        '
        'lblPaymentAmt
        '
        Me.lblPaymentAmt.AutoSize = True
        Me.lblPaymentAmt.Location = New System.Drawing.Point(160, 107)
        Me.lblPaymentAmt.Name = "lblPaymentAmt"
        Me.lblPaymentAmt.Size = New System.Drawing.Size(43, 13)
        Me.lblPaymentAmt.TabIndex = 15
        Me.lblPaymentAmt.Text = "Amount"
        '
        'cbPaymentType
        '
        Me.cbPaymentType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPaymentType.FormattingEnabled = True
        Me.cbPaymentType.Location = New System.Drawing.Point(15, 119)
        Me.cbPaymentType.Name = "cbPaymentType"
        Me.cbPaymentType.Size = New System.Drawing.Size(139, 21)
        Me.cbPaymentType.TabIndex = 1
        '
        'txtPaymentReference
        '
        Me.txtPaymentReference.Location = New System.Drawing.Point(275, 120)
        Me.txtPaymentReference.Name = "txtPaymentReference"
        Me.txtPaymentReference.Size = New System.Drawing.Size(100, 20)
        Me.txtPaymentReference.TabIndex = 14
        '
        'txtPaymentAmt
        '
        Me.txtPaymentAmt.Location = New System.Drawing.Point(163, 120)
        Me.txtPaymentAmt.Name = "txtPaymentAmt"
        Me.txtPaymentAmt.Size = New System.Drawing.Size(100, 20)
        Me.txtPaymentAmt.TabIndex = 13
        '
        'grpAdjustment
        '
        Me.grpAdjustment.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpAdjustment.Controls.Add(Me.lblAdjustmentError)
        Me.grpAdjustment.Controls.Add(Me.butAddAdjustment)
        Me.grpAdjustment.Controls.Add(Me.dgvAdjustment)
        Me.grpAdjustment.Controls.Add(Me.lblAdjustmentInfo)
        Me.grpAdjustment.Controls.Add(Me.lblAdjustmentNote)
        Me.grpAdjustment.Controls.Add(Me.lblAdjustmentAmt)
        Me.grpAdjustment.Controls.Add(Me.txtAdjustmentNote)
        Me.grpAdjustment.Controls.Add(Me.txtAdjustmentAmt)
        Me.grpAdjustment.Controls.Add(Me.lblAdjustmentType)
        Me.grpAdjustment.Controls.Add(Me.cbAdjustmentType)
        Me.grpAdjustment.Location = New System.Drawing.Point(699, 287)
        Me.grpAdjustment.Name = "grpAdjustment"
        Me.grpAdjustment.Size = New System.Drawing.Size(398, 326)
        Me.grpAdjustment.TabIndex = 9
        Me.grpAdjustment.TabStop = False
        Me.grpAdjustment.Text = "Add Adjustment"
        Me.grpAdjustment.Visible = False
        '
        'lblAdjustmentError
        '
        Me.lblAdjustmentError.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblAdjustmentError.AutoSize = True
        Me.lblAdjustmentError.ForeColor = System.Drawing.Color.Red
        Me.lblAdjustmentError.Location = New System.Drawing.Point(6, 308)
        Me.lblAdjustmentError.Name = "lblAdjustmentError"
        Me.lblAdjustmentError.Size = New System.Drawing.Size(91, 13)
        Me.lblAdjustmentError.TabIndex = 35
        Me.lblAdjustmentError.Text = "lblAdjustmentError"
        '
        'butAddAdjustment
        '
        Me.butAddAdjustment.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.butAddAdjustment.Location = New System.Drawing.Point(256, 240)
        Me.butAddAdjustment.Name = "butAddAdjustment"
        Me.butAddAdjustment.Size = New System.Drawing.Size(75, 23)
        Me.butAddAdjustment.TabIndex = 14
        Me.butAddAdjustment.Text = "Add"
        Me.butAddAdjustment.UseVisualStyleBackColor = True
        '
        'dgvAdjustment
        '
        Me.dgvAdjustment.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvAdjustment.BackgroundColor = System.Drawing.SystemColors.ActiveBorder
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvAdjustment.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.dgvAdjustment.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvAdjustment.DefaultCellStyle = DataGridViewCellStyle5
        Me.dgvAdjustment.Location = New System.Drawing.Point(13, 21)
        Me.dgvAdjustment.Name = "dgvAdjustment"
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvAdjustment.RowHeadersDefaultCellStyle = DataGridViewCellStyle6
        Me.dgvAdjustment.Size = New System.Drawing.Size(370, 177)
        Me.dgvAdjustment.TabIndex = 13
        '
        'lblAdjustmentInfo
        '
        Me.lblAdjustmentInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblAdjustmentInfo.Location = New System.Drawing.Point(6, 245)
        Me.lblAdjustmentInfo.Name = "lblAdjustmentInfo"
        Me.lblAdjustmentInfo.Size = New System.Drawing.Size(334, 55)
        Me.lblAdjustmentInfo.TabIndex = 34
        Me.lblAdjustmentInfo.Text = "Credit - Add to client account balance"
        '
        'lblAdjustmentNote
        '
        Me.lblAdjustmentNote.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblAdjustmentNote.AutoSize = True
        Me.lblAdjustmentNote.Location = New System.Drawing.Point(200, 198)
        Me.lblAdjustmentNote.Name = "lblAdjustmentNote"
        Me.lblAdjustmentNote.Size = New System.Drawing.Size(30, 13)
        Me.lblAdjustmentNote.TabIndex = 12
        Me.lblAdjustmentNote.Text = "Note"
        '
        'lblAdjustmentAmt
        '
        Me.lblAdjustmentAmt.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblAdjustmentAmt.AutoSize = True
        Me.lblAdjustmentAmt.Location = New System.Drawing.Point(140, 199)
        Me.lblAdjustmentAmt.Name = "lblAdjustmentAmt"
        Me.lblAdjustmentAmt.Size = New System.Drawing.Size(43, 13)
        Me.lblAdjustmentAmt.TabIndex = 11
        Me.lblAdjustmentAmt.Text = "Amount"
        '
        'txtAdjustmentNote
        '
        Me.txtAdjustmentNote.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtAdjustmentNote.Location = New System.Drawing.Point(203, 214)
        Me.txtAdjustmentNote.Name = "txtAdjustmentNote"
        Me.txtAdjustmentNote.Size = New System.Drawing.Size(180, 20)
        Me.txtAdjustmentNote.TabIndex = 10
        '
        'txtAdjustmentAmt
        '
        Me.txtAdjustmentAmt.AcceptsReturn = True
        Me.txtAdjustmentAmt.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtAdjustmentAmt.Location = New System.Drawing.Point(143, 214)
        Me.txtAdjustmentAmt.Name = "txtAdjustmentAmt"
        Me.txtAdjustmentAmt.Size = New System.Drawing.Size(54, 20)
        Me.txtAdjustmentAmt.TabIndex = 9
        '
        'lblAdjustmentType
        '
        Me.lblAdjustmentType.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblAdjustmentType.AutoSize = True
        Me.lblAdjustmentType.Location = New System.Drawing.Point(12, 198)
        Me.lblAdjustmentType.Name = "lblAdjustmentType"
        Me.lblAdjustmentType.Size = New System.Drawing.Size(31, 13)
        Me.lblAdjustmentType.TabIndex = 8
        Me.lblAdjustmentType.Text = "Type"
        '
        'cbAdjustmentType
        '
        Me.cbAdjustmentType.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cbAdjustmentType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbAdjustmentType.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbAdjustmentType.FormattingEnabled = True
        Me.cbAdjustmentType.Location = New System.Drawing.Point(15, 213)
        Me.cbAdjustmentType.Name = "cbAdjustmentType"
        Me.cbAdjustmentType.Size = New System.Drawing.Size(126, 21)
        Me.cbAdjustmentType.TabIndex = 2
        '
        'lblNote
        '
        Me.lblNote.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblNote.AutoSize = True
        Me.lblNote.Location = New System.Drawing.Point(14, 299)
        Me.lblNote.Name = "lblNote"
        Me.lblNote.Size = New System.Drawing.Size(33, 13)
        Me.lblNote.TabIndex = 7
        Me.lblNote.Text = "Note:"
        '
        'txtNote
        '
        Me.txtNote.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtNote.Location = New System.Drawing.Point(17, 318)
        Me.txtNote.Multiline = True
        Me.txtNote.Name = "txtNote"
        Me.txtNote.Size = New System.Drawing.Size(676, 35)
        Me.txtNote.TabIndex = 6
        '
        'lblFee
        '
        Me.lblFee.AutoSize = True
        Me.lblFee.Location = New System.Drawing.Point(14, 23)
        Me.lblFee.Name = "lblFee"
        Me.lblFee.Size = New System.Drawing.Size(70, 13)
        Me.lblFee.TabIndex = 5
        Me.lblFee.Text = "Invoice Items"
        '
        'dgvDetail
        '
        Me.dgvDetail.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvDetail.BackgroundColor = System.Drawing.SystemColors.ActiveBorder
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvDetail.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle7
        Me.dgvDetail.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle8.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle8.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle8.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle8.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvDetail.DefaultCellStyle = DataGridViewCellStyle8
        Me.dgvDetail.Location = New System.Drawing.Point(17, 96)
        Me.dgvDetail.Name = "dgvDetail"
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle9.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle9.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle9.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle9.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvDetail.RowHeadersDefaultCellStyle = DataGridViewCellStyle9
        Me.dgvDetail.Size = New System.Drawing.Size(676, 190)
        Me.dgvDetail.TabIndex = 3
        '
        'cbFee
        '
        Me.cbFee.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbFee.FormattingEnabled = True
        Me.cbFee.Location = New System.Drawing.Point(17, 39)
        Me.cbFee.Name = "cbFee"
        Me.cbFee.Size = New System.Drawing.Size(160, 21)
        Me.cbFee.TabIndex = 0
        '
        'fHmuInvoice
        '
        Me.AcceptButton = Me.butSave
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1136, 669)
        Me.Controls.Add(Me.grpInvoice)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "fHmuInvoice"
        Me.Text = "Invoice"
        Me.grpInvoice.ResumeLayout(False)
        Me.grpInvoice.PerformLayout()
        Me.grpNextAppointment.ResumeLayout(False)
        Me.grpNextAppointment.PerformLayout()
        Me.grpTotals.ResumeLayout(False)
        Me.grpTotals.PerformLayout()
        Me.grpCalculateDay.ResumeLayout(False)
        Me.grpCalculateDay.PerformLayout()
        Me.grpAddPayment.ResumeLayout(False)
        Me.grpAddPayment.PerformLayout()
        Me.grpTaldeTo.ResumeLayout(False)
        Me.grpTaldeTo.PerformLayout()
        CType(Me.dgvPayment, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpAdjustment.ResumeLayout(False)
        Me.grpAdjustment.PerformLayout()
        CType(Me.dgvAdjustment, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvDetail, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
