/*
 * Lets the user pick a date range and opens a visit count report for it. On load the start picker
 * moves back a week, and every change to it raises the end picker's MinDate so the end can't come
 * before the start. Generate reads the granted-access history rows and counts them per user within
 * the range. While the report is open modally this dialog is hidden, and it closes once the report
 * returns.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Diagnostics;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic.CompilerServices;

namespace DalvaNix
{
    /// <summary>
    /// Dialog for the visit count report: how many times each user was granted access over a date
    /// range.
    /// </summary>
    public class Generator_VisitsReport : Form
    {
        private readonly IContainer components;

        private Button _Cancel;
        private Button _OKButton;
        private Label Label3;
        private DateTimePicker DateTimePicker2;
        private Label Label2;
        private DataSet VisitsDS;
        private DateTimePicker _DateTimePicker1;

        public Generator_VisitsReport()
        {
            Load += CustomActivityReport_Load;
            InitializeComponent();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
                components.Dispose();
            base.Dispose(disposing);
        }

        /// <summary>
        /// Replacing the button through this property moves the Click handler from the old button
        /// to the new one, so only the current button triggers Cancel_Click.
        /// </summary>
        internal Button Cancel
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get => _Cancel;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Cancel != null)
                    _Cancel.Click -= Cancel_Click;
                _Cancel = value;
                if (_Cancel != null)
                    _Cancel.Click += Cancel_Click;
            }
        }

        internal Button OKButton
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get => _OKButton;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_OKButton != null)
                    _OKButton.Click -= OKButton_Click;
                _OKButton = value;
                if (_OKButton != null)
                    _OKButton.Click += OKButton_Click;
            }
        }

        internal DateTimePicker DateTimePicker1
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get => _DateTimePicker1;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_DateTimePicker1 != null)
                    _DateTimePicker1.ValueChanged -= DateTimePicker1_ValueChanged;
                _DateTimePicker1 = value;
                if (_DateTimePicker1 != null)
                    _DateTimePicker1.ValueChanged += DateTimePicker1_ValueChanged;
            }
        }

        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            _Cancel = new Button();
            _Cancel.Click += Cancel_Click;
            _OKButton = new Button();
            _OKButton.Click += OKButton_Click;
            Label3 = new Label();
            DateTimePicker2 = new DateTimePicker();
            Label2 = new Label();
            _DateTimePicker1 = new DateTimePicker();
            _DateTimePicker1.ValueChanged += DateTimePicker1_ValueChanged;
            SuspendLayout();
            //
            //_Cancel
            //
            _Cancel.Location = new System.Drawing.Point(264, 240);
            _Cancel.Name = "_Cancel";
            _Cancel.Size = new System.Drawing.Size(80, 24);
            _Cancel.TabIndex = 235;
            _Cancel.Text = "Cancel";
            //
            //_OKButton
            //
            _OKButton.Location = new System.Drawing.Point(352, 240);
            _OKButton.Name = "_OKButton";
            _OKButton.Size = new System.Drawing.Size(80, 24);
            _OKButton.TabIndex = 234;
            _OKButton.Text = "Generate";
            //
            //Label3
            //
            Label3.Location = new System.Drawing.Point(16, 72);
            Label3.Name = "Label3";
            Label3.Size = new System.Drawing.Size(232, 16);
            Label3.TabIndex = 239;
            Label3.Text = "Custom End Date:";
            //
            //DateTimePicker2
            //
            DateTimePicker2.Location = new System.Drawing.Point(16, 88);
            DateTimePicker2.Name = "DateTimePicker2";
            DateTimePicker2.Size = new System.Drawing.Size(224, 20);
            DateTimePicker2.TabIndex = 238;
            //
            //Label2
            //
            Label2.Location = new System.Drawing.Point(16, 16);
            Label2.Name = "Label2";
            Label2.Size = new System.Drawing.Size(232, 16);
            Label2.TabIndex = 237;
            Label2.Text = "Custom Start Date:";
            //
            //DateTimePicker1
            //
            _DateTimePicker1.Location = new System.Drawing.Point(16, 32);
            _DateTimePicker1.MinDate = new DateTime(2005,6,15,0,0,0,0);
            _DateTimePicker1.Name = "_DateTimePicker1";
            _DateTimePicker1.Size = new System.Drawing.Size(224, 20);
            _DateTimePicker1.TabIndex = 236;
            //
            //Generator_VisitsReport
            //
            AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            ClientSize = new System.Drawing.Size(436, 271);
            ControlBox = false;
            Controls.Add(Label3);
            Controls.Add(DateTimePicker2);
            Controls.Add(Label2);
            Controls.Add(DateTimePicker1);
            Controls.Add(_Cancel);
            Controls.Add(_OKButton);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            Name = "Generator_VisitsReport";
            StartPosition = FormStartPosition.CenterScreen;
            Text = "Visit Count Report";
            ResumeLayout(false);
            PerformLayout();
        }

        #region  Event Handlers

        private void CustomActivityReport_Load(object sender, EventArgs e)
        {
            // DateTimePicker starts at the current date and time, so the start becomes a week
            // earlier. Setting it fires DateTimePicker1_ValueChanged, which sets the end picker's
            // MinDate. Opened on 10 March, the start is 3 March and the end stays 10 March, so
            // eight whole days are counted.
            DateTimePicker1.Value = DateTimePicker1.Value.AddDays(-7);
        }

        private void Cancel_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void OKButton_Click(object sender, EventArgs e)
        {
            BuildDataset();

            // The dialog stays hidden while the report is shown modally. Close runs only after the
            // report window returns.
            Hide();
            var f = new ReportForm_Visits();
            f.SetTitle("Visit Count Report");
            f.SetDataset(VisitsDS);
            f.ShowDialog();

            Close();
        }
        #endregion

        #region Supporting Methods
        private void BuildDataset()
        {
            var cc = new ServerDataAccess();

            // A visit is a granted card access (ActionID 400, which carries the user). The range
            // runs from the start date to the end of the end date, as in the custom
            // activity report, on the controller's timestamp.
            DataSet HistoryDS = cc.RetrieveCustomDataset("SELECT UserID,UserName,HardwareTimestamp FROM History WHERE ActionID = 400 ORDER BY UserName", "History");
            DateTime StartDate = DateTimePicker1.Value.Date;
            // The end bound is exclusive and one day past the end date. With an end of 10 March,
            // stamps up to 10 March 23:59:59 count, and 11 March 00:00 is left out.
            DateTime EndDate = DateTimePicker2.Value.Date.AddDays(1.0d);

            VisitsDS = new DataSet();
            DataTable Visits = VisitsDS.Tables.Add("Visits");
            Visits.Columns.Add("UserName");
            Visits.Columns.Add("Visits", typeof(int));
            // UserID is added last and is the key, so Rows.Add below takes values in the order
            // UserName, Visits, UserID. The key keeps one row per user.
            Visits.PrimaryKey = new[] { Visits.Columns.Add("UserID") };

            foreach (DataRow Row in HistoryDS.Tables["History"].Rows)
            {
                if (Row["HardwareTimestamp"] == DBNull.Value)
                    continue;
                DateTime Stamp = Conversions.ToDate(Row["HardwareTimestamp"]);
                if (Stamp < StartDate || Stamp >= EndDate)
                    continue;
                // Trimming the ID lets values that differ only in padding count as the same user.
                // A null UserID becomes an empty string, so all such rows share one bucket.
                string UserID = Row["UserID"].ToString().Trim();
                DataRow Visit = Visits.Rows.Find(UserID);
                // Find returns null the first time a user is seen, which creates a row with a
                // count of 1. Rows are added in the order users first appear, and that follows the
                // query's UserName ordering.
                if (Visit == null)
                    Visits.Rows.Add(Row["UserName"].ToString().Trim(), 1, UserID);
                else
                    Visit["Visits"] = (int)Visit["Visits"] + 1;
            }
        }

        private void DateTimePicker1_ValueChanged(object sender, EventArgs e)
        {
            DateTimePicker2.MinDate = DateTimePicker1.Value;
        }
        #endregion
    }
}
