/*
 * Dialog that lists existing email alert triggers and deletes the chosen one. The two radio
 * buttons pick the source: By User reads EmailAlertsCardholders and shows a cardholder name looked
 * up from each CardholderID, and By Card ID reads EmailAlertsCards and shows the CardID.
 * PopulateAlertCombo rebuilds the list and TriggerDataset together, so a list index matches a row
 * index. It runs on Load, whenever a radio button becomes checked, and after each delete. Delete
 * removes the selected row's AlertID from the matching table and reloads, and the dialog stays
 * open.
 */
using System;
using System.Data;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.Data.SqlClient;
using System.Runtime.CompilerServices;
using DalvaNix;
using Microsoft.VisualBasic;

namespace DalvaNix
{
	public class EmailTriggerRemovalClass : System.Windows.Forms.Form
	{

		private readonly System.ComponentModel.IContainer components;
		private System.Windows.Forms.Button _OKButton;
		private System.Windows.Forms.Label Label1;
		private System.Windows.Forms.RadioButton _RadioButton1;
		private System.Windows.Forms.RadioButton _RadioButton2;
		private System.Windows.Forms.GroupBox GroupBox1;
		private System.Windows.Forms.ComboBox TriggerComboBox;
		private System.Windows.Forms.Button _Cancel;
		
		public EmailTriggerRemovalClass()
		{
			Load += EmailTriggerRemovalClass_Load;
            InitializeComponent();
		}
		
		protected override void Dispose(bool disposing)
		{
			if (disposing) {
				if (components != null) {
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}
		
		internal System.Windows.Forms.Button OKButton {
			[MethodImpl(MethodImplOptions.Synchronized)]
			get { return _OKButton; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				if (_OKButton != null) {
					_OKButton.Click -= OKButton_Click;
				}
				_OKButton = value;
				if (_OKButton != null) {
					_OKButton.Click += OKButton_Click;
				}
			}
		}
		
		/// <summary>
		/// The synchronized accessors lock on the form instance, and the setter moves the
		/// CheckedChanged handler onto the newly assigned radio button.
		/// </summary>
		internal System.Windows.Forms.RadioButton RadioButton1 {
			[MethodImpl(MethodImplOptions.Synchronized)]
			get { return _RadioButton1; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				if (_RadioButton1 != null) {
					_RadioButton1.CheckedChanged -= RadioButton1_CheckedChanged;
				}
				_RadioButton1 = value;
				if (_RadioButton1 != null) {
					_RadioButton1.CheckedChanged += RadioButton1_CheckedChanged;
				}
			}
		}
		
		internal System.Windows.Forms.RadioButton RadioButton2 {
			[MethodImpl(MethodImplOptions.Synchronized)]
			get { return _RadioButton2; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				if (_RadioButton2 != null) {
					_RadioButton2.CheckedChanged -= RadioButton2_CheckedChanged;
				}
				_RadioButton2 = value;
				if (_RadioButton2 != null) {
					_RadioButton2.CheckedChanged += RadioButton2_CheckedChanged;
				}
			}
		}
		
		internal System.Windows.Forms.Button Cancel {
			[MethodImpl(MethodImplOptions.Synchronized)]
			get { return _Cancel; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				if (_Cancel != null) {
					_Cancel.Click -= Cancel_Click;
				}
				_Cancel = value;
				if (_Cancel != null) {
					_Cancel.Click += Cancel_Click;
				}
			}
		}

		[System.Diagnostics.DebuggerStepThrough()]
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(EmailTriggerRemovalClass));
			this._OKButton = new System.Windows.Forms.Button();
			this.Label1 = new System.Windows.Forms.Label();
			this._Cancel = new System.Windows.Forms.Button();
			this._RadioButton1 = new System.Windows.Forms.RadioButton();
			this._RadioButton2 = new System.Windows.Forms.RadioButton();
			this.GroupBox1 = new System.Windows.Forms.GroupBox();
			this.TriggerComboBox = new System.Windows.Forms.ComboBox();
			this.GroupBox1.SuspendLayout();
			this.SuspendLayout();
			//
			//_OKButton
			//
			this._OKButton.Location = new System.Drawing.Point(346, 279);
			this._OKButton.Name = "_OKButton";
            this._OKButton.Size = new System.Drawing.Size(80, 24);
			this._OKButton.TabIndex = 5;
			this._OKButton.Text = "Delete";
			this._OKButton.Click += new System.EventHandler(OKButton_Click);
			//
			//Label1
			//
			this.Label1.Location = new System.Drawing.Point(12, 91);
			this.Label1.Name = "Label1";
			this.Label1.Size = new System.Drawing.Size(216, 16);
			this.Label1.TabIndex = 12;
			this.Label1.Text = "Trigger:";
			//
			//Cancel
			//
			this._Cancel.Location = new System.Drawing.Point(260, 279);
			this._Cancel.Name = "_Cancel";
			this._Cancel.Size = new System.Drawing.Size(80, 24);
			this._Cancel.TabIndex = 4;
			this._Cancel.Text = "Close";
			this._Cancel.Click += new System.EventHandler(Cancel_Click);
			//
			//RadioButton1
			//
            this._RadioButton1.AutoSize = true;
			this._RadioButton1.Checked = true;
			this._RadioButton1.Location = new System.Drawing.Point(15, 19);
			this._RadioButton1.Name = "_RadioButton1";
			this._RadioButton1.Size = new System.Drawing.Size(62, 17);
			this._RadioButton1.TabIndex = 1;
			this._RadioButton1.TabStop = true;
			this._RadioButton1.Text = "By User";
			this._RadioButton1.UseVisualStyleBackColor = true;
			this._RadioButton1.CheckedChanged += new System.EventHandler(RadioButton1_CheckedChanged);
			//
			//RadioButton2
			//
            this._RadioButton2.AutoSize = true;
			this._RadioButton2.Location = new System.Drawing.Point(15, 42);
			this._RadioButton2.Name = "_RadioButton2";
            this._RadioButton2.Size = new System.Drawing.Size(76, 17);
			this._RadioButton2.TabIndex = 2;
			this._RadioButton2.Text = "By Card ID";
			this._RadioButton2.UseVisualStyleBackColor = true;
			this._RadioButton2.CheckedChanged += new System.EventHandler(RadioButton2_CheckedChanged);
			//
			//GroupBox1
			//
			this.GroupBox1.Controls.Add(this._RadioButton1);
			this.GroupBox1.Controls.Add(this._RadioButton2);
			this.GroupBox1.Location = new System.Drawing.Point(12, 12);
			this.GroupBox1.Name = "GroupBox1";
			this.GroupBox1.Size = new System.Drawing.Size(414, 70);
			this.GroupBox1.TabIndex = 233;
			this.GroupBox1.TabStop = false;
			this.GroupBox1.Text = "Email Alert Type";
			//
			//TriggerComboBox
			//
			this.TriggerComboBox.FormattingEnabled = true;
			this.TriggerComboBox.Location = new System.Drawing.Point(12, 110);
			this.TriggerComboBox.Name = "TriggerComboBox";
			this.TriggerComboBox.Size = new System.Drawing.Size(414, 21);
			this.TriggerComboBox.TabIndex = 234;
			//
			//EmailTriggerRemovalClass
			//
			this.AcceptButton = this._OKButton;
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(438, 315);
			this.ControlBox = false;
			this.Controls.Add(this.TriggerComboBox);
			this.Controls.Add(this.GroupBox1);
			this.Controls.Add(this._Cancel);
			this.Controls.Add(this.Label1);
			this.Controls.Add(this._OKButton);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.Icon = (System.Drawing.Icon)resources.GetObject("$this.Icon");
			this.Name = "EmailTriggerRemovalClass";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "Delete Email Alert Trigger";
			this.GroupBox1.ResumeLayout(false);
			this.GroupBox1.PerformLayout();
			this.ResumeLayout(false);

		}

		private void Cancel_Click(System.Object sender, System.EventArgs e)
		{
			Close();
		}

		/// <summary>
		/// RadioButton1 is set to checked before its CheckedChanged handler is attached, so this
		/// call is what fills the list the first time.
		/// </summary>
		private void EmailTriggerRemovalClass_Load(object sender, System.EventArgs e)
		{
			PopulateAlertCombo();
		}

		private void OKButton_Click(System.Object sender, System.EventArgs e)
		{
			// SelectedIndex is -1 when nothing is selected, for example when the list is empty,
			// and then nothing is deleted.
			if (TriggerComboBox.SelectedIndex < 0)
			{
				return;
			}
			ServerDataAccess da = new ServerDataAccess();
			if (RadioButton1.Checked)
			{
				// The row lookup relies on the table from the last PopulateAlertCombo call having
				// the same order as the list; the checked radio button decides which delete runs.
				da.DeleteCardholderEmailAlertByID(Convert.ToString(TriggerDataset.Tables[0].Rows[TriggerComboBox.SelectedIndex]["AlertID"]).Trim());
			}
			if (RadioButton2.Checked)
			{
				da.DeleteCardsEmailAlertByID(Convert.ToString(TriggerDataset.Tables[0].Rows[TriggerComboBox.SelectedIndex]["AlertID"]).Trim());
			}
			// Reloading drops the deleted entry and reselects the first item, or disables Delete
			// when no entries remain.
			this.PopulateAlertCombo();
		}
		
		private DataSet TriggerDataset = new DataSet();

		public void PopulateAlertCombo()
		{
			ServerDataAccess da = new ServerDataAccess();
			string display;
			// Text is reset along with Items because this combo box's style lets it show text that
			// is not one of its items.
			TriggerComboBox.Text = "";
			TriggerComboBox.Items.Clear();
			this.TriggerDataset.Clear();
			if (RadioButton1.Checked)
			{
				TriggerComboBox.Items.Clear();
				this.TriggerDataset = da.RetrieveCustomDataset("SELECT * FROM EmailAlertsCardholders", "EmailAlertsCardholders");
				for (int i = 0; i <= (TriggerDataset.Tables["EmailAlertsCardholders"].Rows.Count - 1); i++)
				{
					string cid = TriggerDataset.Tables["EmailAlertsCardholders"].Rows[i]["CardholderID"].ToString().TrimEnd();
					// Each cardholder trigger makes one LookupCardholderName call, and the entry
					// reads 'name - email: comments' with trailing spaces trimmed from each part.
					display = da.LookupCardholderName(cid).TrimEnd() + " - ";
					display = display + TriggerDataset.Tables["EmailAlertsCardholders"].Rows[i]["Email"].ToString().TrimEnd();
					display = display + ": ";
					display = display + TriggerDataset.Tables["EmailAlertsCardholders"].Rows[i]["Comments"].ToString().TrimEnd();
					TriggerComboBox.Items.Add(display);
				}
			}
			if (RadioButton2.Checked)
			{
				TriggerComboBox.Items.Clear();
				this.TriggerDataset = da.RetrieveCustomDataset("SELECT * FROM EmailAlertsCards", "EmailAlertsCards");
				for (int i = 0; i <= (TriggerDataset.Tables["EmailAlertsCards"].Rows.Count - 1); i++)
				{
					// Card triggers show the stored CardID in place of a name, in the form 'cardid
					// - email: comments'.
					display = TriggerDataset.Tables["EmailAlertsCards"].Rows[i]["CardID"].ToString().TrimEnd();
					display = display + " - ";
					display = display + TriggerDataset.Tables["EmailAlertsCards"].Rows[i]["Email"].ToString().TrimEnd();
					display = display + ": ";
					display = display + TriggerDataset.Tables["EmailAlertsCards"].Rows[i]["Comments"].ToString().TrimEnd();
					TriggerComboBox.Items.Add(display);
				}
			}
			if (TriggerComboBox.Items.Count > 0)
			{
				TriggerComboBox.SelectedIndex = 0;
			}
			// Delete is enabled only while the list has entries, so it turns off once the last
			// trigger is removed.
			if (TriggerComboBox.Items.Count == 0)
			{
				OKButton.Enabled = false;
			}
			else
			{
				OKButton.Enabled = true;
			}
		}

		private void RadioButton1_CheckedChanged(object sender, System.EventArgs e)
		{
			// CheckedChanged also fires on the button that is being unchecked; this guard means
			// switching between the two buttons reloads the list only once, from the newly checked
			// button's handler.
			if (RadioButton1.Checked)
			{
				PopulateAlertCombo();
			}
		}

		private void RadioButton2_CheckedChanged(object sender, System.EventArgs e)
		{
			if (RadioButton2.Checked)
			{
				PopulateAlertCombo();
			}
		}
	}
}
