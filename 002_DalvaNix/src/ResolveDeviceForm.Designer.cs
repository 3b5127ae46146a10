using System;
using Microsoft.CSharp;
using Microsoft.VisualBasic.CompilerServices;
using Microsoft.VisualBasic;
using System.Diagnostics;
namespace DalvaNix
{
    [Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    public partial class ResolveDeviceForm : System.Windows.Forms.Form
    {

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

        // Required by the Windows Form Designer
        private System.ComponentModel.IContainer components;

        private System.Windows.Forms.Button _Button1;

        internal System.Windows.Forms.Button Button1
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _Button1;
            }
            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_Button1 != null)
                {
                    _Button1.Click -= Button1_Click;
                }

                _Button1 = value;
                if (_Button1 != null)
                {
                    _Button1.Click += Button1_Click;
                }
            }
        }

        private System.Windows.Forms.Button _OKButton;

        internal System.Windows.Forms.Button OKButton
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _OKButton;
            }
            [System.Diagnostics.DebuggerNonUserCode()]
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

        private System.Windows.Forms.GroupBox ConnectionProperties;
        private System.Windows.Forms.TextBox DevicePass;
        private System.Windows.Forms.Label DevicePassword;
        private System.Windows.Forms.TextBox MACAdd;
        private System.Windows.Forms.Label Label1;
        private System.Windows.Forms.TextBox CurrentIPAddress;
        private System.Windows.Forms.Label CurrentIP;
        private System.Windows.Forms.Label Label2;

        private System.Windows.Forms.TextBox _IP4;

        internal System.Windows.Forms.TextBox IP4
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _IP4;
            }
            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_IP4 != null)
                {
                    _IP4.TextChanged -= IP4_TextChanged;
                    _IP4.KeyPress -= IP4_KeyPress;
                }

                _IP4 = value;
                if (_IP4 != null)
                {
                    _IP4.TextChanged += IP4_TextChanged;
                    _IP4.KeyPress += IP4_KeyPress;
                }
            }
        }

        private System.Windows.Forms.Label Dot3;

        private System.Windows.Forms.TextBox _IP3;

        internal System.Windows.Forms.TextBox IP3
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _IP3;
            }
            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_IP3 != null)
                {
                    _IP3.TextChanged -= IP3_TextChanged;
                    _IP3.KeyPress -= IP3_KeyPress;
                }

                _IP3 = value;
                if (_IP3 != null)
                {
                    _IP3.TextChanged += IP3_TextChanged;
                    _IP3.KeyPress += IP3_KeyPress;
                }
            }
        }

        private System.Windows.Forms.Label Dot2;

        private System.Windows.Forms.TextBox _IP2;

        internal System.Windows.Forms.TextBox IP2
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _IP2;
            }
            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_IP2 != null)
                {
                    _IP2.TextChanged -= IP2_TextChanged;
                    _IP2.KeyPress -= IP2_KeyPress;
                }

                _IP2 = value;
                if (_IP2 != null)
                {
                    _IP2.TextChanged += IP2_TextChanged;
                    _IP2.KeyPress += IP2_KeyPress;
                }
            }
        }

        private System.Windows.Forms.Label IPAddressLabel;

        private System.Windows.Forms.TextBox _IP1;

        internal System.Windows.Forms.TextBox IP1
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _IP1;
            }
            [System.Diagnostics.DebuggerNonUserCode()]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_IP1 != null)
                {
                    _IP1.TextChanged -= IP1_TextChanged;
                    _IP1.KeyPress -= IP1_KeyPress;
                }

                _IP1 = value;
                if (_IP1 != null)
                {
                    _IP1.TextChanged += IP1_TextChanged;
                    _IP1.KeyPress += IP1_KeyPress;
                }
            }
        }

        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ResolveDeviceForm));
            _Button1 = new System.Windows.Forms.Button();
            _Button1.Click += new EventHandler(Button1_Click);
            _OKButton = new System.Windows.Forms.Button();
            _OKButton.Click += new EventHandler(OKButton_Click);
            ConnectionProperties = new System.Windows.Forms.GroupBox();
            _IP2 = new System.Windows.Forms.TextBox();
            _IP2.TextChanged += new EventHandler(IP2_TextChanged);
            _IP2.KeyPress += new System.Windows.Forms.KeyPressEventHandler(IP2_KeyPress);
            CurrentIPAddress = new System.Windows.Forms.TextBox();
            CurrentIP = new System.Windows.Forms.Label();
            MACAdd = new System.Windows.Forms.TextBox();
            Label1 = new System.Windows.Forms.Label();
            DevicePass = new System.Windows.Forms.TextBox();
            DevicePassword = new System.Windows.Forms.Label();
            _IP4 = new System.Windows.Forms.TextBox();
            _IP4.TextChanged += new EventHandler(IP4_TextChanged);
            _IP4.KeyPress += new System.Windows.Forms.KeyPressEventHandler(IP4_KeyPress);
            _IP3 = new System.Windows.Forms.TextBox();
            _IP3.TextChanged += new EventHandler(IP3_TextChanged);
            _IP3.KeyPress += new System.Windows.Forms.KeyPressEventHandler(IP3_KeyPress);
            IPAddressLabel = new System.Windows.Forms.Label();
            Dot2 = new System.Windows.Forms.Label();
            _IP1 = new System.Windows.Forms.TextBox();
            _IP1.TextChanged += new EventHandler(IP1_TextChanged);
            _IP1.KeyPress += new System.Windows.Forms.KeyPressEventHandler(IP1_KeyPress);
            Dot3 = new System.Windows.Forms.Label();
            Label2 = new System.Windows.Forms.Label();
            ConnectionProperties.SuspendLayout();
            SuspendLayout();
            // 
            // Button1
            // 
            _Button1.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            _Button1.Location = new System.Drawing.Point(258, 203);
            _Button1.Name = "_Button1";
            _Button1.Size = new System.Drawing.Size(80, 24);
            _Button1.TabIndex = 12;
            _Button1.Text = "Cancel";
            // 
            // OKButton
            // 
            _OKButton.Location = new System.Drawing.Point(344, 203);
            _OKButton.Name = "_OKButton";
            _OKButton.Size = new System.Drawing.Size(80, 24);
            _OKButton.TabIndex = 11;
            _OKButton.Text = "Set Device";
            // 
            // ConnectionProperties
            // 
            ConnectionProperties.Controls.Add(_IP2);
            ConnectionProperties.Controls.Add(CurrentIPAddress);
            ConnectionProperties.Controls.Add(CurrentIP);
            ConnectionProperties.Controls.Add(MACAdd);
            ConnectionProperties.Controls.Add(Label1);
            ConnectionProperties.Controls.Add(DevicePass);
            ConnectionProperties.Controls.Add(DevicePassword);
            ConnectionProperties.Controls.Add(_IP4);
            ConnectionProperties.Controls.Add(_IP3);
            ConnectionProperties.Controls.Add(IPAddressLabel);
            ConnectionProperties.Controls.Add(Dot2);
            ConnectionProperties.Controls.Add(_IP1);
            ConnectionProperties.Controls.Add(Dot3);
            ConnectionProperties.Controls.Add(Label2);
            ConnectionProperties.Location = new System.Drawing.Point(12, 12);
            ConnectionProperties.Name = "ConnectionProperties";
            ConnectionProperties.Size = new System.Drawing.Size(412, 185);
            ConnectionProperties.TabIndex = 16;
            ConnectionProperties.TabStop = false;
            ConnectionProperties.Text = "Device TCP/IP Properties";
            // 
            // _IP2
            // 
            _IP2.Location = new System.Drawing.Point(181, 111);
            _IP2.MaxLength = 3;
            _IP2.Name = "_IP2";
            _IP2.Size = new System.Drawing.Size(40, 20);
            _IP2.TabIndex = 2;
            _IP2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // CurrentIPAddress
            // 
            CurrentIPAddress.Location = new System.Drawing.Point(131, 62);
            CurrentIPAddress.MaxLength = 5;
            CurrentIPAddress.Name = "CurrentIPAddress";
            CurrentIPAddress.ReadOnly = true;
            CurrentIPAddress.Size = new System.Drawing.Size(184, 20);
            CurrentIPAddress.TabIndex = 21;
            CurrentIPAddress.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // CurrentIP
            // 
            CurrentIP.Location = new System.Drawing.Point(9, 61);
            CurrentIP.Name = "CurrentIP";
            CurrentIP.Size = new System.Drawing.Size(116, 18);
            CurrentIP.TabIndex = 20;
            CurrentIP.Text = "Current IP Address";
            CurrentIP.TextAlign = System.Drawing.ContentAlignment.BottomRight;
            // 
            // MACAdd
            // 
            MACAdd.Location = new System.Drawing.Point(131, 27);
            MACAdd.MaxLength = 5;
            MACAdd.Name = "MACAdd";
            MACAdd.ReadOnly = true;
            MACAdd.Size = new System.Drawing.Size(184, 20);
            MACAdd.TabIndex = 19;
            MACAdd.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // Label1
            // 
            Label1.Location = new System.Drawing.Point(9, 26);
            Label1.Name = "Label1";
            Label1.Size = new System.Drawing.Size(116, 18);
            Label1.TabIndex = 18;
            Label1.Text = "MAC Address";
            Label1.TextAlign = System.Drawing.ContentAlignment.BottomRight;
            // 
            // DevicePass
            // 
            DevicePass.Location = new System.Drawing.Point(133, 144);
            DevicePass.MaxLength = 5;
            DevicePass.Name = "DevicePass";
            DevicePass.PasswordChar = '*';
            DevicePass.Size = new System.Drawing.Size(88, 20);
            DevicePass.TabIndex = 17;
            DevicePass.Text = "11111";
            DevicePass.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // DevicePassword
            // 
            DevicePassword.Location = new System.Drawing.Point(6, 144);
            DevicePassword.Name = "DevicePassword";
            DevicePassword.Size = new System.Drawing.Size(119, 17);
            DevicePassword.TabIndex = 16;
            DevicePassword.Text = "Device Password";
            DevicePassword.TextAlign = System.Drawing.ContentAlignment.BottomRight;
            // 
            // IP4
            // 
            _IP4.Location = new System.Drawing.Point(279, 111);
            _IP4.MaxLength = 3;
            _IP4.Name = "_IP4";
            _IP4.Size = new System.Drawing.Size(40, 20);
            _IP4.TabIndex = 4;
            _IP4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // IP3
            // 
            _IP3.Location = new System.Drawing.Point(231, 111);
            _IP3.MaxLength = 3;
            _IP3.Name = "_IP3";
            _IP3.Size = new System.Drawing.Size(40, 20);
            _IP3.TabIndex = 3;
            _IP3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // IPAddressLabel
            // 
            IPAddressLabel.Location = new System.Drawing.Point(9, 109);
            IPAddressLabel.Name = "IPAddressLabel";
            IPAddressLabel.Size = new System.Drawing.Size(116, 18);
            IPAddressLabel.TabIndex = 3;
            IPAddressLabel.Text = "New IP Address";
            IPAddressLabel.TextAlign = System.Drawing.ContentAlignment.BottomRight;
            // 
            // Dot2
            // 
            Dot2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25f, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, 0);
            Dot2.Location = new System.Drawing.Point(221, 117);
            Dot2.Name = "Dot2";
            Dot2.Size = new System.Drawing.Size(16, 26);
            Dot2.TabIndex = 10;
            Dot2.Text = ".";
            // 
            // IP1
            // 
            _IP1.Location = new System.Drawing.Point(131, 111);
            _IP1.MaxLength = 3;
            _IP1.Name = "_IP1";
            _IP1.Size = new System.Drawing.Size(40, 20);
            _IP1.TabIndex = 1;
            _IP1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // Dot3
            // 
            Dot3.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25f, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, 0);
            Dot3.Location = new System.Drawing.Point(269, 117);
            Dot3.Name = "Dot3";
            Dot3.Size = new System.Drawing.Size(16, 26);
            Dot3.TabIndex = 11;
            Dot3.Text = ".";
            // 
            // Label2
            // 
            Label2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25f, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, 0);
            Label2.Location = new System.Drawing.Point(171, 117);
            Label2.Name = "Label2";
            Label2.Size = new System.Drawing.Size(16, 26);
            Label2.TabIndex = 22;
            Label2.Text = ".";
            // 
            // ResolveDeviceForm
            // 
            AcceptButton = _OKButton;
            AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            CancelButton = _Button1;
            ClientSize = new System.Drawing.Size(436, 240);
            ControlBox = false;
            Controls.Add(ConnectionProperties);
            Controls.Add(_Button1);
            Controls.Add(_OKButton);
            FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            Icon = (System.Drawing.Icon)resources.GetObject("$this.Icon");
            Name = "ResolveDeviceForm";
            StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            Text = "Change Device IP Address";
            ConnectionProperties.ResumeLayout(false);
            ConnectionProperties.PerformLayout();
            ResumeLayout(false);
        }
    }
}
