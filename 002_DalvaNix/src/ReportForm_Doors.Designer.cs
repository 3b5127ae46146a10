namespace DalvaNix
{
    using Microsoft.Reporting.WinForms;
    using Microsoft.VisualBasic.CompilerServices;
    using System;
    using System.ComponentModel;
    using System.Data;
    using System.Diagnostics;
    using System.Drawing;
    using System.Windows.Forms;

    [DesignerGenerated]
    public partial class ReportForm_Doors : Form
    {
        // Fields
        private IContainer components = null;
        private Microsoft.Reporting.WinForms.ReportViewer ReportViewer1;
        private BindingSource DoorsBindingSource;
        private DataSet_Doors DataSet_Doors;
        private DalvaNix.DataSet_DoorsTableAdapters.DoorsTableAdapter DoorsTableAdapter;
        private DataSet DS;

        // Methods
        [DebuggerNonUserCode]
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (disposing && (this.components != null))
                {
                    this.components.Dispose();
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        [DebuggerStepThrough]
        private void InitializeComponent()
        {
            this.components = new Container();
            ReportDataSource value = new ReportDataSource();
            var resources = new System.ComponentModel.ComponentResourceManager(typeof(ReportForm_Doors));            this.DoorsBindingSource = new BindingSource(this.components);
            this.DataSet_Doors = new DataSet_Doors();
            this.ReportViewer1 = new Microsoft.Reporting.WinForms.ReportViewer();
            this.DoorsTableAdapter = new DalvaNix.DataSet_DoorsTableAdapters.DoorsTableAdapter();
            ((ISupportInitialize) this.DoorsBindingSource).BeginInit();
            ((ISupportInitialize) this.DataSet_Doors).BeginInit();
            base.SuspendLayout();
            this.DoorsBindingSource.DataMember = "Doors";
            this.DoorsBindingSource.DataSource = this.DataSet_Doors;
            this.DataSet_Doors.DataSetName = "DataSet_Doors";
            this.DataSet_Doors.SchemaSerializationMode = SchemaSerializationMode.IncludeSchema;
            this.ReportViewer1.Dock = DockStyle.Fill;
            value.Name = "DataSet_Doors_Doors";
            value.Value = this.DoorsBindingSource;
            this.ReportViewer1.LocalReport.DataSources.Add(value);
            this.ReportViewer1.LocalReport.ReportEmbeddedResource = "DalvaNix.Report_Doors.rdlc";
            this.ReportViewer1.Location = new Point(0, 0);
            this.ReportViewer1.Name = "ReportViewer1";
            this.ReportViewer1.Size = new Size(0x2e8, 0x21e);
            this.ReportViewer1.TabIndex = 0;
            this.DoorsTableAdapter.ClearBeforeFill = true;
            base.AutoScaleDimensions = new SizeF(6f, 13f);
            base.AutoScaleMode = AutoScaleMode.Font;
            base.ClientSize = new Size(0x2e8, 0x21e);
            this.Controls.Add(this.ReportViewer1);
            base.Icon = (Icon)resources.GetObject("$this.Icon");
            base.Name = "ReportForm_Doors";
            base.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "Doors Report";
            ((ISupportInitialize) this.DoorsBindingSource).EndInit();
            ((ISupportInitialize) this.DataSet_Doors).EndInit();
            base.Load += new System.EventHandler(this.ActivityReportForm_Load);
            base.ResumeLayout(false);
        }
    }
}
