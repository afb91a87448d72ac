<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fVerifyProgramStart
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
        Me.butCancel = New System.Windows.Forms.Button()
        Me.butOK = New System.Windows.Forms.Button()
        Me.lblProgramStart = New System.Windows.Forms.Label()
        Me.dtProgramStartDate = New System.Windows.Forms.DateTimePicker()
        Me.SuspendLayout()
        '
        'butCancel
        '
        Me.butCancel.Location = New System.Drawing.Point(176, 64)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(75, 23)
        Me.butCancel.TabIndex = 2
        Me.butCancel.Text = "&Cancel"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'butOK
        '
        Me.butOK.Location = New System.Drawing.Point(32, 61)
        Me.butOK.Name = "butOK"
        Me.butOK.Size = New System.Drawing.Size(77, 26)
        Me.butOK.TabIndex = 1
        Me.butOK.Text = "&OK"
        Me.butOK.UseVisualStyleBackColor = True
        '
        'lblProgramStart
        '
        Me.lblProgramStart.AutoSize = True
        Me.lblProgramStart.Location = New System.Drawing.Point(22, 9)
        Me.lblProgramStart.Name = "lblProgramStart"
        Me.lblProgramStart.Size = New System.Drawing.Size(240, 13)
        Me.lblProgramStart.TabIndex = 24
        Me.lblProgramStart.Text = "Please verify/enter the client's program start date."
        '
        'dtProgramStartDate
        '
        Me.dtProgramStartDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtProgramStartDate.Location = New System.Drawing.Point(89, 31)
        Me.dtProgramStartDate.Name = "dtProgramStartDate"
        Me.dtProgramStartDate.ShowCheckBox = True
        Me.dtProgramStartDate.Size = New System.Drawing.Size(105, 20)
        Me.dtProgramStartDate.TabIndex = 0
        Me.dtProgramStartDate.Value = New Date(2006, 6, 29, 8, 17, 0, 0)
        '
        'fVerifyProgramStart
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 103)
        Me.Controls.Add(Me.dtProgramStartDate)
        Me.Controls.Add(Me.butCancel)
        Me.Controls.Add(Me.butOK)
        Me.Controls.Add(Me.lblProgramStart)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fVerifyProgramStart"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Program Start"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents butOK As System.Windows.Forms.Button
    Friend WithEvents lblProgramStart As System.Windows.Forms.Label
    Friend WithEvents dtProgramStartDate As System.Windows.Forms.DateTimePicker
End Class
