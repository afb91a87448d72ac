<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fVehicleSelection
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fVehicleSelection))
        Me.lstVehicles = New System.Windows.Forms.ListBox()
        Me.lblVehicleForClient = New System.Windows.Forms.Label()
        Me.lblClient = New System.Windows.Forms.Label()
        Me.butOK = New System.Windows.Forms.Button()
        Me.butAdd = New System.Windows.Forms.Button()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'lstVehicles
        '
        Me.lstVehicles.FormattingEnabled = True
        Me.lstVehicles.Location = New System.Drawing.Point(35, 79)
        Me.lstVehicles.Name = "lstVehicles"
        Me.lstVehicles.Size = New System.Drawing.Size(300, 121)
        Me.lstVehicles.TabIndex = 0
        '
        'lblVehicleForClient
        '
        Me.lblVehicleForClient.AutoSize = True
        Me.lblVehicleForClient.Location = New System.Drawing.Point(32, 63)
        Me.lblVehicleForClient.Name = "lblVehicleForClient"
        Me.lblVehicleForClient.Size = New System.Drawing.Size(47, 13)
        Me.lblVehicleForClient.TabIndex = 1
        Me.lblVehicleForClient.Text = "Vehicles"
        '
        'lblClient
        '
        Me.lblClient.AutoSize = True
        Me.lblClient.Location = New System.Drawing.Point(32, 13)
        Me.lblClient.Name = "lblClient"
        Me.lblClient.Size = New System.Drawing.Size(33, 13)
        Me.lblClient.TabIndex = 2
        Me.lblClient.Text = "Client"
        '
        'butOK
        '
        Me.butOK.Location = New System.Drawing.Point(219, 212)
        Me.butOK.Name = "butOK"
        Me.butOK.Size = New System.Drawing.Size(75, 23)
        Me.butOK.TabIndex = 3
        Me.butOK.Text = "OK"
        Me.butOK.UseVisualStyleBackColor = True
        '
        'butAdd
        '
        Me.butAdd.Location = New System.Drawing.Point(138, 212)
        Me.butAdd.Name = "butAdd"
        Me.butAdd.Size = New System.Drawing.Size(75, 23)
        Me.butAdd.TabIndex = 2
        Me.butAdd.Text = "Add New"
        Me.butAdd.UseVisualStyleBackColor = True
        '
        'butCancel
        '
        Me.butCancel.Location = New System.Drawing.Point(57, 212)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(75, 23)
        Me.butCancel.TabIndex = 1
        Me.butCancel.Text = "Cancel"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(35, 29)
        Me.txtName.Name = "txtName"
        Me.txtName.ReadOnly = True
        Me.txtName.Size = New System.Drawing.Size(300, 20)
        Me.txtName.TabIndex = 50
        '
        'fVehicleSelection
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(370, 248)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.butCancel)
        Me.Controls.Add(Me.butAdd)
        Me.Controls.Add(Me.butOK)
        Me.Controls.Add(Me.lblClient)
        Me.Controls.Add(Me.lblVehicleForClient)
        Me.Controls.Add(Me.lstVehicles)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "fVehicleSelection"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Select a vehicle"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lstVehicles As System.Windows.Forms.ListBox
    Friend WithEvents lblVehicleForClient As System.Windows.Forms.Label
    Friend WithEvents lblClient As System.Windows.Forms.Label
    Friend WithEvents butOK As System.Windows.Forms.Button
    Friend WithEvents butAdd As System.Windows.Forms.Button
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents txtName As System.Windows.Forms.TextBox
End Class
