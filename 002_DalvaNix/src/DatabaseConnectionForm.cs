/*
 * Edits the database server name in a fixed, centred dialog. On load the text box is filled from
 * Global.ServerLocation. OK writes the trimmed text back to Global.ServerLocation, then calls
 * ParameterHandler.SaveCurrentValues, so the new location is in place before anything is saved.
 * Showing the form and moving the mouse over it both reset Global.InactivityTimer to zero.
 */
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace DalvaNix
{
    /// <summary>
    /// Dialog for the database server name. OK keeps the typed name as the server location, saves
    /// the current settings through ParameterHandler and closes; Cancel closes without saving.
    /// </summary>
    public class DatabaseConnectionForm : Form
    {

        private readonly IContainer components;

        private Button _OKButton;

        /// <summary>
        /// Setting this property moves the Click subscription from the old button to the new one,
        /// so OKButton_Click stays wired to only the current instance; InitializeComponent assigns
        /// the field directly and subscribes the handler itself.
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

        private Label Label1;

        private TextBox txtServerName;

        private Button _Cancel;

        /// <summary>
        /// This setter uses the same handler-moving pattern as OKButton, for CancelButton_Click.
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
                    _Cancel.Click -= new EventHandler(CancelButton_Click);

                _Cancel = value;
                if (_Cancel != null)
                    _Cancel.Click += new EventHandler(CancelButton_Click);
            }
        }

        public DatabaseConnectionForm()
        {
            Load += new EventHandler(DatabaseConnection_Load);
            MouseMove += new MouseEventHandler(DatabaseConnectionForm_MouseMove);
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DatabaseConnectionForm));
            this._OKButton = new Button();
            this._OKButton.Click += new EventHandler(OKButton_Click);
            this.txtServerName = new TextBox();
            this.Label1 = new Label();
            this._Cancel = new Button();
            this._Cancel.Click += new EventHandler(CancelButton_Click);
            this.SuspendLayout();
            // 
            // OKButton
            // 
            this._OKButton.Location = new System.Drawing.Point(344, 208);
            this._OKButton.Name = "_OKButton";
            this._OKButton.Size = new System.Drawing.Size(80, 24);
            this._OKButton.TabIndex = 13;
            this._OKButton.Text = "OK";
            // 
            // txtServerName
            // 
            this.txtServerName.Location = new System.Drawing.Point(16, 24);
            this.txtServerName.Name = "txtServerName";
            this.txtServerName.Size = new System.Drawing.Size(248, 20);
            this.txtServerName.TabIndex = 15;
            // 
            // Label1
            // 
            this.Label1.Location = new System.Drawing.Point(16, 8);
            this.Label1.Name = "Label1";
            this.Label1.Size = new System.Drawing.Size(160, 16);
            this.Label1.TabIndex = 16;
            this.Label1.Text = "Name of Database Server:";
            // 
            // Cancel
            // 
            this._Cancel.Location = new System.Drawing.Point(256, 208);
            this._Cancel.Name = "_Cancel";
            this._Cancel.Size = new System.Drawing.Size(80, 24);
            this._Cancel.TabIndex = 236;
            this._Cancel.Text = "Cancel";
            // 
            // DatabaseConnectionForm
            // 
            this.AcceptButton = _OKButton;
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.ClientSize = new System.Drawing.Size(434, 239);
            this.ControlBox = false;
            this.Controls.Add(_Cancel);
            this.Controls.Add(Label1);
            this.Controls.Add(txtServerName);
            this.Controls.Add(_OKButton);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Icon = (Icon)resources.GetObject("$this.Icon");
            this.Name = "DatabaseConnectionForm";
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "Database Connection";
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        private void DatabaseConnection_Load(object sender, EventArgs e)
        {
            Global.InactivityTimer = 0;
            // The box is pre-filled so that pressing OK without editing keeps the current
            // location, apart from trimming.
            txtServerName.Text = Global.ServerLocation;
        }

        private void OKButton_Click(object sender, EventArgs e)
        {
            // Trim removes surrounding whitespace, so "  SRV01 " is stored as "SRV01".
            Global.ServerLocation = txtServerName.Text.Trim();
            ParameterHandler.SaveCurrentValues();
            Close();
        }

        private void DatabaseConnectionForm_MouseMove(object sender, MouseEventArgs e)
        {
            // This fires only while the cursor is over the form's own surface; child controls
            // raise their own MouseMove events, which are not handled here.
            Global.InactivityTimer = 0;
        }

        private void CancelButton_Click(object sender, EventArgs e)
        {
            // Neither Global.ServerLocation nor the saved settings are touched, so any typed text
            // is discarded.
            Close();
        }
    }
}
