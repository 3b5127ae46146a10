/*
 * Shows a dialog that reads the stored sync setting through ServerDataAccess when it loads, lets
 * the user pick either a minute interval or a daily clock time, and writes a single string back
 * when OK is clicked. The stored string takes three forms: "0" means sync is off, a value shorter
 * than four characters is a minute count, and anything longer is a time with a separator at index
 * 2, such as "12:00". The load handler splits that string into the controls, and OKButton_Click
 * rebuilds it from them. Loading, clicking OK and moving the mouse over the form all reset
 * Global.InactivityTimer.
 */
using System;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace DalvaNix
{
    public class AutoSyncConfigForm : Form
    {
        public AutoSyncConfigForm()
        {
            // Load fires only when the form is shown, after InitializeComponent has created the
            // controls that the handler fills in.
            Load += AutoSyncConfigForm_Load;
            MouseMove += ClientOptionsForm_MouseMove;
            InitializeComponent();
        }

        //Form overrides dispose to clean up the component list.
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }

            base.Dispose(disposing);
        }

        //Required by the Windows Form Designer
        private readonly System.ComponentModel.IContainer components;
        private Button _OKButton;

        /// <summary>
        /// The setter moves the Click handler from the old button to the new one.
        /// InitializeComponent writes the backing field directly and attaches the handler itself,
        /// so this setter is never used there.
        /// </summary>
        internal Button OKButton
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get => _OKButton;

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

        private Label MinutesLabel;
        private TextBox _MinutesText;

        internal TextBox MinutesText
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get => _MinutesText;

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MinutesText != null)
                {
                    _MinutesText.KeyPress -= MinutesText_KeyPress1;
                    _MinutesText.TextChanged -= MinutesText_TextChanged;
                }

                _MinutesText = value;
                if (_MinutesText != null)
                {
                    _MinutesText.KeyPress += MinutesText_KeyPress1;
                    _MinutesText.TextChanged += MinutesText_TextChanged;
                }
            }
        }

        private CheckBox _EnableAutoSync;

        internal CheckBox EnableAutoSync
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get => _EnableAutoSync;

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_EnableAutoSync != null)
                {
                    _EnableAutoSync.CheckedChanged -= EnableAutoSync_CheckedChanged;
                }

                _EnableAutoSync = value;
                if (_EnableAutoSync != null)
                {
                    _EnableAutoSync.CheckedChanged += EnableAutoSync_CheckedChanged;
                }
            }
        }

        private RadioButton SyncByMinute;
        private RadioButton SyncByTime;
        private TextBox HoursText;
        private Label Label1;
        private Button _Cancel;

        internal Button Cancel
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get => _Cancel;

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

        //NOTE: The following procedure is required by the Windows Form Designer
        //It can be modified using the Windows Form Designer.  
        //Do not modify it using the code editor.
        [System.Diagnostics.DebuggerStepThrough]
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(AutoSyncConfigForm));
            _OKButton = new Button();
            _OKButton.Click += OKButton_Click;
            _Cancel = new Button();
            _Cancel.Click += CancelButton_Click;
            MinutesLabel = new Label();
            _MinutesText = new TextBox();
            _MinutesText.KeyPress += MinutesText_KeyPress1;
            _MinutesText.TextChanged += MinutesText_TextChanged;
            _EnableAutoSync = new CheckBox();
            _EnableAutoSync.CheckedChanged += EnableAutoSync_CheckedChanged;
            SyncByMinute = new RadioButton();
            SyncByTime = new RadioButton();
            HoursText = new TextBox();
            Label1 = new Label();
            SuspendLayout();
            // 
            // _OKButton
            // 
            _OKButton.Location = new System.Drawing.Point(352, 118);
            _OKButton.Name = "_OKButton";
            _OKButton.Size = new System.Drawing.Size(80, 24);
            _OKButton.TabIndex = 1;
            _OKButton.Text = "OK";
            // 
            // _Cancel
            // 
            _Cancel.Location = new System.Drawing.Point(266, 118);
            _Cancel.Name = "_Cancel";
            _Cancel.Size = new System.Drawing.Size(80, 24);
            _Cancel.TabIndex = 235;
            _Cancel.Text = "Cancel";
            // 
            // MinutesLabel
            // 
            MinutesLabel.Location = new System.Drawing.Point(207, 40);
            MinutesLabel.Name = "MinutesLabel";
            MinutesLabel.Size = new System.Drawing.Size(221, 24);
            MinutesLabel.TabIndex = 237;
            MinutesLabel.Text = "minute(s) after the last change the system.";
            MinutesLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // _MinutesText
            // 
            _MinutesText.Location = new System.Drawing.Point(169, 41);
            _MinutesText.MaxLength = 2;
            _MinutesText.Name = "_MinutesText";
            _MinutesText.Size = new System.Drawing.Size(32, 20);
            _MinutesText.TabIndex = 236;
            _MinutesText.Text = "3";
            // 
            // _EnableAutoSync
            // 
            _EnableAutoSync.AutoSize = true;
            _EnableAutoSync.Checked = true;
            _EnableAutoSync.CheckState = CheckState.Checked;
            _EnableAutoSync.Location = new System.Drawing.Point(12, 12);
            _EnableAutoSync.Name = "_EnableAutoSync";
            _EnableAutoSync.Size = new System.Drawing.Size(190, 17);
            _EnableAutoSync.TabIndex = 239;
            _EnableAutoSync.Text = "Enable Automatic Synchronization ";
            _EnableAutoSync.UseVisualStyleBackColor = true;
            // 
            // SyncByMinute
            // 
            SyncByMinute.AutoSize = true;
            SyncByMinute.Checked = true;
            SyncByMinute.Location = new System.Drawing.Point(11, 44);
            SyncByMinute.Name = "SyncByMinute";
            SyncByMinute.Size = new System.Drawing.Size(152, 17);
            SyncByMinute.TabIndex = 240;
            SyncByMinute.TabStop = true;
            SyncByMinute.Text = "Automatically sync devices";
            SyncByMinute.UseVisualStyleBackColor = true;
            // 
            // SyncByTime
            // 
            SyncByTime.AutoSize = true;
            SyncByTime.Location = new System.Drawing.Point(12, 76);
            SyncByTime.Name = "SyncByTime";
            SyncByTime.Size = new System.Drawing.Size(101, 17);
            SyncByTime.TabIndex = 241;
            SyncByTime.Text = "Sync devices at";
            SyncByTime.UseVisualStyleBackColor = true;
            // 
            // HoursText
            // 
            HoursText.Location = new System.Drawing.Point(119, 74);
            HoursText.MaxLength = 4;
            HoursText.Name = "HoursText";
            HoursText.Size = new System.Drawing.Size(35, 20);
            HoursText.TabIndex = 242;
            HoursText.Text = "1200";
            // 
            // Label1
            // 
            Label1.Location = new System.Drawing.Point(160, 71);
            Label1.Name = "Label1";
            Label1.Size = new System.Drawing.Size(86, 24);
            Label1.TabIndex = 243;
            Label1.Text = "each day.";
            Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // AutoSyncConfigForm
            // 
            AcceptButton = _OKButton;
            AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            ClientSize = new System.Drawing.Size(439, 148);
            ControlBox = false;
            Controls.Add(Label1);
            Controls.Add(HoursText);
            Controls.Add(SyncByTime);
            Controls.Add(SyncByMinute);
            Controls.Add(_EnableAutoSync);
            Controls.Add(_MinutesText);
            Controls.Add(MinutesLabel);
            Controls.Add(_Cancel);
            Controls.Add(_OKButton);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            Icon = (System.Drawing.Icon)resources.GetObject("$this.Icon");
            Name = "AutoSyncConfigForm";
            StartPosition = FormStartPosition.CenterParent;
            Text = "Configure Automatic Device Syncronization";
            ResumeLayout(false);
            PerformLayout();
        }

        /// <summary>
        /// Parses the stored interval into the controls. If sync is off, the designer defaults are
        /// left in place except for the checkbox.
        /// </summary>
        private void AutoSyncConfigForm_Load(object sender, EventArgs e)
        {
            var ds = new ServerDataAccess();
            // Values shorter than four characters are read as minutes. A stored "0" unchecks
            // EnableAutoSync and puts the default of 3 back into the minutes box.
            if (ds.SyncInterval().Length < 4)
            {
                if (Conversions.ToInteger(ds.SyncInterval()) != 0)
                {
                    MinutesText.Text = ds.SyncInterval();
                    EnableAutoSync.Checked = true;
                }
                else
                {
                    EnableAutoSync.Checked = false;
                    MinutesText.Text = "3";
                }
            }
            else
            {
                // Drops the separator at index 2, so "12:00" becomes "12" + "00" = "1200", the
                // four-digit form HoursText expects. EnableAutoSync stays at its designer default
                // of checked.
                HoursText.Text = ds.SyncInterval().Substring(0, 2) + ds.SyncInterval().Substring(3);
                // The two radio buttons share a container, so checking SyncByTime unchecks
                // SyncByMinute.
                SyncByTime.Checked = true;
            }

            Global.InactivityTimer = 0;
        }

        /// <summary>
        /// Builds the interval string in the same format the load handler parses, saves it, and
        /// closes. Invalid input shows a message and keeps the dialog open.
        /// </summary>
        private void OKButton_Click(object sender, EventArgs e)
        {
            string sInterval;
            if (EnableAutoSync.Checked)
            {
                if (SyncByMinute.Checked)
                {
                    // The key filter and MaxLength of 2 limit typed input to 0–99, so this check
                    // catches inputs like "0" or "00".
                    if (Conversions.ToInteger(MinutesText.Text) <= 0)
                    {
                        Interaction.MsgBox("Syncronization interval can not be set for less than 1 minute.  Please adjust your input.", MsgBoxStyle.Critical, "Invalid Minutes");
                        return;
                    }

                    // The round trip through an integer removes leading zeros, so "05" is saved as
                    // "5".
                    sInterval = Conversions.ToInteger(MinutesText.Text.Trim()).ToString();
                }
                else
                {
                    // Padding lets short entries such as "900" become "0900" before validation.
                    HoursText.Text = HoursText.Text.Trim().PadLeft(4, '0');
                    if (!TimeRoutines.CheckTimeValidity(HoursText.Text.Trim()))
                    {
                        Interaction.MsgBox("Please correct the sync time.  Time is invalid.");
                        return;
                    }
                    else
                    {
                        // For example, "0900" becomes "09:00", which the load handler turns back
                        // into "0900".
                        sInterval = HoursText.Text.Substring(0, 2) + ":" + HoursText.Text.Substring(2, 2);
                    }
                }
            }
            else
            {
                // "0" is the value the load handler reads as disabled.
                sInterval = "0";
            }

            var ds = new ServerDataAccess();
            ds.ChangeSyncInterval(sInterval);
            Global.InactivityTimer = 0;
            Close();
        }

        /// <summary>
        /// Fires only while the pointer is over the form's own surface, not over its child
        /// controls.
        /// </summary>
        private void ClientOptionsForm_MouseMove(object sender, MouseEventArgs e)
        {
            Global.InactivityTimer = 0;
        }

        /// <summary>
        /// Closes without saving, so the stored interval is left unchanged.
        /// </summary>
        private void CancelButton_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void MinutesText_KeyPress1(object sender, KeyPressEventArgs e)
        {
            // & binds tighter than |, so a key passes only if it is a digit (codes 48–57) or a
            // backspace (8). Every other key is marked handled and discarded.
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
        /// OK is disabled while the minutes box is empty, even in time-of-day mode. A disabled
        /// AcceptButton also ignores Enter.
        /// </summary>
        private void MinutesText_TextChanged(object sender, EventArgs e)
        {
            if (MinutesText.Text.Length == 0)
            {
                OKButton.Enabled = false;
            }
            else
            {
                OKButton.Enabled = true;
            }
        }

        /// <summary>
        /// Enables or disables every sync input as a group. OK and Cancel are not affected.
        /// </summary>
        private void EnableAutoSync_CheckedChanged(object sender, EventArgs e)
        {
            if (!EnableAutoSync.Checked)
            {
                Label1.Enabled = false;
                MinutesLabel.Enabled = false;
                MinutesText.Enabled = false;
                SyncByMinute.Enabled = false;
                SyncByTime.Enabled = false;
                HoursText.Enabled = false;
            }
            else
            {
                Label1.Enabled = true;
                MinutesLabel.Enabled = true;
                MinutesText.Enabled = true;
                SyncByMinute.Enabled = true;
                SyncByTime.Enabled = true;
                HoursText.Enabled = true;
            }
        }
    }
}
