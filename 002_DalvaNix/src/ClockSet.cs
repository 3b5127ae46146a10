/*
 * Lets an operator pick a date and a time and write them to one device's clock. Load and mouse
 * movement reset Global.InactivityTimer. Set Clock opens a ServerCommunications, sends the connect
 * command for the device here and then calls the virtual SendClock, so a subclass such as
 * ClockSetHighpowerOne changes only the clock command. The dialog closes after the sends return,
 * without checking what they returned.
 */
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace DalvaNix
{
	/// <summary>
	/// Dialog that sets the clock of a synchronous device. DeviceIDExternal names the device and must be set
	/// before the dialog is shown; the date and time start at the PC's.
	/// </summary>
	public class ClockSet : Form
	{
		private IContainer components;

		/// <summary>
		/// Passed as is to every command; if it is never set, the commands go out with an empty
		/// device ID.
		/// </summary>
		public string DeviceIDExternal = "";

		private Label Label1;

		private DateTimePicker DatePicker;

		private Label Label2;

		private DateTimePicker TimePicker;

		[AccessedThroughProperty("_OKButton")]
		private Button _OKButton;

		[AccessedThroughProperty("_Cancel")]
		private Button _Cancel;

		[method: DebuggerNonUserCode]
		protected override void Dispose(bool disposing)
		{
			// The finally block makes base.Dispose run even if disposing the components throws.
			try
			{
				if (disposing && this.components != null)
				{
					this.components.Dispose();
				}
			}
			finally
			{
				base.Dispose(disposing);
			}
		}

		[method: DebuggerStepThrough]
		private void InitializeComponent()
		{
			ComponentResourceManager componentResourceManager = new ComponentResourceManager(typeof(ClockSet));
			this.Label1 = new Label();
			this.DatePicker = new DateTimePicker();
			this.Label2 = new Label();
			this.TimePicker = new DateTimePicker();
			this._OKButton = new Button();
			this._Cancel = new Button();
			base.SuspendLayout();
			this.Label1.Location = new Point(8, 8);
			this.Label1.Name = "Label1";
			this.Label1.Size = new Size(176, 16);
			this.Label1.TabIndex = 0;
			this.Label1.Text = "Date:";
			this.DatePicker.Format = DateTimePickerFormat.Short;
			this.DatePicker.Location = new Point(8, 24);
			this.DatePicker.Name = "DatePicker";
			this.DatePicker.Size = new Size(176, 20);
			this.DatePicker.TabIndex = 1;
			this.Label2.Location = new Point(8, 52);
			this.Label2.Name = "Label2";
			this.Label2.Size = new Size(176, 16);
			this.Label2.TabIndex = 2;
			this.Label2.Text = "Time:";
			this.TimePicker.Format = DateTimePickerFormat.Time;
			this.TimePicker.Location = new Point(8, 68);
			this.TimePicker.Name = "TimePicker";
			this.TimePicker.ShowUpDown = true;
			this.TimePicker.Size = new Size(176, 20);
			this.TimePicker.TabIndex = 3;
			this._OKButton.Location = new Point(104, 100);
			this._OKButton.Name = "_OKButton";
			this._OKButton.Size = new Size(80, 24);
			this._OKButton.TabIndex = 4;
			this._OKButton.Text = "Set Clock";
			this._OKButton.Click += new EventHandler(this.OKButton_Click);
			this._Cancel.Location = new Point(8, 100);
			this._Cancel.Name = "_Cancel";
			this._Cancel.Size = new Size(80, 24);
			this._Cancel.TabIndex = 5;
			this._Cancel.Text = "Cancel";
			this._Cancel.Click += new EventHandler(this.CancelButton_Click);
			base.AcceptButton = this._OKButton;
			base.AutoScaleBaseSize = new Size(5, 13);
			base.ClientSize = new Size(194, 132);
			base.ControlBox = false;
			base.Controls.Add(this._Cancel);
			base.Controls.Add(this._OKButton);
			base.Controls.Add(this.TimePicker);
			base.Controls.Add(this.Label2);
			base.Controls.Add(this.DatePicker);
			base.Controls.Add(this.Label1);
			base.FormBorderStyle = FormBorderStyle.FixedToolWindow;
			base.Icon = (Icon)componentResourceManager.GetObject("$this.Icon");
			base.Name = "ClockSet";
			base.StartPosition = FormStartPosition.CenterScreen;
			this.Text = "Set Clock";
			base.ResumeLayout(false);
		}

		public ClockSet()
		{
			base.Load += new EventHandler(this.ClockSet_Load);
			base.MouseMove += new MouseEventHandler(this.ClockSet_MouseMove);
			this.InitializeComponent();
		}

		/// <summary>
		/// The setter moves the Click handler from the old button to the new one, so only the
		/// current button is wired. InitializeComponent assigns the field directly and wires Click
		/// itself.
		/// </summary>
		internal virtual Button OKButton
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
					this._OKButton.Click -= new EventHandler(this.OKButton_Click);
				}
				this._OKButton = value;
				if (this._OKButton != null)
				{
					this._OKButton.Click += new EventHandler(this.OKButton_Click);
				}
			}
		}

		internal virtual Button Cancel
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
					this._Cancel.Click -= new EventHandler(this.CancelButton_Click);
				}
				this._Cancel = value;
				if (this._Cancel != null)
				{
					this._Cancel.Click += new EventHandler(this.CancelButton_Click);
				}
			}
		}

		private void ClockSet_Load(object sender, EventArgs e)
		{
			Global.InactivityTimer = 0;
			this.DatePicker.Value = DateTime.Now;
			// Both pickers receive the full DateTime. Their formats hide the time in one and the
			// date in the other, and SendClock is handed both full values.
			this.TimePicker.Value = DateTime.Now;
		}

		protected void OKButton_Click(object sender, EventArgs e)
		{
			ServerCommunications serverCommunications = new ServerCommunications();
			// As for the other commands to one device: 102 connects it, then 104 writes the clock.
			serverCommunications.SendCommandToServer("102", this.DeviceIDExternal, "", "", "HIGH");
			// The connect command above is shared by both dialogs; only this call differs in the
			// override.
			this.SendClock(serverCommunications, this.DatePicker.Value, this.TimePicker.Value);
			// Closing does not wait on or inspect any reply, so a failed write still closes the
			// dialog.
			this.Close();
		}

		/// <summary>
		/// Writes the "+yyMMddHHmmssD" clock string and logs the device's reply.
		/// </summary>
		internal virtual void SendClock(ServerCommunications serverCommunications, DateTime date, DateTime time)
		{
			// The trailing arguments differ from those in the HighpowerOne override, which logs a
			// message only when the reply holds "OK".
			serverCommunications.SendCommandToServer("104", this.DeviceIDExternal, TimeRoutines.STATime(date, time), "POST", "HIGH", "201");
		}

		private void ClockSet_MouseMove(object sender, MouseEventArgs e)
		{
			Global.InactivityTimer = 0;
		}

		private void CancelButton_Click(object sender, EventArgs e)
		{
			this.Close();
		}
	}
}
