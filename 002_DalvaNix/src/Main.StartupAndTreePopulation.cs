/*
 * Starts the main window and builds the children of its navigation tree. Main_Load loads default
 * parameters and requires a successful login. It then sets up the toolbar, root-node tags, title,
 * checkboxes and status grid, and starts the update timer last. Toolbar and menu handlers open
 * dialogs, toggle login, switch the status view and pass numbered commands to
 * s.SendCommandToServer. The Populate methods rebuild the children of fixed root nodes from
 * DataSets: administrators at index 0, cardholders at index 1, and the node named "Devices". When
 * one of them is called off the UI thread, it re-invokes itself there with the same arguments.
 */
using System;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Windows.Forms;
using Microsoft.VisualBasic;

namespace DalvaNix
{
    public partial class Main : Form
    {
        /// <summary>
        /// Runs once when the form loads, and the order of its steps matters. Defaults are loaded
        /// before LogIn so that login sees them. The update timer is wired and enabled only at the
        /// end, after the tree, title and status grid exist.
        /// </summary>
        private void Main_Load(object sender, EventArgs e)
        {


            // ---------Load client default parameters----------
            ParameterHandler.LoadDefaultValues();

            // Login to the system before we do anything else (need to check for auto-login first)
            LogIn();
            // A failed or cancelled login ends the application here. The return keeps the rest of
            // the setup from running while the exit is processed.
            if (!Global.LoginValid)
            {
                Application.Exit();
                return;
            }

            // Check to see if Card Orders are enabled
            if (Global.enableCardOrders == false)
            {
                // The button is only hidden, not removed, so the toolbar indexes used elsewhere (8
                // and 9 for the status buttons) stay the same whether card orders are on or off.
                ToolBarButton5.Visible = false;
            }

            // We need to set the NetworkID and DeviceID backup posted activity stacks
            InitializePostedActivityStack();

            // Initialize the client's tree structure
            InitiateTree();

            // Post the MainTitle
            PostMainTitleInfo();

            // Check the Admin Show Card Detail Checkbox if "ShowCardsInAdminTree = True"
            if (Global.ShowCardsInAdminTree == true)
            {
                // Both branches together leave the checkbox equal to the global flag, so the UI
                // starts out matching the setting that PopulateAdminTree reads.
                AdminShowCardDetail.Checked = true;
            }
            else
            {
                AdminShowCardDetail.Checked = false;
            }

            // Check the Cardholder Show Card Detail Checkbox if "ShowCardsInCardholderTree = True"
            if (Global.ShowCardsInCardholderTree == true)
            {
                // Mirrors Global.ShowCardsInCardholderTree in the same way, for the flag that
                // PopulateCardholderTree reads.
                CardholderShowCardDetail.Checked = true;
            }
            else
            {
                CardholderShowCardDetail.Checked = false;
            }

            SyncAllAvailability();

            // Set StatusView double-buffering to improve rendering
            SetDoubleBuffered(StatusView);
            // Called after SetDoubleBuffered, so the first fill of the grid is already drawn
            // double-buffered.
            UpdateStatusView();

            // ---------- Initiate Event Callbacks ------------

            // Main timer loop that will constantly update the client.
            UpdateTimer.Elapsed += DisplayUpdate;
            // The 100 ms interval is the delay before DisplayUpdate first runs.
            UpdateTimer.Interval = 100;
            // With AutoReset off, Elapsed fires once per enabling. Any further update cycles
            // depend on the timer being enabled again after each tick.
            UpdateTimer.AutoReset = false;
            UpdateTimer.Enabled = true;
        }
        // Disables Flickering on Icons!  THIS IS IMPORTANT FOR LOOPING UPDATES!
        public static void SetDoubleBuffered(DataGridView dgv)
        {
            // DoubleBuffered is a protected member of Control, so it can only be reached by
            // reflection with NonPublic and Instance flags. The null-conditional call turns a
            // failed lookup into no change rather than an exception.
            typeof(DataGridView).GetProperty("DoubleBuffered", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance)
                ?.SetValue(dgv, true, null);
        }

        private void MenuItem3_Click(object sender, EventArgs e)
        {
            // Closing goes through Main_FormClosing, which logs out any operator and stops the
            // timers.
            Close();
        }

        /// <summary>
        /// Dispatches toolbar clicks by the clicked button's Tag string rather than by its
        /// position. Tags that match no case do nothing.
        /// </summary>
        private void ToolBar1_ButtonClick(object sender, ToolBarButtonClickEventArgs e)
        {
            int ButtonIndex;
            string ButtonTag;
            string Result;
            CardholdersForm Cardholdersform;
            OrderCardsForm OrderCardsfrm;
            // The index is looked up first and then used to read the same button's Tag. This
            // requires every toolbar button to have a non-null Tag.
            ButtonIndex = MainToolBar.Buttons.IndexOf(e.Button);
            ButtonTag = MainToolBar.Buttons[ButtonIndex].Tag.ToString();
            switch (ButtonTag ?? "")
            {
                case "cards":
                    {
                        Cardholdersform = new CardholdersForm();
                        Cardholdersform.ShowDialog(this);
                        break;
                    }

                case "sync":
                    {
                        // The reply is upper-cased, so "false", "False" and "FALSE" are all
                        // treated alike. Any other reply goes straight to the sync step.
                        Result = s.SendCommandToServer("132", "", "", "", "", "", "", "", "").ToUpper();
                        if (Result == "FALSE")
                        {
                            if (Interaction.MsgBox("Not all of the devices in the system are connected.  Syncronization can only occur on connected devices.  If there are disconnected devices that need to be synced, you must reconnect to the devices before using Sync All." + "\r\r" + "Do you want to continue syncing only the currently connected devices?", MsgBoxStyle.YesNo, "Some Devices are Disconnected") == MsgBoxResult.No)
                            {
                                // Answering No leaves the switch without sending the sync command
                                // or changing the client status.
                                break;
                            }
                            // User doesn't care if devices are disconnected
                        }

                        // Reached when the first reply was not "FALSE" or the user chose to
                        // continue. The fifth argument carries "HIGH"; all others are empty
                        // strings.
                        s.SendCommandToServer("109", "", "", "", "HIGH", "", "", "", "");
                        ServerDataAccess dba = new ServerDataAccess();
                        // The status is set to "Ready." right after the command call returns.
                        dba.SetClientStatus("Ready.");
                        break;
                    }

                case "loginout":
                    {
                        // One button serves for both logging in and logging out, depending on the
                        // current operator state.
                        if (OperatorLoggedIn == true)
                        {
                            LogOut();
                        }
                        else
                        {
                            LogIn();
                        }

                        break;
                    }

                case "close":
                    {
                        Close();
                        break;
                    }

                case "devicestatus":
                    {
                        // StatusViewMode 0 and 1 select which status the grid shows. The two
                        // Pushed assignments keep buttons 8 and 9 mutually exclusive, so
                        // reordering the toolbar would push the wrong buttons.
                        StatusViewMode = 0;
                        MainToolBar.Buttons[8].Pushed = true;
                        MainToolBar.Buttons[9].Pushed = false;
                        break;
                    }

                case "doorstatus":
                    {
                        StatusViewMode = 1;
                        MainToolBar.Buttons[8].Pushed = false;
                        MainToolBar.Buttons[9].Pushed = true;
                        break;
                    }

                case "Help":
                    {
                        try
                        {
                            // The help page is resolved against the application's base directory,
                            // so it does not depend on the current working directory.
                            NativeMethods.OpenDocument(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TORRELIOHelp.htm"));
                        }
                        catch (SystemException)
                        {
                            // Any SystemException raised while opening the page is reported to the
                            // user as a missing file.
                            Interaction.MsgBox("Help file not found.", MsgBoxStyle.Critical, "File Not Found");
                        }

                        break;
                    }

                case "ReorderCards":
                    {
                        OrderCardsfrm = new OrderCardsForm();
                        // Unlike the cardholders dialog, this one is shown without an owner
                        // window.
                        OrderCardsfrm.ShowDialog();
                        break;
                    }
            }
        }

        private void MenuItem9_Click(object sender, EventArgs e)
        {
            AboutForm Form = new AboutForm();
            Form.ShowDialog(this);
        }

        private void MenuItem2_Click(object sender, EventArgs e)
        {
            CardholdersForm Cardholdersform;
            Cardholdersform = new CardholdersForm();
            Cardholdersform.ShowDialog(this);
        }
        /// <summary>
        /// Runs before the form closes.
        /// </summary>
        private void Main_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
        {
            // A logged-in operator is logged out before the timers stop, while the form is still closing.
            if (OperatorLoggedIn == true)
            {
                LogOut();
            }

            // Disable all timers
            TimeDisplayUpdate.Enabled = false;
            // Stopping the timers keeps them from starting new work on a form that is being torn
            // down.
            ClientInactivityTimer.Enabled = false;
            UpdateTimer.Enabled = false;
        }

        private void MenuItem48_Click(object sender, EventArgs e)
        {
            // Hands the vendor web address string to Process.Start.
            System.Diagnostics.Process.Start("www.accesscontrolvendor.example");
        }

        /// <summary>
        /// Toggles login from the menu. After a logout the method returns at once. Only the login
        /// branch resets the inactivity counter and reloads defaults, and it does so whether or not
        /// the login succeeds.
        /// </summary>
        private void MenuItem13_Click(object sender, EventArgs e)
        {
            if (OperatorLoggedIn == true)
            {
                LogOut();
                return;
            }
            else
            {
                LogIn();
            }

            // Zero restarts the inactivity count from the moment of this login attempt.
            Global.InactivityTimer = 0;
            ParameterHandler.LoadDefaultValues();
        }

        private void MenuItem14_Click(object sender, EventArgs e)
        {
            // Opening the options counts as activity, so the inactivity count is reset before the
            // modal dialog opens.
            Global.InactivityTimer = 0;
            var NewForm = new ClientOptionsForm();
            NewForm.ShowDialog(this);
            // Reloaded after the dialog closes so that any changes it saved take effect in this
            // session.
            ParameterHandler.LoadDefaultValues();
        }

        /// <summary>
        /// Assigns fixed tags to the first seven root nodes by position. The tree must therefore
        /// already hold at least seven roots, in this order. PopulateAdminTree and
        /// PopulateCardholderTree rely on the same order through Nodes[0] and Nodes[1].
        /// </summary>
        private void InitiateTree()
        {
            ItemTree.Nodes[0].Tag = "AdminMain";
            ItemTree.Nodes[1].Tag = "CardholderMain";
            ItemTree.Nodes[2].Tag = "NetworkMain";
            ItemTree.Nodes[3].Tag = "EventMain";
            ItemTree.Nodes[4].Tag = "RecurringMain";
            ItemTree.Nodes[5].Tag = "SchedulesMain";
            ItemTree.Nodes[6].Tag = "AccessLevelMain";
        }

        /// <summary>
        /// Rebuilds the cardholder branch from the "Cardholders" table, which must have FirstName,
        /// LastName and ID columns.
        /// </summary>
        private void PopulateCardholderTree(DataSet CardholdersDataset)
        {
            // When called from a non-UI thread, it marshals the same call with the same dataset
            // through Invoke and waits for it. If the form is already disposed, the
            // ObjectDisposedException is swallowed and the update is dropped.
            if (ItemTree.InvokeRequired)
            {
                var d = new PopulateCardholderTreeCallback(PopulateCardholderTree);
                try
                {
                    Invoke(d, new object[] { CardholdersDataset });
                }
                catch (ObjectDisposedException)
                {
                }
            }
            else
            {
                // Populate Cardholders.
                var rootNode = ItemTree.Nodes[1];
                // Clearing first makes the i-th row's node land at index i, which the
                // rootNode.Nodes[i] lookups below depend on.
                rootNode.Nodes.Clear();

                int i;
                int loopTo;
                string FirstName;
                string LastName;
                string CardholderID;
                int y;
                int loopTo1;

                for (i = 0, loopTo = CardholdersDataset.Tables["Cardholders"].Rows.Count - 1; i <= loopTo; i++)
                {
                    FirstName = Convert.ToString(CardholdersDataset.Tables["Cardholders"].Rows[i]["FirstName"]).TrimEnd();
                    LastName = Convert.ToString(CardholdersDataset.Tables["Cardholders"].Rows[i]["LastName"]).TrimEnd();
                    CardholderID = Convert.ToString(CardholdersDataset.Tables["Cardholders"].Rows[i]["ID"]).TrimEnd();
                    // Trailing spaces were trimmed above. For example, LastName "Doe  " and
                    // FirstName "Jane" give "Doe, Jane".
                    string NodeText = LastName + ", " + FirstName;
                    var NewNode = new TreeNode(NodeText);
                    rootNode.Nodes.Add(NewNode);
                    rootNode.Nodes[i].ImageIndex = 6;
                    rootNode.Nodes[i].SelectedImageIndex = 6;
                    // The tag joins a kind and an ID. Cardholder ID 42 gives "Cardholder/42".
                    rootNode.Nodes[i].Tag = "Cardholder/" + CardholderID;
                    // The global flag is read once per cardholder, so turning it off skips every
                    // card query and leaves the person nodes without children.
                    if (Global.ShowCardsInCardholderTree == true)
                    {
                        // Lookup the cardholder's security codes and retrieve their efficacy before adding them to the tree
                        ServerDataAccess Dba = new ServerDataAccess();
                        string selectedCardholderID = Convert.ToString(CardholdersDataset.Tables["Cardholders"].Rows[i]["ID"]).TrimEnd();
                        // Single quotes in the ID are doubled so the value stays inside the quoted
                        // SQL literal. O'Brien becomes O''Brien.
                        string SQLStr = "SELECT CardID, CardholderID, Status, AccessLevel FROM Cards WHERE CardholderID = '" + selectedCardholderID.Replace("'", "''") + "'";
                        DataSet CardholdersCards = Dba.RetrieveCustomDataset(SQLStr, "Cards");
                        int z = 0;
                        for (y = 0, loopTo1 = CardholdersCards.Tables["Cards"].Rows.Count - 1; y <= loopTo1; y++)
                        {
                            // z counts children added under NewNode, which starts empty, so
                            // Nodes[z - 1] is always the child just added (z equals y + 1).
                            z = z + 1;
                            string CardStatus = Dba.LookupCardStatus(Convert.ToString(CardholdersCards.Tables["Cards"].Rows[y]["CardID"]).TrimEnd()).TrimEnd();
                            string treeNodeText = Convert.ToString(CardholdersCards.Tables["Cards"].Rows[y]["CardID"]).TrimEnd() + " - " + CardStatus;
                            // Only the exact trimmed status "Active" gets an access level name
                            // appended. For example, card 1001 with level "Main" shows "1001 -
                            // Active - Main".
                            if (CardStatus == "Active")
                            {
                                treeNodeText = treeNodeText + " - " + Dba.ReturnAccessLevelNameByCardID(Convert.ToString(CardholdersCards.Tables["Cards"].Rows[y]["CardID"]).TrimEnd()).Trim();
                            }
                            if (Dba.CardExpires(CardholdersCards.Tables["Cards"].Rows[y]["CardID"].ToString().TrimEnd()))
                            {
                                // When CardExpires is true, the text gains " - Expires: " followed
                                // by the date in the current culture's short date format.
                                treeNodeText = treeNodeText + " - Expires: " + Dba.LookupCardExpirationDate(CardholdersCards.Tables["Cards"].Rows[y]["CardID"].ToString()).ToShortDateString();
                            }

                            var NewChildNode = new TreeNode(treeNodeText.Trim());
                            NewNode.Nodes.Add(NewChildNode);
                            NewNode.Nodes[z - 1].ImageIndex = 7;
                            NewNode.Nodes[z - 1].SelectedImageIndex = 7;
                            NewNode.Nodes[z - 1].Tag = "Card";
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Rebuilds the administrator branch at root index 0. It reads the same "Cardholders" table
        /// name but also needs an AdminLogin column; a missing column throws from the row indexer.
        /// </summary>
        private void PopulateAdminTree(DataSet CardholdersDataset)
        {
            // Uses the same UI-thread marshalling as PopulateCardholderTree, and likewise drops
            // the update if the form is already disposed.
            if (ItemTree.InvokeRequired)
            {
                var d = new PopulateAdminTreeCallback(PopulateAdminTree);
                try
                {
                    Invoke(d, new object[] { CardholdersDataset });
                }
                catch (ObjectDisposedException)
                {
                }
            }
            else
            {
                // Populate Administrators.
                var rootNode = ItemTree.Nodes[0];
                // Clearing first makes row i's node sit at index i for the lookups in the loop.
                rootNode.Nodes.Clear();

                int i;
                int loopTo;
                string FirstName;
                string LastName;
                string AdminLogin;
                string CardholderID;
                int y;
                int loopTo1;

                for (i = 0, loopTo = CardholdersDataset.Tables["Cardholders"].Rows.Count - 1; i <= loopTo; i++)
                {
                    FirstName = Convert.ToString(CardholdersDataset.Tables["Cardholders"].Rows[i]["FirstName"]).TrimEnd();
                    LastName = Convert.ToString(CardholdersDataset.Tables["Cardholders"].Rows[i]["LastName"]).TrimEnd();
                    AdminLogin = Convert.ToString(CardholdersDataset.Tables["Cardholders"].Rows[i]["AdminLogin"]).TrimEnd();
                    // Row Doe, Jane with login jdoe gives "Doe, Jane [jdoe]".
                    string NodeText = LastName + ", " + FirstName + " [" + AdminLogin + "]";
                    CardholderID = Convert.ToString(CardholdersDataset.Tables["Cardholders"].Rows[i]["ID"]).TrimEnd();
                    var NewNode = new TreeNode(NodeText);
                    rootNode.Nodes.Add(NewNode);
                    rootNode.Nodes[i].ImageIndex = 0;
                    rootNode.Nodes[i].SelectedImageIndex = 0;
                    // Administrator nodes are tagged "Administrator/" plus the ID, so the tag
                    // alone tells them apart from "Cardholder/" nodes.
                    rootNode.Nodes[i].Tag = "Administrator/" + CardholderID;
                    // Card children are controlled here by ShowCardsInAdminTree, independently of
                    // the cardholder branch's flag.
                    if (Global.ShowCardsInAdminTree == true)
                    {
                        // Lookup the cardholder's security codes and retrieve their efficacy before adding them to the tree
                        ServerDataAccess Dba = new ServerDataAccess();
                        string selectedCardholderID = Convert.ToString(CardholdersDataset.Tables["Cardholders"].Rows[i]["ID"]).TrimEnd();
                        // Same query and quote doubling as the cardholder branch, keyed on this
                        // row's ID.
                        string SQLStr = "SELECT CardID,CardholderID,Status,AccessLevel FROM Cards WHERE CardholderID = '" + selectedCardholderID.Replace("'", "''") + "'";
                        DataSet CardholdersCards = Dba.RetrieveCustomDataset(SQLStr, "Cards");
                        int z = 0;
                        for (y = 0, loopTo1 = CardholdersCards.Tables["Cards"].Rows.Count - 1; y <= loopTo1; y++)
                        {
                            // As in the cardholder branch, Nodes[z - 1] always addresses the card
                            // node just added.
                            z = z + 1;
                            string CardStatus = Dba.LookupCardStatus(Convert.ToString(CardholdersCards.Tables["Cards"].Rows[y]["CardID"]).TrimEnd()).TrimEnd();
                            string treeNodeText = Convert.ToString(CardholdersCards.Tables["Cards"].Rows[y]["CardID"]).TrimEnd() + " - " + CardStatus;
                            // The access level name is appended only for the exact status
                            // "Active".
                            if (CardStatus == "Active")
                            {
                                treeNodeText = treeNodeText + " - " + Dba.ReturnAccessLevelNameByCardID(Convert.ToString(CardholdersCards.Tables["Cards"].Rows[y]["CardID"]).TrimEnd()).Trim();
                            }
                            if (Dba.CardExpires(CardholdersCards.Tables["Cards"].Rows[y]["CardID"].ToString().TrimEnd()))
                            {
                                // Appends the expiry in the current culture's short date format
                                // when CardExpires reports true.
                                treeNodeText = treeNodeText + " - Expires: " + Dba.LookupCardExpirationDate(CardholdersCards.Tables["Cards"].Rows[y]["CardID"].ToString()).ToShortDateString();
                            }

                            var NewChildNode = new TreeNode(treeNodeText.Trim());
                            NewNode.Nodes.Add(NewChildNode);
                            NewNode.Nodes[z - 1].ImageIndex = 7;
                            NewNode.Nodes[z - 1].SelectedImageIndex = 7;
                            NewNode.Nodes[z - 1].Tag = "Card";
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Runs both queries on the calling thread and then hands the results to the handler, which
        /// switches to the UI thread if needed. The network query keeps only rows whose Type is
        /// '0', ordered by IP and then Port.
        /// </summary>
        public void PopulateTCPIPNetworks()
        {
            // Populate the Map's Devices Node

            // Retrieve Networks and Devices on each of them
            ServerDataAccess Dba = new ServerDataAccess();
            DataSet tcpipNetworksDataset = Dba.RetrieveCustomDataset("SELECT Name,NetworkID,IP,Port FROM Networks WHERE Type = '0' ORDER BY IP,Port;", "Networks");
            // All devices are read, including disabled ones, since this query has no WHERE clause.
            DataSet devicesDataset = Dba.RetrieveCustomDataset("SELECT DeviceName,DeviceID,DeviceType,NetworkID,Property1,Property2, Enabled FROM Devices;", "Devices");
            PopulateTCPIPNetworksHandler(tcpipNetworksDataset, devicesDataset);
        }

        /// <summary>
        /// Rebuilds the children of the root node named "Devices" from the "Devices" table. The
        /// node is found by name, not by position, unlike the admin and cardholder branches.
        /// </summary>
        public void PopulateTCPIPNetworksHandler(DataSet NetworksDataset, DataSet DevicesDataset)
        {
            // When called off the UI thread, it re-invokes itself with both datasets and drops the
            // update if the form has been disposed.
            if (ItemTree.InvokeRequired)
            {
                var d = new PopulateTCPIPTreeCallback(PopulateTCPIPNetworksHandler);
                try
                {
                    Invoke(d, new object[] { NetworksDataset, DevicesDataset });
                }
                catch (ObjectDisposedException)
                {
                }
            }
            else
            {
                string DeviceName;
                string DeviceID;
                string DeviceType;
                int i;
                int loopTo;
                int j;
                int loopTo1;
                string IP;
                string Port;

                // Populate Devices.
                var deviceRootNode = ItemTree.Nodes["Devices"];
                // Clears old device nodes so repeated calls do not pile up duplicates.
                deviceRootNode.Nodes.Clear();

                ServerDataAccess Dba = new ServerDataAccess();

                for (i = 0, loopTo = DevicesDataset.Tables["Devices"].Rows.Count - 1; i <= loopTo; i++)
                {
                    DeviceName = Convert.ToString(DevicesDataset.Tables["Devices"].Rows[i]["DeviceName"]).TrimEnd();
                    DeviceID = Convert.ToString(DevicesDataset.Tables["Devices"].Rows[i]["DeviceID"]).TrimEnd();
                    DeviceType = Convert.ToString(DevicesDataset.Tables["Devices"].Rows[i]["DeviceType"]).TrimEnd();
                    // The IP and port shown come from a lookup by DeviceID, not from the dataset
                    // row.
                    IP = Dba.LookupIPByDeviceID(DeviceID);
                    Port = Dba.LookupPortByDeviceID(DeviceID);
                    var NewNode = new TreeNode();
                    NewNode = new TreeNode(DeviceName + " [" + IP + ":" + Port + "]");
                    deviceRootNode.Nodes.Add(NewNode);
                    // Add appends, so LastNode.Index is the index of the node just added. Image 24
                    // stays as the default for any type not listed in the switch.
                    deviceRootNode.Nodes[deviceRootNode.LastNode.Index].ImageIndex = 24;
                    deviceRootNode.Nodes[deviceRootNode.LastNode.Index].SelectedImageIndex = 24;
                    // Device types "8", "100", "110", "150" and "160" all switch to image 7. Any
                    // other string, including an empty one, keeps image 24.
                    switch (DeviceType ?? "")
                    {
                        case "8":
                            {
                                deviceRootNode.Nodes[deviceRootNode.LastNode.Index].ImageIndex = 7;
                                deviceRootNode.Nodes[deviceRootNode.LastNode.Index].SelectedImageIndex = 7;
                                break;
                            }

                        case "100":
                            {
                                deviceRootNode.Nodes[deviceRootNode.LastNode.Index].ImageIndex = 7;
                                deviceRootNode.Nodes[deviceRootNode.LastNode.Index].SelectedImageIndex = 7;
                                break;
                            }

                        case "110":
                            {
                                deviceRootNode.Nodes[deviceRootNode.LastNode.Index].ImageIndex = 7;
                                deviceRootNode.Nodes[deviceRootNode.LastNode.Index].SelectedImageIndex = 7;
                                break;
                            }

                        case "150":
                            {
                                deviceRootNode.Nodes[deviceRootNode.LastNode.Index].ImageIndex = 7;
                                deviceRootNode.Nodes[deviceRootNode.LastNode.Index].SelectedImageIndex = 7;
                                break;
                            }

                        case "160":
                            {
                                deviceRootNode.Nodes[deviceRootNode.LastNode.Index].ImageIndex = 7;
                                deviceRootNode.Nodes[deviceRootNode.LastNode.Index].SelectedImageIndex = 7;
                                break;
                            }
                    }


                    // The tag is set after the switch on the same last node, giving for example
                    // "Device/17".
                    deviceRootNode.Nodes[deviceRootNode.LastNode.Index].Tag = "Device/" + DeviceID;
                    // A count of zero or less adds no door children.
                    int numberOfDoors = Dba.NumberOfDoorsByDeviceID(DeviceID);
                    if (numberOfDoors > 0)
                    {
                        // Doors are fetched by zero-based position on the device. Because NewNode
                        // starts empty, NewNode.Nodes[j] is the door just added.
                        for (j = 0, loopTo1 = numberOfDoors - 1; j <= loopTo1; j++)
                        {
                            // Add door names
                            string DoorName = Dba.RetrieveDoorName(DeviceID, j);
                            string DoorID = Dba.RetrieveDoorID(DeviceID, j);
                            var NewChildNode = new TreeNode(DoorName);
                            NewNode.Nodes.Add(NewChildNode);
                            NewNode.Nodes[j].ImageIndex = 19; // Door
                            NewNode.Nodes[j].SelectedImageIndex = 19; // Door
                            // Door nodes carry "Door/" plus the ID returned for that position,
                            // which is separate from the display name.
                            NewNode.Nodes[j].Tag = "Door/" + DoorID;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Reads every column of every schedule on the calling thread.
        /// </summary>
        private void PopulateSchedulesTree()
        {
            // Populate the Schedules Node

            // Retrieve Schedules
            ServerDataAccess Dba = new ServerDataAccess();
            DataSet SchedulesDataset = Dba.RetrieveCustomDataset("SELECT * FROM Schedules;", "Schedules");
            // The fetched dataset is passed as-is to PopulateSchedulesTreeHandler, which builds
            // the nodes.
            PopulateSchedulesTreeHandler(SchedulesDataset);
        }
    }
}
