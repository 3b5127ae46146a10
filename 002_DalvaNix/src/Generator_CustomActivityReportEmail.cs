/*
 * Shows a dialog for picking a start and an end date, then builds an email activity report from
 * the History table. On Generate, BuildDataset loads History rows for four ActionID values through
 * ServerDataAccess and keeps only rows whose Timestamp falls on or between the two picked days. It
 * then trims five text columns and hands the dataset to ReportForm_Activity. This dialog hides
 * while the report is shown modally and closes once the report is dismissed.
 */
using System;
using System.Data;
using System.Diagnostics;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace DalvaNix
{
    public class Generator_CustomActivityReportEmail : Form
    {
        public Generator_CustomActivityReportEmail()
        {
            // Load is subscribed before the controls exist, but it only fires when the form is
            // first shown, by which time InitializeComponent has created the pickers.
            this.Load += CustomActivityReport_Load;
            this.InitializeComponent();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if ((this.components != null))
                {
                    this.components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Replacing the button moves the Click subscription: the old button loses Cancel_Click
        /// before the new one gains it, so the new button gets one subscription.
        /// InitializeComponent writes the field directly and wires its own handler instead.
        /// </summary>
        internal Button Cancel
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return this._Cancel;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if ((this._Cancel != null))
                {
                    this._Cancel.Click -= new EventHandler(Cancel_Click);
                }
                this._Cancel = value;
                if ((this._Cancel != null))
                {
                    this._Cancel.Click += new EventHandler(Cancel_Click);
                }
            }
        }

        /// <summary>
        /// Same rewiring as Cancel, for OKButton_Click.
        /// </summary>
        internal Button OKButton
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return this._OKButton;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if ((this._OKButton != null))
                {
                    this._OKButton.Click -= new EventHandler(OKButton_Click);
                }
                this._OKButton = value;
                if ((this._OKButton != null))
                {
                    this._OKButton.Click += new EventHandler(OKButton_Click);
                }
            }
        }

        private readonly System.ComponentModel.IContainer components;
        private Button _Cancel;
        private Button _OKButton;
        private Label Label5;
        private Label Label4;
        /// <summary>
        /// StartTime and EndTime are created hidden with "0000" and at most 4 characters;
        /// BuildDataset filters on the two date pickers only.
        /// </summary>
        private TextBox EndTime;
        private TextBox StartTime;
        private Label Label3;
        private DateTimePicker DateTimePicker2;
        private Label Label2;
        private DateTimePicker DateTimePicker1;

        [DebuggerStepThrough]
        private void InitializeComponent()
        {
            this._Cancel = new Button();
            this._Cancel.Click += new EventHandler(Cancel_Click);
            this._OKButton = new Button();
            this._OKButton.Click += new EventHandler(OKButton_Click);
            this.Label5 = new Label();
            this.Label4 = new Label();
            this.EndTime = new TextBox();
            this.StartTime = new TextBox();
            this.Label3 = new Label();
            this.DateTimePicker2 = new DateTimePicker();
            this.Label2 = new Label();
            this.DateTimePicker1 = new DateTimePicker();
            SuspendLayout();
            // 
            // Cancel
            // 
            this._Cancel.Location = new System.Drawing.Point(264, 240);
            this._Cancel.Name = "_Cancel";
            this._Cancel.Size = new System.Drawing.Size(80, 24);
            this._Cancel.TabIndex = 235;
            this._Cancel.Text = "Cancel";
            // 
            // OKButton
            // 
            this._OKButton.Location = new System.Drawing.Point(352, 240);
            this._OKButton.Name = "_OKButton";
            this._OKButton.Size = new System.Drawing.Size(80, 24);
            this._OKButton.TabIndex = 234;
            this._OKButton.Text = "Generate";
            // 
            // Label5
            // 
            this.Label5.Location = new System.Drawing.Point(248, 72);
            this.Label5.Name = "Label5";
            this.Label5.Size = new System.Drawing.Size(64, 16);
            this.Label5.TabIndex = 243;
            this.Label5.Text = "End Time:";
            this.Label5.Visible = false;
            // 
            // Label4
            // 
            this.Label4.Location = new System.Drawing.Point(248, 16);
            this.Label4.Name = "Label4";
            this.Label4.Size = new System.Drawing.Size(64, 16);
            this.Label4.TabIndex = 242;
            this.Label4.Text = "Start Time:";
            this.Label4.Visible = false;
            // 
            // EndTime
            // 
            this.EndTime.Location = new System.Drawing.Point(248, 88);
            this.EndTime.MaxLength = 4;
            this.EndTime.Name = "EndTime";
            this.EndTime.Size = new System.Drawing.Size(48, 20);
            this.EndTime.TabIndex = 241;
            this.EndTime.Text = "0000";
            this.EndTime.TextAlign = HorizontalAlignment.Center;
            this.EndTime.Visible = false;
            // 
            // StartTime
            // 
            this.StartTime.Location = new System.Drawing.Point(248, 32);
            this.StartTime.MaxLength = 4;
            this.StartTime.Name = "StartTime";
            this.StartTime.Size = new System.Drawing.Size(48, 20);
            this.StartTime.TabIndex = 240;
            this.StartTime.Text = "0000";
            this.StartTime.TextAlign = HorizontalAlignment.Center;
            this.StartTime.Visible = false;
            // 
            // Label3
            // 
            this.Label3.Location = new System.Drawing.Point(16, 72);
            this.Label3.Name = "Label3";
            this.Label3.Size = new System.Drawing.Size(232, 16);
            this.Label3.TabIndex = 239;
            this.Label3.Text = "Custom End Date:";
            // 
            // DateTimePicker2
            // 
            this.DateTimePicker2.Location = new System.Drawing.Point(16, 88);
            this.DateTimePicker2.Name = "DateTimePicker2";
            this.DateTimePicker2.Size = new System.Drawing.Size(224, 20);
            this.DateTimePicker2.TabIndex = 238;
            // 
            // Label2
            // 
            this.Label2.Location = new System.Drawing.Point(16, 16);
            this.Label2.Name = "Label2";
            this.Label2.Size = new System.Drawing.Size(232, 16);
            this.Label2.TabIndex = 237;
            this.Label2.Text = "Custom Start Date:";
            // 
            // DateTimePicker1
            // 
            this.DateTimePicker1.Location = new System.Drawing.Point(16, 32);
            this.DateTimePicker1.MinDate = new DateTime(2005, 6, 15, 0, 0, 0, 0);
            this.DateTimePicker1.Name = "DateTimePicker1";
            this.DateTimePicker1.Size = new System.Drawing.Size(224, 20);
            this.DateTimePicker1.TabIndex = 236;
            // 
            // Generator_CustomActivityReportEmail
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.ClientSize = new System.Drawing.Size(436, 271);
            this.ControlBox = false;
            this.Controls.Add(this.Label5);
            this.Controls.Add(this.Label4);
            this.Controls.Add(this.EndTime);
            this.Controls.Add(this.StartTime);
            this.Controls.Add(this.Label3);
            this.Controls.Add(this.DateTimePicker2);
            this.Controls.Add(this.Label2);
            this.Controls.Add(this.DateTimePicker1);
            this.Controls.Add(this._Cancel);
            this.Controls.Add(this._OKButton);
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.Name = "Generator_CustomActivityReportEmail";
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "Customized Email Activity Report";
            ResumeLayout(false);
            PerformLayout();
        }

        /// <summary>
        /// Replaced by each BuildDataset call rather than filled in place.
        /// </summary>
        private DataSet HistoryDataset = new DataSet();

        private void CustomActivityReport_Load(object sender, EventArgs e)
        {
            // The picker starts at the current date and time, so this sets the start seven days
            // back while the end picker stays on today; e.g. opened on the 20th, the default range
            // is the 13th through the 20th.
            this.DateTimePicker1.Value = this.DateTimePicker1.Value.AddDays(-7);
        }

        private void Cancel_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        private void BuildDataset()
        {
            var sda = new ServerDataAccess();
            // ActionID is compared as quoted text against the four codes.
            string sql = "SELECT * FROM History WHERE (ActionID='1044' OR ActionID='1033' OR ActionID='1034' OR ActionID='1045')";

            // The table name "History" passed here is the key the filtering and trimming below use
            // to find the table.
            this.HistoryDataset = sda.RetrieveCustomDataset(sql, "History");
            // Only rows from midnight of the start date up to midnight after the end date
            // are kept, the range the other activity reports filter Timestamp on.
            foreach (DataRow row in this.HistoryDataset.Tables["History"].Select())
                if (!(row["Timestamp"] is DateTime t && t >= this.DateTimePicker1.Value.Date && t < this.DateTimePicker2.Value.Date.AddDays(1.0d)))
                    row.Delete();
            // AcceptChanges drops the rows marked Deleted, so the index loop below sees only kept
            // rows; reading a value from a deleted row would throw.
            this.HistoryDataset.Tables["History"].AcceptChanges();

            // Trim all the string values.
            int index = 0;
            int loopTo = this.HistoryDataset.Tables["History"].Rows.Count - 1;
            for (index = 0; index <= loopTo; index++)
            {
                // A DBNull value turns into an empty string through ToString, so null text columns
                // come out as "".
                this.HistoryDataset.Tables["History"].Rows[index]["Message"] = this.HistoryDataset.Tables["History"].Rows[index]["Message"].ToString().Trim();
                this.HistoryDataset.Tables["History"].Rows[index]["Location"] = this.HistoryDataset.Tables["History"].Rows[index]["Location"].ToString().Trim();
                this.HistoryDataset.Tables["History"].Rows[index]["DoorName"] = this.HistoryDataset.Tables["History"].Rows[index]["DoorName"].ToString().Trim();
                this.HistoryDataset.Tables["History"].Rows[index]["AdminName"] = this.HistoryDataset.Tables["History"].Rows[index]["AdminName"].ToString().Trim();
                this.HistoryDataset.Tables["History"].Rows[index]["UserName"] = this.HistoryDataset.Tables["History"].Rows[index]["UserName"].ToString().Trim();
            }
        }

        private void OKButton_Click(object sender, EventArgs e)
        {
            var activityReport = new ReportForm_Activity();

            // The dataset must be rebuilt before SetDataset, because HistoryDataset is replaced
            // rather than updated.
            this.BuildDataset();

            activityReport.SetDataset(this.HistoryDataset);
            activityReport.SetTitle("Email Activity Report");
            this.Hide();
            // ShowDialog blocks until the report closes; only then does Close end this hidden
            // dialog.
            activityReport.ShowDialog();
            this.Close();
        }
    }
}
