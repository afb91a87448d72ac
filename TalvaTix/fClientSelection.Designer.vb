<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fClientSelection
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fClientSelection))
        Me.butCancel = New System.Windows.Forms.Button
        Me.butAdd = New System.Windows.Forms.Button
        Me.butOK = New System.Windows.Forms.Button
        Me.lblSelect = New System.Windows.Forms.Label
        Me.lstClients = New System.Windows.Forms.ListBox
        Me.cbxIncludeInstalledMMU = New System.Windows.Forms.CheckBox
        Me.cbxQSShowAll = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'butCancel
        '
        Me.butCancel.Location = New System.Drawing.Point(57, 231)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(75, 23)
        Me.butCancel.TabIndex = 1
        Me.butCancel.Text = "Cancel"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'butAdd
        '
        Me.butAdd.Location = New System.Drawing.Point(138, 231)
        Me.butAdd.Name = "butAdd"
        Me.butAdd.Size = New System.Drawing.Size(75, 23)
        Me.butAdd.TabIndex = 2
        Me.butAdd.Text = "Add New"
        Me.butAdd.UseVisualStyleBackColor = True
        '
        'butOK
        '
        Me.butOK.Location = New System.Drawing.Point(219, 231)
        Me.butOK.Name = "butOK"
        Me.butOK.Size = New System.Drawing.Size(75, 23)
        Me.butOK.TabIndex = 3
        Me.butOK.Text = "OK"
        Me.butOK.UseVisualStyleBackColor = True
        '
        'lblSelect
        '
        Me.lblSelect.AutoSize = True
        Me.lblSelect.Location = New System.Drawing.Point(32, 20)
        Me.lblSelect.Name = "lblSelect"
        Me.lblSelect.Size = New System.Drawing.Size(74, 13)
        Me.lblSelect.TabIndex = 7
        Me.lblSelect.Text = "Select a client"
        '
        'lstClients
        '
        Me.lstClients.FormattingEnabled = True
        Me.lstClients.Location = New System.Drawing.Point(35, 36)
        Me.lstClients.Name = "lstClients"
        Me.lstClients.Size = New System.Drawing.Size(300, 186)
        Me.lstClients.TabIndex = 0
        '
        'cbxIncludeInstalledMMU
        '
        Me.cbxIncludeInstalledMMU.AutoSize = True
        Me.cbxIncludeInstalledMMU.Location = New System.Drawing.Point(57, 261)
        Me.cbxIncludeInstalledMMU.Name = "cbxIncludeInstalledMMU"
        Me.cbxIncludeInstalledMMU.Size = New System.Drawing.Size(186, 17)
        Me.cbxIncludeInstalledMMU.TabIndex = 8
        Me.cbxIncludeInstalledMMU.Text = "Include clients with installed MMU"
        Me.cbxIncludeInstalledMMU.UseVisualStyleBackColor = True
        Me.cbxIncludeInstalledMMU.Visible = False
        '
        'cbxQSShowAll
        '
        Me.cbxQSShowAll.AutoSize = True
        Me.cbxQSShowAll.Enabled = False
        Me.cbxQSShowAll.Location = New System.Drawing.Point(57, 260)
        Me.cbxQSShowAll.Name = "cbxQSShowAll"
        Me.cbxQSShowAll.Size = New System.Drawing.Size(137, 17)
        Me.cbxQSShowAll.TabIndex = 9
        Me.cbxQSShowAll.Text = "Include Installed Clients"
        Me.cbxQSShowAll.UseVisualStyleBackColor = True
        Me.cbxQSShowAll.Visible = False
        '
        'fClientSelection
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(364, 290)
        Me.Controls.Add(Me.cbxQSShowAll)
        Me.Controls.Add(Me.cbxIncludeInstalledMMU)
        Me.Controls.Add(Me.butCancel)
        Me.Controls.Add(Me.butAdd)
        Me.Controls.Add(Me.butOK)
        Me.Controls.Add(Me.lblSelect)
        Me.Controls.Add(Me.lstClients)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "fClientSelection"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Select a client"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents butAdd As System.Windows.Forms.Button
    Friend WithEvents butOK As System.Windows.Forms.Button
    Friend WithEvents lblSelect As System.Windows.Forms.Label
    Friend WithEvents lstClients As System.Windows.Forms.ListBox
    Friend WithEvents cbxIncludeInstalledMMU As System.Windows.Forms.CheckBox
    Friend WithEvents cbxQSShowAll As System.Windows.Forms.CheckBox
End Class
