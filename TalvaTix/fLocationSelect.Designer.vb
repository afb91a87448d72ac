Imports PlusClientData.LangResourceAccess

Partial Class fLocationSelect
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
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
        Me.cboLocations = New System.Windows.Forms.ComboBox
        Me.lblSelect = New System.Windows.Forms.Label
        Me.butOK = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'cboLocations
        '
        Me.cboLocations.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLocations.FormattingEnabled = True
        Me.cboLocations.Location = New System.Drawing.Point(27, 39)
        Me.cboLocations.Name = "cboLocations"
        Me.cboLocations.Size = New System.Drawing.Size(268, 21)
        Me.cboLocations.TabIndex = 0
        '
        'lblSelect
        '
        Me.lblSelect.AutoSize = True
        Me.lblSelect.Location = New System.Drawing.Point(27, 20)
        Me.lblSelect.Name = "lblSelect"
        Me.lblSelect.Size = New System.Drawing.Size(181, 13)
        Me.lblSelect.TabIndex = 1
        Me.lblSelect.Text = "Please select the location you are at."
        '
        'butOK
        '
        Me.butOK.Location = New System.Drawing.Point(115, 79)
        Me.butOK.Name = "butOK"
        Me.butOK.Size = New System.Drawing.Size(93, 23)
        Me.butOK.TabIndex = 2
        Me.butOK.Text = "OK"
        Me.butOK.UseVisualStyleBackColor = True
        '
        'fLocationSelect
        '
        Me.AcceptButton = Me.butOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(323, 129)
        Me.Controls.Add(Me.butOK)
        Me.Controls.Add(Me.lblSelect)
        Me.Controls.Add(Me.cboLocations)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fLocationSelect"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Select Location"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cboLocations As System.Windows.Forms.ComboBox
    Friend WithEvents lblSelect As System.Windows.Forms.Label
    Friend WithEvents butOK As System.Windows.Forms.Button
End Class
