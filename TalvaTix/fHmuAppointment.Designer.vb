<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fHmuAppointment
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
        Me.dcSelTime = New ComponentGo.Calendars.DailyCalendar()
        Me.lblDateWarnings = New System.Windows.Forms.Label()
        Me.lblReplacementCode = New System.Windows.Forms.Label()
        Me.lstReplacementCode = New System.Windows.Forms.ComboBox()
        Me.lblDuration = New System.Windows.Forms.Label()
        Me.cbDuration = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblLine3 = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.lblAddressLine3 = New System.Windows.Forms.Label()
        Me.lblAddressLine2 = New System.Windows.Forms.Label()
        Me.pnlApptMain = New System.Windows.Forms.Panel()
        Me.lblAddressLine1 = New System.Windows.Forms.Label()
        Me.lblSelectedDTBay = New System.Windows.Forms.Label()
        Me.lblAppointmentDT = New System.Windows.Forms.Label()
        Me.btnSelectDT = New System.Windows.Forms.Button()
        Me.lblClient = New System.Windows.Forms.Label()
        Me.cbService = New System.Windows.Forms.ComboBox()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.lblService = New System.Windows.Forms.Label()
        Me.txtNote = New System.Windows.Forms.TextBox()
        Me.lblNote = New System.Windows.Forms.Label()
        Me.cbClient = New System.Windows.Forms.ComboBox()
        Me.pnlApptSelTime = New System.Windows.Forms.Panel()
        Me.mcSelectDate = New System.Windows.Forms.MonthCalendar()
        Me.lblCurrentdate = New System.Windows.Forms.Label()
        Me.lblDay = New System.Windows.Forms.Label()
        Me.pnlApptMain.SuspendLayout()
        Me.pnlApptSelTime.SuspendLayout()
        Me.SuspendLayout()
        '
        'dcSelTime
        '
        Me.dcSelTime.AllDayVisible = False
        Me.dcSelTime.AllowDateChange = False
        Me.dcSelTime.AllowDrop = False
        Me.dcSelTime.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dcSelTime.AvailableResolutions = CType(252724, ComponentGo.Calendars.HoursResolutions)
        Me.dcSelTime.BlankSpaceOffset = 12
        Me.dcSelTime.CalendarVersion = 1
        Me.dcSelTime.DragMode = ComponentGo.Calendars.AppointmentDragMode.None
        Me.dcSelTime.FirstDate = New Date(2013, 9, 17, 0, 0, 0, 0)
        Me.dcSelTime.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dcSelTime.FreeDay = ComponentGo.Calendars.FreeDays.None
        Me.dcSelTime.HoursResolution = CType(2048, ComponentGo.Calendars.HoursResolutions)
        Me.dcSelTime.Location = New System.Drawing.Point(9, 201)
        Me.dcSelTime.Name = "dcSelTime"
        Me.dcSelTime.Size = New System.Drawing.Size(775, 432)
        Me.dcSelTime.TabIndex = 51
        Me.dcSelTime.TodayMarkerVisible = False
        '
        'lblDateWarnings
        '
        Me.lblDateWarnings.AutoSize = True
        Me.lblDateWarnings.ForeColor = System.Drawing.Color.Red
        Me.lblDateWarnings.Location = New System.Drawing.Point(343, 52)
        Me.lblDateWarnings.Name = "lblDateWarnings"
        Me.lblDateWarnings.Size = New System.Drawing.Size(99, 13)
        Me.lblDateWarnings.TabIndex = 66
        Me.lblDateWarnings.Text = "Date warnings here"
        '
        'lblReplacementCode
        '
        Me.lblReplacementCode.AutoSize = True
        Me.lblReplacementCode.Location = New System.Drawing.Point(144, 223)
        Me.lblReplacementCode.Name = "lblReplacementCode"
        Me.lblReplacementCode.Size = New System.Drawing.Size(101, 13)
        Me.lblReplacementCode.TabIndex = 65
        Me.lblReplacementCode.Text = "Replacement Code:"
        '
        'lstReplacementCode
        '
        Me.lstReplacementCode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstReplacementCode.FormattingEnabled = True
        Me.lstReplacementCode.Location = New System.Drawing.Point(147, 239)
        Me.lstReplacementCode.Name = "lstReplacementCode"
        Me.lstReplacementCode.Size = New System.Drawing.Size(228, 21)
        Me.lstReplacementCode.TabIndex = 64
        '
        'lblDuration
        '
        Me.lblDuration.AutoSize = True
        Me.lblDuration.Location = New System.Drawing.Point(241, 183)
        Me.lblDuration.Name = "lblDuration"
        Me.lblDuration.Size = New System.Drawing.Size(50, 13)
        Me.lblDuration.TabIndex = 63
        Me.lblDuration.Text = "Duration:"
        '
        'cbDuration
        '
        Me.cbDuration.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbDuration.FormattingEnabled = True
        Me.cbDuration.Location = New System.Drawing.Point(244, 199)
        Me.cbDuration.Name = "cbDuration"
        Me.cbDuration.Size = New System.Drawing.Size(131, 21)
        Me.cbDuration.TabIndex = 62
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.BackColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(13, 100)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(739, 1)
        Me.Label1.TabIndex = 60
        '
        'lblLine3
        '
        Me.lblLine3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblLine3.BackColor = System.Drawing.Color.Black
        Me.lblLine3.Location = New System.Drawing.Point(13, 171)
        Me.lblLine3.Name = "lblLine3"
        Me.lblLine3.Size = New System.Drawing.Size(739, 1)
        Me.lblLine3.TabIndex = 59
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(346, 287)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(81, 21)
        Me.btnCancel.TabIndex = 58
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        Me.btnCancel.Visible = False
        '
        'lblAddressLine3
        '
        Me.lblAddressLine3.Location = New System.Drawing.Point(14, 83)
        Me.lblAddressLine3.Name = "lblAddressLine3"
        Me.lblAddressLine3.Size = New System.Drawing.Size(285, 13)
        Me.lblAddressLine3.TabIndex = 57
        Me.lblAddressLine3.Text = "lblAddressLine3"
        '
        'lblAddressLine2
        '
        Me.lblAddressLine2.Location = New System.Drawing.Point(14, 65)
        Me.lblAddressLine2.Name = "lblAddressLine2"
        Me.lblAddressLine2.Size = New System.Drawing.Size(285, 13)
        Me.lblAddressLine2.TabIndex = 56
        Me.lblAddressLine2.Text = "lblAddressLine2"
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
        Me.pnlApptMain.Controls.Add(Me.txtNote)
        Me.pnlApptMain.Controls.Add(Me.lblNote)
        Me.pnlApptMain.Controls.Add(Me.cbClient)
        Me.pnlApptMain.Location = New System.Drawing.Point(13, 12)
        Me.pnlApptMain.Name = "pnlApptMain"
        Me.pnlApptMain.Size = New System.Drawing.Size(771, 412)
        Me.pnlApptMain.TabIndex = 51
        '
        'lblAddressLine1
        '
        Me.lblAddressLine1.Location = New System.Drawing.Point(14, 48)
        Me.lblAddressLine1.Name = "lblAddressLine1"
        Me.lblAddressLine1.Size = New System.Drawing.Size(285, 17)
        Me.lblAddressLine1.TabIndex = 55
        Me.lblAddressLine1.Text = "lblAddressLine1"
        '
        'lblSelectedDTBay
        '
        Me.lblSelectedDTBay.Location = New System.Drawing.Point(11, 125)
        Me.lblSelectedDTBay.Name = "lblSelectedDTBay"
        Me.lblSelectedDTBay.Size = New System.Drawing.Size(658, 16)
        Me.lblSelectedDTBay.TabIndex = 54
        Me.lblSelectedDTBay.Text = "8:30 AM on Friday, February 05, 2010 in Monitor"
        Me.lblSelectedDTBay.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblAppointmentDT
        '
        Me.lblAppointmentDT.Location = New System.Drawing.Point(14, 106)
        Me.lblAppointmentDT.Name = "lblAppointmentDT"
        Me.lblAppointmentDT.Size = New System.Drawing.Size(655, 24)
        Me.lblAppointmentDT.TabIndex = 53
        Me.lblAppointmentDT.Text = "* Appointment Scheduled For:"
        Me.lblAppointmentDT.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'btnSelectDT
        '
        Me.btnSelectDT.Location = New System.Drawing.Point(262, 144)
        Me.btnSelectDT.Name = "btnSelectDT"
        Me.btnSelectDT.Size = New System.Drawing.Size(151, 22)
        Me.btnSelectDT.TabIndex = 52
        Me.btnSelectDT.Text = "Select Date and Time"
        Me.btnSelectDT.UseVisualStyleBackColor = True
        '
        'lblClient
        '
        Me.lblClient.AutoSize = True
        Me.lblClient.Location = New System.Drawing.Point(10, 8)
        Me.lblClient.Name = "lblClient"
        Me.lblClient.Size = New System.Drawing.Size(33, 13)
        Me.lblClient.TabIndex = 44
        Me.lblClient.Text = "Client"
        Me.lblClient.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cbService
        '
        Me.cbService.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbService.FormattingEnabled = True
        Me.cbService.Location = New System.Drawing.Point(13, 199)
        Me.cbService.Name = "cbService"
        Me.cbService.Size = New System.Drawing.Size(225, 21)
        Me.cbService.TabIndex = 37
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSave.Location = New System.Drawing.Point(252, 287)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(76, 21)
        Me.btnSave.TabIndex = 47
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'lblService
        '
        Me.lblService.AutoSize = True
        Me.lblService.Location = New System.Drawing.Point(10, 183)
        Me.lblService.Name = "lblService"
        Me.lblService.Size = New System.Drawing.Size(126, 13)
        Me.lblService.TabIndex = 38
        Me.lblService.Text = "Service To Be Performed"
        Me.lblService.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtNote
        '
        Me.txtNote.Location = New System.Drawing.Point(381, 199)
        Me.txtNote.Multiline = True
        Me.txtNote.Name = "txtNote"
        Me.txtNote.Size = New System.Drawing.Size(329, 61)
        Me.txtNote.TabIndex = 39
        '
        'lblNote
        '
        Me.lblNote.AutoSize = True
        Me.lblNote.Location = New System.Drawing.Point(378, 183)
        Me.lblNote.Name = "lblNote"
        Me.lblNote.Size = New System.Drawing.Size(33, 13)
        Me.lblNote.TabIndex = 40
        Me.lblNote.Text = "Note:"
        '
        'cbClient
        '
        Me.cbClient.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbClient.FormattingEnabled = True
        Me.cbClient.Location = New System.Drawing.Point(13, 24)
        Me.cbClient.Name = "cbClient"
        Me.cbClient.Size = New System.Drawing.Size(286, 21)
        Me.cbClient.TabIndex = 42
        '
        'pnlApptSelTime
        '
        Me.pnlApptSelTime.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlApptSelTime.Controls.Add(Me.mcSelectDate)
        Me.pnlApptSelTime.Controls.Add(Me.lblCurrentdate)
        Me.pnlApptSelTime.Controls.Add(Me.lblDay)
        Me.pnlApptSelTime.Location = New System.Drawing.Point(12, 12)
        Me.pnlApptSelTime.Name = "pnlApptSelTime"
        Me.pnlApptSelTime.Size = New System.Drawing.Size(751, 183)
        Me.pnlApptSelTime.TabIndex = 52
        '
        'mcSelectDate
        '
        Me.mcSelectDate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mcSelectDate.Location = New System.Drawing.Point(515, 9)
        Me.mcSelectDate.MaxSelectionCount = 1
        Me.mcSelectDate.MinDate = New Date(2000, 1, 1, 0, 0, 0, 0)
        Me.mcSelectDate.Name = "mcSelectDate"
        Me.mcSelectDate.TabIndex = 2
        '
        'lblCurrentdate
        '
        Me.lblCurrentdate.AutoSize = True
        Me.lblCurrentdate.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCurrentdate.Location = New System.Drawing.Point(24, 13)
        Me.lblCurrentdate.Name = "lblCurrentdate"
        Me.lblCurrentdate.Size = New System.Drawing.Size(280, 37)
        Me.lblCurrentdate.TabIndex = 3
        Me.lblCurrentdate.Text = "January 22, 2010"
        '
        'lblDay
        '
        Me.lblDay.AutoSize = True
        Me.lblDay.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDay.Location = New System.Drawing.Point(26, 50)
        Me.lblDay.Name = "lblDay"
        Me.lblDay.Size = New System.Drawing.Size(86, 29)
        Me.lblDay.TabIndex = 7
        Me.lblDay.Text = "Friday"
        '
        'fHmuAppointment
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(813, 563)
        Me.Controls.Add(Me.pnlApptMain)
        Me.Controls.Add(Me.pnlApptSelTime)
        Me.Controls.Add(Me.dcSelTime)
        Me.Name = "fHmuAppointment"
        Me.Text = "PAM Appointment"
        Me.pnlApptMain.ResumeLayout(False)
        Me.pnlApptMain.PerformLayout()
        Me.pnlApptSelTime.ResumeLayout(False)
        Me.pnlApptSelTime.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dcSelTime As ComponentGo.Calendars.DailyCalendar
    Friend WithEvents lblDateWarnings As System.Windows.Forms.Label
    Friend WithEvents lblReplacementCode As System.Windows.Forms.Label
    Friend WithEvents lstReplacementCode As System.Windows.Forms.ComboBox
    Friend WithEvents lblDuration As System.Windows.Forms.Label
    Friend WithEvents cbDuration As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblLine3 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblAddressLine3 As System.Windows.Forms.Label
    Friend WithEvents lblAddressLine2 As System.Windows.Forms.Label
    Friend WithEvents pnlApptMain As System.Windows.Forms.Panel
    Friend WithEvents lblAddressLine1 As System.Windows.Forms.Label
    Friend WithEvents lblSelectedDTBay As System.Windows.Forms.Label
    Friend WithEvents lblAppointmentDT As System.Windows.Forms.Label
    Friend WithEvents btnSelectDT As System.Windows.Forms.Button
    Friend WithEvents lblClient As System.Windows.Forms.Label
    Friend WithEvents cbService As System.Windows.Forms.ComboBox
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents lblService As System.Windows.Forms.Label
    Friend WithEvents txtNote As System.Windows.Forms.TextBox
    Friend WithEvents lblNote As System.Windows.Forms.Label
    Friend WithEvents cbClient As System.Windows.Forms.ComboBox
    Friend WithEvents pnlApptSelTime As System.Windows.Forms.Panel
    Friend WithEvents mcSelectDate As System.Windows.Forms.MonthCalendar
    Friend WithEvents lblCurrentdate As System.Windows.Forms.Label
    Friend WithEvents lblDay As System.Windows.Forms.Label
End Class
