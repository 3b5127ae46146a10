/*
 * Handles the main form's menu clicks for doors, devices and system-wide actions, and opens the
 * popup menus on the status grid. The target is read from one of two kinds of shared form state.
 * Tree context menus slice the ID out of TreeTag, using a fixed offset or the text after the first
 * "/". Status-grid menus instead use SelectedDeviceID or SelectedDoorID, which
 * StatusView_MouseDown stores just before it shows the popup. Actions are issued as numeric codes
 * through SendCommandToServer on s, while lookups, deletions, logging and change stamps go through
 * a new ServerDataAccess created in each handler. After hardware edits or deletions, the handlers
 * stamp the change time and set the client status text depending on whether syncable devices
 * remain.
 */
using System;
using System.Diagnostics;
using System.Drawing;
using System.Management;
using System.Windows.Forms;
using DalvaNix.My;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using Microsoft.Win32;
using Application = System.Windows.Forms.Application;
using Button = System.Windows.Forms.Button;
using ComboBox = System.Windows.Forms.ComboBox;
using DataGridViewButtonColumn = System.Windows.Forms.DataGridViewButtonColumn;
using ContextMenu = System.Windows.Forms.ContextMenu;
using DataGridView = System.Windows.Forms.DataGridView;
using DataGridViewColumn = System.Windows.Forms.DataGridViewColumn;
using DataGridViewComboBoxColumn = System.Windows.Forms.DataGridViewComboBoxColumn;
using DataGridViewImageColumn = System.Windows.Forms.DataGridViewImageColumn;
using DataGridViewLinkColumn = System.Windows.Forms.DataGridViewLinkColumn;
using DataGridViewTextBoxColumn = System.Windows.Forms.DataGridViewTextBoxColumn;
using Label = System.Windows.Forms.Label;
using ListView = System.Windows.Forms.ListView;
using TextBox = System.Windows.Forms.TextBox;
using TreeView = System.Windows.Forms.TreeView;

namespace DalvaNix
{
    public partial class Main : Form
    {
        /// <summary>
        /// Grants passage through the door named in TreeTag, building the payload from the door's
        /// unlock delay in the form that its device's type expects. The door ID is TreeTag from its
        /// sixth character on, so a tag shorter than five characters makes Substring throw
        /// ArgumentOutOfRangeException, and nothing here catches it.
        /// </summary>
        private void GrantAccess_Click(object sender, EventArgs e)
        {
            var myData = new ServerDataAccess();

            var doorID = TreeTag.Substring(5);
            // Each lookup feeds the next: the door gives the device ID, and that device ID gives
            // the type code used by the switch.
            var deviceID = myData.LookupDeviceIDByDoorID(doorID);
            var deviceType = myData.LookupDeviceTypeByDeviceID(deviceID);

            // A null type becomes "" and falls through every case, as does any type code not
            // listed, so nothing is issued and no message is shown.
            switch (deviceType ?? "")
            {
                // Type "0": PadLeft widens a one-digit delay, so "5" gives "!05". A delay such as
                // "120" stays "!120", because PadLeft never truncates.
                case "0":
                    {
                        string doorname;
                        string passageduration;
                        doorname = myData.LookupDoorNameByDoorID(doorID);
                        passageduration = myData.LookupUnlockDelayForDoor(doorID);
                        s.SendCommandToServer("104", deviceID, "!" + passageduration.PadLeft(2, '0'), "", "HIGH", "200");
                        // This second call carries code 207, the operator text with
                        // Global.AdminName and the door name. It follows the payload call, which
                        // used code 200.
                        s.SendCommandToServer("104", deviceID, "", "SUCCESS", "HIGH", "207", "Access Granted by Operator: " + Global.AdminName, doorname);
                        break;
                    }

                case "8":
                    {
                        string doorname;
                        string doornum;
                        string passageduration;
                        doorname = myData.LookupDoorNameByDoorID(doorID);
                        doornum = myData.LookupDoorNumberByDoorID(doorID);
                        passageduration = myData.LookupUnlockDelayForDoor(doorID);
                        // Type "8" picks the prefix from the door number: "0" gives "!" and "1"
                        // gives "^", so door 1 with delay "7" sends "^07". TrimEnd removes only
                        // trailing spaces, so a number with leading spaces, or any other value,
                        // sends nothing.
                        if (doornum.TrimEnd() == "0")
                        {
                            s.SendCommandToServer("104", deviceID, "!" + passageduration.PadLeft(2, '0'), "", "HIGH", "200");
                            s.SendCommandToServer("104", deviceID, "", "SUCCESS", "HIGH", "207", "Access Granted by Operator: " + Global.AdminName, doorname);
                        }

                        if (doornum.TrimEnd() == "1")
                        {
                            s.SendCommandToServer("104", deviceID, "^" + passageduration.PadLeft(2, '0'), "", "HIGH", "200");
                            s.SendCommandToServer("104", deviceID, "", "SUCCESS", "HIGH", "207", "Access Granted by Operator: " + Global.AdminName, doorname);
                        }

                        break;
                    }

                // Type "100" sends only one call, with code 201 and no 207 operator message. The
                // payload starts "F01" plus the padded delay, so delay "5" gives "F0105".
                case "100":
                    {
                        string passageduration;
                        passageduration = myData.LookupUnlockDelayForDoor(doorID);
                        // "\x3" is a single character, U+0003, because the next letter U is not a
                        // hex digit. A hex digit (0-9, A-F) placed right after it would be read
                        // into the escape and change the character sent. The admin ID is converted
                        // to text and trimmed before it is appended.
                        s.SendCommandToServer("104", deviceID, "F01" + passageduration.PadLeft(2, '0') + "\x3UNLOCKEDBYADMIN" + Conversions.ToString(Global.AdminID).Trim(), "", "HIGH", "201");
                        break;
                    }

                case "110":
                    {
                        string doorname;
                        string passageduration;
                        doorname = myData.LookupDoorNameByDoorID(doorID);
                        passageduration = myData.LookupUnlockDelayForDoor(doorID);
                        // Type "110" passes the delay exactly as stored, with no prefix or
                        // padding, under code 230. A 207 call follows that carries an extra "OK"
                        // argument.
                        s.SendCommandToServer("104", deviceID, passageduration, "SUCCESS", "HIGH", "230", "Access Granted by Operator: " + Global.AdminName, doorname);
                        s.SendCommandToServer("104", deviceID, "", "SUCCESS", "HIGH", "207", "Access Granted by Operator: " + Global.AdminName, doorname, "OK");
                        break;
                    }

                // Type "150" builds "F010" + trimmed door number + padded delay, so door "2" with
                // delay "7" gives "F010207". This is sent once, with code 203, the operator text
                // and "OK".
                case "150":
                    {
                        string doorname;
                        string passageduration;
                        string doornum;
                        doorname = myData.LookupDoorNameByDoorID(doorID);
                        passageduration = myData.LookupUnlockDelayForDoor(doorID);
                        doornum = myData.LookupDoorNumberByDoorID(doorID);
                        s.SendCommandToServer("104", deviceID, "F010" + doornum.Trim() + passageduration.PadLeft(2, '0'), "SUCCESS", "HIGH", "203", "Access Granted by Operator: " + Global.AdminName, doorname, "OK");
                        break;
                    }

                // Type "160" builds and sends exactly the same payload and arguments as type
                // "150".
                case "160":
                    {
                        string doorname;
                        string passageduration;
                        string doornum;
                        doorname = myData.LookupDoorNameByDoorID(doorID);
                        passageduration = myData.LookupUnlockDelayForDoor(doorID);
                        doornum = myData.LookupDoorNumberByDoorID(doorID);
                        s.SendCommandToServer("104", deviceID, "F010" + doornum.Trim() + passageduration.PadLeft(2, '0'), "SUCCESS", "HIGH", "203", "Access Granted by Operator: " + Global.AdminName, doorname, "OK");
                        break;
                    }
            }
        }

        /// <summary>
        /// Stores the grid row under the mouse as the current selection and opens the matching
        /// popup. e.Button is not checked, so any mouse button does this. Only hits of type Cell
        /// count, so headers and empty grid space do nothing.
        /// </summary>
        private void StatusView_MouseDown(object sender, MouseEventArgs e)
        {
            try
            {
                var hitArea = StatusView.HitTest(e.X, e.Y);
                if (hitArea.Type == DataGridViewHitTestType.Cell)
                {
                    var row = StatusView.Rows[hitArea.RowIndex];
                    var rIndex = hitArea.RowIndex;
                    var cIndex = hitArea.ColumnIndex;
                    // Row.Tag holds a device ID in mode 0 and a door ID in mode 1. A row with no
                    // Tag makes ToString throw NullReferenceException, which the catch below
                    // absorbs, so no popup opens and the selection is left unchanged.
                    var contents = row.Tag.ToString();

                    if (StatusViewMode == 0) // Device Mode
                    {
                        // SelectedDeviceID must be set before the popup shows, because the
                        // status-popup handlers in this class read it rather than the row itself.
                        SelectedDeviceID = contents;
                        var myData = new ServerDataAccess();
                        string deviceType;

                        deviceType = myData.LookupDeviceTypeByDeviceID(SelectedDeviceID);
                        // Types "100" and "110" get the asynchronous popup, and "150" and "160"
                        // share a popup of their own. Every other type, including a null lookup
                        // mapped to "", gets the synchronous popup.
                        switch (deviceType ?? "")
                        {
                            case "100":
                                {
                                    StatusPopupAsyncronous.Show(StatusView, new Point(e.X, e.Y));
                                    break;
                                }

                            case "110":
                                {
                                    StatusPopupAsyncronous.Show(StatusView, new Point(e.X, e.Y));
                                    break;
                                }

                            case "150":
                                {
                                    StatusPopupHighpowerOne.Show(StatusView, new Point(e.X, e.Y));
                                    break;
                                }

                            case "160":
                                {
                                    StatusPopupHighpowerOne.Show(StatusView, new Point(e.X, e.Y));
                                    break;
                                }

                            default:
                                {
                                    StatusPopupSyncronous.Show(StatusView, new Point(e.X, e.Y));
                                    break;
                                }
                        }
                    }

                    // This is checked separately, not as an else. Any StatusViewMode other than 0
                    // or 1 therefore opens no popup.
                    if (StatusViewMode == 1)
                    {
                        // Door Mode
                        SelectedDoorID = contents;
                        // The door ID stays in SelectedDoorID so that the DoorStatusMenu handlers
                        // can act on it after the menu closes.
                        if (SelectedDoorID != null)
                            DoorStatusMenu.Show(StatusView, new Point(e.X, e.Y));
                    }
                }
            }

            catch (NullReferenceException ex)
            {
                // Absorb the error
            }
        }

        /// <summary>
        /// Acts only when SelectedReaderType is 0 and SelectedReaderConnection is not "FAIL". The
        /// non-short-circuit &amp; evaluates both sides, which for two bools gives the same result
        /// as &amp;&amp;. When the guard fails, nothing is issued and no message appears.
        /// </summary>
        private void MenuItem135_Click(object sender, EventArgs e)
        {
            // Reconnect status window call

            if (SelectedReaderType == 0 & SelectedReaderConnection != "FAIL")
            {
                s.SendCommandToServer("102", SelectedDeviceID, "", "", "HIGH");
                // The 102 call comes first. This 104 call then carries payload "V", the "POST"
                // argument and code 201, for the device last clicked in the status grid.
                s.SendCommandToServer("104", SelectedDeviceID, "V", "POST", "HIGH", "201");
            }

        }

        /// <summary>
        /// Uses the same guard and 102 call as the status-window version, but the follow-up 104
        /// carries "F000" instead of "V". It targets SelectedDeviceID, not TreeTag.
        /// </summary>
        private void MenuItem171_Click(object sender, EventArgs e)
        {
            // Reconnect tree context menu call

            if (SelectedReaderType == 0 & SelectedReaderConnection != "FAIL")
            {
                s.SendCommandToServer("102", SelectedDeviceID, "", "", "HIGH");
                s.SendCommandToServer("104", SelectedDeviceID, "F000", "POST", "HIGH", "201");
            }

        }

        /// <summary>
        /// The device ID is TreeTag minus its first seven characters and any trailing spaces, so a
        /// tag shorter than seven characters throws. Code 133 is asked first, and code 106 is
        /// issued only when that reply does not read as "FALSE".
        /// </summary>
        private void MenuItem153_Click(object sender, EventArgs e)
        {
            // Sync Device Context Call

            var DeviceID = TreeTag.Substring(7).TrimEnd();
            // Only a "FALSE" reply, trimmed and upper-cased, blocks the sync; any other reply,
            // including "", lets 106 go out.
            if (Operators.CompareString(Conversions.ToString(s.SendCommandToServer("133", DeviceID)).Trim().ToUpper(), "FALSE", false) == 0)
            {
                // Returning after the message keeps 106 from going to a device that the 133 reply
                // marked as not connected.
                Interaction.MsgBox("This device is not connected.  Syncronization can only occur on connected devices.  Reconnect to the device manually before Sync.", MsgBoxStyle.Information, "Some Devices are Disconnected");
                return;
            }

            s.SendCommandToServer("106", DeviceID, "", "", "HIGH");
        }

        /// <summary>
        /// ShowDialog blocks until the search form closes. SyncAllAvailability then runs whatever
        /// the dialog's outcome.
        /// </summary>
        private void MenuItem185_Click(object sender, EventArgs e)
        {
            // TCPIP Search Context Device

            var tcpipSearch = new TCPIPSearch();
            tcpipSearch.ShowDialog();
            SyncAllAvailability();
        }

        /// <summary>
        /// Code 108 goes out at once, with no confirmation and no connection check, unlike
        /// MenuItem175 below.
        /// </summary>
        private void MenuItem152_Click(object sender, EventArgs e)
        {
            // Sync All System Devices

            s.SendCommandToServer("108");
        }

        private void MenuItem158_Click_1(object sender, EventArgs e)
        {
            // Set Clock Status Window

            var clocksetform = new ClockSet();
            // The device ID is handed over before the modal dialog opens. It comes from
            // SelectedDeviceID, which the last status-grid click set.
            clocksetform.DeviceIDExternal = SelectedDeviceID;
            clocksetform.ShowDialog();
        }

        /// <summary>
        /// Same 133 check and 106 sync as the tree version, but aimed at SelectedDeviceID instead
        /// of a TreeTag slice.
        /// </summary>
        private void MenuItem136_Click(object sender, EventArgs e)
        {
            // Sync Device Status Cmd

            if (Operators.CompareString(Conversions.ToString(s.SendCommandToServer("133", SelectedDeviceID)).Trim().ToUpper(), "FALSE", false) == 0)
            {
                Interaction.MsgBox("This device is not connected.  Syncronization can only occur on connected devices.  Reconnect to the device manually before Sync.", MsgBoxStyle.Information, "Some Devices are Disconnected");
                return;
            }

            s.SendCommandToServer("106", SelectedDeviceID, "", "", "HIGH");
        }

        /// <summary>
        /// Behaves exactly like MenuItem136: a 133 check, then 106 to SelectedDeviceID.
        /// </summary>
        private void MenuItem296_Click(object sender, EventArgs e)
        {
            // Sync Device Status Cmd

            if (Operators.CompareString(Conversions.ToString(s.SendCommandToServer("133", SelectedDeviceID)).Trim().ToUpper(), "FALSE", false) == 0)
            {
                Interaction.MsgBox("This device is not connected.  Syncronization can only occur on connected devices.  Reconnect to the device manually before Sync.", MsgBoxStyle.Information, "Some Devices are Disconnected");
                return;
            }

            s.SendCommandToServer("106", SelectedDeviceID, "", "", "HIGH");
        }

        /// <summary>
        /// Deletes the device selected in the status grid after a Yes/No prompt that shows its IP
        /// and port. On Yes, code 103 is issued first, then the network ID is read while the device
        /// record still exists, and finally the device and its network are deleted under
        /// Global.AdminID.
        /// </summary>
        private void MenuItem139_Click(object sender, EventArgs e)
        {
            // Delete Device Status Cmd

            try
            {
                var myData = new ServerDataAccess();
                var deviceip = myData.LookupIPByDeviceID(SelectedDeviceID);
                var deviceport = myData.LookupPortByDeviceID(SelectedDeviceID);

                if (Interaction.MsgBox("Are you sure you want to delete this device [" + deviceip + ":" + deviceport + "] ?", MsgBoxStyle.YesNo, "Delete Device?") == MsgBoxResult.Yes)
                {
                    string delid = SelectedDeviceID;
                    s.SendCommandToServer("103", delid, "", "", "HIGH");
                    string nodeday;
                    nodeday = myData.LookupNetworkIDByDeviceID(delid);
                    myData.DeleteDeviceByDeviceID(delid, Global.AdminID);
                    myData.DeleteNetworkByID(nodeday, Global.AdminID);
                }

                // New Availability Checking
                SyncAllAvailability();

                // Check to see if there are any devices left
                if (!Global.SyncableDevicesPresent())
                {
                    // "Ready." replaces the client status only when SyncableDevicesPresent reports
                    // that no syncable devices remain.
                    myData.SetClientStatus("Ready.");
                }

                // Stamp the level change
                myData.AccessLevelLastChangeStamp();
            }

            catch (Exception ex)
            {
            }

            finally
            {
                // The finally block needs its own ServerDataAccess because the one from the try is
                // out of scope here. It stamps the hardware change time on every path, including
                // No and failures.
                var myData = new ServerDataAccess();
                myData.HardwareLastChangeStamp();
            }
        }

        /// <summary>
        /// Clears only the local ActivityView list. It then logs the clearing as a "MESSAGE" entry
        /// with code 992, the machine name, the admin name and the admin ID.
        /// </summary>
        private void MenuItem170_Click(object sender, EventArgs e)
        {
            // Clear Activity History

            ActivityView.Items.Clear();
            var myData = new ServerDataAccess();
            myData.Log("Activity window cleared.", "MESSAGE", 992, "", "", "", "", "", "", "", Environment.MachineName, Global.AdminName, Environment.MachineName, "", "", Global.AdminID);
        }

        /// <summary>
        /// The 132 reply is upper-cased but not trimmed, unlike the 133 checks, so only an exact
        /// "FALSE" in any letter case triggers the warning. Answering No returns before 109;
        /// answering Yes, or any other reply, issues 109.
        /// </summary>
        private void MenuItem175_Click(object sender, EventArgs e)
        {
            // Sync All Context Devices

            if (Operators.CompareString(Conversions.ToString(s.SendCommandToServer("132")).ToUpper(), "FALSE", false) == 0)
            {
                if (Interaction.MsgBox("Not all of the devices in the system are connected.  Syncronization can only occur on connected devices.  If there are disconnected devices that need to be synced, you must reconnect to the devices before using Sync All.\r\rDo you want to continue syncing only the currently connected devices?", MsgBoxStyle.YesNo, "Some Devices are Disconnected") == MsgBoxResult.No)
                {
                    return;
                }
            }

            s.SendCommandToServer("109", "", "", "", "HIGH");
        }

        /// <summary>
        /// Each email-alert item opens its setup form modally and does nothing once the form
        /// closes.
        /// </summary>
        private void EmailByCardholder_Click(object sender, EventArgs e)
        {
            var easetup = new EmailTriggerByCardholderClass();
            easetup.ShowDialog();
        }

        private void MenuItem178_Click(object sender, EventArgs e)
        {
            var easetup = new EmailTriggerByIDClass();
            easetup.ShowDialog();
        }

        private void MenuItem179_Click(object sender, EventArgs e)
        {
            var easetup = new EmailTriggerRemovalClass();
            easetup.ShowDialog();
        }

        private void MenuItem184_Click_1(object sender, EventArgs e)
        {
            var smtpConfig = new EmailSMTPConfigClass();
            smtpConfig.ShowDialog();
        }

        /// <summary>
        /// Shows static help text only, with no state change or server call.
        /// </summary>
        private void MenuItem15_Click(object sender, EventArgs e)
        {
            Interaction.MsgBox("An Email Alert is an email that is sent in response to live card activity on the system.  The ObdeTro software can be programmed with the client to send an email when either a particular card is presented at a reader or a particular card holder presents a card at the reader. In order to use this feature, you must first configure the SMTP server information (an SMTP server is a computer that processes your outgoing emails).  You must also specify the email address that will recieve a particular alert when adding an alert to the system.", MsgBoxStyle.Information, "What is an Email Alert?");
        }

        private void ManualPurge_Click(object sender, EventArgs e)
        {
            // Uses the default form instance from My.MyProject.Forms instead of constructing a new
            // form, unlike most handlers in this class. AutomaticPurge below does the same.
            My.MyProject.Forms.HistoryPurge.ShowDialog();
        }

        private void AutomaticPurge_Click(object sender, EventArgs e)
        {
            My.MyProject.Forms.PurgeIntervalForm.ShowDialog();
        }

        private void MenuItem148_Click(object sender, EventArgs e)
        {
            // Opens the auto-sync settings modally, and nothing further happens when the form
            // closes.
            var asc = new AutoSyncConfigForm();
            asc.ShowDialog();
        }

        private void MenuItem197_Click(object sender, EventArgs e)
        {
            var customEmailConfigForm = new Generator_CustomActivityReportEmail();
            customEmailConfigForm.ShowDialog();
        }

        /// <summary>
        /// Same guard as the other status-window handlers. After 102 it issues 104 with payload
        /// "t", an empty fourth argument and code 202.
        /// </summary>
        private void MenuItem157_Click_1(object sender, EventArgs e)
        {
            if (SelectedReaderType == 0 & SelectedReaderConnection != "FAIL")
            {
                s.SendCommandToServer("102", SelectedDeviceID, "", "", "HIGH");
                s.SendCommandToServer("104", SelectedDeviceID, "t", "", "HIGH", "202");
            }
        }

        /// <summary>
        /// Asks with code 124 for a "host:version" reply and logs it as a "POST" entry with code
        /// 321, placing the host part in the IP field.
        /// </summary>
        private void MenuItem130_Click(object sender, EventArgs e)
        {
            try
            {
                var myData = new ServerDataAccess();
                string serverinfo;
                // The direct cast needs a string reply; a reply of any other type throws
                // InvalidCastException, which the catch below does not cover.
                serverinfo = (string)s.SendCommandToServer("124");

                int sepint;
                // Example: a reply of "srv:2.5" gives sepint 3, ipaddr "srv", and ver =
                // Substring(4, 7 - 4) = "2.5", which is logged as "TORRELIO Server V2.5". Only the
                // first colon splits the reply.
                sepint = serverinfo.IndexOf(":");
                string ipaddr;
                string ver;
                // A reply without a colon makes sepint -1, so Substring(0, -1) throws
                // ArgumentOutOfRangeException. The catch absorbs it and nothing is logged.
                ipaddr = serverinfo.Substring(0, sepint);
                ver = serverinfo.Substring(sepint + 1, serverinfo.Length - (sepint + 1));
                myData.Log("TORRELIO Server V" + ver, "POST", 321, "", "", "", "", "", "", "", ipaddr, "", "", "", "", Global.AdminID);
            }

            catch (ArgumentOutOfRangeException ex)
            {
                // Absorb the error (trying to get server data while it's starting up, dont care.)
            }
        }

        /// <summary>
        /// Passes the tree device ID to CommandSend through SetDeviceID before ShowDialog, so the
        /// form opens with the target already set.
        /// </summary>
        private void SendCommand_Click(object sender, EventArgs e)
        {
            var cmdSend = new CommandSend();
            string deviceid;
            deviceid = TreeTag.Substring(7).TrimEnd();

            // Send object over
            cmdSend.SetDeviceID(deviceid);
            cmdSend.ShowDialog();
        }

        /// <summary>
        /// Does exactly what SendCommand_Click does: the same TreeTag slice and the same
        /// CommandSend dialog.
        /// </summary>
        private void MenuItem299_Click(object sender, EventArgs e)
        {
            var cmdSend = new CommandSend();
            string deviceid;
            deviceid = TreeTag.Substring(7).TrimEnd();

            // Send object over
            cmdSend.SetDeviceID(deviceid);
            cmdSend.ShowDialog();
        }

        /// <summary>
        /// Code 125 is issued only on Yes; No sends nothing. The three handlers below follow the
        /// same confirm-then-issue pattern for codes 126, 127 and 128.
        /// </summary>
        private void SetServerTimeAllDevices(object sender, EventArgs e)
        {
            if (Interaction.MsgBox("This function sets the coordinated server time on the hardware clocks of all of the enabled devices in the system.  If your devices are in different time zones, you will not want to use this function.  This function is not compatible with the HighpowerOne device.\r\rAre you sure you wish to set the clocks to server time on all enabled devices?", MsgBoxStyle.YesNo, "Coordinated Time Set Confirmation") == MsgBoxResult.Yes)
            {
                s.SendCommandToServer("125");
            }
        }

        /// <summary>
        /// Only the prompt text warns about locking every door. The code itself simply issues 126
        /// after Yes.
        /// </summary>
        private void MenuItem212_Click(object sender, EventArgs e)
        {
            if (Interaction.MsgBox("This function forces all of the doors to be locked on all enabled devices.  This could cause safety issues.\r\rAre you really sure you want to force all doors into lock-down mode?", MsgBoxStyle.YesNo, "Global Door Lockdown Confirmation") == MsgBoxResult.Yes)
            {
                s.SendCommandToServer("126");
            }
        }

        private void MenuItem213_Click(object sender, EventArgs e)
        {
            if (Interaction.MsgBox("This function forces all of the doors to be unlocked on all enabled devices.  This could cause serious security breaches.\r\rAre you really sure you want to force all doors into passage mode?", MsgBoxStyle.YesNo, "Global Door Unlock Confirmation") == MsgBoxResult.Yes)
            {
                s.SendCommandToServer("127");
            }
        }

        private void MenuItem215_Click(object sender, EventArgs e)
        {
            if (Interaction.MsgBox("This function returns all doors to normal operating mode on all enabled devices.  Ensure that occupants are aware of this change before continuing.\r\rAre you sure you wish to return to normal door operating modes?", MsgBoxStyle.YesNo, "Global Door Mode Restore") == MsgBoxResult.Yes)
            {
                s.SendCommandToServer("128");
            }
        }

        /// <summary>
        /// The device ID is the TreeTag text after the first "/". With no "/", IndexOf returns -1,
        /// which plus 1 is 0, so the whole tag is used.
        /// </summary>
        private void DeviceProperties(object sender, EventArgs e)
        {
            var epd = new EditDeviceProperties();
            epd.DeviceIDExternal = TreeTag.Substring(TreeTag.IndexOf("/") + 1);
            epd.ShowDialog();
            // The network list is repopulated after the dialog closes, whatever button was
            // pressed.
            PopulateTCPIPNetworks();
            // Passing false as the text-compare flag makes this a binary, case-sensitive compare,
            // so only an exact "OK" stamps the hardware change and may flag a full sync.
            if (Operators.CompareString(epd.ButtonSelected, "OK", false) == 0)
            {
                var myData = new ServerDataAccess();
                myData.HardwareLastChangeStamp();

                // Set the timestamp
                // Set the application up for a full sync
                if (Global.SyncableDevicesPresent() == true)
                {
                    myData.SetClientStatus("System requires full synchronization.");
                }
            }
        }

        /// <summary>
        /// Same flow as DeviceProperties: an ID after "/", a network list refresh, then stamps and
        /// status only on "OK".
        /// </summary>
        private void DevicePropertiesHighpowerOne_Click(object sender, EventArgs e)
        {
            var epd = new EditDeviceProperties();
            epd.DeviceIDExternal = TreeTag.Substring(TreeTag.IndexOf("/") + 1);
            epd.ShowDialog();
            PopulateTCPIPNetworks();
            if (Operators.CompareString(epd.ButtonSelected, "OK", false) == 0)
            {
                var myData = new ServerDataAccess();
                myData.HardwareLastChangeStamp();

                // Set the application up for a full sync
                if (Global.SyncableDevicesPresent() == true)
                {
                    myData.SetClientStatus("System requires full synchronization.");
                }
            }
        }

        /// <summary>
        /// Loads every row of Cards, replaces the IDs with display names, trims the text columns
        /// and opens the cards report on the changed dataset. The rows change in memory only; no
        /// update call is made here.
        /// </summary>
        private void CardsReportComplete_Click(object sender, EventArgs e)
        {
            var myData = new ServerDataAccess();
            var ds = myData.RetrieveCustomDataset("SELECT * FROM Cards;", "Cards");
            string cardholderName = "";
            int z = 0;
            // With an empty table, loopTo is -1 and the loop body never runs, so the report opens
            // with no rows.
            int loopTo = (int)ds.Tables["Cards"].Rows.Count - 1;
            for (z = 0; z <= loopTo; z++)
            {
                // A DBNull CardholderID gives "" from ToString. It then skips the name lookup and
                // is written back as "".
                cardholderName = ds.Tables["Cards"].Rows[z]["CardholderID"].ToString();
                if (!string.IsNullOrEmpty(cardholderName))
                    cardholderName = myData.LookupCardholderName(cardholderName.Trim());
                ds.Tables["Cards"].Rows[z]["CardholderID"] = cardholderName.Trim();
                // A non-empty access-level ID is swapped for its name. An empty or DBNull one
                // becomes "No Access".
                if (!string.IsNullOrEmpty(ds.Tables["Cards"].Rows[z]["AccessLevel"].ToString()))
                {
                    ds.Tables["Cards"].Rows[z]["AccessLevel"] = myData.RetrieveAccessLevelName(Conversions.ToString(ds.Tables["Cards"].Rows[z]["AccessLevel"]).Trim()).ToString();
                }
                else
                {
                    ds.Tables["Cards"].Rows[z]["AccessLevel"] = "No Access";
                }

                // Final trims of the four displayed columns, so padded values reach the report
                // without surrounding spaces.
                ds.Tables["Cards"].Rows[z]["CardID"] = ds.Tables["Cards"].Rows[z]["CardID"].ToString().Trim();
                ds.Tables["Cards"].Rows[z]["CardholderID"] = ds.Tables["Cards"].Rows[z]["CardholderID"].ToString().Trim();
                ds.Tables["Cards"].Rows[z]["Status"] = ds.Tables["Cards"].Rows[z]["Status"].ToString().Trim();
                ds.Tables["Cards"].Rows[z]["AccessLevel"] = ds.Tables["Cards"].Rows[z]["AccessLevel"].ToString().Trim();
            }

            // Load up report form and pass dataset
            var report = new ReportForm_Cards();
            // The dataset is handed over before ShowDialog, so the report form has its data when
            // it is shown.
            report.SetDataset(ds);
            report.ShowDialog();
        }

        private void MenuItem218_Click(object sender, EventArgs e)
        {
            var customEmailConfigForm = new Generator_CardsExpirationReport();
            customEmailConfigForm.ShowDialog();
        }

        private void MenuItem223_Click(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Only sets the "System requires full synchronization." status, and only when syncable
        /// devices exist; no code is issued.
        /// </summary>
        private void MenuItem224_Click(object sender, EventArgs e)
        {
            var myData = new ServerDataAccess();

            // Set the application up for a full sync
            if (Global.SyncableDevicesPresent() == true)
            {
                myData.SetClientStatus("System requires full synchronization.");
            }
        }

        private void MenuItem225_Click(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Maps a month number given as text to its English name, using exact string matches "1"
        /// through "12". Inputs such as "01", " 1", "13" or null match no case and return "".
        /// </summary>
        private static string ConvertNumberToMonth(string Month)
        {
            string strMonth = "";
            switch (Month ?? "")
            {
                case "1":
                    {
                        strMonth = "January";
                        break;
                    }

                case "2":
                    {
                        strMonth = "February";
                        break;
                    }

                case "3":
                    {
                        strMonth = "March";
                        break;
                    }

                case "4":
                    {
                        strMonth = "April";
                        break;
                    }

                case "5":
                    {
                        strMonth = "May";
                        break;
                    }

                case "6":
                    {
                        strMonth = "June";
                        break;
                    }

                case "7":
                    {
                        strMonth = "July";
                        break;
                    }

                case "8":
                    {
                        strMonth = "August";
                        break;
                    }

                case "9":
                    {
                        strMonth = "September";
                        break;
                    }

                case "10":
                    {
                        strMonth = "October";
                        break;
                    }

                case "11":
                    {
                        strMonth = "November";
                        break;
                    }

                case "12":
                    {
                        strMonth = "December";
                        break;
                    }
            }

            return strMonth;
        }

        private void MenuItem227_Click(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Issues code 130 to the device taken from TreeTag, with no guard and no confirmation.
        /// </summary>
        private void MenuItem228_Click(object sender, EventArgs e)
        {
            string deviceid;
            deviceid = TreeTag.Substring(7).TrimEnd();
            s.SendCommandToServer("130", deviceid);
        }

        /// <summary>
        /// Opens CommandSend for the status-grid device. MenuItem287 and MenuItem252 do exactly the
        /// same.
        /// </summary>
        private void MenuItem230_Click(object sender, EventArgs e)
        {
            var cmdSend = new CommandSend();
            cmdSend.SetDeviceID(SelectedDeviceID);
            cmdSend.ShowDialog();
        }

        private void MenuItem287_Click(object sender, EventArgs e)
        {
            var cmdSend = new CommandSend();
            cmdSend.SetDeviceID(SelectedDeviceID);
            cmdSend.ShowDialog();
        }

        /// <summary>
        /// Issues code 130 to the status-grid device, with no reader-type guard.
        /// </summary>
        private void MenuItem231_Click(object sender, EventArgs e)
        {
            s.SendCommandToServer("130", SelectedDeviceID);
        }

        /// <summary>
        /// Status-grid version of the properties editor. Unlike the tree versions, it does not
        /// repopulate the network list. It stamps and may flag a full sync only on "OK", as
        /// MenuItem298 and MenuItem262 also do.
        /// </summary>
        private void MenuItem234_Click(object sender, EventArgs e)
        {
            var epd = new EditDeviceProperties();
            epd.DeviceIDExternal = SelectedDeviceID;
            epd.ShowDialog();
            if (Operators.CompareString(epd.ButtonSelected, "OK", false) == 0)
            {
                var myData = new ServerDataAccess();
                myData.HardwareLastChangeStamp();

                // Set the application up for a full sync
                if (Global.SyncableDevicesPresent() == true)
                {
                    myData.SetClientStatus("System requires full synchronization.");
                }
            }
        }

        private void MenuItem298_Click(object sender, EventArgs e)
        {
            var epd = new EditDeviceProperties();
            epd.DeviceIDExternal = SelectedDeviceID;
            epd.ShowDialog();
            if (Operators.CompareString(epd.ButtonSelected, "OK", false) == 0)
            {
                var myData = new ServerDataAccess();
                myData.HardwareLastChangeStamp();

                // Set the application up for a full sync
                if (Global.SyncableDevicesPresent() == true)
                {
                    myData.SetClientStatus("System requires full synchronization.");
                }
            }
        }

        private void AsyncronousDeviceMenuProperties_Click(object sender, EventArgs e)
        {
            // Grab selected Device ID
            var epd = new EditDeviceProperties();
            // The ID is taken after the first "/" in TreeTag, as in DeviceProperties, so a tag
            // without "/" passes whole.
            epd.DeviceIDExternal = TreeTag.Substring(TreeTag.IndexOf("/") + 1);
            epd.ShowDialog();

            // Reload Async Profiles
            PopulateTCPIPNetworks();
            if (Operators.CompareString(epd.ButtonSelected, "OK", false) == 0)
            {
                var myData = new ServerDataAccess();
                myData.HardwareLastChangeStamp();

                // Set the application up for a full sync
                if (Global.SyncableDevicesPresent() == true)
                {
                    myData.SetClientStatus("System requires full synchronization.");
                }
            }
        }

        /// <summary>
        /// Tree version with no reader-type guard. Code 102 always goes first, then 104 with "F00"
        /// for type "100", and with "V" for "110" and every other type, including a null lookup.
        /// </summary>
        private void DeviceMenuAsyncronousVersion_Click(object sender, EventArgs e)
        {
            string deviceid;
            string devtype;
            deviceid = TreeTag.Substring(7).TrimEnd();
            var myData = new ServerDataAccess();
            devtype = myData.LookupDeviceTypeByDeviceID(deviceid);
            switch (devtype ?? "")
            {
                case "100":
                    {
                        s.SendCommandToServer("102", deviceid, "", "", "HIGH");
                        s.SendCommandToServer("104", deviceid, "F00", "POST", "HIGH", "201");
                        break;
                    }

                case "110":
                    {
                        s.SendCommandToServer("102", deviceid, "", "", "HIGH");
                        s.SendCommandToServer("104", deviceid, "V", "POST", "HIGH", "201");
                        break;
                    }

                default:
                    {
                        s.SendCommandToServer("102", deviceid, "", "", "HIGH");
                        s.SendCommandToServer("104", deviceid, "V", "POST", "HIGH", "201");
                        break;
                    }
            }
        }

        /// <summary>
        /// Same as SendCommand_Click: the TreeTag slice from the eighth character on is passed to
        /// CommandSend.
        /// </summary>
        private void SendCommandAsyncronousDevice_Click(object sender, EventArgs e)
        {
            var cmdSend = new CommandSend();
            string Deviceid;
            Deviceid = TreeTag.Substring(7).TrimEnd();

            // Send object over
            cmdSend.SetDeviceID(Deviceid);
            cmdSend.ShowDialog();
        }

        /// <summary>
        /// Deletes the tree-selected device, prompting with TreeText and taking the ID after the
        /// first "/" in TreeTag. Here ver holds the network ID looked up before the deletions.
        /// Availability sync, status and stamps then follow as in MenuItem139, with exceptions
        /// swallowed.
        /// </summary>
        private void DeleteDeviceAsyncronous_Click(object sender, EventArgs e)
        {
            try
            {
                var myData = new ServerDataAccess();
                if (Interaction.MsgBox("Are you sure you want to delete this device " + TreeText.TrimEnd() + " ?", MsgBoxStyle.YesNo, "Delete Device?") == MsgBoxResult.Yes)
                {
                    string Deviceid;
                    Deviceid = TreeTag.Substring(TreeTag.IndexOf("/") + 1);
                    s.SendCommandToServer("103", Deviceid, "", "", "HIGH");
                    string ver;
                    ver = myData.LookupNetworkIDByDeviceID(Deviceid);
                    myData.DeleteDeviceByDeviceID(Deviceid, Global.AdminID);
                    myData.DeleteNetworkByID(ver, Global.AdminID);
                }

                // New Availability Checking
                SyncAllAvailability();

                // Check to see if there are any devices left
                if (!Global.SyncableDevicesPresent())
                {
                    myData.SetClientStatus("Ready.");
                }

                // Stamp the level change
                myData.AccessLevelLastChangeStamp();
            }

            catch (Exception ex)
            {
            }

            finally
            {
                var dat = new ServerDataAccess();
                dat.HardwareLastChangeStamp();
            }
        }

        /// <summary>
        /// myData is created even when the guard fails, but no lookup runs in that case. The switch
        /// matches the tree version: "F00" for type "100", and "V" otherwise.
        /// </summary>
        private void StatusAsyncronousVersion_Click(object sender, EventArgs e)
        {
            var myData = new ServerDataAccess();
            if (SelectedReaderType == 0 & SelectedReaderConnection != "FAIL")
            {
                string devtype = "";
                devtype = myData.LookupDeviceTypeByDeviceID(SelectedDeviceID);
                switch (devtype ?? "")
                {
                    case "100":
                        {
                            s.SendCommandToServer("102", SelectedDeviceID, "", "", "HIGH");
                            s.SendCommandToServer("104", SelectedDeviceID, "F00", "POST", "HIGH", "201");
                            break;
                        }

                    case "110":
                        {
                            s.SendCommandToServer("102", SelectedDeviceID, "", "", "HIGH");
                            s.SendCommandToServer("104", SelectedDeviceID, "V", "POST", "HIGH", "201");
                            break;
                        }

                    default:
                        {
                            s.SendCommandToServer("102", SelectedDeviceID, "", "", "HIGH");
                            s.SendCommandToServer("104", SelectedDeviceID, "V", "POST", "HIGH", "201");
                            break;
                        }
                }
            }
        }

        /// <summary>
        /// Deletes the status-grid device exactly as MenuItem139 does: a prompt with IP and port,
        /// 103, the network lookup, both deletions, then the same post-steps and the finally stamp.
        /// </summary>
        private void StatusPopupAsynchronous_Click(object sender, EventArgs e)
        {
            try
            {
                var myData = new ServerDataAccess();
                string ipaddress;
                string port;

                ipaddress = myData.LookupIPByDeviceID(SelectedDeviceID);
                port = myData.LookupPortByDeviceID(SelectedDeviceID);

                // Confirmation
                if (Interaction.MsgBox("Are you sure you want to delete this device [" + ipaddress + ":" + port + "] ?", MsgBoxStyle.YesNo, "Delete Device?") == MsgBoxResult.Yes)
                {
                    string delid = SelectedDeviceID;
                    s.SendCommandToServer("103", delid, "", "", "HIGH");
                    string nodeday;
                    nodeday = myData.LookupNetworkIDByDeviceID(delid);
                    myData.DeleteDeviceByDeviceID(delid, Global.AdminID);
                    myData.DeleteNetworkByID(nodeday, Global.AdminID);
                }

                // New Availability Checking
                SyncAllAvailability();

                // Check to see if there are any devices left
                if (!Global.SyncableDevicesPresent())
                {
                    myData.SetClientStatus("Ready.");
                }

                // Stamp the level change
                myData.AccessLevelLastChangeStamp();
            }

            catch (Exception ex)
            {
            }

            finally
            {
                var myData = new ServerDataAccess();
                myData.HardwareLastChangeStamp();
            }
        }

        private void MenuItem252_Click(object sender, EventArgs e)
        {
            var cmdSend = new CommandSend();
            cmdSend.SetDeviceID(SelectedDeviceID);
            cmdSend.ShowDialog();
        }

        private void MenuItem262_Click(object sender, EventArgs e)
        {
            var epd = new EditDeviceProperties();
            epd.DeviceIDExternal = SelectedDeviceID;
            epd.ShowDialog();
            if (Operators.CompareString(epd.ButtonSelected, "OK", false) == 0)
            {
                var myData = new ServerDataAccess();
                myData.HardwareLastChangeStamp();

                // Set the application up for a full sync
                if (Global.SyncableDevicesPresent() == true)
                {
                    myData.SetClientStatus("System requires full synchronization.");
                }
            }
        }

        /// <summary>
        /// Issues only 102 to the tree device, with no follow-up 104 and no connection check.
        /// </summary>
        private void ReconnectTreeMenu_Click(object sender, EventArgs e)
        {
            string deviceid;
            deviceid = TreeTag.Substring(7).TrimEnd();
            s.SendCommandToServer("102", deviceid, "", "", "HIGH");
        }

        /// <summary>
        /// Guarded status-grid version that issues only 102.
        /// </summary>
        private void ReconnectStatusMenu_Click(object sender, EventArgs e)
        {
            if (SelectedReaderType == 0 & SelectedReaderConnection != "FAIL")
            {
                s.SendCommandToServer("102", SelectedDeviceID, "", "", "HIGH");
            }
        }

        /// <summary>
        /// Issues 103 to the tree device, with no confirmation.
        /// </summary>
        private void DisconnectTreeMenu_Click(object sender, EventArgs e)
        {
            string deviceid;
            deviceid = TreeTag.Substring(7).TrimEnd();
            s.SendCommandToServer("103", deviceid, "", "", "HIGH");
        }

        /// <summary>
        /// Guarded status-grid version of the 103 call.
        /// </summary>
        private void DisconnectStatusMenu_Click(object sender, EventArgs e)
        {
            if (SelectedReaderType == 0 & SelectedReaderConnection != "FAIL")
            {
                s.SendCommandToServer("103", SelectedDeviceID, "", "", "HIGH");
            }
        }

        private void ConnectAllDevices_Click(object sender, EventArgs e)
        {
            // Retrieve a list of devices
            var myData = new ServerDataAccess();
            // Only DeviceID is read from the selected columns. Every row is checked, with no
            // filter on Enabled or DeviceType.
            var ds = myData.RetrieveCustomDataset("SELECT DeviceName,DeviceID,DeviceType,NetworkID,Property1,Property2, Enabled FROM Devices;", "Devices");

            // Connect all of the devices
            string deviceID;
            int i;
            int loopTo = ds.Tables["Devices"].Rows.Count - 1;
            for (i = 0; i <= loopTo; i++)
            {
                // For each device, a 133 query runs in turn. Only a "FALSE" reply leads to 102,
                // which is passed just the ID and none of the priority arguments used elsewhere.
                deviceID = Conversions.ToString(ds.Tables["Devices"].Rows[i]["DeviceID"]).Trim();

                // Only connect the offline ones
                if (Operators.CompareString(Conversions.ToString(s.SendCommandToServer("133", deviceID)).Trim().ToUpper(), "FALSE", false) == 0)
                {
                    // Device is disconnected, therefore connect
                    s.SendCommandToServer("102", deviceID);
                }
            }
        }
    }
}
