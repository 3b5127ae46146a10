/*
 * Lets the user pick a date range, a sort direction and one or more administrator cardholders,
 * then builds a History dataset for them and shows it in the admin activity report. On Load,
 * PopulateCardHoldersComboBox fills the checked list from the Cardholders query and keeps that
 * result in CardholdersDataset, so list item i and table row i name the same person. Moving the
 * mouse over the list enables Generate while any item is checked. Generate runs BuildDataset,
 * which queries History once per checked item and merges the results into HistoryDataset, then
 * passes it to the report form and closes this dialog when the report returns.
 */
#pragma warning disable BC2007

using System;
using System.ComponentModel;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace DalvaNix
{
    public class Generator_CustomActivityReportByAdmin : Form
    {
        private CheckBox OrderCheckBox;
        private CheckedListBox _CardHoldersSelection;
        private Label Label1;
        private Label Label5;
        private Label Label4;
        private TextBox EndTime;
        private TextBox StartTime;
        private Label Label3;
        private DateTimePicker DateTimePicker2;
        private Label Label2;
        private DateTimePicker DateTimePicker1;
        private Button _Cancel;
        private Button _OKButton;

        // Remplace la méthode de formulaire pour nettoyer la liste des composants.
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        // Requis par le concepteur Windows Form
        private readonly IContainer components;

        /// <summary>
        /// Reassigning the list moves the MouseMove handler from the old control to the new one, so
        /// the Generate button keeps tracking checks; InitializeComponent wires the handler on the
        /// backing field directly and does not go through this setter.
        /// </summary>
        internal CheckedListBox CardHoldersSelection
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _CardHoldersSelection;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_CardHoldersSelection != null)
                {
                    _CardHoldersSelection.MouseMove -= new MouseEventHandler(CardHoldersSelection_MouseMove1);
                }

                _CardHoldersSelection = value;
                if (_CardHoldersSelection != null)
                {
                    _CardHoldersSelection.MouseMove += new MouseEventHandler(CardHoldersSelection_MouseMove1);
                }
            }
        }

        /// <summary>
        /// Same handler rewiring as CardHoldersSelection, applied to the Cancel button's Click.
        /// </summary>
        internal Button Cancel
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Cancel;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Cancel != null)
                {
                    _Cancel.Click -= new EventHandler(Cancel_Click);
                }

                _Cancel = value;
                if (_Cancel != null)
                {
                    _Cancel.Click += new EventHandler(Cancel_Click);
                }
            }
        }

        /// <summary>
        /// Same rewiring for Generate's Click, so a replaced button still triggers report
        /// generation.
        /// </summary>
        internal Button OKButton
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _OKButton;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_OKButton != null)
                {
                    _OKButton.Click -= new EventHandler(OKButton_Click);
                }

                _OKButton = value;
                if (_OKButton != null)
                {
                    _OKButton.Click += new EventHandler(OKButton_Click);
                }
            }
        }

        // REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
        // Elle peut être modifiée en utilisant le Concepteur Windows Form.  
        // Ne la modifiez pas en utilisant l'éditeur de code.
        [DebuggerStepThrough]
        private void InitializeComponent()
        {
            OrderCheckBox = new CheckBox();
            _CardHoldersSelection = new CheckedListBox();
            _CardHoldersSelection.MouseMove += new MouseEventHandler(CardHoldersSelection_MouseMove1);
            Label1 = new Label();
            Label5 = new Label();
            Label4 = new Label();
            EndTime = new TextBox();
            StartTime = new TextBox();
            Label3 = new Label();
            DateTimePicker2 = new DateTimePicker();
            Label2 = new Label();
            DateTimePicker1 = new DateTimePicker();
            _Cancel = new Button();
            _Cancel.Click += new EventHandler(Cancel_Click);
            _OKButton = new Button();
            _OKButton.Click += new EventHandler(OKButton_Click);
            SuspendLayout();
            // 
            // OrderCheckBox
            // 
            OrderCheckBox.AutoSize = true;
            OrderCheckBox.Checked = true;
            OrderCheckBox.CheckState = CheckState.Checked;
            OrderCheckBox.Location = new Point(14, 111);
            OrderCheckBox.Name = "OrderCheckBox";
            OrderCheckBox.Size = new Size(187, 17);
            OrderCheckBox.TabIndex = 260;
            OrderCheckBox.Text = "Order activity by descending date.";
            OrderCheckBox.UseVisualStyleBackColor = true;
            // 
            // CardHoldersSelection
            // 
            _CardHoldersSelection.CheckOnClick = true;
            _CardHoldersSelection.FormattingEnabled = true;
            _CardHoldersSelection.Location = new Point(14, 159);
            _CardHoldersSelection.Name = "_CardHoldersSelection";
            _CardHoldersSelection.Size = new Size(394, 214);
            _CardHoldersSelection.TabIndex = 259;
            _CardHoldersSelection.ThreeDCheckBoxes = true;
            // 
            // Label1
            // 
            Label1.Location = new Point(11, 140);
            Label1.Name = "Label1";
            Label1.Size = new Size(232, 16);
            Label1.TabIndex = 258;
            Label1.Text = "Card Holders:";
            // 
            // Label5
            // 
            Label5.Location = new Point(243, 62);
            Label5.Name = "Label5";
            Label5.Size = new Size(64, 16);
            Label5.TabIndex = 257;
            Label5.Text = "End Time:";
            Label5.Visible = false;
            // 
            // Label4
            // 
            Label4.Location = new Point(243, 14);
            Label4.Name = "Label4";
            Label4.Size = new Size(64, 16);
            Label4.TabIndex = 256;
            Label4.Text = "Start Time:";
            Label4.Visible = false;
            // 
            // EndTime
            // 
            EndTime.Location = new Point(243, 78);
            EndTime.MaxLength = 4;
            EndTime.Name = "EndTime";
            EndTime.Size = new Size(48, 20);
            EndTime.TabIndex = 255;
            EndTime.Text = "0000";
            EndTime.TextAlign = HorizontalAlignment.Center;
            EndTime.Visible = false;
            // 
            // StartTime
            // 
            StartTime.Location = new Point(243, 30);
            StartTime.MaxLength = 4;
            StartTime.Name = "StartTime";
            StartTime.Size = new Size(48, 20);
            StartTime.TabIndex = 254;
            StartTime.Text = "0000";
            StartTime.TextAlign = HorizontalAlignment.Center;
            StartTime.Visible = false;
            // 
            // Label3
            // 
            Label3.Location = new Point(11, 62);
            Label3.Name = "Label3";
            Label3.Size = new Size(232, 16);
            Label3.TabIndex = 253;
            Label3.Text = "Custom End Date:";
            // 
            // DateTimePicker2
            // 
            DateTimePicker2.Location = new Point(11, 78);
            DateTimePicker2.Name = "DateTimePicker2";
            DateTimePicker2.Size = new Size(224, 20);
            DateTimePicker2.TabIndex = 252;
            // 
            // Label2
            // 
            Label2.Location = new Point(11, 14);
            Label2.Name = "Label2";
            Label2.Size = new Size(232, 16);
            Label2.TabIndex = 251;
            Label2.Text = "Custom Start Date:";
            // 
            // DateTimePicker1
            // 
            DateTimePicker1.Location = new Point(11, 30);
            DateTimePicker1.MinDate = new DateTime(2005, 6, 15, 0, 0, 0, 0);
            DateTimePicker1.Name = "DateTimePicker1";
            DateTimePicker1.Size = new Size(224, 20);
            DateTimePicker1.TabIndex = 250;
            // 
            // _Cancel
            // 
            _Cancel.Location = new Point(259, 389);
            _Cancel.Name = "_Cancel";
            _Cancel.Size = new Size(80, 24);
            _Cancel.TabIndex = 249;
            _Cancel.Text = "Cancel";
            // 
            // OKButton
            // 
            _OKButton.Enabled = false;
            _OKButton.Location = new Point(345, 389);
            _OKButton.Name = "_OKButton";
            _OKButton.Size = new Size(80, 24);
            _OKButton.TabIndex = 248;
            _OKButton.Text = "Generate";
            // 
            // Generator_CustomActivityReportByAdmin
            // 
            AutoScaleBaseSize = new Size(5, 13);
            ClientSize = new Size(436, 427);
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
            Name = "Generator_CustomActivityReportByAdmin";
            StartPosition = FormStartPosition.CenterScreen;
            Text = "Customized Activity Report by Administrator";
            ResumeLayout(false);
            PerformLayout();
        }

        /// <summary>
        /// Load is subscribed here but only fires when the form is first shown, after
        /// InitializeComponent has created the list and pickers the handler touches.
        /// </summary>
        public Generator_CustomActivityReportByAdmin()
        {
            Load += new EventHandler(CustomActivityReport_Load);
            InitializeComponent();
        }

        /// <summary>
        /// The list is filled before the user can check anything, which gives BuildDataset its
        /// index-to-row mapping.
        /// </summary>
        private void CustomActivityReport_Load(object sender, EventArgs e)
        {
            PopulateCardHoldersComboBox();
            // The range begins seven days back, from midnight.
            DateTimePicker1.Value = DateTimePicker1.Value.AddDays(-7.0);
        }

        private void Cancel_Click(object sender, EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// Reused for every run, so BuildDataset clears its rows rather than replacing the object.
        /// </summary>
        private readonly DataSet HistoryDataset = new DataSet();
        /// <summary>
        /// Replaced by PopulateCardHoldersComboBox with the Cardholders result; BuildDataset reads
        /// its ID column by list index.
        /// </summary>
        private DataSet CardholdersDataset = new DataSet();

        /// <summary>
        /// Needs at least one checked item: with none, the first run creates no History table and
        /// the trim loop would find Tables["History"] null, which is why OKButton_Click checks the
        /// count first.
        /// </summary>
        private void BuildDataset()
        {
            ServerDataAccess GetCardHolders = new ServerDataAccess();
            HistoryDataset.Clear();
            // A checked box gives newest first; unchecked gives oldest first.
            string OrderBy = "DESC";
            if (!OrderCheckBox.Checked)
            {
                OrderBy = "ASC";
            }

            int i;
            // Index i addresses both the list item and row i of the Cardholders table, which holds
            // because the items were added in row order.
            for (i = 0; i <= CardHoldersSelection.Items.Count - 1; i++)
            {
                if (CardHoldersSelection.GetItemCheckState(i) == CheckState.Checked)
                {
                    // This filters on Timestamp, not HardwareTimestamp, and matches AdminID
                    // against the cardholder ID. The range runs from midnight of the start date to
                    // midnight after the end date, that bound exclusive.
                    string QueryString = "SELECT Timestamp,HardwareTimestamp,Message,UserName,DoorName,Location,AdminName FROM History WHERE Timestamp >= '" + DateTimePicker1.Value.Date.ToString("yyyy-MM-dd HH:mm:ss") + "' AND Timestamp < '" + DateTimePicker2.Value.Date.AddDays(1.0).ToString("yyyy-MM-dd HH:mm:ss") + "' AND AdminID = '" + CardholdersDataset.Tables["Cardholders"].Rows[i]["ID"].ToString().Trim().Replace("'", "''") + "' ORDER BY Timestamp " + OrderBy;
                    // The ID is trimmed and each single quote doubled before it goes between
                    // quotes; both dates print with time 00:00:00 because .Date drops the time of
                    // day.
                    var TempDataset = GetCardHolders.RetrieveCustomDataset(QueryString, "History");
                    // Each query is sorted on its own and Merge does not re-sort, so with several
                    // admins checked the rows are grouped by admin rather than in one overall date
                    // order.
                    HistoryDataset.Merge(TempDataset);
                }
            }

            int j;
            // Trims the text columns of every merged row; a DBNull cell turns into an empty string
            // here because its ToString is empty.
            var loopTo1 = HistoryDataset.Tables["History"].Rows.Count - 1;
            for (j = 0; j <= loopTo1; j++)
            {
                HistoryDataset.Tables["History"].Rows[j]["Message"] = HistoryDataset.Tables["History"].Rows[j]["Message"].ToString().Trim();
                HistoryDataset.Tables["History"].Rows[j]["UserName"] = HistoryDataset.Tables["History"].Rows[j]["UserName"].ToString().Trim();
                HistoryDataset.Tables["History"].Rows[j]["DoorName"] = HistoryDataset.Tables["History"].Rows[j]["DoorName"].ToString().Trim();
                HistoryDataset.Tables["History"].Rows[j]["AdminName"] = HistoryDataset.Tables["History"].Rows[j]["AdminName"].ToString().Trim();
                HistoryDataset.Tables["History"].Rows[j]["Location"] = HistoryDataset.Tables["History"].Rows[j]["Location"].ToString().Trim();
            }
        }

        /// <summary>
        /// Builds "LastName, FirstName Initial" for each cardholder with AdminBoolean = 1, ordered
        /// by last name; e.g. LastName "A  ", FirstName "B ", Initial "C" gives "A, B C". Items are
        /// appended without clearing the list first.
        /// </summary>
        public void PopulateCardHoldersComboBox()
        {
            ServerDataAccess GetCardHolders = new ServerDataAccess();
            CardholdersDataset.Clear();
            CardholdersDataset = GetCardHolders.RetrieveCustomDataset("SELECT FirstName,LastName,Initial,AdminLogin,ID FROM Cardholders WHERE AdminBoolean = 1 ORDER BY Lastname;", "Cardholders");
            int i;
            var loopTo = CardholdersDataset.Tables["Cardholders"].Rows.Count - 1;
            for (i = 0; i <= loopTo; i++)
            {
                string NameToAdd;
                NameToAdd = CardholdersDataset.Tables["Cardholders"].Rows[i]["LastName"].ToString().TrimEnd() + ", " + CardholdersDataset.Tables["Cardholders"].Rows[i]["FirstName"].ToString().TrimEnd() + " " + CardholdersDataset.Tables["Cardholders"].Rows[i]["Initial"].ToString().TrimEnd();
                CardHoldersSelection.Items.Add(NameToAdd);
            }
        }

        /// <summary>
        /// Enables Generate when any item is checked, stopping at the first one found. It runs only
        /// on mouse movement over the list, so a check changed from the keyboard reaches the button
        /// after the mouse next moves there.
        /// </summary>
        private void CardHoldersSelection_MouseMove1(object sender, MouseEventArgs e)
        {
            bool TempSelectionExists = false;
            for (int x = 0, loopTo = CardHoldersSelection.Items.Count - 1; x <= loopTo; x++)
            {
                if (CardHoldersSelection.GetItemCheckState(x) == CheckState.Checked)
                {
                    TempSelectionExists = true;
                    break;
                }
            }

            if (TempSelectionExists)
            {
                OKButton.Enabled = true;
            }
            else
            {
                OKButton.Enabled = false;
            }
        }

        /// <summary>
        /// The selection is checked again here because the button state is refreshed only by mouse
        /// movement.
        /// </summary>
        private void OKButton_Click(object sender, EventArgs e)
        {
            if (CardHoldersSelection.CheckedItems.Count == 0)
            {
                OKButton.Enabled = false;
                return;
            }

            BuildDataset();
            ReportForm_AdminActivity frm = new ReportForm_AdminActivity();
            frm.SetDataset(HistoryDataset);
            // The dialog hides while the modal report is open and closes once it returns, so each
            // dialog generates at most one report.
            Hide();
            frm.ShowDialog();
            Close();
        }
    }
}
