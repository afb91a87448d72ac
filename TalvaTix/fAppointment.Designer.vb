<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fAppointment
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
        Me.lblDay = New System.Windows.Forms.Label()
        Me.lblCurrentdate = New System.Windows.Forms.Label()
        Me.mcSelectDate = New System.Windows.Forms.MonthCalendar()
        Me.pnlApptSelTime = New System.Windows.Forms.Panel()
        Me.pnlApptMain = New System.Windows.Forms.Panel()
        Me.lblDateWarnings = New System.Windows.Forms.Label()
        Me.lblReplacementCode = New System.Windows.Forms.Label()
        Me.lstReplacementCode = New System.Windows.Forms.ComboBox()
        Me.lblDuration = New System.Windows.Forms.Label()
        Me.cbDuration = New System.Windows.Forms.ComboBox()
        Me.btnAddVehicle = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblLine3 = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.lblAddressLine3 = New System.Windows.Forms.Label()
        Me.lblAddressLine2 = New System.Windows.Forms.Label()
        Me.lblAddressLine1 = New System.Windows.Forms.Label()
        Me.lblSelectedDTBay = New System.Windows.Forms.Label()
        Me.lblAppointmentDT = New System.Windows.Forms.Label()
        Me.btnSelectDT = New System.Windows.Forms.Button()
        Me.lblClient = New System.Windows.Forms.Label()
        Me.cbService = New System.Windows.Forms.ComboBox()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.lblService = New System.Windows.Forms.Label()
        Me.lblNewVehicle = New System.Windows.Forms.Label()
        Me.txtNote = New System.Windows.Forms.TextBox()
        Me.cbNewVehicle = New System.Windows.Forms.ComboBox()
        Me.lblNote = New System.Windows.Forms.Label()
        Me.cbVehicle = New System.Windows.Forms.ComboBox()
        Me.lblVehicle = New System.Windows.Forms.Label()
        Me.cbClient = New System.Windows.Forms.ComboBox()
        Me.dcSelTime = New ComponentGo.Calendars.DailyCalendar()
        Me.pnlApptSelTime.SuspendLayout()
        Me.pnlApptMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblDay
        '
        Me.lblDay.AutoSize = True
        Me.lblDay.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDay.Location = New System.Drawing.Point(35, 62)
        Me.lblDay.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblDay.Name = "lblDay"
        Me.lblDay.Size = New System.Drawing.Size(104, 36)
        Me.lblDay.TabIndex = 7
        Me.lblDay.Text = "Friday"
        '
        'lblCurrentdate
        '
        Me.lblCurrentdate.AutoSize = True
        Me.lblCurrentdate.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCurrentdate.Location = New System.Drawing.Point(32, 16)
        Me.lblCurrentdate.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCurrentdate.Name = "lblCurrentdate"
        Me.lblCurrentdate.Size = New System.Drawing.Size(342, 46)
        Me.lblCurrentdate.TabIndex = 3
        Me.lblCurrentdate.Text = "January 22, 2010"
        '
        'mcSelectDate
        '
        Me.mcSelectDate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mcSelectDate.Location = New System.Drawing.Point(687, 11)
        Me.mcSelectDate.Margin = New System.Windows.Forms.Padding(12, 11, 12, 11)
        Me.mcSelectDate.MaxSelectionCount = 1
        Me.mcSelectDate.MinDate = New Date(2000, 1, 1, 0, 0, 0, 0)
        Me.mcSelectDate.Name = "mcSelectDate"
        Me.mcSelectDate.TabIndex = 2
        '
        'pnlApptSelTime
        '
        Me.pnlApptSelTime.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlApptSelTime.Controls.Add(Me.mcSelectDate)
        Me.pnlApptSelTime.Controls.Add(Me.lblCurrentdate)
        Me.pnlApptSelTime.Controls.Add(Me.lblDay)
        Me.pnlApptSelTime.Location = New System.Drawing.Point(16, 11)
        Me.pnlApptSelTime.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.pnlApptSelTime.Name = "pnlApptSelTime"
        Me.pnlApptSelTime.Size = New System.Drawing.Size(1001, 225)
        Me.pnlApptSelTime.TabIndex = 50
        '
        'pnlApptMain
        '
        Me.pnlApptMain.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlApptMain.Controls.Add(Me.lblDateWarnings)
        Me.pnlApptMain.Controls.Add(Me.lblReplacementCode)
        Me.pnlApptMain.Controls.Add(Me.lstReplacementCode)
        Me.pnlApptMain.Controls.Add(Me.lblDuration)
        Me.pnlApptMain.Controls.Add(Me.cbDuration)
        Me.pnlApptMain.Controls.Add(Me.btnAddVehicle)
        Me.pnlApptMain.Controls.Add(Me.Label1)
        Me.pnlApptMain.Controls.Add(Me.lblLine3)
        Me.pnlApptMain.Controls.Add(Me.btnCancel)
        Me.pnlApptMain.Controls.Add(Me.lblAddressLine3)
        Me.pnlApptMain.Controls.Add(Me.lblAddressLine2)
        Me.pnlApptMain.Controls.Add(Me.lblAddressLine1)
        Me.pnlApptMain.Controls.Add(Me.lblSelectedDTBay)
        Me.pnlApptMain.Controls.Add(Me.lblAppointmentDT)
        Me.pnlApptMain.Controls.Add(Me.btnSelectDT)
        Me.pnlApptMain.Controls.Add(Me.lblClient)
        Me.pnlApptMain.Controls.Add(Me.cbService)
        Me.pnlApptMain.Controls.Add(Me.btnSave)
        Me.pnlApptMain.Controls.Add(Me.lblService)
        Me.pnlApptMain.Controls.Add(Me.lblNewVehicle)
        Me.pnlApptMain.Controls.Add(Me.txtNote)
        Me.pnlApptMain.Controls.Add(Me.cbNewVehicle)
        Me.pnlApptMain.Controls.Add(Me.lblNote)
        Me.pnlApptMain.Controls.Add(Me.cbVehicle)
        Me.pnlApptMain.Controls.Add(Me.lblVehicle)
        Me.pnlApptMain.Controls.Add(Me.cbClient)
        Me.pnlApptMain.Location = New System.Drawing.Point(16, 17)
        Me.pnlApptMain.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.pnlApptMain.Name = "pnlApptMain"
        Me.pnlApptMain.Size = New System.Drawing.Size(1028, 507)
        Me.pnlApptMain.TabIndex = 51
        '
        'lblDateWarnings
        '
        Me.lblDateWarnings.AutoSize = True
        Me.lblDateWarnings.ForeColor = System.Drawing.Color.Red
        Me.lblDateWarnings.Location = New System.Drawing.Point(457, 64)
        Me.lblDateWarnings.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblDateWarnings.Name = "lblDateWarnings"
        Me.lblDateWarnings.Size = New System.Drawing.Size(131, 17)
        Me.lblDateWarnings.TabIndex = 66
        Me.lblDateWarnings.Text = "Date warnings here"
        '
        'lblReplacementCode
        '
        Me.lblReplacementCode.AutoSize = True
        Me.lblReplacementCode.Location = New System.Drawing.Point(192, 274)
        Me.lblReplacementCode.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblReplacementCode.Name = "lblReplacementCode"
        Me.lblReplacementCode.Size = New System.Drawing.Size(132, 17)
        Me.lblReplacementCode.TabIndex = 65
        Me.lblReplacementCode.Text = "Replacement Code:"
        '
        'lstReplacementCode
        '
        Me.lstReplacementCode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstReplacementCode.FormattingEnabled = True
        Me.lstReplacementCode.Location = New System.Drawing.Point(196, 294)
        Me.lstReplacementCode.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.lstReplacementCode.Name = "lstReplacementCode"
        Me.lstReplacementCode.Size = New System.Drawing.Size(303, 24)
        Me.lstReplacementCode.TabIndex = 64
        '
        'lblDuration
        '
        Me.lblDuration.AutoSize = True
        Me.lblDuration.Location = New System.Drawing.Point(321, 225)
        Me.lblDuration.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblDuration.Name = "lblDuration"
        Me.lblDuration.Size = New System.Drawing.Size(66, 17)
        Me.lblDuration.TabIndex = 63
        Me.lblDuration.Text = "Duration:"
        '
        'cbDuration
        '
        Me.cbDuration.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbDuration.FormattingEnabled = True
        Me.cbDuration.Location = New System.Drawing.Point(325, 245)
        Me.cbDuration.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cbDuration.Name = "cbDuration"
        Me.cbDuration.Size = New System.Drawing.Size(173, 24)
        Me.cbDuration.TabIndex = 62
        '
        'btnAddVehicle
        '
        Me.btnAddVehicle.Location = New System.Drawing.Point(17, 329)
        Me.btnAddVehicle.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnAddVehicle.Name = "btnAddVehicle"
        Me.btnAddVehicle.Size = New System.Drawing.Size(132, 28)
        Me.btnAddVehicle.TabIndex = 61
        Me.btnAddVehicle.Text = "Add New Vehicle"
        Me.btnAddVehicle.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.BackColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(17, 123)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(985, 1)
        Me.Label1.TabIndex = 60
        '
        'lblLine3
        '
        Me.lblLine3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblLine3.BackColor = System.Drawing.Color.Black
        Me.lblLine3.Location = New System.Drawing.Point(17, 210)
        Me.lblLine3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLine3.Name = "lblLine3"
        Me.lblLine3.Size = New System.Drawing.Size(985, 1)
        Me.lblLine3.TabIndex = 59
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(461, 353)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(108, 26)
        Me.btnCancel.TabIndex = 58
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        Me.btnCancel.Visible = False
        '
        'lblAddressLine3
        '
        Me.lblAddressLine3.Location = New System.Drawing.Point(19, 102)
        Me.lblAddressLine3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblAddressLine3.Name = "lblAddressLine3"
        Me.lblAddressLine3.Size = New System.Drawing.Size(380, 16)
        Me.lblAddressLine3.TabIndex = 57
        Me.lblAddressLine3.Text = "lblAddressLine3"
        '
        'lblAddressLine2
        '
        Me.lblAddressLine2.Location = New System.Drawing.Point(19, 80)
        Me.lblAddressLine2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblAddressLine2.Name = "lblAddressLine2"
        Me.lblAddressLine2.Size = New System.Drawing.Size(380, 16)
        Me.lblAddressLine2.TabIndex = 56
        Me.lblAddressLine2.Text = "lblAddressLine2"
        '
        'lblAddressLine1
        '
        Me.lblAddressLine1.Location = New System.Drawing.Point(19, 59)
        Me.lblAddressLine1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblAddressLine1.Name = "lblAddressLine1"
        Me.lblAddressLine1.Size = New System.Drawing.Size(380, 21)
        Me.lblAddressLine1.TabIndex = 55
        Me.lblAddressLine1.Text = "lblAddressLine1"
        '
        'lblSelectedDTBay
        '
        Me.lblSelectedDTBay.Location = New System.Drawing.Point(15, 154)
        Me.lblSelectedDTBay.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSelectedDTBay.Name = "lblSelectedDTBay"
        Me.lblSelectedDTBay.Size = New System.Drawing.Size(877, 20)
        Me.lblSelectedDTBay.TabIndex = 54
        Me.lblSelectedDTBay.Text = "8:30 AM on Friday, February 05, 2010 in Monitor"
        Me.lblSelectedDTBay.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblAppointmentDT
        '
        Me.lblAppointmentDT.Location = New System.Drawing.Point(19, 130)
        Me.lblAppointmentDT.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblAppointmentDT.Name = "lblAppointmentDT"
        Me.lblAppointmentDT.Size = New System.Drawing.Size(873, 30)
        Me.lblAppointmentDT.TabIndex = 53
        Me.lblAppointmentDT.Text = "* Appointment Scheduled For:"
        Me.lblAppointmentDT.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'btnSelectDT
        '
        Me.btnSelectDT.Location = New System.Drawing.Point(349, 177)
        Me.btnSelectDT.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnSelectDT.Name = "btnSelectDT"
        Me.btnSelectDT.Size = New System.Drawing.Size(201, 27)
        Me.btnSelectDT.TabIndex = 52
        Me.btnSelectDT.Text = "Select Date and Time"
        Me.btnSelectDT.UseVisualStyleBackColor = True
        '
        'lblClient
        '
        Me.lblClient.AutoSize = True
        Me.lblClient.Location = New System.Drawing.Point(13, 10)
        Me.lblClient.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblClient.Name = "lblClient"
        Me.lblClient.Size = New System.Drawing.Size(43, 17)
        Me.lblClient.TabIndex = 44
        Me.lblClient.Text = "Client"
        Me.lblClient.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cbService
        '
        Me.cbService.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbService.FormattingEnabled = True
        Me.cbService.Location = New System.Drawing.Point(17, 245)
        Me.cbService.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cbService.Name = "cbService"
        Me.cbService.Size = New System.Drawing.Size(299, 24)
        Me.cbService.TabIndex = 37
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSave.Location = New System.Drawing.Point(336, 353)
        Me.btnSave.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(101, 26)
        Me.btnSave.TabIndex = 47
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'lblService
        '
        Me.lblService.AutoSize = True
        Me.lblService.Location = New System.Drawing.Point(13, 225)
        Me.lblService.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblService.Name = "lblService"
        Me.lblService.Size = New System.Drawing.Size(167, 17)
        Me.lblService.TabIndex = 38
        Me.lblService.Text = "Service To Be Performed"
        Me.lblService.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblNewVehicle
        '
        Me.lblNewVehicle.AutoSize = True
        Me.lblNewVehicle.Location = New System.Drawing.Point(13, 274)
        Me.lblNewVehicle.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblNewVehicle.Name = "lblNewVehicle"
        Me.lblNewVehicle.Size = New System.Drawing.Size(85, 17)
        Me.lblNewVehicle.TabIndex = 46
        Me.lblNewVehicle.Text = "New Vehicle"
        Me.lblNewVehicle.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtNote
        '
        Me.txtNote.Location = New System.Drawing.Point(508, 245)
        Me.txtNote.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtNote.Multiline = True
        Me.txtNote.Name = "txtNote"
        Me.txtNote.Size = New System.Drawing.Size(437, 74)
        Me.txtNote.TabIndex = 39
        '
        'cbNewVehicle
        '
        Me.cbNewVehicle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbNewVehicle.FormattingEnabled = True
        Me.cbNewVehicle.Location = New System.Drawing.Point(17, 294)
        Me.cbNewVehicle.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cbNewVehicle.Name = "cbNewVehicle"
        Me.cbNewVehicle.Size = New System.Drawing.Size(299, 24)
        Me.cbNewVehicle.TabIndex = 45
        '
        'lblNote
        '
        Me.lblNote.AutoSize = True
        Me.lblNote.Location = New System.Drawing.Point(504, 225)
        Me.lblNote.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblNote.Name = "lblNote"
        Me.lblNote.Size = New System.Drawing.Size(42, 17)
        Me.lblNote.TabIndex = 40
        Me.lblNote.Text = "Note:"
        '
        'cbVehicle
        '
        Me.cbVehicle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbVehicle.FormattingEnabled = True
        Me.cbVehicle.Location = New System.Drawing.Point(429, 30)
        Me.cbVehicle.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cbVehicle.Name = "cbVehicle"
        Me.cbVehicle.Size = New System.Drawing.Size(380, 24)
        Me.cbVehicle.TabIndex = 41
        '
        'lblVehicle
        '
        Me.lblVehicle.AutoSize = True
        Me.lblVehicle.Location = New System.Drawing.Point(425, 10)
        Me.lblVehicle.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblVehicle.Name = "lblVehicle"
        Me.lblVehicle.Size = New System.Drawing.Size(54, 17)
        Me.lblVehicle.TabIndex = 43
        Me.lblVehicle.Text = "Vehicle"
        Me.lblVehicle.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cbClient
        '
        Me.cbClient.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbClient.FormattingEnabled = True
        Me.cbClient.Location = New System.Drawing.Point(17, 30)
        Me.cbClient.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cbClient.Name = "cbClient"
        Me.cbClient.Size = New System.Drawing.Size(380, 24)
        Me.cbClient.TabIndex = 42
        '
        'dcSelTime
        '
        Me.dcSelTime.AllDayVisible = False
        Me.dcSelTime.AllowDateChange = False
        Me.dcSelTime.AllowDrop = False
        Me.dcSelTime.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dcSelTime.AvailableResolutions = CType(252724, ComponentGo.Calendars.HoursResolutions)
        Me.dcSelTime.BlankSpaceOffset = 12
        Me.dcSelTime.CalendarVersion = 1
        Me.dcSelTime.DragMode = ComponentGo.Calendars.AppointmentDragMode.None
        Me.dcSelTime.FirstDate = New Date(2013, 9, 17, 0, 0, 0, 0)
        Me.dcSelTime.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dcSelTime.FreeDay = ComponentGo.Calendars.FreeDays.None
        Me.dcSelTime.HoursResolution = CType(2048, ComponentGo.Calendars.HoursResolutions)
        Me.dcSelTime.Location = New System.Drawing.Point(12, 244)
        Me.dcSelTime.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.dcSelTime.Name = "dcSelTime"
        Me.dcSelTime.Size = New System.Drawing.Size(1033, 532)
        Me.dcSelTime.TabIndex = 48
        Me.dcSelTime.TodayMarkerVisible = False
        '
        'fAppointment
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1061, 798)
        Me.ControlBox = False
        Me.Controls.Add(Me.pnlApptMain)
        Me.Controls.Add(Me.pnlApptSelTime)
        Me.Controls.Add(Me.dcSelTime)
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(937, 47)
        Me.Name = "fAppointment"
        Me.ShowInTaskbar = False
        Me.Text = "Create Appointment"
        Me.pnlApptSelTime.ResumeLayout(False)
        Me.pnlApptSelTime.PerformLayout()
        Me.pnlApptMain.ResumeLayout(False)
        Me.pnlApptMain.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblDay As System.Windows.Forms.Label
    Friend WithEvents lblCurrentdate As System.Windows.Forms.Label
    Friend WithEvents mcSelectDate As System.Windows.Forms.MonthCalendar
    Friend WithEvents pnlApptSelTime As System.Windows.Forms.Panel
    Friend WithEvents pnlApptMain As System.Windows.Forms.Panel
    Friend WithEvents lblAddressLine3 As System.Windows.Forms.Label
    Friend WithEvents lblAddressLine2 As System.Windows.Forms.Label
    Friend WithEvents lblAddressLine1 As System.Windows.Forms.Label
    Friend WithEvents lblSelectedDTBay As System.Windows.Forms.Label
    Friend WithEvents lblAppointmentDT As System.Windows.Forms.Label
    Friend WithEvents btnSelectDT As System.Windows.Forms.Button
    Friend WithEvents lblClient As System.Windows.Forms.Label
    Friend WithEvents cbService As System.Windows.Forms.ComboBox
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents lblService As System.Windows.Forms.Label
    Friend WithEvents lblNewVehicle As System.Windows.Forms.Label
    Friend WithEvents txtNote As System.Windows.Forms.TextBox
    Friend WithEvents cbNewVehicle As System.Windows.Forms.ComboBox
    Friend WithEvents lblNote As System.Windows.Forms.Label
    Friend WithEvents cbVehicle As System.Windows.Forms.ComboBox
    Friend WithEvents lblVehicle As System.Windows.Forms.Label
    Friend WithEvents cbClient As System.Windows.Forms.ComboBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblLine3 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnAddVehicle As System.Windows.Forms.Button
    Friend WithEvents dcSelTime As ComponentGo.Calendars.DailyCalendar
    Friend WithEvents lblDuration As System.Windows.Forms.Label
    Friend WithEvents cbDuration As System.Windows.Forms.ComboBox
    Friend WithEvents lblReplacementCode As System.Windows.Forms.Label
    Friend WithEvents lstReplacementCode As System.Windows.Forms.ComboBox
    Friend WithEvents lblDateWarnings As System.Windows.Forms.Label
End Class
