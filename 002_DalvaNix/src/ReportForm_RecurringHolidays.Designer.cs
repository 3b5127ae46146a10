using Microsoft.VisualBasic.CompilerServices;

namespace DalvaNix
{
    [DesignerGenerated]
    public partial class ReportForm_RecurringHolidays : global::System.Windows.Forms.Form
    {
        private global::System.ComponentModel.IContainer components;
        private global::Microsoft.Reporting.WinForms.ReportViewer ReportViewer1;
        private global::System.Windows.Forms.BindingSource RecurringHolidaysBindingSource;
        private DataSet_Recurring DataSet_Recurring;
        private DataSet_RecurringTableAdapters.RecurringHolidaysTableAdapter RecurringHolidaysTableAdapter;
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
            global::System.ComponentModel.ComponentResourceManager resources = new global::System.ComponentModel.ComponentResourceManager(typeof(ReportForm_RecurringHolidays));
            RecurringHolidaysBindingSource = new global::System.Windows.Forms.BindingSource(components);
            DataSet_Recurring = new DataSet_Recurring();
            ReportViewer1 = new global::Microsoft.Reporting.WinForms.ReportViewer();
            RecurringHolidaysTableAdapter = new DataSet_RecurringTableAdapters.RecurringHolidaysTableAdapter();
            ((global::System.ComponentModel.ISupportInitialize)RecurringHolidaysBindingSource).BeginInit();
            ((global::System.ComponentModel.ISupportInitialize)DataSet_Recurring).BeginInit();
            SuspendLayout();
            // 
            // RecurringHolidaysBindingSource
            // 
            RecurringHolidaysBindingSource.DataMember = "RecurringHolidays";
            RecurringHolidaysBindingSource.DataSource = DataSet_Recurring;
            // 
            // DataSet_Recurring
            // 
            DataSet_Recurring.DataSetName = "DataSet_Recurring";
            DataSet_Recurring.SchemaSerializationMode = global::System.Data.SchemaSerializationMode.IncludeSchema;
            // 
            // ReportViewer1
            // 
            ReportViewer1.Dock = global::System.Windows.Forms.DockStyle.Fill;
            reportDataSource1.Name = "DataSet_Recurring_RecurringHolidays";
            reportDataSource1.Value = RecurringHolidaysBindingSource;
            ReportViewer1.LocalReport.DataSources.Add(reportDataSource1);
            ReportViewer1.LocalReport.ReportEmbeddedResource = "DalvaNix.Report_RecurringHolidays.rdlc";
            ReportViewer1.Location = new global::System.Drawing.Point(0, 0);
            ReportViewer1.Name = "ReportViewer1";
            ReportViewer1.Size = new global::System.Drawing.Size(744, 542);
            ReportViewer1.TabIndex = 0;
            // 
            // RecurringHolidaysTableAdapter
            // 
            RecurringHolidaysTableAdapter.ClearBeforeFill = true;
            // 
            // ReportForm_RecurringHolidays
            // 
            AutoScaleDimensions = new global::System.Drawing.SizeF(6.0f, 13.0f);
            AutoScaleMode = global::System.Windows.Forms.AutoScaleMode.Font;
            ClientSize = new global::System.Drawing.Size(744, 542);
            Controls.Add(ReportViewer1);
            Icon = (global::System.Drawing.Icon)resources.GetObject("$this.Icon");
            Name = "ReportForm_RecurringHolidays";
            StartPosition = global::System.Windows.Forms.FormStartPosition.CenterScreen;
            Text = "Recurring Holidays Report";
            ((global::System.ComponentModel.ISupportInitialize)RecurringHolidaysBindingSource).EndInit();
            ((global::System.ComponentModel.ISupportInitialize)DataSet_Recurring).EndInit();
            Load += new global::System.EventHandler(ActivityReportForm_Load);
            ResumeLayout(false);
        }
    }
}
