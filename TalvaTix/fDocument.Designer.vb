<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fDocument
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fDocument))
        Me.dgvDocument = New System.Windows.Forms.DataGridView()
        Me.butPrint = New System.Windows.Forms.Button()
        Me.butNoPrint = New System.Windows.Forms.Button()
        CType(Me.dgvDocument, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvDocument
        '
        Me.dgvDocument.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvDocument.Location = New System.Drawing.Point(25, 24)
        Me.dgvDocument.Name = "dgvDocument"
        Me.dgvDocument.Size = New System.Drawing.Size(277, 275)
        Me.dgvDocument.TabIndex = 0
        '
        'butPrint
        '
        Me.butPrint.Location = New System.Drawing.Point(54, 320)
        Me.butPrint.Name = "butPrint"
        Me.butPrint.Size = New System.Drawing.Size(84, 23)
        Me.butPrint.TabIndex = 1
        Me.butPrint.Text = "Print"
        Me.butPrint.UseVisualStyleBackColor = True
        '
        'butNoPrint
        '
        Me.butNoPrint.Location = New System.Drawing.Point(181, 320)
        Me.butNoPrint.Name = "butNoPrint"
        Me.butNoPrint.Size = New System.Drawing.Size(84, 23)
        Me.butNoPrint.TabIndex = 2
        Me.butNoPrint.Text = "Do Not Print"
        Me.butNoPrint.UseVisualStyleBackColor = True
        '
        'fDocument
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(332, 364)
        Me.Controls.Add(Me.butNoPrint)
        Me.Controls.Add(Me.butPrint)
        Me.Controls.Add(Me.dgvDocument)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "fDocument"
        Me.Text = "Print Forms"
        CType(Me.dgvDocument, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dgvDocument As System.Windows.Forms.DataGridView
    Friend WithEvents butPrint As System.Windows.Forms.Button
    Friend WithEvents butNoPrint As System.Windows.Forms.Button
End Class
