<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fFlexFieldView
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
        Me.dgvFlexField = New System.Windows.Forms.DataGridView()
        CType(Me.dgvFlexField, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvFlexField
        '
        Me.dgvFlexField.AllowDrop = True
        Me.dgvFlexField.AllowUserToAddRows = False
        Me.dgvFlexField.AllowUserToDeleteRows = False
        Me.dgvFlexField.AllowUserToOrderColumns = True
        Me.dgvFlexField.AllowUserToResizeColumns = False
        Me.dgvFlexField.AllowUserToResizeRows = False
        Me.dgvFlexField.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvFlexField.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvFlexField.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.dgvFlexField.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvFlexField.Location = New System.Drawing.Point(12, 12)
        Me.dgvFlexField.Name = "dgvFlexField"
        Me.dgvFlexField.ReadOnly = True
        Me.dgvFlexField.Size = New System.Drawing.Size(304, 328)
        Me.dgvFlexField.TabIndex = 0
        '
        'fFlexFieldView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(328, 352)
        Me.Controls.Add(Me.dgvFlexField)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Name = "fFlexFieldView"
        Me.Text = "Flex Field"
        CType(Me.dgvFlexField, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dgvFlexField As System.Windows.Forms.DataGridView
End Class
