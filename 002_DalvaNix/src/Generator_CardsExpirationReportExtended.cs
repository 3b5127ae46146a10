/*
 * Lets the user pick a range of expiration dates, loads the cards that expire in it, fills in
 * readable cardholder and contact data, and shows the result in ReportForm_CardsB. On load the end
 * picker is set one month past the start date. After that, each change to the start moves the end
 * picker's minimum along with it. Generate runs BuildDataset, which fetches the Cards table
 * through ServerDataAccess and then enriches it row by row with further lookups. The dataset is
 * then handed to the report form, which opens as a modal dialog.
 */
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace DalvaNix
{
	public class Generator_CardsExpirationReportExtended : Form
	{
		/// <summary>
		/// Holds the report data. BuildDataset replaces it with the server result, so it has a
		/// Cards table only after Generate has been clicked.
		/// </summary>
		private System.Data.DataSet CardsDataset = new System.Data.DataSet();

		private IContainer components;

		[AccessedThroughProperty("_Cancel")]
		private Button _Cancel;

		[AccessedThroughProperty("_OKButton")]
		private Button _OKButton;

		private Label Label3;

		private DateTimePicker DateTimePicker2;

		private Label Label2;

		[AccessedThroughProperty("_DateTimePicker1")]
		private DateTimePicker _DateTimePicker1;

		[method: DebuggerNonUserCode]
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

		[method: DebuggerStepThrough]
		private void InitializeComponent()
		{
			this._Cancel = new Button();
			this._Cancel.Click += new EventHandler(this.Cancel_Click);
			this._OKButton = new Button();
			this._OKButton.Click += new EventHandler(this.OKButton_Click);
			this.Label3 = new Label();
			this.DateTimePicker2 = new DateTimePicker();
			this.Label2 = new Label();
			this._DateTimePicker1 = new DateTimePicker();
			this._DateTimePicker1.ValueChanged += new EventHandler(this.DateTimePicker1_ValueChanged);
			base.SuspendLayout();
			this._Cancel.Location = new Point(264, 240);
			this._Cancel.Name = "_Cancel";
			this._Cancel.Size = new Size(80, 24);
			this._Cancel.TabIndex = 235;
			this._Cancel.Text = "Cancel";
			this._OKButton.Location = new Point(352, 240);
			this._OKButton.Name = "_OKButton";
			this._OKButton.Size = new Size(80, 24);
			this._OKButton.TabIndex = 234;
			this._OKButton.Text = "Generate";
			this.Label3.Location = new Point(16, 72);
			this.Label3.Name = "Label3";
			this.Label3.Size = new Size(232, 16);
			this.Label3.TabIndex = 239;
			this.Label3.Text = "Expiration End Date:";
			this.DateTimePicker2.Location = new Point(16, 88);
			this.DateTimePicker2.Name = "DateTimePicker2";
			this.DateTimePicker2.Size = new Size(224, 20);
			this.DateTimePicker2.TabIndex = 238;
			this.Label2.Location = new Point(16, 16);
			this.Label2.Name = "Label2";
			this.Label2.Size = new Size(232, 16);
			this.Label2.TabIndex = 237;
			this.Label2.Text = "Expiration Start Date:";
			this._DateTimePicker1.Location = new Point(16, 32);
			this._DateTimePicker1.MinDate = new System.DateTime(2005, 6, 15, 0, 0, 0, 0);
			this._DateTimePicker1.Name = "_DateTimePicker1";
			this._DateTimePicker1.Size = new Size(224, 20);
			this._DateTimePicker1.TabIndex = 236;
			base.AutoScaleBaseSize = new Size(5, 13);
			base.ClientSize = new Size(436, 271);
			base.ControlBox = false;
			base.Controls.Add(this.Label3);
			base.Controls.Add(this.DateTimePicker2);
			base.Controls.Add(this.Label2);
			base.Controls.Add(this._DateTimePicker1);
			base.Controls.Add(this._Cancel);
			base.Controls.Add(this._OKButton);
			base.FormBorderStyle = FormBorderStyle.FixedDialog;
			base.Name = "Generator_CardsExpirationReportExtended";
			base.StartPosition = FormStartPosition.CenterScreen;
			this.Text = "Extended Cards Expiration Report";
			base.ResumeLayout(false);
		}

		public Generator_CardsExpirationReportExtended()
		{
			base.Load += new EventHandler(this.CustomActivityReport_Load);
			this.InitializeComponent();
		}

		/// <summary>
		/// The setter moves the Click handler from the old button to the new one, so a swapped
		/// button keeps exactly one Cancel_Click subscription.
		/// </summary>
		internal virtual Button Cancel
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return this._Cancel;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (this._Cancel != null)
				{
					this._Cancel.Click -= new EventHandler(this.Cancel_Click);
				}
				this._Cancel = value;
				if (this._Cancel != null)
				{
					this._Cancel.Click += new EventHandler(this.Cancel_Click);
				}
			}
		}

		internal virtual Button OKButton
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return this._OKButton;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (this._OKButton != null)
				{
					this._OKButton.Click -= new EventHandler(this.OKButton_Click);
				}
				this._OKButton = value;
				if (this._OKButton != null)
				{
					this._OKButton.Click += new EventHandler(this.OKButton_Click);
				}
			}
		}

		/// <summary>
		/// Like the button properties, the setter moves the ValueChanged subscription to the new
		/// picker, so the end picker's minimum keeps following the start.
		/// </summary>
		internal virtual DateTimePicker DateTimePicker1
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return this._DateTimePicker1;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (this._DateTimePicker1 != null)
				{
					this._DateTimePicker1.ValueChanged -= new EventHandler(this.DateTimePicker1_ValueChanged);
				}
				this._DateTimePicker1 = value;
				if (this._DateTimePicker1 != null)
				{
					this._DateTimePicker1.ValueChanged += new EventHandler(this.DateTimePicker1_ValueChanged);
				}
			}
		}

		private void CustomActivityReport_Load(object sender, EventArgs e)
		{
			// AddMonths clamps to the length of the month. For example, a start on the 31st of a
			// month followed by a 30-day month gives an end on the 30th.
			this.DateTimePicker2.Value = this.DateTimePicker1.Value.AddMonths(1);
		}

		private void Cancel_Click(object sender, EventArgs e)
		{
			this.Close();
		}

		private void OKButton_Click(object sender, EventArgs e)
		{
			this.BuildDataset();
			ReportForm_CardsB reportForm_CardsB = new ReportForm_CardsB();
			reportForm_CardsB.SetDataset(this.CardsDataset);
			reportForm_CardsB.SetTitle("Extended Cards Report by Expiration Date");
			// The generator hides while the modal report is open and closes once the report is
			// dismissed.
			this.Hide();
			reportForm_CardsB.ShowDialog();
			this.Close();
		}

		private void BuildDataset()
		{
			ServerDataAccess serverDataAccess = new ServerDataAccess();
			// The range covers whole days from the start date through the end date. Picker values
			// are cut to midnight, and the upper bound is midnight after the end date.
			string sql = "SELECT * FROM Cards WHERE ExpirationDate >= '" + this.DateTimePicker1.Value.Date.ToString("yyyy-MM-dd HH:mm:ss") + "' AND ExpirationDate < '" + this.DateTimePicker2.Value.Date.AddDays(1).ToString("yyyy-MM-dd HH:mm:ss") + "'";
			this.CardsDataset = serverDataAccess.RetrieveCustomDataset(sql, "Cards");
			// These four columns start empty and are filled per row by the lookups in the loop
			// below.
			this.CardsDataset.Tables["Cards"].Columns.Add("Phone1");
			this.CardsDataset.Tables["Cards"].Columns.Add("Phone2");
			this.CardsDataset.Tables["Cards"].Columns.Add("Cell");
			this.CardsDataset.Tables["Cards"].Columns.Add("Email");
			string holderName = "";
			// Count - 1 makes the inclusive bound match the last index. An empty result gives -1,
			// so the loop body never runs.
			int lastRow = this.CardsDataset.Tables["Cards"].Rows.Count - 1;
			for (int i = 0; i <= lastRow; i++)
			{
				// The ID is saved before the CardholderID column is overwritten with the name. The
				// contact lookups below depend on this saved ID.
				string holderID = this.CardsDataset.Tables["Cards"].Rows[i]["CardholderID"].ToString();
				holderName = "";
				if (!string.IsNullOrEmpty(holderID))
				{
					holderName = serverDataAccess.LookupCardholderName(holderID.Trim());
				}
				// A blank ID skips the lookup and leaves the column as an empty string.
				this.CardsDataset.Tables["Cards"].Rows[i]["CardholderID"] = holderName.Trim();
				// A non-empty access level is replaced by its name from the server, and an empty
				// one becomes "No Access".
				if (!string.IsNullOrEmpty(this.CardsDataset.Tables["Cards"].Rows[i]["AccessLevel"].ToString()))
				{
					this.CardsDataset.Tables["Cards"].Rows[i]["AccessLevel"] = serverDataAccess.RetrieveAccessLevelName(Conversions.ToString(this.CardsDataset.Tables["Cards"].Rows[i]["AccessLevel"]).Trim()).ToString();
				}
				else
				{
					this.CardsDataset.Tables["Cards"].Rows[i]["AccessLevel"] = "No Access";
				}
				// These lookups run even when the ID is blank, and then they are passed an empty
				// string.
				this.CardsDataset.Tables["Cards"].Rows[i]["Phone1"] = serverDataAccess.LookupCardholderPhone1(holderID.Trim());
				this.CardsDataset.Tables["Cards"].Rows[i]["Phone2"] = serverDataAccess.LookupCardholderPhone2(holderID.Trim());
				this.CardsDataset.Tables["Cards"].Rows[i]["Cell"] = serverDataAccess.LookupCardholderCell(holderID.Trim());
				this.CardsDataset.Tables["Cards"].Rows[i]["Email"] = serverDataAccess.LookupCardholderEmail(holderID.Trim());
			}
		}

		private void DateTimePicker1_ValueChanged(object sender, EventArgs e)
		{
			// This stops the end date from being set before the start date. It runs only when the
			// start value changes.
			this.DateTimePicker2.MinDate = this.DateTimePicker1.Value;
		}
	}
}
