/*
 * Handlers on the main form show help text and send door-mode, first-person-in and posting
 * commands to devices through the server connection in field s. They also delete devices, toggle
 * card detail in the admin and cardholder trees, and open report forms. Each door command handler
 * takes a door ID from the tree tag or from SelectedDoorID, asks ServerDataAccess for the owning
 * device and its type, then picks a command string and status code by type; a type with no case
 * sends nothing. Report handlers fetch a dataset, trim its text columns in place and pass it to a
 * modal report form. The realtime-tracking region keeps PostedActivity as a newest-first list of
 * posted activity IDs and builds the query that polls History for rows since a given time.
 */
using Microsoft.VisualBasic;
using System;
using System.ComponentModel;
using System.Data;
using System.Windows.Forms;

namespace DalvaNix
{
    public partial class Main : Form
    {
        /// <summary>
        /// Shows a fixed explanation in a modal information box and touches no state, as do the
        /// other "What is" handlers that follow.
        /// </summary>
        private void MenuItem123_Click(object sender, EventArgs e)
        {
            Interaction.MsgBox(
                "A Device is a card reader or biometric reader that is connected to a Network.  These devices are used as access controls to read cards or other types of credentials.  Devices may also store transaction history that is reported to the TORRELIO software.",
                MsgBoxStyle.Information, "What is a Device?");
        }

        private void MenuItem64_Click(object sender, EventArgs e)
        {
            Interaction.MsgBox(
                "A Schedule is a set of eight time zones.  Schedules have two uses in this software.  They are used to control when a reader allows card access and to control the automatic unlocking and re-locking of a Door.  You can create a new Schedule by selecting Add Schedule in the System pull down menu.",
                MsgBoxStyle.Information, "What is a Schedule?");
        }

        private void MenuItem70_Click(object sender, EventArgs e)
        {
            Interaction.MsgBox(
                "An Event Holiday is a holiday that only occurs once, at a specific date and time.  Holidays are used in the software to switch to a special schedule set.  During a holiday, a different set of schedules is run instead of the normal daily schedules of a particular week.  This allows for special access situations during holidays that occur on a different date each year.",
                MsgBoxStyle.Information, "What is an Event Holiday?");
        }

        private void MenuItem71_Click(object sender, EventArgs e)
        {
            Interaction.MsgBox(
                "A Recurring Holiday is a holiday that occurs on a regular date each year, starting at a specific time on that date.  Holidays are used in the software to switch to a special schedule set.  During a holiday, a different set of schedules is run instead of the normal daily schedules of a particular week.  This allows for special access situations during holidays that occur on a regular date each year.",
                MsgBoxStyle.Information, "What is an Recurring Holiday?");
        }

        private void MenuItem65_Click(object sender, EventArgs e)
        {
            Interaction.MsgBox(
                "An Access Level is a collection of Schedules and Doors.  An access level tells the software what schedule is running on each door of the system.  Once the access level is created, cards are assigned to an access level.  This allows a card to have access on a particular reader during a specified time zone.  Cards must be assigned to an access level for them to operate.  You may define multiple access levels in the software, but a card can only be assigned to one particular access level.  Assigning cards to an access level occurs in the Card Holders window by clicking on the Cards button.",
                MsgBoxStyle.Information, "What is an Access Level?");
        }

        //post event
        private void MenuItem137_Click(object sender, EventArgs e)
        {
            // The device ID is the tree tag with its first seven characters dropped and trailing
            // spaces trimmed. A tag shorter than seven characters makes Substring throw
            // ArgumentOutOfRangeException, and nothing here catches it.
            string DeviceID = TreeTag.Substring(7)
                .TrimEnd();
            // Command 102 goes to the device right before 104, the same pairing the
            // normal-operation method uses. The only difference from the entry-only handler below
            // is the third argument, V here.
            this.s.SendCommandToServer("102", DeviceID, "", "", "HIGH", "", "", "", "");
            this.s.SendCommandToServer("104", DeviceID, "V", "POST", "HIGH", "201", "", "", "");
        }

        //post entry only
        private void MenuItem288_Click(object sender, EventArgs e)
        {
            // Same device ID extraction as the post-event handler above.
            string DeviceID = TreeTag.Substring(7)
                .TrimEnd();
            this.s.SendCommandToServer("102", DeviceID, "", "", "HIGH", "", "", "", "");
            // Identical to the post-event pair except that the 104 command carries F000 instead of
            // V.
            this.s.SendCommandToServer("104", DeviceID, "F000", "POST", "HIGH", "201", "", "", "");
        }

        //unlock door(s)
        private void MenuItem147_Click(object sender, EventArgs e)
        {
            // Tree-menu entry point, so the door ID is read from the tree tag.
            bool useTreeView = true;
            NormalDoorOperationImmediate_Click(useTreeView);
        }

        //unlock door(s)
        private void MenuItem276_Click(object sender, EventArgs e)
        {
            // Entry point used outside the tree, so the door ID comes from SelectedDoorID instead
            // of the tree tag.
            bool useTreeView = false;
            NormalDoorOperationImmediate_Click(useTreeView);
        }

        //unlock door(s)
        private void NormalDoorOperationImmediate_Click(bool useTreeView)
        {
            // Unlike the lockdown and passage methods, this method has no try/catch, so a lookup
            // or send exception reaches the click handler.
            ServerDataAccess sda = new ServerDataAccess();
            string DoorID;
            // Door tags drop their first five characters, not seven as device tags do. A shorter
            // tag throws ArgumentOutOfRangeException.
            if (useTreeView)
                DoorID = TreeTag.Substring(5);
            else
                DoorID = SelectedDoorID;
            // The door leads to the device, and the device leads to its type string. A null type
            // becomes empty, which matches no case, so nothing is sent.
            string DeviceID = sda.LookupDeviceIDByDoorID(DoorID);
            string DeviceType = sda.LookupDeviceTypeByDeviceID(DeviceID) ?? "";
            // Every case here sends 102 and then 104. Only the third argument, the status code and
            // the last two arguments change with the type.
            switch (DeviceType)
            {
                //relay
                case "0":
                {
                    string DoorName = sda.LookupDoorNameByDoorID(DoorID);
                    // For type 0 the status code is 203 and the final argument is A, the same
                    // values the passage method uses for this type.
                    this.s.SendCommandToServer("102", DeviceID, "", "", "HIGH", "", "", "", "");
                    this.s.SendCommandToServer("104", DeviceID, "L0", "SUCCESS", "HIGH", "203",
                        "Door set to normal operation.", DoorName, "A");
                    break;
                }
                //u3008 biometric
                case "8":
                {
                    string DoorName = sda.LookupDoorNameByDoorID(DoorID);
                    string DoorNumber = sda.LookupDoorNumberByDoorID(DoorID);
                    // The door number is compared after TrimEnd, so "1  " still matches. Any
                    // number other than 0 or 1 sends nothing, and a null number throws
                    // NullReferenceException.
                    if (DoorNumber.TrimEnd() == "0")
                    {
                        this.s.SendCommandToServer("102", DeviceID, "", "", "HIGH", "", "", "", "");
                        // Door 0 uses status code 210 and door 1 below uses 211; the rest of the
                        // pair is identical.
                        this.s.SendCommandToServer("104", DeviceID, "L0", "SUCCESS", "HIGH", "210",
                            "Door set to normal operation.", DoorName, "O");
                    }

                    if (DoorNumber.TrimEnd() == "1")
                    {
                        this.s.SendCommandToServer("102", DeviceID, "", "", "HIGH", "", "", "", "");
                        this.s.SendCommandToServer("104", DeviceID, "L0", "SUCCESS", "HIGH", "211",
                            "Door set to normal operation.", DoorName, "O");
                    }

                    break;
                }
                //zigbee relay
                case "100":
                {
                    string DoorName = sda.LookupDoorNameByDoorID(DoorID);
                    this.s.SendCommandToServer("102", DeviceID, "", "", "HIGH", "", "", "", "");
                    this.s.SendCommandToServer("104", DeviceID, "F11", "SUCCESS", "HIGH", "201", "", DoorName, "");
                    break;
                }
                //hid ethernet
                case "110":
                {
                    string DoorName = sda.LookupDoorNameByDoorID(DoorID);
                    this.s.SendCommandToServer("102", DeviceID, "", "", "HIGH", "", "", "", "");
                    // The command field is empty for this type and only the status code marks the
                    // action: 229 here, 228 in lockdown and 227 in passage.
                    this.s.SendCommandToServer("104", DeviceID, "", "SUCCESS", "HIGH", "229", "", DoorName, "");
                    break;
                }
                //access 2100 relay
                case "150":
                {
                    string DoorName = sda.LookupDoorNameByDoorID(DoorID);
                    string DoorNumber = sda.LookupDoorNumberByDoorID(DoorID);
                    // The command is F11 plus the trimmed door number, so a door number of " 2"
                    // yields F112. Types 150 and 160 build identical calls.
                    this.s.SendCommandToServer("102", DeviceID, "", "", "HIGH", "", "", "", "");
                    this.s.SendCommandToServer("104", DeviceID, "F11" + DoorNumber.Trim(), "SUCCESS", "HIGH", "220",
                        "Door set to normal operation.", DoorName, "OK");
                    break;
                }
                //access 3100 relay
                case "160":
                {
                    string DoorName = sda.LookupDoorNameByDoorID(DoorID);
                    string DoorNumber = sda.LookupDoorNumberByDoorID(DoorID);
                    this.s.SendCommandToServer("102", DeviceID, "", "", "HIGH", "", "", "", "");
                    this.s.SendCommandToServer("104", DeviceID, "F11" + DoorNumber.Trim(), "SUCCESS", "HIGH", "220",
                        "Door set to normal operation.", DoorName, "OK");
                    break;
                }
            }
        }

        //lockdown door(s)
        private void menuItem144_Click(object sender, EventArgs e)
        {
            bool useTreeView = true;
            DoorLockdownModeImmediate_Click(useTreeView);
        }

        //lockdown door(s)
        private void MenuItem274_Click(object sender, EventArgs e)
        {
            bool useTreeView = false;
            DoorLockdownModeImmediate_Click(useTreeView);
        }

        //lockdown door(s) method
        private void DoorLockdownModeImmediate_Click(bool useTreeview)
        {
            // Any exception from the lookups or sends is caught and its message shown in a message
            // box, so the menu action does not throw to its caller.
            try
            {
                ServerDataAccess sda = new ServerDataAccess();
                string DoorID = "";
                // Same door ID choice as the normal-operation method: five characters stripped
                // from the tree tag, or SelectedDoorID.
                if (useTreeview)
                    DoorID = TreeTag.Substring(5);
                else
                    DoorID = SelectedDoorID;
                string DeviceID = sda.LookupDeviceIDByDoorID(DoorID);
                string DeviceType = sda.LookupDeviceTypeByDeviceID(DeviceID) ?? "";
                // Unlike normal operation, no 102 command precedes the 104 here. There is also no
                // case for type 0, so doors on that type fall through with nothing sent.
                switch (DeviceType)
                {
                    //u3008 biometric
                    case ("8"):
                    {
                        string DoorName = sda.LookupDoorNameByDoorID(DoorID);
                        string DoorNumber = sda.LookupDoorNumberByDoorID(DoorID);
                        // L1 is the command for both door numbers; only the status code differs,
                        // 210 for door 0 and 211 for door 1.
                        if (DoorNumber.TrimEnd() == "0")
                            this.s.SendCommandToServer("104", DeviceID, "L1", "SUCCESS", "HIGH", "210",
                                "Door set to lockdown mode.", DoorName, "O");
                        if (DoorNumber.TrimEnd() == "1")
                            this.s.SendCommandToServer("104", DeviceID, "L1", "SUCCESS", "HIGH", "211",
                                "Door set to lockdown mode.", DoorName, "O");
                        break;
                    }
                    //zigbee relay
                    case ("100"):
                    {
                        string DoorName = sda.LookupDoorNameByDoorID(DoorID);
                        // F12 is sent bare, while types 150 and 160 append the door number to it.
                        this.s.SendCommandToServer("104", DeviceID, "F12", "SUCCESS", "HIGH", "201", "", DoorName, "");
                        break;
                    }
                    //hid ethernet
                    case ("110"):
                    {
                        string DoorName = sda.LookupDoorNameByDoorID(DoorID);
                        // Empty command with status code 228, next to 229 for normal operation and
                        // 227 for passage on this type.
                        this.s.SendCommandToServer("104", DeviceID, "", "SUCCESS", "HIGH", "228", "", DoorName, "");
                        break;
                    }
                    //access 2100 relay
                    case ("150"):
                    {
                        string DoorName = sda.LookupDoorNameByDoorID(DoorID);
                        string DoorNumber = sda.LookupDoorNumberByDoorID(DoorID);
                        // F12 plus the trimmed door number, for example door number 1 gives F121.
                        this.s.SendCommandToServer("104", DeviceID, "F12" + DoorNumber.Trim(), "SUCCESS", "HIGH", "220",
                            "Door set to lockdown mode.", DoorName, "OK");
                        break;
                    }
                    //access 3100 relay
                    case ("160"):
                    {
                        string DoorName = sda.LookupDoorNameByDoorID(DoorID);
                        string DoorNumber = sda.LookupDoorNumberByDoorID(DoorID);
                        this.s.SendCommandToServer("104", DeviceID, "F12" + DoorNumber.Trim(), "SUCCESS", "HIGH", "220",
                            "Door set to lockdown mode.", DoorName, "OK");
                        break;
                    }
                }
            }
            catch (Exception exc)
            {
                MessageBox.Show(exc.Message);
            }
        }

        //open door(s) in passage mode
        private void menuItem145_Click(object sender, EventArgs e)
        {
            bool useTreeView = true;
            DoorPassageCommandImmediate_Click(useTreeView);
        }

        //open door(s) in passage mode
        private void MenuItem273_Click(object sender, EventArgs e)
        {
            bool useTreeView = false;
            DoorPassageCommandImmediate_Click(useTreeView);
        }

        //open door(s) in passage mode method
        private void DoorPassageCommandImmediate_Click(bool useTreeview)
        {
            // Same error handling as lockdown: exceptions are reported in a message box and go no
            // further.
            try
            {
                ServerDataAccess sda = new ServerDataAccess();
                string DoorID = "";
                if (useTreeview)
                    DoorID = TreeTag.Substring(5);
                else
                    DoorID = SelectedDoorID;
                string DeviceID = sda.LookupDeviceIDByDoorID(DoorID);
                string DeviceType = sda.LookupDeviceTypeByDeviceID(DeviceID) ?? "";
                // As with lockdown, only a 104 command is sent, but here type 0 does have a case.
                switch (DeviceType)
                {
                    //relay
                    case ("0"):
                    {
                        string DoorName = sda.LookupDoorNameByDoorID(DoorID);
                        // Type 0 uses L2 with status code 203 and final argument A, matching its
                        // normal-operation values apart from the command.
                        this.s.SendCommandToServer("104", DeviceID, "L2", "SUCCESS", "HIGH", "203",
                            "Door set to passage mode.", DoorName, "A");
                        break;
                    }
                    //u3008 biometric
                    case ("8"):
                    {
                        string DoorName = sda.LookupDoorNameByDoorID(DoorID);
                        string DoorNumber = sda.LookupDoorNumberByDoorID(DoorID);
                        // Door 0 uses status code 210 and door 1 uses 211, as in the other two
                        // door-mode methods.
                        if (DoorNumber.TrimEnd() == "0")
                            this.s.SendCommandToServer("104", DeviceID, "L2", "SUCCESS", "HIGH", "210",
                                "Door set to passage mode.", DoorName, "O");
                        if (DoorNumber.TrimEnd() == "1")
                            this.s.SendCommandToServer("104", DeviceID, "L2", "SUCCESS", "HIGH", "211",
                                "Door set to passage mode.", DoorName, "O");
                        break;
                    }
                    //zigbee relay
                    case ("100"):
                    {
                        string DoorName = sda.LookupDoorNameByDoorID(DoorID);
                        // F13 with no door number appended, while types 150 and 160 append one.
                        this.s.SendCommandToServer("104", DeviceID, "F13", "SUCCESS", "HIGH", "201", "", DoorName, "");
                        break;
                    }
                    //hid ethernet
                    case ("110"):
                    {
                        string DoorName = sda.LookupDoorNameByDoorID(DoorID);
                        this.s.SendCommandToServer("104", DeviceID, "", "SUCCESS", "HIGH", "227", "", DoorName, "");
                        break;
                    }
                    //access 2100 relay
                    case ("150"):
                    {
                        string DoorName = sda.LookupDoorNameByDoorID(DoorID);
                        string DoorNumber = sda.LookupDoorNumberByDoorID(DoorID);
                        // F13 plus the trimmed door number, for example door number 1 gives F131.
                        this.s.SendCommandToServer("104", DeviceID, "F13" + DoorNumber.Trim(), "SUCCESS", "HIGH", "220",
                            "Door set to passage mode.", DoorName, "OK");
                        break;
                    }
                    //access 3100 relay
                    case ("160"):
                    {
                        string DoorName = sda.LookupDoorNameByDoorID(DoorID);
                        string DoorNumber = sda.LookupDoorNumberByDoorID(DoorID);
                        this.s.SendCommandToServer("104", DeviceID, "F13" + DoorNumber.Trim(), "SUCCESS", "HIGH", "220",
                            "Door set to passage mode.", DoorName, "OK");
                        break;
                    }
                }
            }
            catch (Exception exc)
            {
                MessageBox.Show(exc.Message);
            }
        }

        //sync clock with pc
        private void MenuItem8_Click(object sender, EventArgs e)
        {
            // The device ID goes into DeviceIDExternal before the modal dialog opens. It is
            // extracted the same way as in the post-event handlers.
            ClockSet clockform = new ClockSet();
            clockform.DeviceIDExternal = TreeTag.Substring(7)
                .TrimEnd();
            clockform.ShowDialog();
        }

        //enable fpin
        private void FirstPersonInEnabled_Click(object sender, EventArgs e)
        {
            // Only the tree tag supplies the door here; there is no SelectedDoorID path. Nothing
            // is caught, so a short tag or a failed lookup throws to the click handler.
            ServerDataAccess sda = new ServerDataAccess();
            string DoorID = TreeTag.Substring(5);
            string DeviceID = sda.LookupDeviceIDByDoorID(DoorID);
            string DeviceType = sda.LookupDeviceTypeByDeviceID(DeviceID) ?? "";
            // Each case sends a single 104 command. Types 0, 8, 50, 150 and 160 carry a command
            // string, while 100 and 110 send an empty command with status code 225.
            switch (DeviceType)
            {
                //relay
                case "0":
                {
                    string DoorName = sda.LookupDoorNameByDoorID(DoorID);
                    this.s.SendCommandToServer("104", DeviceID, "FP1", "SUCCESS", "HIGH", "203",
                        "First person in feature enabled.", DoorName, "A");
                    break;
                }
                //u3008 biometric
                case "8":
                {
                    string DoorName = sda.LookupDoorNameByDoorID(DoorID);
                    string DoorNumber = sda.LookupDoorNumberByDoorID(DoorID);
                    // Type 8 picks the command by door number: X0571 for door 0 and X0651 for door
                    // 1, both with status code 203. The disable handler uses the same strings
                    // ending in 0.
                    if (DoorNumber.TrimEnd() == "0")
                        this.s.SendCommandToServer("104", DeviceID, "X0571", "SUCCESS", "HIGH", "203",
                            "First person in feature enabled.", DoorName, "O");
                    if (DoorNumber.TrimEnd() == "1")
                        this.s.SendCommandToServer("104", DeviceID, "X0651", "SUCCESS", "HIGH", "203",
                            "First person in feature enabled.", DoorName, "O");
                    break;
                }
                //miditrab relay
                case "50":
                {
                    string DoorName = sda.LookupDoorNameByDoorID(DoorID);
                    // Among the door-command methods, only this handler sends anything for type
                    // 50. The disable handler has a case for it that sends nothing.
                    this.s.SendCommandToServer("104", DeviceID, "F1", "SUCCESS", "HIGH", "203",
                        "First person in feature enabled.", DoorName, "OK");
                    break;
                }
                //zigbee relay
                case "100":
                {
                    string DoorName = sda.LookupDoorNameByDoorID(DoorID);
                    this.s.SendCommandToServer("104", DeviceID, "", "SUCCESS", "HIGH", "225",
                        "First person in feature enabled.", DoorName, "OK");
                    break;
                }
                //hid ethernet
                case "110":
                {
                    string DoorName = sda.LookupDoorNameByDoorID(DoorID);
                    this.s.SendCommandToServer("104", DeviceID, "", "SUCCESS", "HIGH", "225",
                        "First person in feature enabled.", DoorName, "OK");
                    break;
                }
                //access 2100 relay
                case "150":
                {
                    string DoorName = sda.LookupDoorNameByDoorID(DoorID);
                    string DoorNumber = sda.LookupDoorNumberByDoorID(DoorID);
                    // F481 plus the trimmed door number, so door 2 gives F4812. Disabling sends
                    // F480 plus the number.
                    this.s.SendCommandToServer("104", DeviceID, "F481" + DoorNumber.Trim(), "SUCCESS", "HIGH", "203",
                        "First person in feature enabled.", DoorName, "OK");
                    break;
                }
                //access 3100 relay
                case "160":
                {
                    string DoorName = sda.LookupDoorNameByDoorID(DoorID);
                    string DoorNumber = sda.LookupDoorNumberByDoorID(DoorID);
                    this.s.SendCommandToServer("104", DeviceID, "F481" + DoorNumber.Trim(), "SUCCESS", "HIGH", "203",
                        "First person in feature enabled.", DoorName, "OK");
                    break;
                }
            }
        }

        //disable fpin
        private void FirstPersonInDisabled_Click(object sender, EventArgs e)
        {
            // Same door and device resolution as the enable handler, using the tree tag only and
            // with no exception handling.
            ServerDataAccess sda = new ServerDataAccess();
            string DoorID = TreeTag.Substring(5);
            string DeviceID = sda.LookupDeviceIDByDoorID(DoorID);
            string DeviceType = sda.LookupDeviceTypeByDeviceID(DeviceID) ?? "";
            // Mirrors the enable handler with 0 in place of the final 1 in each command. The two
            // types with an empty command use status code 226 instead of 225.
            switch (DeviceType)
            {
                //relay
                case "0":
                {
                    string DoorName = sda.LookupDoorNameByDoorID(DoorID);
                    this.s.SendCommandToServer("104", DeviceID, "FP0", "SUCCESS", "HIGH", "203",
                        "First person in feature disabled.", DoorName, "A");
                    break;
                }
                //u3008 biometric
                case "8":
                {
                    string DoorName = sda.LookupDoorNameByDoorID(DoorID);
                    string DoorNumber = sda.LookupDoorNumberByDoorID(DoorID);
                    if (DoorNumber.TrimEnd() == "0")
                        this.s.SendCommandToServer("104", DeviceID, "X0570", "SUCCESS", "HIGH", "203",
                            "First person in feature disabled.", DoorName, "O");
                    if (DoorNumber.TrimEnd() == "1")
                        this.s.SendCommandToServer("104", DeviceID, "X0650", "SUCCESS", "HIGH", "203",
                            "First person in feature disabled.", DoorName, "O");
                    break;
                }
                //zigbee relay
                case "100":
                {
                    string DoorName = sda.LookupDoorNameByDoorID(DoorID);
                    this.s.SendCommandToServer("104", DeviceID, "", "SUCCESS", "HIGH", "226",
                        "First person in feature disabled.", DoorName, "OK");
                    break;
                }
                //hid ethernet
                case "110":
                {
                    string DoorName = sda.LookupDoorNameByDoorID(DoorID);
                    this.s.SendCommandToServer("104", DeviceID, "", "SUCCESS", "HIGH", "226",
                        "First person in feature disabled.", DoorName, "OK");
                    break;
                }
                //access 2100 relay
                case "150":
                {
                    string DoorName = sda.LookupDoorNameByDoorID(DoorID);
                    string DoorNumber = sda.LookupDoorNumberByDoorID(DoorID);
                    this.s.SendCommandToServer("104", DeviceID, "F480" + DoorNumber.Trim(), "SUCCESS", "HIGH", "203",
                        "First person in feature disabled.", DoorName, "OK");
                    break;
                }
                //access 3100 relay
                case "160":
                {
                    string DoorName = sda.LookupDoorNameByDoorID(DoorID);
                    string DoorNumber = sda.LookupDoorNumberByDoorID(DoorID);
                    this.s.SendCommandToServer("104", DeviceID, "F480" + DoorNumber.Trim(), "SUCCESS", "HIGH", "203",
                        "First person in feature disabled.", DoorName, "OK");
                    break;
                }
                //miditrab relay
                case "50":
                    // Type 50 is matched but sends nothing, so this handler has no effect for that
                    // type.
                    break;
            }
        }

        /// <summary>
        /// Only a Win32Exception from OpenDocument becomes the missing-file message. Any other
        /// exception propagates to the click handler.
        /// </summary>
        private void MenuItem50_Click(object sender, EventArgs e)
        {
            try
            {
                // The file is opened from the program's folder, as the toolbar Help does.
                NativeMethods.OpenDocument(System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TORRELIOHelp.htm"));
            }
            catch (Win32Exception)
            {
                Interaction.MsgBox("Help file is missing and could not be launched.", MsgBoxStyle.Critical,
                    "Help File Problem");
            }
        }

        /// <summary>
        /// Opens the devices report modally; nothing is passed to it from this form.
        /// </summary>
        private void MenuItem47_Click(object sender, EventArgs e)
        {
            ReportForm_Devices myCustomReport;
            myCustomReport = new ReportForm_Devices();
            myCustomReport.ShowDialog();
        }

        //sync device deletion
        private void DeleteDeviceSyncronous_Click(object sender, EventArgs e)
        {
            // The user must confirm first. Only a Yes sends 103 and deletes the device and network
            // rows, but the availability refresh, the status update and the stamps below run on
            // either answer.
            try
            {
                ServerDataAccess sda = new ServerDataAccess();
                if (Interaction.MsgBox(
                        "Are you sure you want to delete this device " + this.TreeText.TrimEnd() + " ?",
                        MsgBoxStyle.YesNo, "Delete Device?") == MsgBoxResult.Yes)
                {
                    // The device ID is everything after the first slash in the tree tag. With no
                    // slash, IndexOf returns -1, the start index becomes 0 and the whole tag is
                    // used; for a tag "X/42" the ID is "42".
                    string DeviceID = this.TreeTag.Substring(this.TreeTag.IndexOf("/", StringComparison.Ordinal) + 1);
                    // Command 103 is sent before any row is removed. The network ID is then read
                    // while the device row still exists, and the network row is deleted after the
                    // device row.
                    this.s.SendCommandToServer("103", DeviceID, "", "", "HIGH", "", "", "", "");
                    string NetworkID = sda.LookupNetworkIDByDeviceID(DeviceID);
                    sda.DeleteDeviceByDeviceID(DeviceID, Global.AdminID);
                    sda.DeleteNetworkByID(NetworkID, Global.AdminID);
                }

                // Runs whether or not the user confirmed the delete.
                SyncAllAvailability();

                // The status returns to Ready only when Global reports that no syncable devices
                // remain.
                if (!Global.SyncableDevicesPresent()) sda.SetClientStatus("Ready.");

                sda.AccessLevelLastChangeStamp();
            }
            catch (Exception)
            {
            }
            finally
            {
                // Every exception in the try block is ignored, so a failure also skips the
                // access-level stamp there. This block then stamps a hardware change on a fresh
                // ServerDataAccess whether the delete succeeded, failed or was declined.
                ServerDataAccess sda = new ServerDataAccess();
                sda.HardwareLastChangeStamp();
            }
        }

        //async device deletion
        private void MenuItem302_Click(object sender, EventArgs e)
        {
            // The body matches DeleteDeviceSyncronous_Click step for step: confirm, send 103,
            // delete device then network, refresh availability and status, stamp access levels,
            // and stamp hardware in finally.
            try
            {
                ServerDataAccess sda = new ServerDataAccess();
                if (Interaction.MsgBox(
                        "Are you sure you want to delete this device " + this.TreeText.TrimEnd() + " ?",
                        MsgBoxStyle.YesNo, "Delete Device?") == MsgBoxResult.Yes)
                {
                    // The device ID is the text after the first slash, or the whole tag if there
                    // is none.
                    string DeviceID = this.TreeTag.Substring(this.TreeTag.IndexOf("/", StringComparison.Ordinal) + 1);
                    this.s.SendCommandToServer("103", DeviceID, "", "", "HIGH", "", "", "", "");
                    string NetworkID = sda.LookupNetworkIDByDeviceID(DeviceID);
                    sda.DeleteDeviceByDeviceID(DeviceID, Global.AdminID);
                    sda.DeleteNetworkByID(NetworkID, Global.AdminID);
                }

                SyncAllAvailability();

                if (!Global.SyncableDevicesPresent()) sda.SetClientStatus("Ready.");

                sda.AccessLevelLastChangeStamp();
            }
            catch (Exception)
            {
            }
            finally
            {
                ServerDataAccess sda = new ServerDataAccess();
                sda.HardwareLastChangeStamp();
            }
        }

        //quick activity report
        private void MenuItem121_Click_1(object sender, EventArgs e)
        {
            // Fetches at most 50000 History rows, newest first by Timestamp, then trims five text
            // columns in place before the report form receives the dataset.
            ServerDataAccess sda = new ServerDataAccess();
            var query = "SELECT TOP 50000 Timestamp,HardwareTimestamp,Message,Location,DoorName,AdminName,UserName FROM History ORDER BY Timestamp DESC";
            DataSet ActivityDataset = sda.RetrieveCustomDataset(query, "History");
            // Indices run from 0 to Count - 1, so an empty result skips the loop and the report
            // opens with no rows. ToString on a DBNull cell gives an empty string, so null text
            // cells come out empty.
            for (int i = 0; i <= ActivityDataset.Tables["History"].Rows.Count - 1; i++)
            {
                ActivityDataset.Tables["History"].Rows[i]["Message"] =
                    ActivityDataset.Tables["History"].Rows[i]["Message"]
                        .ToString()
                        .Trim();
                ActivityDataset.Tables["History"].Rows[i]["Location"] =
                    ActivityDataset.Tables["History"].Rows[i]["Location"]
                        .ToString()
                        .Trim();
                ActivityDataset.Tables["History"].Rows[i]["DoorName"] =
                    ActivityDataset.Tables["History"].Rows[i]["DoorName"]
                        .ToString()
                        .Trim();
                ActivityDataset.Tables["History"].Rows[i]["AdminName"] =
                    ActivityDataset.Tables["History"].Rows[i]["AdminName"]
                        .ToString()
                        .Trim();
                ActivityDataset.Tables["History"].Rows[i]["UserName"] =
                    ActivityDataset.Tables["History"].Rows[i]["UserName"]
                        .ToString()
                        .Trim();
            }

            // SetTitle and SetDataset must be called before ShowDialog, which blocks until the
            // report is closed.
            ReportForm_Activity myCustomReport = new ReportForm_Activity();
            myCustomReport.SetTitle("Quick Activity Report");
            myCustomReport.SetDataset(ActivityDataset);
            myCustomReport.ShowDialog();
        }

        //custom activity report
        private void MenuItem128_Click_1(object sender, EventArgs e)
        {
            // The custom activity report generator opens modally with nothing passed in from this
            // form.
            Generator_CustomActivityReport myCustomReport = new Generator_CustomActivityReport();
            myCustomReport.ShowDialog();
        }

        //doors report
        private void DoorsReport_Click_1(object sender, EventArgs e)
        {
            ServerDataAccess sda = new ServerDataAccess();
            // Doors are sorted by name. Every selected column, DoorID included, is rewritten
            // through ToString().Trim().
            var query = "SELECT DoorID,DoorName,DoorNumber,UnlockDelay,MediaType FROM Doors ORDER BY DoorName ASC";
            DataSet DoorsDataSet = sda.RetrieveCustomDataset(query, "Doors");
            // The report form is created before the trimming loop but gets its title and dataset
            // only after the loop ends.
            ReportForm_Doors myCustomReport = new ReportForm_Doors();
            for (int i = 0; i <= DoorsDataSet.Tables["Doors"].Rows.Count - 1; i++)
            {
                DoorsDataSet.Tables["Doors"].Rows[i]["DoorName"] = DoorsDataSet.Tables["Doors"].Rows[i]["DoorName"]
                    .ToString()
                    .Trim();
                DoorsDataSet.Tables["Doors"].Rows[i]["DoorNumber"] = DoorsDataSet.Tables["Doors"].Rows[i]["DoorNumber"]
                    .ToString()
                    .Trim();
                DoorsDataSet.Tables["Doors"].Rows[i]["UnlockDelay"] = DoorsDataSet.Tables["Doors"].Rows[i]["UnlockDelay"]
                    .ToString()
                    .Trim();
                DoorsDataSet.Tables["Doors"].Rows[i]["MediaType"] = DoorsDataSet.Tables["Doors"].Rows[i]["MediaType"]
                    .ToString()
                    .Trim();
                DoorsDataSet.Tables["Doors"].Rows[i]["DoorID"] = DoorsDataSet.Tables["Doors"].Rows[i]["DoorID"]
                    .ToString()
                    .Trim();
            }

            myCustomReport.SetTitle("Doors Report");
            myCustomReport.SetDataset(DoorsDataSet);
            myCustomReport.ShowDialog();
        }

        //event holidays
        private void EventHolidays_Click(object sender, EventArgs e)
        {
            // This and the report handlers below each open their form modally without passing any
            // data from this form.
            ReportForm_EventHolidays myCustomReport = new ReportForm_EventHolidays();
            myCustomReport.ShowDialog();
        }

        //recurring holidays
        private void MenuItem156_Click(object sender, EventArgs e)
        {
            ReportForm_RecurringHolidays myCustomReport = new ReportForm_RecurringHolidays();
            myCustomReport.ShowDialog();
        }

        //cardholders report
        private void CardholdersCondensedReport_Click_1(object sender, EventArgs e)
        {
            ReportForm_Cardholder myCustomReport = new ReportForm_Cardholder();
            myCustomReport.ShowDialog();
        }

        //cardholders report v2
        private void MenuItem165_Click_1(object sender, EventArgs e)
        {
            ReportForm_CHComplete myCustomReport = new ReportForm_CHComplete();
            myCustomReport.ShowDialog();
        }

        //admins complete report
        private void MenuItem167_Click_1(object sender, EventArgs e)
        {
            ReportForm_AdminComplete myCustomReport = new ReportForm_AdminComplete();
            myCustomReport.ShowDialog();
        }

        //admins condensed report
        private void MenuItem166_Click_1(object sender, EventArgs e)
        {
            ReportForm_AdminCondensed myCustomReport = new ReportForm_AdminCondensed();
            myCustomReport.ShowDialog();
        }

        //activity by cardholder
        private void MenuItem164_Click(object sender, EventArgs e)
        {
            Generator_CustomActivityReportByCardholder myCustomReport = new Generator_CustomActivityReportByCardholder();
            myCustomReport.ShowDialog();
        }

        //activity by admin
        private void MenuItem161_Click(object sender, EventArgs e)
        {
            Generator_CustomActivityReportByAdmin myCustomReport = new Generator_CustomActivityReportByAdmin();
            myCustomReport.ShowDialog();
        }

        //activity by door
        private void MenuItem160_Click(object sender, EventArgs e)
        {
            Generator_CustomActivityReportByDoor myCustomReport = new Generator_CustomActivityReportByDoor();
            myCustomReport.ShowDialog();
        }

        private void AdminShowCardDetail_Click(object sender, EventArgs e)
        {
            // The menu check and Global.ShowCardsInAdminTree are flipped together so they stay
            // equal. The settings are then saved, and the admins are reloaded so the tree is
            // rebuilt at once.
            if (!this.AdminShowCardDetail.Checked)
            {
                this.AdminShowCardDetail.Checked = true;
                Global.ShowCardsInAdminTree = true;
            }
            else
            {
                this.AdminShowCardDetail.Checked = false;
                Global.ShowCardsInAdminTree = false;
            }

            ParameterHandler.SaveCurrentValues();
            ServerDataAccess sda = new ServerDataAccess();
            // AdminBoolean = 1 limits the rows to administrators, sorted by last name.
            var Query =
                "SELECT FirstName,LastName,AdminLogin,ID,PIN,FPStatus,FPAccessLevel,FPsExpire,FPExpirationDate,FPMode FROM Cardholders WHERE AdminBoolean = 1 ORDER BY LastName";
            var ADS = sda.RetrieveCustomDataset(Query, "Cardholders");
            PopulateAdminTree(ADS);
        }

        private void CardholderShowCardDetail_Click(object sender, EventArgs e)
        {
            // Same toggle, save and rebuild sequence as the admin handler, using
            // Global.ShowCardsInCardholderTree and the cardholder tree.
            if (!this.CardholderShowCardDetail.Checked)
            {
                this.CardholderShowCardDetail.Checked = true;
                Global.ShowCardsInCardholderTree = true;
            }
            else
            {
                this.CardholderShowCardDetail.Checked = false;
                Global.ShowCardsInCardholderTree = false;
            }

            ParameterHandler.SaveCurrentValues();
            ServerDataAccess sda = new ServerDataAccess();
            // AdminBoolean = 0 selects the non-admin cardholders. FPExpirationDate and FPsExpire
            // appear in the reverse order from the admin query, but the same columns are read.
            var Query =
                "SELECT FirstName,LastName,AdminLogin,ID,PIN,FPStatus,FPAccessLevel,FPExpirationDate,FPsExpire,FPMode FROM Cardholders WHERE AdminBoolean = 0 ORDER BY Lastname";
            var CDS = sda.RetrieveCustomDataset(Query, "Cardholders");
            PopulateCardholderTree(CDS);
        }

        public void PostMainTitleInfo()
        {
            // The title is built in three steps: a fixed name, then " - Version " with the trimmed
            // product version, then the client IP string and the machine name separated by " - ".
            this.Text = "Melveza Management System (TORRELIO) Client";
            this.Text = this.Text + " - Version " + Application.ProductVersion.TrimEnd();
            this.Text = this.Text + " - " + BuildClientIPAddressString() + " - " +
                        Environment.MachineName.ToString();
        }

        #region "Realtime Tracking"

        /// <summary>
        /// Shifts the entries at 0 to 1999 up by one, dropping whatever was at 2000, then stores
        /// the trimmed ID at 0. The newest ID is therefore at index 0, and the stack holds the last
        /// 2001 IDs.
        /// </summary>
        private void AddActivityToStack(string ActivityID)
        {
            // The loop runs from the top down so each slot is copied before it is overwritten.
            // Going upward would copy slot 0 into every slot.
            for (int i = 2000; i >= 1; i += -1)
                this.PostedActivity[i] = this.PostedActivity[i - 1];
            this.PostedActivity[0] = ActivityID.TrimEnd();
        }

        /// <summary>
        /// Scans all slots from 0 to 2000 without stopping early and returns true if any non-empty
        /// slot equals the ID once trailing spaces are trimmed on both sides. A null slot or a null
        /// ID would throw on TrimEnd, so InitializePostedActivityStack must run before this.
        /// </summary>
        public bool IsActivityIDInStack(string ActivityID)
        {
            bool inStack = false;
            for (int i = 0; i <= 2000; i++)
            {
                if (this.PostedActivity[i] != "")
                {
                    if ((this.PostedActivity[i].TrimEnd() ?? "") == (ActivityID.TrimEnd() ?? "")) inStack = true;
                }
            }

            return inStack;
        }

        public void InitializePostedActivityStack()
        {
            // Fills indices 0 to 2009 with empty strings, ten more than the stack methods use, so
            // PostedActivity needs at least 2010 elements.
            for (int i = 0; i <= 2009; i++) this.PostedActivity[i] = "";
        }

        /// <summary>
        /// A static method, so no form instance is needed to call it. It returns at most 1000
        /// History rows whose TimeStamp is at or after LastCheckTime minus ten minutes.
        /// </summary>
        public static DataSet CheckForNewHistoryActivity(DateTime LastCheckTime)
        {
            ServerDataAccess sda = new ServerDataAccess();
            /*Go back 10 mins to catch any activity that might have snuck in late...*/
            LastCheckTime = LastCheckTime.AddMinutes(-10.0);
            // The timestamp literal is built from unpadded parts. A check time of 14:05:09 becomes
            // 13:55:09 after the shift and is written as 13:55:9.000, and the month and day are
            // unpadded in the same way.
            var CmdStr = "SELECT TOP 1000 * FROM History WHERE TimeStamp >= ";
            CmdStr = CmdStr + "'";
            CmdStr = CmdStr + LastCheckTime.Year.ToString();
            CmdStr = CmdStr + "-";
            CmdStr = CmdStr + LastCheckTime.Month.ToString();
            CmdStr = CmdStr + "-";
            CmdStr = CmdStr + LastCheckTime.Day.ToString();
            CmdStr = CmdStr + " ";
            CmdStr = CmdStr + LastCheckTime.Hour.ToString();
            CmdStr = CmdStr + ":";
            CmdStr = CmdStr + LastCheckTime.Minute.ToString();
            CmdStr = CmdStr + ":";
            CmdStr = CmdStr + LastCheckTime.Second.ToString();
            CmdStr = CmdStr + ".000'";
            return sda.RetrieveCustomDataset(CmdStr, "History");
        }

        #endregion
    }
}
