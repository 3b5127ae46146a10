using Microsoft.VisualBasic.CompilerServices;

namespace DalvaNix
{
    [DesignerGenerated]
    public partial class ReportForm_AdminActivity : global::System.Windows.Forms.Form
    {
        private global::System.ComponentModel.IContainer components;
        private global::System.Windows.Forms.BindingSource HistoryBindingSource;
        private global::Microsoft.Reporting.WinForms.ReportViewer ReportViewer1;
        private global::System.Data.DataSet DS;

        [global::System.Diagnostics.DebuggerNonUserCode]
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (disposing && components != null)
                {
                    components.Dispose();
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        [global::System.Diagnostics.DebuggerStepThrough]
        private void InitializeComponent()
        {
            components = new global::System.ComponentModel.Container();
            global::Microsoft.Reporting.WinForms.ReportDataSource reportDataSource1 = new global::Microsoft.Reporting.WinForms.ReportDataSource();
            global::System.ComponentModel.ComponentResourceManager resources = new global::System.ComponentModel.ComponentResourceManager(typeof(ReportForm_AdminActivity));
            ReportViewer1 = new global::Microsoft.Reporting.WinForms.ReportViewer();
            HistoryBindingSource = new global::System.Windows.Forms.BindingSource(components);
            ((global::System.ComponentModel.ISupportInitialize)HistoryBindingSource).BeginInit();
            SuspendLayout();
            // 
            // ReportViewer1
            // 
            ReportViewer1.Dock = global::System.Windows.Forms.DockStyle.Fill;
            reportDataSource1.Name = "DataSet_History_History";
            reportDataSource1.Value = HistoryBindingSource;
            ReportViewer1.LocalReport.DataSources.Add(reportDataSource1);
            ReportViewer1.LocalReport.ReportEmbeddedResource = "DalvaNix.Report_AdminActivity.rdlc";
            ReportViewer1.Location = new global::System.Drawing.Point(0, 0);
            ReportViewer1.Name = "ReportViewer1";
            ReportViewer1.Size = new global::System.Drawing.Size(744, 542);
            ReportViewer1.TabIndex = 0;
            // 
            // HistoryBindingSource
            // 
            HistoryBindingSource.DataMember = "History";
            // 
            // ReportForm_AdminActivity
            // 
            AutoScaleDimensions = new global::System.Drawing.SizeF(6.0f, 13.0f);
            AutoScaleMode = global::System.Windows.Forms.AutoScaleMode.Font;
            ClientSize = new global::System.Drawing.Size(744, 542);
            Controls.Add(ReportViewer1);
            Icon = (global::System.Drawing.Icon)resources.GetObject("$this.Icon");
            Name = "ReportForm_AdminActivity";
            StartPosition = global::System.Windows.Forms.FormStartPosition.CenterScreen;
            Text = "Administrator Activity Report";
            ((global::System.ComponentModel.ISupportInitialize)HistoryBindingSource).EndInit();
            Load += new global::System.EventHandler(ActivityReportForm_Load);
            ResumeLayout(false);
        }
    }
}
