/*
 * Dialog that collects a new name for a data field and passes the old and new names to
 * ServerDataAccess.SetFieldName. Before showing the form, the caller supplies the old name through
 * SetFieldName and may prefill the box through ExternalFieldName. OK stays disabled while the box
 * is empty. Loading the form or moving the mouse over it resets Global.InactivityTimer.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace DalvaNix
{
	public class RenameDataField : Form
	{
		/// <summary>
		/// This is the old name sent to the server on OK. It stays null if SetFieldName is never
		/// called.
		/// </summary>
		private string FieldName;

		private IContainer components;

		/// <summary>
		/// Read once in Load to prefill the box, so it must be set before the form is shown.
		/// </summary>
		public string ExternalFieldName = "";

		private Label Label1;

		[AccessedThroughProperty("_AddCardOK")]
		private Button _AddCardOK;

		[AccessedThroughProperty("_NewFieldName")]
		private TextBox _NewFieldName;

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
			ComponentResourceManager componentResourceManager = new ComponentResourceManager(typeof(RenameDataField));
			this._NewFieldName = new TextBox();
			this.Label1 = new Label();
			this._AddCardOK = new Button();
			this._Cancel = new Button();
			base.SuspendLayout();
			this._NewFieldName.Location = new Point(8, 24);
			this._NewFieldName.MaxLength = 40;
			this._NewFieldName.Name = "_NewFieldName";
			this._NewFieldName.Size = new Size(176, 20);
			this._NewFieldName.TabIndex = 0;
			this._NewFieldName.TextChanged += new EventHandler(this.CardID_TextChanged);
			this.Label1.Location = new Point(8, 6);
			this.Label1.Name = "Label1";
			this.Label1.Size = new Size(176, 15);
			this.Label1.TabIndex = 1;
			this.Label1.Text = "New Field Name:";
			this.Label1.TextAlign = ContentAlignment.MiddleLeft;
			this._AddCardOK.Location = new Point(120, 56);
			this._AddCardOK.Name = "_AddCardOK";
			this._AddCardOK.Size = new Size(64, 24);
			this._AddCardOK.TabIndex = 3;
			this._AddCardOK.Text = "OK";
			this._AddCardOK.Click += new EventHandler(this.AddCardOK_Click);
			this._Cancel.Location = new Point(8, 56);
			this._Cancel.Name = "_Cancel";
			this._Cancel.Size = new Size(64, 24);
			this._Cancel.TabIndex = 229;
			this._Cancel.Text = "Cancel";
			this._Cancel.Click += new EventHandler(this.CancelButton_Click);
			base.AcceptButton = this._AddCardOK;
			base.AutoScaleBaseSize = new Size(5, 13);
			base.ClientSize = new Size(194, 88);
			base.ControlBox = false;
			base.Controls.Add(this._Cancel);
			base.Controls.Add(this._AddCardOK);
			base.Controls.Add(this.Label1);
			base.Controls.Add(this._NewFieldName);
			base.FormBorderStyle = FormBorderStyle.FixedToolWindow;
			base.Icon = (Icon)componentResourceManager.GetObject("$this.Icon");
			base.Name = "RenameDataField";
			base.StartPosition = FormStartPosition.CenterScreen;
			this.Text = "Rename Field";
			base.TopMost = true;
			base.ResumeLayout(false);
			base.PerformLayout();
		}

		public RenameDataField()
		{
			base.Load += new EventHandler(this.AddCard_Load);
			base.Activated += new EventHandler(this.AddCard_Activated);
			base.MouseMove += new MouseEventHandler(this.AddCard_MouseMove);
			this.InitializeComponent();
		}

		/// <summary>
		/// The setter moves the Click handler to the new button, so OK keeps a single
		/// AddCardOK_Click subscription.
		/// </summary>
		internal virtual Button AddCardOK
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return this._AddCardOK;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (this._AddCardOK != null)
				{
					this._AddCardOK.Click -= new EventHandler(this.AddCardOK_Click);
				}
				this._AddCardOK = value;
				if (this._AddCardOK != null)
				{
					this._AddCardOK.Click += new EventHandler(this.AddCardOK_Click);
				}
			}
		}

		/// <summary>
		/// Moving the TextChanged subscription keeps the OK-enabling check attached to whichever
		/// text box is current.
		/// </summary>
		internal virtual TextBox NewFieldName
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return this._NewFieldName;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (this._NewFieldName != null)
				{
					this._NewFieldName.TextChanged -= new EventHandler(this.CardID_TextChanged);
				}
				this._NewFieldName = value;
				if (this._NewFieldName != null)
				{
					this._NewFieldName.TextChanged += new EventHandler(this.CardID_TextChanged);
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

		public void SetFieldName(string Name)
		{
			this.FieldName = Name;
		}

		private void AddCard_Load(object sender, EventArgs e)
		{
			// OK is disabled first. Setting a non-empty prefill on the next lines raises
			// TextChanged, which enables OK again.
			this.AddCardOK.Enabled = false;
			// Opening the dialog counts as user activity.
			Global.InactivityTimer = 0;
			this.NewFieldName.Text = this.ExternalFieldName;
			this.NewFieldName.Focus();
		}

		private void AddCardOK_Click(object sender, EventArgs e)
		{
			ServerDataAccess serverDataAccess = new ServerDataAccess();
			// The typed name is trimmed before it is sent, while the old name is sent exactly as
			// given.
			serverDataAccess.SetFieldName(this.FieldName, this.NewFieldName.Text.Trim());
			this.Close();
		}

		private void CardID_TextChanged(object sender, EventArgs e)
		{
			// Only a box with no characters disables OK. Any other text enables it.
			bool flag = string.IsNullOrEmpty(this.NewFieldName.Text);
			if (flag)
			{
				this.AddCardOK.Enabled = false;
			}
			else
			{
				this.AddCardOK.Enabled = true;
			}
		}

		private void AddCard_Activated(object sender, EventArgs e)
		{
			// Activated fires after Load and again each time the dialog regains focus. Each time
			// it puts the focus back in the box, keeping the name that ExternalFieldName filled in.
			this.NewFieldName.Focus();
		}

		private void AddCard_MouseMove(object sender, MouseEventArgs e)
		{
			// Any mouse movement over the form counts as activity.
			Global.InactivityTimer = 0;
		}

		private void CancelButton_Click(object sender, EventArgs e)
		{
			this.Close();
		}
	}
}
