/*
 * Handles the main window's device menus, popups, toolbar and utility items, plus a timer-driven
 * refresh of its trees and views. The enable/disable toggles first write the new state through
 * ServerDataAccess and then send a command with SendCommandToServer on the s field. The matching
 * Popup handlers reload each check mark from the database just before the menu opens.
 * DisplayUpdate polls several last-change values, repopulates only the areas whose value moved
 * since the previous pass, pulls new activity and then restarts the static UpdateTimer. Device IDs
 * come either from SelectedDeviceID or from TreeTag with its first seven characters cut off.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using System.Data;

namespace DalvaNix
{
    public partial class Main : Form
    {
        #region Other Variable Definition

        

 






        #endregion

        #region Menu Event Handlers

        #region Highpower One specific functions

        /// <summary>
        /// Toggles the enabled state of the device in SelectedDeviceID. The check mark is read
        /// before it is flipped, so it must already show the stored state;
        /// StatusPopupHighpowerOne_Popup sets it from the database when the menu opens. The
        /// database update runs before the server command, so if ChangeDeviceEnabledStatus throws,
        /// no command is sent and the check mark stays as it was.
        /// </summary>
        private void MenuItem294_Click(object sender, EventArgs e) // Hipo - Async with Popup - Enable/Disable
        {
            var ServerDataAccess = new ServerDataAccess();
            string DeviceIDToChange;

            if (MenuItem294.Checked) // was checked...will now be disabled
            {
                DeviceIDToChange = SelectedDeviceID;
                ServerDataAccess.ChangeDeviceEnabledStatus(DeviceIDToChange, false);
                s.SendCommandToServer("103", DeviceIDToChange, "", "", "HIGH", "", "", "", ""); // Disable Command Only for now
                MenuItem294.Checked = false;
            }
            else
            {
                DeviceIDToChange = SelectedDeviceID;
                ServerDataAccess.ChangeDeviceEnabledStatus(DeviceIDToChange, true);
                s.SendCommandToServer("102", DeviceIDToChange, "", "", "HIGH", "", "", "", ""); // Enable Command Only for now
                MenuItem294.Checked = true;
            }
        }
        #endregion

        #region Standard device functions

        #region internal MenuItem Enabled4

        /// <summary>
        /// Same toggle as MenuItem294_Click, but the device ID comes from TreeTag rather than
        /// SelectedDeviceID; DeviceMenuSynchronous_Popup keeps Enabled4's check mark in step with
        /// the database.
        /// </summary>
        private void Enabled4_Click(object sender, EventArgs e)
        {
            string DeviceIDToChange;
            var ServerDataAccess = new ServerDataAccess();

            if (Enabled4.Checked) // was checked...will now be disabled
            {
                // Substring(7) drops the first seven characters and TrimEnd strips trailing white
                // space, so a tag "ABCDEFG42  " gives "42". A tag of exactly seven characters
                // gives an empty ID, and a shorter one throws ArgumentOutOfRangeException.
                DeviceIDToChange = TreeTag.Substring(7).TrimEnd();
                ServerDataAccess.ChangeDeviceEnabledStatus(DeviceIDToChange, false);
                s.SendCommandToServer("103", DeviceIDToChange, "", "", "HIGH", "", "", "", ""); // Disable Command Only for now
                Enabled4.Checked = false;
            }
            else
            {
                DeviceIDToChange = TreeTag.Substring(7).TrimEnd();
                ServerDataAccess.ChangeDeviceEnabledStatus(DeviceIDToChange, true);
                s.SendCommandToServer("102", DeviceIDToChange, "", "", "HIGH", "", "", "", ""); // Enable Command Only for now
                Enabled4.Checked = true;
            }
        }

        #endregion

        #region MenuItem306

        /// <summary>
        /// Same toggle again, for MenuItem306, whose check mark DeviceMenu9000_Popup loads from the
        /// database.
        /// </summary>
        private void MenuItem306_Click(object sender, EventArgs e) // Enable/Disable
        {
            var ServerDataAccess = new ServerDataAccess();
            string DeviceIDToChange;

            if (MenuItem306.Checked) // was checked...will now be disabled
            {
                DeviceIDToChange = TreeTag.Substring(7).TrimEnd();
                ServerDataAccess.ChangeDeviceEnabledStatus(DeviceIDToChange, false);
                s.SendCommandToServer("103", DeviceIDToChange, "", "", "HIGH", "", "", "", ""); // Disable Command Only for now
                MenuItem306.Checked = false;
            }
            else
            {
                DeviceIDToChange = TreeTag.Substring(7).TrimEnd();
                ServerDataAccess.ChangeDeviceEnabledStatus(DeviceIDToChange, true);
                s.SendCommandToServer("102", DeviceIDToChange, "", "", "HIGH", "", "", "", ""); // Enable Command Only for now
                MenuItem306.Checked = true;
            }
        }

        #endregion

        #region Popup handlers

        #region DeviceMenuAsyncronous_Popup

        /// <summary>
        /// Runs as the menu opens, so Enabled1 shows the stored enabled state of the device named
        /// by TreeTag before any item is clicked.
        /// </summary>
        private void DeviceMenuAsyncronous_Popup(object sender, EventArgs e)
        {
            var DeviceID = TreeTag.Substring(7).TrimEnd();
            var ServerDataAccess = new ServerDataAccess();

            Enabled1.Checked = ServerDataAccess.LookupEnableStatusByDeviceID(DeviceID);
        }

        #endregion

        #region DeviceMenuSynchronous_Popup

        /// <summary>
        /// Loads Enabled4's check mark so that Enabled4_Click reads the stored state when it
        /// decides which way to toggle.
        /// </summary>
        private void DeviceMenuSynchronous_Popup(object sender, EventArgs e)
        {
            var DeviceID = TreeTag.Substring(7).TrimEnd();
            var ServerDataAccess = new ServerDataAccess();
            
            Enabled4.Checked = ServerDataAccess.LookupEnableStatusByDeviceID(DeviceID);
        }

        #endregion

        #region DeviceMenu9000_Popup

        /// <summary>
        /// Loads MenuItem306's check mark for MenuItem306_Click in the same way.
        /// </summary>
        private void DeviceMenu9000_Popup(object sender, EventArgs e)
        {
            var DeviceID = TreeTag.Substring(7).TrimEnd();
            var ServerDataAccess = new ServerDataAccess();

            MenuItem306.Checked = ServerDataAccess.LookupEnableStatusByDeviceID(DeviceID);
        }

        #endregion

        #region StatusPopupAsyncronous_Popup

        /// <summary>
        /// Status popups take the device from SelectedDeviceID instead of TreeTag; this one loads
        /// Enabled2.
        /// </summary>
        private void StatusPopupAsyncronous_Popup(object sender, EventArgs e)
        {
            var ServerDataAccess = new ServerDataAccess();
            var DeviceID = SelectedDeviceID;

            Enabled2.Checked = ServerDataAccess.LookupEnableStatusByDeviceID(DeviceID);
        }

        #endregion

        #region StatusPopupSyncronous_Popup

        /// <summary>
        /// Loads Enabled3 from the stored enabled state of SelectedDeviceID.
        /// </summary>
        private void StatusPopupSyncronous_Popup(object sender, EventArgs e)
        {
            var ServerDataAccess = new ServerDataAccess();
            var DeviceID = SelectedDeviceID;

            Enabled3.Checked = ServerDataAccess.LookupEnableStatusByDeviceID(DeviceID);
        }

        #endregion

        #region StatusPopupHighpowerOne_Popup

        /// <summary>
        /// Loads MenuItem294's check mark, which MenuItem294_Click reads to choose between disable
        /// and enable.
        /// </summary>
        private void StatusPopupHighpowerOne_Popup(object sender, EventArgs e)
        {
            var ServerDataAccess = new ServerDataAccess();
            var DeviceID = SelectedDeviceID;

            MenuItem294.Checked = ServerDataAccess.LookupEnableStatusByDeviceID(DeviceID);
        }

        #endregion

        #endregion
        #endregion

        #region  Display Update Timer

        #region Tags

        /// <summary>
        /// Static, so one timer is shared by every Main instance; DisplayUpdate calls Start on it
        /// in its finally block after each pass.
        /// </summary>
        public static System.Timers.Timer UpdateTimer = new System.Timers.Timer();
        #endregion

        #region Delegates

        public delegate void AccessLevelsTreeCallback(DataSet AccessLevelsDatset);

        public delegate void AccessLevelsTreeFPCallback(DataSet AccessLevelsFPDatset, DataSet AccessLevelMatrixFPDataset);

        public delegate void ClearInfoPostCallback();

        public delegate void InfoPostCallback(string TestToPost);

        public delegate void PopulateAdminTreeCallback(DataSet CardholdersDataset);

        public delegate void PopulateCardholderTreeCallback(DataSet CardholdersDataset);

        public delegate void PopulateEventHolidaysCallback(DataSet EventHolidaysDataset);

        public delegate void PopulateRS232TreeCallback(DataSet NetworksDataset, DataSet DevicesDataset);

        public delegate void PopulateRecurringHolidaysCallback(DataSet EventHolidaysDataset);

        public delegate void PopulateSchedulesTreeCallback(DataSet SchedulesDatset);

        public delegate void PopulateStatusViewCallback(DataSet PingDeviceList);

        public delegate void PopulateTCPIPTreeCallback(DataSet NetworksDataset, DataSet DevicesDataset);

        public delegate void SetClientUpdateTimeCallback(string TSString);

        public delegate void SetStatusBarTextCallback(string AdminName, string T, string D);

        public delegate void UpdateActivityCallback(DataSet HistoryDataset);

        public delegate void UpdateStatusViewCallback();

        #endregion
        /// <summary>
        /// Timer Elapsed handler that refreshes the display in one pass. For each area it reads a
        /// last-change value and repopulates only when that value differs from the one kept from
        /// the previous pass. The Previous field is updated only after the populate call returns,
        /// so if that call throws, the next pass tries again. Any exception goes to a message box,
        /// and the finally block posts "Ready." and starts UpdateTimer on every path.
        /// </summary>
        private void DisplayUpdate(object sender, System.Timers.ElapsedEventArgs e)
        {
            var ServerDataAccess = new ServerDataAccess();

               try
            {
                CardholdersLastChange = ServerDataAccess.LookupCardholdersLastChange();
                if (CardholdersLastChange != PreviousCardholdersLastChange)
                {
                    // Administrators (AdminBoolean = 1) and other cardholders (AdminBoolean = 0)
                    // fill separate trees, each sorted by last name. If the change value matches
                    // last pass, both queries are skipped.
                    PopulateAdminTree(ServerDataAccess.RetrieveCustomDataset("SELECT FirstName,LastName,AdminLogin,ID,PIN,FPStatus,FPAccessLevel,FPsExpire,FPExpirationDate,FPMode FROM Cardholders WHERE AdminBoolean = 1 ORDER BY Lastname", "Cardholders"));
                    PopulateCardholderTree(ServerDataAccess.RetrieveCustomDataset("SELECT FirstName,LastName,AdminLogin,ID,PIN,FPStatus,FPAccessLevel,FPsExpire,FPExpirationDate,FPMode FROM Cardholders WHERE AdminBoolean = 0 ORDER BY Lastname", "Cardholders"));
                    PreviousCardholdersLastChange = CardholdersLastChange;
                }
                HardwareLastChange = ServerDataAccess.LookupHardwareLastChange();
                if (HardwareLastChange != PreviousHardwareLastChange)
                {
                    PopulateTCPIPNetworks();
                    PreviousHardwareLastChange = HardwareLastChange;
                }
                AccessLevelLastChange = ServerDataAccess.LookupAccessLevelLastChange();
                if (AccessLevelLastChange != PreviousAccessLevelLastChange)
                {
                    PopulateAccessLevelsTree();
                    PreviousAccessLevelLastChange = AccessLevelLastChange;
                }
                SchedulesLastChange = ServerDataAccess.LookupSchedulesLastChange();
                if (SchedulesLastChange != PreviousSchedulesLastChange)
                {
                    PopulateSchedulesTree();
                    PreviousSchedulesLastChange = SchedulesLastChange;
                }
                EventHolidaysLastChange = ServerDataAccess.LookupEventHolidaysLastChange();
                if (EventHolidaysLastChange != PreviousEventHolidaysLastChange)
                {
                    PopulateEventHolidaysTree();
                    PreviousEventHolidaysLastChange = EventHolidaysLastChange;
                }
                RecurringHolidaysLastChange = ServerDataAccess.LookupRecurringLastChange();
                if (RecurringHolidaysLastChange != PreviousRecurringHolidaysLastChange)
                {
                    PopulateRecurringHolidaysTree();
                    PreviousRecurringHolidaysLastChange = RecurringHolidaysLastChange;
                }

                // The local s shadows the s field, so this.s is written out to call
                // SendCommandToServer on the field. The reply is kept as text and parsed below as
                // a date and time.
                string s = this.s.SendCommandToServer("131","","","","","","","","");
                // New history is fetched with the check time from the previous pass before that
                // time is replaced. Each pass therefore asks for activity since the last server
                // time it received.
                var NewHistory = CheckForNewHistoryActivity(LastActivityCheckTime);
                UpdateActivityHandler(NewHistory);

                // ParseExact with "G" and en-US expects that culture's general pattern:
                // month/day/year, then hours:minutes:seconds and AM or PM. Any other reply throws
                // FormatException, which the catch reports. In that case LastActivityCheckTime and
                // the status view stay unchanged for this pass, so the next pass asks again from
                // the same time.
                DateTime tempDate = DateTime.ParseExact(s, "G",
                                  new System.Globalization.CultureInfo("en-US"));
                LastActivityCheckTime = tempDate;

                UpdateStatusView();
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
            finally
            {
                InfoPost("Ready.");
                Main.UpdateTimer.Start();
            }
        }

        #endregion

        #region Traditional device functions

        #region MenuItem138

        /// <summary>
        /// Sends the enable command and then a command 104 carrying "202" for the device in
        /// TreeTag. Unlike the toggle handlers, it does not change the enabled flag in the
        /// database. Its only difference from MenuItem290_Click is the "t" passed as the third
        /// argument.
        /// </summary>
        private void MenuItem138_Click(object sender, EventArgs e) // STD
        {
            string DeviceIDToChange;

            DeviceIDToChange = TreeTag.Substring(7).TrimEnd();
            s.SendCommandToServer("102",DeviceIDToChange,"","","HIGH","","","",""); // Enable Command Only for now
            s.SendCommandToServer("104",DeviceIDToChange,"t","","HIGH","202","","",""); // Force Retransmit
        }

        #endregion

        #region MenuItem290

        private void MenuItem290_Click(object sender, EventArgs e) // STD
        {
            string DeviceIDToChange;

            DeviceIDToChange = TreeTag.Substring(7).TrimEnd();
            s.SendCommandToServer("102",DeviceIDToChange,"","","HIGH","","","",""); // Enable Command Only for now
            s.SendCommandToServer("104",DeviceIDToChange,"","","HIGH","202","","",""); // Force Retransmit
        }

        #endregion

        #region MenuItem284

        /// <summary>
        /// Same pair of commands as MenuItem290_Click, aimed at SelectedDeviceID instead of the
        /// TreeTag device.
        /// </summary>
        private void MenuItem284_Click(object sender, EventArgs e) // STD
        {
            s.SendCommandToServer("102", SelectedDeviceID, "", "", "HIGH", "", "", "", ""); // Enable Command Only for now
            s.SendCommandToServer("104", SelectedDeviceID, "", "", "HIGH", "202", "", "", ""); // Force Retransmit
        }
        #endregion

        #region MenuItem308_Click

        private void MenuItem308_Click(object sender, EventArgs e)
        {
            // Same TreeTag rule as elsewhere: the ID is the tag past its first seven characters,
            // with trailing spaces removed. The same ID is used for both the connection check and
            // the sync.
            var DeviceID = TreeTag.Substring(7).TrimEnd();

            //check if sever knows this device is connected to prevent potential hang on send
            var result = s.SendCommandToServer("133", DeviceID, "", "", "", "", "", "", "");

            // Only a "FALSE" reply, trimmed and upper-cased, blocks the sync. Any other reply lets
            // command 106 go through.
            if (result.ToString().Trim().ToUpper() == "FALSE")
            {
                Interaction.MsgBox("This device is not connected.  Syncronization can only occur on connected devices.  Reconnect to the device manually before Sync.", MsgBoxStyle.Information, "Some Devices are Disconnected");
            }
            else
            {
                s.SendCommandToServer("106", DeviceID, "", "", "HIGH", "", "", "", ""); // Full Sync
            }
        }
        #endregion

        #endregion

        #region Security menu event handlers

        /// <summary>
        /// Opens the extended card-expiration report generator modally; the handler returns once
        /// that dialog closes.
        /// </summary>
        private void MenuItem304_Click(object sender, EventArgs e)
        {
            var DateInterval = new Generator_CardsExpirationReportExtended();

            DateInterval.ShowDialog();
        }

        #endregion

        #region Utilities menu event handlers

        #region MenuItem291

        /// <summary>
        /// The device ID is set through the object initializer before ShowDialog, so the clock-set
        /// dialog already has it when it opens. MenuItem285_Click does the same with
        /// SelectedDeviceID.
        /// </summary>
        private void MenuItem291_Click(object sender, EventArgs e) // HPOne - Clock Set
        {
            var Dialog = new ClockSetHighpowerOne {DeviceIDExternal = TreeTag.Substring(7).TrimEnd()};
            Dialog.ShowDialog();
        }

        #endregion

        #region MenuItem285

        private void MenuItem285_Click(object sender, EventArgs e) // HPOne - Clock Set
        {
            var Dialog = new ClockSetHighpowerOne {DeviceIDExternal = SelectedDeviceID};
            Dialog.ShowDialog();
        }

        #endregion

        #region MenuItem56 - Add Device

        /// <summary>
        /// AddDevice is shown modally with this form as owner, so the TCP/IP tree is rebuilt only
        /// after it closes. The refresh, the status check and SyncAllAvailability run whether or
        /// not a device was added.
        /// </summary>
        private void MenuItem56_Click(object sender, EventArgs e)
        {
            var AddDevForm = new AddDevice();
            AddDevForm.ShowDialog(this);

            PopulateTCPIPNetworks();

            var ServerDataAccess = new ServerDataAccess();
            // The client status message is set only when Global.SyncableDevicesPresent returns
            // true.
            if (Global.SyncableDevicesPresent())
            {
                ServerDataAccess.SetClientStatus("System requires full synchronization.");
            }

            SyncAllAvailability();
        }

        #endregion

        #region MenuItem300 - Delete Device

        /// <summary>
        /// Deletes the selected device and its network after a Yes/No prompt that shows the
        /// device's IP and port. Any exception is swallowed and the handler returns quietly, yet
        /// the finally block still calls HardwareLastChangeStamp. It does so on a new
        /// ServerDataAccess, since the one declared in the try is out of scope there.
        /// AccessLevelLastChangeStamp runs only when the try completes.
        /// </summary>
        private void MenuItem300_Click(object sender, EventArgs e)
        {
            string NetworkID;

            try
            {
                var ServerDataAccess = new ServerDataAccess();
                var ReaderIP = ServerDataAccess.LookupIPByDeviceID(SelectedDeviceID);
                var ReaderPort = ServerDataAccess.LookupPortByDeviceID(SelectedDeviceID);

                if (Interaction.MsgBox("Are you sure you want to delete this device [" + ReaderIP + ":" + ReaderPort + "] ?", MsgBoxStyle.YesNo, "Delete Device?") == MsgBoxResult.Yes)
                {
                    var DeviceToDelete = SelectedDeviceID;
                    s.SendCommandToServer("103", DeviceToDelete, "", "", "HIGH", "", "", "", ""); // Disable Command Only for now
                    // The network ID is looked up while the device record still exists, since the
                    // lookup goes by device ID; the network row is deleted right after the device
                    // row.
                    NetworkID = ServerDataAccess.LookupNetworkIDByDeviceID(DeviceToDelete);

                    ServerDataAccess.DeleteDeviceByDeviceID(DeviceToDelete, Global.AdminID);
                    ServerDataAccess.DeleteNetworkByID(NetworkID,Global.AdminID);
                       
                }
                // These steps run after both Yes and No. The client status returns to "Ready."
                // only when no syncable device is left.
                SyncAllAvailability();
                if (!Global.SyncableDevicesPresent())
                {
                    ServerDataAccess.SetClientStatus("Ready.");
                }

                ServerDataAccess.AccessLevelLastChangeStamp();
            }
            catch (Exception)
            {
                return;
            }
            finally
            {
                var serverDataAccess = new ServerDataAccess();
                serverDataAccess.HardwareLastChangeStamp();
            }
        }

        #endregion

        #region CSV_Data_Import - Menu Item

        /// <summary>
        /// CSVMapping is opened with Show, not ShowDialog, so this handler returns at once and the
        /// mapping window stays open alongside the main form. Nothing happens if the file dialog is
        /// cancelled.
        /// </summary>
        private void CSV_Data_Import_Click(object sender, EventArgs e)
        {
            var fileDialog = new OpenFileDialog
            {
                Title = "Specify Name of CSV File",
                DefaultExt = ".csv",
                Filter = "Comma Separated Values File (*.csv)|*.csv",
                ValidateNames = true,
                AddExtension = true,
                CheckPathExists = true
            };


            if (fileDialog.ShowDialog() == DialogResult.OK)
            {
                var csvImport = new CSVMapping();
                csvImport.SetFilename(fileDialog.FileName);
                csvImport.Show();
            }
        }

        #endregion

        #region Toolbar event handlers

        /// <summary>
        /// The backup import dialog is modal, so the non-admin cardholder tree is reloaded only
        /// after it closes. A cancelled file dialog skips both steps.
        /// </summary>
        private void ToolBarHighpowerOneBackupClick(object sender, EventArgs e)
        {
            var fileDialog = new OpenFileDialog
            {
                Title = "Select Onboard Screen Backup File",
                DefaultExt = "dat",
                Filter = "Data File|*.dat",
                FileName = "cardUserList.dat",
                ValidateNames = true,
                AddExtension = true,
                CheckPathExists = true
            };

            if (fileDialog.ShowDialog() == DialogResult.OK)
            {
                var hp1BackupImport = new HP1BackupImport();
                hp1BackupImport.SetFilename(fileDialog.FileName);
                hp1BackupImport.ShowDialog();

                var serverDataAccess = new ServerDataAccess();
                PopulateCardholderTree(serverDataAccess.RetrieveCustomDataset("SELECT FirstName,LastName,AdminLogin,ID,PIN,FPStatus,FPAccessLevel,FPExpirationDate,FPsExpire,FPMode FROM Cardholders WHERE AdminBoolean = 0 ORDER BY Lastname", "Cardholders"));
            }
        }
        #endregion

        private void MenuItem97_Click(object sender, EventArgs e)
        {
        }
        #endregion

        #region Public Utilities

        /// <summary>
        /// Joins the entries that GetIPv4List puts in IPList[1] to IPList[count], comma separated,
        /// with no trailing comma. Entries A and B give "A,B". A count of zero, including the WMI
        /// failure cases, gives an empty string.
        /// </summary>
        public static string BuildClientIPAddressString()
        {
            var maxListItems = GetIPv4List();
            var s = "";

            for (var i = 1; i <= maxListItems; i++)
            {
                if (i > 1) // Don't put a comma before the first entry
                {
                    s += ",";
                }
                s += IPList[i];
            }
            return s;
        }

        /// <summary>
        /// Lists the machine's IPv4 addresses through a WMI query on
        /// Win32_NetworkAdapterConfiguration and stores them in the static IPList. The list is
        /// 1-based with slot 0 left unused, and the method returns how many were stored. Adapters
        /// whose IPAddress is null are passed over, and an address already listed is kept once. Any
        /// address with a colon after its first character is treated as IPv6 and skipped. A
        /// ManagementException or NotImplementedException returns 0.
        /// </summary>
        public static int GetIPv4List()
        {
            try
            {
                // Resetting to one empty slot discards the previous call's list before counting
                // starts again at zero.
                IPList = new string[1];
           var ListMaxSize = 0;
                var search = new System.Management.ManagementObjectSearcher("SELECT * FROM Win32_NetworkAdapterConfiguration");
                var queryCollection = search.Get();
                foreach (System.Management.ManagementObject mo in queryCollection.Cast<System.Management.ManagementObject>())
                {
                    if (mo["IPAddress"] != null)
                    {
                        var ip = "";
                        foreach (string ad in (string[])mo["IPAddress"])
                        {
                            var Find = false;
                            // The array is grown to count + 2 before the address is checked, so
                            // there is always a free slot at index count + 1. A skipped address
                            // leaves that slot empty and the array one longer than the count.
                            Array.Resize(ref IPList, ListMaxSize + 1 + 1);
                            ip = ad;

                            // Linear search of the stored entries. With addresses X, X, Y, the
                            // second X matches slot 1 and only X and Y are kept, for a count of 2.
                            for (var i = 1; i <= ListMaxSize; i++)
                            {
                                if ((IPList[i] ?? "") == (ip ?? ""))
                                {
                                    Find = true;
                                }
                            }
                            if (ip.IndexOf(":", StringComparison.Ordinal)>0)
                            {
                                Find = true;
                            }
                            if (!Find) // IPv6 addresses are skipped
                            {
                                ListMaxSize++;
                                // IPList[ListMaxSize] is still null here, and concatenating null
                                // with ad yields just ad.
                                IPList[ListMaxSize] = IPList[ListMaxSize] + ad;
                            }
                            Find = false;
                        } // ad
                    }
                }
                return ListMaxSize;
            }
            catch(System.Management.ManagementException)
            {
                // do nothing
            }
            catch(NotImplementedException)
            {
                // Where there is no WMI (Mono), no address is listed.
            }
            // Reached only after a caught exception. Entries stored before it stay in IPList, but
            // callers told zero read none of them.
            return 0;
        }

        #endregion

        #region StatusView event handlers 

        /// <summary>
        /// Clears any selection the user makes, so the status grid never keeps a highlighted row or
        /// cell.
        /// </summary>
        private void StatusView_SelectionChanged(object sender, EventArgs e)
        {
            // After ClearSelection nothing is selected, so an event raised in that state returns
            // here without work.
            if (StatusView.SelectedCells.Count == 0 && StatusView.SelectedRows.Count == 0)
                return;
            
            // Detaching first keeps ClearSelection and the CurrentCell reset from raising this
            // handler again while it runs. The finally block reattaches it even if either call
            // throws.
            StatusView.SelectionChanged -= StatusView_SelectionChanged;
            
            try 
	        {	        

                StatusView.ClearSelection();
                StatusView.CurrentCell = null;

	        }
	        finally
	        {

                StatusView.SelectionChanged += StatusView_SelectionChanged;

	        }
        }

        #endregion

    }
}
#endregion
