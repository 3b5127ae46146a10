/*
 * Shows a fixed dialog for editing one door's name, unlock delay and automatic unlock schedule,
 * plus a card re-swipe suppression interval on two device types, reading and writing each value
 * through ServerDataAccess. The caller must set the door's name and ID with SetDoorName and
 * SetdoorID before showing the form, because the Load handler reads both at once. Load fills the
 * schedule list and then selects the door's current schedule. It also uses the device type to
 * decide whether the special-function group is shown, and records that choice in
 * AsynchronousDevice. OK writes the values back and Cancel writes nothing; each sets ButtonPressed
 * before closing so the caller can tell how the dialog ended.
 */
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic;

namespace DalvaNix
{
    public class DoorProperties : Form
    {
        // Tracks specialized door features such as automatic scheduled unlocking
        // and configurable card re-use suppression (tanning bed function)
        private string DoorName;
        /// <summary>
        /// Key passed to every ServerDataAccess lookup and update in this form; it stays null until
        /// SetdoorID is called.
        /// </summary>
        private string DoorID;
        /// <summary>
        /// Assigning a new text box moves the digit-only KeyPress filter from the old control to
        /// the new one. A freshly built delegate can still unhook the old handler, because
        /// delegates to the same method on the same instance compare equal. InitializeComponent
        /// sets the backing field and hooks the handler directly, so this setter runs only on a
        /// later assignment.
        /// </summary>
        internal TextBox IntervalTime
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get => _IntervalTime;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var eventHandler = new KeyPressEventHandler(IntervalTime_KeyPress);
                if (_IntervalTime != null)
                    _IntervalTime.KeyPress -= eventHandler;
                _IntervalTime = value;
                if (_IntervalTime != null)
                    _IntervalTime.KeyPress += eventHandler;
            }
        }

        private CheckBox TanningBedFunction;
        private Label Label4;
        private Label Label5;
        private TextBox _IntervalTime;
        private ComboBox TimeRangeSelector;
        private GroupBox GroupBox1;
        private GroupBox SpecialDoorFunctionGroupBox;
        /// <summary>
        /// Set to true in Load only for device types "100" and "110". OK saves the re-swipe
        /// interval only while this is true, so the hidden special-function controls are never
        /// written for other devices.
        /// </summary>
        private bool AsynchronousDevice;

        // Form overrides dispose to clean up the component list.
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
                components.Dispose();
            base.Dispose(disposing);
        }

        // Required by the Windows Form Designer
        private readonly IContainer components;

        private Button _OKButton;

        /// <summary>
        /// Same swap pattern as IntervalTime, carrying the Click handler that saves everything and
        /// closes the form.
        /// </summary>
        internal Button OKButton
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get => _OKButton;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var eventHandler = new EventHandler(OKButton_Click);
                if (_OKButton != null)
                    _OKButton.Click -= eventHandler;
                _OKButton = value;
                if (_OKButton != null)
                    _OKButton.Click += eventHandler;
            }
        }

        private Label Nametxt;
        private TextBox DoorNametxt;
        private Button _Cancel;
        /// <summary>
        /// Same swap pattern, carrying the handler that closes without saving.
        /// </summary>
        internal Button Cancel
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get => _Cancel;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var eventHandler = new EventHandler(CancelButton_Click);
                if (_Cancel != null)
                    _Cancel.Click -= eventHandler;
                _Cancel = value;
                if (_Cancel != null)
                    _Cancel.Click += eventHandler;
            }
        }
        private Label Label1;
        private Label Label2;
        private TextBox _DelayTime;
        /// <summary>
        /// Same swap pattern, carrying the bracket-blocking KeyPress filter; MaxLength 2 limits the
        /// delay to at most two characters.
        /// </summary>
        internal TextBox DelayTime
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get => _DelayTime;
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var eventHandler = new KeyPressEventHandler(ClockTime_KeyPress);
                if (_DelayTime != null)
                    _DelayTime.KeyPress -= eventHandler;
                _DelayTime = value;
                if (_DelayTime != null)
                    _DelayTime.KeyPress += eventHandler;
            }
        }

        private ComboBox UnlockSchedule;
        private Label Label3;
        /// <summary>
        /// Empty until OK or Cancel sets it to "OK" or "CANCEL". The form has no control box, so
        /// these two buttons are its normal way out, and Enter triggers OK through AcceptButton.
        /// </summary>
        public string ButtonPressed = "";

        /// <summary>
        /// The handlers are attached here but only run later: Load fires on first show, after the
        /// setters below have been called.
        /// </summary>
        public DoorProperties()
        {
            Load += DoorProperties_Load;
            MouseMove += DoorProperties_MouseMove;
            InitializeComponent();
        }

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            var resources = new System.ComponentModel.ComponentResourceManager(typeof(DoorProperties));
            _OKButton = new Button();
            _OKButton.Click += OKButton_Click;
            Nametxt = new Label();
            DoorNametxt = new TextBox();
            _Cancel = new Button();
            _Cancel.Click += CancelButton_Click;
            Label1 = new Label();
            _DelayTime = new TextBox();
            _DelayTime.KeyPress += ClockTime_KeyPress;
            Label2 = new Label();
            UnlockSchedule = new ComboBox();
            Label3 = new Label();
            TanningBedFunction = new CheckBox();
            Label4 = new Label();
            Label5 = new Label();
            _IntervalTime = new TextBox();
            _IntervalTime.KeyPress += IntervalTime_KeyPress;
            TimeRangeSelector = new ComboBox();
            GroupBox1 = new GroupBox();
            SpecialDoorFunctionGroupBox = new GroupBox();
            GroupBox1.SuspendLayout();
            SpecialDoorFunctionGroupBox.SuspendLayout();
            SuspendLayout();
            // 
            // OKButton
            // 
            _OKButton.Location = new Point(376, 362);
            _OKButton.Name = "_OKButton";
            _OKButton.Size = new Size(80, 24);
            _OKButton.TabIndex = 11;
            _OKButton.Text = "OK";
            // 
            // Nametxt
            // 
            Nametxt.Location = new Point(15, 22);
            Nametxt.Name = "Nametxt";
            Nametxt.Size = new Size(112, 16);
            Nametxt.TabIndex = 14;
            Nametxt.Text = "Door Name" ;
            // 
            // DoorNametxt
            // 
            DoorNametxt.Location = new Point(15, 38);
            DoorNametxt.MaxLength = 35;
            DoorNametxt.Name = "DoorNametxt";
            DoorNametxt.Size = new Size(280, 20);
            DoorNametxt.TabIndex = 13;
            // 
            // Cancel
            // 
            _Cancel.Location = new Point(288, 362);
            _Cancel.Name = "_Cancel";
            _Cancel.Size = new Size(80, 24);
            _Cancel.TabIndex = 238;
            _Cancel.Text = "Cancel";
            // 
            // Label1
            // 
            Label1.Location = new Point(15, 70);
            Label1.Name = "Label1";
            Label1.Size = new Size(80, 16);
            Label1.TabIndex = 239;
            Label1.Text = "Unlock Delay" ;
            // 
            // DelayTime
            // 
            _DelayTime.Location = new Point(15, 89);
            _DelayTime.MaxLength = 2;
            _DelayTime.Name = "_DelayTime";
            _DelayTime.Size = new Size(32, 20);
            _DelayTime.TabIndex = 240;
            _DelayTime.Text = "5";
            // 
            // Label2
            // 
            Label2.Location = new Point(55, 86);
            Label2.Name = "Label2";
            Label2.Size = new Size(64, 24);
            Label2.TabIndex = 241;
            Label2.Text = "seconds." ;
            Label2.TextAlign = ContentAlignment.MiddleLeft;
            // 
            // UnlockSchedule
            // 
            UnlockSchedule.Location = new Point(15, 134);
            UnlockSchedule.Name = "UnlockSchedule";
            UnlockSchedule.Size = new Size(406, 21);
            UnlockSchedule.TabIndex = 242;
            // 
            // Label3
            // 
            Label3.Location = new Point(15, 118);
            Label3.Name = "Label3";
            Label3.Size = new Size(184, 16);
            Label3.TabIndex = 243;
            Label3.Text = "Automatic Unlocking Schedule" ;
            // 
            // TanningBedFunction
            // 
            TanningBedFunction.AutoSize = true;
            TanningBedFunction.Location = new Point(15, 30);
            TanningBedFunction.Name = "TanningBedFunction";
            TanningBedFunction.Size = new Size(338, 17);
            TanningBedFunction.TabIndex = 244;
            TanningBedFunction.Text = "Enforce a card re-use suppression interval (Tanning Bed Function)" ;
            TanningBedFunction.UseVisualStyleBackColor = true;
            // 
            // Label4
            // 
            Label4.AutoSize = true;
            Label4.Location = new Point(15, 59);
            Label4.Name = "Label4";
            Label4.Size = new Size(406, 13);
            Label4.TabIndex = 245;
            Label4.Text =
                "This feature prevents a card from granting access more than once, until the specified";
            // 
            // Label5
            // 
            Label5.AutoSize = true;
            Label5.Location = new Point(15, 72);
            Label5.Name = "Label5";
            Label5.Size = new Size(370, 13);
            Label5.TabIndex = 246;
            Label5.Text = "interval is complete, on all doors in the system that have this propery enabled." ;
            // 
            // IntervalTime
            // 
            _IntervalTime.Location = new Point(14, 103);
            _IntervalTime.MaxLength = 2;
            _IntervalTime.Name = "_IntervalTime";
            _IntervalTime.Size = new Size(33, 20);
            _IntervalTime.TabIndex = 247;
            _IntervalTime.Text = "24";
            // 
            // TimeRangeSelector
            // 
            TimeRangeSelector.Items.AddRange(new object[] { "Second(s)", "Minute(s)", "Hour(s)", "Day(s)", "Month(s)", "Year(s)" });
            TimeRangeSelector.Location = new Point(58, 103);
            TimeRangeSelector.Name = "TimeRangeSelector";
            TimeRangeSelector.Size = new Size(237, 21);
            TimeRangeSelector.TabIndex = 248;
            // 
            // GroupBox1
            // 
            GroupBox1.Controls.Add(UnlockSchedule);
            GroupBox1.Controls.Add(DoorNametxt);
            GroupBox1.Controls.Add(Nametxt);
            GroupBox1.Controls.Add(Label1);
            GroupBox1.Controls.Add(Label2);
            GroupBox1.Controls.Add(Label3);
            GroupBox1.Controls.Add(_DelayTime);
            GroupBox1.Location = new Point(12, 12);
            GroupBox1.Name = "GroupBox1";
            GroupBox1.Size = new Size(444, 175);
            GroupBox1.TabIndex = 249;
            GroupBox1.TabStop = false;
            GroupBox1.Text = "Door Properties" ;
            // 
            // SpecialDoorFunctionGroupBox
            // 
            SpecialDoorFunctionGroupBox.Controls.Add(TimeRangeSelector);
            SpecialDoorFunctionGroupBox.Controls.Add(_IntervalTime);
            SpecialDoorFunctionGroupBox.Controls.Add(Label4);
            SpecialDoorFunctionGroupBox.Controls.Add(Label5);
            SpecialDoorFunctionGroupBox.Controls.Add(TanningBedFunction);
            SpecialDoorFunctionGroupBox.Location = new Point(12, 203);
            SpecialDoorFunctionGroupBox.Name = "SpecialDoorFunctionGroupBox";
            SpecialDoorFunctionGroupBox.Size = new Size(444, 145);
            SpecialDoorFunctionGroupBox.TabIndex = 250;
            SpecialDoorFunctionGroupBox.TabStop = false;
            SpecialDoorFunctionGroupBox.Text = "Special Door Functions" ;
            // 
            // DoorProperties
            // 
            AcceptButton = _OKButton;
            AutoScaleBaseSize = new Size(5, 13);
            ClientSize = new Size(468, 398);
            ControlBox = false;
            Controls.Add(SpecialDoorFunctionGroupBox);
            Controls.Add(GroupBox1);
            Controls.Add(_Cancel);
            Controls.Add(_OKButton);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            Icon = (Icon)resources.GetObject("$this.Icon");
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "DoorProperties";
            SizeGripStyle = SizeGripStyle.Hide;
            StartPosition = FormStartPosition.CenterScreen;
            Text = "Door Properties" ;
            GroupBox1.ResumeLayout(false);
            GroupBox1.PerformLayout();
            SpecialDoorFunctionGroupBox.ResumeLayout(false);
            SpecialDoorFunctionGroupBox.PerformLayout();
            ResumeLayout(false);
        }

        /// <summary>
        /// Load calls TrimEnd on this value, so it must be non-null before the form is shown.
        /// </summary>
        public void SetDoorName(string NameOfDoor)
        {
            DoorName = NameOfDoor;
        }

        public void SetdoorID(string IDofDoor)
        {
            DoorID = IDofDoor;
        }

        private void DoorProperties_Load(object sender, EventArgs e)
        {
            var serverData = new ServerDataAccess();
            DoorNametxt.Text = DoorName.TrimEnd();
            // Opening the dialog counts as user activity; MouseMove resets the same shared
            // counter.
            Global.InactivityTimer = 0;
            // The list is filled before the current schedule is shown, so the "Never" fallback in
            // PopulateUnlockSchedules cannot overwrite the door's real schedule text.
            PopulateUnlockSchedules();
            // Replaces the designer default of "5" with the stored delay.
            DelayTime.Text = serverData.LookupUnlockDelayForDoor(DoorID);
            ShowCurrentUnlockSchedule(DoorID);

            string DeviceID = serverData.LookupDeviceIDByDoorID(DoorID);
            string DeviceType = serverData.LookupDeviceTypeByDeviceID(DeviceID);
            AsynchronousDevice = false;

            // Defaults apply before the device check: Hour(s) selected and the special group
            // hidden. Device types other than "100" and "110" keep them.
            TimeRangeSelector.SelectedIndex = 2;
            SpecialDoorFunctionGroupBox.Visible = false;
            if (DeviceType == null)
                DeviceType = "";

            switch (DeviceType ?? "")
            {
                case "100":
                {
                    AsynchronousDevice = true;
                    SpecialDoorFunctionGroupBox.Visible = true;
                    // Any exception is swallowed, leaving whatever the controls already hold. This
                    // covers a null return from GetDoorReswipeInterval, where Trim throws, and a
                    // stored value with no space, where Substring(0, -1) throws.
                    try
                    {
                        string IntervalTimeValue = serverData.GetDoorReswipeInterval(DoorID).Trim();
                        if (string.IsNullOrEmpty(IntervalTimeValue))
                        {
                            IntervalTime.Text = "24";
                            TimeRangeSelector.SelectedIndex = 2;
                            TanningBedFunction.Checked = false;
                        }
                        else
                        {
                            // The stored value is "<count> <unit>". For "24 Hour(s)" the space is
                            // at index 2, so the count is "24" and the unit "Hour(s)" maps to
                            // index 2.
                            int SeparatorLocation = IntervalTimeValue.IndexOf(" ");
                            IntervalTime.Text = IntervalTimeValue.Substring(0, SeparatorLocation).Trim();
                            string TimeRangeValue = IntervalTimeValue.Substring(SeparatorLocation).Trim();
                            // The case labels match the TimeRangeSelector items in order, so the
                            // unit text OK saves selects the same index here. An unrecognised unit
                            // leaves index 2 selected.
                            switch (TimeRangeValue ?? "")
                            {
                                case "Second(s)":
                                {
                                    TimeRangeSelector.SelectedIndex = 0;
                                    break;
                                }
                                case "Minute(s)":
                                {
                                    TimeRangeSelector.SelectedIndex = 1;
                                    break;
                                }
                                case "Hour(s)":
                                {
                                    TimeRangeSelector.SelectedIndex = 2;
                                    break;
                                }
                                case "Day(s)":
                                {
                                    TimeRangeSelector.SelectedIndex = 3;
                                    break;
                                }
                                case "Month(s)":
                                {
                                    TimeRangeSelector.SelectedIndex = 4;
                                    break;
                                }

                                case "Year(s)":
                                {
                                    TimeRangeSelector.SelectedIndex = 5;
                                    break;
                                }
                            }

                            // Any non-empty stored interval means the function is enabled, even if
                            // its unit was not recognised above.
                            TanningBedFunction.Checked = true;
                        }
                    }
                    catch (Exception)
                    {
                    }

                    break;
                }
                // Identical handling to "100": the group is shown and the stored interval is
                // parsed the same way.
                case "110":
                {
                    AsynchronousDevice = true;
                    SpecialDoorFunctionGroupBox.Visible = true;
                    try
                    {
                        string IntervalTimeValue = serverData.GetDoorReswipeInterval(DoorID).Trim();
                        if (string.IsNullOrEmpty(IntervalTimeValue))
                        {
                            IntervalTime.Text = "24";
                            TimeRangeSelector.SelectedIndex = 2;
                            TanningBedFunction.Checked = false;
                        }
                        else
                        {
                            int SeparatorLocation = IntervalTimeValue.IndexOf(" ");
                            IntervalTime.Text = IntervalTimeValue.Substring(0, SeparatorLocation).Trim();
                            string TimeRangeValue = IntervalTimeValue.Substring(SeparatorLocation).Trim();
                            switch (TimeRangeValue ?? "")
                            {
                                case "Second(s)":
                                {
                                    TimeRangeSelector.SelectedIndex = 0;
                                    break;
                                }
                                case "Minute(s)":
                                {
                                    TimeRangeSelector.SelectedIndex = 1;
                                    break;
                                }
                                case "Hour(s)":
                                {
                                    TimeRangeSelector.SelectedIndex = 2;
                                    break;
                                }
                                case "Day(s)":
                                {
                                    TimeRangeSelector.SelectedIndex = 3;
                                    break;
                                }
                                case "Month(s)":
                                {
                                    TimeRangeSelector.SelectedIndex = 4;
                                    break;
                                }

                                case "Year(s)":
                                {
                                    TimeRangeSelector.SelectedIndex = 5;
                                    break;
                                }
                            }

                            TanningBedFunction.Checked = true;
                        }
                    }
                    catch (Exception)
                    {
                    }

                    break;
                }
            }
        }

        private void OKButton_Click(object sender, EventArgs e)
        {
            var serverData = new ServerDataAccess();
            // The name is sent as typed, without trimming, unlike the delay below.
            serverData.RenameDoor(DoorNametxt.Text, DoorID);
            serverData.SetUnlockDelay(DoorID, DelayTime.Text.TrimEnd());
            string ID = "";
            // "Never" and "Always" are saved as literal IDs. Any other entry is cut at its first
            // space, so "7 - Weekdays" saves "7", and text with no space is saved whole.
            if (UnlockSchedule.Text.TrimEnd() == "Never")
                ID = "Never";
            if (UnlockSchedule.Text.TrimEnd() == "Always")
                ID = "Always";
            if (UnlockSchedule.Text.TrimEnd() != "Never" & UnlockSchedule.Text.TrimEnd() != "Always")
            {
                int indexOfSpace = UnlockSchedule.Text.IndexOf(" ", StringComparison.Ordinal);
                ID = indexOfSpace < 0 ? UnlockSchedule.Text.TrimEnd() : UnlockSchedule.Text.Substring(0, indexOfSpace).TrimEnd();
            }

            serverData.ChangeUnlockSchedule(DoorID, ID);

            // Save special door function settings for asynchronous devices
            if (!string.IsNullOrEmpty(IntervalTime.Text.Trim()) && AsynchronousDevice)
            {
                if (TanningBedFunction.Checked)
                {
                    // Builds the same "<count> <unit>" form that Load parses, e.g. "24 Hour(s)".
                    string intervalValue = IntervalTime.Text.Trim() + " " + TimeRangeSelector.Text.Trim();
                    serverData.SetDoorReswipeInterval(DoorID, intervalValue);
                }
                else
                {
                    // An empty string is what Load treats as the function being disabled.
                    serverData.SetDoorReswipeInterval(DoorID, "");
                }
            }

            // The flag is set before Close so the caller can read it once the dialog returns.
            ButtonPressed = "OK";
            Close();
        }

        private void DoorProperties_MouseMove(object sender, MouseEventArgs e)
        {
            // Any mouse movement over the form resets the shared inactivity counter.
            Global.InactivityTimer = 0;
        }

        private void DoorNametxt_KeyPress(object sender, KeyPressEventArgs e)
        {
            if (Strings.AscW(e.KeyChar) == 91 | Strings.AscW(e.KeyChar) == 93)
                e.Handled = true;
            else
                e.Handled = false;
        }

        private void CancelButton_Click(object sender, EventArgs e)
        {
            ButtonPressed = "CANCEL";
            Close();
        }

        private void ClockTime_KeyPress(object sender, KeyPressEventArgs e)
        {
            // Rejects the square-bracket characters (codes 91 and 93) and lets every other key
            // through.
            if (Strings.AscW(e.KeyChar) == 91 | Strings.AscW(e.KeyChar) == 93)
                e.Handled = true;
            else
                e.Handled = false;
        }

        public void PopulateUnlockSchedules()
        {
            var serverData = new ServerDataAccess();
            // Clearing first keeps repeated calls from duplicating entries.
            UnlockSchedule.Items.Clear();
            // "Never" is always the first choice; "Always" is not added here but can still appear
            // as text through ShowCurrentUnlockSchedule.
            UnlockSchedule.Items.Add("Never");

            var result = serverData.RetrieveCustomDataset("SELECT * FROM Schedules;", "Schedules");
            if (result.Tables["Schedules"].Rows.Count > 0)
            {
                // Iterate through the returned rows that contain the info.
                int number = result.Tables["Schedules"].Rows.Count - 1;
                for (int row = 0; row <= number; row++)
                {
                    string ID = Convert.ToString(result.Tables["Schedules"].Rows[row]["ScheduleID"])
                        .TrimEnd();
                    string UnlockScheduleName = Convert.ToString(result.Tables["Schedules"].Rows[row]["ScheduleName"])
                        .TrimEnd();
                    // Entries take the form "ID - Name", and OK later recovers the ID by cutting
                    // at the first space.
                    UnlockSchedule.Items.Add(ID + " - " + UnlockScheduleName);
                }
            }
            else
            {
                // With no schedules defined, the list holds only "Never", and that text is shown.
                UnlockSchedule.Text = "Never";
            }
        }

        public void ShowCurrentUnlockSchedule(string DoorID)
        {
            var serverData = new ServerDataAccess();
            // Single quotes are doubled so the ID stays inside the SQL string literal, and a null
            // ID becomes an empty match.
            string SharedQuery = "SELECT * FROM UnlockSchedules WHERE DoorID = '" + (DoorID ?? "").Replace("'", "''") + "'";

            var result = serverData.RetrieveCustomDataset(SharedQuery, "UnlockSchedules");
            if (result.Tables["UnlockSchedules"].Rows.Count > 0)
            {
                // Only the first matching row is used if several exist for the door.
                string ID = Convert.ToString(result.Tables["UnlockSchedules"].Rows[0]["ScheduleID"]).TrimEnd();
                if (ID == "Never" | ID == "Always")
                {
                    UnlockSchedule.Text = ID;
                }
                else
                {
                    // Rebuilds the same "ID - Name" text used for the list entries, so OK can
                    // parse the ID back out.
                    ID = ID + " - " + serverData.LookupScheduleName(ID);
                    UnlockSchedule.Text = ID;
                }
            }
            else
            {
                // A door with no schedule row shows as "Never".
                UnlockSchedule.Text = "Never";
            }
        }

        private void IntervalTime_KeyPress(object sender, KeyPressEventArgs e)
        {
            // Only the digits 0 to 9 (codes 48 to 57) and backspace (code 8) are accepted; every
            // other key is discarded.
            if (Strings.AscW(e.KeyChar) > 47 & Strings.AscW(e.KeyChar) < 58 | Strings.AscW(e.KeyChar) == 8)
                e.Handled = false;
            else
                e.Handled = true;
        }
    }
}
