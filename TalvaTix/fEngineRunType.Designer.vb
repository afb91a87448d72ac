<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fEngineRunType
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
        Me.lblEngineRunType = New System.Windows.Forms.Label()
        Me.cbEngineRunType = New System.Windows.Forms.ComboBox()
        Me.lblMinTach = New System.Windows.Forms.Label()
        Me.nudMinTach = New System.Windows.Forms.NumericUpDown()
        Me.butSave = New System.Windows.Forms.Button()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblEngineRunType
        '
        Me.lblEngineRunType.AutoSize = True
        Me.lblEngineRunType.Location = New System.Drawing.Point(12, 15)
        Me.lblEngineRunType.Size = New System.Drawing.Size(0, 13)
        Me.lblEngineRunType.Text = "Engine run type"
        Me.lblEngineRunType.Name = "lblEngineRunType"
        Me.lblEngineRunType.TabIndex = 0
        '
        'cbEngineRunType
        '
        Me.cbEngineRunType.Location = New System.Drawing.Point(130, 12)
        Me.cbEngineRunType.Size = New System.Drawing.Size(140, 21)
        Me.cbEngineRunType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbEngineRunType.FormattingEnabled = True
        Me.cbEngineRunType.Name = "cbEngineRunType"
        Me.cbEngineRunType.TabIndex = 1
        '
        'lblMinTach
        '
        Me.lblMinTach.AutoSize = True
        Me.lblMinTach.Location = New System.Drawing.Point(12, 44)
        Me.lblMinTach.Size = New System.Drawing.Size(0, 13)
        Me.lblMinTach.Text = "Minimum tach frequency"
        Me.lblMinTach.Name = "lblMinTach"
        Me.lblMinTach.TabIndex = 2
        '
        'nudMinTach
        '
        Me.nudMinTach.Location = New System.Drawing.Point(150, 42)
        Me.nudMinTach.Size = New System.Drawing.Size(120, 20)
        Me.nudMinTach.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.nudMinTach.Name = "nudMinTach"
        Me.nudMinTach.TabIndex = 3
        '
        'butSave
        '
        Me.butSave.Location = New System.Drawing.Point(114, 75)
        Me.butSave.Size = New System.Drawing.Size(75, 23)
        Me.butSave.Text = "Save"
        Me.butSave.UseVisualStyleBackColor = True
        Me.butSave.Name = "butSave"
        Me.butSave.TabIndex = 4
        '
        'butCancel
        '
        Me.butCancel.Location = New System.Drawing.Point(195, 75)
        Me.butCancel.Size = New System.Drawing.Size(75, 23)
        Me.butCancel.Text = "Cancel"
        Me.butCancel.UseVisualStyleBackColor = True
        Me.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butCancel.Name = "butCancel"
        Me.butCancel.TabIndex = 5
        '
        'fEngineRunType
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 110)
        Me.Controls.Add(Me.butCancel)
        Me.Controls.Add(Me.butSave)
        Me.Controls.Add(Me.nudMinTach)
        Me.Controls.Add(Me.lblMinTach)
        Me.Controls.Add(Me.cbEngineRunType)
        Me.Controls.Add(Me.lblEngineRunType)
        Me.AcceptButton = Me.butSave
        Me.CancelButton = Me.butCancel
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Engine Run Type"
        Me.Name = "fEngineRunType"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblEngineRunType As System.Windows.Forms.Label
    Friend WithEvents cbEngineRunType As System.Windows.Forms.ComboBox
    Friend WithEvents lblMinTach As System.Windows.Forms.Label
    Friend WithEvents nudMinTach As System.Windows.Forms.NumericUpDown
    Friend WithEvents butSave As System.Windows.Forms.Button
    Friend WithEvents butCancel As System.Windows.Forms.Button
End Class
