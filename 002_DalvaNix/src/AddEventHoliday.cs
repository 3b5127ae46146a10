/*
 * A dialog that adds a named event holiday spanning a start date and time to an end date and time.
 * Times are typed as four digits, HHMM, and key filtering limits them to digits. OK validates both
 * times and the range, builds two DateTime values, stores them through
 * ServerDataAccess.AddEventHolidayToDatabase and writes a log entry under Global.AdminID.
 * ButtonPressed then tells the caller whether a holiday was added.
 */
#pragma warning disable IDE1006

using System;
using System.Runtime.CompilerServices;
using System.Security.Cryptography;
using Microsoft.VisualBasic;

namespace DalvaNix
{
    public class AddEventHoliday : System.Windows.Forms.Form
    {
        private System.ComponentModel.IContainer components = null;
        internal System.Windows.Forms.Button OKButton;
        private System.Windows.Forms.DateTimePicker DateTimePicker1;
        private System.Windows.Forms.Label Label1;
        private System.Windows.Forms.Label Label2;
        private System.Windows.Forms.Label Label3;
        private System.Windows.Forms.DateTimePicker DateTimePicker2;
        private System.Windows.Forms.Label Label4;
        private System.Windows.Forms.Label Label5;
        internal System.Windows.Forms.TextBox StartTime;
        internal System.Windows.Forms.TextBox EndTime;
        private System.Windows.Forms.TextBox HolidayName;
        internal System.Windows.Forms.Button Cancel;

        /// <summary>
        /// Starts as "", and becomes "OK" after a successful add or "CANCEL" when Cancel is
        /// pressed.
        /// </summary>
        public string ButtonPressed = "";
        public AddEventHoliday()
        {
            this.MouseMove += new System.Windows.Forms.MouseEventHandler(AddEventHoliday_MouseMove);
            Load += new System.EventHandler(AddEventHoliday_Load);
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

        [System.Diagnostics.DebuggerStepThrough]
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(AddEventHoliday));
            OKButton = new System.Windows.Forms.Button();
            HolidayName = new System.Windows.Forms.TextBox();
            DateTimePicker1 = new System.Windows.Forms.DateTimePicker();
            Label1 = new System.Windows.Forms.Label();
            Label2 = new System.Windows.Forms.Label();
            Label3 = new System.Windows.Forms.Label();
            DateTimePicker2 = new System.Windows.Forms.DateTimePicker();
            StartTime = new System.Windows.Forms.TextBox();
            EndTime = new System.Windows.Forms.TextBox();
            Label4 = new System.Windows.Forms.Label();
            Label5 = new System.Windows.Forms.Label();
            Cancel = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // OKButton
            // 
            OKButton.Location = new System.Drawing.Point(352, 240);
            OKButton.Name = "_OKButton";
            OKButton.Size = new System.Drawing.Size(80, 24);
            OKButton.TabIndex = 7;
            OKButton.Text = "Add";
            OKButton.Click += new System.EventHandler(OKButton_Click);
            // 
            // HolidayName
            // 
            HolidayName.Location = new System.Drawing.Point(16, 32);
            HolidayName.MaxLength = 35;
            HolidayName.Name = "HolidayName";
            HolidayName.Size = new System.Drawing.Size(408, 20);
            HolidayName.TabIndex = 9;
            HolidayName.Text = "New Holiday";
            // 
            // DateTimePicker1
            // 
            DateTimePicker1.Location = new System.Drawing.Point(16, 88);
            DateTimePicker1.MinDate = new System.DateTime(2005, 6, 15, 0, 0, 0, 0);
            DateTimePicker1.Name = "DateTimePicker1";
            DateTimePicker1.Size = new System.Drawing.Size(224, 20);
            DateTimePicker1.TabIndex = 12;
            // 
            // Label1
            // 
            Label1.Location = new System.Drawing.Point(16, 16);
            Label1.Name = "Label1";
            Label1.Size = new System.Drawing.Size(192, 16);
            Label1.TabIndex = 13;
            Label1.Text = "Event Holiday Name:";
            // 
            // Label2
            // 
            Label2.Location = new System.Drawing.Point(16, 72);
            Label2.Name = "Label2";
            Label2.Size = new System.Drawing.Size(232, 16);
            Label2.TabIndex = 14;
            Label2.Text = "Event Holiday Start Date:";
            // 
            // Label3
            // 
            Label3.Location = new System.Drawing.Point(16, 128);
            Label3.Name = "Label3";
            Label3.Size = new System.Drawing.Size(232, 16);
            Label3.TabIndex = 16;
            Label3.Text = "Event Holiday End Date:";
            // 
            // DateTimePicker2
            // 
            DateTimePicker2.Location = new System.Drawing.Point(16, 144);
            DateTimePicker2.Name = "DateTimePicker2";
            DateTimePicker2.Size = new System.Drawing.Size(224, 20);
            DateTimePicker2.TabIndex = 15;
            // 
            // StartTime
            // 
            StartTime.Location = new System.Drawing.Point(248, 88);
            StartTime.MaxLength = 4;
            StartTime.Name = "_StartTime";
            StartTime.Size = new System.Drawing.Size(48, 20);
            StartTime.TabIndex = 17;
            StartTime.Text = "0000";
            StartTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            StartTime.KeyPress += new System.Windows.Forms.KeyPressEventHandler(StartTime_KeyPress);
            StartTime.LostFocus += new System.EventHandler(StartTime_LostFocus);
            // 
            // EndTime
            // 
            EndTime.Location = new System.Drawing.Point(248, 144);
            EndTime.MaxLength = 4;
            EndTime.Name = "_EndTime";
            EndTime.Size = new System.Drawing.Size(48, 20);
            EndTime.TabIndex = 18;
            EndTime.Text = "0000";
            EndTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            EndTime.KeyPress += new System.Windows.Forms.KeyPressEventHandler(EndTime_KeyPress);
            EndTime.LostFocus += new System.EventHandler(EndTime_LostFocus);
            // 
            // Label4
            // 
            Label4.Location = new System.Drawing.Point(248, 72);
            Label4.Name = "Label4";
            Label4.Size = new System.Drawing.Size(64, 16);
            Label4.TabIndex = 19;
            Label4.Text = "Start Time:";
            // 
            // Label5
            // 
            Label5.Location = new System.Drawing.Point(248, 128);
            Label5.Name = "Label5";
            Label5.Size = new System.Drawing.Size(64, 16);
            Label5.TabIndex = 20;
            Label5.Text = "End Time:";
            // 
            // Cancel
            // 
            Cancel.Location = new System.Drawing.Point(264, 240);
            Cancel.Name = "_Cancel";
            Cancel.Size = new System.Drawing.Size(80, 24);
            Cancel.TabIndex = 231;
            Cancel.Text = "Cancel";
            Cancel.Click += new System.EventHandler(CancelButton_Click);
            // 
            // AddEventHoliday
            // 
            AcceptButton = OKButton;
            AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            ClientSize = new System.Drawing.Size(440, 269);
            ControlBox = false;
            this.Controls.Add(Cancel);
            this.Controls.Add(Label5);
            this.Controls.Add(Label4);
            this.Controls.Add(EndTime);
            this.Controls.Add(StartTime);
            this.Controls.Add(HolidayName);
            this.Controls.Add(Label3);
            this.Controls.Add(DateTimePicker2);
            this.Controls.Add(Label2);
            this.Controls.Add(Label1);
            this.Controls.Add(DateTimePicker1);
            this.Controls.Add(OKButton);
            FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            Icon = (System.Drawing.Icon)resources.GetObject("$this.Icon");
            this.Name = "AddEventHoliday";
            StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Add Event Holiday";
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        /// <summary>
        /// Replaces the designer's fixed minimum with the current moment, so neither picker offers
        /// a past date.
        /// </summary>
        private void AddEventHoliday_Load(object sender, EventArgs e)
        {
            Global.InactivityTimer = 0;
            DateTimePicker1.MinDate = System.DateTime.Now;
            DateTimePicker2.MinDate = System.DateTime.Now;
        }
        private void OKButton_Click(object sender, EventArgs e)
        {
            var ImportFunctions = new ServerDataAccess();

            if (!(TimeRoutines.CheckTimeValidity(StartTime.Text)))
            {
                Microsoft.VisualBasic.Interaction.MsgBox("The start time is invalid.  Check the minutes and note that the largest start time is the last minute of the day, 23:49", MsgBoxStyle.OkOnly);
                return;
            }
            if (!(TimeRoutines.CheckTimeValidity(EndTime.Text)))
            {
                Microsoft.VisualBasic.Interaction.MsgBox("The end time is invalid.  Check the minutes and note that the largest start time is the last minute of the day, 23:49", MsgBoxStyle.OkOnly);
                return;
            }
            // Only the date parts are compared here; time of day is checked below and only for a
            // single-day range.
            if (DateTimePicker1.Value.Date > DateTimePicker2.Value.Date )
            {
                Microsoft.VisualBasic.Interaction.MsgBox("Please check the date ranges.  Your starting date must be on or before your ending date.", Microsoft.VisualBasic.MsgBoxStyle.OkOnly);
                return;
            }
            // HHMM text compares as a number, so "0930" (930) against "1700" (1700) passes. Equal
            // times are rejected because the end must come after the start.
            if  (DateTimePicker1.Value.Date == DateTimePicker2.Value.Date & Microsoft.VisualBasic.CompilerServices.Conversions.ToInteger(StartTime.Text) >= Microsoft.VisualBasic.CompilerServices.Conversions.ToInteger(EndTime.Text))
            {
                Microsoft.VisualBasic.Interaction.MsgBox("Please correct an error in your time input.  Your end time must occur after your start time.", Microsoft.VisualBasic.MsgBoxStyle.OkOnly);
                return;
            }
            // Enter can fire the accept button while a time box still has focus, so its LostFocus
            // padding may not have run yet. Padding here makes "930" into "0930", so the Substring
            // calls take "09" as the hour and "30" as the minutes, not "93" and "0".
            StartTime.Text = StartTime.Text.PadLeft(4, '0');
            EndTime.Text = EndTime.Text.PadLeft(4, '0');
            DateTime StartDateTime = new DateTime(DateTimePicker1.Value.Year, DateTimePicker1.Value.Month, DateTimePicker1.Value.Day, Microsoft.VisualBasic.CompilerServices.Conversions.ToInteger(StartTime.Text.Substring(0,2)), Microsoft.VisualBasic.CompilerServices.Conversions.ToInteger(StartTime.Text.Substring(2,2)),0);
            DateTime EndDateTime = new DateTime(DateTimePicker2.Value.Year, DateTimePicker2.Value.Month, DateTimePicker2.Value.Day, Microsoft.VisualBasic.CompilerServices.Conversions.ToInteger(EndTime.Text.Substring(0, 2)), Microsoft.VisualBasic.CompilerServices.Conversions.ToInteger(EndTime.Text.Substring(2, 2)),0);
            // The name is stored as typed; only the log text trims its trailing spaces.
            ImportFunctions.AddEventHolidayToDatabase(HolidayName.Text, StartDateTime, EndDateTime);
            ImportFunctions.Log("Event holiday added: " + HolidayName.Text.TrimEnd() + ", " + StartDateTime.ToShortDateString() + " " + StartDateTime.ToShortTimeString() + " - " + EndDateTime.ToShortDateString() + " " + EndDateTime.ToShortTimeString(),"MESSAGE",9,"","","","","","","","","","","","", Global.AdminID);
            ButtonPressed = "OK";
            Close();
        }

        private void AddEventHoliday_MouseMove(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            Global.InactivityTimer = 0;
        }

        /// <summary>
        /// Same filter as EndTime_KeyPress: digits 0 to 9 and backspace pass, and every other key
        /// is suppressed.
        /// </summary>
        private void StartTime_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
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

        private void EndTime_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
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
        /// Restores four digits after the user leaves the box, so "5" shows as "0005".
        /// </summary>
        private void StartTime_LostFocus(object sender, EventArgs e)
        {
            StartTime.Text = StartTime.Text.PadLeft(4, '0');
        }
        private void EndTime_LostFocus(object sender, EventArgs e)
        {
            EndTime.Text = EndTime.Text.PadLeft(4, '0');
        }

        private void CancelButton_Click(object sender, EventArgs e)
        {
            ButtonPressed = "CANCEL";
            Close();
        }
    }
}
