/*
 * Lets the user pick a date range, a sort direction and any number of cardholders, then shows
 * their door activity in ReportForm_UserActivity. On load the cardholder list is filled from the
 * Cardholders table, and row i of CardholdersDataset stays matched to list item i, which
 * BuildDataset relies on to find each checked cardholder's ID. Generate starts disabled; moving
 * the mouse over the list enables it only while some item is checked, and the click handler checks
 * again. BuildDataset runs one History query per checked cardholder and merges each result into
 * HistoryDataset before the report is shown.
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
    public class Generator_CustomActivityReportByCardholder : Form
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
        private Label Label1;
        private CheckedListBox _CardHoldersSelection;
        private CheckBox OrderCheckBox;
        private DateTimePicker DateTimePicker1;

        /// <summary>
        /// Reused rather than replaced: BuildDataset clears it and then merges each query result
        /// into it.
        /// </summary>
        private readonly DataSet HistoryDataset = new DataSet();
        /// <summary>
        /// Replaced in PopulateCardHoldersComboBox; its row order must match the list's item order.
        /// </summary>
        private DataSet CardholdersDataset = new DataSet();

        public Generator_CustomActivityReportByCardholder()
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

        /// <summary>
        /// Detaches MouseMove from the old list before attaching it to the new one, so the handler
        /// is not attached twice.
        /// </summary>
        internal CheckedListBox CardHoldersSelection
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get => _CardHoldersSelection;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_CardHoldersSelection != null)
                    _CardHoldersSelection.MouseMove -= CardHoldersSelection_MouseMove;
                _CardHoldersSelection = value;
                if (_CardHoldersSelection != null)
                    _CardHoldersSelection.MouseMove += CardHoldersSelection_MouseMove;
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
            DateTimePicker1 = new DateTimePicker();
            Label1 = new Label();
            _CardHoldersSelection = new CheckedListBox();
            _CardHoldersSelection.MouseMove += CardHoldersSelection_MouseMove;
            OrderCheckBox = new CheckBox();
            SuspendLayout();
            //
            //_Cancel
            //
            _Cancel.Location = new System.Drawing.Point(264, 391);
            _Cancel.Name = "_Cancel";
            _Cancel.Size = new System.Drawing.Size(80, 24);
            _Cancel.TabIndex = 235;
            _Cancel.Text = "Cancel";
            //
            //_OKButton
            //
            _OKButton.Enabled = false;
            _OKButton.Location = new System.Drawing.Point(350, 391);
            _OKButton.Name = "_OKButton";
            _OKButton.Size = new System.Drawing.Size(80, 24);
            _OKButton.TabIndex = 234;
            _OKButton.Text = "Generate";
            //
            //Label5
            //
            Label5.Location = new System.Drawing.Point(248, 64);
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
            EndTime.Location = new System.Drawing.Point(248, 80);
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
            Label3.Location = new System.Drawing.Point(16, 64);
            Label3.Name = "Label3";
            Label3.Size = new System.Drawing.Size(232, 16);
            Label3.TabIndex = 239;
            Label3.Text = "Custom End Date:";
            //
            //DateTimePicker2
            //
            DateTimePicker2.Location = new System.Drawing.Point(16, 80);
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
            DateTimePicker1.Location = new System.Drawing.Point(16, 32);
            DateTimePicker1.MinDate = new DateTime(2005,6,15,0,0,0,0);
            DateTimePicker1.Name = "DateTimePicker1";
            DateTimePicker1.Size = new System.Drawing.Size(224, 20);
            DateTimePicker1.TabIndex = 236;
            //
            //Label1
            //
            Label1.Location = new System.Drawing.Point(16, 142);
            Label1.Name = "Label1";
            Label1.Size = new System.Drawing.Size(232, 16);
            Label1.TabIndex = 244;
            Label1.Text = "Card Holders:";
            //
            //_CardHoldersSelection
            //
            _CardHoldersSelection.CheckOnClick = true;
            _CardHoldersSelection.FormattingEnabled = true;
            _CardHoldersSelection.Location = new System.Drawing.Point(19, 161);
            _CardHoldersSelection.Name = "_CardHoldersSelection";
            _CardHoldersSelection.Size = new System.Drawing.Size(394, 214);
            _CardHoldersSelection.TabIndex = 245;
            _CardHoldersSelection.ThreeDCheckBoxes = true;
            //
            //OrderCheckBox
            //
            OrderCheckBox.AutoSize = true;
            OrderCheckBox.Checked = true;
            OrderCheckBox.CheckState = CheckState.Checked;
            OrderCheckBox.Location = new System.Drawing.Point(19, 113);
            OrderCheckBox.Name = "OrderCheckBox";
            OrderCheckBox.Size = new System.Drawing.Size(187, 17);
            OrderCheckBox.TabIndex = 247;
            OrderCheckBox.Text = "Order activity by descending date.";
            OrderCheckBox.UseVisualStyleBackColor = true;
            //
            //Generator_CustomActivityReportByCardholder
            //
            AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            ClientSize = new System.Drawing.Size(436, 427);
            ControlBox = false;
            Controls.Add(OrderCheckBox);
            Controls.Add(_CardHoldersSelection);
            Controls.Add(Label1);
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
            Name = "Generator_CustomActivityReportByCardholder";
            StartPosition = FormStartPosition.CenterScreen;
            Text = "Customized Activity Report by Card Holder";
            ResumeLayout(false);
            PerformLayout();
        }

        #region  Event Handlers

        private void CustomActivityReport_Load(object sender, EventArgs e)
        {
            PopulateCardHoldersComboBox();
            DateTimePicker1.Value = DateTimePicker1.Value.AddDays(-7);
        }

        private void Cancel_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void OKButton_Click(object sender, EventArgs e)
        {
            // Covers a click while nothing is checked, which can happen when items were unchecked
            // and the pointer has not moved over the list since; the button is disabled again and
            // no report is built.
            if (CardHoldersSelection.CheckedItems.Count == 0)
            {
                OKButton.Enabled = false;
                return;
            }

            BuildDataset();

            // The report gets the merged dataset; this dialog hides while the modal report runs
            // and closes once it returns.
            var f = new ReportForm_UserActivity();
            f.SetDataset(HistoryDataset);
            Hide();
            f.ShowDialog();

            Close();
        }
        #endregion

        #region  Supporting Methods
        private void BuildDataset()
        {
            var cc = new ServerDataAccess();
            // Clearing first keeps rows from an earlier run out of this one.
            HistoryDataset.Clear();

            int i;
            DataSet Dataset;

            string DateOrder = "DESC";
            if (OrderCheckBox.Checked == false) DateOrder = "ASC";

            int loopTo = CardHoldersSelection.Items.Count - 1;
            for (i = 0; i <= loopTo; i++)
            {
                // Index i addresses both the list item and row i of CardholdersDataset, so the ID
                // comes from the same position as the checked name.
                if (CardHoldersSelection.GetItemCheckState(i) == CheckState.Checked)

                {
                    // The range starts at midnight of the start date. The upper bound is exclusive
                    // and is midnight after the end date, so all of day D matches for an end on D.
                    string Sql = "SELECT HardwareTimestamp,Message,UserName,DoorName FROM History WHERE HardwareTimestamp >= '" + DateTimePicker1.Value.Date.ToString("yyyy-MM-dd HH:mm:ss") + "' AND HardwareTimestamp < '" + DateTimePicker2.Value.Date.AddDays(1.0d).ToString("yyyy-MM-dd HH:mm:ss") + "' AND UserID = '" + CardholdersDataset.Tables["Cardholders"].Rows[i]["ID"].ToString().Trim().Replace("'", "''") + "' ORDER BY HardwareTimestamp " + DateOrder;
                    // The ID in the query has each single quote doubled, so a'b becomes a''b and
                    // stays inside its quoted literal.
                    Dataset = cc.RetrieveCustomDataset(Sql, "History");
                    // ORDER BY sorts each cardholder's query on its own; merging does not re-sort
                    // the combined rows across cardholders.
                    HistoryDataset.Merge(Dataset);
                }
            }

            // The click handler requires a checked item, so at least one result has been merged
            // and the History table exists here; only the three text columns are trimmed.
            int loopTo1 = HistoryDataset.Tables["History"].Rows.Count - 1;
            for (i = 0; i <= loopTo1; i++)
            {
                HistoryDataset.Tables["History"].Rows[i]["Message"] = HistoryDataset.Tables["History"].Rows[i]["Message"].ToString().Trim();
                HistoryDataset.Tables["History"].Rows[i]["UserName"] = HistoryDataset.Tables["History"].Rows[i]["UserName"].ToString().Trim();
                HistoryDataset.Tables["History"].Rows[i]["DoorName"] = HistoryDataset.Tables["History"].Rows[i]["DoorName"].ToString().Trim();
            }
        }

        public void PopulateCardHoldersComboBox()
        {
            var cc = new ServerDataAccess();
            // Sorted by LastName so the list reads alphabetically by surname; the list index then
            // equals the row index used later for the ID.
            CardholdersDataset = cc.RetrieveCustomDataset("SELECT FirstName,LastName,Initial,ID FROM Cardholders ORDER BY LastName;", "Cardholders");
            // With no cardholders the list stays empty, so no item can be checked and Generate
            // stays disabled.
            if (CardholdersDataset.Tables["Cardholders"].Rows.Count == 0) return;

            int i;
            int loopTo = CardholdersDataset.Tables["Cardholders"].Rows.Count - 1;
            for (i = 0; i <= loopTo; i++)
            {
                // Builds "Last, First I" with trailing blanks removed from each part; an empty
                // Initial leaves a trailing space after the first name.
                string tempstring = CardholdersDataset.Tables["Cardholders"].Rows[i]["LastName"].ToString().TrimEnd() + ", " + CardholdersDataset.Tables["Cardholders"].Rows[i]["FirstName"].ToString().TrimEnd() + " " + CardholdersDataset.Tables["Cardholders"].Rows[i]["Initial"].ToString().TrimEnd();
                CardHoldersSelection.Items.Add(tempstring);
            }
        }
        
        private void CardHoldersSelection_MouseMove(object sender, MouseEventArgs e)
        {
            bool Allowed = false;

            // Stops at the first checked item; Allowed stays false only if none is checked, which
            // includes an empty list.
            for (int x = 0, loopTo = CardHoldersSelection.Items.Count - 1; x <= loopTo; x++)
            {
                if (CardHoldersSelection.GetItemCheckState(x) == CheckState.Checked)
                {
                    Allowed = true;
                    break;
                }
            }

            if (Allowed)
                OKButton.Enabled = true;
            else
                OKButton.Enabled = false;
        }
        #endregion
    }
}
