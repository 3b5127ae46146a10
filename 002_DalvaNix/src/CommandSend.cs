/*
 * Sends free-form commands typed by the operator to one device. The caller sets the target with
 * SetDeviceID before showing the dialog. Send is enabled only while the trimmed text is non-empty.
 * Each send connects the device, writes the trimmed text and then clears the box, so several
 * commands can be sent in a row. Load and mouse movement reset Global.InactivityTimer.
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
	/// Dialog that sends a command typed by the operator to one device. SetDeviceID names the
	/// device; the device's reply is logged.
	/// </summary>
	public class CommandSend : Form
	{
		private IContainer components;

		/// <summary>
		/// Written only by SetDeviceID. If that is never called, it stays empty and the empty ID is
		/// sent as is.
		/// </summary>
		private string DeviceID = "";

		private Label Label1;

		[AccessedThroughProperty("_CommandText")]
		private TextBox _CommandText;

		[AccessedThroughProperty("_SendButton")]
		private Button _SendButton;

		[AccessedThroughProperty("_Cancel")]
		private Button _Cancel;

		[method: DebuggerNonUserCode]
		protected override void Dispose(bool disposing)
		{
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
			ComponentResourceManager componentResourceManager = new ComponentResourceManager(typeof(CommandSend));
			this.Label1 = new Label();
			this._CommandText = new TextBox();
			this._SendButton = new Button();
			this._Cancel = new Button();
			base.SuspendLayout();
			this.Label1.Location = new Point(8, 6);
			this.Label1.Name = "Label1";
			this.Label1.Size = new Size(272, 15);
			this.Label1.TabIndex = 1;
			this.Label1.Text = "Command:";
			this.Label1.TextAlign = ContentAlignment.MiddleLeft;
			this._CommandText.Location = new Point(8, 24);
			this._CommandText.Name = "_CommandText";
			this._CommandText.Size = new Size(272, 20);
			this._CommandText.TabIndex = 0;
			this._CommandText.TextChanged += new EventHandler(this.CommandText_TextChanged);
			this._SendButton.Location = new Point(200, 56);
			this._SendButton.Name = "_SendButton";
			this._SendButton.Size = new Size(80, 24);
			this._SendButton.TabIndex = 2;
			this._SendButton.Text = "Send";
			this._SendButton.Click += new EventHandler(this.SendButton_Click);
			this._Cancel.Location = new Point(8, 56);
			this._Cancel.Name = "_Cancel";
			this._Cancel.Size = new Size(80, 24);
			this._Cancel.TabIndex = 3;
			this._Cancel.Text = "Close";
			this._Cancel.Click += new EventHandler(this.CancelButton_Click);
			base.AcceptButton = this._SendButton;
			base.AutoScaleBaseSize = new Size(5, 13);
			base.ClientSize = new Size(290, 88);
			base.ControlBox = false;
			base.Controls.Add(this._Cancel);
			base.Controls.Add(this._SendButton);
			base.Controls.Add(this.Label1);
			base.Controls.Add(this._CommandText);
			base.FormBorderStyle = FormBorderStyle.FixedToolWindow;
			base.Icon = (Icon)componentResourceManager.GetObject("$this.Icon");
			base.Name = "CommandSend";
			base.StartPosition = FormStartPosition.CenterScreen;
			this.Text = "Send Command";
			base.ResumeLayout(false);
			base.PerformLayout();
		}

		public CommandSend()
		{
			base.Load += new EventHandler(this.CommandSend_Load);
			base.MouseMove += new MouseEventHandler(this.CommandSend_MouseMove);
			this.InitializeComponent();
		}

		/// <summary>
		/// The setter moves the TextChanged handler from the old text box to the new one, so the
		/// Send button's enabled state keeps tracking whichever box is current.
		/// </summary>
		internal virtual TextBox CommandText
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return this._CommandText;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (this._CommandText != null)
				{
					this._CommandText.TextChanged -= new EventHandler(this.CommandText_TextChanged);
				}
				this._CommandText = value;
				if (this._CommandText != null)
				{
					this._CommandText.TextChanged += new EventHandler(this.CommandText_TextChanged);
				}
			}
		}

		internal virtual Button SendButton
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return this._SendButton;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (this._SendButton != null)
				{
					this._SendButton.Click -= new EventHandler(this.SendButton_Click);
				}
				this._SendButton = value;
				if (this._SendButton != null)
				{
					this._SendButton.Click += new EventHandler(this.SendButton_Click);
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

		public void SetDeviceID(string ID)
		{
			this.DeviceID = ID;
		}

		private void CommandSend_Load(object sender, EventArgs e)
		{
			Global.InactivityTimer = 0;
			// The box starts empty and TextChanged has not fired yet, so Send is disabled here
			// until something is typed.
			this.SendButton.Enabled = false;
			this.CommandText.Focus();
		}

		private void SendButton_Click(object sender, EventArgs e)
		{
			ServerCommunications serverCommunications = new ServerCommunications();
			// As for Get Version: 102 connects the device, then 104 writes the command and logs
			// the device's reply as POST. The dialog stays open for the next command.
			serverCommunications.SendCommandToServer("102", this.DeviceID, "", "", "HIGH");
			// Trim strips both ends, so typing "  ver " sends "ver".
			serverCommunications.SendCommandToServer("104", this.DeviceID, this.CommandText.Text.Trim(), "POST", "HIGH", "201");
			// Clearing the box raises TextChanged, which disables Send again until the next
			// command is typed.
			this.CommandText.Text = "";
			this.CommandText.Focus();
		}

		private void CommandText_TextChanged(object sender, EventArgs e)
		{
			// Whitespace-only input counts as empty, so "   " trims to length 0 and leaves Send
			// disabled.
			this.SendButton.Enabled = this.CommandText.Text.Trim().Length > 0;
		}

		private void CommandSend_MouseMove(object sender, MouseEventArgs e)
		{
			Global.InactivityTimer = 0;
		}

		private void CancelButton_Click(object sender, EventArgs e)
		{
			// With ControlBox off, this button is the visible way to leave the dialog.
			this.Close();
		}
	}
}
