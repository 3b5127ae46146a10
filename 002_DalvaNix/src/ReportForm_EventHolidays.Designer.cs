using Microsoft.VisualBasic.CompilerServices;

namespace DalvaNix
{
    [DesignerGenerated]
    public partial class ReportForm_EventHolidays : global::System.Windows.Forms.Form
    {
        private global::System.ComponentModel.IContainer components;
        private global::Microsoft.Reporting.WinForms.ReportViewer ReportViewer1;
        private global::System.Windows.Forms.BindingSource EventHolidaysBindingSource;
        private DataSet_EventHolidays DataSet_EventHolidays;
        private DataSet_EventHolidaysTableAdapters.EventHolidaysTableAdapter EventHolidaysTableAdapter;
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
            global::System.ComponentModel.ComponentResourceManager resources = new global::System.ComponentModel.ComponentResourceManager(typeof(ReportForm_EventHolidays));
            EventHolidaysBindingSource = new global::System.Windows.Forms.BindingSource(components);
            DataSet_EventHolidays = new DataSet_EventHolidays();
            ReportViewer1 = new global::Microsoft.Reporting.WinForms.ReportViewer();
            EventHolidaysTableAdapter = new DataSet_EventHolidaysTableAdapters.EventHolidaysTableAdapter();
            ((global::System.ComponentModel.ISupportInitialize)EventHolidaysBindingSource).BeginInit();
            ((global::System.ComponentModel.ISupportInitialize)DataSet_EventHolidays).BeginInit();
            SuspendLayout();
            // 
            // EventHolidaysBindingSource
            // 
            EventHolidaysBindingSource.DataMember = "EventHolidays";
            EventHolidaysBindingSource.DataSource = DataSet_EventHolidays;
            // 
            // DataSet_EventHolidays
            // 
            DataSet_EventHolidays.DataSetName = "DataSet_EventHolidays";
            DataSet_EventHolidays.SchemaSerializationMode = global::System.Data.SchemaSerializationMode.IncludeSchema;
            // 
            // ReportViewer1
            // 
            ReportViewer1.Dock = global::System.Windows.Forms.DockStyle.Fill;
            reportDataSource1.Name = "DataSet_EventHolidays_EventHolidays";
            reportDataSource1.Value = EventHolidaysBindingSource;
            ReportViewer1.LocalReport.DataSources.Add(reportDataSource1);
            ReportViewer1.LocalReport.ReportEmbeddedResource = "DalvaNix.Report_EventHolidays.rdlc";
            ReportViewer1.Location = new global::System.Drawing.Point(0, 0);
            ReportViewer1.Name = "ReportViewer1";
            ReportViewer1.Size = new global::System.Drawing.Size(744, 542);
            ReportViewer1.TabIndex = 0;
            // 
            // EventHolidaysTableAdapter
            // 
            EventHolidaysTableAdapter.ClearBeforeFill = true;
            // 
            // ReportForm_EventHolidays
            // 
            AutoScaleDimensions = new global::System.Drawing.SizeF(6.0f, 13.0f);
            AutoScaleMode = global::System.Windows.Forms.AutoScaleMode.Font;
            ClientSize = new global::System.Drawing.Size(744, 542);
            Controls.Add(ReportViewer1);
            Icon = (global::System.Drawing.Icon)resources.GetObject("$this.Icon");
            Name = "ReportForm_EventHolidays";
            StartPosition = global::System.Windows.Forms.FormStartPosition.CenterScreen;
            Text = "Event Holidays Report";
            ((global::System.ComponentModel.ISupportInitialize)EventHolidaysBindingSource).EndInit();
            ((global::System.ComponentModel.ISupportInitialize)DataSet_EventHolidays).EndInit();
            Load += new global::System.EventHandler(ActivityReportForm_Load);
            ResumeLayout(false);
        }
    }
}
