<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fErrorMessage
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fErrorMessage))
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblErrMsgText = New System.Windows.Forms.Label()
        Me.btnViewDetails = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.txtFullError = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 149)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(86, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Full Error Details:"
        '
        'lblErrMsgText
        '
        Me.lblErrMsgText.Location = New System.Drawing.Point(12, 14)
        Me.lblErrMsgText.Name = "lblErrMsgText"
        Me.lblErrMsgText.Size = New System.Drawing.Size(438, 84)
        Me.lblErrMsgText.TabIndex = 2
        Me.lblErrMsgText.Text = "Error Message..."
        '
        'btnViewDetails
        '
        Me.btnViewDetails.Location = New System.Drawing.Point(12, 109)
        Me.btnViewDetails.Name = "btnViewDetails"
        Me.btnViewDetails.Size = New System.Drawing.Size(90, 23)
        Me.btnViewDetails.TabIndex = 3
        Me.btnViewDetails.Text = "View Details..."
        Me.btnViewDetails.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(375, 109)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'txtFullError
        '
        Me.txtFullError.Location = New System.Drawing.Point(12, 166)
        Me.txtFullError.Multiline = True
        Me.txtFullError.Name = "txtFullError"
        Me.txtFullError.ReadOnly = True
        Me.txtFullError.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtFullError.Size = New System.Drawing.Size(438, 174)
        Me.txtFullError.TabIndex = 5
        '
        'fErrorMessage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(462, 140)
        Me.ControlBox = False
        Me.Controls.Add(Me.txtFullError)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnViewDetails)
        Me.Controls.Add(Me.lblErrMsgText)
        Me.Controls.Add(Me.Label2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fErrorMessage"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "CydeZo Plus Client Error"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblErrMsgText As System.Windows.Forms.Label
    Friend WithEvents btnViewDetails As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents txtFullError As System.Windows.Forms.TextBox
End Class
