/*
 * Lays out the import form. The grid has a check column followed by three read-only text columns
 * for name, card ID and expiry, at the indexes 0 to 3 that the import code reads. Users cannot add
 * or delete rows, so Rows.Count covers only parsed records. The access-level combo is
 * drop-down-only, so its text is always one of the listed entries, and the four buttons are wired
 * to their handlers.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace DalvaNix
{
    public partial class HP1BackupImport : Form
    {
        // Form overrides dispose to clean up the component list.
        [System.Diagnostics.DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        // Required by the Windows Form Designer
        private System.ComponentModel.IContainer components;

        // NOTE: The following procedure is required by the Windows Form Designer
        // It can be modified using the Windows Form Designer.  
        // Do not modify it using the code editor.

        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(HP1BackupImport));
            this.dataGridView1 = new System.Windows.Forms.DataGridView();
            this.Label1 = new System.Windows.Forms.Label();
            this.AccessLevelsCombo = new System.Windows.Forms.ComboBox();
            this._Cancel = new System.Windows.Forms.Button();
            this._OKButton = new System.Windows.Forms.Button();
            this.IncludeCardUserClmChk = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.userNameClmTxt = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.userIDClmTxt = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.expirationDateClmTxt = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.addAll = new System.Windows.Forms.Button();
            this.clearSelectedUsers = new System.Windows.Forms.Button();
            ((System.ComponentModel.ISupportInitialize)this.dataGridView1).BeginInit();
            this.SuspendLayout();
            // 
            // dataGridView1
            // 
            this.dataGridView1.AllowUserToAddRows = false;
            this.dataGridView1.AllowUserToDeleteRows = false;
            this.dataGridView1.AllowUserToResizeRows = false;
            this.dataGridView1.BackgroundColor = System.Drawing.SystemColors.Control;
            this.dataGridView1.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.Disable;
            this.dataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dataGridView1.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.IncludeCardUserClmChk,
            this.userNameClmTxt,
            this.userIDClmTxt,
            this.expirationDateClmTxt});
            this.dataGridView1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter;
            this.dataGridView1.GridColor = System.Drawing.SystemColors.Control;
            this.dataGridView1.Location = new System.Drawing.Point(12, 11);
            this.dataGridView1.MultiSelect = false;
            this.dataGridView1.Name = "dataGridView1";
            this.dataGridView1.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.Single;
            this.dataGridView1.RowHeadersVisible = false;
            this.dataGridView1.ShowEditingIcon = false;
            this.dataGridView1.Size = new System.Drawing.Size(554, 387);
            this.dataGridView1.TabIndex = 243;
            // 
            // Label1
            // 
            this.Label1.ImageAlign = System.Drawing.ContentAlignment.TopLeft;
            this.Label1.Location = new System.Drawing.Point(12, 401);
            this.Label1.Name = "Label1";
            this.Label1.Size = new System.Drawing.Size(138, 24);
            this.Label1.TabIndex = 242;
            this.Label1.Text = "Add Cards to Access Level:";
            this.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // AccessLevelsCombo
            // 
            this.AccessLevelsCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.AccessLevelsCombo.Location = new System.Drawing.Point(156, 404);
            this.AccessLevelsCombo.MaxDropDownItems = 20;
            this.AccessLevelsCombo.Name = "AccessLevelsCombo";
            this.AccessLevelsCombo.Size = new System.Drawing.Size(410, 21);
            this.AccessLevelsCombo.TabIndex = 241;
            // 
            // _Cancel
            // 
            this._Cancel.Location = new System.Drawing.Point(400, 431);
            this._Cancel.Name = "_Cancel";
            this._Cancel.Size = new System.Drawing.Size(80, 24);
            this._Cancel.TabIndex = 240;
            this._Cancel.Text = "Cancel";
            this._Cancel.Click += new System.EventHandler(this._Cancel_Click);
            // 
            // _OKButton
            // 
            this._OKButton.Location = new System.Drawing.Point(486, 431);
            this._OKButton.Name = "_OKButton";
            this._OKButton.Size = new System.Drawing.Size(80, 24);
            this._OKButton.TabIndex = 239;
            this._OKButton.Text = "OK";
            this._OKButton.Click += new System.EventHandler(this._OKButton_Click);
            // 
            // IncludeCardUserClmChk
            // 
            this.IncludeCardUserClmChk.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None;
            this.IncludeCardUserClmChk.FillWeight = 150F;
            this.IncludeCardUserClmChk.HeaderText = "Include Card User";
            this.IncludeCardUserClmChk.Name = "IncludeCardUserClmChk";
            this.IncludeCardUserClmChk.Width = 50;
            // 
            // userNameClmTxt
            // 
            this.userNameClmTxt.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.userNameClmTxt.FillWeight = 175F;
            this.userNameClmTxt.HeaderText = "User Name";
            this.userNameClmTxt.Name = "userNameClmTxt";
            this.userNameClmTxt.ReadOnly = true;
            // 
            // userIDClmTxt
            // 
            this.userIDClmTxt.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.userIDClmTxt.HeaderText = "UserID";
            this.userIDClmTxt.Name = "userIDClmTxt";
            this.userIDClmTxt.ReadOnly = true;
            // 
            // expirationDateClmTxt
            // 
            this.expirationDateClmTxt.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.expirationDateClmTxt.HeaderText = "Expiration Date";
            this.expirationDateClmTxt.MinimumWidth = 10;
            this.expirationDateClmTxt.Name = "expirationDateClmTxt";
            this.expirationDateClmTxt.ReadOnly = true;
            // 
            // addAll
            // 
            this.addAll.Location = new System.Drawing.Point(15, 431);
            this.addAll.Name = "addAll";
            this.addAll.Size = new System.Drawing.Size(75, 23);
            this.addAll.TabIndex = 244;
            this.addAll.Text = "Select All";
            this.addAll.UseVisualStyleBackColor = true;
            this.addAll.Click += new System.EventHandler(this.addAll_Click);
            // 
            // clearSelectedUsers
            // 
            this.clearSelectedUsers.Location = new System.Drawing.Point(96, 432);
            this.clearSelectedUsers.Name = "clearSelectedUsers";
            this.clearSelectedUsers.Size = new System.Drawing.Size(75, 23);
            this.clearSelectedUsers.TabIndex = 245;
            this.clearSelectedUsers.Text = "Clear All";
            this.clearSelectedUsers.UseVisualStyleBackColor = true;
            this.clearSelectedUsers.Click += new System.EventHandler(this.clearSelectedUsers_Click);
            // 
            // HP1BackupImport
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(578, 466);
            this.Controls.Add(this.clearSelectedUsers);
            this.Controls.Add(this.addAll);
            this.Controls.Add(this.dataGridView1);
            this.Controls.Add(this.Label1);
            this.Controls.Add(this.AccessLevelsCombo);
            this.Controls.Add(this._Cancel);
            this.Controls.Add(this._OKButton);
            this.Cursor = System.Windows.Forms.Cursors.Default;
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Name = "HP1BackupImport";
            this.Text = "MelvezaOne Import Tool";
            ((System.ComponentModel.ISupportInitialize)(this.dataGridView1)).EndInit();
            this.ResumeLayout(false);

        }

        private DataGridView dataGridView1;
        private Label Label1;
        private ComboBox AccessLevelsCombo;
        private Button _Cancel;
        private Button _OKButton;
        private Button addAll;
        private Button clearSelectedUsers;
        private DataGridViewCheckBoxColumn IncludeCardUserClmChk;
        private DataGridViewTextBoxColumn userNameClmTxt;
        private DataGridViewTextBoxColumn userIDClmTxt;
        private DataGridViewTextBoxColumn expirationDateClmTxt;
    }
}
