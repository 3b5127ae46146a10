/*
 * Lists the computer's IPv4 wired and wireless adapters, the devices already stored in the
 * database, and devices that answer UDP broadcast searches. On load it fills the adapter and
 * existing-device lists, opens two long-lived UDP listeners on ports 3051 and 30718, and then
 * broadcasts a search from every listed adapter. Search repeats the broadcasts. Replies arrive on
 * thread-pool callbacks, which write the shared col array under PostLock and call Post. Post
 * marshals to the UI thread and adds a row unless that IP is already listed. Add Device and
 * Configure Device act on the selected found row, and closing the form disposes both listeners.
 */
using System.ComponentModel;
using System.Diagnostics;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using System;
using System.Collections.Generic;
using Microsoft.VisualBasic.CompilerServices;
using System.Net;
using System.Net.Sockets;
using System.Data;
using System.Net.NetworkInformation;
using System.Runtime.CompilerServices;
using Conversion = Microsoft.VisualBasic.Conversion;

namespace DalvaNix
{
    [DesignerGenerated()]
    public class TCPIPSearch : Form
    {
        /// <summary>
        /// Lets Post queue a call to itself on the UI thread when it is reached from a socket
        /// callback.
        /// </summary>
        public delegate void PostCallback();

        /// <summary>
        /// Passed as the AsyncState of BeginReceive so that each callback gets back the client and
        /// endpoint it was started with.
        /// </summary>
        public struct UdpState
        {
            public UdpClient u;
            public IPEndPoint e;
        }

        /// <summary>
        /// One entry per IPv4 address of an adapter, so an adapter with two IPv4 addresses yields
        /// two entries with the same name.
        /// </summary>
        public struct NetworkEntry
        {
            public string NetworkName { get; set; }
            public string IPAddress { get; set; }
        }

        private readonly IContainer components;
        private Button _Resolve;
        private Button _AddDev;
        private Button _CloseButton;
        private Button _Search;
        private ListView ExistingDevices;
        private Label Label1;
        private Label Label2;
        private ColumnHeader IPAddr;
        private ColumnHeader DeviceName;
        private ListView AdapterList;
        private ColumnHeader columnHeader1;
        private ColumnHeader columnHeader2;
        private ListView FoundDevices;
        private ColumnHeader IP;
        private ColumnHeader columnHeader4;
        private ColumnHeader columnHeader5;
        private ColumnHeader columnHeader6;
        private Button configureDevice;
        private Label label3;

        /// <summary>
        /// Keeps the two receive callbacks from writing col at the same time; the lock is held
        /// until the row has been posted.
        /// </summary>
        private readonly object PostLock = new object();
        /// <summary>
        /// Listens on every local address, so replies are received whichever adapter they arrive
        /// on.
        /// </summary>
        readonly IPEndPoint endP_HP = new IPEndPoint(IPAddress.Any, 3051);
        UdpClient u_HP;
        UdpState s_HP;
        readonly IPEndPoint endP_LX = new IPEndPoint(IPAddress.Any, 30718);
        UdpClient u_LX;
        UdpState s_LX;

        // Used to populate the networkinfo columns
        readonly string[] col = new string[6];

        /// <summary>
        /// Load is subscribed here, so the adapter scan, listeners and first search run when the
        /// form is first shown, not at construction.
        /// </summary>
        public TCPIPSearch()
        {
            Load += TCPIPSearch_Load;
            InitializeComponent();
        }

        /// <summary>
        /// The setter moves the Click handler from the old button to the new one.
        /// InitializeComponent assigns the backing field and wires Click itself, so the handler is
        /// attached only once unless this property is set later.
        /// </summary>
        internal Button Resolve
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get { return _Resolve; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Resolve != null)
                    _Resolve.Click -= Resolve_Click;
                _Resolve = value;
                if (_Resolve != null)
                    _Resolve.Click += Resolve_Click;
            }
        }

        internal Button AddDev
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get { return _AddDev; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_AddDev != null)
                    _AddDev.Click -= AddDev_Click;
                _AddDev = value;
                if (_AddDev != null)
                    _AddDev.Click += AddDev_Click;
            }
        }

        internal Button CloseButton
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get { return _CloseButton; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_CloseButton != null)
                    _CloseButton.Click -= Close_Click;
                _CloseButton = value;
                if (_CloseButton != null)
                    _CloseButton.Click += Close_Click;
            }
        }

        internal Button Search
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get { return _Search; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Search != null)
                    _Search.Click -= Search_Click;
                _Search = value;
                if (_Search != null)
                    _Search.Click += Search_Click;
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
                components.Dispose();
            base.Dispose(disposing);
        }

        /// <summary>
        /// The Resolve button starts disabled and hidden, and configureDevice starts hidden until
        /// an HPSP row is selected. Because AcceptButton is the Close button, pressing Enter closes
        /// the dialog.
        /// </summary>
        [DebuggerStepThrough]
        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(TCPIPSearch));
            this._CloseButton = new Button();
            this._Search = new Button();
            this._Resolve = new Button();
            this._AddDev = new Button();
            this.ExistingDevices = new ListView();
            this.IPAddr = new ColumnHeader();
            this.DeviceName = new ColumnHeader();
            this.Label1 = new Label();
            this.Label2 = new Label();
            this.AdapterList = new ListView();
            this.columnHeader1 = new ColumnHeader();
            this.columnHeader2 = new ColumnHeader();
            this.label3 = new Label();
            this.FoundDevices = new ListView();
            this.IP = new ColumnHeader();
            this.columnHeader4 = new ColumnHeader();
            this.columnHeader5 = new ColumnHeader();
            this.columnHeader6 = new ColumnHeader();
            this.configureDevice = new Button();
            this.SuspendLayout();
            //
            // _CloseButton
            //
            this._CloseButton.Location = new System.Drawing.Point(608, 575);
            this._CloseButton.Name = "_CloseButton";
            this._CloseButton.Size = new System.Drawing.Size(69, 24);
            this._CloseButton.TabIndex = 9;
            this._CloseButton.Text = "Close";
            this._CloseButton.Click += Close_Click;
            //
            // _Search
            //
            this._Search.Location = new System.Drawing.Point(7, 575);
            this._Search.Name = "_Search";
            this._Search.Size = new System.Drawing.Size(138, 24);
            this._Search.TabIndex = 230;
            this._Search.Text = "Search";
            this._Search.Click += Search_Click;
            //
            // _Resolve
            //
            this._Resolve.Enabled = false;
            this._Resolve.Location = new System.Drawing.Point(151, 575);
            this._Resolve.Name = "_Resolve";
            this._Resolve.Size = new System.Drawing.Size(138, 24);
            this._Resolve.TabIndex = 232;
            this._Resolve.Text = "Change IP  Address";
            this._Resolve.Visible = false;
            this._Resolve.Click += Resolve_Click;
            //
            // _AddDev
            //
            this._AddDev.Location = new System.Drawing.Point(464, 575);
            this._AddDev.Name = "_AddDev";
            this._AddDev.Size = new System.Drawing.Size(138, 24);
            this._AddDev.TabIndex = 233;
            this._AddDev.Text = "Add Device";
            this._AddDev.Click += AddDev_Click;
            //
            // ExistingDevices
            //
            this.ExistingDevices.Columns.AddRange(new ColumnHeader[] { this.IPAddr, this.DeviceName });
            this.ExistingDevices.FullRowSelect = true;
            this.ExistingDevices.HeaderStyle = ColumnHeaderStyle.Nonclickable;
            this.ExistingDevices.HideSelection = false;
            this.ExistingDevices.Location = new System.Drawing.Point(7, 190);
            this.ExistingDevices.MultiSelect = false;
            this.ExistingDevices.Name = "ExistingDevices";
            this.ExistingDevices.Size = new System.Drawing.Size(670, 180);
            this.ExistingDevices.TabIndex = 234;
            this.ExistingDevices.UseCompatibleStateImageBehavior = false;
            this.ExistingDevices.View = View.Details;
            //
            // IPAddr
            //
            this.IPAddr.Text = "IP Address";
            this.IPAddr.Width = 150;
            //
            // DeviceName
            //
            this.DeviceName.Text = "Device";
            this.DeviceName.Width = 510;
            //
            // Label1
            //
            this.Label1.AutoSize = true;
            this.Label1.Location = new System.Drawing.Point(7, 174);
            this.Label1.Name = "Label1";
            this.Label1.Size = new System.Drawing.Size(138, 13);
            this.Label1.TabIndex = 235;
            this.Label1.Text = "Devices currently in system:";
            //
            // Label2
            //
            this.Label2.AutoSize = true;
            this.Label2.Location = new System.Drawing.Point(7, 373);
            this.Label2.Name = "Label2";
            this.Label2.Size = new System.Drawing.Size(80, 13);
            this.Label2.TabIndex = 236;
            this.Label2.Text = "Found devices:";
            //
            // AdapterList
            //
            this.AdapterList.Columns.AddRange(new ColumnHeader[] { this.columnHeader1, this.columnHeader2 });
            this.AdapterList.FullRowSelect = true;
            this.AdapterList.HeaderStyle = ColumnHeaderStyle.Nonclickable;
            this.AdapterList.HideSelection = false;
            this.AdapterList.Location = new System.Drawing.Point(7, 25);
            this.AdapterList.MultiSelect = false;
            this.AdapterList.Name = "AdapterList";
            this.AdapterList.Size = new System.Drawing.Size(670, 146);
            this.AdapterList.TabIndex = 237;
            this.AdapterList.UseCompatibleStateImageBehavior = false;
            this.AdapterList.View = View.Details;
            //
            // columnHeader1
            //
            this.columnHeader1.Text = "Adapter";
            this.columnHeader1.Width = 300;
            //
            // columnHeader2
            //
            this.columnHeader2.Text = "IP Address";
            this.columnHeader2.Width = 360;
            //
            // label3
            //
            this.label3.AutoSize = true;
            this.label3.Location = new System.Drawing.Point(7, 9);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(156, 13);
            this.label3.TabIndex = 238;
            this.label3.Text = "Network adapters on computer:";
            //
            // FoundDevices
            //
            this.FoundDevices.Columns.AddRange(new ColumnHeader[] { this.IP, this.columnHeader4, this.columnHeader5, this.columnHeader6 });
            this.FoundDevices.FullRowSelect = true;
            this.FoundDevices.HeaderStyle = ColumnHeaderStyle.Nonclickable;
            this.FoundDevices.HideSelection = false;
            this.FoundDevices.Location = new System.Drawing.Point(7, 389);
            this.FoundDevices.MultiSelect = false;
            this.FoundDevices.Name = "FoundDevices";
            this.FoundDevices.Size = new System.Drawing.Size(670, 180);
            this.FoundDevices.TabIndex = 239;
            this.FoundDevices.UseCompatibleStateImageBehavior = false;
            this.FoundDevices.View = View.Details;
            this.FoundDevices.SelectedIndexChanged += FoundDevices_SelectedIndexChanged;
            //
            // IP
            //
            this.IP.Text = "IP Address";
            this.IP.Width = 150;
            //
            // columnHeader4
            //
            this.columnHeader4.Text = "WINS / MAC";
            this.columnHeader4.Width = 150;
            //
            // columnHeader5
            //
            this.columnHeader5.Text = "Type";
            this.columnHeader5.Width = 100;
            //
            // columnHeader6
            //
            this.columnHeader6.Text = "Detail";
            this.columnHeader6.Width = 260;
            //
            // configureDevice
            //
            this.configureDevice.Location = new System.Drawing.Point(320, 575);
            this.configureDevice.Name = "configureDevice";
            this.configureDevice.Size = new System.Drawing.Size(138, 24);
            this.configureDevice.TabIndex = 240;
            this.configureDevice.Text = "Configure Device";
            this.configureDevice.Visible = false;
            this.configureDevice.Click += ConfigureDevice_Click;
            //
            // TCPIPSearch
            //
            this.AcceptButton = this._CloseButton;
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.ClientSize = new System.Drawing.Size(684, 605);
            this.ControlBox = false;
            this.Controls.Add(this.configureDevice);
            this.Controls.Add(this.FoundDevices);
            this.Controls.Add(this.label3);
            this.Controls.Add(this.AdapterList);
            this.Controls.Add(this.Label2);
            this.Controls.Add(this.Label1);
            this.Controls.Add(this.ExistingDevices);
            this.Controls.Add(this._AddDev);
            this.Controls.Add(this._Resolve);
            this.Controls.Add(this._Search);
            this.Controls.Add(this._CloseButton);
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.Icon = (System.Drawing.Icon)resources.GetObject("$this.Icon");
            this.Name = "TCPIPSearch";
            this.ShowIcon = false;
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "IPV4 TCP/IP Device Search Tool";
            this.FormClosing += TCPIPSearch_FormClosing;
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private void TCPIPSearch_Load(object sender, EventArgs e)
        {

            // Reset the global idle time to zero
            Global.InactivityTimer = 0;

            // The adapter list must be filled first, because SearchAllAdapters reads the IP in
            // each adapter row.
            PopulateAdapterList();
            PopulateExistingDevices();

            // The listeners are opened before any broadcast goes out, so replies that come
            // straight back can still be received.
            HighpowerListener();
            LantronixListener();

            SearchAllAdapters();

        }

        // Populate the usable network interface cards in the workstation
        private void PopulateAdapterList()
        {
            // Get all possible ethernet adapters
            List<NetworkEntry> listNetworks;
            listNetworks = GetInterfaces();
            // Some computers have wired and wireless, probably bluetooth as well
            // Add each ethernet adapter that has a valid IP to the listview
            foreach (NetworkEntry n in listNetworks)
            {
                // The adapter name goes in the first column and its IPv4 address in sub-item 1,
                // which SearchAllAdapters reads.
                AdapterList.Items.Add(n.NetworkName).SubItems.Add(n.IPAddress);
            }
            if (AdapterList.Items.Count > 0)
                AdapterList.Items[0].Selected = true;
        }

        private static List<NetworkEntry> GetInterfaces()
        {
            List<NetworkEntry> listInterfaces = new List<NetworkEntry>();

            // Get each network interface
            foreach (NetworkInterface adapter in NetworkInterface.GetAllNetworkInterfaces())
            {
                // Only really intersted in the Wired and Wireless interfaces as serial
                // will never be used.
                if (adapter.NetworkInterfaceType == NetworkInterfaceType.Wireless80211 | adapter.NetworkInterfaceType == NetworkInterfaceType.Ethernet)
                {
                    NetworkEntry n = new NetworkEntry
                    {
                        NetworkName = adapter.Name
                    };
                    // Get all the IP addresses assigned to that adapter
                    foreach (UnicastIPAddressInformation ip in adapter.GetIPProperties().UnicastAddresses)
                    {
                        if (ip.Address.AddressFamily == AddressFamily.InterNetwork)
                        {
                            n.IPAddress = ip.Address.ToString();
                            listInterfaces.Add(n);
                        }
                    }
                }
            }
            return listInterfaces;
        }

        // Populates existing devices in the form
        public void PopulateExistingDevices()
        {
            // Each network row of Type '0' becomes one list row holding its trimmed IP. The first
            // device whose trimmed NetworkID matches exactly, by binary comparison, fills the
            // Device column; a network with no matching device shows only its IP.
            ServerDataAccess dbaccess = new ServerDataAccess();

            DataSet DevicesDS = dbaccess.RetrieveCustomDataset("SELECT DeviceName,NetworkID FROM Devices", "Devices");
            DataSet NetworksDS = dbaccess.RetrieveCustomDataset("SELECT NetworkID,IP,Name FROM Networks WHERE Type ='0'", "Networks");

            // The list is cleared before refilling, so the method can run again after a device is
            // added.
            ExistingDevices.Items.Clear();

            for (int i = 0, loopTo = NetworksDS.Tables["Networks"].Rows.Count - 1; i <= loopTo; i++)
            {
                ListViewItem row = ExistingDevices.Items.Add(Convert.ToString(NetworksDS.Tables["Networks"].Rows[i]["IP"]).TrimEnd(Array.Empty<char>()));

                for (int j = 0, loopTo1 = DevicesDS.Tables["Devices"].Rows.Count - 1; j <= loopTo1; j++)
                {
                    if (StringType.StrCmp(Convert.ToString(DevicesDS.Tables["Devices"].Rows[j]["NetworkID"]).TrimEnd(Array.Empty<char>()), Convert.ToString(NetworksDS.Tables["Networks"].Rows[i]["NetworkID"]).TrimEnd(Array.Empty<char>()), false) == 0)
                    {
                        row.SubItems.Add(Convert.ToString(DevicesDS.Tables["Devices"].Rows[j]["DeviceName"]).TrimEnd(Array.Empty<char>()));
                        break;
                    }
                }
            }
        }

        // Scan for devices on the network
        private void Search_Click(object sender, EventArgs e)
        {
            SearchAllAdapters();
        }

        /// <summary>
        /// Clears earlier results, then sends every HighpowerPing broadcast before any
        /// LantronixPing broadcast, one of each per adapter row.
        /// </summary>
        private void SearchAllAdapters()
        {
            FoundDevices.Items.Clear();

            // Send a search from all active network interfaces
            for (int i = 0, loopTo = AdapterList.Items.Count - 1; i <= loopTo; i++)
                HighpowerPing(AdapterList.Items[i].SubItems[1].Text);

            for (int i = 0, loopTo1 = AdapterList.Items.Count - 1; i <= loopTo1; i++)
                LantronixPing(AdapterList.Items[i].SubItems[1].Text);
        }

        /// <summary>
        /// Uses a throwaway client bound to the adapter's own address on port 3050, so the
        /// broadcast leaves through that adapter. Replies are not read here; the listeners handle
        /// them. A SocketException is swallowed so that the remaining adapters are still tried.
        /// </summary>
        private void HighpowerPing(string AdapterIP)
        {
            try
            {
                using (UdpClient udpclient = new UdpClient())
                {
                    byte[] msg = System.Text.Encoding.ASCII.GetBytes("HighpowerDeviceSearch");
                    udpclient.EnableBroadcast = true;
                    // Address sharing must be set before Bind to have any effect on it.
                    udpclient.ExclusiveAddressUse = false;
                    IPEndPoint epsend = new IPEndPoint(IPAddress.Broadcast, 3050);   // Send to broadcast address (255.255.255.255)
                    IPEndPoint epreceive = new IPEndPoint(IPAddress.Parse(AdapterIP), 3050); // Receive all messages sent to this port
                    udpclient.Client.Bind(epreceive);
                    _ = udpclient.Send(msg, msg.Length, epsend);
                }
            }
            catch (SocketException)
            {
            }
        }

        /// <summary>
        /// One receive is kept outstanding at a time; the callback starts the next one after
        /// handling a datagram.
        /// </summary>
        public void HighpowerListener()
        {
            u_HP = new UdpClient(endP_HP);
            s_HP = new UdpState() { e = endP_HP, u = u_HP };
            _ = u_HP.BeginReceive(ReceiveCallback_HP, s_HP);
        }

        /// <summary>
        /// Drops the reply's first character and splits the rest on '|'. Field 0 becomes the MAC
        /// and field 2 the detail; field 1 is not used. For example "#AA-BB|x|HighpowerOne 8" gives
        /// MAC "AA-BB" and detail "HighpowerOne 8". Any exception skips the re-arm, so no further
        /// receive is started on that client.
        /// </summary>
        public void ReceiveCallback_HP(IAsyncResult ar)
        {
            try
            {
                u_HP = ((UdpState)ar.AsyncState).u;
                IPEndPoint e = ((UdpState)ar.AsyncState).e;
                byte[] receiveBytes = u_HP.EndReceive(ar, ref e);
                string[] replyToPing = System.Text.Encoding.ASCII.GetString(receiveBytes).Substring(1).Split('|');
                lock (PostLock)
                {
                    col[0] = e.Address.ToString(); // IP
                    col[1] = replyToPing[0].Trim(); // MAC
                    col[2] = "HPSP"; // ObdeTro Protocol
                    col[3] = replyToPing[2].Trim();
                    Post();
                }
                // The next receive is started only after the row is posted, so replies on this
                // port are handled one at a time.
                _ = u_HP.BeginReceive(ReceiveCallback_HP, s_HP);
            }
            catch
            {
            }
        }

        /// <summary>
        /// Same pattern as HighpowerPing, but it uses port 30718 and sends a fixed four-byte
        /// payload.
        /// </summary>
        private void LantronixPing(string AdapterIP)
        {
            try
            {
                using (UdpClient udpclient = new UdpClient())
                {
                    byte[] msg = new byte[] { 0x00, 0x00, 0x00, 0xF6 };
                    udpclient.EnableBroadcast = true;
                    udpclient.ExclusiveAddressUse = false;
                    IPEndPoint epsend = new IPEndPoint(IPAddress.Broadcast, 30718); // Send to broadcast address (255.255.255.255)
                    IPEndPoint epreceive = new IPEndPoint(IPAddress.Parse(AdapterIP), 30718); // Receive all messages sent to this port
                    udpclient.Client.Bind(epreceive);
                    _ = udpclient.Send(msg, msg.Length, epsend);
                }
            }
            catch (SocketException)
            {
            }
        }

        /// <summary>
        /// Bound on the same port that LantronixPing broadcasts to, so this client can also pick up
        /// that search broadcast. The callback drops any datagram equal to it.
        /// </summary>
        private void LantronixListener()
        {
            u_LX = new UdpClient(endP_LX);
            s_LX = new UdpState() { e = endP_LX, u = u_LX };
            _ = u_LX.BeginReceive(ReceiveCallback_LX, s_LX);
        }

        public void ReceiveCallback_LX(IAsyncResult ar)
        {
            try
            {
                u_LX = ((UdpState)ar.AsyncState).u;
                IPEndPoint e = ((UdpState)ar.AsyncState).e;
                byte[] receiveBytes = u_LX.EndReceive(ar, ref e);
                if (!Enumerable.SequenceEqual(receiveBytes, new byte[] { 0x00, 0x00, 0x00, 0xF6 }))
                {
                    // Builds two hex characters per byte; for example, byte 0x0A gives "A", which
                    // is padded to "0A".
                    StringBuilder sb = new StringBuilder(receiveBytes.Length * 2);
                    foreach (byte b in receiveBytes)
                    {
                        // Pad each byte to a 2 character octet as the hex conversion drops the leading zero
                        _ = sb.Append(Conversion.Hex(b).PadLeft(2, '0'));
                    }
                    lock (PostLock)
                    {
                        col[0] = e.Address.ToString(); // IP
                        // Each byte becomes two hex characters, so characters 48 to 59 are reply
                        // bytes 24 to 29, the MAC in order. A reply shorter than 30 bytes throws
                        // here and is not listed.
                        col[1] = sb.ToString().Substring(48, 2) + "-" + sb.ToString().Substring(50, 2) + "-" + sb.ToString().Substring(52, 2) + "-" + sb.ToString().Substring(54, 2) + "-" + sb.ToString().Substring(56, 2) + "-" + sb.ToString().Substring(58, 2); // MAC
                        // The detail column stays empty for these rows.
                        col[2] = "LTRX"; // Lantronix xPort
                        col[3] = "";
                        Post();
                    }
                }
                _ = u_LX.BeginReceive(ReceiveCallback_LX, s_LX);
            }
            catch
            {
            }
        }

        // Closes the TCP/IP search dialog
        private void Close_Click(object sender, EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// Disposing the clients ends their pending receives; the callbacks' catch blocks then
        /// return without re-arming.
        /// </summary>
        private void TCPIPSearch_FormClosing(object sender, FormClosingEventArgs e)
        {
            u_HP.Dispose();
            u_LX.Dispose();
        }

        /// <summary>
        /// Opens AddDevice for the selected found row. Detail text containing "HighpowerOne 4" sets
        /// menu position 1, and "HighpowerOne 8" sets 0; type LTRX sets 2 and overrides both. With
        /// rows present but none selected, SelectedIndices[0] throws and the prompt is shown. With
        /// no rows at all, nothing happens.
        /// </summary>
        private void AddDev_Click(object sender, EventArgs e)
        {
            try
            {
                if (FoundDevices.Items.Count > 0)
                {
                    AddDevice AddDevice = new AddDevice();
                    AddDevice.IPAddressExternal = FoundDevices.Items[FoundDevices.SelectedIndices[0]].Text.Trim();
                    if (FoundDevices.Items[FoundDevices.SelectedIndices[0]].SubItems[3].Text.Trim().IndexOf("HighpowerOne 4") != -1)
                        AddDevice.DeviceMenuPosition = 1;
                    else if (FoundDevices.Items[FoundDevices.SelectedIndices[0]].SubItems[3].Text.Trim().IndexOf("HighpowerOne 8") != -1)
                        AddDevice.DeviceMenuPosition = 0;
                    if (FoundDevices.Items[FoundDevices.SelectedIndices[0]].SubItems[2].Text.Trim() == "LTRX")
                        AddDevice.DeviceMenuPosition = 2;
                    AddDevice.ShowDialog();
                    // Refreshes the existing-device list after the dialog closes, so a newly added
                    // device appears.
                    PopulateExistingDevices();
                }
            }
            catch (Exception)
            {
                _ = MessageBox.Show("Please select a device from the Found devices section then try again.");
            }


        }

        private void Resolve_Click(object sender, EventArgs e)
        {
        }

        // Thread safe method of populating the list view
        private void Post()
        {
            // Calls from the socket threads land here; Invoke runs Post synchronously on the UI
            // thread. The caller still holds PostLock during this, so the other callback cannot
            // overwrite col before the row is added.
            if (FoundDevices.InvokeRequired)
            {
                PostCallback post = new PostCallback(Post);
                try
                {
                    _ = Invoke(post);
                }
                catch (ObjectDisposedException)
                {
                    // This will rear its ugly head if you are trying to update
                    // the papa gui - do nothing
                }


                return;
            }

            if (col[0].IndexOf("]") != -1)
            {
                col[0] = col[0].Substring(0, col[0].IndexOf("]"));
                col[0] = col[0].Replace("[", "");
            }

            try
            {
                Application.DoEvents();
                // Check the list box so that only unique IP addresses are added
                if (FoundDevices.Items.Count > 0)
                {
                    // Matching on the trimmed IP means a device that answers both searches, or
                    // answers broadcasts from several adapters, is listed once, with the type of
                    // whichever reply came first.
                    for (int i = 0, loopTo = FoundDevices.Items.Count - 1; i <= loopTo; i++)
                    {
                        Application.DoEvents();
                        if ((FoundDevices.Items[i].Text.Trim() ?? "") == (col[0].Trim() ?? ""))
                            return;
                    }
                }
            }
            catch
            {
                // This will rear its ugly head if you are trying to update
                // the papa gui - do nothing
            }

            // Rows always have four columns; the handlers below read sub-item 2 (type) and
            // sub-item 3 (detail).
            ListViewItem row1 = FoundDevices.Items.Add(col[0]); // IP
            row1.SubItems.Add(col[1]); // WINS/MAC
            row1.SubItems.Add(col[2]); // Type
            row1.SubItems.Add(col[3]);
        }

        /// <summary>
        /// When the selection is cleared, SelectedIndices[0] throws and the button keeps its
        /// previous visibility.
        /// </summary>
        private void FoundDevices_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                if (FoundDevices.Items[FoundDevices.SelectedIndices[0]].SubItems[2].Text.Trim() == "HPSP")
                    configureDevice.Visible = true;
                else
                    configureDevice.Visible = false;
            }
            catch
            {
                // This happens when you drag the mouse around the on the list box and not selecting a device
            }
        }

        /// <summary>
        /// Starts the default handler for an http address built from the row's IP. HPSP rows use
        /// port 8080 and LTRX rows the default port. The button is only shown for HPSP rows.
        /// </summary>
        private void ConfigureDevice_Click(object sender, EventArgs e)
        {
            if (FoundDevices.Items.Count <= 0)
                return;
            // Open the browser to the network address
            if (FoundDevices.Items[FoundDevices.SelectedIndices[0]].SubItems[2].Text.Trim() == "HPSP")
                _ = Process.Start("http://" + FoundDevices.Items[FoundDevices.SelectedIndices[0]].Text.Trim() + ":8080");

            if (FoundDevices.Items[FoundDevices.SelectedIndices[0]].SubItems[2].Text.Trim() == "LTRX")
                _ = Process.Start("http://" + FoundDevices.Items[FoundDevices.SelectedIndices[0]].Text.Trim());
        }
    }
}
