/*
 * Edits the automatic history purge settings stored on the server: a daily purge time typed as
 * four digits and a retention period in days. Load reads both through ServerDataAccess and treats
 * an interval of 0 as purge switched off, which sets the checkbox and the enabled state of the
 * related labels and boxes. Keystroke filters let only digits and backspace into the two boxes.
 * The TextChanged handlers keep OK disabled until the time has exactly four characters and the
 * days box is not empty. OK validates the input, writes both values back, and resets
 * Global.InactivityTimer, which Load and mouse movement also reset.
 */
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace DalvaNix
{
    public class PurgeIntervalForm : Form
    {
        public PurgeIntervalForm()
        {
            this.Load += SystemOptionsForm_Load;
            // Mouse movement over the form's own surface counts as activity and clears the shared
            // inactivity counter.
            this.MouseMove += ClientOptionsForm_MouseMove;
            InitializeComponent();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if ((components != null))
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Replacing a control through these properties moves its handlers from the old instance to
        /// the new one. InitializeComponent assigns the fields directly and wires handlers itself.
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
                    _OKButton.Click -= OKButton_Click;
                }

                _OKButton = value;
                if (_OKButton != null)
                {
                    _OKButton.Click += OKButton_Click;
                }
            }
        }

        internal CheckBox AutoPurgeEnabledCheckBox
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _AutoPurgeEnabledCheckBox;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_AutoPurgeEnabledCheckBox != null)
                {
                    _AutoPurgeEnabledCheckBox.CheckedChanged -= AutoPurgeEnabledCheckBox_CheckedChanged;
                }

                _AutoPurgeEnabledCheckBox = value;
                if (_AutoPurgeEnabledCheckBox != null)
                {
                    _AutoPurgeEnabledCheckBox.CheckedChanged += AutoPurgeEnabledCheckBox_CheckedChanged;
                }
            }
        }

        internal TextBox DaysText
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _DaysText;
            }

            // Both KeyPress and TextChanged move together, so a replaced days box keeps its digit
            // filter and the OK-button check.
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_DaysText != null)
                {
                    _DaysText.KeyPress -= DaysText_KeyPress;
                    _DaysText.TextChanged -= DaysText_TextChanged;
                }

                _DaysText = value;
                if (_DaysText != null)
                {
                    _DaysText.KeyPress += DaysText_KeyPress;
                    _DaysText.TextChanged += DaysText_TextChanged;
                }
            }
        }

        internal TextBox PurgeTime
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _PurgeTime;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_PurgeTime != null)
                {
                    _PurgeTime.KeyPress -= PurgeTime_KeyPress;
                    _PurgeTime.TextChanged -= PurgeTime_TextChanged;
                }

                _PurgeTime = value;
                if (_PurgeTime != null)
                {
                    _PurgeTime.KeyPress += PurgeTime_KeyPress;
                    _PurgeTime.TextChanged += PurgeTime_TextChanged;
                }
            }
        }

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
                    _Cancel.Click -= CancelButton_Click;
                }

                _Cancel = value;
                if (_Cancel != null)
                {
                    _Cancel.Click += CancelButton_Click;
                }
            }
        }

        private readonly IContainer components;
        private Button _OKButton;
        private GroupBox GroupBox1;
        private CheckBox _AutoPurgeEnabledCheckBox;
        private TextBox _DaysText;
        private Label MinutesLabel;
        private Label Label1;
        private Label Label2;
        private TextBox _PurgeTime;
        private Button _Cancel;

        [DebuggerStepThrough]
        private void InitializeComponent()
        {
            var resources = new System.ComponentModel.ComponentResourceManager(typeof(PurgeIntervalForm));
            this._OKButton = new Button();
            this._OKButton.Click += OKButton_Click;
            this.GroupBox1 = new GroupBox();
            this._PurgeTime = new TextBox();
            this._PurgeTime.KeyPress += PurgeTime_KeyPress;
            this._PurgeTime.TextChanged += PurgeTime_TextChanged;
            this.Label2 = new Label();
            this._DaysText = new TextBox();
            this._DaysText.KeyPress += DaysText_KeyPress;
            this._DaysText.TextChanged += DaysText_TextChanged;
            this.Label1 = new Label();
            this.MinutesLabel = new Label();
            this._AutoPurgeEnabledCheckBox = new CheckBox();
            this._AutoPurgeEnabledCheckBox.CheckedChanged += AutoPurgeEnabledCheckBox_CheckedChanged;
            this._Cancel = new Button();
            this._Cancel.Click += CancelButton_Click;
            this.GroupBox1.SuspendLayout();
            SuspendLayout();
            // 
            // OKButton
            // 
            this._OKButton.Location = new System.Drawing.Point(352, 163);
            this._OKButton.Name = "_OKButton";
            this._OKButton.Size = new System.Drawing.Size(80, 24);
            this._OKButton.TabIndex = 1;
            this._OKButton.Text = "OK";
            // 
            // GroupBox1
            // 
            this.GroupBox1.Controls.Add(this._PurgeTime);
            this.GroupBox1.Controls.Add(this.Label2);
            this.GroupBox1.Controls.Add(this._DaysText);
            this.GroupBox1.Controls.Add(this.Label1);
            this.GroupBox1.Controls.Add(this.MinutesLabel);
            this.GroupBox1.Controls.Add(this._AutoPurgeEnabledCheckBox);
            this.GroupBox1.Location = new System.Drawing.Point(8, 8);
            this.GroupBox1.Name = "GroupBox1";
            this.GroupBox1.Size = new System.Drawing.Size(424, 149);
            this.GroupBox1.TabIndex = 2;
            this.GroupBox1.TabStop = false;
            this.GroupBox1.Text = "Automatic Purging";
            // 
            // PurgeTime
            // 
            this._PurgeTime.Location = new System.Drawing.Point(306, 109);
            this._PurgeTime.MaxLength = 4;
            this._PurgeTime.Name = "_PurgeTime";
            this._PurgeTime.Size = new System.Drawing.Size(43, 20);
            this._PurgeTime.TabIndex = 236;
            this._PurgeTime.Text = "1200";
            // 
            // Label2
            // 
            this.Label2.Location = new System.Drawing.Point(13, 106);
            this.Label2.Name = "Label2";
            this.Label2.Size = new System.Drawing.Size(297, 24);
            this.Label2.TabIndex = 6;
            this.Label2.Text = "Automatic purging occurs on server startup and every day at";
            this.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // DaysText
            // 
            this._DaysText.Location = new System.Drawing.Point(173, 67);
            this._DaysText.MaxLength = 3;
            this._DaysText.Name = "_DaysText";
            this._DaysText.Size = new System.Drawing.Size(32, 20);
            this._DaysText.TabIndex = 1;
            this._DaysText.Text = "365";
            // 
            // Label1
            // 
            this.Label1.Location = new System.Drawing.Point(211, 64);
            this.Label1.Name = "Label1";
            this.Label1.Size = new System.Drawing.Size(113, 24);
            this.Label1.TabIndex = 5;
            this.Label1.Text = "days automatically.";
            this.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // MinutesLabel
            // 
            this.MinutesLabel.Location = new System.Drawing.Point(13, 64);
            this.MinutesLabel.Name = "MinutesLabel";
            this.MinutesLabel.Size = new System.Drawing.Size(154, 24);
            this.MinutesLabel.TabIndex = 4;
            this.MinutesLabel.Text = "Purge history entries older than";
            this.MinutesLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // AutoPurgeEnabledCheckBox
            // 
            this._AutoPurgeEnabledCheckBox.Location = new System.Drawing.Point(16, 24);
            this._AutoPurgeEnabledCheckBox.Name = "_AutoPurgeEnabledCheckBox";
            this._AutoPurgeEnabledCheckBox.Size = new System.Drawing.Size(322, 24);
            this._AutoPurgeEnabledCheckBox.TabIndex = 0;
            this._AutoPurgeEnabledCheckBox.Text = "Enable Automatic Database Purge.";
            // 
            // Cancel
            // 
            this._Cancel.Location = new System.Drawing.Point(266, 163);
            this._Cancel.Name = "_Cancel";
            this._Cancel.Size = new System.Drawing.Size(80, 24);
            this._Cancel.TabIndex = 235;
            this._Cancel.Text = "Cancel";
            // 
            // PurgeIntervalForm
            // 
            this.AcceptButton = this._OKButton;
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.ClientSize = new System.Drawing.Size(439, 196);
            this.ControlBox = false;
            this.Controls.Add(this._Cancel);
            this.Controls.Add(this.GroupBox1);
            this.Controls.Add(this._OKButton);
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.Icon = (System.Drawing.Icon)resources.GetObject("$this.Icon");
            this.Name = "PurgeIntervalForm";
            this.StartPosition = FormStartPosition.CenterParent;
            this.Text = "Configure Automatic Purge Interval";
            this.GroupBox1.ResumeLayout(false);
            this.GroupBox1.PerformLayout();
            ResumeLayout(false);
        }

        private void SystemOptionsForm_Load(object sender, EventArgs e)
        {
            var sda = new ServerDataAccess();
            // The server's time loses its colons and trailing spaces, and a 3-character result
            // gets a leading zero; e.g. "9:30" becomes "930" and then "0930", which passes the
            // 4-character check that enables OK.
            string val = sda.PurgeTime().Replace(":", "").TrimEnd();
            if (val.Length == 3)
            {
                val = "0" + val;
            }

            // Setting Text raises PurgeTime_TextChanged, so OK's enabled state is computed here;
            // DaysText still holds "365" at this point.
            this.PurgeTime.Text = val;
            this.DaysText.Text = "365";
            // An interval of 0 means automatic purge is off. In that case the days box keeps the
            // 365 default shown greyed out; otherwise it shows the stored interval.
            if (sda.PurgeInterval() == 0)
            {
                this.AutoPurgeEnabledCheckBox.Checked = false;
            }
            else
            {
                this.AutoPurgeEnabledCheckBox.Checked = true;
                this.DaysText.Text = sda.PurgeInterval().ToString();
            }

            Global.InactivityTimer = 0;
            if (this.AutoPurgeEnabledCheckBox.Checked)
            {
                this.MinutesLabel.Enabled = true;
                this.Label1.Enabled = true;
                this.Label2.Enabled = true;
                this.DaysText.Enabled = true;
                this.PurgeTime.Enabled = true;
            }
            else
            {
                this.MinutesLabel.Enabled = false;
                this.Label1.Enabled = false;
                this.Label2.Enabled = false;
                this.DaysText.Enabled = false;
                this.PurgeTime.Enabled = false;
            }
        }

        private void OKButton_Click(object sender, EventArgs e)
        {
            var sda = new ServerDataAccess();
            // Conversion.Val reads the leading number and gives 0 for text it cannot read. The
            // check below rejects 0 while automatic purge is ticked.
            int days = Conversions.ToInteger(Conversion.Val(this.DaysText.Text));

            // A zero day count is rejected only while purge is ticked; unticked, it falls through
            // and a 0 interval is sent below.
            if (days <= 0 & this.AutoPurgeEnabledCheckBox.Checked)
            {
                Interaction.MsgBox("Automatic purge can not be set for less than one day.  Please adjust your input.", MsgBoxStyle.Critical, "Invalid Days Input");
                return;
            }

            // The day count is stored globally and persisted before the time check, so a rejected
            // time still leaves this value saved.
            Global.PurgeIntervalDays = days;
            ParameterHandler.SaveCurrentValues();

            // The message states the accepted range: the last valid time is 23:59.
            if (!TimeRoutines.CheckTimeValidity(this.PurgeTime.Text.TrimEnd()))
            {
                Interaction.MsgBox("The purge time time is invalid.  Check the minutes and note that the largest possible time is the last minute of the day, 23:59");
                return;
            }

            if (this.AutoPurgeEnabledCheckBox.Checked == false)
            {
                // Zero is the value Load reads back as disabled, whatever the days box holds.
                sda.ChangePurgeInterval(0);
            }
            else
            {
                sda.ChangePurgeInterval(days);
            }

            sda.ChangePurgeTime(this.PurgeTime.Text.TrimEnd());
            Global.InactivityTimer = 0;
            this.Close();
        }

        private void ClientOptionsForm_MouseMove(object sender, MouseEventArgs e)
        {
            Global.InactivityTimer = 0;
        }

        private void CancelButton_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        private void PurgeTime_KeyPress(object sender, KeyPressEventArgs e)
        {
            // Codes 48 to 57 are the digits 0 to 9 and 8 is backspace; & binds tighter than |, so
            // the test is digit or backspace, and any other key is swallowed.
            if (Strings.AscW(e.KeyChar) > 47 & Strings.AscW(e.KeyChar) < 58 | Strings.AscW(e.KeyChar) == 8)
            {
                e.Handled = false;
            }
            else
            {
                e.Handled = true;
            }
        }

        private void PurgeTime_TextChanged(object sender, EventArgs e)
        {
            // Both TextChanged handlers check both boxes, so OK's state is right whichever box was
            // edited last; e.g. a time of "930" keeps OK disabled.
            if (this.PurgeTime.Text.Length != 4 | this.DaysText.Text.Length == 0)
            {
                this.OKButton.Enabled = false;
            }
            else
            {
                this.OKButton.Enabled = true;
            }
        }

        private void DaysText_KeyPress(object sender, KeyPressEventArgs e)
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

        private void DaysText_TextChanged(object sender, EventArgs e)
        {
            if (this.DaysText.Text.Length == 0 | this.PurgeTime.Text.Length != 4)
            {
                this.OKButton.Enabled = false;
            }
            else
            {
                this.OKButton.Enabled = true;
            }
        }

        private void AutoPurgeEnabledCheckBox_CheckedChanged(object sender, EventArgs e)
        {
            // Mirrors the enabling done at the end of Load, so the fields stay greyed out exactly
            // while automatic purge is unticked.
            if (this.AutoPurgeEnabledCheckBox.Checked)
            {
                this.MinutesLabel.Enabled = true;
                this.Label1.Enabled = true;
                this.Label2.Enabled = true;
                this.DaysText.Enabled = true;
                this.PurgeTime.Enabled = true;
            }
            else
            {
                this.MinutesLabel.Enabled = false;
                this.Label1.Enabled = false;
                this.Label2.Enabled = false;
                this.DaysText.Enabled = false;
                this.PurgeTime.Enabled = false;
            }
        }
    }
}
