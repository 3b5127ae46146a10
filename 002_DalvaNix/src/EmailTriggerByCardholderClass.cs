/*
 * Dialog that creates an email alert trigger for one cardholder. On Load it fills the cardholder
 * drop-down from the Cardholders table and keeps the returned rows in CardholderDataset in the
 * same order as the list items, so a list index is also a row index. Typing in the recipient box
 * enables Create only while the text contains an @. Create sends the selected row's ID, the
 * trimmed address and comments, and Global.AdminID to AddCardholderEmailTrigger, then closes the
 * form.
 */
using System;
using System.Data;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.Data.SqlClient;
using System.Runtime.CompilerServices;
using DalvaNix;

namespace DalvaNix
{
	public class EmailTriggerByCardholderClass : System.Windows.Forms.Form
	{
		private System.Windows.Forms.Label Label2;
		private System.Windows.Forms.TextBox _RecipientsEmailAddress;
		private System.Windows.Forms.Label Label3;
		private System.Windows.Forms.TextBox EmailComments;
		private readonly System.ComponentModel.IContainer components;
		private System.Windows.Forms.Button _OKButton;
		private System.Windows.Forms.Label Label1;
		private System.Windows.Forms.ComboBox CardholderComboBox;
		private System.Windows.Forms.Button _Cancel;
		
		public EmailTriggerByCardholderClass()
		{
			// Load is subscribed before the controls exist, but the handler runs only when the
			// form is shown, after InitializeComponent has built the combo box.
			Load += EmailTriggerByCardholderClass_Load;
            InitializeComponent();
		}
		
		/// <summary>
		/// The setter moves the TextChanged handler from the old text box to the new one, so the @
		/// check follows whichever control is assigned; InitializeComponent sets the field directly
		/// and wires the handler itself.
		/// </summary>
		internal System.Windows.Forms.TextBox RecipientsEmailAddress {
			[MethodImpl(MethodImplOptions.Synchronized)]
			get { return _RecipientsEmailAddress; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				if (_RecipientsEmailAddress != null) {
					_RecipientsEmailAddress.TextChanged -= RecipientsEmailAddress_TextChanged;
				}
				_RecipientsEmailAddress = value;
				if (_RecipientsEmailAddress != null) {
					_RecipientsEmailAddress.TextChanged += RecipientsEmailAddress_TextChanged;
				}
			}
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
		
		internal System.Windows.Forms.Button Cancel {
			[MethodImpl(MethodImplOptions.Synchronized)]
			get { return _Cancel; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				if (_Cancel != null) {
					_Cancel.Click -= CancelButton_Click;
				}
				_Cancel = value;
				if (_Cancel != null) {
					_Cancel.Click += CancelButton_Click;
				}
			}
		}

		[System.Diagnostics.DebuggerStepThrough()]
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(EmailTriggerByCardholderClass));
			this._OKButton = new System.Windows.Forms.Button();
			this._OKButton.Click += new System.EventHandler(OKButton_Click);
			this.Label1 = new System.Windows.Forms.Label();
			this.CardholderComboBox = new System.Windows.Forms.ComboBox();
			this._Cancel = new System.Windows.Forms.Button();
			this._Cancel.Click += new System.EventHandler(CancelButton_Click);
			this.Label2 = new System.Windows.Forms.Label();
			this._RecipientsEmailAddress = new System.Windows.Forms.TextBox();
			this._RecipientsEmailAddress.TextChanged += new System.EventHandler(RecipientsEmailAddress_TextChanged);
			this.Label3 = new System.Windows.Forms.Label();
			this.EmailComments = new System.Windows.Forms.TextBox();
			this.SuspendLayout();
			//
			//_OKButton
			//
			this._OKButton.Enabled = false;
			this._OKButton.Location = new System.Drawing.Point(344, 240);
			this._OKButton.Name = "_OKButton";
			this._OKButton.Size = new System.Drawing.Size(80, 24);
			this._OKButton.TabIndex = 4;
            this._OKButton.Text = "Create";
            //
            //Label1
            //
            this.Label1.Location = new System.Drawing.Point(16, 8);
			this.Label1.Name = "Label1";
			this.Label1.Size = new System.Drawing.Size(216, 16);
			this.Label1.TabIndex = 12;
			this.Label1.Text = "User:";
			//
			//CardholderComboBox
			//
			this.CardholderComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.CardholderComboBox.Location = new System.Drawing.Point(16, 24);
			this.CardholderComboBox.MaxDropDownItems = 40;
			this.CardholderComboBox.Name = "CardholderComboBox";
			this.CardholderComboBox.Size = new System.Drawing.Size(408, 21);
			this.CardholderComboBox.TabIndex = 1;
			//
			//Cancel
			//
			this._Cancel.Location = new System.Drawing.Point(256, 240);
			this._Cancel.Name = "_Cancel";
			this._Cancel.Size = new System.Drawing.Size(80, 24);
			this._Cancel.TabIndex = 5;
			this._Cancel.Text = "Cancel";
			//
			//Label2
			//
			this.Label2.AutoSize = true;
			this.Label2.Location = new System.Drawing.Point(16, 53);
			this.Label2.Name = "Label2";
			this.Label2.Size = new System.Drawing.Size(131, 13);
			this.Label2.TabIndex = 234;
			this.Label2.Text = "Recipient\'s Email Address:";
			//
			//_RecipientsEmailAddress
			//
			this._RecipientsEmailAddress.Location = new System.Drawing.Point(16, 69);
			this._RecipientsEmailAddress.Name = "_RecipientsEmailAddress";
			this._RecipientsEmailAddress.Size = new System.Drawing.Size(407, 20);
			this._RecipientsEmailAddress.TabIndex = 2;
			//
			//Label3
			//
			this.Label3.AutoSize = true;
			this.Label3.Location = new System.Drawing.Point(16, 101);
			this.Label3.Name = "Label3";
			this.Label3.Size = new System.Drawing.Size(87, 13);
			this.Label3.TabIndex = 235;
			this.Label3.Text = "Email Comments:";
			//
			//EmailComments
			//
			this.EmailComments.Location = new System.Drawing.Point(16, 117);
			this.EmailComments.MaxLength = 5000;
			this.EmailComments.Multiline = true;
			this.EmailComments.Name = "EmailComments";
			this.EmailComments.Size = new System.Drawing.Size(406, 110);
			this.EmailComments.TabIndex = 3;
			//
			//EmailTriggerByCardholderClass
			//
			this.AcceptButton = this._OKButton;
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(438, 273);
			this.ControlBox = false;
			this.Controls.Add(this.EmailComments);
			this.Controls.Add(this.Label3);
			this.Controls.Add(this.Label2);
			this.Controls.Add(this._RecipientsEmailAddress);
			this.Controls.Add(this._Cancel);
			this.Controls.Add(this.CardholderComboBox);
			this.Controls.Add(this.Label1);
			this.Controls.Add(this._OKButton);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.Icon = (System.Drawing.Icon)resources.GetObject("$this.Icon");
			this.Name = "EmailTriggerByCardholderClass";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "Create Email Alert Trigger by User";
			this.ResumeLayout(false);
			this.PerformLayout();
		}

		private void OKButton_Click(System.Object sender, System.EventArgs e)
		{
			// SelectedIndex stays -1 when no cardholders were loaded, because
			// BuildCardholderComboBox selects item 0 only when rows exist.
			if (CardholderComboBox.SelectedIndex < 0)
			{
				return;
			}
			ServerDataAccess da = new ServerDataAccess();
            // The combo index is used directly as the row index, which works because the items
            // were added one per row in row order.
            da.AddCardholderEmailTrigger(CardholderDataset.Tables["Cardholders"].Rows[CardholderComboBox.SelectedIndex]["ID"].ToString().Trim(), RecipientsEmailAddress.Text.Trim(), EmailComments.Text.Trim(), Global.AdminID);
            Close();
		}
		
		private void CancelButton_Click(System.Object sender, System.EventArgs e)
		{
			Close();
		}

        private DataSet CardholderDataset = new DataSet();

		private void EmailTriggerByCardholderClass_Load(object sender, System.EventArgs e)
		{
		    BuildCardholderComboBox();
		}

		public void BuildCardholderComboBox()
		{
			CardholderComboBox.Items.Clear();
			ServerDataAccess da = new ServerDataAccess();
			this.CardholderDataset.Clear();
			this.CardholderDataset = da.RetrieveCustomDataset("SELECT ID,FirstName,LastName,Initial FROM Cardholders ORDER BY Lastname", "Cardholders");
			// Each entry has the form 'LastName, FirstName Initial' with each part trimmed; a row
			// with an empty Initial ends in a trailing space.
			for (int i = 0; i <= (CardholderDataset.Tables["Cardholders"].Rows.Count - 1); i++)
			{
				string display = CardholderDataset.Tables["Cardholders"].Rows[i]["LastName"].ToString().Trim();
				display = display + ", ";
				display = display + CardholderDataset.Tables["Cardholders"].Rows[i]["FirstName"].ToString().Trim();
				display = display + " ";
				display = display + CardholderDataset.Tables["Cardholders"].Rows[i]["Initial"].ToString().Trim();
				CardholderComboBox.Items.Add(display);
			}
			if (CardholderComboBox.Items.Count > 0)
			{
				CardholderComboBox.SelectedIndex = 0;
			}
		}

		private void RecipientsEmailAddress_TextChanged(object sender, System.EventArgs e)
		{
			// An ordinal search for a literal @ means 'a@b' enables Create and 'ab' disables it;
			// the button starts disabled until an @ is typed.
			if (RecipientsEmailAddress.Text.IndexOf("@", StringComparison.Ordinal) == -1)
			{
				OKButton.Enabled = false;
			}
			else
			{
				OKButton.Enabled = true;
			}
		}
	}
}
