<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fInventoryReceive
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fInventoryReceive))
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.tbutConnect = New System.Windows.Forms.ToolStripButton
        Me.tbutDisconnect = New System.Windows.Forms.ToolStripButton
        Me.butReceive = New System.Windows.Forms.Button
        Me.butCancel = New System.Windows.Forms.Button
        Me.lblSerialNum = New System.Windows.Forms.Label
        Me.txtSerialNumData = New System.Windows.Forms.TextBox
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbutConnect, Me.tbutDisconnect})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(267, 25)
        Me.ToolStrip1.TabIndex = 0
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'tbutConnect
        '
        Me.tbutConnect.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tbutConnect.Image = CType(resources.GetObject("tbutConnect.Image"), System.Drawing.Image)
        Me.tbutConnect.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbutConnect.Name = "tbutConnect"
        Me.tbutConnect.Size = New System.Drawing.Size(56, 22)
        Me.tbutConnect.Text = "Connect"
        '
        'tbutDisconnect
        '
        Me.tbutDisconnect.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tbutDisconnect.Enabled = False
        Me.tbutDisconnect.Image = CType(resources.GetObject("tbutDisconnect.Image"), System.Drawing.Image)
        Me.tbutDisconnect.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbutDisconnect.Name = "tbutDisconnect"
        Me.tbutDisconnect.Size = New System.Drawing.Size(70, 22)
        Me.tbutDisconnect.Text = "Disconnect"
        '
        'butReceive
        '
        Me.butReceive.Enabled = False
        Me.butReceive.Location = New System.Drawing.Point(38, 91)
        Me.butReceive.Name = "butReceive"
        Me.butReceive.Size = New System.Drawing.Size(75, 23)
        Me.butReceive.TabIndex = 1
        Me.butReceive.Text = "&Receive"
        Me.butReceive.UseVisualStyleBackColor = True
        '
        'butCancel
        '
        Me.butCancel.Enabled = False
        Me.butCancel.Location = New System.Drawing.Point(156, 91)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(75, 23)
        Me.butCancel.TabIndex = 2
        Me.butCancel.Text = "&Cancel"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'lblSerialNum
        '
        Me.lblSerialNum.AutoSize = True
        Me.lblSerialNum.Location = New System.Drawing.Point(35, 49)
        Me.lblSerialNum.Name = "lblSerialNum"
        Me.lblSerialNum.Size = New System.Drawing.Size(76, 13)
        Me.lblSerialNum.TabIndex = 3
        Me.lblSerialNum.Text = "Serial Number:"
        '
        'txtSerialNumData
        '
        Me.txtSerialNumData.Location = New System.Drawing.Point(117, 46)
        Me.txtSerialNumData.MaxLength = 8
        Me.txtSerialNumData.Name = "txtSerialNumData"
        Me.txtSerialNumData.Size = New System.Drawing.Size(100, 20)
        Me.txtSerialNumData.TabIndex = 6
        '
        'fInventoryReceive
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(267, 158)
        Me.Controls.Add(Me.txtSerialNumData)
        Me.Controls.Add(Me.lblSerialNum)
        Me.Controls.Add(Me.butCancel)
        Me.Controls.Add(Me.butReceive)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Name = "fInventoryReceive"
        Me.Text = "Inventory Receive"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents tbutConnect As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbutDisconnect As System.Windows.Forms.ToolStripButton
    Friend WithEvents butReceive As System.Windows.Forms.Button
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents lblSerialNum As System.Windows.Forms.Label
    Friend WithEvents txtSerialNumData As System.Windows.Forms.TextBox
End Class
