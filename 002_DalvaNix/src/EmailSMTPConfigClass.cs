/*
 * Dialog for viewing and editing the SMTP mail settings. On Load it fetches each setting from the
 * server through ServerCommunications and fills the controls. It then enables the user name,
 * password and SSL controls only when authentication is checked, and
 * RequiresAuthentication_CheckedChanged keeps that rule afterwards. OK and Send Test Email check
 * the same fields in the same order and save through ServerDataAccess.SaveSMTPServerInformation.
 * OK then closes, while the test path asks EmailTestSendTo for a recipient and sends a message
 * through ServerDataAccess.SendEmail; Cancel closes without saving.
 */
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace DalvaNix;

public class EmailSMTPConfigClass : Form
{
    private readonly IContainer components;

    private Button _OKButton;

    private TextBox ServerName;

    private Label ServerNameLabel;

    private CheckBox _RequiresAuthentication;

    private Label UserNameLabel;

    private Label PasswordLabel;

    private TextBox Username;

    private TextBox Password;

    private Button _SendTestEmail;

    private Label Label1;

    private TextBox Port;

    private CheckBox EnableSSL;

    private Label Label2;

    private TextBox EmailFrom;

    private Button _Cancel;

    public EmailSMTPConfigClass()
    {
        // Subscribed before InitializeComponent; the handler runs only when the form is about to
        // be shown, after every control exists.
        Load += EmailSMTPConfigClass_Load;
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

    internal Button OKButton
    {
        [MethodImpl(MethodImplOptions.Synchronized)]
        get
        {
            return _OKButton;
        }
        // Moves the Click subscription from the old button to the new one, so replacing the
        // control never leaves OKButton_Click attached twice or attached to a discarded button.
        // The other three properties follow the same pattern for their own handlers.
        [MethodImpl(MethodImplOptions.Synchronized)]
        set
        {
            if (_OKButton != null)
            {
                _OKButton.Click -= OKButton_Click;
            }
            _OKButton = value;
            if (_OKButton != null)
            {
                _OKButton.Click += OKButton_Click;
            }
        }
    }

    internal CheckBox RequiresAuthentication
    {
        [MethodImpl(MethodImplOptions.Synchronized)]
        get
        {
            return _RequiresAuthentication;
        }
        [MethodImpl(MethodImplOptions.Synchronized)]
        set
        {
            if (_RequiresAuthentication != null)
            {
                _RequiresAuthentication.CheckedChanged -= RequiresAuthentication_CheckedChanged;
            }
            _RequiresAuthentication = value;
            if (_RequiresAuthentication != null)
            {
                _RequiresAuthentication.CheckedChanged += RequiresAuthentication_CheckedChanged;
            }
        }
    }

    internal Button SendTestEmail
    {
        [MethodImpl(MethodImplOptions.Synchronized)]
        get
        {
            return _SendTestEmail;
        }
        [MethodImpl(MethodImplOptions.Synchronized)]
        set
        {
            if (_SendTestEmail != null)
            {
                _SendTestEmail.Click -= SendTestEmail_Click;
            }
            _SendTestEmail = value;
            if (_SendTestEmail != null)
            {
                _SendTestEmail.Click += SendTestEmail_Click;
            }
        }
    }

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
                _Cancel.Click -= Cancel_Click;
            }
            _Cancel = value;
            if (_Cancel != null)
            {
                _Cancel.Click += Cancel_Click;
            }
        }
    }

    [DebuggerStepThrough()]
    private void InitializeComponent()
    {
        ComponentResourceManager resources = new ComponentResourceManager(typeof(EmailSMTPConfigClass));
        _OKButton = new Button();
        _OKButton.Click += OKButton_Click;
        _Cancel = new Button();
        _Cancel.Click += Cancel_Click;
        ServerName = new TextBox();
        ServerNameLabel = new Label();
        _RequiresAuthentication = new CheckBox();
        _RequiresAuthentication.CheckedChanged += RequiresAuthentication_CheckedChanged;
        UserNameLabel = new Label();
        PasswordLabel = new Label();
        Username = new TextBox();
        Password = new TextBox();
        _SendTestEmail = new Button();
        _SendTestEmail.Click += SendTestEmail_Click;
        Label1 = new Label();
        Port = new TextBox();
        EnableSSL = new CheckBox();
        Label2 = new Label();
        EmailFrom = new TextBox();
        SuspendLayout();
        _OKButton.Location = new Point(348, 307);
        _OKButton.Name = "_OKButton";
        _OKButton.Size = new Size(80, 24);
        _OKButton.TabIndex = 8;
        _OKButton.Text = "OK";
        _Cancel.Location = new Point(262, 307);
        _Cancel.Name = "_Cancel";
        _Cancel.Size = new Size(80, 24);
        _Cancel.TabIndex = 9;
        _Cancel.Text = "Cancel";
        ServerName.Location = new Point(12, 80);
        ServerName.MaxLength = 500;
        ServerName.Name = "ServerName";
        ServerName.Size = new Size(417, 20);
        ServerName.TabIndex = 2;
        ServerNameLabel.AutoSize = true;
        ServerNameLabel.Location = new Point(9, 64);
        ServerNameLabel.Name = "ServerNameLabel";
        ServerNameLabel.Size = new Size(102, 13);
        ServerNameLabel.TabIndex = 232;
        ServerNameLabel.Text = "SMTP Server Name";
        _RequiresAuthentication.AutoSize = true;
        _RequiresAuthentication.Checked = true;
        _RequiresAuthentication.CheckState = CheckState.Checked;
        _RequiresAuthentication.Location = new Point(15, 167);
        _RequiresAuthentication.Name = "_RequiresAuthentication";
        _RequiresAuthentication.Size = new Size(220, 17);
        _RequiresAuthentication.TabIndex = 3;
        _RequiresAuthentication.Text = "The SMTP server requires authentication";
        _RequiresAuthentication.UseVisualStyleBackColor = true;
        UserNameLabel.AutoSize = true;
        UserNameLabel.Enabled = false;
        UserNameLabel.Location = new Point(12, 202);
        UserNameLabel.Name = "UserNameLabel";
        UserNameLabel.Size = new Size(61, 13);
        UserNameLabel.TabIndex = 234;
        UserNameLabel.Text = "User name:";
        PasswordLabel.AutoSize = true;
        PasswordLabel.Enabled = false;
        PasswordLabel.Location = new Point(15, 236);
        PasswordLabel.Name = "PasswordLabel";
        PasswordLabel.Size = new Size(59, 13);
        PasswordLabel.TabIndex = 235;
        PasswordLabel.Text = "Password: ";
        Username.Enabled = false;
        Username.Location = new Point(76, 199);
        Username.Name = "Username";
        Username.Size = new Size(353, 20);
        Username.TabIndex = 4;
        Password.Enabled = false;
        Password.Location = new Point(76, 233);
        Password.Name = "Password";
        Password.PasswordChar = '*';
        Password.Size = new Size(353, 20);
        Password.TabIndex = 5;
        _SendTestEmail.Location = new Point(14, 307);
        _SendTestEmail.Name = "_SendTestEmail";
        _SendTestEmail.Size = new Size(99, 24);
        _SendTestEmail.TabIndex = 7;
        _SendTestEmail.Text = "Send Test Email";
        Label1.AutoSize = true;
        Label1.Location = new Point(9, 112);
        Label1.Name = "Label1";
        Label1.Size = new Size(59, 13);
        Label1.TabIndex = 236;
        Label1.Text = "SMTP Port";
        Port.Location = new Point(12, 128);
        Port.Name = "Port";
        Port.Size = new Size(99, 20);
        Port.TabIndex = 3;
        Port.Text = "587";
        EnableSSL.AutoSize = true;
        EnableSSL.Enabled = false;
        EnableSSL.Location = new Point(15, 268);
        EnableSSL.Name = "EnableSSL";
        EnableSSL.Size = new Size(419, 17);
        EnableSSL.TabIndex = 6;
        EnableSSL.Text = "Enable Secure Socket Layer (SSL)  (Currently doesn't support Implicit SSL port 465)";
        EnableSSL.UseVisualStyleBackColor = true;
        Label2.AutoSize = true;
        Label2.Location = new Point(9, 16);
        Label2.Name = "Label2";
        Label2.Size = new Size(117, 13);
        Label2.TabIndex = 238;
        Label2.Text = "Sender's Email Address";
        EmailFrom.Location = new Point(12, 32);
        EmailFrom.MaxLength = 500;
        EmailFrom.Name = "EmailFrom";
        EmailFrom.Size = new Size(417, 20);
        EmailFrom.TabIndex = 1;
        AcceptButton = (IButtonControl)_OKButton;
        AutoScaleBaseSize = new Size(5, 13);
        ClientSize = new Size(442, 344);
        ControlBox = false;
        Controls.Add(Label2);
        Controls.Add(EmailFrom);
        Controls.Add(EnableSSL);
        Controls.Add(Port);
        Controls.Add(Label1);
        Controls.Add(_SendTestEmail);
        Controls.Add(Password);
        Controls.Add(Username);
        Controls.Add(PasswordLabel);
        Controls.Add(UserNameLabel);
        Controls.Add(_RequiresAuthentication);
        Controls.Add(ServerNameLabel);
        Controls.Add(ServerName);
        Controls.Add(_Cancel);
        Controls.Add(_OKButton);
        FormBorderStyle = FormBorderStyle.FixedDialog;
        Icon = (Icon)resources.GetObject("$this.Icon");
        Name = "EmailSMTPConfigClass";
        StartPosition = FormStartPosition.CenterScreen;
        Text = "Configure SMTP Mail Server";
        ResumeLayout(false);
        PerformLayout();
    }

    private void EmailSMTPConfigClass_Load(object sender, EventArgs e)
    {
        ServerCommunications srvComm = new();
        // Each call sends a different command code with eight empty arguments, and its trimmed
        // reply fills one control. The order of these calls fixes which reply lands in which
        // control.
        ServerName.Text = srvComm.SendCommandToServer("554", "", "", "", "", "", "", "", "").Trim();
        Username.Text = srvComm.SendCommandToServer("555", "", "", "", "", "", "", "", "").Trim();
        Password.Text = srvComm.SendCommandToServer("556", "", "", "", "", "", "", "", "").Trim();
        // bool.Parse accepts only "True" or "False", in any case and with surrounding whitespace
        // allowed, so any other reply throws FormatException and the later fields stay unfilled.
        // Setting Checked raises CheckedChanged only when the value differs from the designer
        // default of true.
        RequiresAuthentication.Checked = bool.Parse(srvComm.SendCommandToServer("557", "", "", "", "", "", "", "", "").Trim());
        Port.Text = srvComm.SendCommandToServer("558", "", "", "", "", "", "", "", "").Trim();
        EnableSSL.Checked = bool.Parse(srvComm.SendCommandToServer("559", "", "", "", "", "", "", "", "").Trim());
        EmailFrom.Text = srvComm.SendCommandToServer("560", "", "", "", "", "", "", "", "").Trim();
        // Repeats the CheckedChanged logic because a stored true matches the designer default and
        // raises no event. Without this block, the user name and password controls would stay
        // disabled as the designer created them.
        if (RequiresAuthentication.Checked)
        {
            Username.Enabled = true;
            UserNameLabel.Enabled = true;
            Password.Enabled = true;
            PasswordLabel.Enabled = true;
            EnableSSL.Enabled = true;
        }
        else
        {
            Username.Enabled = false;
            UserNameLabel.Enabled = false;
            Password.Enabled = false;
            PasswordLabel.Enabled = false;
            // A stored SSL flag of true is shown unchecked when authentication is off, because SSL
            // is offered only together with authentication.
            EnableSSL.Checked = false;
            EnableSSL.Enabled = false;
        }
    }

    private void Cancel_Click(object sender, EventArgs e)
    {
        // Closes without saving, so edits made since Load are discarded.
        Close();
    }

    /// <summary>
    /// Runs on every toggle, including one caused by Load. Unchecking also clears EnableSSL so it
    /// cannot stay set while it is disabled.
    /// </summary>
    private void RequiresAuthentication_CheckedChanged(object sender, EventArgs e)
    {
        if (RequiresAuthentication.Checked)
        {
            Username.Enabled = true;
            UserNameLabel.Enabled = true;
            Password.Enabled = true;
            PasswordLabel.Enabled = true;
            EnableSSL.Enabled = true;
        }
        else
        {
            Username.Enabled = false;
            UserNameLabel.Enabled = false;
            Password.Enabled = false;
            PasswordLabel.Enabled = false;
            EnableSSL.Checked = false;
            EnableSSL.Enabled = false;
        }
    }

    private void OKButton_Click(object sender, EventArgs e)
    {
        ServerDataAccess ServDat = new();
        // Checks run in this order: server name, port, then credentials. The first failure shows
        // its message, and nothing is saved or closed; values of only whitespace count as blank.
        if (string.IsNullOrWhiteSpace(ServerName.Text))
        {
            Interaction.MsgBox("The Server Name can not be blank.  Please provide a name for the SMTP mail server.", MsgBoxStyle.Critical, "Specify Name for SMTP Server");
        }
        else if (string.IsNullOrWhiteSpace(Port.Text))
        {
            Interaction.MsgBox("The Port can not be blank.  Please provide a port number for the SMTP mail server.  This number usually is '25'.", MsgBoxStyle.Critical, "Specify Name for SMTP Server");
        }
        else
        {
            if (RequiresAuthentication.Checked)
            {
                if (string.IsNullOrWhiteSpace(Username.Text))
                {
                    Interaction.MsgBox("The User Name can not be blank if your SMTP server requires authentication.  Please specify a user name.", MsgBoxStyle.Critical, "Specify User Name");
                    return;
                }
                if (string.IsNullOrWhiteSpace(Password.Text))
                {
                    Interaction.MsgBox("The Password can not be blank if your SMTP server requires authentication.  Please specify a password.", MsgBoxStyle.Critical, "Specify Password");
                    return;
                }
            }
            // Without authentication, empty strings replace any user name and password still typed
            // in the disabled boxes, so those values are not stored.
            if (!RequiresAuthentication.Checked)
            {
                // Conversions.ToBoolean turns the CheckState enum into true for Checked (1) or
                // Indeterminate (2) and false for Unchecked (0).
                ServDat.SaveSMTPServerInformation(ServerName.Text.Trim(), false, "", "", Port.Text.Trim(), Conversions.ToBoolean(EnableSSL.CheckState), EmailFrom.Text.Trim());
            }
            else
            {
                ServDat.SaveSMTPServerInformation(ServerName.Text.Trim(), true, Username.Text.Trim(), Password.Text.Trim(), Port.Text.Trim(), Conversions.ToBoolean(EnableSSL.CheckState), EmailFrom.Text.Trim());
            }
            // Reached only after a save; any failed check leaves the dialog open.
            Close();
        }
    }

    private void SendTestEmail_Click(object sender, EventArgs e)
    {
        ServerDataAccess ServDat = new();
        if (string.IsNullOrWhiteSpace(ServerName.Text))
        {
            Interaction.MsgBox("The Server Name can not be blank.  Please provide a name for the SMTP mail server.", MsgBoxStyle.Critical, "Specify Name for SMTP Server");
        }
        else
        {
            if (string.IsNullOrWhiteSpace(Port.Text))
            {
                Interaction.MsgBox("The Port can not be blank.  Please provide a port number for the SMTP mail server.  This number usually is '25'.", MsgBoxStyle.Critical, "Specify Name for SMTP Server");
                return;
            }
            if (RequiresAuthentication.Checked)
            {
                if (string.IsNullOrWhiteSpace(Username.Text))
                {
                    Interaction.MsgBox("The User Name can not be blank if your SMTP server requires authentication.  Please specify a user name.", MsgBoxStyle.Critical, "Specify User Name");
                    return;
                }
                if (string.IsNullOrWhiteSpace(Password.Text))
                {
                    Interaction.MsgBox("The Password can not be blank if your SMTP server requires authentication.  Please specify a password.", MsgBoxStyle.Critical, "Specify Password");
                    return;
                }
            }
            // The settings are saved before a recipient is asked for, so they stay saved even when
            // that dialog is cancelled.
            if (!RequiresAuthentication.Checked)
            {
                ServDat.SaveSMTPServerInformation(ServerName.Text.Trim(), false, "", "", Port.Text.Trim(), Conversions.ToBoolean(EnableSSL.CheckState), EmailFrom.Text.Trim());
            }
            else
            {
                ServDat.SaveSMTPServerInformation(ServerName.Text.Trim(), true, Username.Text.Trim(), Password.Text.Trim(), Port.Text.Trim(), Conversions.ToBoolean(EnableSSL.CheckState), EmailFrom.Text.Trim());
            }
            // The recipient dialog reports its outcome through ButtonClicked as "OK" or "Cancel".
            EmailTestSendTo EmailSendTo = new();
            EmailSendTo.ShowDialog();
            string SendReturn;
            // Stays empty if ButtonClicked is neither value, and the message box below then shows
            // empty text.
            SendReturn = "";
            if (EmailSendTo.ButtonClicked == "Cancel")
            {
                return;
            }
            if (EmailSendTo.ButtonClicked == "OK")
            {
                // The chosen address is passed in two argument positions, and the string SendEmail
                // returns is shown as the delivery result.
                SendReturn = ServDat.SendEmail("Test Email", "If you can read this email in your mail box, then your SMTP server settings are valid!\r\r- Melveza " + "Management System Enterprise", EmailSendTo.EmailAddress, EmailSendTo.EmailAddress, "");
            }
            Interaction.MsgBox(SendReturn, MsgBoxStyle.Information, "Email Delivery");
        }
    }
}
