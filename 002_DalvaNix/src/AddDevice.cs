/*
 * Provides a fixed dialog for registering a networked device. On load it builds an in-memory table
 * of supported models, with two more when Global.EnableLegacy is set, and binds it to the model
 * drop-down. It then preselects the row given by DeviceMenuPosition and prefills the address from
 * IPAddressExternal. Picking a model sets a default port and shows or hides the encryption
 * controls; the encryption check box in turn flips the port and enables the password box. Query
 * Device sends a probe through ServerCommunications and shows the reply, while Add Device
 * validates the fields, stores the device through ServerDataAccess, logs it, sends a command for
 * the new device ID and closes. Both the load and mouse movement reset the shared
 * Global.InactivityTimer.
 */
namespace DalvaNix
{
    using System;
    using System.Linq;
    using System.Data;
    using System.Diagnostics;
    using System.Runtime.CompilerServices;
    using System.Windows.Forms;
    using Microsoft.VisualBasic;

    /// <summary>
    /// Callers must set DeviceMenuPosition and IPAddressExternal before the form loads, since both
    /// are read only once, in the Load handler.
    /// </summary>
    public class AddDevice : Form
    {
        /// <summary>
        /// Interface to device menu position holder
        /// </summary>
        public int DeviceMenuPosition;

        /// <summary>
        /// Internal location for the IP address
        /// </summary>
        public string IPAddressExternal = "";

        /// <summary>
        /// Database interaction area
        /// </summary>
        private readonly DataSet DeviceDataset = new DataSet();

        /// <summary>
        /// Internal holder for the device type
        /// </summary>
        private string DeviceTypeNumber;

        private Button _QueryButton;
        private TextBox EncryptionPassword;
        private Label CommLabel;
        private CheckBox _UseEncrypted;
        private TextBox IPName;
        private Label PortLabel;
        private TextBox _Port;
        private Label IPAddressLabel;
        private readonly System.ComponentModel.IContainer components;
        private Button _OKButton;
        private Label Label1;
        private ComboBox _DeviceType;
        private GroupBox ConnectionProperties;
        private Button _Cancel;

        /// <summary>
        /// Constructor for window.
        /// </summary>
        public AddDevice()
        {
            // Load is hooked before InitializeComponent, but it only fires when the form is first
            // shown, so the controls exist by the time its handler runs.
            Load += this.AddNewDevice_Load;
            MouseMove += this.AddNewDevice_MouseMove;
            this.InitializeComponent();
        }

        /// <summary>
        /// Each control property unhooks its handler from the old control and hooks it to the new
        /// one, so assigning a replacement control keeps the event wired once; Synchronized makes
        /// the getter and setter lock on the form instance.
        /// </summary>
        internal Button QueryButton
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return this._QueryButton;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (this._QueryButton != null)
                {
                    this._QueryButton.Click -= this.QueryButton_Click;
                }

                this._QueryButton = value;
                if (this._QueryButton != null)
                {
                    this._QueryButton.Click += this.QueryButton_Click;
                }
            }
        }

        internal CheckBox UseEncrypted
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return this._UseEncrypted;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (this._UseEncrypted != null)
                {
                    this._UseEncrypted.CheckedChanged -= this.UseEncrypted_CheckedChanged;
                }

                this._UseEncrypted = value;
                if (this._UseEncrypted != null)
                {
                    this._UseEncrypted.CheckedChanged += this.UseEncrypted_CheckedChanged;
                }
            }
        }

        internal TextBox Port
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return this._Port;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (this._Port != null)
                {
                    this._Port.KeyPress -= this.Port_KeyPress;
                }

                this._Port = value;
                if (this._Port != null)
                {
                    this._Port.KeyPress += this.Port_KeyPress;
                }
            }
        }

        /// <summary>
        /// The dispose override
        /// </summary>
        /// <param name="disposing">Whether or not to dispose.</param>
        protected override void Dispose(bool disposing)
        {
            // components is only disposed when disposing is true, that is when called through
            // Dispose() rather than a finalizer; base.Dispose then releases the form's own
            // controls.
            if (disposing && this.components != null)
            {
                this.components.Dispose();
            }

            base.Dispose(disposing);
        }

        internal Button OKButton
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return this._OKButton;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (this._OKButton != null)
                {
                    this._OKButton.Click -= this.OKButton_Click;
                }

                this._OKButton = value;
                if (this._OKButton != null)
                {
                    this._OKButton.Click += this.OKButton_Click;
                }
            }
        }

        internal ComboBox DeviceType
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return this._DeviceType;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (this._DeviceType != null)
                {
                    this._DeviceType.SelectionChangeCommitted -= this.DeviceType_SelectionChangeCommitted;
                    this._DeviceType.SelectedIndexChanged -= this.DeviceType_SelectedIndexChanged;
                }

                this._DeviceType = value;
                if (this._DeviceType != null)
                {
                    this._DeviceType.SelectionChangeCommitted += this.DeviceType_SelectionChangeCommitted;
                    this._DeviceType.SelectedIndexChanged += this.DeviceType_SelectedIndexChanged;
                }
            }
        }

        internal Button Cancel
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return this._Cancel;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (this._Cancel != null)
                {
                    this._Cancel.Click -= this.CancelButton_Click;
                }

                this._Cancel = value;
                if (this._Cancel != null)
                {
                    this._Cancel.Click += this.CancelButton_Click;
                }
            }
        }

        /// <summary>
        /// Required by the Windows Form Designer
        /// </summary>
        [DebuggerStepThrough]
        private void InitializeComponent()
        {
            var resources = new System.ComponentModel.ComponentResourceManager(typeof(DalvaNix.AddDevice));
            _OKButton = new Button();
            _OKButton.Click += OKButton_Click;
            Label1 = new Label();
            ConnectionProperties = new GroupBox();
            EncryptionPassword = new TextBox();
            CommLabel = new Label();
            _UseEncrypted = new CheckBox();
            _UseEncrypted.CheckedChanged += UseEncrypted_CheckedChanged;
            IPName = new TextBox();
            PortLabel = new Label();
            _Port = new TextBox();
            _Port.KeyPress += Port_KeyPress;
            IPAddressLabel = new Label();
            _DeviceType = new ComboBox();
            _DeviceType.SelectionChangeCommitted += DeviceType_SelectionChangeCommitted;
            _DeviceType.SelectedIndexChanged += DeviceType_SelectedIndexChanged;
            _Cancel = new Button();
            _Cancel.Click += CancelButton_Click;
            _QueryButton = new Button();
            _QueryButton.Click += QueryButton_Click;
            ConnectionProperties.SuspendLayout();
            SuspendLayout();
            
            // _OKButton
            
            _OKButton.Location = new System.Drawing.Point(344, 273);
            _OKButton.Name = "_OKButton";
            _OKButton.Size = new System.Drawing.Size(80, 24);
            _OKButton.TabIndex = 9;
            _OKButton.Text = "Add Device";
            
            // Label1
            
            Label1.Location = new System.Drawing.Point(16, 8);
            Label1.Name = "Label1";
            Label1.Size = new System.Drawing.Size(216, 16);
            Label1.TabIndex = 12;
            Label1.Text = "Device:";
            
            // ConnectionProperties
            
            ConnectionProperties.Controls.Add(EncryptionPassword);
            ConnectionProperties.Controls.Add(CommLabel);
            ConnectionProperties.Controls.Add(_UseEncrypted);
            ConnectionProperties.Controls.Add(IPName);
            ConnectionProperties.Controls.Add(PortLabel);
            ConnectionProperties.Controls.Add(_Port);
            ConnectionProperties.Controls.Add(IPAddressLabel);
            ConnectionProperties.Location = new System.Drawing.Point(16, 56);
            ConnectionProperties.Name = "ConnectionProperties";
            ConnectionProperties.Size = new System.Drawing.Size(408, 211);
            ConnectionProperties.TabIndex = 13;
            ConnectionProperties.TabStop = false;
            ConnectionProperties.Text = "Properties";
            
            // EncryptionPassword
            
            EncryptionPassword.Location = new System.Drawing.Point(9, 175);
            EncryptionPassword.MaxLength = 32;
            EncryptionPassword.Name = "EncryptionPassword";
            EncryptionPassword.PasswordChar = '*';
            EncryptionPassword.Size = new System.Drawing.Size(233, 20);
            EncryptionPassword.TabIndex = 40;
            
            // CommLabel
            
            CommLabel.Location = new System.Drawing.Point(6, 151);
            CommLabel.Name = "CommLabel";
            CommLabel.Size = new System.Drawing.Size(262, 21);
            CommLabel.TabIndex = 41;
            CommLabel.Text = "Communications Password";
            CommLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            
            // _UseEncrypted
            
            _UseEncrypted.AutoSize = true;
            _UseEncrypted.Checked = true;
            _UseEncrypted.CheckState = System.Windows.Forms.CheckState.Checked;
            _UseEncrypted.Location = new System.Drawing.Point(9, 122);
            _UseEncrypted.Name = "_UseEncrypted";
            _UseEncrypted.Size = new System.Drawing.Size(171, 17);
            _UseEncrypted.TabIndex = 39;
            _UseEncrypted.Text = "Use Encrypted Communication";
            _UseEncrypted.UseVisualStyleBackColor = true;
            
            // IPName
            
            IPName.Location = new System.Drawing.Point(9, 40);
            IPName.Name = "IPName";
            IPName.Size = new System.Drawing.Size(311, 20);
            IPName.TabIndex = 34;
            
            // PortLabel
            
            PortLabel.Location = new System.Drawing.Point(6, 63);
            PortLabel.Name = "PortLabel";
            PortLabel.Size = new System.Drawing.Size(72, 16);
            PortLabel.TabIndex = 37;
            PortLabel.Text = "Port";
            PortLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            
            // _Port
            
            _Port.Location = new System.Drawing.Point(9, 82);
            _Port.MaxLength = 5;
            _Port.Name = "_Port";
            _Port.Size = new System.Drawing.Size(48, 20);
            _Port.TabIndex = 38;
            _Port.Text = "3000";
            
            // IPAddressLabel
            
            IPAddressLabel.Location = new System.Drawing.Point(6, 16);
            IPAddressLabel.Name = "IPAddressLabel";
            IPAddressLabel.Size = new System.Drawing.Size(127, 21);
            IPAddressLabel.TabIndex = 35;
            IPAddressLabel.Text = "IP Address or Name";
            IPAddressLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            
            // _DeviceType
            
            _DeviceType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            _DeviceType.Location = new System.Drawing.Point(16, 24);
            _DeviceType.Name = "_DeviceType";
            _DeviceType.Size = new System.Drawing.Size(408, 21);
            _DeviceType.TabIndex = 14;
            
            // _Cancel
            
            _Cancel.Location = new System.Drawing.Point(256, 273);
            _Cancel.Name = "_Cancel";
            _Cancel.Size = new System.Drawing.Size(80, 24);
            _Cancel.TabIndex = 230;
            _Cancel.Text = "Cancel";
            
            // _QueryButton
            
            _QueryButton.Location = new System.Drawing.Point(16, 273);
            _QueryButton.Name = "_QueryButton";
            _QueryButton.Size = new System.Drawing.Size(80, 24);
            _QueryButton.TabIndex = 232;
            _QueryButton.Text = "Query Device";
            
            // AddDevice
            
            AcceptButton = _OKButton;
            AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            ClientSize = new System.Drawing.Size(438, 311);
            ControlBox = false;
            Controls.Add(_QueryButton);
            Controls.Add(_Cancel);
            Controls.Add(_DeviceType);
            Controls.Add(ConnectionProperties);
            Controls.Add(Label1);
            Controls.Add(_OKButton);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            Icon = (System.Drawing.Icon)resources.GetObject("$this.Icon");
            Name = "AddDeviceNew";
            StartPosition = FormStartPosition.CenterScreen;
            Text = "Add Device";
            ConnectionProperties.ResumeLayout(false);
            ConnectionProperties.PerformLayout();
            ResumeLayout(false);
        }

        /// <summary>
        /// Prepopulates the device database.
        /// </summary>
        private void AddNewDevice_Load(object sender, EventArgs e)
        {
            // The table must exist before binding; InitializeTCPIPDeviceTable resets the dataset
            // first, so a repeated load rebuilds it instead of adding a second SupportedDevices
            // table.
            this.InitializeTCPIPDeviceTable();
            DeviceType.DisplayMember = "DeviceName";
            // Setting DataSource selects the first row, which raises SelectedIndexChanged and sets
            // the port and encryption controls for that model.
            DeviceType.DataSource = this.DeviceDataset.Tables["SupportedDevices"];
            // Seeds the type number from row 0, which is "150" given the table's fixed order. It
            // is not refreshed when the selection is set in code below, because only
            // SelectionChangeCommitted updates it, which is why OKButton_Click looks it up again.
            this.DeviceTypeNumber = this.DeviceDataset.Tables["SupportedDevices"].Rows[0]["DeviceID"].ToString().Trim();
            Global.InactivityTimer = 0;
            IPName.Text = this.IPAddressExternal;
            // DeviceMenuPosition must lie between 0 and the row count minus one (0 to 2 without
            // legacy models, 0 to 4 with them) or the assignment throws; it raises
            // SelectedIndexChanged again for the chosen model.
            DeviceType.SelectedIndex = this.DeviceMenuPosition;

        }

        /// <summary>
        /// Adds the device to the database.
        /// </summary>
        /// <param name="sender">Object that started it.</param>
        /// <param name="e">Event Args</param>
        private void OKButton_Click(object sender, EventArgs e)
        {
            // Finds the row whose DeviceName equals the shown text and takes its DeviceID; for
            // "MelvezaPico" this yields "100". If no name matches, the previous value stays.
            var loopTo = this.DeviceDataset.Tables["SupportedDevices"].Rows.Count - 1;
            for (int i = 0; i <= loopTo; i++)
            {
                if ((DeviceType.Text ?? "") == (Convert.ToString(this.DeviceDataset.Tables["SupportedDevices"].Rows[i]["DeviceName"]) ?? ""))
                    this.DeviceTypeNumber = Convert.ToString(this.DeviceDataset.Tables["SupportedDevices"].Rows[i]["DeviceID"]);
            }

            // Validation failures return before the try block, so the dialog stays open for
            // correction; only once past these checks does the finally block close it.
            if (string.IsNullOrEmpty(IPName.Text.Trim()))
            {
                _ = Interaction.MsgBox("Please do not leave the device address blank.", MsgBoxStyle.Critical, "IP Address or Name is Blank");
                return;
            }

            if (string.IsNullOrEmpty(Port.Text.Trim()))
            {
                _ = Interaction.MsgBox("Please do not leave the port number blank.", MsgBoxStyle.Critical, "Port is Blank");
                return;
            }

            // A password is required only for the two MelvezaOne models, and only while
            // encryption is ticked. Other models never demand one.
            if (this.DeviceType.Text == "MelvezaOne 8 Door" & string.IsNullOrEmpty(this.EncryptionPassword.Text.Trim()) & this.UseEncrypted.Checked)
            {
                _ = Interaction.MsgBox("Please do not leave the encryption password blank.", MsgBoxStyle.Critical, "Password is Blank");
                return;
            }

            if (this.DeviceType.Text == "MelvezaOne 4 Door" & string.IsNullOrEmpty(this.EncryptionPassword.Text.Trim()) & this.UseEncrypted.Checked)
            {
                _ = Interaction.MsgBox("Please do not leave the encryption password blank.", MsgBoxStyle.Critical, "Password is Blank");
                return;
            }

            try
            {
                string deviceID;
                var serverAccess = new ServerDataAccess();
                // The password is sent as empty when encryption is unticked or the check box is
                // hidden for non-MelvezaOne models, so a ticked but hidden box still counts as
                // unencrypted. AddDeviceToDatabase returns the new device's ID, which the logging
                // and the command below use.
                deviceID = serverAccess.AddDeviceToDatabase(DeviceType.Text.Trim(), this.DeviceTypeNumber, IPName.Text.Trim(), this.Port.Text, (!this.UseEncrypted.Checked | !this.UseEncrypted.Visible) ? "" : this.EncryptionPassword.Text.Trim());
                var serverComm = new ServerCommunications();

                // The branch follows the type number from the table. "8" logs through Log2 with
                // the current time and sends its command at LOW priority, while the others log
                // through Log and send at HIGH. "100", "150" and "160" also flag that a full
                // synchronization is needed when Global.SyncableDevicesPresent is true, while
                // "110" does not.
                string loopExpr = this.DeviceTypeNumber ?? "";
                if (loopExpr == "8")
                {
                    serverAccess.Log2(DateTime.Now, "Device Added: " + DeviceType.Text.TrimEnd() + " ", "MESSAGE", 7, "", "", "", "", "", "", "", serverAccess.LookupIPByDeviceID(deviceID), "", "", "", "", Global.AdminID);
                    _ = serverComm.SendCommandToServer("102", deviceID, "", "", "LOW");
                }
                else if (loopExpr == "100")
                {

                    serverAccess.Log("Device added: " + DeviceType.Text.TrimEnd() + " ", "MESSAGE", 7, "", "", "", "", "", "", "", serverAccess.LookupIPByDeviceID(deviceID), "", "", "", "", Global.AdminID);
                    _ = serverComm.SendCommandToServer("102", deviceID, "", "", "HIGH");
                    if (Global.SyncableDevicesPresent())
                        _ = serverAccess.SetClientStatus("System requires full synchronization.");
                }
                else if (loopExpr == "110")
                {

                    serverAccess.Log("Device added: " + DeviceType.Text.TrimEnd() + " ", "MESSAGE", 7, "", "", "", "", "", "", "", serverAccess.LookupIPByDeviceID(deviceID), "", "", "", "", Global.AdminID);
                    _ = serverComm.SendCommandToServer("102", deviceID, "", "", "HIGH");
                }
                else if (loopExpr == "150")
                {

                    serverAccess.Log("Device added: " + DeviceType.Text.TrimEnd() + " ", "MESSAGE", 7, "", "", "", "", "", "", "", serverAccess.LookupIPByDeviceID(deviceID), "", "", "", "", Global.AdminID);
                    _ = serverComm.SendCommandToServer("102", deviceID, "", "", "HIGH");
                    if (Global.SyncableDevicesPresent())
                        _ = serverAccess.SetClientStatus("System requires full synchronization.");
                }
                else if (loopExpr == "160")
                {

                    serverAccess.Log("Device added: " + DeviceType.Text.TrimEnd() + " ", "MESSAGE", 7, "", "", "", "", "", "", "", serverAccess.LookupIPByDeviceID(deviceID), "", "", "", "", Global.AdminID);
                    _ = serverComm.SendCommandToServer("102", deviceID, "", "", "HIGH");
                    if (Global.SyncableDevicesPresent())
                        _ = serverAccess.SetClientStatus("System requires full synchronization.");
                }
            }
            catch (Exception ex)
            {
                // Shows the full exception text first, then a short error; the finally block then
                // closes the dialog whether the add succeeded or failed.
                _ = MessageBox.Show(ex.ToString());
                _ = Interaction.MsgBox("Error while adding device.", MsgBoxStyle.Critical);
            }
            finally
            {
                this.Close();
            }
        }

        /// <summary>
        /// Gets the device type and number.
        /// </summary>
        private void DeviceType_SelectionChangeCommitted(object sender, EventArgs e)
        {
            // Same name-to-ID lookup as in OKButton_Click; SelectionChangeCommitted fires only for
            // user picks, not for the SelectedIndex assignment in Load.
            var loopTo = this.DeviceDataset.Tables["SupportedDevices"].Rows.Count - 1;
            for (int i = 0; i <= loopTo; i++)
            {
                if ((DeviceType.Text ?? "") == (Convert.ToString(this.DeviceDataset.Tables["SupportedDevices"].Rows[i]["DeviceName"]) ?? ""))
                    this.DeviceTypeNumber = Convert.ToString(this.DeviceDataset.Tables["SupportedDevices"].Rows[i]["DeviceID"]);
            }
        }

        private void AddNewDevice_MouseMove(object sender, MouseEventArgs e)
        {
            // Any mouse movement over the form counts as activity and restarts the shared
            // inactivity count.
            Global.InactivityTimer = 0;
        }

        private void CancelButton_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        /// <summary>
        /// Initializes the database table used for device prepopulation.
        /// </summary>
        private void InitializeTCPIPDeviceTable()
        {
            this.DeviceDataset.Reset();
            var deviceTable = new DataTable("SupportedDevices");

            // Configure the supported devices table

            _ = deviceTable.Columns.Add("DeviceName", typeof(string));
            _ = deviceTable.Columns.Add("DeviceID", typeof(string));
            _ = deviceTable.Columns.Add("ConnectionType", typeof(string));

            this.DeviceDataset.Tables.Add(deviceTable);
            System.Data.DataRow tempRow;
            // Row order is the order shown in the drop-down and the index range DeviceMenuPosition
            // selects from; the first row supplies the type number seeded in Load.
            tempRow = deviceTable.NewRow();
            tempRow["DeviceName"] = "MelvezaOne 8 Door";
            tempRow["DeviceID"] = "150";
            deviceTable.Rows.Add(tempRow);

            tempRow = deviceTable.NewRow();
            tempRow["DeviceName"] = "MelvezaOne 4 Door";
            tempRow["DeviceID"] = "160";
            deviceTable.Rows.Add(tempRow);

            tempRow = deviceTable.NewRow();
            tempRow["DeviceName"] = "MelvezaPico";
            tempRow["DeviceID"] = "100";
            deviceTable.Rows.Add(tempRow);

            // Legacy models are appended after the three current ones, so enabling them never
            // shifts the indexes of those rows.
            if (Global.EnableLegacy)
            {
                tempRow = deviceTable.NewRow();
                tempRow["DeviceName"] = "Melveza 8000";
                tempRow["DeviceID"] = "8";
                deviceTable.Rows.Add(tempRow);
            }

            if (Global.EnableLegacy)
            {

                tempRow = deviceTable.NewRow();
                tempRow["DeviceName"] = "Smart Series J/JX V3";
                tempRow["DeviceID"] = "110";
                deviceTable.Rows.Add(tempRow);
            }
        }

        private void QueryButton_Click(object sender, EventArgs e)
        {
            string encryptionPassword = EncryptionPassword.Text.Trim();
            var serverComm = new ServerCommunications();
            string returnData;
            // Without encryption (unticked, or hidden for non-MelvezaOne models) the probe uses
            // command "107" with an empty password; otherwise "139" carries the trimmed password.
            // Both send the address and port as typed, minus trailing spaces.
            if (!UseEncrypted.Checked | !UseEncrypted.Visible)
            {
                encryptionPassword = "";
                returnData = serverComm.SendCommandToServer("107", IPName.Text.TrimEnd(), Port.Text.TrimEnd(), "", "", "", encryptionPassword);
            }
            else
            {
                returnData = serverComm.SendCommandToServer("139", IPName.Text.TrimEnd(), Port.Text.TrimEnd(), "", "", "", encryptionPassword);
            }

            // An empty reply or the literal "Error" is taken as no answer; any other reply is
            // shown after removing every U+0001 character from it.
            if (string.IsNullOrEmpty(returnData.Trim()) | returnData.Trim() == "Error")
            {
                _ = Interaction.MsgBox("There was no return from this device.  The device may be not available on the network or the device may be busy.  Also check the encryption password if encryption is being used.", MsgBoxStyle.Exclamation, "No Version Return");
            }
            else
            {
                _ = Interaction.MsgBox(returnData.Replace(Convert.ToString('\u0001'), ""), MsgBoxStyle.Information, "Device Query Result");
            } // device is responsive and does identify 
        }

        private void DeviceType_SelectedIndexChanged(object sender, EventArgs e)
        {
            // The port is reset to 3000 on each model change, then replaced: 57 for the listed
            // names, 3001 or 3000 for MelvezaOne models depending on the check box. For example,
            // choosing "Melveza 8000" gives 57, and "MelvezaOne 4 Door" with the box ticked, its
            // starting state, gives 3001. Any port the user typed is overwritten.
            Port.Text = "3000";
            if (DeviceType.Text == "Smart Series STA V8" | DeviceType.Text == "Smart Series J/JX V3" | DeviceType.Text == "Fingerprint Reader Model 901" | DeviceType.Text == "Melveza 8000")
            {
                Port.Text = "57";
            }

            if (DeviceType.Text == "MelvezaOne 8 Door" | DeviceType.Text == "MelvezaOne 4 Door")
            {
                UseEncrypted.Visible = true;
                CommLabel.Visible = true;
                EncryptionPassword.Visible = true;
                IPAddressLabel.Text = "IP Address or Network Name";
                if (UseEncrypted.Checked)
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
            else
            {
                // Hiding the encryption controls leaves the check box state unchanged;
                // OKButton_Click and QueryButton_Click test Visible as well as Checked, so hidden
                // encryption is treated as off.
                UseEncrypted.Visible = false;
                CommLabel.Visible = false;
                EncryptionPassword.Visible = false;
                IPAddressLabel.Text = "IP Address";
            }
        }

        private void UseEncrypted_CheckedChanged(object sender, EventArgs e)
        {
            // Ticking the box enables the password field and switches the port to 3001; unticking
            // disables it and sets 3000, overwriting any port entered by hand.
            if (UseEncrypted.Checked)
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

        private void Port_KeyPress(object sender, KeyPressEventArgs e)
        {
            // & binds tighter than |, so this reads as (code above 47 and below 58) or code 8: the
            // digits '0' to '9' and Backspace pass, and anything else is dropped by setting
            // Handled. For example '5' (53) is kept and 'a' (97) is discarded. Together with
            // MaxLength of 5, typing is limited to at most five digits.
            if (Strings.AscW(e.KeyChar) > 47 & Strings.AscW(e.KeyChar) < 58 | Strings.AscW(e.KeyChar) == 8) // the value is a number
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
