<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fAppointmentSelect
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
        Me.lblHelp = New System.Windows.Forms.Label
        Me.butContinue = New System.Windows.Forms.Button
        Me.lblHeader = New System.Windows.Forms.Label
        Me.lstAppointment = New System.Windows.Forms.ListBox
        Me.butCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblHelp
        '
        Me.lblHelp.Location = New System.Drawing.Point(36, 108)
        Me.lblHelp.Name = "lblHelp"
        Me.lblHelp.Size = New System.Drawing.Size(276, 20)
        Me.lblHelp.TabIndex = 9
        Me.lblHelp.Text = "Select appointment to service"
        Me.lblHelp.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'butContinue
        '
        Me.butContinue.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.butContinue.Location = New System.Drawing.Point(74, 131)
        Me.butContinue.Name = "butContinue"
        Me.butContinue.Size = New System.Drawing.Size(75, 23)
        Me.butContinue.TabIndex = 7
        Me.butContinue.Text = "Continue"
        Me.butContinue.UseVisualStyleBackColor = True
        '
        'lblHeader
        '
        Me.lblHeader.AutoSize = True
        Me.lblHeader.Location = New System.Drawing.Point(9, 7)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.Size(134, 13)
        Me.lblHeader.TabIndex = 6
        Me.lblHeader.Text = "Appointment Date, Service"
        '
        'lstAppointment
        '
        Me.lstAppointment.FormattingEnabled = True
        Me.lstAppointment.Location = New System.Drawing.Point(10, 23)
        Me.lstAppointment.Name = "lstAppointment"
        Me.lstAppointment.Size = New System.Drawing.Size(331, 82)
        Me.lstAppointment.TabIndex = 5
        '
        'butCancel
        '
        Me.butCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.butCancel.Location = New System.Drawing.Point(202, 131)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(75, 23)
        Me.butCancel.TabIndex = 10
        Me.butCancel.Text = "Cancel"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'fAppointmentSelect
        '
        Me.AcceptButton = Me.butContinue
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(351, 167)
        Me.ControlBox = False
        Me.Controls.Add(Me.butCancel)
        Me.Controls.Add(Me.lblHelp)
        Me.Controls.Add(Me.butContinue)
        Me.Controls.Add(Me.lblHeader)
        Me.Controls.Add(Me.lstAppointment)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fAppointmentSelect"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Select Appointment"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblHelp As System.Windows.Forms.Label
    Friend WithEvents butContinue As System.Windows.Forms.Button
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents lstAppointment As System.Windows.Forms.ListBox
    Friend WithEvents butCancel As System.Windows.Forms.Button
End Class
