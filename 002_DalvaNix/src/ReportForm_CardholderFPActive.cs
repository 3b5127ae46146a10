/*
 * Shows the condensed cardholder report, limited to cardholders whose fingerprint status is
 * active. The viewer reads its data through CardholdersBindingSource. That source's DataMember,
 * "Cardholders", matches the table name that Load requests from the server.
 */
using Microsoft.Reporting.WinForms;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.ComponentModel;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;

namespace DalvaNix
{
	[DesignerGenerated]
	public class ReportForm_CardholderFPActive : Form
	{
		private IContainer components;

		private BindingSource CardholdersBindingSource;

		private DataSet_Cardholder DataSet_Cardholder;

		private ReportViewer ReportViewer1;

		private DataSet_CardholderTableAdapters.CardholdersTableAdapter CardholdersTableAdapter;

		private DataSet DS;

		[DebuggerNonUserCode]
		protected override void Dispose(bool disposing)
		{
			try
			{
				if (disposing && this.components != null)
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
			ReportDataSource reportDataSource = new ReportDataSource();
			ComponentResourceManager componentResourceManager = new ComponentResourceManager(typeof(ReportForm_CardholderFPActive));
			this.CardholdersBindingSource = new BindingSource(this.components);
			this.DataSet_Cardholder = new DataSet_Cardholder();
			this.ReportViewer1 = new ReportViewer();
			this.CardholdersTableAdapter = new DataSet_CardholderTableAdapters.CardholdersTableAdapter();
			((ISupportInitialize)this.CardholdersBindingSource).BeginInit();
			((ISupportInitialize)this.DataSet_Cardholder).BeginInit();
			base.SuspendLayout();
			this.CardholdersBindingSource.DataMember = "Cardholders";
			this.CardholdersBindingSource.DataSource = this.DataSet_Cardholder;
			this.DataSet_Cardholder.DataSetName = "DataSet_Cardholder";
			this.DataSet_Cardholder.SchemaSerializationMode = SchemaSerializationMode.IncludeSchema;
			this.ReportViewer1.Dock = DockStyle.Fill;
			reportDataSource.Name = "DataSet_Cardholder_Cardholders";
			reportDataSource.Value = this.CardholdersBindingSource;
			this.ReportViewer1.LocalReport.DataSources.Add(reportDataSource);
			this.ReportViewer1.LocalReport.ReportEmbeddedResource = "DalvaNix.Report_CardholdersCondensed.rdlc";
			this.ReportViewer1.Location = new Point(0, 0);
			this.ReportViewer1.Name = "ReportViewer1";
			this.ReportViewer1.Size = new Size(744, 542);
			this.ReportViewer1.TabIndex = 0;
			this.CardholdersTableAdapter.ClearBeforeFill = true;
			this.AutoScaleDimensions = new SizeF(6f, 13f);
			this.AutoScaleMode = AutoScaleMode.Font;
			base.ClientSize = new Size(744, 542);
			base.Controls.Add(this.ReportViewer1);
			base.Icon = (Icon)componentResourceManager.GetObject("$this.Icon");
			base.Name = "ReportForm_Cardholder";
			base.StartPosition = FormStartPosition.CenterScreen;
			this.Text = "Condensed Users Report with Active Fingerprint Status";
			((ISupportInitialize)this.CardholdersBindingSource).EndInit();
			((ISupportInitialize)this.DataSet_Cardholder).EndInit();
			this.Load += new EventHandler(this.ActivityReportForm_Load);
			base.ResumeLayout(false);
		}

		public ReportForm_CardholderFPActive()
		{
			this.InitializeComponent();
		}

		public void SetDataset(DataSet dsData)
		{
			// Whatever is stored here is overwritten when the form loads.
			this.DS = dsData;
		}

		public void SetTitle(string title)
		{
			this.Text = title;
		}

		private void ActivityReportForm_Load(object sender, EventArgs e)
		{
			ServerDataAccess serverDataAccess = new ServerDataAccess();
			// Load replaces any dataset given through SetDataset, so this form always shows the
			// result of this query, sorted by last name.
			this.DS = serverDataAccess.RetrieveCustomDataset("SELECT FirstName,LastName,Initial FROM Cardholders WHERE FPStatus = 'Active' ORDER BY Lastname;", "Cardholders");
			// Only DataSource changes and DataMember stays "Cardholders", so the table must carry
			// that name.
			this.CardholdersBindingSource.DataSource = this.DS;
			this.ReportViewer1.RefreshReport();
		}
	}
}
