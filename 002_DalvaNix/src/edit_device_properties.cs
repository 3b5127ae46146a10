/*
 * A dialog that edits one device's stored name, address, port and, for device types "150" and
 * "160", an encryption password. On load it reads the current values through ServerDataAccess,
 * keyed by DeviceIDExternal, which the caller must set before the form is shown. The OK handler
 * validates the inputs, writes them back, sends command "103" through ServerCommunications and
 * sets ButtonSelected to "OK"; Cancel sets "CANCEL". The caller reads ButtonSelected after the
 * form closes. Loading and mouse movement both reset Global.InactivityTimer.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.CSharp;
using Microsoft.VisualBasic.CompilerServices;
using Microsoft.VisualBasic;
using System.Runtime.CompilerServices;

namespace DalvaNix
{	public class EditDeviceProperties: System.Windows.Forms.Form
	{
		
		#region  Windows Form Designer generated code 

		public EditDeviceProperties() : base()
		{
			// Load is wired before InitializeComponent, but it only fires when the form is first
			// shown, so the caller still has time to set DeviceIDExternal.
			Load += new System.EventHandler(EditNewDevice_Load);
			this.MouseMove += new System.Windows.Forms.MouseEventHandler(AddNewDevice_MouseMove);
			
			//This call is required by the Windows Form Designer.
			InitializeComponent();
		}
		
		//Form overrides dispose to clean up the component list.
		protected override void Dispose(bool disposing)
		{
			// Managed components are released only on an explicit Dispose call, not when disposing
			// is false.
			if (disposing)
			{
				if ((components != null))
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}
		
		//Required by the Windows Form Designer
		private readonly System.ComponentModel.IContainer components;
		private System.Windows.Forms.Button _OKButton;

		internal System.Windows.Forms.Button OKButton
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _OKButton;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				// Detaching from the old button before attaching to the new one keeps
				// OKButton_Click tied to just the current button. InitializeComponent sets
				// _OKButton directly and attaches the handler itself, so this setter only matters
				// for later assignments.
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

		private System.Windows.Forms.Label Label1;
		private System.Windows.Forms.GroupBox ConnectionProperties;
		private System.Windows.Forms.Button _QueryButton;

		internal System.Windows.Forms.Button QueryButton
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _QueryButton;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_QueryButton != null)
				{
					_QueryButton.Click -= QueryButton_Click;
				}
				_QueryButton = value;
				if (_QueryButton != null)
				{
					_QueryButton.Click += QueryButton_Click;
				}
			}
		}

		private System.Windows.Forms.TextBox EncryptionPassword;
		private System.Windows.Forms.Label CommLabel;
		private System.Windows.Forms.CheckBox _UseEncrypted;

		internal System.Windows.Forms.CheckBox UseEncrypted
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _UseEncrypted;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_UseEncrypted != null)
				{
					_UseEncrypted.CheckedChanged -= UseEncrypted_CheckedChanged;
				}
				_UseEncrypted = value;
				if (_UseEncrypted != null)
				{
					_UseEncrypted.CheckedChanged += UseEncrypted_CheckedChanged;
				}
			}
		}

		private System.Windows.Forms.TextBox IPName;
		private System.Windows.Forms.Label PortLabel;
		private System.Windows.Forms.TextBox _Port;

		internal System.Windows.Forms.TextBox Port
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _Port;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_Port != null)
				{
					_Port.KeyPress -= Port_KeyPress;
				}
				_Port = value;
				if (_Port != null)
				{
					_Port.KeyPress += Port_KeyPress;
				}
			}
		}

		private System.Windows.Forms.Label IPAddressLabel;
		private System.Windows.Forms.Button _Cancel;

		internal System.Windows.Forms.Button Cancel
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

		private System.Windows.Forms.TextBox DeviceName;
		//NOTE: The following procedure is required by the Windows Form Designer
		//It can be modified using the Windows Form Designer.  
		//Do not modify it using the code editor.
		[System.Diagnostics.DebuggerStepThrough()]private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(EditDeviceProperties));
			this._OKButton = new System.Windows.Forms.Button();
			this.Label1 = new System.Windows.Forms.Label();
			this.ConnectionProperties = new System.Windows.Forms.GroupBox();
			this.EncryptionPassword = new System.Windows.Forms.TextBox();
			this.CommLabel = new System.Windows.Forms.Label();
			this._UseEncrypted = new System.Windows.Forms.CheckBox();
			this.IPName = new System.Windows.Forms.TextBox();
			this.PortLabel = new System.Windows.Forms.Label();
			this._Port = new System.Windows.Forms.TextBox();
			this.IPAddressLabel = new System.Windows.Forms.Label();
			this._Cancel = new System.Windows.Forms.Button();
			this._QueryButton = new System.Windows.Forms.Button();
			this.DeviceName = new System.Windows.Forms.TextBox();
			this.ConnectionProperties.SuspendLayout();
			this.SuspendLayout();
			//
			//OKButton
			//
			this._OKButton.Location = new System.Drawing.Point(344, 273);
			this._OKButton.Name = "_OKButton";
			this._OKButton.Size = new System.Drawing.Size(80, 24);
			this._OKButton.TabIndex = 9;
			this._OKButton.Text = "Edit Device";
			this._OKButton.Click += new System.EventHandler(this.OKButton_Click);
			//
			//Label1
			//
			this.Label1.Location = new System.Drawing.Point(12, 8);
			this.Label1.Name = "Label1";
			this.Label1.Size = new System.Drawing.Size(216, 16);
			this.Label1.TabIndex = 12;
			this.Label1.Text = "Device:";
			//
			//ConnectionProperties
			//
			this.ConnectionProperties.Controls.Add(this.EncryptionPassword);
			this.ConnectionProperties.Controls.Add(this.CommLabel);
			this.ConnectionProperties.Controls.Add(this._UseEncrypted);
			this.ConnectionProperties.Controls.Add(this.IPName);
			this.ConnectionProperties.Controls.Add(this.PortLabel);
			this.ConnectionProperties.Controls.Add(this._Port);
			this.ConnectionProperties.Controls.Add(this.IPAddressLabel);
			this.ConnectionProperties.Location = new System.Drawing.Point(16, 56);
			this.ConnectionProperties.Name = "ConnectionProperties";
			this.ConnectionProperties.Size = new System.Drawing.Size(408, 211);
			this.ConnectionProperties.TabIndex = 13;
			this.ConnectionProperties.TabStop = false;
			this.ConnectionProperties.Text = "Properties";
			//
			//EncryptionPassword
			//
			this.EncryptionPassword.Location = new System.Drawing.Point(9, 175);
			this.EncryptionPassword.MaxLength = 32;
			this.EncryptionPassword.Name = "EncryptionPassword";
			this.EncryptionPassword.PasswordChar = Microsoft.VisualBasic.Strings.ChrW(42);
			this.EncryptionPassword.Size = new System.Drawing.Size(233, 20);
			this.EncryptionPassword.TabIndex = 40;
			//
			//CommLabel
			//
			this.CommLabel.Location = new System.Drawing.Point(6, 151);
			this.CommLabel.Name = "CommLabel";
			this.CommLabel.Size = new System.Drawing.Size(262, 21);
			this.CommLabel.TabIndex = 41;
			this.CommLabel.Text = "Communications Password";
			this.CommLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			//
			//UseEncrypted
			//
			this._UseEncrypted.AutoSize = true;
			this._UseEncrypted.Checked = true;
			this._UseEncrypted.CheckState = System.Windows.Forms.CheckState.Checked;
			this._UseEncrypted.Location = new System.Drawing.Point(9, 122);
			this._UseEncrypted.Name = "_UseEncrypted";
			this._UseEncrypted.Size = new System.Drawing.Size(171, 17);
			this._UseEncrypted.TabIndex = 39;
			this._UseEncrypted.Text = "Use Encrypted Communication";
			this._UseEncrypted.UseVisualStyleBackColor = true;
			this._UseEncrypted.CheckedChanged += new System.EventHandler(this.UseEncrypted_CheckedChanged);
			//
			//IPName
			//
			this.IPName.Location = new System.Drawing.Point(9, 40);
			this.IPName.Name = "IPName";
			this.IPName.Size = new System.Drawing.Size(311, 20);
			this.IPName.TabIndex = 34;
			//
			//PortLabel
			//
			this.PortLabel.Location = new System.Drawing.Point(6, 63);
			this.PortLabel.Name = "PortLabel";
			this.PortLabel.Size = new System.Drawing.Size(72, 16);
			this.PortLabel.TabIndex = 37;
			this.PortLabel.Text = "Port";
			this.PortLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			//
			//Port
			//
			this._Port.Location = new System.Drawing.Point(9, 82);
			this._Port.MaxLength = 5;
			this._Port.Name = "_Port";
			this._Port.Size = new System.Drawing.Size(48, 20);
			this._Port.TabIndex = 38;
			this._Port.Text = "3000";
			this._Port.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.Port_KeyPress);
			//
			//IPAddressLabel
			//
			this.IPAddressLabel.Location = new System.Drawing.Point(6, 16);
			this.IPAddressLabel.Name = "IPAddressLabel";
			this.IPAddressLabel.Size = new System.Drawing.Size(127, 21);
			this.IPAddressLabel.TabIndex = 35;
			this.IPAddressLabel.Text = "IP Address or Name";
			this.IPAddressLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			//
			//CancelButton
			//
			this._Cancel.Location = new System.Drawing.Point(256, 273);
			this._Cancel.Name = "_Cancel";
			this._Cancel.Size = new System.Drawing.Size(80, 24);
			this._Cancel.TabIndex = 230;
			this._Cancel.Text = "Cancel";
			this._Cancel.Click += new System.EventHandler(this.CancelButton_Click);
			//
			//QueryButton
			//
			this._QueryButton.Location = new System.Drawing.Point(16, 273);
			this._QueryButton.Name = "_QueryButton";
			this._QueryButton.Size = new System.Drawing.Size(80, 24);
			this._QueryButton.TabIndex = 232;
			this._QueryButton.Text = "Query Device";
			this._QueryButton.Visible = false;
			this._QueryButton.Click += new System.EventHandler(this.QueryButton_Click);
			//
			//DeviceName
			//
			this.DeviceName.Location = new System.Drawing.Point(16, 27);
			this.DeviceName.Name = "DeviceName";
			this.DeviceName.Size = new System.Drawing.Size(408, 20);
			this.DeviceName.TabIndex = 234;
			//
			//EditDeviceProperties
			//
			this.AcceptButton = this._OKButton;
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(438, 308);
			this.ControlBox = false;
			this.Controls.Add(this.DeviceName);
			this.Controls.Add(this._QueryButton);
			this.Controls.Add(this._Cancel);
			this.Controls.Add(this.ConnectionProperties);
			this.Controls.Add(this.Label1);
			this.Controls.Add(this._OKButton);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.Icon = (System.Drawing.Icon)resources.GetObject("$this.Icon");
			this.Name = "EditDeviceProperties";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "Edit Device Properties";
			this.ConnectionProperties.ResumeLayout(false);
			this.ConnectionProperties.PerformLayout();
			this.ResumeLayout(false);
			this.PerformLayout();
		}
		#endregion 
		/// <summary>
		/// The form has no control box, so it normally closes through OK or Cancel. Any other way
		/// of closing leaves this as "".
		/// </summary>
		public string ButtonSelected = "";
		/// <summary>
		/// Must be set before Load. For types "150" and "160", PopulateForm calls Trim on it, so a
		/// null value throws there.
		/// </summary>
		public string DeviceIDExternal;
		private readonly ServerCommunications s = new ServerCommunications();
		
		private void EditNewDevice_Load(object sender, System.EventArgs e)
		{
			Global.InactivityTimer = 0;
			PopulateForm();
		}
		
		/// <summary>
		/// Fills every field from the database. The stored port is written last, after the
		/// encryption logic has proposed 3000 or 3001.
		/// </summary>
		private void PopulateForm()
		{
			//Lookup device name
			ServerDataAccess l_ServerData = new ServerDataAccess();
			DeviceName.Text = l_ServerData.LookupDeviceNameByDeviceID(DeviceIDExternal);
			
			//Lookup device type
			string l_DeviceType = l_ServerData.LookupDeviceTypeByDeviceID(DeviceIDExternal);
			
			//Lookup network IP
			string l_IP = l_ServerData.LookupIPByDeviceID(DeviceIDExternal);
			
			IPName.Text = l_IP;
			// Only these two device types show the password controls. All other types hide them,
			// and the label reads "IP Address".
			if (l_DeviceType == "150" | l_DeviceType == "160")
			{
				
				//Make encrypted fields visible
				UseEncrypted.Visible = true;
				CommLabel.Visible = true;
				EncryptionPassword.Visible = true;
				IPAddressLabel.Text = "IP Address or Network Name";
				
				//Handle encryption
				if (UseEncrypted.Checked == true)
				{
					CommLabel.Enabled = true;
					EncryptionPassword.Enabled = true;
					Port.Text = "3001";
				}
				else
				{
					CommLabel.Enabled = false;
					EncryptionPassword.Enabled = false;
					Port.Text = "3000";
				}
				
				//Populate encrypted password
				string l_SQL = "SELECT Property4 from Devices WHERE DeviceID = '" + DeviceIDExternal.Trim().Replace("'", "''") + "'";
				// Takes the first row of the result. If no Devices row matches the ID, Rows[0]
				// throws. A blank Property4 is read as "encryption off", the same value
				// OKButton_Click stores when the box is unchecked.
				string l_Encrypted = l_ServerData.RetrieveCustomDataset(l_SQL, "Devices").Tables[0].Rows[0]["Property4"].ToString().Trim();
				EncryptionPassword.Text = l_Encrypted;
				// Changing Checked here raises UseEncrypted_CheckedChanged, which rewrites
				// Port.Text and CommLabel.Enabled. The stored port is filled in after this, so it
				// stays as stored; only a later click on the box proposes 3000 or 3001.
				if (string.IsNullOrEmpty(l_Encrypted))
				{
					UseEncrypted.Checked = false;
					EncryptionPassword.Enabled = false;
				}
				else
				{
					UseEncrypted.Checked = true;
					EncryptionPassword.Enabled = true;
				}
			}
			else
			{
				UseEncrypted.Visible = false;
				CommLabel.Visible = false;
				EncryptionPassword.Visible = false;
				IPAddressLabel.Text = "IP Address";
			}
			// Overwrites any port set above, so the dialog opens with the stored port, for example
			// "3000" even when encryption is on.
			Port.Text = l_ServerData.LookupPortByDeviceID(DeviceIDExternal);
			
		}
		
		/// <summary>
		/// Checks run in order: address, port, then password. The first failure shows a message and
		/// returns before anything is saved.
		/// </summary>
		private void OKButton_Click(object sender, System.EventArgs e)
		{
			
			//Verify valid IP address or name is entered
			if (string.IsNullOrEmpty(IPName.Text.Trim()))
			{
				Interaction.MsgBox("Please do not leave the device address blank.", MsgBoxStyle.Critical, "IP Address or Name is Blank");
				return;
			}
			
			//Verify valid port number is entered
			if (string.IsNullOrEmpty(Port.Text.Trim()))
			{
				Interaction.MsgBox("Please do not leave the port number blank.", MsgBoxStyle.Critical, "Port is Blank");
				return;
			}
			
			string l_DeviceType = new ServerDataAccess().LookupDeviceTypeByDeviceID(DeviceIDExternal);
			// The & operator evaluates every operand. A blank password is refused only for type
			// "150" or "160" while the box is checked.
			if (l_DeviceType == "150" & string.IsNullOrEmpty(EncryptionPassword.Text.Trim()) & UseEncrypted.Checked == true)
			{
				Interaction.MsgBox("Please do not leave the encryption password blank.", MsgBoxStyle.Critical, "Password is Blank");
				return;
			}
			
			if (l_DeviceType == "160" & string.IsNullOrEmpty(EncryptionPassword.Text.Trim()) & UseEncrypted.Checked == true)
			{
				Interaction.MsgBox("Please do not leave the encryption password blank.", MsgBoxStyle.Critical, "Password is Blank");
				return;
			}
			
			///Store new data in master database
			ServerDataAccess l_ServerData = new ServerDataAccess();
			
			// An unchecked box clears the stored password, which turns encryption off the next
			// time PopulateForm runs.
			if (UseEncrypted.Checked == true)
			{
				l_ServerData.ChangeNetworkEncryptionPassword(DeviceIDExternal, EncryptionPassword.Text.Trim());
			}
			else
			{
				l_ServerData.ChangeNetworkEncryptionPassword(DeviceIDExternal, "");
			}
			
			// The address and port are saved on the network record found for this device, not on
			// the device row. The network ID is looked up once for each call.
			l_ServerData.ChangeNetworkIP(l_ServerData.LookupNetworkIDByDeviceID(DeviceIDExternal), IPName.Text.Trim());
			l_ServerData.ChangeNetworkPort(l_ServerData.LookupNetworkIDByDeviceID(DeviceIDExternal), Port.Text.Trim());
			// Sent after the new address and port are saved and before the name change, with the
			// device ID and "HIGH" as arguments.
			s.SendCommandToServer("103", DeviceIDExternal, "", "", "HIGH", "", "", "", "");
			l_ServerData.ChangeDeviceName(DeviceIDExternal, DeviceName.Text.Trim());
			
			
			// Set only after every write has been issued. A validation failure leaves the form
			// open and this field unchanged.
			ButtonSelected = "OK";
			Close();
			
		}
		
		private void Button1_Click(object sender, System.EventArgs e)
		{
			Close();
		}
		
		/// <summary>
		/// Any mouse movement over the form counts as activity and resets the shared counter, as
		/// loading does.
		/// </summary>
		private void AddNewDevice_MouseMove(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			Global.InactivityTimer = 0;
		}
		
		private void CancelButton_Click(object sender, System.EventArgs e)
		{
			ButtonSelected = "CANCEL";
			Close();
		}
		
		private void QueryButton_Click(object sender, System.EventArgs e)
		{
			// Uses the typed address and port, not the stored ones, so unsaved entries can be
			// tested before OK is pressed.
			string l_Response = s.SendCommandToServer("107", IPName.Text.TrimEnd(), Port.Text.TrimEnd(), "", "", "", "", "", "");
			// An empty reply and the literal "Error" are both treated as no answer from the
			// device.
			if (string.IsNullOrEmpty(l_Response.Trim()) | l_Response.Trim() == "Error")
			{
				Interaction.MsgBox("There was no return from this device.  The device may be not available on the network or the device may be busy.  Also check the encryption password if encryption is being used.", MsgBoxStyle.OkOnly, null);
			}
			else
			{
				// Removes characters with code 1 from the reply before showing it.
				Interaction.MsgBox(l_Response.Replace(Convert.ToString((char)1), ""), MsgBoxStyle.Information, "Device Query Result");
			}
		}
		
		private void UseEncrypted_CheckedChanged(object sender, System.EventArgs e)
		{
			
			// Toggling the box replaces whatever port was typed: 3001 when checked, 3000 when
			// unchecked. It also enables or disables the password controls.
			if (UseEncrypted.Checked == true)
			{
				CommLabel.Enabled = true;
				EncryptionPassword.Enabled = true;
				Port.Text = "3001";
			}
			else
			{
				CommLabel.Enabled = false;
				EncryptionPassword.Enabled = false;
				Port.Text = "3000";
			}
		}
		
		private void Port_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
		{
			// Lets through codes 48 to 57 (the digits '0' to '9') and code 8 (backspace) and
			// suppresses every other key. With MaxLength 5, typed input is at most five digits,
			// such as "3001". No numeric range check is done.
			if ((Strings.AscW(e.KeyChar) > 47 && Strings.AscW(e.KeyChar) < 58) || e.KeyChar == 8)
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
