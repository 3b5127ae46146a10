using Microsoft.VisualBasic.CompilerServices;
using DalvaNix.My;
using System;
using System.ComponentModel;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.Reporting.WinForms;

namespace DalvaNix
{
    [DesignerGenerated()]
    public partial class ReportForm_AdminCondensed : System.Windows.Forms.Form
    {

        // Form overrides dispose to clean up the component list.
        [DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (disposing && components is object)
                {
                    components.Dispose();
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        // Required by the Windows Form Designer
        private System.ComponentModel.IContainer components;
        private Microsoft.Reporting.WinForms.ReportViewer ReportViewer1;
        private System.Windows.Forms.BindingSource CardholdersBindingSource;
        private DataSet_Cardholder DataSet_Cardholder;
        private DataSet_CardholderTableAdapters.CardholdersTableAdapter CardholdersTableAdapter;

        // NOTE: The following procedure is required by the Windows Form Designer
        // It can be modified using the Windows Form Designer.  
        // Do not modify it using the code editor.
        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            var resources = new System.ComponentModel.ComponentResourceManager(typeof(ReportForm_AdminCondensed));
            var ReportDataSource1 = new Microsoft.Reporting.WinForms.ReportDataSource();
            this.CardholdersBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.DataSet_Cardholder = new DataSet_Cardholder();
            this.ReportViewer1 = new Microsoft.Reporting.WinForms.ReportViewer();
            this.CardholdersTableAdapter = new DataSet_CardholderTableAdapters.CardholdersTableAdapter();
            ((System.ComponentModel.ISupportInitialize)this.CardholdersBindingSource).BeginInit();
            ((System.ComponentModel.ISupportInitialize)this.DataSet_Cardholder).BeginInit();
            this.SuspendLayout();
            // 
            // CardholdersBindingSource
            // 
            this.CardholdersBindingSource.DataMember = "Cardholders";
            this.CardholdersBindingSource.DataSource = this.DataSet_Cardholder;
            // 
            // DataSet_Cardholder
            // 
            this.DataSet_Cardholder.DataSetName = "DataSet_Cardholder";
            this.DataSet_Cardholder.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema;
            // 
            // ReportViewer1
            // 
            this.ReportViewer1.Dock = System.Windows.Forms.DockStyle.Fill;
            ReportDataSource1.Name = "DataSet_Cardholder";
            ReportDataSource1.Value = this.CardholdersBindingSource;
            this.ReportViewer1.LocalReport.DataSources.Add(ReportDataSource1);
            this.ReportViewer1.LocalReport.ReportEmbeddedResource = "DalvaNix.Report_AdminCondensed.rdlc";
            this.ReportViewer1.Location = new System.Drawing.Point(0, 0);
            this.ReportViewer1.Name = "ReportViewer1";
            this.ReportViewer1.Size = new System.Drawing.Size(744, 542);
            this.ReportViewer1.TabIndex = 0;
            // 
            // CardholdersTableAdapter
            // 
            this.CardholdersTableAdapter.ClearBeforeFill = true;
            // 
            // ReportForm_AdminCondensed
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6.0f, 13.0f);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(744, 542);
            this.Controls.Add(this.ReportViewer1);
            this.Icon = (System.Drawing.Icon)resources.GetObject("$this.Icon");
            this.Name = "ReportForm_AdminCondensed";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Condensed Card Holders Report";
            ((System.ComponentModel.ISupportInitialize)this.CardholdersBindingSource).EndInit();
            ((System.ComponentModel.ISupportInitialize)this.DataSet_Cardholder).EndInit();
            this.Load += new System.EventHandler(this.ActivityReportForm_Load);
            this.ResumeLayout(false);
        }
    }
}
