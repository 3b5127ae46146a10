using Microsoft.VisualBasic.CompilerServices;

namespace DalvaNix
{
    [DesignerGenerated]
    public partial class ReportForm_Cards : global::System.Windows.Forms.Form
    {
        private global::System.ComponentModel.IContainer components;
        private global::System.Windows.Forms.BindingSource CardsBindingSource;
        private DataSet_Cards DataSet_Cards;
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
            global::System.ComponentModel.ComponentResourceManager resources = new global::System.ComponentModel.ComponentResourceManager(typeof(ReportForm_Cards));
            ReportViewer1 = new global::Microsoft.Reporting.WinForms.ReportViewer();
            CardsBindingSource = new global::System.Windows.Forms.BindingSource(components);
            DataSet_Cards = new DataSet_Cards();
            ((global::System.ComponentModel.ISupportInitialize)CardsBindingSource).BeginInit();
            ((global::System.ComponentModel.ISupportInitialize)DataSet_Cards).BeginInit();
            SuspendLayout();
            // 
            // ReportViewer1
            // 
            ReportViewer1.Dock = global::System.Windows.Forms.DockStyle.Fill;
            reportDataSource1.Name = "DataSet_Cards_Cards";
            reportDataSource1.Value = CardsBindingSource;
            ReportViewer1.LocalReport.DataSources.Add(reportDataSource1);
            ReportViewer1.LocalReport.ReportEmbeddedResource = "DalvaNix.Report_Cards.rdlc";
            ReportViewer1.Location = new global::System.Drawing.Point(0, 0);
            ReportViewer1.Name = "ReportViewer1";
            ReportViewer1.Size = new global::System.Drawing.Size(744, 542);
            ReportViewer1.TabIndex = 0;
            // 
            // CardsBindingSource
            // 
            CardsBindingSource.DataMember = "Cards";
            CardsBindingSource.DataSource = DataSet_Cards;
            // 
            // DataSet_Cards
            // 
            DataSet_Cards.DataSetName = "DataSet_Cards";
            DataSet_Cards.SchemaSerializationMode = global::System.Data.SchemaSerializationMode.IncludeSchema;
            // 
            // ReportForm_Cards
            // 
            AutoScaleDimensions = new global::System.Drawing.SizeF(6.0f, 13.0f);
            AutoScaleMode = global::System.Windows.Forms.AutoScaleMode.Font;
            ClientSize = new global::System.Drawing.Size(744, 542);
            Controls.Add(ReportViewer1);
            Icon = (global::System.Drawing.Icon)resources.GetObject("$this.Icon");
            Name = "ReportForm_Cards";
            StartPosition = global::System.Windows.Forms.FormStartPosition.CenterScreen;
            Text = "Cards Report";
            ((global::System.ComponentModel.ISupportInitialize)CardsBindingSource).EndInit();
            ((global::System.ComponentModel.ISupportInitialize)DataSet_Cards).EndInit();
            Load += new global::System.EventHandler(ActivityReportForm_Load);
            ResumeLayout(false);
        }
    }
}
