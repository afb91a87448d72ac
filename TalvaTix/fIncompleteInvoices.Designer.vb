<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fIncompleteInvoices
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fIncompleteInvoices))
        Me.lstIncompleteInvoices = New System.Windows.Forms.ListBox()
        Me.lblHeader = New System.Windows.Forms.Label()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.butContinue = New System.Windows.Forms.Button()
        Me.lblHelp = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lstIncompleteInvoices
        '
        Me.lstIncompleteInvoices.FormattingEnabled = True
        Me.lstIncompleteInvoices.Location = New System.Drawing.Point(12, 32)
        Me.lstIncompleteInvoices.Name = "lstIncompleteInvoices"
        Me.lstIncompleteInvoices.Size = New System.Drawing.Size(331, 82)
        Me.lstIncompleteInvoices.TabIndex = 0
        '
        'lblHeader
        '
        Me.lblHeader.AutoSize = True
        Me.lblHeader.Location = New System.Drawing.Point(9, 16)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.Size(153, 13)
        Me.lblHeader.TabIndex = 1
        Me.lblHeader.Text = "Invoice Number, Date, Amount"
        '
        'butCancel
        '
        Me.butCancel.Location = New System.Drawing.Point(69, 158)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(75, 23)
        Me.butCancel.TabIndex = 2
        Me.butCancel.Text = "Cancel"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'butContinue
        '
        Me.butContinue.Location = New System.Drawing.Point(209, 158)
        Me.butContinue.Name = "butContinue"
        Me.butContinue.Size = New System.Drawing.Size(75, 23)
        Me.butContinue.TabIndex = 1
        Me.butContinue.Text = "Continue"
        Me.butContinue.UseVisualStyleBackColor = True
        '
        'lblHelp
        '
        Me.lblHelp.Location = New System.Drawing.Point(38, 117)
        Me.lblHelp.Name = "lblHelp"
        Me.lblHelp.Size = New System.Drawing.Size(276, 38)
        Me.lblHelp.TabIndex = 4
        Me.lblHelp.Text = "Select a previous invoice and click continue to service it or cancel to create a n" & _
    "ew one."
        Me.lblHelp.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'fIncompleteInvoices
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(352, 193)
        Me.Controls.Add(Me.lblHelp)
        Me.Controls.Add(Me.butContinue)
        Me.Controls.Add(Me.butCancel)
        Me.Controls.Add(Me.lblHeader)
        Me.Controls.Add(Me.lstIncompleteInvoices)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "fIncompleteInvoices"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Incomplete Invoice List"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lstIncompleteInvoices As System.Windows.Forms.ListBox
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents butContinue As System.Windows.Forms.Button
    Friend WithEvents lblHelp As System.Windows.Forms.Label
End Class
