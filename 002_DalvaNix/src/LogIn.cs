/*
 * Shows a fixed login dialog that collects an administrator name, a password and a server
 * location. It checks the credentials through ServerDataAccess, then confirms that the server's
 * major.minor version matches the client's before closing. Results are passed on through shared
 * Global state: LoginValid, AdminID, AdminName, ServerLocation and LastLogin are written here, and
 * LoginValid is reset to false on load, on cancel and on a version mismatch. The Load handler
 * fills in defaults, the Login button saves the server location and runs ServerConnect, and a
 * KeyPress filter rejects spaces and most punctuation in the server location box. Any exception
 * during the server exchange is reported as a connection failure and leaves the dialog open.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using System.Runtime.CompilerServices;
using System.Net.Sockets;
using System.Linq.Expressions;

using Microsoft.VisualBasic;

namespace DalvaNix
{
    internal class LogIn : Form
    {
        /// <summary>
        /// Hooks LogIn_Load before building the controls; the handler runs once the form loads, by
        /// which time InitializeComponent has created every control it touches.
        /// </summary>
        public LogIn()
        {
            Load += new EventHandler(LogIn_Load);
            InitializeComponent();
        }

        //Form overrides dispose to clean up the component list.
        protected override void Dispose(bool disposing)
        {
            // The component container is released only on an explicit Dispose call, not when
            // disposing is false.
            if (disposing && components != null)
            {
                components.Dispose();
            }

            base.Dispose(disposing);
        }

        // Required by the Windows Form Designer
        private IContainer components;

        // NOTE: The following procedure is required by the Windows Form Designer
        // It can be modified using the Windows Form Designer.  
        // Do not modify it using the code editor.
        private Label Label1;
        private Label Label2;
        private Label ServerLocationLabel;
        private TextBox Password;
        private PictureBox PictureBox1;
        private TextBox _ServerLocationText;

        /// <summary>
        /// The setter moves the KeyPress filter from the old text box to the new one, so the filter
        /// follows whichever control the property holds; InitializeComponent sets the backing field
        /// directly and wires the handler itself, so this setter runs only if other code replaces
        /// the control.
        /// </summary>
        internal TextBox ServerLocationText
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _ServerLocationText;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_ServerLocationText != null)
                {
                    _ServerLocationText.KeyPress -= ServerLocationText_KeyPress;
                }

                _ServerLocationText = value;
                if (_ServerLocationText != null)
                {
                    _ServerLocationText.KeyPress += ServerLocationText_KeyPress;
                }
            }
        }

        private Button _LoginButton;

        /// <summary>
        /// Same rewiring pattern as ServerLocationText, for the Click handler that starts the
        /// login.
        /// </summary>
        internal Button LoginButton
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _LoginButton;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_LoginButton != null)
                {
                    _LoginButton.Click -= LoginMain_Click;
                }

                _LoginButton = value;
                if (_LoginButton != null)
                {
                    _LoginButton.Click += LoginMain_Click;
                }
            }
        }
        
        private TextBox AdminNameText;

        private Button _Cancel;

        /// <summary>
        /// Same rewiring pattern, for the Click handler that abandons the login.
        /// </summary>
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
                    _Cancel.Click -= CancelButton_Click_1;
                }

                _Cancel = value;
                if (_Cancel != null)
                {
                    _Cancel.Click += CancelButton_Click_1;
                }
            }
        }
        
        /// <summary>
        /// Builds the controls: the password is masked with * and capped at 20 characters, the
        /// server location is forced to upper case and capped at 15, AcceptButton makes Enter
        /// trigger Login, and with ControlBox off the Cancel button is the dialog's own way out.
        /// </summary>
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(LogIn));
            AdminNameText = new System.Windows.Forms.TextBox();
            Password = new System.Windows.Forms.TextBox();
            Label1 = new System.Windows.Forms.Label();
            Label2 = new System.Windows.Forms.Label();
            _ServerLocationText = new System.Windows.Forms.TextBox();
            ServerLocationLabel = new System.Windows.Forms.Label();
            _LoginButton = new System.Windows.Forms.Button();
            PictureBox1 = new System.Windows.Forms.PictureBox();
            _Cancel = new System.Windows.Forms.Button();
            ((System.ComponentModel.ISupportInitialize)PictureBox1).BeginInit();
            SuspendLayout();
            // 
            // AdminNameText
            // 
            AdminNameText.Location = new System.Drawing.Point(208, 32);
            AdminNameText.Name = "AdminNameText";
            AdminNameText.Size = new System.Drawing.Size(246, 20);
            AdminNameText.TabIndex = 0;
            AdminNameText.Text = "admin";
            // 
            // Password
            // 
            Password.Location = new System.Drawing.Point(208, 88);
            Password.MaxLength = 20;
            Password.Name = "Password";
            Password.PasswordChar = '*';
            Password.Size = new System.Drawing.Size(246, 20);
            Password.TabIndex = 1;
            // 
            // Label1
            // 
            Label1.Location = new System.Drawing.Point(208, 16);
            Label1.Name = "Label1";
            Label1.Size = new System.Drawing.Size(128, 16);
            Label1.TabIndex = 2;
            Label1.Text = "Administrator Name";
            // 
            // Label2
            // 
            Label2.Location = new System.Drawing.Point(208, 72);
            Label2.Name = "Label2";
            Label2.Size = new System.Drawing.Size(144, 16);
            Label2.TabIndex = 3;
            Label2.Text = "Password";
            // 
            // _ServerLocationText
            // 
            _ServerLocationText.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
            _ServerLocationText.Location = new System.Drawing.Point(208, 144);
            _ServerLocationText.MaxLength = 15;
            _ServerLocationText.Name = "_ServerLocationText";
            _ServerLocationText.Size = new System.Drawing.Size(246, 20);
            _ServerLocationText.TabIndex = 2;
            _ServerLocationText.KeyPress += ServerLocationText_KeyPress;
            // 
            // ServerLocationLabel
            // 
            ServerLocationLabel.Location = new System.Drawing.Point(208, 128);
            ServerLocationLabel.Name = "ServerLocationLabel";
            ServerLocationLabel.Size = new System.Drawing.Size(232, 16);
            ServerLocationLabel.TabIndex = 5;
            ServerLocationLabel.Text = "Melveza Server IP Address or Name";
            // 
            // _LoginButton
            // 
            _LoginButton.Location = new System.Drawing.Point(376, 296);
            _LoginButton.Name = "_LoginButton";
            _LoginButton.Size = new System.Drawing.Size(78, 24);
            _LoginButton.TabIndex = 4;
            _LoginButton.Text = "Login";
            _LoginButton.Click += LoginMain_Click;
            // 
            // PictureBox1
            // 
            PictureBox1.Image = (System.Drawing.Image)resources.GetObject("PictureBox1.Image");
            PictureBox1.Location = new System.Drawing.Point(8, 8);
            PictureBox1.Name = "PictureBox1";
            PictureBox1.Size = new System.Drawing.Size(184, 312);
            PictureBox1.TabIndex = 8;
            PictureBox1.TabStop = false;
            // 
            // _Cancel
            // 
            _Cancel.Location = new System.Drawing.Point(208, 296);
            _Cancel.Name = "_Cancel";
            _Cancel.Size = new System.Drawing.Size(80, 24);
            _Cancel.TabIndex = 3;
            _Cancel.Text = "Cancel";
            _Cancel.Click += CancelButton_Click_1;
            // 
            // LogIn
            // 
            AcceptButton = _LoginButton;
            AutoScaleDimensions = new System.Drawing.SizeF(6.0f, 13.0f);
            AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            AutoSize = true;
            AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            ClientSize = new System.Drawing.Size(480, 328);
            ControlBox = false;
            Controls.Add(_Cancel);
            Controls.Add(PictureBox1);
            Controls.Add(_LoginButton);
            Controls.Add(ServerLocationLabel);
            Controls.Add(_ServerLocationText);
            Controls.Add(Label2);
            Controls.Add(Label1);
            Controls.Add(Password);
            Controls.Add(AdminNameText);
            FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            Icon = (System.Drawing.Icon)resources.GetObject("$this.Icon");
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "LogIn";
            StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            Text = "Melveza Management System Login";
            ((System.ComponentModel.ISupportInitialize)PictureBox1).EndInit();
            ResumeLayout(false);
            PerformLayout();
        }

        /// <summary>
        /// Used only for the version query in ServerConnect; being readonly, the same instance
        /// serves every login attempt on this form.
        /// </summary>
        private readonly ServerCommunications s = new ServerCommunications();
        /// <summary>
        /// Public so a caller can set it before the form loads; LogIn_Load copies it into
        /// AdminNameText, replacing the designer's default text.
        /// </summary>
        public string ExternalAdminName = "admin";

        #region LogIn methods

        //Log in to the server

        private void LogIn_Load(object sender, EventArgs e)
        {
            ParameterHandler.CreateDefaultFolder();

            // If the server location has been specifically registered in the registry,
            // don't allow the user to enter a location or port.

            if (Global.ServerRegistered == true)
            {
                // Disabling both controls keeps the stored location on screen but stops the user
                // from changing it.
                ServerLocationText.Enabled = false;
                ServerLocationLabel.Enabled = false;
            }

            // Set defaults on screen

            ParameterHandler.LoadDefaultValues();

            // Set LoginValid to false for the current session of a thread
            Global.LoginValid = false;
            Global.InactivityTimer = 0; // Only needed when clients are logged out due to inactivity timer.

            // An empty stored location falls back to LOCALHOST; the comparison also covers null,
            // since assigning null to a TextBox's Text yields an empty string.
            ServerLocationText.Text = Global.ServerLocation;
            if (ServerLocationText.Text == "")
            {
                ServerLocationText.Text = "LOCALHOST";
            }

            // The title is replaced at run time so it carries the running product version.
            Text = "Melveza Management System (TORRELIO) Login - Version " + Application.ProductVersion.TrimEnd();

            AdminNameText.Text = ExternalAdminName;
        }

        // Save the settings in the form textboxes
        // Connect to the main server for validation and log message

        private void LoginMain_Click(object sender, EventArgs e)
        {
            // The location is stored globally and saved before connecting, so it persists even
            // when the connection attempt fails.
            Global.ServerLocation = ServerLocationText.Text;

            ParameterHandler.SaveParameter("ServerLocation", ServerLocationText.Text);

            ServerConnect();
        }

        //Validate server login

        private void ServerConnect()
        {
            try
            {
                // Only trailing spaces are trimmed from the name and password; leading spaces are
                // sent as typed.
                string sAdminName = AdminNameText.Text.TrimEnd();
                ServerDataAccess sd = new ServerDataAccess();

                // bool.Parse accepts only True or False text in any case, with surrounding
                // whitespace allowed; any other reply throws FormatException, which lands in the
                // catch below and is shown as a connection failure.
                Global.LoginValid = bool.Parse(sd.LookupEncryptedLogin(sAdminName, Password.Text.TrimEnd()));

                // If the login is not valid, stop here.

                if (Global.LoginValid == false)
                {
                    // A rejected password returns with no message and no log entry, leaving the
                    // typed values in place for another try.
                    return;
                }

                // Name parts are looked up by this ID, so they depend on the ID lookup succeeding.
                Global.AdminID = sd.LookupAdminID(sAdminName);

                string sAdminFirstName = sd.LookupAdminFirstName(Global.AdminID);
                string sAdminLastName = sd.LookupAdminLastName(Global.AdminID);

                // The single & evaluates both tests; Lastname and Firstname give "Lastname,
                // Firstname", but if either part is empty the login name is shown in brackets,
                // such as [admin].
                if (!string.IsNullOrEmpty(sAdminLastName) & !string.IsNullOrEmpty(sAdminFirstName))
                {
                    Global.AdminName = sAdminLastName + ", " + sAdminFirstName;
                }
                else
                {
                    Global.AdminName = "[" + AdminNameText.Text.TrimEnd() + "]";
                }

                if (Global.LoginValid == false)
                {
                    // Log that someone tried to access the station using valid credentials but does not have access.

                    sd.Log("Invalid client login attempt. ", "Alarm", 1010, "", "", "", "", "", "", Global.AdminName, "", Global.AdminName, Environment.MachineName.ToString(), "", "", Global.AdminID);

                    Password.Focus();

                    Password.Text = "";

                    return;
                }
                else if (Global.AdminID == "FAILURE")
                {
                    // Log that someone tried to access the station using invalid credentials.

                    sd.Log("Invalid client login attempt. ", "Alarm", 1010, "", "", "", "", "", "", Global.AdminName, "", Global.AdminName, Environment.MachineName.ToString(), "", "", Global.AdminID);

                    // After the alarm entry for an ID of the literal text FAILURE, focus moves to
                    // the password box and it is cleared so the user can retry.
                    Password.Focus();

                    Password.Text = "";

                    return;
                }
                else
                {
                    // We are going to check compatibility of client and server.

                    string CheckVersion = s.SendCommandToServer("124", "", "", "", "", "", "", "", "");

                    // Clean returned value

                    int InStr = CheckVersion.IndexOf(".");
                    int InStr2 = CheckVersion.IndexOf(".", InStr + 1);
                    CheckVersion = CheckVersion.Substring(0, InStr2);

                    // Get our local version

                    InStr = Application.ProductVersion.IndexOf(".");
                    InStr2 = Application.ProductVersion.IndexOf(".", InStr + 1);
                    // Same trimming applied to the client's own ProductVersion, so both sides are
                    // compared as major.minor text.
                    string SV2 = Application.ProductVersion.Substring(0, InStr2);

                    // Now compare

                    if (CheckVersion.IndexOf(SV2) == -1)
                    {
                        // Reached when the server text does not contain the client text; the test
                        // is containment rather than equality, so 3.2 against 3.2 passes. The
                        // message box is modal, and only after it is dismissed is LoginValid
                        // cleared and the application told to exit.
                        Interaction.MsgBox("The version of the TORRELIO server you are trying to connect to is not compatible with this version of the TORRELIO client.  Please update the client and server applications to the latest, similar versions or connect to a server version that is compatible." + Constants.vbCr + Constants.vbCr + "TORRELIO Server Version: " + CheckVersion + Constants.vbCr + "TORRELIO Client Version: " + SV2 + Constants.vbCr + Constants.vbCr + "The TORRELIO client will now close.", MsgBoxStyle.Critical, "Incompatible Versions");
                        Global.LoginValid = false;
                        Application.Exit();
                        return;
                    }

                    // We continue to login

                    ParameterHandler.SaveCurrentValues();

                    // Success path: values saved, the login logged with the resolved name and ID,
                    // the typed login name kept in LastLogin, and the dialog closed with
                    // LoginValid still true.
                    sd.Log("Client logged in. ", "MESSAGE", 1000, "", "", "", "", "", "", Global.AdminName, "", Global.AdminName, Environment.MachineName, "", "", Global.AdminID);

                    Global.LastLogin = AdminNameText.Text;

                    Close();
                }
            }
            catch (Exception)
            {
                // Any failure in lookup, parsing, version trimming or logging ends here; current
                // values are still saved and the form stays open for another attempt.
                ParameterHandler.SaveCurrentValues();
                MessageBox.Show("Cannot connect to server. Please verify the server is running and make sure your firewall settings are compatible.");
            }
        }

        // Cancel

        private void CancelButton_Click_1(object sender, EventArgs e)
        {
            // Clearing LoginValid before closing marks the session as not logged in.
            Global.LoginValid = false;
            Close();
        }

        //Limit user input
        private void ServerLocationText_KeyPress(object sender, KeyPressEventArgs e)
        {
            // Begin by setting defaults

            e.Handled = false;

            // Cancel invalid characters

            int x;

            // KeyChar is converted to its integer character code, and each case compares against
            // such a code.
            x = e.KeyChar;

            // Setting Handled to true discards the keystroke, so the listed punctuation and space
            // are rejected; any key not listed, including letters and Backspace, passes through,
            // and the CharacterCasing setting turns letters to upper case.
            switch (x)
            {
                case 126
                   :
                    {
                        e.Handled = true;
                        break;
                    }

                case 39
                   :
                    {
                        e.Handled = true;
                        break;
                    }

                case 33
                   :
                    {
                        e.Handled = true;
                        break;
                    }

                case 64
             :
                    {
                        e.Handled = true;
                        break;
                    }

                case 35
                 :
                    {
                        e.Handled = true;
                        break;
                    }

                case 36
                :
                    {
                        e.Handled = true;
                        break;
                    }

                case 94:
                    {
                        // ^
                        e.Handled = true;
                        break;
                    }

                case 38
             :
                    {
                        e.Handled = true;
                        break;
                    }

                case 42:
                    {
                        // *
                        e.Handled = true;
                        break;
                    }

                case 40:
                    {
                        // (
                        e.Handled = true;
                        break;
                    }
                case 41:
                    {
                        // )
                        e.Handled = true;
                        break;
                    }
                case 61:
                    {
                        // =
                        e.Handled = true;
                        break;
                    }
                case 43:
                    {
                        // +
                        e.Handled = true;
                        break;
                    }
                case 32:
                    {
                        // Space
                        e.Handled = true;
                        break;
                    }
                case 91:
                    {
                        // [
                        e.Handled = true;
                        break;
                    }
                case 93:
                    {
                        // ]
                        e.Handled = true;
                        break;
                    }
                case 123:
                    {
                        // {
                        e.Handled = true;
                        break;
                    }

                case 125:
                    {
                        // }
                        e.Handled = true;
                        break;
                    }

                case 92
                           :
                    {
                        e.Handled = true;
                        break;
                    }

                case 124
                           :
                    {
                        e.Handled = true;
                        break;
                    }

                case 59
             :
                    {
                        e.Handled = true;
                        break;
                    }

                case 44
                 :
                    {
                        e.Handled = true;
                        break;
                    }

                case 60
                :
                    {
                        e.Handled = true;
                        break;
                    }

                case 62:
                    {
                        // >
                        e.Handled = true;
                        break;
                    }

                case 47:
                    {
                        // /
                        e.Handled = true;
                        break;
                    }

                case 63:
                    {
                        // ?
                        e.Handled = true;
                        break;
                    }

                case 34
             :
                    {
                        e.Handled = true;
                        break;
                    }

                case 58:
                    {
                        // :
                        e.Handled = true;
                        break;
                    }

                // This final group, which includes the digit codes 48 to 57, only breaks, so those
                // keys are accepted just as unlisted keys are.
                case 37:

                case 45:

                case 46:

                case 48:

                case 49:

                case 50:

                case 51:

                case 52:

                case 53:

                case 54:

                case 55:

                case 56:

                case 57:
                    {

                        break;
                    }
            }
        }

        #endregion
    }
}
