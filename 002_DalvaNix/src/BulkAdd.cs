/*
 * A dialog that collects the settings for adding a range of card IDs in one step: the start and
 * end IDs, optional zero padding to a fixed digit count, an access level, a status and an optional
 * expiration date. On load it fills the access-level list from the AccessLevels table and fills a
 * fixed status list. Key filters keep the numeric boxes to digits and backspace, and Add is
 * enabled only while both ID boxes hold text. Add runs CheckDataEntry, which reports through the
 * shared Err and ErrorMessage fields. Only when that passes are the public result fields filled
 * and the form closed. The caller reads ButtonClicked and those fields after the form closes.
 */
using System;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace DalvaNix
{
    public class BulkAdd : System.Windows.Forms.Form
    {
        /// <summary>
        /// Set to "Add" by every press of Add, including one that fails validation and leaves the
        /// form open, and set to "Cancel" by Cancel.
        /// </summary>
        public string ButtonClicked;
        /// <summary>
        /// Err and ErrorMessage pass the result of CheckDataEntry to OKButton_Click. ErrorMessage
        /// only has meaning while Err is true, and it is not cleared between runs.
        /// </summary>
        bool Err;
        string ErrorMessage;
        System.Windows.Forms.DateTimePicker ExpirationDatePicker;
        System.Windows.Forms.CheckBox _CardExpires;

        /// <summary>
        /// The public fields from here down are outputs. They are written only by a successful Add,
        /// so after Cancel they keep whatever values they held before.
        /// </summary>
        public int StartCardID;
        public int EndCardID;
        public int PadLength; // the length of the digits of the card ids

        public bool PadIDs;   // true if ids are to be padded so all ids are of the same length
        /// <summary>
        /// Holds "NA" when "No Access" is chosen, otherwise the ID column of the chosen
        /// AccessLevels row (see ReturnSelectedLevelID).
        /// </summary>
        public string AccLevelID;
        /// <summary>
        /// Comes from the combo's text rather than its selected item, so it carries whatever the
        /// text portion holds.
        /// </summary>
        public string CardStat;
        public bool CardsExpire;
        /// <summary>
        /// Copied from the picker even when CardsExpire is false, so readers must check CardsExpire
        /// first.
        /// </summary>
        public System.DateTime ExpirationDate;

        private readonly System.ComponentModel.IContainer components;
        private System.Windows.Forms.Button _OKButton;
        private System.Windows.Forms.Label Label1;
        private System.Windows.Forms.Label Label2;
        private System.Windows.Forms.Label Label3;
        private System.Windows.Forms.TextBox _StartingCardID;
        private System.Windows.Forms.TextBox _EndingCardID;
        private System.Windows.Forms.ComboBox AccessLevelsCombo;
        private System.Windows.Forms.Label Label4;
        private System.Windows.Forms.ComboBox StatusCombo;
        private System.Windows.Forms.Button _Cancel;
        private System.Windows.Forms.CheckBox _UniformIDLength;
        private System.Windows.Forms.TextBox _DigitLength;
        private System.Windows.Forms.Label DigitLengthLabel;
        private System.Windows.Forms.GroupBox GroupBox1;

        /// <summary>
        /// Its rows are in the same order as the access-level combo items after the leading "No
        /// Access" entry. ReturnSelectedLevelID depends on that one-item offset.
        /// </summary>
        System.Data.DataSet AccessLevelDataset = new System.Data.DataSet();

        /// <summary>
        /// The Load handler is attached here, so the lists are filled when the form is shown, not
        /// when it is constructed.
        /// </summary>
        public BulkAdd() : base()
        {
            this.Load += new System.EventHandler(this.BulkAdd_Load);
            InitializeComponent();
        }

        /// <summary>
        /// Each wrapper property's setter detaches the handler from the old control and attaches it
        /// to the new one, so replacing a control never leaves two handlers on one event.
        /// InitializeComponent sets the backing fields directly and wires the handlers itself.
        /// </summary>
        internal System.Windows.Forms.CheckBox CardExpires
        {
            [System.Diagnostics.DebuggerNonUserCode]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _CardExpires;
            }

            [System.Diagnostics.DebuggerNonUserCode]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_CardExpires != null)
                {
                    _CardExpires.CheckedChanged -= CardExpires_CheckedChanged;
                }

                _CardExpires = value;
                if (_CardExpires != null)
                {
                    _CardExpires.CheckedChanged += CardExpires_CheckedChanged;
                }
            }
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }

            base.Dispose(disposing);
        }

        internal System.Windows.Forms.Button OKButton
        {
            [System.Diagnostics.DebuggerNonUserCode]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _OKButton;
            }

            [System.Diagnostics.DebuggerNonUserCode]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_OKButton != null)
                {
                    _OKButton.Click -= OKButton_Click;
                }

                _OKButton = value;
                if (_OKButton != null)
                {
                    _OKButton.Click += OKButton_Click;
                }
            }
        }

        internal System.Windows.Forms.TextBox StartingCardID
        {
            [System.Diagnostics.DebuggerNonUserCode]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _StartingCardID;
            }

            [System.Diagnostics.DebuggerNonUserCode]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_StartingCardID != null)
                {
                    _StartingCardID.KeyPress -= StartingCardID_KeyPress;
                    _StartingCardID.TextChanged -= StartingCardID_TextChanged;
                }

                _StartingCardID = value;
                if (_StartingCardID != null)
                {
                    _StartingCardID.KeyPress += StartingCardID_KeyPress;
                    _StartingCardID.TextChanged += StartingCardID_TextChanged;
                }
            }
        }

        internal System.Windows.Forms.TextBox EndingCardID
        {
            [System.Diagnostics.DebuggerNonUserCode]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _EndingCardID;
            }

            [System.Diagnostics.DebuggerNonUserCode]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_EndingCardID != null)
                {
                    _EndingCardID.KeyPress -= EndingCardID_KeyPress;
                    _EndingCardID.TextChanged -= EndingCardID_TextChanged;
                }

                _EndingCardID = value;
                if (_EndingCardID != null)
                {
                    _EndingCardID.KeyPress += EndingCardID_KeyPress;
                    _EndingCardID.TextChanged += EndingCardID_TextChanged;
                }
            }
        }

        internal System.Windows.Forms.Button Cancel
        {
            [System.Diagnostics.DebuggerNonUserCode]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _Cancel;
            }

            [System.Diagnostics.DebuggerNonUserCode]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_Cancel != null)
                {
                    _Cancel.Click -= CancelButton_Click;
                }

                _Cancel = value;
                if (_Cancel != null)
                {
                    _Cancel.Click += CancelButton_Click;
                }
            }
        }

        internal System.Windows.Forms.CheckBox UniformIDLength
        {
            [System.Diagnostics.DebuggerNonUserCode]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _UniformIDLength;
            }

            [System.Diagnostics.DebuggerNonUserCode]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_UniformIDLength != null)
                {
                    _UniformIDLength.CheckedChanged -= UniformIDLength_CheckedChanged;
                }

                _UniformIDLength = value;
                if (_UniformIDLength != null)
                {
                    _UniformIDLength.CheckedChanged += UniformIDLength_CheckedChanged;
                }
            }
        }

        internal System.Windows.Forms.TextBox DigitLength
        {
            [System.Diagnostics.DebuggerNonUserCode]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _DigitLength;
            }

            [System.Diagnostics.DebuggerNonUserCode]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_DigitLength != null)
                {
                    _DigitLength.KeyPress -= DigitLength_KeyPress;
                }

                _DigitLength = value;
                if (_DigitLength != null)
                {
                    _DigitLength.KeyPress += DigitLength_KeyPress;
                }
            }
        }

        // NOTE: The following procedure is required by the Windows Form Designer
        // It can be modified using the Windows Form Designer.  
        // Do not modify it using the code editor.
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            _OKButton = new System.Windows.Forms.Button();
            _OKButton.Click += new System.EventHandler(OKButton_Click);
            Label1 = new System.Windows.Forms.Label();
            Label2 = new System.Windows.Forms.Label();
            Label3 = new System.Windows.Forms.Label();
            _StartingCardID = new System.Windows.Forms.TextBox();
            _StartingCardID.KeyPress += new System.Windows.Forms.KeyPressEventHandler(StartingCardID_KeyPress);
            _StartingCardID.TextChanged += new System.EventHandler(StartingCardID_TextChanged);
            _EndingCardID = new System.Windows.Forms.TextBox();
            _EndingCardID.KeyPress += new System.Windows.Forms.KeyPressEventHandler(EndingCardID_KeyPress);
            _EndingCardID.TextChanged += new System.EventHandler(EndingCardID_TextChanged);
            AccessLevelsCombo = new System.Windows.Forms.ComboBox();
            Label4 = new System.Windows.Forms.Label();
            StatusCombo = new System.Windows.Forms.ComboBox();
            _Cancel = new System.Windows.Forms.Button();
            _Cancel.Click += new System.EventHandler(CancelButton_Click);
            _UniformIDLength = new System.Windows.Forms.CheckBox();
            _UniformIDLength.CheckedChanged += new System.EventHandler(UniformIDLength_CheckedChanged);
            _DigitLength = new System.Windows.Forms.TextBox();
            _DigitLength.KeyPress += new System.Windows.Forms.KeyPressEventHandler(DigitLength_KeyPress);
            DigitLengthLabel = new System.Windows.Forms.Label();
            GroupBox1 = new System.Windows.Forms.GroupBox();
            ExpirationDatePicker = new System.Windows.Forms.DateTimePicker();
            _CardExpires = new System.Windows.Forms.CheckBox();
            _CardExpires.CheckedChanged += new System.EventHandler(CardExpires_CheckedChanged);
            GroupBox1.SuspendLayout();
            SuspendLayout();
            // 
            // _OKButton
            // 
            _OKButton.Enabled = false;
            _OKButton.Location = new System.Drawing.Point(468, 366);
            _OKButton.Name = "_OKButton";
            _OKButton.Size = new System.Drawing.Size(80, 24);
            _OKButton.TabIndex = 5;
            _OKButton.Text = "Add";
            // 
            // Label1
            // 
            Label1.Location = new System.Drawing.Point(16, 16);
            Label1.Name = "Label1";
            Label1.Size = new System.Drawing.Size(176, 16);
            Label1.TabIndex = 15;
            Label1.Text = "Starting Card ID";
            // 
            // Label2
            // 
            Label2.Location = new System.Drawing.Point(16, 64);
            Label2.Name = "Label2";
            Label2.Size = new System.Drawing.Size(168, 16);
            Label2.TabIndex = 16;
            Label2.Text = "Ending Card ID";
            // 
            // Label3
            // 
            Label3.Location = new System.Drawing.Point(16, 207);
            Label3.Name = "Label3";
            Label3.Size = new System.Drawing.Size(128, 16);
            Label3.TabIndex = 17;
            Label3.Text = "Select Access Level";
            // 
            // _StartingCardID
            // 
            _StartingCardID.Location = new System.Drawing.Point(16, 32);
            _StartingCardID.MaxLength = 15;
            _StartingCardID.Name = "_StartingCardID";
            _StartingCardID.Size = new System.Drawing.Size(176, 20);
            _StartingCardID.TabIndex = 0;
            // 
            // _EndingCardID
            // 
            _EndingCardID.Location = new System.Drawing.Point(16, 80);
            _EndingCardID.MaxLength = 15;
            _EndingCardID.Name = "_EndingCardID";
            _EndingCardID.Size = new System.Drawing.Size(176, 20);
            _EndingCardID.TabIndex = 2;
            // 
            // AccessLevelsCombo
            // 
            AccessLevelsCombo.Location = new System.Drawing.Point(16, 223);
            AccessLevelsCombo.Name = "AccessLevelsCombo";
            AccessLevelsCombo.Size = new System.Drawing.Size(337, 21);
            AccessLevelsCombo.TabIndex = 4;
            // 
            // Label4
            // 
            Label4.Location = new System.Drawing.Point(16, 254);
            Label4.Name = "Label4";
            Label4.Size = new System.Drawing.Size(176, 16);
            Label4.TabIndex = 21;
            Label4.Text = "Select Card Status";
            // 
            // StatusCombo
            // 
            StatusCombo.Location = new System.Drawing.Point(16, 270);
            StatusCombo.Name = "StatusCombo";
            StatusCombo.Size = new System.Drawing.Size(176, 21);
            StatusCombo.TabIndex = 3;
            StatusCombo.Text = "Active";
            // 
            // _Cancel
            // 
            _Cancel.Location = new System.Drawing.Point(380, 366);
            _Cancel.Name = "_Cancel";
            _Cancel.Size = new System.Drawing.Size(80, 24);
            _Cancel.TabIndex = 234;
            _Cancel.Text = "Cancel";
            // 
            // _UniformIDLength
            // 
            _UniformIDLength.Location = new System.Drawing.Point(6, 19);
            _UniformIDLength.Name = "_UniformIDLength";
            _UniformIDLength.Size = new System.Drawing.Size(360, 21);
            _UniformIDLength.TabIndex = 235;
            _UniformIDLength.Text = "Pad all values with Zeros to make all IDs uniform in Digit Length.";
            // 
            // _DigitLength
            // 
            _DigitLength.Enabled = false;
            _DigitLength.Location = new System.Drawing.Point(152, 48);
            _DigitLength.MaxLength = 2;
            _DigitLength.Name = "_DigitLength";
            _DigitLength.Size = new System.Drawing.Size(24, 20);
            _DigitLength.TabIndex = 236;
            _DigitLength.Text = "5";
            // 
            // DigitLengthLabel
            // 
            DigitLengthLabel.Enabled = false;
            DigitLengthLabel.Location = new System.Drawing.Point(26, 44);
            DigitLengthLabel.Name = "DigitLengthLabel";
            DigitLengthLabel.Size = new System.Drawing.Size(120, 24);
            DigitLengthLabel.TabIndex = 237;
            DigitLengthLabel.Text = "Digit Length of all IDs:";
            DigitLengthLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // GroupBox1
            // 
            GroupBox1.Controls.Add(DigitLengthLabel);
            GroupBox1.Controls.Add(_DigitLength);
            GroupBox1.Controls.Add(_UniformIDLength);
            GroupBox1.Location = new System.Drawing.Point(16, 112);
            GroupBox1.Name = "GroupBox1";
            GroupBox1.Size = new System.Drawing.Size(528, 80);
            GroupBox1.TabIndex = 238;
            GroupBox1.TabStop = false;
            GroupBox1.Text = "Digit Padding";
            // 
            // ExpirationDatePicker
            // 
            ExpirationDatePicker.Enabled = false;
            ExpirationDatePicker.Location = new System.Drawing.Point(16, 327);
            ExpirationDatePicker.Name = "ExpirationDatePicker";
            ExpirationDatePicker.Size = new System.Drawing.Size(337, 20);
            ExpirationDatePicker.TabIndex = 242;
            // 
            // _CardExpires
            // 
            _CardExpires.AutoSize = true;
            _CardExpires.Location = new System.Drawing.Point(19, 304);
            _CardExpires.Name = "_CardExpires";
            _CardExpires.Size = new System.Drawing.Size(85, 17);
            _CardExpires.TabIndex = 241;
            _CardExpires.Text = "Cards Expire";
            _CardExpires.UseVisualStyleBackColor = true;
            // 
            // BulkAdd
            // 
            AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            ClientSize = new System.Drawing.Size(560, 402);
            Controls.Add(ExpirationDatePicker);
            Controls.Add(_CardExpires);
            Controls.Add(GroupBox1);
            Controls.Add(_Cancel);
            Controls.Add(StatusCombo);
            Controls.Add(Label4);
            Controls.Add(AccessLevelsCombo);
            Controls.Add(_EndingCardID);
            Controls.Add(_StartingCardID);
            Controls.Add(Label3);
            Controls.Add(Label2);
            Controls.Add(Label1);
            Controls.Add(_OKButton);
            ControlBox = false;
            FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            Name = "BulkAdd";
            StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            Text = "Bulk Add Cards to Card Holder";
            GroupBox1.ResumeLayout(false);
            GroupBox1.PerformLayout();
            ResumeLayout(false);
            PerformLayout();
        }
        /// <summary>
        /// Resets the shared inactivity counter, then fills both combos. Setting SelectedIndex to 0
        /// never fails, because PopulateAccessLevelCombo always adds "No Access" first.
        /// </summary>
        private void BulkAdd_Load(object sender, EventArgs e)
        {
            Global.InactivityTimer = 0;
            PopulateAccessLevelCombo();
            AccessLevelsCombo.SelectedIndex = 0;
            PopulateStatusCombo();
            StartingCardID.Focus();
            // Stops an expiration date earlier than the moment the dialog opened from being
            // picked.
            ExpirationDatePicker.MinDate = DateTime.Now;
        }

        /// <summary>
        /// Validates the input, then either copies the control values into the public fields and
        /// closes, or shows the error and keeps the form open for correction.
        /// </summary>
        private void OKButton_Click(object sender, EventArgs e)
        {
            CheckDataEntry();
            if (!Err) // everything should be OK
            {
                // The two ID texts parse without error here because CheckDataEntry already parsed
                // them without overflow, and Add is enabled only when both are non-empty.
                StartCardID = Conversions.ToInteger(StartingCardID.Text.TrimEnd());
                EndCardID = Conversions.ToInteger(EndingCardID.Text.TrimEnd());
                AccLevelID = ReturnSelectedLevelID().TrimEnd();
                CardStat = StatusCombo.Text.TrimEnd();
                // Read whether or not padding is checked. The box defaults to "5", and
                // CheckDataEntry has rejected an empty value.
                PadLength = Conversions.ToInteger(DigitLength.Text); // the length of the digits of the card ids
                PadIDs = UniformIDLength.Checked;
                CardsExpire = CardExpires.Checked;
                ExpirationDate = ExpirationDatePicker.Value;
                Close();
            }
            else
            {
                Interaction.MsgBox(ErrorMessage, MsgBoxStyle.Exclamation);
            }

            ButtonClicked = "Add";
        }

        private void StartingCardID_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
        {
            // Codes 48 to 57 are the characters '0' to '9', and 8 is backspace. Because & binds
            // tighter than |, this means "digit or backspace". Setting Handled to true discards
            // every other key, so letters, spaces and minus signs never reach the box.
            if (Strings.AscW(e.KeyChar) > 47 & Strings.AscW(e.KeyChar) < 58 | Strings.AscW(e.KeyChar) == 8)
            {
                e.Handled = false;
            }
            else
            {
                e.Handled = true;
            }
        }

        /// <summary>
        /// Applies the same digit-or-backspace filter as the starting ID box.
        /// </summary>
        private void EndingCardID_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
        {
            if (Strings.AscW(e.KeyChar) > 47 & Strings.AscW(e.KeyChar) < 58 | Strings.AscW(e.KeyChar) == 8)
            {
                e.Handled = false;
            }
            else
            {
                e.Handled = true;
            }
        }
        /// <summary>
        /// The combo is built as "No Access" followed by one entry per row in the order the query
        /// returns, sorted by AccessLevelName. For example, with three rows the combo has four
        /// items, and item 2 maps to row 1.
        /// </summary>
        public void PopulateAccessLevelCombo()
        {
            ServerDataAccess sd = new ServerDataAccess();
            string sqlstmt;
            string s;

            sqlstmt = "SELECT * FROM AccessLevels ORDER BY AccessLevelName";
            // The old dataset is emptied and then replaced by the one just returned, so both the
            // combo and the dataset reflect the same query result.
            AccessLevelDataset.Clear();
            AccessLevelDataset = sd.RetrieveCustomDataset(sqlstmt, "AccessLevels");
            AccessLevelsCombo.Items.Clear();
            AccessLevelsCombo.Items.Add("No Access");

            for (int i = 0, loopTo = AccessLevelDataset.Tables["AccessLevels"].Rows.Count - 1; i <= loopTo; i++)
            {
                // Trailing spaces are removed from the name so fixed-width database values display
                // cleanly.
                s = Convert.ToString(AccessLevelDataset.Tables["AccessLevels"].Rows[i]["AccessLevelName"]).TrimEnd();
                AccessLevelsCombo.Items.Add(s);
            }
        }

        /// <summary>
        /// Checks run in a fixed order, and the first failure sets Err and ErrorMessage and
        /// returns, so only one message appears per attempt. Err is reset at the start, so an
        /// earlier failure does not stick.
        /// </summary>
        public void CheckDataEntry()
        {
            Err = false;

            int startID;
            int endID;
            try
            {
                // The boxes allow 15 characters, which is more than an int holds. For example,
                // "9999999999" exceeds 2147483647 and lands in the handler below. Only overflow is
                // caught here.
                startID = Conversions.ToInteger(StartingCardID.Text.TrimEnd());
                endID = Conversions.ToInteger(EndingCardID.Text.TrimEnd());
            }
            catch (OverflowException)
            {
                Err = true;
                ErrorMessage = "A Card ID is too large.  Please verify your Card IDs.";
                return;
            }

            // An equal pair such as 100 and 100 is rejected as well, so a range always has at
            // least two IDs.
            if (startID >= endID)
            {
                Err = true;
                ErrorMessage = "The Starting Card ID must be Less than the Ending Card ID.  Please verify your Card IDs.";
                return;
            }

            // This runs even when padding is unchecked, so an empty digit-length box blocks Add in
            // both modes.
            if (string.IsNullOrEmpty(DigitLength.Text))
            {
                Err = true;
                ErrorMessage = "Please enter the Digit Length of All IDs.";
                return;
            }

            // The box accepts at most two digits, so values from 41 to 99 are the ones this check
            // rejects. Both operands of & are always evaluated, but the empty check above keeps
            // the parse from failing.
            if (Conversions.ToInteger(DigitLength.Text) > 40 & UniformIDLength.Checked == true)
            {
                Err = true;
                ErrorMessage = "The maximum number of digits allowed in an ID is 40.  Please adjust the digit length entry.";
                return;
            }

            // Compares the raw text length, leading zeros included, rather than the numeric value.
            // For example, "00123" with a digit length of 4 fails, although 123 has only three
            // digits.
            if (StartingCardID.Text.Length > Conversions.ToInteger(DigitLength.Text) & UniformIDLength.Checked == true)
            {
                Err = true;
                ErrorMessage = "The number of digits in the starting ID must be smaller or equal to the number of digits specified in the Digit Length of All IDs.";
                return;
            }

            if (EndingCardID.Text.Length > Conversions.ToInteger(DigitLength.Text) & UniformIDLength.Checked == true)
            {
                Err = true;
                ErrorMessage = "The number of digits in the ending ID must be smaller or equal to the number of digits specified in the Digit Length of All IDs.";
                return;
            }
        }

        /// <summary>
        /// Maps the combo position to a level ID using the one-item offset. Index 0 gives "NA", and
        /// index 3 gives the ID of dataset row 2. An index of -1, meaning nothing is selected,
        /// gives an empty string.
        /// </summary>
        public string ReturnSelectedLevelID()
        {
            int selindex;
            string selid;

            selindex = AccessLevelsCombo.SelectedIndex;
            selid = "";

            if (selindex == 0)  // no access is selected
            {
                selid = "NA";
            }

            if (selindex > 0)
            {
                selid = AccessLevelDataset.Tables["AccessLevels"].Rows[selindex - 1]["ID"].ToString().Trim();
            }

            return selid;
        }

        /// <summary>
        /// Add stays disabled until both ID boxes contain something other than trailing spaces. The
        /// ending box's handler uses the same test, so typing in either box keeps the button state
        /// current.
        /// </summary>
        private void StartingCardID_TextChanged(object sender, EventArgs e)
        {
            if (string.IsNullOrEmpty(StartingCardID.Text.TrimEnd()) | string.IsNullOrEmpty(EndingCardID.Text.TrimEnd()))
            {
                OKButton.Enabled = false;
            }
            else
            {
                OKButton.Enabled = true;
            }
        }

        private void EndingCardID_TextChanged(object sender, EventArgs e)
        {
            if (string.IsNullOrEmpty(StartingCardID.Text.TrimEnd()) | string.IsNullOrEmpty(EndingCardID.Text.TrimEnd()))
            {
                OKButton.Enabled = false;
            }
            else
            {
                OKButton.Enabled = true;
            }
        }

        /// <summary>
        /// The list is cleared first, so calling this again does not duplicate entries. The
        /// designer presets the text to "Active" as the default.
        /// </summary>
        public void PopulateStatusCombo()
        {
            StatusCombo.Items.Clear();
            StatusCombo.Items.Add("Active");
            StatusCombo.Items.Add("Inactive");
            StatusCombo.Items.Add("Lost");
            StatusCombo.Items.Add("Stolen");
            StatusCombo.Items.Add("Destroyed");
            StatusCombo.Items.Add("Expired");
            StatusCombo.Items.Add("Suspended");
        }

        /// <summary>
        /// Closes without touching the output fields, so the caller must check ButtonClicked before
        /// using them.
        /// </summary>
        private void CancelButton_Click(object sender, EventArgs e)
        {
            ButtonClicked = "Cancel";
            Close();
        }

        /// <summary>
        /// The digit-length label and box are usable only while padding is checked. Their values
        /// are still read and validated when it is unchecked.
        /// </summary>
        private void UniformIDLength_CheckedChanged(object sender, EventArgs e)
        {
            if (UniformIDLength.Checked == true)
            {
                DigitLengthLabel.Enabled = true;
                DigitLength.Enabled = true;
            }
            else
            {
                DigitLengthLabel.Enabled = false;
                DigitLength.Enabled = false;
            }
        }

        /// <summary>
        /// Applies the same digit-or-backspace filter as the ID boxes, which together with a
        /// MaxLength of 2 keeps the entry between empty and 99.
        /// </summary>
        private void DigitLength_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
        {
            if (Strings.AscW(e.KeyChar) > 47 & Strings.AscW(e.KeyChar) < 58 | Strings.AscW(e.KeyChar) == 8)
            {
                e.Handled = false;
            }
            else
            {
                e.Handled = true;
            }
        }

        /// <summary>
        /// Disabling the picker only blocks editing. OKButton_Click still copies its value into
        /// ExpirationDate.
        /// </summary>
        private void CardExpires_CheckedChanged(object sender, EventArgs e)
        {
            if (CardExpires.Checked == true)
            {
                ExpirationDatePicker.Enabled = true;
            }
            else
            {
                ExpirationDatePicker.Enabled = false;
            }
        }
    }
}
