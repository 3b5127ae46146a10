/*
 * Shows a fixed-size dialog holding only an OK and a Cancel button, both of which simply close it.
 * Loading the form and moving the mouse over it both set Global.InactivityTimer to zero, so the
 * dialog returns no choice to its caller.
 */
using System;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace DalvaNix
{
    public class MessageFiltering : Form
    {

        /// <summary>Required designer variable.</summary>
        private readonly System.ComponentModel.IContainer components;
        private Button Button1;
        [AccessedThroughProperty("OKButton")]
        private Button _OKButton;

        public MessageFiltering() : base()
        {
            // Both handlers only zero the shared inactivity counter: once when the dialog opens
            // and again on every mouse move over the form's own surface.
            Load += AddRecurringHoliday_Load;
            base.MouseMove += MessageFiltering_MouseMove;

            // This call is required by the Windows Form Designer.
            InitializeComponent();
        }

        /// <summary>
    /// Clean up any resources being used.
    /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components is object)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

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
                // Removes OKButton_Click from the button being replaced before the new one is
                // hooked up, so a swapped-out button no longer closes this form and the new one is
                // wired once.
                if (_OKButton is object)
                {
                    _OKButton.Click -= OKButton_Click;
                }

                _OKButton = value;
                if (_OKButton is object)
                {
                    _OKButton.Click += OKButton_Click;
                }
            }
        }


        /// <summary>
        /// Click handlers are attached to the backing fields directly here rather than through the
        /// OKButton setter, so each button gets a single subscription; with ControlBox false the
        /// title bar has no close button.
        /// </summary>
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            var resources = new System.ComponentModel.ComponentResourceManager(typeof(MessageFiltering));
            Button1 = new Button();
            Button1.Click += Button1_Click;
            _OKButton = new Button() { Name = "_OKButton" };
            _OKButton.Click += OKButton_Click;
            SuspendLayout();
            // 
            // Button1
            // 
            Button1.Location = new Point(264, 208);
            Button1.Name = "Button1";
            Button1.Size = new Size(80, 24);
            Button1.TabIndex = 14;
            Button1.Text = "Cancel";
            // 
            // OKButton
            // 
            OKButton.Location = new Point(352, 208);
            OKButton.Name = "_OKButton";
            OKButton.Size = new Size(80, 24);
            OKButton.TabIndex = 13;
            OKButton.Text = "OK";
            // 
            // MessageFiltering
            // 
            AutoScaleBaseSize = new Size(5, 13);
            ClientSize = new Size(436, 241);
            ControlBox = false;
            Controls.Add(Button1);
            Controls.Add(OKButton);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            Icon = (Icon)resources.GetObject("$this.Icon");
            Name = "MessageFiltering";
            StartPosition = FormStartPosition.CenterScreen;
            Text = "Message Filtering";
            ResumeLayout(false);
        }

        private void AddRecurringHoliday_Load(object sender, EventArgs e)
        {
            Global.InactivityTimer = 0;
        }

        private void OKButton_Click(object sender, EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// Button1 is the button captioned Cancel; like OK it only closes the form and records
        /// nothing.
        /// </summary>
        private void Button1_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void MessageFiltering_MouseMove(object sender, MouseEventArgs e)
        {
            Global.InactivityTimer = 0;
        }
    }
}
