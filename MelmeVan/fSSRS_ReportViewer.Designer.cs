namespace MelmeVan
{
    partial class fSSRS_ReportViewer
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.rptViewer = new Microsoft.Reporting.WinForms.ReportViewer();
            this.cbEventLogSelect = new System.Windows.Forms.ComboBox();
            this.lblEventlogView = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // rptViewer
            // 
            this.rptViewer.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.rptViewer.Location = new System.Drawing.Point(13, 27);
            this.rptViewer.Name = "rptViewer";
            this.rptViewer.Size = new System.Drawing.Size(889, 563);
            this.rptViewer.TabIndex = 0;
            // 
            // cbEventLogSelect
            // 
            this.cbEventLogSelect.AutoCompleteCustomSource.AddRange(new string[] {
            "Summary",
            "Full",
            "Photo"});
            this.cbEventLogSelect.FormattingEnabled = true;
            this.cbEventLogSelect.Items.AddRange(new object[] {
            "Summary",
            "Full",
            "Photo"});
            this.cbEventLogSelect.Location = new System.Drawing.Point(91, 0);
            this.cbEventLogSelect.Name = "cbEventLogSelect";
            this.cbEventLogSelect.Size = new System.Drawing.Size(141, 21);
            this.cbEventLogSelect.TabIndex = 1;
            this.cbEventLogSelect.Visible = false;
            this.cbEventLogSelect.SelectedIndexChanged += new System.EventHandler(this.cbEventLogSelect_SelectedIndexChanged);
            // 
            // lblEventlogView
            // 
            this.lblEventlogView.AutoSize = true;
            this.lblEventlogView.Location = new System.Drawing.Point(12, 3);
            this.lblEventlogView.Name = "lblEventlogView";
            this.lblEventlogView.Size = new System.Drawing.Size(78, 13);
            this.lblEventlogView.TabIndex = 2;
            this.lblEventlogView.Text = "Eventlog View:";
            this.lblEventlogView.Visible = false;
            // 
            // fSSRS_ReportViewer
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(914, 602);
            this.Controls.Add(this.lblEventlogView);
            this.Controls.Add(this.cbEventLogSelect);
            this.Controls.Add(this.rptViewer);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "fSSRS_ReportViewer";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Report Viewer";
            this.TopMost = true;
            this.Load += new System.EventHandler(this.fSSRS_ReportViewer_Load);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private Microsoft.Reporting.WinForms.ReportViewer rptViewer;
        private System.Windows.Forms.ComboBox cbEventLogSelect;
        private System.Windows.Forms.Label lblEventlogView;
    }
}
