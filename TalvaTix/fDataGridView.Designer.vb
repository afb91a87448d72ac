<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fDataGridView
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
    Me.dgvDisplay = New System.Windows.Forms.DataGridView()
    CType(Me.dgvDisplay, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'dgvDisplay
    '
    Me.dgvDisplay.AllowUserToAddRows = False
    Me.dgvDisplay.AllowUserToDeleteRows = False
    Me.dgvDisplay.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.dgvDisplay.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
    Me.dgvDisplay.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
    Me.dgvDisplay.ColumnHeadersVisible = False
    Me.dgvDisplay.Location = New System.Drawing.Point(11, 12)
    Me.dgvDisplay.Name = "dgvDisplay"
    Me.dgvDisplay.ReadOnly = True
    Me.dgvDisplay.Size = New System.Drawing.Size(472, 546)
    Me.dgvDisplay.TabIndex = 0
    '
    'fDataGridView
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(495, 570)
    Me.Controls.Add(Me.dgvDisplay)
    Me.Name = "fDataGridView"
    Me.Text = "View Options"
    CType(Me.dgvDisplay, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents dgvDisplay As System.Windows.Forms.DataGridView
End Class
