/*
 * Collects a date range and two options, queries the History table through ServerDataAccess, and
 * shows the result in ReportForm_Activity. Load moves the start picker back seven days, and each
 * change of the start picker raises the end picker's MinDate to match. The order checkbox keeps
 * DateOrder at DESC or ASC, which BuildDataset appends to its ORDER BY clause. Generate builds the
 * dataset, trims its text columns, hides this dialog, shows the report modally and closes once the
 * report is dismissed.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Diagnostics;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace DalvaNix
{
    public class Generator_CustomActivityReport : Form
    {
        private readonly IContainer components;

        private Button _Cancel;
        private Button _OKButton;
        private Label Label5;
        private Label Label4;
        private TextBox EndTime;
        private TextBox StartTime;
        private Label Label3;
        private DateTimePicker DateTimePicker2;
        private Label Label2;
        private CheckBox FailuresOnly;
        private CheckBox _OrderCheckBox;

        /// <summary>
        /// Starts as DESC to agree with OrderCheckBox, which is checked by default, and is changed
        /// only by OrderCheckBox_CheckedChanged.
        /// </summary>
        private string DateOrder = "DESC";
        /// <summary>
        /// Filled by BuildDataset and passed to the report form in OKButton_Click; it is null until
        /// Generate is pressed.
        /// </summary>
        private DataSet HistoryDS;
        private DateTimePicker _DateTimePicker1;

        public Generator_CustomActivityReport()
        {
            // Load fires only when the form is first shown, so it runs after InitializeComponent
            // has created the pickers it uses.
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
        /// Each wrapper property detaches its handler from the old control before attaching it to
        /// the new one, so replacing a control does not leave the handler on both or fire it twice.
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

        internal CheckBox OrderCheckBox
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get => _OrderCheckBox;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_OrderCheckBox != null)
                    _OrderCheckBox.CheckedChanged -= OrderCheckBox_CheckedChanged;
                _OrderCheckBox = value;
                if (_OrderCheckBox != null)
                    _OrderCheckBox.CheckedChanged += OrderCheckBox_CheckedChanged;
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
            Label5 = new Label();
            Label4 = new Label();
            EndTime = new TextBox();
            StartTime = new TextBox();
            Label3 = new Label();
            DateTimePicker2 = new DateTimePicker();
            Label2 = new Label();
            _DateTimePicker1 = new DateTimePicker();
            _DateTimePicker1.ValueChanged += DateTimePicker1_ValueChanged;
            FailuresOnly = new CheckBox();
            _OrderCheckBox = new CheckBox();
            _OrderCheckBox.CheckedChanged += OrderCheckBox_CheckedChanged;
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
            //Label5
            //
            Label5.Location = new System.Drawing.Point(248, 72);
            Label5.Name = "Label5";
            Label5.Size = new System.Drawing.Size(64, 16);
            Label5.TabIndex = 243;
            Label5.Text = "End Time:";
            Label5.Visible = false;
            //
            //Label4
            //
            Label4.Location = new System.Drawing.Point(248, 16);
            Label4.Name = "Label4";
            Label4.Size = new System.Drawing.Size(64, 16);
            Label4.TabIndex = 242;
            Label4.Text = "Start Time:";
            Label4.Visible = false;
            //
            //EndTime
            //
            EndTime.Location = new System.Drawing.Point(248, 88);
            EndTime.MaxLength = 4;
            EndTime.Name = "EndTime";
            EndTime.Size = new System.Drawing.Size(48, 20);
            EndTime.TabIndex = 241;
            EndTime.Text = "0000";
            EndTime.TextAlign = HorizontalAlignment.Center;
            EndTime.Visible = false;
            //
            //StartTime
            //
            StartTime.Location = new System.Drawing.Point(248, 32);
            StartTime.MaxLength = 4;
            StartTime.Name = "StartTime";
            StartTime.Size = new System.Drawing.Size(48, 20);
            StartTime.TabIndex = 240;
            StartTime.Text = "0000";
            StartTime.TextAlign = HorizontalAlignment.Center;
            StartTime.Visible = false;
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
            //FailuresOnly
            //
            FailuresOnly.AutoSize = true;
            FailuresOnly.Location = new System.Drawing.Point(19, 130);
            FailuresOnly.Name = "FailuresOnly";
            FailuresOnly.Size = new System.Drawing.Size(297, 17);
            FailuresOnly.TabIndex = 244;
            FailuresOnly.Text = "Include only negative events (failures and alerts) in report.";
            FailuresOnly.UseVisualStyleBackColor = true;
            //
            //OrderCheckBox
            //
            _OrderCheckBox.AutoSize = true;
            _OrderCheckBox.Checked = true;
            _OrderCheckBox.CheckState = CheckState.Checked;
            _OrderCheckBox.Location = new System.Drawing.Point(19, 153);
            _OrderCheckBox.Name = "_OrderCheckBox";
            _OrderCheckBox.Size = new System.Drawing.Size(187, 17);
            _OrderCheckBox.TabIndex = 245;
            _OrderCheckBox.Text = "Order activity by descending date.";
            _OrderCheckBox.UseVisualStyleBackColor = true;
            //
            //Generator_CustomActivityReport
            //
            AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            ClientSize = new System.Drawing.Size(436, 271);
            ControlBox = false;
            Controls.Add(_OrderCheckBox);
            Controls.Add(FailuresOnly);
            Controls.Add(Label5);
            Controls.Add(Label4);
            Controls.Add(EndTime);
            Controls.Add(StartTime);
            Controls.Add(Label3);
            Controls.Add(DateTimePicker2);
            Controls.Add(Label2);
            Controls.Add(DateTimePicker1);
            Controls.Add(_Cancel);
            Controls.Add(_OKButton);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            Name = "Generator_CustomActivityReport";
            StartPosition = FormStartPosition.CenterScreen;
            Text = "Customized Activity Report";
            ResumeLayout(false);
            PerformLayout();
        }

        #region  Event Handlers

        private void CustomActivityReport_Load(object sender, EventArgs e)
        {
            // The picker's Value starts at the current date and time, so the default range covers
            // the last seven days; the assignment also raises ValueChanged, which sets the end
            // picker's MinDate.
            DateTimePicker1.Value = DateTimePicker1.Value.AddDays(-7);
        }

        private void Cancel_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void OKButton_Click(object sender, EventArgs e)
        {
            // The dataset is built before hiding, so if the query throws, this dialog is still on
            // screen.
            BuildDataset();

            // Close runs only after the modal report returns.
            Hide();
            var f = new ReportForm_Activity();
            f.SetTitle("Custom Activity Report");
            f.SetDataset(HistoryDS);
            f.ShowDialog();

            Close();
        }
        #endregion

        #region Supporting Methods
        private void BuildDataset()
        {
            var cc = new ServerDataAccess();

            string Sql;
            // Unlike the cardholder report, this filters on Timestamp. The exclusive end bound is
            // the start of the day after the end picker's date. Ticking FailuresOnly adds only the LogType =
            // 'Fail' condition.
            if (FailuresOnly.Checked == false)
                Sql = "SELECT Timestamp,HardwareTimestamp,Message,UserName,DoorName,Location,AdminName FROM History WHERE Timestamp >= '" + DateTimePicker1.Value.Date.ToString("yyyy-MM-dd HH:mm:ss") + "' AND Timestamp < '" + DateTimePicker2.Value.Date.AddDays(1.0d).ToString("yyyy-MM-dd HH:mm:ss") + "' ORDER BY Timestamp " + DateOrder.Trim();
            else
                Sql = "SELECT Timestamp,HardwareTimestamp,Message,UserName,DoorName,Location,AdminName FROM History WHERE Timestamp >= '" + DateTimePicker1.Value.Date.ToString("yyyy-MM-dd HH:mm:ss") + "' AND Timestamp < '" + DateTimePicker2.Value.Date.AddDays(1.0d).ToString("yyyy-MM-dd HH:mm:ss") + "' AND LogType = 'Fail' ORDER BY Timestamp " + DateOrder.Trim();
            // The result table is named History, and the trim loop below looks it up by that name.
            HistoryDS = cc.RetrieveCustomDataset(Sql, "History");

            int i;
            // Count - 1 is -1 for an empty result, so the loop body is skipped and the report gets
            // an empty table.
            int loopTo = HistoryDS.Tables["History"].Rows.Count - 1;
            for (i = 0; i <= loopTo; i++)
            {
                // Trims the text columns in place in the dataset the report will show; Timestamp
                // and HardwareTimestamp are left as returned.
                HistoryDS.Tables["History"].Rows[i]["Message"] = HistoryDS.Tables["History"].Rows[i]["Message"].ToString().Trim();
                HistoryDS.Tables["History"].Rows[i]["UserName"] = HistoryDS.Tables["History"].Rows[i]["UserName"].ToString().Trim();
                HistoryDS.Tables["History"].Rows[i]["DoorName"] = HistoryDS.Tables["History"].Rows[i]["DoorName"].ToString().Trim();
                HistoryDS.Tables["History"].Rows[i]["Location"] = HistoryDS.Tables["History"].Rows[i]["Location"].ToString().Trim();
                HistoryDS.Tables["History"].Rows[i]["AdminName"] = HistoryDS.Tables["History"].Rows[i]["AdminName"].ToString().Trim();
            }
        }

        private void DateTimePicker1_ValueChanged(object sender, EventArgs e)
        {
            // Stops the end date being set before the start date; MinDate keeps the start value's
            // time of day, so the end picker can still be on the same calendar day.
            DateTimePicker2.MinDate = DateTimePicker1.Value;
        }
        #endregion

        private void OrderCheckBox_CheckedChanged(object sender, EventArgs e)
        {
            // Checked means newest first; BuildDataset reads DateOrder only when Generate is
            // pressed.
            if (OrderCheckBox.Checked == true)
                DateOrder = "DESC";
            else
                DateOrder = "ASC";
        }

    }
}
