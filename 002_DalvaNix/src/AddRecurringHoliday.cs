/*
 * Collects a recurring holiday's name and a start and end month, day and four-digit HHMM time in a
 * fixed dialog, then saves it through ServerDataAccess. Choosing a month refills the matching day
 * list with 31, 30 or 28 entries. Time boxes accept only digits and backspace and are zero-padded
 * to four characters when they lose focus. The Add handler rejects out-of-order input, then stores
 * the row, writes a log entry, stamps the change and closes. ButtonPressed records which button
 * closed the dialog.
 */
namespace DalvaNix;

using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

public class AddRecurringHoliday : Form
{
    private IContainer components;

    private Button _OKButton;

    private Label Label1;

    private Label Label2;

    private Label Label3;

    private ComboBox DateCombo;

    private ComboBox _MonthCombo;

    private Label Label5;

    private Label Label4;

    private Label Label6;

    private Label Label7;

    private TextBox _EndTime;

    private TextBox _StartTime;

    private ComboBox EndDateCombo;

    private ComboBox _EndMonthCombo;

    private TextBox HolidayName;

    private Button _Cancel;

    /// <summary>
    /// Starts empty. It becomes "OK" only after a successful save and "CANCEL" from the Cancel
    /// button, so the form's owner can tell the two apart once it closes.
    /// </summary>
    public string ButtonPressed = "";

    public AddRecurringHoliday()
    {
        // Both handlers reset the shared Global.InactivityTimer to zero, so opening the dialog or
        // moving the mouse over it counts as activity.
        base.Load += AddRecurringHoliday_Load;
        base.MouseMove += AddRecurringHoliday_MouseMove;
        InitializeComponent();
    }

    protected override void Dispose(bool disposing)
    {
        if (disposing && components != null)
        {
            components.Dispose();
        }
        base.Dispose(disposing);
    }

    /// <summary>
    /// Each wrapper property unhooks its handler from the control it held before storing the new
    /// one, then hooks the handler to the new control, so swapping a control never leaves a handler
    /// attached twice or on a stale control.
    /// </summary>
    internal Button OKButton
    {
        // Synchronized locks the form instance for the duration of each accessor.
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
                _OKButton.Click -= OKButton_Click;
            }
            _OKButton = value;
            if (_OKButton != null)
            {
                _OKButton.Click += OKButton_Click;
            }
        }
    }

    internal ComboBox MonthCombo
    {
        [MethodImpl(MethodImplOptions.Synchronized)]
        get
        {
            return _MonthCombo;
        }
        [MethodImpl(MethodImplOptions.Synchronized)]
        set
        {
            if (_MonthCombo != null)
            {
                _MonthCombo.SelectedIndexChanged -= MonthCombo_SelectedIndexChanged;
            }
            _MonthCombo = value;
            if (_MonthCombo != null)
            {
                _MonthCombo.SelectedIndexChanged += MonthCombo_SelectedIndexChanged;
            }
        }
    }

    internal TextBox EndTime
    {
        [MethodImpl(MethodImplOptions.Synchronized)]
        get
        {
            return _EndTime;
        }
        [MethodImpl(MethodImplOptions.Synchronized)]
        set
        {
            if (_EndTime != null)
            {
                _EndTime.LostFocus -= EndTime_LostFocus;
                _EndTime.KeyPress -= EndTime_KeyPress;
            }
            _EndTime = value;
            if (_EndTime != null)
            {
                _EndTime.LostFocus += EndTime_LostFocus;
                _EndTime.KeyPress += EndTime_KeyPress;
            }
        }
    }

    internal TextBox StartTime
    {
        [MethodImpl(MethodImplOptions.Synchronized)]
        get
        {
            return _StartTime;
        }
        [MethodImpl(MethodImplOptions.Synchronized)]
        set
        {
            if (_StartTime != null)
            {
                _StartTime.LostFocus -= StartTime_LostFocus;
                _StartTime.KeyPress -= StartTime_KeyPress;
            }
            _StartTime = value;
            if (_StartTime != null)
            {
                _StartTime.LostFocus += StartTime_LostFocus;
                _StartTime.KeyPress += StartTime_KeyPress;
            }
        }
    }

    internal ComboBox EndMonthCombo
    {
        [MethodImpl(MethodImplOptions.Synchronized)]
        get
        {
            return _EndMonthCombo;
        }
        [MethodImpl(MethodImplOptions.Synchronized)]
        set
        {
            if (_EndMonthCombo != null)
            {
                _EndMonthCombo.SelectedIndexChanged -= EndMonthCombo_SelectedIndexChanged;
            }
            _EndMonthCombo = value;
            if (_EndMonthCombo != null)
            {
                _EndMonthCombo.SelectedIndexChanged += EndMonthCombo_SelectedIndexChanged;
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
                _Cancel.Click -= CancelButton_Click;
            }
            _Cancel = value;
            if (_Cancel != null)
            {
                _Cancel.Click += CancelButton_Click;
            }
        }
    }

    /// <summary>
    /// Creates every control, assigns the backing fields directly and hooks their handlers, then
    /// sets layout. Both time boxes start as "0000" with MaxLength 4, and both month lists start as
    /// "January". The day lists get no items here; they are filled only by the month handlers.
    /// ControlBox is false, so the dialog closes only through Add (also the Enter key via
    /// AcceptButton) or Cancel.
    /// </summary>
    [DebuggerStepThrough]
    private void InitializeComponent()
    {
        System.ComponentModel.ComponentResourceManager componentResourceManager = new System.ComponentModel.ComponentResourceManager(typeof(AddRecurringHoliday));
        this._OKButton = new System.Windows.Forms.Button();
        this._OKButton.Click += new System.EventHandler(OKButton_Click);
        this.Label1 = new System.Windows.Forms.Label();
        this.HolidayName = new System.Windows.Forms.TextBox();
        this._MonthCombo = new System.Windows.Forms.ComboBox();
        this._MonthCombo.SelectedIndexChanged += new System.EventHandler(MonthCombo_SelectedIndexChanged);
        this.DateCombo = new System.Windows.Forms.ComboBox();
        this.Label2 = new System.Windows.Forms.Label();
        this.Label3 = new System.Windows.Forms.Label();
        this.Label5 = new System.Windows.Forms.Label();
        this.Label4 = new System.Windows.Forms.Label();
        this._EndTime = new System.Windows.Forms.TextBox();
        this._EndTime.LostFocus += new System.EventHandler(EndTime_LostFocus);
        this._EndTime.KeyPress += new System.Windows.Forms.KeyPressEventHandler(EndTime_KeyPress);
        this._StartTime = new System.Windows.Forms.TextBox();
        this._StartTime.LostFocus += new System.EventHandler(StartTime_LostFocus);
        this._StartTime.KeyPress += new System.Windows.Forms.KeyPressEventHandler(StartTime_KeyPress);
        this.Label6 = new System.Windows.Forms.Label();
        this.Label7 = new System.Windows.Forms.Label();
        this.EndDateCombo = new System.Windows.Forms.ComboBox();
        this._EndMonthCombo = new System.Windows.Forms.ComboBox();
        this._EndMonthCombo.SelectedIndexChanged += new System.EventHandler(EndMonthCombo_SelectedIndexChanged);
        this._Cancel = new System.Windows.Forms.Button();
        this._Cancel.Click += new System.EventHandler(CancelButton_Click);
        this.SuspendLayout();
        this._OKButton.Location = new System.Drawing.Point(352, 240);
        this._OKButton.Name = "_OKButton";
        this._OKButton.Size = new System.Drawing.Size(80, 24);
        this._OKButton.TabIndex = 9;
        this._OKButton.Text = "Add";
        this.Label1.Location = new System.Drawing.Point(15, 16);
        this.Label1.Name = "Label1";
        this.Label1.Size = new System.Drawing.Size(192, 16);
        this.Label1.TabIndex = 17;
        this.Label1.Text = "Recurring Holiday Name:";
        this.HolidayName.Location = new System.Drawing.Point(15, 32);
        this.HolidayName.Name = "HolidayName";
        this.HolidayName.Size = new System.Drawing.Size(408, 20);
        this.HolidayName.TabIndex = 15;
        this.HolidayName.Text = "New Holiday";
        this._MonthCombo.Items.AddRange(new object[12] { "January", "February", "March", "April", "May", "June", "July", "August", "September", "October", "November", "December" });
        this._MonthCombo.Location = new System.Drawing.Point(16, 80);
        this._MonthCombo.Name = "_MonthCombo";
        this._MonthCombo.Size = new System.Drawing.Size(112, 21);
        this._MonthCombo.TabIndex = 18;
        this._MonthCombo.Text = "January";
        this.DateCombo.Location = new System.Drawing.Point(136, 80);
        this.DateCombo.Name = "DateCombo";
        this.DateCombo.Size = new System.Drawing.Size(72, 21);
        this.DateCombo.TabIndex = 19;
        this.Label2.Location = new System.Drawing.Point(16, 64);
        this.Label2.Name = "Label2";
        this.Label2.Size = new System.Drawing.Size(144, 16);
        this.Label2.TabIndex = 20;
        this.Label2.Text = "Month:";
        this.Label3.Location = new System.Drawing.Point(136, 64);
        this.Label3.Name = "Label3";
        this.Label3.Size = new System.Drawing.Size(56, 16);
        this.Label3.TabIndex = 21;
        this.Label3.Text = "Date:";
        this.Label5.Location = new System.Drawing.Point(216, 120);
        this.Label5.Name = "Label5";
        this.Label5.Size = new System.Drawing.Size(64, 16);
        this.Label5.TabIndex = 25;
        this.Label5.Text = "End Time:";
        this.Label4.Location = new System.Drawing.Point(216, 64);
        this.Label4.Name = "Label4";
        this.Label4.Size = new System.Drawing.Size(64, 16);
        this.Label4.TabIndex = 24;
        this.Label4.Text = "Start Time:";
        this._EndTime.Location = new System.Drawing.Point(216, 136);
        this._EndTime.MaxLength = 4;
        this._EndTime.Name = "_EndTime";
        this._EndTime.Size = new System.Drawing.Size(48, 20);
        this._EndTime.TabIndex = 23;
        this._EndTime.Text = "0000";
        this._EndTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
        this._StartTime.Location = new System.Drawing.Point(216, 80);
        this._StartTime.MaxLength = 4;
        this._StartTime.Name = "_StartTime";
        this._StartTime.Size = new System.Drawing.Size(48, 20);
        this._StartTime.TabIndex = 22;
        this._StartTime.Text = "0000";
        this._StartTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
        this.Label6.Location = new System.Drawing.Point(136, 120);
        this.Label6.Name = "Label6";
        this.Label6.Size = new System.Drawing.Size(56, 16);
        this.Label6.TabIndex = 29;
        this.Label6.Text = "Date:";
        this.Label7.Location = new System.Drawing.Point(16, 120);
        this.Label7.Name = "Label7";
        this.Label7.Size = new System.Drawing.Size(144, 16);
        this.Label7.TabIndex = 28;
        this.Label7.Text = "Month:";
        this.EndDateCombo.Location = new System.Drawing.Point(136, 136);
        this.EndDateCombo.Name = "EndDateCombo";
        this.EndDateCombo.Size = new System.Drawing.Size(72, 21);
        this.EndDateCombo.TabIndex = 27;
        this._EndMonthCombo.Items.AddRange(new object[12] { "January", "February", "March", "April", "May", "June", "July", "August", "September", "October", "November", "December" });
        this._EndMonthCombo.Location = new System.Drawing.Point(16, 136);
        this._EndMonthCombo.Name = "_EndMonthCombo";
        this._EndMonthCombo.Size = new System.Drawing.Size(112, 21);
        this._EndMonthCombo.TabIndex = 26;
        this._EndMonthCombo.Text = "January";
        this._Cancel.Location = new System.Drawing.Point(264, 240);
        this._Cancel.Name = "_Cancel";
        this._Cancel.Size = new System.Drawing.Size(80, 24);
        this._Cancel.TabIndex = 232;
        this._Cancel.Text = "Cancel";
        base.AcceptButton = this._OKButton;
        base.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
        base.ClientSize = new System.Drawing.Size(438, 273);
        base.ControlBox = false;
        base.Controls.Add(this._Cancel);
        base.Controls.Add(this.Label6);
        base.Controls.Add(this.Label7);
        base.Controls.Add(this.EndDateCombo);
        base.Controls.Add(this._EndMonthCombo);
        base.Controls.Add(this.Label5);
        base.Controls.Add(this.Label4);
        base.Controls.Add(this._EndTime);
        base.Controls.Add(this._StartTime);
        base.Controls.Add(this.HolidayName);
        base.Controls.Add(this.Label3);
        base.Controls.Add(this.Label2);
        base.Controls.Add(this.DateCombo);
        base.Controls.Add(this._MonthCombo);
        base.Controls.Add(this.Label1);
        base.Controls.Add(this._OKButton);
        base.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
        base.Icon = (System.Drawing.Icon)componentResourceManager.GetObject("$this.Icon");
        base.Name = "AddRecurringHoliday";
        base.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
        this.Text = "Add Recurring Holiday";
        this.ResumeLayout(false);
        this.PerformLayout();
    }

    private void AddRecurringHoliday_Load(object sender, EventArgs e)
    {
        Global.InactivityTimer = 0;
    }

    /// <summary>
    /// Each check below returns early after a message box and leaves the dialog open, so nothing
    /// reaches the database until all checks pass.
    /// </summary>
    private void OKButton_Click(object sender, EventArgs e)
    {
        ServerDataAccess serverDataAccess = new ServerDataAccess();
        // TimeRoutines decides validity. Later steps take Substring(0, 2) and Substring(2, 2), so
        // they rely on four-character text.
        if (!TimeRoutines.CheckTimeValidity(StartTime.Text))
        {
            Interaction.MsgBox("The start time is invalid.  Check the minutes and note that the largest start time is the last minute of the day, 23:49");
            return;
        }

        if (!TimeRoutines.CheckTimeValidity(EndTime.Text))
        {
            Interaction.MsgBox("The end time is invalid.  Check the minutes and note that the largest start time is the last minute of the day, 23:49");
            return;
        }

        string startMonth = "";
        // The month name becomes "1".."12" for storage. If the text matches no name, startMonth stays
        // empty.
        switch ((MonthCombo.Text ?? "").Trim())
        {
            case "January":
                startMonth = "1";
                break;
            case "February":
                startMonth = "2";
                break;
            case "March":
                startMonth = "3";
                break;
            case "April":
                startMonth = "4";
                break;
            case "May":
                startMonth = "5";
                break;
            case "June":
                startMonth = "6";
                break;
            case "July":
                startMonth = "7";
                break;
            case "August":
                startMonth = "8";
                break;
            case "September":
                startMonth = "9";
                break;
            case "October":
                startMonth = "10";
                break;
            case "November":
                startMonth = "11";
                break;
            case "December":
                startMonth = "12";
                break;
        }

        // Uses the same name-to-number mapping as startMonth, applied to the end month.
        string endMonth = "";
        switch ((EndMonthCombo.Text ?? "").Trim())
        {
            case "January":
                endMonth = "1";
                break;
            case "February":
                endMonth = "2";
                break;
            case "March":
                endMonth = "3";
                break;
            case "April":
                endMonth = "4";
                break;
            case "May":
                endMonth = "5";
                break;
            case "June":
                endMonth = "6";
                break;
            case "July":
                endMonth = "7";
                break;
            case "August":
                endMonth = "8";
                break;
            case "September":
                endMonth = "9";
                break;
            case "October":
                endMonth = "10";
                break;
            case "November":
                endMonth = "11";
                break;
            case "December":
                endMonth = "12";
                break;
        }

        // Months are compared as integers, so a range that runs past year end is rejected. For
        // example, November (11) to February (2) fails because 11 > 2.
        if (Conversions.ToInteger(startMonth) > Conversions.ToInteger(endMonth))
        {
            Interaction.MsgBox("The End date must be later than the Start date.  Please correct your input and try again.", MsgBoxStyle.Critical);
            return;
        }

        // The non-short-circuit & evaluates every operand, so both day texts are converted even
        // when the months differ. Example: March 15 to March 10 is rejected.
        if (Conversions.ToInteger(startMonth) == Conversions.ToInteger(endMonth) & Conversions.ToInteger(DateCombo.Text) > Conversions.ToInteger(EndDateCombo.Text))
        {
            Interaction.MsgBox("The End date must be later than the Start date.  Please correct your input and try again.", MsgBoxStyle.Critical);
            return;
        }

        // Times compare as plain integers of HHMM, so "0930" gives 930 and "1700" gives 1700. A
        // range on the same day from 1700 to 0930, or 1700 to 1700, is rejected.
        if (Conversions.ToInteger(startMonth) == Conversions.ToInteger(endMonth) & Conversions.ToInteger(DateCombo.Text) == Conversions.ToInteger(EndDateCombo.Text) & Conversions.ToInteger(StartTime.Text) >= Conversions.ToInteger(EndTime.Text))
        {
            Interaction.MsgBox("The End time must be later than the Start time.  Please correct your input and try again.", MsgBoxStyle.Critical);
            return;
        }

        // Months are stored as "1".."12" while days and times are stored exactly as typed.
        serverDataAccess.AddRecurringHolidayToDatabase(HolidayName.Text, startMonth, DateCombo.Text, StartTime.Text, endMonth, EndDateCombo.Text, EndTime.Text);
        // The DateTime sits on a fixed day only so ToShortTimeString can format the hour and
        // minute in the current culture. For example, "1730" gives hour 17, minute 30, which may
        // print as 5:30 PM.
        DateTime startTimeOfDay = new DateTime(2005, 1, 1, Conversions.ToInteger(StartTime.Text.Substring(0, 2)), Conversions.ToInteger(StartTime.Text.Substring(2, 2)), 0);
        string startTimeText = startTimeOfDay.ToShortTimeString();
        DateTime endTimeOfDay = new DateTime(2005, 1, 1, Conversions.ToInteger(EndTime.Text.Substring(0, 2)), Conversions.ToInteger(EndTime.Text.Substring(2, 2)), 0);
        string endTimeText = endTimeOfDay.ToShortTimeString();
        // The log text uses the readable month names from the combos rather than the stored
        // numbers, plus the formatted times, and is tagged with Global.AdminID.
        serverDataAccess.Log("Recurring Holiday Added: " + HolidayName.Text.TrimEnd() + ", " + MonthCombo.Text.TrimEnd() + " " + DateCombo.Text.TrimEnd() + ", " + startTimeText.TrimEnd() + " - " + EndMonthCombo.Text.TrimEnd() + " " + EndDateCombo.Text.TrimEnd() + ", " + endTimeText.TrimEnd(), "MESSAGE", 9, "", "", "", "", "", "", "", "", "", "", "", "", Global.AdminID);
        // Set before Close so the value is already in place when the caller regains control.
        ButtonPressed = "OK";
        serverDataAccess.DatabaseLastChangeStamp();
        Close();
    }

    private void Button1_Click(object sender, EventArgs e)
    {
        Close();
    }

    private void AddRecurringHoliday_MouseMove(object sender, MouseEventArgs e)
    {
        Global.InactivityTimer = 0;
    }

    /// <summary>
    /// Each month name is tested on its own with an exact, case-sensitive match. A name that
    /// matches none leaves DateCombo unchanged. February always gets 28 days here.
    /// </summary>
    private void MonthCombo_SelectedIndexChanged(object sender, EventArgs e)
    {
        if (MonthCombo.Text == "January")
        {
            Populate31Start();
        }

        if (MonthCombo.Text == "February")
        {
            Populate28Start();
        }

        if (MonthCombo.Text == "March")
        {
            Populate31Start();
        }

        if (MonthCombo.Text == "April")
        {
            Populate30Start();
        }

        if (MonthCombo.Text == "May")
        {
            Populate31Start();
        }

        if (MonthCombo.Text == "June")
        {
            Populate30Start();
        }

        if (MonthCombo.Text == "July")
        {
            Populate31Start();
        }

        if (MonthCombo.Text == "August")
        {
            Populate31Start();
        }

        if (MonthCombo.Text == "September")
        {
            Populate30Start();
        }

        if (MonthCombo.Text == "October")
        {
            Populate31Start();
        }

        if (MonthCombo.Text == "November")
        {
            Populate30Start();
        }

        if (MonthCombo.Text == "December")
        {
            Populate31Start();
        }
    }

    /// <summary>
    /// Resets the shown day to "1" and then rebuilds the list with the integers 1 to 28, so a day
    /// chosen for a longer month never remains on screen.
    /// </summary>
    public void Populate28Start()
    {
        DateCombo.Text = "1";
        DateCombo.Items.Clear();
        for (int i = 1; i <= 28; i++)
        {
            DateCombo.Items.Add(i);
        }
    }

    public void Populate29Start()
    {
        DateCombo.Text = "1";
        DateCombo.Items.Clear();
        for (int i = 1; i <= 29; i++)
        {
            DateCombo.Items.Add(i);
        }
    }

    public void Populate30Start()
    {
        DateCombo.Text = "1";
        DateCombo.Items.Clear();
        for (int i = 1; i <= 30; i++)
        {
            DateCombo.Items.Add(i);
        }
    }

    public void Populate31Start()
    {
        DateCombo.Text = "1";
        DateCombo.Items.Clear();
        for (int i = 1; i <= 31; i++)
        {
            DateCombo.Items.Add(i);
        }
    }

    /// <summary>
    /// Mirrors MonthCombo_SelectedIndexChanged, but refills EndDateCombo through the *End populate
    /// methods.
    /// </summary>
    private void EndMonthCombo_SelectedIndexChanged(object sender, EventArgs e)
    {
        if (EndMonthCombo.Text == "January")
        {
            Populate31End();
        }

        if (EndMonthCombo.Text == "February")
        {
            Populate28End();
        }

        if (EndMonthCombo.Text == "March")
        {
            Populate31End();
        }

        if (EndMonthCombo.Text == "April")
        {
            Populate30End();
        }

        if (EndMonthCombo.Text == "May")
        {
            Populate31End();
        }

        if (EndMonthCombo.Text == "June")
        {
            Populate30End();
        }

        if (EndMonthCombo.Text == "July")
        {
            Populate31End();
        }

        if (EndMonthCombo.Text == "August")
        {
            Populate31End();
        }

        if (EndMonthCombo.Text == "September")
        {
            Populate30End();
        }

        if (EndMonthCombo.Text == "October")
        {
            Populate31End();
        }

        if (EndMonthCombo.Text == "November")
        {
            Populate30End();
        }

        if (EndMonthCombo.Text == "December")
        {
            Populate31End();
        }
    }

    /// <summary>
    /// Same rebuild as the Start variants, but it acts on EndDateCombo.
    /// </summary>
    public void Populate28End()
    {
        EndDateCombo.Text = "1";
        EndDateCombo.Items.Clear();
        for (int i = 1; i <= 28; i++)
        {
            EndDateCombo.Items.Add(i);
        }
    }

    public void Populate29End()
    {
        EndDateCombo.Text = "1";
        EndDateCombo.Items.Clear();
        for (int i = 1; i <= 29; i++)
        {
            EndDateCombo.Items.Add(i);
        }
    }

    public void Populate30End()
    {
        EndDateCombo.Text = "1";
        EndDateCombo.Items.Clear();
        for (int i = 1; i <= 30; i++)
        {
            EndDateCombo.Items.Add(i);
        }
    }

    public void Populate31End()
    {
        EndDateCombo.Text = "1";
        EndDateCombo.Items.Clear();
        for (int i = 1; i <= 31; i++)
        {
            EndDateCombo.Items.Add(i);
        }
    }

    /// <summary>
    /// Zero-pads shorter input so the HHMM substrings work later. For example, "930" becomes
    /// "0930", and empty text becomes "0000".
    /// </summary>
    private void StartTime_LostFocus(object sender, EventArgs e)
    {
        StartTime.Text = StartTime.Text.PadLeft(4, '0');
    }

    private void EndTime_LostFocus(object sender, EventArgs e)
    {
        EndTime.Text = EndTime.Text.PadLeft(4, '0');
    }

    /// <summary>
    /// Lets through codes 48 to 57 (the characters '0' to '9') and 8 (backspace). Setting Handled
    /// to true discards every other key, although pasted text still bypasses this filter.
    /// </summary>
    private void StartTime_KeyPress(object sender, KeyPressEventArgs e)
    {
        if (Strings.AscW(e.KeyChar) > 47 & Strings.AscW(e.KeyChar) < 58 | Strings.AscW(e.KeyChar) == 8)
        {
            e.Handled = false;
        }
        else
        {
            e.Handled = true;
        }
    }

    /// <summary>
    /// Applies the same digit-and-backspace filter as StartTime_KeyPress.
    /// </summary>
    private void EndTime_KeyPress(object sender, KeyPressEventArgs e)
    {
        if (Strings.AscW(e.KeyChar) > 47 & Strings.AscW(e.KeyChar) < 58 | Strings.AscW(e.KeyChar) == 8)
        {
            e.Handled = false;
        }
        else
        {
            e.Handled = true;
        }
    }

    /// <summary>
    /// Closes without saving or logging anything.
    /// </summary>
    private void CancelButton_Click(object sender, EventArgs e)
    {
        ButtonPressed = "CANCEL";
        Close();
    }
}
