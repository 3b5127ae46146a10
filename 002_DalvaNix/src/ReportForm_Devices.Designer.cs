using Microsoft.VisualBasic.CompilerServices;

namespace DalvaNix
{
    [DesignerGenerated]
    public partial class ReportForm_Devices : global::System.Windows.Forms.Form
    {
        private global::System.ComponentModel.IContainer components;
        private global::Microsoft.Reporting.WinForms.ReportViewer ReportViewer1;
        private global::System.Windows.Forms.BindingSource DoorsBindingSource;
        private DataSet_Devices DataSet_Devices;
        private DataSet_DevicesTableAdapters.DoorsTableAdapter DoorsTableAdapter;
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
            global::System.ComponentModel.ComponentResourceManager resources = new global::System.ComponentModel.ComponentResourceManager(typeof(ReportForm_Devices));
            DoorsBindingSource = new global::System.Windows.Forms.BindingSource(components);
            DataSet_Devices = new DataSet_Devices();
            ReportViewer1 = new global::Microsoft.Reporting.WinForms.ReportViewer();
            DoorsTableAdapter = new DataSet_DevicesTableAdapters.DoorsTableAdapter();
            ((global::System.ComponentModel.ISupportInitialize)DoorsBindingSource).BeginInit();
            ((global::System.ComponentModel.ISupportInitialize)DataSet_Devices).BeginInit();
            SuspendLayout();
            // 
            // DoorsBindingSource
            // 
            DoorsBindingSource.DataMember = "Doors";
            DoorsBindingSource.DataSource = DataSet_Devices;
            // 
            // DataSet_Devices
            // 
            DataSet_Devices.DataSetName = "DataSet_Devices";
            DataSet_Devices.SchemaSerializationMode = global::System.Data.SchemaSerializationMode.IncludeSchema;
            // 
            // ReportViewer1
            // 
            ReportViewer1.Dock = global::System.Windows.Forms.DockStyle.Fill;
            reportDataSource1.Name = "DataSet_Devices_Doors";
            reportDataSource1.Value = DoorsBindingSource;
            ReportViewer1.LocalReport.DataSources.Add(reportDataSource1);
            ReportViewer1.LocalReport.ReportEmbeddedResource = "DalvaNix.Report_Devices.rdlc";
            ReportViewer1.Location = new global::System.Drawing.Point(0, 0);
            ReportViewer1.Name = "ReportViewer1";
            ReportViewer1.Size = new global::System.Drawing.Size(744, 542);
            ReportViewer1.TabIndex = 0;
            // 
            // DoorsTableAdapter
            // 
            DoorsTableAdapter.ClearBeforeFill = true;
            // 
            // ReportForm_Devices
            // 
            AutoScaleDimensions = new global::System.Drawing.SizeF(6.0f, 13.0f);
            AutoScaleMode = global::System.Windows.Forms.AutoScaleMode.Font;
            ClientSize = new global::System.Drawing.Size(744, 542);
            Controls.Add(ReportViewer1);
            Icon = (global::System.Drawing.Icon)resources.GetObject("$this.Icon");
            Name = "ReportForm_Devices";
            StartPosition = global::System.Windows.Forms.FormStartPosition.CenterScreen;
            Text = "Devices Report";
            ((global::System.ComponentModel.ISupportInitialize)DoorsBindingSource).EndInit();
            ((global::System.ComponentModel.ISupportInitialize)DataSet_Devices).EndInit();
            Load += new global::System.EventHandler(ActivityReportForm_Load);
            ResumeLayout(false);
        }
    }
}
