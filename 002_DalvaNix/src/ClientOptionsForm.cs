/*
 * A settings dialog that copies the client timeout, tree display, card order and legacy device
 * flags from Global into its controls on Load. On OK it writes them back to Global and calls
 * ParameterHandler.SaveCurrentValues; Cancel closes without writing, so edits are dropped. Loading
 * the form and moving the mouse over it both reset Global.InactivityTimer. The wrapper properties
 * move event handlers when a control is replaced.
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
	/// Client options kept in Global: inactivity logout, card details in the tree, card orders and
	/// legacy devices. OK saves them with ParameterHandler; Main reloads them after the dialog.
	/// </summary>
	public class ClientOptionsForm : Form
	{
		private IContainer components;

		private GroupBox GroupBox1;

		[AccessedThroughProperty("_TimeoutEnabled")]
		private CheckBox _TimeoutEnabled;

		private Label Label1;

		private NumericUpDown TimeoutMinutes;

		private GroupBox GroupBox2;

		private CheckBox ShowCardsInCardholderTree;

		private CheckBox ShowCardsInAdminTree;

		private CheckBox EnableCardOrders;

		private CheckBox EnableLegacy;

		[AccessedThroughProperty("_OKButton")]
		private Button _OKButton;

		[AccessedThroughProperty("_Cancel")]
		private Button _Cancel;

		[method: DebuggerNonUserCode]
		protected override void Dispose(bool disposing)
		{
			// The finally block makes base disposal run even if disposing the container throws.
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

		/// <summary>
		/// Layout stays suspended until every child is added. BeginInit/EndInit let Minimum,
		/// Maximum and Value (1 within 1..1440) be set as a group.
		/// </summary>
		[method: DebuggerStepThrough]
		private void InitializeComponent()
		{
			ComponentResourceManager componentResourceManager = new ComponentResourceManager(typeof(ClientOptionsForm));
			this.GroupBox1 = new GroupBox();
			this._TimeoutEnabled = new CheckBox();
			this.Label1 = new Label();
			this.TimeoutMinutes = new NumericUpDown();
			this.GroupBox2 = new GroupBox();
			this.ShowCardsInCardholderTree = new CheckBox();
			this.ShowCardsInAdminTree = new CheckBox();
			this.EnableCardOrders = new CheckBox();
			this.EnableLegacy = new CheckBox();
			this._OKButton = new Button();
			this._Cancel = new Button();
			this.GroupBox1.SuspendLayout();
			((ISupportInitialize)this.TimeoutMinutes).BeginInit();
			this.GroupBox2.SuspendLayout();
			base.SuspendLayout();
			this.GroupBox1.Controls.Add(this.TimeoutMinutes);
			this.GroupBox1.Controls.Add(this.Label1);
			this.GroupBox1.Controls.Add(this._TimeoutEnabled);
			this.GroupBox1.Location = new Point(8, 8);
			this.GroupBox1.Name = "GroupBox1";
			this.GroupBox1.Size = new Size(304, 72);
			this.GroupBox1.TabIndex = 0;
			this.GroupBox1.TabStop = false;
			this.GroupBox1.Text = "Client Timeout";
			this._TimeoutEnabled.Location = new Point(8, 18);
			this._TimeoutEnabled.Name = "_TimeoutEnabled";
			this._TimeoutEnabled.Size = new Size(288, 20);
			this._TimeoutEnabled.TabIndex = 0;
			this._TimeoutEnabled.Text = "Log out after a period of inactivity";
			this._TimeoutEnabled.CheckedChanged += new EventHandler(this.TimeoutEnabled_CheckedChanged);
			this.Label1.Location = new Point(24, 44);
			this.Label1.Name = "Label1";
			this.Label1.Size = new Size(120, 16);
			this.Label1.TabIndex = 1;
			this.Label1.Text = "Minutes of inactivity:";
			this.TimeoutMinutes.Location = new Point(152, 42);
			this.TimeoutMinutes.Maximum = new decimal(1440);
			this.TimeoutMinutes.Minimum = new decimal(1);
			this.TimeoutMinutes.Name = "TimeoutMinutes";
			this.TimeoutMinutes.Size = new Size(64, 20);
			this.TimeoutMinutes.TabIndex = 2;
			this.TimeoutMinutes.Value = new decimal(1);
			this.GroupBox2.Controls.Add(this.EnableLegacy);
			this.GroupBox2.Controls.Add(this.EnableCardOrders);
			this.GroupBox2.Controls.Add(this.ShowCardsInAdminTree);
			this.GroupBox2.Controls.Add(this.ShowCardsInCardholderTree);
			this.GroupBox2.Location = new Point(8, 88);
			this.GroupBox2.Name = "GroupBox2";
			this.GroupBox2.Size = new Size(304, 112);
			this.GroupBox2.TabIndex = 1;
			this.GroupBox2.TabStop = false;
			this.GroupBox2.Text = "Display";
			this.ShowCardsInCardholderTree.Location = new Point(8, 18);
			this.ShowCardsInCardholderTree.Name = "ShowCardsInCardholderTree";
			this.ShowCardsInCardholderTree.Size = new Size(288, 20);
			this.ShowCardsInCardholderTree.TabIndex = 0;
			this.ShowCardsInCardholderTree.Text = "Show card details of users in the tree";
			this.ShowCardsInAdminTree.Location = new Point(8, 40);
			this.ShowCardsInAdminTree.Name = "ShowCardsInAdminTree";
			this.ShowCardsInAdminTree.Size = new Size(288, 20);
			this.ShowCardsInAdminTree.TabIndex = 1;
			this.ShowCardsInAdminTree.Text = "Show card details of administrators in the tree";
			this.EnableCardOrders.Location = new Point(8, 62);
			this.EnableCardOrders.Name = "EnableCardOrders";
			this.EnableCardOrders.Size = new Size(288, 20);
			this.EnableCardOrders.TabIndex = 2;
			this.EnableCardOrders.Text = "Enable card orders";
			this.EnableLegacy.Location = new Point(8, 84);
			this.EnableLegacy.Name = "EnableLegacy";
			this.EnableLegacy.Size = new Size(288, 20);
			this.EnableLegacy.TabIndex = 3;
			this.EnableLegacy.Text = "Enable legacy devices";
			this._OKButton.Location = new Point(232, 208);
			this._OKButton.Name = "_OKButton";
			this._OKButton.Size = new Size(80, 24);
			this._OKButton.TabIndex = 2;
			this._OKButton.Text = "OK";
			this._OKButton.Click += new EventHandler(this.OKButton_Click);
			this._Cancel.Location = new Point(144, 208);
			this._Cancel.Name = "_Cancel";
			this._Cancel.Size = new Size(80, 24);
			this._Cancel.TabIndex = 3;
			this._Cancel.Text = "Cancel";
			this._Cancel.Click += new EventHandler(this.CancelButton_Click);
			base.AcceptButton = this._OKButton;
			base.AutoScaleBaseSize = new Size(5, 13);
			base.ClientSize = new Size(320, 240);
			base.ControlBox = false;
			base.Controls.Add(this._Cancel);
			base.Controls.Add(this._OKButton);
			base.Controls.Add(this.GroupBox2);
			base.Controls.Add(this.GroupBox1);
			base.FormBorderStyle = FormBorderStyle.FixedDialog;
			base.Icon = (Icon)componentResourceManager.GetObject("$this.Icon");
			base.Name = "ClientOptionsForm";
			base.StartPosition = FormStartPosition.CenterScreen;
			this.Text = "Client Options";
			this.GroupBox1.ResumeLayout(false);
			((ISupportInitialize)this.TimeoutMinutes).EndInit();
			this.GroupBox2.ResumeLayout(false);
			base.ResumeLayout(false);
		}

		public ClientOptionsForm()
		{
			base.Load += new EventHandler(this.ClientOptionsForm_Load);
			base.MouseMove += new MouseEventHandler(this.ClientOptionsForm_MouseMove);
			this.InitializeComponent();
		}

		/// <summary>
		/// The setter moves the CheckedChanged handler from the old box to the new one, so only the
		/// current box toggles TimeoutMinutes.
		/// </summary>
		internal virtual CheckBox TimeoutEnabled
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return this._TimeoutEnabled;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (this._TimeoutEnabled != null)
				{
					this._TimeoutEnabled.CheckedChanged -= new EventHandler(this.TimeoutEnabled_CheckedChanged);
				}
				this._TimeoutEnabled = value;
				if (this._TimeoutEnabled != null)
				{
					this._TimeoutEnabled.CheckedChanged += new EventHandler(this.TimeoutEnabled_CheckedChanged);
				}
			}
		}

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

		private void ClientOptionsForm_Load(object sender, EventArgs e)
		{
			// Opening the dialog counts as activity for the shared inactivity counter.
			Global.InactivityTimer = 0;
			// The next line clamps the stored minutes to 1..1440 because NumericUpDown rejects an
			// out-of-range Value: 0 becomes 1 and 5000 becomes 1440.
			this.TimeoutEnabled.Checked = Global.ClientTimeoutEnabled;
			// The timeout counts whole minutes (Main's inactivity timer ticks once a second).
			this.TimeoutMinutes.Value = Math.Max(this.TimeoutMinutes.Minimum, Math.Min(this.TimeoutMinutes.Maximum, Global.ClientTimeout));
			// This is set directly because CheckedChanged fires only on a real change, and the box
			// may already hold the stored state.
			this.TimeoutMinutes.Enabled = Global.ClientTimeoutEnabled;
			this.ShowCardsInCardholderTree.Checked = Global.ShowCardsInCardholderTree;
			this.ShowCardsInAdminTree.Checked = Global.ShowCardsInAdminTree;
			this.EnableCardOrders.Checked = Global.enableCardOrders;
			this.EnableLegacy.Checked = Global.EnableLegacy;
		}

		private void OKButton_Click(object sender, EventArgs e)
		{
			// All Global fields are written before saving, so SaveCurrentValues sees the new
			// values.
			Global.ClientTimeoutEnabled = this.TimeoutEnabled.Checked;
			// The cast drops nothing, because the control shows whole minutes only.
			Global.ClientTimeout = (int)this.TimeoutMinutes.Value;
			Global.ShowCardsInCardholderTree = this.ShowCardsInCardholderTree.Checked;
			Global.ShowCardsInAdminTree = this.ShowCardsInAdminTree.Checked;
			Global.enableCardOrders = this.EnableCardOrders.Checked;
			Global.EnableLegacy = this.EnableLegacy.Checked;
			ParameterHandler.SaveCurrentValues();
			this.Close();
		}

		private void TimeoutEnabled_CheckedChanged(object sender, EventArgs e)
		{
			this.TimeoutMinutes.Enabled = this.TimeoutEnabled.Checked;
		}

		/// <summary>
		/// This handler only sees mouse moves over the form itself, not over its child controls.
		/// </summary>
		private void ClientOptionsForm_MouseMove(object sender, MouseEventArgs e)
		{
			Global.InactivityTimer = 0;
		}

		/// <summary>
		/// Global is left unchanged, so the values loaded on Load stay in effect.
		/// </summary>
		private void CancelButton_Click(object sender, EventArgs e)
		{
			this.Close();
		}
	}
}
