/*
 * Displays a dataset supplied by the caller, using the CardsB report layout. The caller must call
 * SetDataset, and optionally SetTitle, before showing the form, because Load binds whatever DS
 * holds at that moment.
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
	public class ReportForm_CardsB : Form
	{
		private IContainer components;

		private BindingSource CardsBindingSource;

		private DataSet_Cards DataSet_Cards;

		private ReportViewer ReportViewer1;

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
			ComponentResourceManager componentResourceManager = new ComponentResourceManager(typeof(ReportForm_CardsB));
			this.ReportViewer1 = new ReportViewer();
			this.CardsBindingSource = new BindingSource(this.components);
			this.DataSet_Cards = new DataSet_Cards();
			((ISupportInitialize)this.CardsBindingSource).BeginInit();
			((ISupportInitialize)this.DataSet_Cards).BeginInit();
			base.SuspendLayout();
			this.ReportViewer1.Dock = DockStyle.Fill;
			reportDataSource.Name = "DataSetCardsB_Cards";
			reportDataSource.Value = this.CardsBindingSource;
			this.ReportViewer1.LocalReport.DataSources.Add(reportDataSource);
			this.ReportViewer1.LocalReport.ReportEmbeddedResource = "DalvaNix.Report_CardsB.rdlc";
			this.ReportViewer1.Location = new Point(0, 0);
			this.ReportViewer1.Name = "ReportViewer1";
			this.ReportViewer1.Size = new Size(744, 542);
			this.ReportViewer1.TabIndex = 0;
			this.CardsBindingSource.DataMember = "Cards";
			this.CardsBindingSource.DataSource = this.DataSet_Cards;
			this.DataSet_Cards.DataSetName = "DataSet_Cards";
			this.DataSet_Cards.SchemaSerializationMode = SchemaSerializationMode.IncludeSchema;
			this.AutoScaleDimensions = new SizeF(6f, 13f);
			this.AutoScaleMode = AutoScaleMode.Font;
			base.ClientSize = new Size(744, 542);
			base.Controls.Add(this.ReportViewer1);
			base.Icon = (Icon)componentResourceManager.GetObject("$this.Icon");
			base.Name = "ReportForm_CardsB";
			base.StartPosition = FormStartPosition.CenterScreen;
			this.Text = "Cards Report";
			((ISupportInitialize)this.CardsBindingSource).EndInit();
			((ISupportInitialize)this.DataSet_Cards).EndInit();
			this.Load += new EventHandler(this.ActivityReportForm_Load);
			base.ResumeLayout(false);
		}

		public ReportForm_CardsB()
		{
			this.InitializeComponent();
		}

		public void SetDataset(DataSet dsData)
		{
			this.DS = dsData;
		}

		public void SetTitle(string title)
		{
			this.Text = title;
		}

		private void ActivityReportForm_Load(object sender, EventArgs e)
		{
			// DataMember stays "Cards", so the supplied dataset needs a table of that name, as the
			// expiration report's BuildDataset provides.
			this.CardsBindingSource.DataSource = this.DS;
			this.ReportViewer1.RefreshReport();
		}
	}
}
