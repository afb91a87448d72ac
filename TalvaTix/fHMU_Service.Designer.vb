<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fHMU_Service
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
        Me.dgvServiceItems = New System.Windows.Forms.DataGridView()
        Me.ServiceItem = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ItemProgress = New PlusClientHelper.DataGridViewProgressColumn()
        Me.LblDeviceStateStatic = New System.Windows.Forms.Label()
        Me.lblDeviceState = New System.Windows.Forms.Label()
        CType(Me.dgvServiceItems, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvServiceItems
        '
        Me.dgvServiceItems.AllowUserToAddRows = False
        Me.dgvServiceItems.AllowUserToDeleteRows = False
        Me.dgvServiceItems.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvServiceItems.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ServiceItem, Me.ItemProgress})
        Me.dgvServiceItems.Location = New System.Drawing.Point(12, 38)
        Me.dgvServiceItems.Name = "dgvServiceItems"
        Me.dgvServiceItems.RowHeadersVisible = False
        Me.dgvServiceItems.Size = New System.Drawing.Size(474, 379)
        Me.dgvServiceItems.TabIndex = 1
        '
        'ServiceItem
        '
        Me.ServiceItem.HeaderText = "Service Item"
        Me.ServiceItem.Name = "ServiceItem"
        Me.ServiceItem.ReadOnly = true
        Me.ServiceItem.Width = 200
        '
        'ItemProgress
        '
        Me.ItemProgress.HeaderText = "Item Progress"
        Me.ItemProgress.Name = "ItemProgress"
        Me.ItemProgress.ReadOnly = true
        Me.ItemProgress.Width = 200
        '
        'LblDeviceStateStatic
        '
        Me.LblDeviceStateStatic.AutoSize = true
        Me.LblDeviceStateStatic.Location = New System.Drawing.Point(10, 9)
        Me.LblDeviceStateStatic.Name = "LblDeviceStateStatic"
        Me.LblDeviceStateStatic.Size = New System.Drawing.Size(75, 13)
        Me.LblDeviceStateStatic.TabIndex = 2
        Me.LblDeviceStateStatic.Text = "Device State: "
        '
        'lblDeviceState
        '
        Me.lblDeviceState.AutoSize = true
        Me.lblDeviceState.Location = New System.Drawing.Point(81, 9)
        Me.lblDeviceState.Name = "lblDeviceState"
        Me.lblDeviceState.Size = New System.Drawing.Size(94, 13)
        Me.lblDeviceState.TabIndex = 3
        Me.lblDeviceState.Text = "___lblDeviceState"
        '
        'fHMU_Service
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(498, 429)
        Me.Controls.Add(Me.lblDeviceState)
        Me.Controls.Add(Me.LblDeviceStateStatic)
        Me.Controls.Add(Me.dgvServiceItems)
        Me.Name = "fHMU_Service"
        Me.Text = "PAM Service"
        CType(Me.dgvServiceItems, System.ComponentModel.ISupportInitialize).EndInit
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
    Friend WithEvents dgvServiceItems As System.Windows.Forms.DataGridView
    Friend WithEvents LblDeviceStateStatic As System.Windows.Forms.Label
    Friend WithEvents ServiceItem As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ItemProgress As PlusClientHelper.DataGridViewProgressColumn
    Friend WithEvents lblDeviceState As System.Windows.Forms.Label
End Class
