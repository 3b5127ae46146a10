/*
 * A dialog that collects one credential ID and can left-pad it with zeros to a saved digit count.
 * Load clears the ID and reads the padding settings through ParameterHandler. OK checks the count,
 * pads the ID and saves the settings back. The caller reads ButtonClicked and CardID.Text after
 * the form closes. Mouse movement and loading reset Global.InactivityTimer.
 */
#pragma warning disable IDE1006

using System;
using System.Runtime.CompilerServices;
using System.Security.Cryptography;
using System.Globalization;
using Microsoft.VisualBasic;

namespace DalvaNix
{
    public class AddCard : System.Windows.Forms.Form
    {
        /// <summary>
        /// Set to "OK" or "Cancel" just before Close; it stays null if the form closes another way.
        /// </summary>
        public string ButtonClicked;
        private System.ComponentModel.IContainer components = null;
        internal System.Windows.Forms.Button AddCardOK;
        internal System.Windows.Forms.TextBox CardID;
        private System.Windows.Forms.GroupBox GroupBox1;
        private System.Windows.Forms.Label DigitLengthLabel;
        internal System.Windows.Forms.TextBox DigitLength;
        internal System.Windows.Forms.CheckBox UniformIDLength;
        private System.Windows.Forms.GroupBox CardIDGroupBox;
        internal System.Windows.Forms.Button Cancel;

        public AddCard()
        {
            this.MouseMove += new System.Windows.Forms.MouseEventHandler(AddCard_MouseMove);
            Activated += new System.EventHandler(AddCard_Activated);
            Load += new System.EventHandler(AddCard_Load);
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

        [System.Diagnostics.DebuggerStepThrough]
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(AddCard));
            CardID = new System.Windows.Forms.TextBox();
            AddCardOK = new System.Windows.Forms.Button();
            Cancel = new System.Windows.Forms.Button();
            GroupBox1 = new System.Windows.Forms.GroupBox();
            DigitLengthLabel = new System.Windows.Forms.Label();
            DigitLength = new System.Windows.Forms.TextBox();
            UniformIDLength = new System.Windows.Forms.CheckBox();
            CardIDGroupBox = new System.Windows.Forms.GroupBox();
            GroupBox1.SuspendLayout();
            CardIDGroupBox.SuspendLayout();
            this.SuspendLayout();
            // 
            // CardID
            // 
            CardID.Location = new System.Drawing.Point(6, 20);
            CardID.MaxLength = 40;
            CardID.Name = "_CardID";
            CardID.Size = new System.Drawing.Size(244, 20);
            CardID.TabIndex = 0;
            CardID.TextChanged += new System.EventHandler(CardID_TextChanged);
            // 
            // AddCardOK
            // 
            AddCardOK.Location = new System.Drawing.Point(186, 46);
            AddCardOK.Name = "_AddCardOK";
            AddCardOK.Size = new System.Drawing.Size(64, 24);
            AddCardOK.TabIndex = 3;
            AddCardOK.Text = "OK";
            AddCardOK.Click += new System.EventHandler(AddCardOK_Click);
            // 
            // Cancel
            // 
            Cancel.Location = new System.Drawing.Point(116, 46);
            Cancel.Name = "_Cancel";
            Cancel.Size = new System.Drawing.Size(64, 24);
            Cancel.TabIndex = 229;
            Cancel.Text = "Cancel";
            Cancel.Click += new System.EventHandler(CancelButton_Click);
            // 
            // GroupBox1
            // 
            GroupBox1.Controls.Add(DigitLengthLabel);
            GroupBox1.Controls.Add(DigitLength);
            GroupBox1.Controls.Add(UniformIDLength);
            GroupBox1.Location = new System.Drawing.Point(12, 99);
            GroupBox1.Name = "GroupBox1";
            GroupBox1.Size = new System.Drawing.Size(258, 84);
            GroupBox1.TabIndex = 239;
            GroupBox1.TabStop = false;
            GroupBox1.Text = "Digit Padding";
            // 
            // DigitLengthLabel
            // 
            DigitLengthLabel.Enabled = false;
            DigitLengthLabel.Location = new System.Drawing.Point(29, 42);
            DigitLengthLabel.Name = "DigitLengthLabel";
            DigitLengthLabel.Size = new System.Drawing.Size(98, 24);
            DigitLengthLabel.TabIndex = 237;
            DigitLengthLabel.Text = "Digit Length of ID:";
            DigitLengthLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // DigitLength
            // 
            DigitLength.Enabled = false;
            DigitLength.Location = new System.Drawing.Point(133, 46);
            DigitLength.MaxLength = 2;
            DigitLength.Name = "_DigitLength";
            DigitLength.Size = new System.Drawing.Size(24, 20);
            DigitLength.TabIndex = 236;
            DigitLength.Text = "5";
            DigitLength.KeyPress += new System.Windows.Forms.KeyPressEventHandler(DigitLength_KeyPress);
            // 
            // UniformIDLength
            // 
            UniformIDLength.Location = new System.Drawing.Point(12, 19);
            UniformIDLength.Name = "_UniformIDLength";
            UniformIDLength.Size = new System.Drawing.Size(238, 21);
            UniformIDLength.TabIndex = 235;
            UniformIDLength.Text = "Add zeros to make ID uniform in digit length.";
            UniformIDLength.CheckedChanged += new System.EventHandler(UniformIDLength_CheckedChanged);
            // 
            // CardIDGroupBox
            // 
            CardIDGroupBox.Controls.Add(CardID);
            CardIDGroupBox.Controls.Add(Cancel);
            CardIDGroupBox.Controls.Add(AddCardOK);
            CardIDGroupBox.Location = new System.Drawing.Point(12, 9);
            CardIDGroupBox.Name = "CardIDGroupBox";
            CardIDGroupBox.Size = new System.Drawing.Size(258, 84);
            CardIDGroupBox.TabIndex = 240;
            CardIDGroupBox.TabStop = false;
            CardIDGroupBox.Text = "Credential ID";
            // 
            // AddCard
            // 
            AcceptButton = AddCardOK;
            AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            ClientSize = new System.Drawing.Size(284, 197);
            ControlBox = false;
            this.Controls.Add(CardIDGroupBox);
            this.Controls.Add(GroupBox1);
            FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            Icon = (System.Drawing.Icon)resources.GetObject("$this.Icon");
            this.Name = "AddCard";
            StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Add ID";
            TopMost = true;
            GroupBox1.ResumeLayout(false);
            GroupBox1.PerformLayout();
            CardIDGroupBox.ResumeLayout(false);
            CardIDGroupBox.PerformLayout();
            this.ResumeLayout(false);
        }

        /// <summary>
        /// OK starts disabled because CardID_TextChanged only re-enables it once the ID has text.
        /// LoadDefaultValues runs last, and setting the checkbox there also enables or disables the
        /// digit-length field.
        /// </summary>
        private void AddCard_Load(object sender, EventArgs e)
        {
            AddCardOK.Enabled = false;
            Global.InactivityTimer = 0;
            CardID.Text = "";
            CardID.Select();
            LoadDefaultValues();
        }
        private void AddCardOK_Click(object sender, EventArgs e)
        {
            int digitLength;
            // Blank or unparsable text gives 0, and PadLeft(0) leaves the ID unchanged. Only
            // values above 40, which is CardID.MaxLength, are rejected.
            if (!int.TryParse(DigitLength.Text, NumberStyles.AllowLeadingWhite | NumberStyles.AllowTrailingWhite, CultureInfo.InvariantCulture, out digitLength))
            {
                digitLength = 0;
            }
            if (digitLength > 40)
            {
                Microsoft.VisualBasic.Interaction.MsgBox("The number of digits in a Card ID must be less than or equal to 40 digits.", Microsoft.VisualBasic.MsgBoxStyle.Critical, "Too Many Digits");
                return;
            }
            ButtonClicked = "OK";
            if (UniformIDLength.Checked)
            {
                // For example, ID "1234" with length 8 becomes "00001234". An ID already longer
                // than the length is left as typed.
                CardID.Text = CardID.Text.PadLeft(digitLength, '0');
            }
            SaveDefaultValues();
            Close();
        }
        private void CardID_TextChanged(object sender, EventArgs e)
        {
            if (string.IsNullOrEmpty(CardID.Text))
            {
                AddCardOK.Enabled = false;
            }
            else
            {
                AddCardOK.Enabled = true;
            }
        }
        /// <summary>
        /// This runs each time the form becomes active, not only on first show, so any ID typed
        /// earlier is cleared.
        /// </summary>
        private void AddCard_Activated(object sender, EventArgs e)
        {
            CardID.Text = "";
            CardID.Focus();
        }
        private void AddCard_MouseMove(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            Global.InactivityTimer = 0;
        }
        private void CancelButton_Click(object sender, EventArgs e)
        {
            ButtonClicked = "Cancel";
            Close();
        }
        private void UniformIDLength_CheckedChanged(object sender, EventArgs e)
        {
            if (UniformIDLength.Checked)
            {
                DigitLength.Enabled = true;
                DigitLengthLabel.Enabled = true;
            }
            else
            {
                DigitLength.Enabled = false;
                DigitLengthLabel.Enabled = false;
            }
        }

        private void DigitLength_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
        {
            // The & binds tighter than the |, so this accepts the digit codes 48 to 57 ('0' to
            // '9') or backspace (8) and suppresses every other key.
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
        /// Any stored flag other than "true", in any letter case, unchecks padding. If reading
        /// throws, only the length falls back to 5 and the checkbox keeps whatever it had.
        /// </summary>
        public void LoadDefaultValues()
        {
            try
            {
                if (string.Equals(ParameterHandler.LoadParameter("AddCardPadZeros"), "TRUE", StringComparison.OrdinalIgnoreCase))
                {
                    UniformIDLength.Checked = true;
                }
                else
                {
                    UniformIDLength.Checked = false;
                }
                DigitLength.Text = ParameterHandler.LoadParameter("AddCardDigitLength");
            }
            catch (Exception)
            {
                DigitLength.Text = "5";
            }
        }

        /// <summary>
        /// "True" matches the case-insensitive check in LoadDefaultValues. The length is trimmed so
        /// the saved value parses cleanly next time.
        /// </summary>
        public void SaveDefaultValues()
        {
            string uniformChecked;
            if (UniformIDLength.Checked)
            {
                uniformChecked = "True";
            }
            else
            {
                uniformChecked = "False";
            }
            ParameterHandler.SaveParameter("AddCardPadZeros", uniformChecked);
            ParameterHandler.SaveParameter("AddCardDigitLength", DigitLength.Text.Trim());
        }
    }
}
