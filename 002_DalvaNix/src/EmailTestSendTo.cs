/*
 * A small modal prompt that collects one or more recipient addresses for a test email. Send stays
 * disabled while the box is empty. Closing through Send or Cancel records which button was used in
 * ButtonClicked, and Send also stores the trimmed text in EmailAddress, so callers read those two
 * public fields after the form closes. Loading the form and mouse movement over it reset the
 * shared Global.InactivityTimer counter.
 */
using System;
using System.ComponentModel;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace DalvaNix
{
    public class EmailTestSendTo : Form
    {
        public EmailTestSendTo()
        {
            Load += AddCard_Load;
            Activated += AddCard_Activated;
            MouseMove += AddCard_MouseMove;
            InitializeComponent();
        }
        // Form overrides dispose to clean up the component list.
        [System.Diagnostics.DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        private Label Label1;

        private Button _AddCardOK;

        /// <summary>
        /// Replacing the button moves the Click handler from the old instance to the new one, so
        /// exactly one subscription stays live. InitializeComponent writes the backing field
        /// directly and wires the handler itself.
        /// </summary>
        internal Button AddCardOK
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _AddCardOK;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_AddCardOK != null)
                {
                    _AddCardOK.Click -= SendButton_Click;
                }

                _AddCardOK = value;
                if (_AddCardOK != null)
                {
                    _AddCardOK.Click += SendButton_Click;
                }
            }
        }

        private TextBox _Email;

        /// <summary>
        /// Same handler-moving pattern as AddCardOK, for TextChanged, which drives the Send
        /// button's enabled state.
        /// </summary>
        internal TextBox Email
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Email;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Email != null)
                {
                    _Email.TextChanged -= CardID_TextChanged;
                }

                _Email = value;
                if (_Email != null)
                {
                    _Email.TextChanged += CardID_TextChanged;
                }
            }
        }

        private Label Label2;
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
                    _Cancel.Click -= CancelButton_Click;
                }

                _Cancel = value;
                if (_Cancel != null)
                {
                    _Cancel.Click += CancelButton_Click;
                }
            }
        }

        // Required by the Windows Form Designer

        private readonly System.ComponentModel.IContainer components;
        /// <summary>
        /// Holds "OK" or "Cancel" once a button has closed the form; callers test it to tell a send
        /// from an abort.
        /// </summary>
        public string ButtonClicked;

        // NOTE: The following procedure is required by the Windows Form Designer
        // It can be modified using the Windows Form Designer.  
        // Do not modify it using the code editor.
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(EmailTestSendTo));
            this._Email = new System.Windows.Forms.TextBox();
            this._Email.TextChanged += new System.EventHandler(this.CardID_TextChanged);
            this.Label1 = new System.Windows.Forms.Label();
            this._AddCardOK = new System.Windows.Forms.Button();
            this._AddCardOK.Click += new System.EventHandler(this.SendButton_Click);
            this._Cancel = new System.Windows.Forms.Button();
            this._Cancel.Click += new System.EventHandler(this.CancelButton_Click);
            this.Label2 = new System.Windows.Forms.Label();
            this.SuspendLayout();
            //
            //_Email
            //
            this._Email.Location = new System.Drawing.Point(8, 24);
            this._Email.MaxLength = 500;
            this._Email.Name = "_Email";
            this._Email.Size = new System.Drawing.Size(176, 20);
            this._Email.TabIndex = 0;
            //
            //Label1
            //
            this.Label1.Location = new System.Drawing.Point(8, 9);
            this.Label1.Name = "Label1";
            this.Label1.Size = new System.Drawing.Size(161, 15);
            this.Label1.TabIndex = 1;
            this.Label1.Text = "Email Address of Recipient:";
            this.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            //
            //_AddCardOK
            //
            this._AddCardOK.Location = new System.Drawing.Point(120, 81);
            this._AddCardOK.Name = "_AddCardOK";
            this._AddCardOK.Size = new System.Drawing.Size(64, 24);
            this._AddCardOK.TabIndex = 3;
            this._AddCardOK.Text = "Send";
            //
            //_Cancel
            //
            this._Cancel.Location = new System.Drawing.Point(12, 81);
            this._Cancel.Name = "_Cancel";
            this._Cancel.Size = new System.Drawing.Size(64, 24);
            this._Cancel.TabIndex = 229;
            this._Cancel.Text = "Cancel";
            //
            //Label2
            //
            this.Label2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Label2.Location = new System.Drawing.Point(8, 47);
            this.Label2.Name = "Label2";
            this.Label2.Size = new System.Drawing.Size(161, 15);
            this.Label2.TabIndex = 230;
            this.Label2.Text = "(Use \";\" for multiple recipients.)";
            this.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            //
            //EmailTestSendTo
            //
            this.AcceptButton = this._AddCardOK;
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.ClientSize = new System.Drawing.Size(194, 112);
            this.ControlBox = false;
            this.Controls.Add(this.Label2);
            this.Controls.Add(this._Cancel);
            this.Controls.Add(this._AddCardOK);
            this.Controls.Add(this.Label1);
            this.Controls.Add(this._Email);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            this.Icon = ((System.Drawing.Icon)resources.GetObject("$this.Icon"));
            this.Name = "EmailTestSendTo";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Send Test Email";
            this.TopMost = true;
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private void AddCard_Load(object sender, EventArgs e)
        {
            // Starts disabled because the box is cleared on load; CardID_TextChanged enables it
            // once text appears.
            AddCardOK.Enabled = false;

            Global.InactivityTimer = 0;

            Email.Text = "";
            Email.Focus();
        }

        /// <summary>
        /// Trimmed recipient text, set only by Send; entries are separated by ";" as the label
        /// shows and are passed on unsplit.
        /// </summary>
        public string EmailAddress;
        private void SendButton_Click(object sender, EventArgs e)
        {
            ButtonClicked = "OK";

            // Whitespace-only input still enables Send, because the enable check tests only for an
            // empty string; e.g. "  " yields an EmailAddress of "".
            EmailAddress = Email.Text.Trim();

            Close();
        }

        private void CardID_TextChanged(object sender, EventArgs e)
        {
            // Enter is bound to Send through AcceptButton, so keeping the button disabled on empty
            // text also stops Enter from submitting nothing.
            if (string.IsNullOrEmpty(Email.Text))
                AddCardOK.Enabled = false;
            else
            {
                AddCardOK.Enabled = true;
            }
        }

        private void AddCard_Activated(object sender, EventArgs e)
        {
            // restore to original state when Form is activated.

            Email.Text = "";
            // Clearing a non-empty box raises TextChanged, which disables Send again, so each
            // activation starts from a blank entry.
            Email.Focus();
        }

        private void AddCard_MouseMove(object sender, MouseEventArgs e)
        {
            Global.InactivityTimer = 0;
        }

        private void CancelButton_Click(object sender, EventArgs e)
        {
            ButtonClicked = "Cancel";
            Close();
        }
    }
} // namespace end
