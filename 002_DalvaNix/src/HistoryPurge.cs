/*
 * A dialog that deletes history entries older than a chosen timestamp through ServerDataAccess. It
 * can first export those same rows to an XML file. On load the picker is capped at the current
 * time and defaults to one year back, and the shared inactivity counter is reset. The purge runs
 * only after a Yes/No confirmation, and both buttons are disabled while the confirmation and work
 * are in progress.
 */
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Windows.Forms;
using System.Runtime.CompilerServices;

namespace DalvaNix
{
    public class HistoryPurge : Form
    {
        public HistoryPurge()
        {
            Load += HistoryPurge_Load;
            InitializeComponent();
        }

        [DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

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
                {
                    _Cancel.Click -= Cancel_Click;
                }

                _Cancel = value;
                if (_Cancel != null)
                {
                    _Cancel.Click += Cancel_Click;
                }
            }
        }

        private Button _OKButton;

        /// <summary>
        /// Same handler-moving pattern as Cancel: swapping the button moves OKButton_Click to the
        /// new instance.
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

        private DateTimePicker ClockDate;
        /// <summary>
        /// Created enabled with a one-second interval, but no Tick handler is attached here.
        /// </summary>
        private Timer DisplayUpdateTimer;
        private CheckBox BackupToXML;
        private Label DateLabel;
        private IContainer components;

        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this._Cancel = new System.Windows.Forms.Button();
            this._Cancel.Click += this.Cancel_Click;
            this._OKButton = new System.Windows.Forms.Button();
            this._OKButton.Click += this.OKButton_Click;
            this.DateLabel = new System.Windows.Forms.Label();
            this.ClockDate = new System.Windows.Forms.DateTimePicker();
            this.DisplayUpdateTimer = new System.Windows.Forms.Timer(this.components);
            this.BackupToXML = new System.Windows.Forms.CheckBox();
            this.SuspendLayout();
            //
            //_Cancel
            //
            this._Cancel.Location = new System.Drawing.Point(8, 247);
            this._Cancel.Name = "_Cancel";
            this._Cancel.Size = new System.Drawing.Size(80, 24);
            this._Cancel.TabIndex = 232;
            this._Cancel.Text = "Cancel";
            //
            //_OKButton
            //
            this._OKButton.Location = new System.Drawing.Point(352, 247);
            this._OKButton.Name = "_OKButton";
            this._OKButton.Size = new System.Drawing.Size(80, 24);
            this._OKButton.TabIndex = 231;
            this._OKButton.Text = "Purge";
            //
            //DateLabel
            //
            this.DateLabel.Location = new System.Drawing.Point(12, 9);
            this.DateLabel.Name = "DateLabel";
            this.DateLabel.Size = new System.Drawing.Size(334, 23);
            this.DateLabel.TabIndex = 235;
            this.DateLabel.Text = "Delete All History Entries Before:";
            this.DateLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            //
            //ClockDate
            //
            this.ClockDate.Location = new System.Drawing.Point(15, 35);
            this.ClockDate.MinDate = new System.DateTime(2005, 6, 15, 0, 0, 0, 0);
            this.ClockDate.Name = "ClockDate";
            this.ClockDate.Size = new System.Drawing.Size(417, 20);
            this.ClockDate.TabIndex = 234;
            //
            //DisplayUpdateTimer
            //
            this.DisplayUpdateTimer.Enabled = true;
            this.DisplayUpdateTimer.Interval = 1000;
            //
            //BackupToXML
            //
            this.BackupToXML.AutoSize = true;
            this.BackupToXML.Location = new System.Drawing.Point(15, 215);
            this.BackupToXML.Name = "BackupToXML";
            this.BackupToXML.Size = new System.Drawing.Size(209, 17);
            this.BackupToXML.TabIndex = 241;
            this.BackupToXML.Text = "Backup Purged Entries to an XML File.";
            this.BackupToXML.UseVisualStyleBackColor = true;
            //
            //HistoryPurge
            //
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.ClientSize = new System.Drawing.Size(440, 283);
            this.ControlBox = false;
            this.Controls.Add(this.BackupToXML);
            this.Controls.Add(this.ClockDate);
            this.Controls.Add(this.DateLabel);
            this.Controls.Add(this._Cancel);
            this.Controls.Add(this._OKButton);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "HistoryPurge";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Purge History Entries";
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        private void HistoryPurge_Load(object sender, EventArgs e)
        {
            // 11/12/13 Make sure the inactivity timer doesn't time us out while we are here
            Global.InactivityTimer = 0;

            ClockDate.MaxDate = DateTime.Now;
            // Defaults to one year before now. If it is run now, the picker starts one year
            // earlier, while MaxDate blocks any future cutoff.
            ClockDate.Value = DateTime.Now.AddYears(-1);

            OKButton.Enabled = true;
            Cancel.Enabled = true;

            BackupToXML.Checked = false;
        }

        private void OKButton_Click(object sender, EventArgs e)
        {
            ServerDataAccess ServerGetDataset = new ServerDataAccess();

            // Disabled so a second click cannot start another purge while the message box or save
            // dialog is open.
            OKButton.Enabled = false;
            Cancel.Enabled = false;

            if (MessageBox.Show("Are you sure you want to purge all history entries before " + ClockDate.Value.ToString("yyyy-MM-dd HH:mm:ss") + " ?", "Verify Purge", 
                MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) == DialogResult.Yes)
            {
                if (BackupToXML.Checked)
                {
                    string XMlFileName;
                    SaveFileDialog FileSaveFileDialog = new SaveFileDialog() { Title = "Specify Name of XML File", DefaultExt = ".xml", Filter = "XML Data (*.xml)|*.xml|All Files|*.*", ValidateNames = true, AddExtension = true, CheckPathExists = true };
                    if (FileSaveFileDialog.ShowDialog() == DialogResult.OK)
                    {
                        XMlFileName = FileSaveFileDialog.FileName;
                        // Selects History rows with Timestamp before the cutoff, formatted
                        // "yyyy-MM-dd HH:mm:ss" as in the prompt, so the export matches the rows
                        // the purge targets. It writes them to the chosen file before the purge
                        // deletes them.
                        ServerGetDataset.RetrieveCustomDataset("SELECT * FROM History WHERE Timestamp < '" + ClockDate.Value.ToString("yyyy-MM-dd HH:mm:ss") + "'", "History").WriteXml(XMlFileName);
                    }
                }

                // Runs whether or not a backup was written; cancelling the save dialog skips only
                // the export. Global.AdminID is passed along with the cutoff.
                ServerGetDataset.ManualPurgeHistory(ClockDate.Value, Global.AdminID);

                Close();
            }

            // Reached after both a Yes, which has already closed the form, and a No, which returns
            // the dialog to a usable state for another choice.
            OKButton.Enabled = true;
            Cancel.Enabled = true;
        }

        private void Cancel_Click(object sender, EventArgs e)
        {
            Close();
        }
    }
}
