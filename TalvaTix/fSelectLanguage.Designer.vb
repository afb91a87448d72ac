<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fSelectLanguage
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fSelectLanguage))
        Me.cboLanguage = New System.Windows.Forms.ComboBox()
        Me.lblSelLang = New System.Windows.Forms.Label()
        Me.butContinue = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'cboLanguage
        '
        Me.cboLanguage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLanguage.FormattingEnabled = True
        Me.cboLanguage.Location = New System.Drawing.Point(43, 41)
        Me.cboLanguage.Name = "cboLanguage"
        Me.cboLanguage.Size = New System.Drawing.Size(207, 21)
        Me.cboLanguage.TabIndex = 0
        '
        'lblSelLang
        '
        Me.lblSelLang.AutoSize = True
        Me.lblSelLang.Location = New System.Drawing.Point(40, 25)
        Me.lblSelLang.Name = "lblSelLang"
        Me.lblSelLang.Size = New System.Drawing.Size(88, 13)
        Me.lblSelLang.TabIndex = 1
        Me.lblSelLang.Text = "Select Language"
        '
        'butContinue
        '
        Me.butContinue.Location = New System.Drawing.Point(108, 68)
        Me.butContinue.Name = "butContinue"
        Me.butContinue.Size = New System.Drawing.Size(75, 23)
        Me.butContinue.TabIndex = 2
        Me.butContinue.Text = "Continue"
        Me.butContinue.UseVisualStyleBackColor = True
        '
        'fSelectLanguage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(292, 105)
        Me.ControlBox = False
        Me.Controls.Add(Me.butContinue)
        Me.Controls.Add(Me.lblSelLang)
        Me.Controls.Add(Me.cboLanguage)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "fSelectLanguage"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Select Language"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cboLanguage As System.Windows.Forms.ComboBox
    Friend WithEvents lblSelLang As System.Windows.Forms.Label
    Friend WithEvents butContinue As System.Windows.Forms.Button
End Class
