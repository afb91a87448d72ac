<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fContractorInvoiceLink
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
        Me.lblInstructions = New System.Windows.Forms.Label()
        Me.butCopy = New System.Windows.Forms.Button()
        Me.txtLink = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'lblInstructions
        '
        Me.lblInstructions.AutoSize = True
        Me.lblInstructions.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInstructions.Location = New System.Drawing.Point(150, 16)
        Me.lblInstructions.Name = "lblInstructions"
        Me.lblInstructions.Size = New System.Drawing.Size(506, 18)
        Me.lblInstructions.TabIndex = 5
        Me.lblInstructions.Text = "Copy and Paste this URL into a web browser to view the Contractor Invoice."
        '
        'butCopy
        '
        Me.butCopy.Location = New System.Drawing.Point(330, 67)
        Me.butCopy.Name = "butCopy"
        Me.butCopy.Size = New System.Drawing.Size(131, 23)
        Me.butCopy.TabIndex = 4
        Me.butCopy.Text = "Copy to Clipboard"
        Me.butCopy.UseVisualStyleBackColor = True
        '
        'txtLink
        '
        Me.txtLink.Location = New System.Drawing.Point(17, 40)
        Me.txtLink.Name = "txtLink"
        Me.txtLink.ReadOnly = True
        Me.txtLink.Size = New System.Drawing.Size(771, 20)
        Me.txtLink.TabIndex = 3
        '
        'fContractorInvoiceLink
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(805, 107)
        Me.Controls.Add(Me.lblInstructions)
        Me.Controls.Add(Me.butCopy)
        Me.Controls.Add(Me.txtLink)
        Me.Name = "fContractorInvoiceLink"
        Me.Text = "Direct Link to Contractor Invoice"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblInstructions As System.Windows.Forms.Label
    Friend WithEvents butCopy As System.Windows.Forms.Button
    Friend WithEvents txtLink As System.Windows.Forms.TextBox
End Class
