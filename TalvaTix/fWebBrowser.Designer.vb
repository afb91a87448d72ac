<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fWebBrowser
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fWebBrowser))
        Me.tsBrowser = New System.Windows.Forms.ToolStrip
        Me.tsbPrint = New System.Windows.Forms.ToolStripButton
        Me.stBrowser = New System.Windows.Forms.StatusStrip
        Me.pbBrowser = New System.Windows.Forms.ToolStripProgressBar
        Me.tsBrowser.SuspendLayout()
        Me.stBrowser.SuspendLayout()
        Me.SuspendLayout()
        '
        'tsBrowser
        '
        Me.tsBrowser.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbPrint})
        Me.tsBrowser.Location = New System.Drawing.Point(0, 0)
        Me.tsBrowser.Name = "tsBrowser"
        Me.tsBrowser.Size = New System.Drawing.Size(982, 25)
        Me.tsBrowser.TabIndex = 1
        Me.tsBrowser.Text = "ToolStrip1"
        '
        'tsbPrint
        '
        Me.tsbPrint.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbPrint.Image = CType(resources.GetObject("tsbPrint.Image"), System.Drawing.Image)
        Me.tsbPrint.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbPrint.Name = "tsbPrint"
        Me.tsbPrint.Size = New System.Drawing.Size(36, 22)
        Me.tsbPrint.Text = "Print"
        '
        'stBrowser
        '
        Me.stBrowser.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.pbBrowser})
        Me.stBrowser.Location = New System.Drawing.Point(0, 604)
        Me.stBrowser.Name = "stBrowser"
        Me.stBrowser.Size = New System.Drawing.Size(982, 22)
        Me.stBrowser.TabIndex = 2
        Me.stBrowser.Visible = False
        '
        'pbBrowser
        '
        Me.pbBrowser.Name = "pbBrowser"
        Me.pbBrowser.Size = New System.Drawing.Size(100, 16)
        '
        'fWebBrowser
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(982, 626)
        Me.Controls.Add(Me.stBrowser)
        Me.Controls.Add(Me.tsBrowser)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "fWebBrowser"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "LSA Browser"
        Me.tsBrowser.ResumeLayout(False)
        Me.tsBrowser.PerformLayout()
        Me.stBrowser.ResumeLayout(False)
        Me.stBrowser.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tsBrowser As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbPrint As System.Windows.Forms.ToolStripButton
    Friend WithEvents stBrowser As System.Windows.Forms.StatusStrip
    Friend WithEvents pbBrowser As System.Windows.Forms.ToolStripProgressBar
End Class
