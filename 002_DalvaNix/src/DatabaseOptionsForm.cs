/*
 * Lets the user either keep the transaction history or delete history older than a set number of
 * days. On load, ServerDataAccess.PurgeInterval supplies the stored interval; 0 selects the keep
 * option and shows 365 as a starting value. On OK, the day box is converted to an integer and
 * passed to ChangePurgeInterval, or 0 is passed when the keep option is chosen. Load and mouse
 * movement reset Global.InactivityTimer.
 */
using System;
using Microsoft.VisualBasic.CompilerServices;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace DalvaNix
{
    /// <summary>
    /// Neither button sets a DialogResult; both end the dialog by calling Close.
    /// </summary>
    public class DatabaseOptionsForm : Form
    {

        private readonly IContainer components;

        private Button _OKButton;

        /// <summary>
        /// Re-assigning the button moves the Click handler to the new instance, the same pattern
        /// DatabaseConnectionForm uses.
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
                    _OKButton.Click -= new EventHandler(OKButton_Click);

                _OKButton = value;
                if (_OKButton != null)
                    _OKButton.Click += new EventHandler(OKButton_Click);
            }
        }

        private GroupBox GroupBox1;

        private Label MinutesLabel;

        private Button _Cancel;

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
                    _Cancel.Click -= new EventHandler(CancelButton_Click);

                _Cancel = value;
                if (_Cancel != null)
                    _Cancel.Click += new EventHandler(CancelButton_Click);
            }
        }

        private RadioButton LetAccumulate;

        /// <summary>
        /// MaxLength 3 caps typed input at three characters, for example 999; text assigned in
        /// code, as in the load handler, is not capped.
        /// </summary>
        private TextBox AutoPurgeDays;

        private RadioButton AutoPurge;

        public DatabaseOptionsForm()
        {
            Load += new EventHandler(DatabaseOptionsForm_Load);
            MouseMove += new MouseEventHandler(DatabaseOptionsForm_MouseMove);
            InitializeComponent();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        [DebuggerStepThrough]
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DatabaseOptionsForm));
            this._OKButton = new Button();
            this._OKButton.Click += new EventHandler(OKButton_Click);
            this.GroupBox1 = new GroupBox();
            this.LetAccumulate = new RadioButton();
            this.MinutesLabel = new Label();
            this.AutoPurgeDays = new TextBox();
            this.AutoPurge = new RadioButton();
            this._Cancel = new Button();
            this._Cancel.Click += new EventHandler(CancelButton_Click);
            this.GroupBox1.SuspendLayout();
            this.SuspendLayout();
            // 
            // OKButton
            // 
            this._OKButton.Location = new System.Drawing.Point(352, 120);
            this._OKButton.Name = "_OKButton";
            this._OKButton.Size = new System.Drawing.Size(80, 24);
            this._OKButton.TabIndex = 0;
            this._OKButton.Text = "OK";
            // 
            // GroupBox1
            // 
            this.GroupBox1.Controls.Add(this.LetAccumulate);
            this.GroupBox1.Controls.Add(this.MinutesLabel);
            this.GroupBox1.Controls.Add(this.AutoPurgeDays);
            this.GroupBox1.Controls.Add(this.AutoPurge);
            this.GroupBox1.Location = new System.Drawing.Point(8, 8);
            this.GroupBox1.Name = "GroupBox1";
            this.GroupBox1.Size = new System.Drawing.Size(424, 104);
            this.GroupBox1.TabIndex = 3;
            this.GroupBox1.TabStop = false;
            this.GroupBox1.Text = "Transaction History Management";
            // 
            // LetAccumulate
            // 
            this.LetAccumulate.Location = new System.Drawing.Point(16, 24);
            this.LetAccumulate.Name = "LetAccumulate";
            this.LetAccumulate.Size = new System.Drawing.Size(384, 24);
            this.LetAccumulate.TabIndex = 13;
            this.LetAccumulate.Text = "Let the transaction history accumumate in the database.";
            // 
            // MinutesLabel
            // 
            this.MinutesLabel.Location = new System.Drawing.Point(384, 64);
            this.MinutesLabel.Name = "MinutesLabel";
            this.MinutesLabel.Size = new System.Drawing.Size(32, 24);
            this.MinutesLabel.TabIndex = 4;
            this.MinutesLabel.Text = "days.";
            this.MinutesLabel.TextAlign = ContentAlignment.MiddleLeft;
            // 
            // AutoPurgeDays
            // 
            this.AutoPurgeDays.Location = new System.Drawing.Point(344, 64);
            this.AutoPurgeDays.MaxLength = 3;
            this.AutoPurgeDays.Name = "AutoPurgeDays";
            this.AutoPurgeDays.Size = new System.Drawing.Size(32, 20);
            this.AutoPurgeDays.TabIndex = 1;
            // 
            // AutoPurge
            // 
            this.AutoPurge.Location = new System.Drawing.Point(16, 64);
            this.AutoPurge.Name = "AutoPurge";
            this.AutoPurge.Size = new System.Drawing.Size(328, 24);
            this.AutoPurge.TabIndex = 9;
            this.AutoPurge.Text = "Automatically delete the transaction history that is older than";
            // 
            // Cancel
            // 
            this._Cancel.Location = new System.Drawing.Point(264, 120);
            this._Cancel.Name = "_Cancel";
            this._Cancel.Size = new System.Drawing.Size(80, 24);
            this._Cancel.TabIndex = 237;
            this._Cancel.Text = "Cancel";
            // 
            // DatabaseOptionsForm
            // 
            this.AcceptButton = _OKButton;
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.ClientSize = new System.Drawing.Size(442, 151);
            this.ControlBox = false;
            this.Controls.Add(_Cancel);
            this.Controls.Add(this.GroupBox1);
            this.Controls.Add(_OKButton);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Icon = (Icon)resources.GetObject("$this.Icon");
            this.Name = "DatabaseOptionsForm";
            this.StartPosition = FormStartPosition.CenterParent;
            this.Text = "Database Options";
            this.GroupBox1.ResumeLayout(false);
            this.GroupBox1.PerformLayout();
            this.ResumeLayout(false);

        }

        private void DatabaseOptionsForm_Load(object sender, EventArgs e)
        {
            ServerDataAccess db = new ServerDataAccess();
            Global.InactivityTimer = 0;

            int interval = db.PurgeInterval();

            // An interval of 0 means no purging. The 365 only pre-fills the box and is saved only
            // if OK is pressed with AutoPurge checked.
            if (interval == 0)
            {
                AutoPurgeDays.Text = "365";
                LetAccumulate.Select();
            }
            else
            {
                AutoPurgeDays.Text = interval.ToString().Trim();
                AutoPurge.Select();
            }
        }

        private void OKButton_Click(object sender, EventArgs e)
        {
            ServerDataAccess db = new ServerDataAccess();
            int interval = 0;

            if (AutoPurge.Checked)
            {
                try
                {
                    // Only trailing spaces are trimmed. Non-numeric text such as "abc" throws
                    // InvalidCastException, which is caught below.
                    interval = Conversions.ToInteger(AutoPurgeDays.Text.TrimEnd());
                }
                catch (InvalidCastException)
                {
                    MessageBox.Show("Enter the number of days as a number.", Text);
                    AutoPurgeDays.Focus();
                    // Returning before ChangePurgeInterval leaves the stored interval unchanged
                    // and keeps the dialog open for correction.
                    return;
                }
            }

            // When LetAccumulate is chosen, interval is still 0, which the load handler reads back
            // as the keep option.
            db.ChangePurgeInterval(interval);

            Close();
        }

        private void DatabaseOptionsForm_MouseMove(object sender, MouseEventArgs e)
        {
            // Resets the inactivity count the same way the load handler does.
            Global.InactivityTimer = 0;
        }

        private void CancelButton_Click(object sender, EventArgs e)
        {
            // Closes without calling ChangePurgeInterval, so the stored interval stays as it was.
            Close();
        }
    }
}
