using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Net.Sockets;
using System.Data;
using Microsoft.VisualBasic;
using System.Drawing;
using System.Windows.Forms;
using System.Text;
using System.Runtime;
using System.Runtime.CompilerServices;

namespace DalvaNix
{
    public class OrderCardsForm : Form
    {
        private TextBox _Organization;
        private Label Label3;
        private TextBox TextBox2;
        private TextBox _ContactName;
        private TextBox _Phone;
        private TextBox _Notes;
        private Label Label4;
        private Label Label5;
        private Label Label6;
        private TextBox _Email;
        private Label Label7;
        private readonly IContainer components;
        private Button _OKButton;
        private Label Label1;
        private Label Label2;
        private TextBox _StartingCardID;
        private TextBox _CardQuantity;
        private Button _Cancel;

        public OrderCardsForm()
        {
            Load += new EventHandler(OrderCards_Load);
            InitializeComponent();
        }

        internal TextBox Organization
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Organization;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Organization != null)
                {
                    _Organization.KeyPress -= Organization_KeyPress;
                }

                _Organization = value;
                if (_Organization != null)
                {
                    _Organization.KeyPress += Organization_KeyPress;
                }
            }
        }

        internal TextBox ContactName
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _ContactName;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_ContactName != null)
                {
                    _ContactName.KeyPress -= ContactName_KeyPress;
                }

                _ContactName = value;
                if (_ContactName != null)
                {
                    _ContactName.KeyPress += ContactName_KeyPress;
                }
            }
        }

        internal TextBox Phone
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Phone;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Phone != null)
                {
                    _Phone.KeyPress -= Phone_KeyPress;
                }

                _Phone = value;
                if (_Phone != null)
                {
                    _Phone.KeyPress += Phone_KeyPress;
                }
            }
        }

        internal TextBox Notes
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Notes;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Notes != null)
                {
                    _Notes.KeyPress -= Notes_KeyPress;
                }

                _Notes = value;
                if (_Notes != null)
                {
                    _Notes.KeyPress += Notes_KeyPress;
                }
            }
        }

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
                    _Email.KeyPress -= Email_KeyPress;
                }

                _Email = value;
                if (_Email != null)
                {
                    _Email.KeyPress += Email_KeyPress;
                }
            }
        }

        // Form overrides dispose to clean up the component list.
        [DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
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
                if (_OKButton != null)
                {
                    _OKButton.Click -= SendRequest_Click;
                }

                _OKButton = value;
                if (_OKButton != null)
                {
                    _OKButton.Click += SendRequest_Click;
                }
            }
        }

        internal TextBox StartingCardID
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _StartingCardID;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_StartingCardID != null)
                {
                    _StartingCardID.KeyPress -= StartingCardID_KeyPress;
                }

                _StartingCardID = value;
                if (_StartingCardID != null)
                {
                    _StartingCardID.KeyPress += StartingCardID_KeyPress;
                }
            }
        }

        internal TextBox CardQuantity
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _CardQuantity;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_CardQuantity != null)
                {
                    _CardQuantity.KeyPress -= CardQuantity_KeyPress;
                }

                _CardQuantity = value;
                if (_CardQuantity != null)
                {
                    _CardQuantity.KeyPress += CardQuantity_KeyPress;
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
                    _Cancel.Click -= Cancel_Click;
                }

                _Cancel = value;
                if (_Cancel != null)
                {
                    _Cancel.Click += Cancel_Click;
                }
            }
        }

        // NOTE: The following procedure is required by the Windows Form Designer
        // It can be modified using the Windows Form Designer.  
        // Do not modify it using the code editor.
        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            var resources = new System.ComponentModel.ComponentResourceManager(typeof(OrderCardsForm));
            _OKButton = new Button();
            _OKButton.Click += new EventHandler(SendRequest_Click);
            Label1 = new Label();
            Label2 = new Label();
            _StartingCardID = new TextBox();
            _StartingCardID.KeyPress += new KeyPressEventHandler(StartingCardID_KeyPress);
            _CardQuantity = new TextBox();
            _CardQuantity.KeyPress += new KeyPressEventHandler(CardQuantity_KeyPress);
            _Cancel = new Button();
            _Cancel.Click += new EventHandler(Cancel_Click);
            _Organization = new TextBox();
            _Organization.KeyPress += new KeyPressEventHandler(Organization_KeyPress);
            Label3 = new Label();
            TextBox2 = new TextBox();
            _ContactName = new TextBox();
            _ContactName.KeyPress += new KeyPressEventHandler(ContactName_KeyPress);
            _Phone = new TextBox();
            _Phone.KeyPress += new KeyPressEventHandler(Phone_KeyPress);
            _Notes = new TextBox();
            _Notes.KeyPress += new KeyPressEventHandler(Notes_KeyPress);
            Label4 = new Label();
            Label5 = new Label();
            Label6 = new Label();
            _Email = new TextBox();
            _Email.KeyPress += new KeyPressEventHandler(Email_KeyPress);
            Label7 = new Label();
            SuspendLayout();
            // 
            // _OKButton
            // 
            _OKButton.Location = new Point(388, 480);
            _OKButton.Name = "_OKButton";
            _OKButton.Size = new Size(160, 24);
            _OKButton.TabIndex = 7;
            _OKButton.Text = "Send Request";
            // 
            // Label1
            // 
            Label1.Location = new Point(16, 15);
            Label1.Name = "Label1";
            Label1.Size = new Size(176, 16);
            Label1.TabIndex = 15;
            Label1.Text = "Starting Card/Fob ID";
            // 
            // Label2
            // 
            Label2.Location = new Point(16, 63);
            Label2.Name = "Label2";
            Label2.Size = new Size(168, 16);
            Label2.TabIndex = 16;
            Label2.Text = "Quantity of Cards or Fobs";
            // 
            // _StartingCardID
            // 
            _StartingCardID.Location = new Point(16, 32);
            _StartingCardID.MaxLength = 15;
            _StartingCardID.Name = "_StartingCardID";
            _StartingCardID.Size = new Size(176, 20);
            _StartingCardID.TabIndex = 0;
            // 
            // _CardQuantity
            // 
            _CardQuantity.Location = new Point(16, 80);
            _CardQuantity.MaxLength = 15;
            _CardQuantity.Name = "_CardQuantity";
            _CardQuantity.Size = new Size(176, 20);
            _CardQuantity.TabIndex = 1;
            // 
            // _Cancel
            // 
            _Cancel.Location = new Point(302, 480);
            _Cancel.Name = "_Cancel";
            _Cancel.Size = new Size(80, 24);
            _Cancel.TabIndex = 8;
            _Cancel.Text = "Cancel";
            // 
            // _Organization
            // 
            _Organization.Location = new Point(16, 128);
            _Organization.MaxLength = 100;
            _Organization.Name = "_Organization";
            _Organization.Size = new Size(532, 20);
            _Organization.TabIndex = 2;
            // 
            // Label3
            // 
            Label3.Location = new Point(16, 111);
            Label3.Name = "Label3";
            Label3.Size = new Size(168, 16);
            Label3.TabIndex = 236;
            Label3.Text = "Your Organization Name";
            // 
            // TextBox2
            // 
            TextBox2.BorderStyle = BorderStyle.None;
            TextBox2.Location = new Point(220, 30);
            TextBox2.Multiline = true;
            TextBox2.Name = "TextBox2";
            TextBox2.ReadOnly = true;
            TextBox2.Size = new Size(317, 92);
            TextBox2.TabIndex = 237;
            TextBox2.Text = resources.GetString("TextBox2.Text");
            // 
            // _ContactName
            // 
            _ContactName.Location = new Point(16, 172);
            _ContactName.MaxLength = 100;
            _ContactName.Name = "_ContactName";
            _ContactName.Size = new Size(532, 20);
            _ContactName.TabIndex = 3;
            // 
            // _Phone
            // 
            _Phone.Location = new Point(16, 216);
            _Phone.MaxLength = 100;
            _Phone.Name = "_Phone";
            _Phone.Size = new Size(280, 20);
            _Phone.TabIndex = 4;
            // 
            // _Notes
            // 
            _Notes.Location = new Point(16, 307);
            _Notes.MaxLength = 500;
            _Notes.Multiline = true;
            _Notes.Name = "_Notes";
            _Notes.Size = new Size(532, 164);
            _Notes.TabIndex = 6;
            // 
            // Label4
            // 
            Label4.Location = new Point(16, 155);
            Label4.Name = "Label4";
            Label4.Size = new Size(168, 16);
            Label4.TabIndex = 241;
            Label4.Text = "Your Name";
            // 
            // Label5
            // 
            Label5.Location = new Point(16, 199);
            Label5.Name = "Label5";
            Label5.Size = new Size(168, 16);
            Label5.TabIndex = 242;
            Label5.Text = "Phone Number";
            // 
            // Label6
            // 
            Label6.Location = new Point(16, 241);
            Label6.Name = "Label6";
            Label6.Size = new Size(168, 16);
            Label6.TabIndex = 244;
            Label6.Text = "Email";
            // 
            // _Email
            // 
            _Email.Location = new Point(16, 258);
            _Email.MaxLength = 100;
            _Email.Name = "_Email";
            _Email.Size = new Size(532, 20);
            _Email.TabIndex = 5;
            // 
            // Label7
            // 
            Label7.Location = new Point(16, 287);
            Label7.Name = "Label7";
            Label7.Size = new Size(489, 19);
            Label7.TabIndex = 245;
            Label7.Text = "Part number  inforormation and optional order notes";
            // 
            // OrderCardsForm
            // 
            AutoScaleBaseSize = new Size(5, 13);
            ClientSize = new Size(560, 520);
            ControlBox = false;
            Controls.Add(Label7);
            Controls.Add(Label6);
            Controls.Add(_Email);
            Controls.Add(Label5);
            Controls.Add(Label4);
            Controls.Add(_Notes);
            Controls.Add(_Phone);
            Controls.Add(_ContactName);
            Controls.Add(TextBox2);
            Controls.Add(Label3);
            Controls.Add(_Organization);
            Controls.Add(_Cancel);
            Controls.Add(_CardQuantity);
            Controls.Add(_StartingCardID);
            Controls.Add(Label2);
            Controls.Add(Label1);
            Controls.Add(_OKButton);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            Name = "OrderCardsForm";
            StartPosition = FormStartPosition.CenterScreen;
            Text = "Order Cards, Fobs or Wafers";
            ResumeLayout(false);
            PerformLayout();
        }

        private void OrderCards_Load(object sender, EventArgs e)
        {
            Global.InactivityTimer = 0;
        }

        private void SendRequest_Click(object sender, EventArgs e)
        {
            var urlstring = new StringBuilder();

            urlstring.Append("Starting ID:%20" + Uri.EscapeDataString(StartingCardID.Text.Trim()) + "%0D%0A");
            urlstring.Append("Quantity:%20" + Uri.EscapeDataString(CardQuantity.Text.Trim()) + "%0D%0A");
            urlstring.Append("Organization:%20" + Uri.EscapeDataString(Organization.Text.Trim()) + "%0D%0A");
            urlstring.Append("Name:%20" + Uri.EscapeDataString(ContactName.Text.Trim()) + "%0D%0A");
            urlstring.Append("Phone:%20" + Uri.EscapeDataString(Phone.Text.Trim()) + "%0D%0A");
            urlstring.Append("Email:%20" + Uri.EscapeDataString(Email.Text.Trim()) + "%0D%0A");
            urlstring.Append("Notes:%20" + Uri.EscapeDataString(Notes.Text.Trim()) + "%0D%0A");

            try
            {
                var processStartInfo = new ProcessStartInfo();
                processStartInfo.FileName = "mailto:sales@vendor.example?subject=TORRELIO%20Credential%20Order%20Request&body=" + urlstring.ToString();
                NativeMethods.OpenDocument(processStartInfo.FileName);
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly);
            }

            Close();
        }

        private void Cancel_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void CardQuantity_KeyPress(object sender, KeyPressEventArgs e)
        {
            if (Strings.AscW(e.KeyChar) >= 48 & Strings.AscW(e.KeyChar) <= 57 | Strings.AscW(e.KeyChar) == 8)
            {
                e.Handled = false;
            }
            else
            {
                e.Handled = true;
            }
        }

        private void StartingCardID_KeyPress(object sender, KeyPressEventArgs e)
        {
            if (Strings.AscW(e.KeyChar) != 37)
            {
                e.Handled = false;
            }
            else
            {
                e.Handled = true;
            }
        }

        private void Organization_KeyPress(object sender, KeyPressEventArgs e)
        {
            if (Strings.AscW(e.KeyChar) != 37)
            {
                e.Handled = false;
            }
            else
            {
                e.Handled = true;
            }
        }

        private void ContactName_KeyPress(object sender, KeyPressEventArgs e)
        {
            if (Strings.AscW(e.KeyChar) != 37)
            {
                e.Handled = false;
            }
            else
            {
                e.Handled = true;
            }
        }

        private void Phone_KeyPress(object sender, KeyPressEventArgs e)
        {
            if (Strings.AscW(e.KeyChar) != 37)
            {
                e.Handled = false;
            }
            else
            {
                e.Handled = true;
            }
        }

        private void Email_KeyPress(object sender, KeyPressEventArgs e)
        {
            if (Strings.AscW(e.KeyChar) != 37)
            {
                e.Handled = false;
            }
            else
            {
                e.Handled = true;
            }
        }

        private void Notes_KeyPress(object sender, KeyPressEventArgs e)
        {
            if (Strings.AscW(e.KeyChar) != 37)
            {
                e.Handled = false;
            }
            else
            {
                e.Handled = true;
            }
        }
    }
}
