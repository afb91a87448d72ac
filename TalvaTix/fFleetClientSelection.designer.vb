<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fFleetClientSelection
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fFleetClientSelection))
        Me.butCancel = New System.Windows.Forms.Button()
        Me.butOK = New System.Windows.Forms.Button()
        Me.lblSelect = New System.Windows.Forms.Label()
        Me.lstClients = New System.Windows.Forms.ListBox()
        Me.cbxQSShowAll = New System.Windows.Forms.CheckBox()
        Me.tbxFilter = New System.Windows.Forms.TextBox()
        Me.lblFilter = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'butCancel
        '
        Me.butCancel.Location = New System.Drawing.Point(232, 318)
        Me.butCancel.Margin = New System.Windows.Forms.Padding(4)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(100, 28)
        Me.butCancel.TabIndex = 1
        Me.butCancel.Text = "Cancel"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'butOK
        '
        Me.butOK.Location = New System.Drawing.Point(344, 318)
        Me.butOK.Margin = New System.Windows.Forms.Padding(4)
        Me.butOK.Name = "butOK"
        Me.butOK.Size = New System.Drawing.Size(100, 28)
        Me.butOK.TabIndex = 3
        Me.butOK.Text = "OK"
        Me.butOK.UseVisualStyleBackColor = True
        '
        'lblSelect
        '
        Me.lblSelect.AutoSize = True
        Me.lblSelect.Location = New System.Drawing.Point(45, 61)
        Me.lblSelect.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSelect.Name = "lblSelect"
        Me.lblSelect.Size = New System.Drawing.Size(96, 17)
        Me.lblSelect.TabIndex = 7
        Me.lblSelect.Text = "Select a client"
        '
        'lstClients
        '
        Me.lstClients.FormattingEnabled = True
        Me.lstClients.ItemHeight = 16
        Me.lstClients.Location = New System.Drawing.Point(48, 82)
        Me.lstClients.Margin = New System.Windows.Forms.Padding(4)
        Me.lstClients.Name = "lstClients"
        Me.lstClients.Size = New System.Drawing.Size(399, 228)
        Me.lstClients.TabIndex = 0
        '
        'cbxQSShowAll
        '
        Me.cbxQSShowAll.AutoSize = True
        Me.cbxQSShowAll.Enabled = False
        Me.cbxQSShowAll.Location = New System.Drawing.Point(48, 358)
        Me.cbxQSShowAll.Margin = New System.Windows.Forms.Padding(4)
        Me.cbxQSShowAll.Name = "cbxQSShowAll"
        Me.cbxQSShowAll.Size = New System.Drawing.Size(177, 21)
        Me.cbxQSShowAll.TabIndex = 9
        Me.cbxQSShowAll.Text = "Include Installed Clients"
        Me.cbxQSShowAll.UseVisualStyleBackColor = True
        Me.cbxQSShowAll.Visible = False
        '
        'tbxFilter
        '
        Me.tbxFilter.Location = New System.Drawing.Point(232, 28)
        Me.tbxFilter.MaxLength = 20
        Me.tbxFilter.Name = "tbxFilter"
        Me.tbxFilter.Size = New System.Drawing.Size(212, 22)
        Me.tbxFilter.TabIndex = 10
        '
        'lblFilter
        '
        Me.lblFilter.AutoSize = True
        Me.lblFilter.Location = New System.Drawing.Point(45, 29)
        Me.lblFilter.Name = "lblFilter"
        Me.lblFilter.Size = New System.Drawing.Size(168, 17)
        Me.lblFilter.TabIndex = 11
        Me.lblFilter.Text = "Filter by client name or ID"
        '
        'fFleetClientSelection
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(502, 412)
        Me.Controls.Add(Me.lblFilter)
        Me.Controls.Add(Me.tbxFilter)
        Me.Controls.Add(Me.cbxQSShowAll)
        Me.Controls.Add(Me.butCancel)
        Me.Controls.Add(Me.butOK)
        Me.Controls.Add(Me.lblSelect)
        Me.Controls.Add(Me.lstClients)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(100, 100)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "fFleetClientSelection"
        Me.Padding = New System.Windows.Forms.Padding(25)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Select a client"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents butOK As System.Windows.Forms.Button
    Friend WithEvents lblSelect As System.Windows.Forms.Label
    Friend WithEvents lstClients As System.Windows.Forms.ListBox
    Friend WithEvents cbxQSShowAll As System.Windows.Forms.CheckBox
    Friend WithEvents tbxFilter As System.Windows.Forms.TextBox
    Friend WithEvents lblFilter As System.Windows.Forms.Label
End Class
