/*
 * Same flow as the admin report dialog, but the checked list holds doors: Load fills it from the
 * Doors table and stores that result in CardholdersDataset, so list item i and row i of Doors are
 * the same door. Generate becomes enabled through mouse movement over the list once a door is
 * checked. BuildDataset queries History by DoorID and HardwareTimestamp for each checked door,
 * merges the results into HistoryDataset and hands them to the door activity report, and this
 * dialog closes when that report returns.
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
    public class Generator_CustomActivityReportByDoor : Form
    {
        /// <summary>
        /// Load only fires when the form is first shown, so the controls it uses already exist by
        /// then.
        /// </summary>
        public Generator_CustomActivityReportByDoor()
        {
            Load += new EventHandler(CustomActivityReport_Load);
            InitializeComponent();
        }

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
        /// Moves the Click handler from the old button to the new one on reassignment;
        /// InitializeComponent sets the backing field directly.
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
        /// Same rewiring for Generate's Click handler.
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

        private Button _Cancel;
        private Button _OKButton;
        private Label Label1;
        private CheckBox OrderCheckBox;
        private Label Label5;
        private Label Label4;
        private TextBox EndTime;
        private TextBox StartTime;
        private Label Label3;
        private DateTimePicker DateTimePicker2;
        private Label Label2;
        private DateTimePicker DateTimePicker1;
        private CheckedListBox _CardHoldersSelection;

        /// <summary>
        /// Moves the MouseMove handler to a replacement list so the Generate button keeps following
        /// the checks.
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
                    _CardHoldersSelection.MouseMove -= new MouseEventHandler(CardHoldersSelection_MouseMove);
                }

                _CardHoldersSelection = value;
                if (_CardHoldersSelection != null)
                {
                    _CardHoldersSelection.MouseMove += new MouseEventHandler(CardHoldersSelection_MouseMove);
                }
            }
        }

        // REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
        // Elle peut être modifiée en utilisant le Concepteur Windows Form.  
        // Ne la modifiez pas en utilisant l'éditeur de code.
        [DebuggerStepThrough]
        private void InitializeComponent()
        {
            _Cancel = new Button();
            _Cancel.Click += new EventHandler(Cancel_Click);
            _OKButton = new Button();
            _OKButton.Click += new EventHandler(OKButton_Click);
            Label1 = new Label();
            _CardHoldersSelection = new CheckedListBox();
            _CardHoldersSelection.MouseMove += new MouseEventHandler(CardHoldersSelection_MouseMove);
            OrderCheckBox = new CheckBox();
            Label5 = new Label();
            Label4 = new Label();
            EndTime = new TextBox();
            StartTime = new TextBox();
            Label3 = new Label();
            DateTimePicker2 = new DateTimePicker();
            Label2 = new Label();
            DateTimePicker1 = new DateTimePicker();
            SuspendLayout();
            // 
            // Cancel
            // 
            _Cancel.Location = new Point(264, 391);
            _Cancel.Name = "_Cancel";
            _Cancel.Size = new Size(80, 24);
            _Cancel.TabIndex = 235;
            _Cancel.Text = "Cancel";
            // 
            // OKButton
            // 
            _OKButton.Enabled = false;
            _OKButton.Location = new Point(350, 391);
            _OKButton.Name = "_OKButton";
            _OKButton.Size = new Size(80, 24);
            _OKButton.TabIndex = 234;
            _OKButton.Text = "Generate";
            // 
            // Label1
            // 
            Label1.Location = new Point(16, 142);
            Label1.Name = "Label1";
            Label1.Size = new Size(232, 16);
            Label1.TabIndex = 244;
            Label1.Text = "Doors:";
            // 
            // CardHoldersSelection
            // 
            _CardHoldersSelection.CheckOnClick = true;
            _CardHoldersSelection.FormattingEnabled = true;
            _CardHoldersSelection.Location = new Point(19, 161);
            _CardHoldersSelection.Name = "_CardHoldersSelection";
            _CardHoldersSelection.Size = new Size(394, 214);
            _CardHoldersSelection.TabIndex = 245;
            _CardHoldersSelection.ThreeDCheckBoxes = true;
            // 
            // OrderCheckBox
            // 
            OrderCheckBox.AutoSize = true;
            OrderCheckBox.Checked = true;
            OrderCheckBox.CheckState = CheckState.Checked;
            OrderCheckBox.Location = new Point(22, 111);
            OrderCheckBox.Name = "OrderCheckBox";
            OrderCheckBox.Size = new Size(187, 17);
            OrderCheckBox.TabIndex = 256;
            OrderCheckBox.Text = "Order activity by descending date.";
            OrderCheckBox.UseVisualStyleBackColor = true;
            // 
            // Label5
            // 
            Label5.Location = new Point(251, 62);
            Label5.Name = "Label5";
            Label5.Size = new Size(64, 16);
            Label5.TabIndex = 255;
            Label5.Text = "End Time:";
            Label5.Visible = false;
            // 
            // Label4
            // 
            Label4.Location = new Point(251, 14);
            Label4.Name = "Label4";
            Label4.Size = new Size(64, 16);
            Label4.TabIndex = 254;
            Label4.Text = "Start Time:";
            Label4.Visible = false;
            // 
            // EndTime
            // 
            EndTime.Location = new Point(251, 78);
            EndTime.MaxLength = 4;
            EndTime.Name = "EndTime";
            EndTime.Size = new Size(48, 20);
            EndTime.TabIndex = 253;
            EndTime.Text = "0000";
            EndTime.TextAlign = HorizontalAlignment.Center;
            EndTime.Visible = false;
            // 
            // StartTime
            // 
            StartTime.Location = new Point(251, 30);
            StartTime.MaxLength = 4;
            StartTime.Name = "StartTime";
            StartTime.Size = new Size(48, 20);
            StartTime.TabIndex = 252;
            StartTime.Text = "0000";
            StartTime.TextAlign = HorizontalAlignment.Center;
            StartTime.Visible = false;
            // 
            // Label3
            // 
            Label3.Location = new Point(19, 62);
            Label3.Name = "Label3";
            Label3.Size = new Size(232, 16);
            Label3.TabIndex = 251;
            Label3.Text = "Custom End Date:";
            // 
            // DateTimePicker2
            // 
            DateTimePicker2.Location = new Point(19, 78);
            DateTimePicker2.Name = "DateTimePicker2";
            DateTimePicker2.Size = new Size(224, 20);
            DateTimePicker2.TabIndex = 250;
            // 
            // Label2
            // 
            Label2.Location = new Point(19, 14);
            Label2.Name = "Label2";
            Label2.Size = new Size(232, 16);
            Label2.TabIndex = 249;
            Label2.Text = "Custom Start Date:";
            // 
            // DateTimePicker1
            // 
            DateTimePicker1.Location = new Point(19, 30);
            DateTimePicker1.MinDate = new DateTime(2005, 6, 15, 0, 0, 0, 0);
            DateTimePicker1.Name = "DateTimePicker1";
            DateTimePicker1.Size = new Size(224, 20);
            DateTimePicker1.TabIndex = 248;
            // 
            // Generator_CustomActivityReportByDoor
            // 
            AutoScaleBaseSize = new Size(5, 13);
            ClientSize = new Size(436, 427);
            ControlBox = false;
            Controls.Add(OrderCheckBox);
            Controls.Add(Label5);
            Controls.Add(Label4);
            Controls.Add(EndTime);
            Controls.Add(StartTime);
            Controls.Add(Label3);
            Controls.Add(DateTimePicker2);
            Controls.Add(Label2);
            Controls.Add(DateTimePicker1);
            Controls.Add(_CardHoldersSelection);
            Controls.Add(Label1);
            Controls.Add(_Cancel);
            Controls.Add(_OKButton);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            Name = "Generator_CustomActivityReportByDoor";
            StartPosition = FormStartPosition.CenterScreen;
            Text = "Customized Activity Report by Door";
            ResumeLayout(false);
            PerformLayout();
        }

        /// <summary>
        /// The list is filled here, before any door can be checked, which sets up the index mapping
        /// BuildDataset depends on.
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
        /// Reused across runs; BuildDataset clears its rows before querying.
        /// </summary>
        private readonly DataSet HistoryDataset = new DataSet();
        /// <summary>
        /// Holds the Doors table after Load; BuildDataset reads DoorID from it by list index.
        /// </summary>
        private DataSet CardholdersDataset = new DataSet();

        /// <summary>
        /// Rechecks the selection, since the button state only changes on mouse movement over the
        /// list.
        /// </summary>
        private void OKButton_Click(object sender, EventArgs e)
        {
            if (CardHoldersSelection.CheckedItems.Count == 0)
            {
                OKButton.Enabled = false;
                return;
            }

            BuildDataset();
            ReportForm_DoorActivity frm = new ReportForm_DoorActivity();
            frm.SetDataset(HistoryDataset);
            // Hidden during the modal report and closed afterwards, so one dialog yields one
            // report.
            Hide();
            frm.ShowDialog();
            Close();
        }

        /// <summary>
        /// Needs at least one checked door; otherwise on a first run no History table exists and
        /// the trim loop would find Tables["History"] null.
        /// </summary>
        private void BuildDataset()
        {
            ServerDataAccess GetCardHolders = new ServerDataAccess();
            HistoryDataset.Clear();
            // Checked box means newest first; unchecked means oldest first.
            string OrderBy = "DESC";
            if (!OrderCheckBox.Checked)
            {
                OrderBy = "ASC";
            }

            int i;
            // The Doors query has no ORDER BY, so index i matches row i only because items were
            // added in the order the rows came back.
            for (i = 0; i <= CardHoldersSelection.Items.Count - 1; i++)
            {
                if (CardHoldersSelection.GetItemCheckState(i) == CheckState.Checked)
                {
                    // The range starts at midnight of the start picker's date. The end bound is exclusive
                    // and at midnight after the end picker's date, so the chosen end day is included.
                    string QueryString = "SELECT Timestamp,HardwareTimestamp,Message,UserName,DoorName,Location,AdminName FROM History WHERE HardwareTimestamp >= '" + DateTimePicker1.Value.Date.ToString("yyyy-MM-dd HH:mm:ss") + "' AND HardwareTimestamp < '" + DateTimePicker2.Value.Date.AddDays(1.0).ToString("yyyy-MM-dd HH:mm:ss") + "' AND DoorID = '" + CardholdersDataset.Tables["Doors"].Rows[i]["DoorID"].ToString().Trim().Replace("'", "''") + "' ORDER BY HardwareTimestamp " + OrderBy;
                    // DoorID is trimmed and its single quotes doubled before being quoted; the
                    // date strings always carry time 00:00:00 because .Date drops the time.
                    var TempDataset = GetCardHolders.RetrieveCustomDataset(QueryString, "History");
                    // Merge appends each door's sorted result without re-sorting, so rows end up
                    // grouped by door.
                    HistoryDataset.Merge(TempDataset);
                }
            }

            int j;
            // Trims the text columns of every merged row; DBNull values become empty strings here.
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
        /// Adds each door's name with trailing spaces removed; an empty name still adds an item,
        /// keeping list indexes aligned with rows.
        /// </summary>
        public void PopulateCardHoldersComboBox()
        {
            ServerDataAccess GetCardHolders = new ServerDataAccess();
            CardholdersDataset = GetCardHolders.RetrieveCustomDataset("SELECT DoorName,DoorID FROM Doors;", "Doors");
            int i;
            var loopTo = CardholdersDataset.Tables["Doors"].Rows.Count - 1;
            for (i = 0; i <= loopTo; i++)
            {
                string NameToAdd;
                NameToAdd = CardholdersDataset.Tables["Doors"].Rows[i]["DoorName"].ToString().TrimEnd();
                CardHoldersSelection.Items.Add(NameToAdd);
            }
        }

        /// <summary>
        /// Enables Generate when any door is checked and disables it otherwise, stopping at the
        /// first checked item found.
        /// </summary>
        private void CardHoldersSelection_MouseMove(object sender, MouseEventArgs e)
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
    }
}
