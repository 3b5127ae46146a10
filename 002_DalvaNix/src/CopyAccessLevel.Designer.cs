using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Linq;
using System.Net.Sockets;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using System.Runtime;
using System.Runtime.CompilerServices;

namespace DalvaNix
{
    public class CopyAccessLevel : Form
    {
        private Label Label1;
        private ComboBox AccessLevelsCombo;
        private Button _SelectionButton;
        private Button _CancelButtonSAL;
        private readonly IContainer components;

        public CopyAccessLevel()
        {
            Load += new EventHandler(AddCard_Load);
            InitializeComponent();
        }

        // Form overrides dispose to clean up the component list.
        [DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }

            base.Dispose(disposing);
        }

        internal Button SelectionButton
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _SelectionButton;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_SelectionButton != null)
                {
                    _SelectionButton.Click -= SelectionButton_Click;
                }

                _SelectionButton = value;
                if (_SelectionButton != null)
                {
                    _SelectionButton.Click += SelectionButton_Click;
                }
            }
        }

        internal Button CancelButtonSAL
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _CancelButtonSAL;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_CancelButtonSAL != null)
                {
                    _CancelButtonSAL.Click -= CancelButton_Click;
                }

                _CancelButtonSAL = value;
                if (_CancelButtonSAL != null)
                {
                    _CancelButtonSAL.Click += CancelButton_Click;
                }
            }
        }

        // NOTE: The following procedure is required by the Windows Form Designer
        // It can be modified using the Windows Form Designer.  
        // Do not modify it using the code editor.
        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            var resources = new System.ComponentModel.ComponentResourceManager(typeof(CopyAccessLevel));
            Label1 = new System.Windows.Forms.Label();
            AccessLevelsCombo = new System.Windows.Forms.ComboBox();
            _SelectionButton = new System.Windows.Forms.Button();
            _SelectionButton.Click += new System.EventHandler(SelectionButton_Click);
            _CancelButtonSAL = new System.Windows.Forms.Button();
            _CancelButtonSAL.Click += new System.EventHandler(CancelButton_Click);
            SuspendLayout();
            // 
            // Label1
            // 
            Label1.AutoSize = true;
            Label1.Location = new System.Drawing.Point(12, 9);
            Label1.Name = "Label1";
            Label1.Size = new System.Drawing.Size(261, 13);
            Label1.TabIndex = 0;
            Label1.Text = "Select an access level you wish to copy settings from:";
            // 
            // AccessLevelsCombo
            // 
            AccessLevelsCombo.FormattingEnabled = true;
            AccessLevelsCombo.Location = new System.Drawing.Point(12, 36);
            AccessLevelsCombo.Name = "AccessLevelsCombo";
            AccessLevelsCombo.Size = new System.Drawing.Size(260, 21);
            AccessLevelsCombo.TabIndex = 1;
            // 
            // _SelectionButton
            // 
            _SelectionButton.Location = new System.Drawing.Point(197, 162);
            _SelectionButton.Name = "_SelectionButton";
            _SelectionButton.Size = new System.Drawing.Size(75, 23);
            _SelectionButton.TabIndex = 2;
            _SelectionButton.Text = "Select";
            _SelectionButton.UseVisualStyleBackColor = true;
            // 
            // _CancelButtonSAL
            // 
            _CancelButtonSAL.Location = new System.Drawing.Point(116, 162);
            _CancelButtonSAL.Name = "_CancelButtonSAL";
            _CancelButtonSAL.Size = new System.Drawing.Size(75, 23);
            _CancelButtonSAL.TabIndex = 3;
            _CancelButtonSAL.Text = "Cancel";
            _CancelButtonSAL.UseVisualStyleBackColor = true;
            // 
            // CopyAccessLevel
            // 
            AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            ClientSize = new System.Drawing.Size(284, 197);
            ControlBox = false;
            Controls.Add(_CancelButtonSAL);
            Controls.Add(_SelectionButton);
            Controls.Add(AccessLevelsCombo);
            Controls.Add(Label1);
            FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            Icon = (System.Drawing.Icon)resources.GetObject("$this.Icon");
            Name = "CopyAccessLevel";
            StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            Text = "Select Access Level";
            TopMost = true;
            ResumeLayout(false);
            PerformLayout();
        }

        private string SelectedValue = "";

        private void AddCard_Load(object sender, EventArgs e)
        {
            Global.InactivityTimer = 0;
            var dbase = new ServerDataAccess();
            string queryString;
            // Grab all access level records
            queryString = "SELECT * FROM AccessLevels ORDER BY AccessLevelName";
            // Make a dataset
            var data = dbase.RetrieveCustomDataset(queryString, "AccessLevels");
            DataSet securitydata = data;
            AccessLevelsCombo.Items.Clear();
            // Create a combobox list by first trimming the name then adding the ID to the front
            int i;
            string levelname;
            var loopTo = securitydata.Tables["AccessLevels"].Rows.Count - 1;
            for (i = 0; i <= loopTo; i++)
            {
                // Trim the level name and add the ID to the front for proper sorting
                levelname = Convert.ToString(securitydata.Tables["AccessLevels"].Rows[i]["AccessLevelName"]).TrimEnd();
                levelname = Convert.ToString(securitydata.Tables["AccessLevels"].Rows[i]["ID"]) + " - " + levelname;
                // Add it to the access level combobox list
                AccessLevelsCombo.Items.Add(levelname);
            }

            if (AccessLevelsCombo.Items.Count > 0)
            {
                AccessLevelsCombo.SelectedIndex = 0;
            }
            else
            {
                MessageBox.Show("There are no access levels defined in the system to copy settings from.  You must establish at least one level to use this feature.");
                Close();
            }
        }

        private void CancelButton_Click(object sender, EventArgs e)
        {
            SelectedValue = "CANCEL";
            action = false;
            Close();
        }

        private void SelectionButton_Click(object sender, EventArgs e)
        {
            if (AccessLevelsCombo.Text == "")
                return;
            int i = AccessLevelsCombo.Text.IndexOf(" ");
            if (i < 0)
                return;
            SelectedValue = AccessLevelsCombo.Text.Substring(0, i).Trim();
            action = true;
            Close();
        }

        private bool action = false;

        public string ReturnSelectedValue()
        {
            return SelectedValue;
        }

        public bool ActionState()
        {
            return action;
        }
    }
}
