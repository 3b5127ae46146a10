/*
 * Dialog that creates an email trigger for one card. Load checks that cards exist and fills the
 * drop-down with card IDs from the Cards table. The recipient box enables Create only while its
 * text contains "@". Create passes the selected card ID, the recipient, the comments and
 * Global.AdminID to ServerDataAccess.AddCardIDEmailTrigger, then closes. CardsDataset is shared by
 * BuildIDComboBox and OKButton_Click, and its row order must match the order of the drop-down
 * items.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic;

namespace DalvaNix;

public class EmailTriggerByIDClass : Form
{
    private TextBox _RecipientsEmailAddress;

    private Label Label2;

    private TextBox EmailComments;

    private Label Label3;

    /// <summary>
    /// Holds the Cards query result. Row N backs drop-down item N, which OKButton_Click relies on
    /// to look up the card ID.
    /// </summary>
    private DataSet CardsDataset = new();

    private readonly IContainer components;

    private Button _OKButton;

    private Label Label1;

    private ComboBox IDComboBox;

    private Button _Cancel;

    public EmailTriggerByIDClass()
    {
        Load += EmailTriggerByIDClass_Load;
        InitializeComponent();
    }

    internal TextBox RecipientsEmailAddress
    {
        [MethodImpl(MethodImplOptions.Synchronized)]
        get
        {
            return _RecipientsEmailAddress;
        }
        [MethodImpl(MethodImplOptions.Synchronized)]
        set
        {
            if (_RecipientsEmailAddress != null)
            {
                _RecipientsEmailAddress.TextChanged -= RecipientsEmailAddress_TextChanged;
            }
            _RecipientsEmailAddress = value;
            if (_RecipientsEmailAddress != null)
            {
                _RecipientsEmailAddress.TextChanged += RecipientsEmailAddress_TextChanged;
            }
        }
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
                _Cancel.Click -= CancelButton_Click;
            }
            _Cancel = value;
            if (_Cancel != null)
            {
                _Cancel.Click += CancelButton_Click;
            }
        }
    }

    [DebuggerStepThrough()]
    private void InitializeComponent()
    {
        ComponentResourceManager resources = new ComponentResourceManager(typeof(EmailTriggerByIDClass));
        _OKButton = new Button();
        _OKButton.Click += OKButton_Click;
        Label1 = new Label();
        IDComboBox = new ComboBox();
        _Cancel = new Button();
        _Cancel.Click += CancelButton_Click;
        _RecipientsEmailAddress = new TextBox();
        _RecipientsEmailAddress.TextChanged += RecipientsEmailAddress_TextChanged;
        Label2 = new Label();
        EmailComments = new TextBox();
        Label3 = new Label();
        SuspendLayout();
        _OKButton.Enabled = false;
        _OKButton.Location = new Point(344, 240);
        _OKButton.Name = "_OKButton";
        _OKButton.Size = new Size(80, 24);
        _OKButton.TabIndex = 4;
        _OKButton.Text = "Create";
        Label1.Location = new Point(16, 8);
        Label1.Name = "Label1";
        Label1.Size = new Size(216, 16);
        Label1.TabIndex = 12;
        Label1.Text = "Card ID:";
        IDComboBox.DropDownStyle = ComboBoxStyle.DropDownList;
        IDComboBox.Location = new Point(16, 24);
        IDComboBox.MaxDropDownItems = 40;
        IDComboBox.Name = "IDComboBox";
        IDComboBox.Size = new Size(408, 21);
        IDComboBox.TabIndex = 1;
        _Cancel.Location = new Point(258, 240);
        _Cancel.Name = "_Cancel";
        _Cancel.Size = new Size(80, 24);
        _Cancel.TabIndex = 5;
        _Cancel.Text = "Cancel";
        _RecipientsEmailAddress.Location = new Point(16, 70);
        _RecipientsEmailAddress.Name = "_RecipientsEmailAddress";
        _RecipientsEmailAddress.Size = new Size(407, 20);
        _RecipientsEmailAddress.TabIndex = 2;
        Label2.AutoSize = true;
        Label2.Location = new Point(16, 54);
        Label2.Name = "Label2";
        Label2.Size = new Size(131, 13);
        Label2.TabIndex = 232;
        Label2.Text = "Recipient's Email Address:";
        EmailComments.Location = new Point(16, 114);
        EmailComments.MaxLength = 5000;
        EmailComments.Multiline = true;
        EmailComments.Name = "EmailComments";
        EmailComments.Size = new Size(406, 110);
        EmailComments.TabIndex = 3;
        Label3.AutoSize = true;
        Label3.Location = new Point(16, 98);
        Label3.Name = "Label3";
        Label3.Size = new Size(87, 13);
        Label3.TabIndex = 237;
        Label3.Text = "Email Comments:";
        AcceptButton = (IButtonControl)_OKButton;
        AutoScaleBaseSize = new Size(5, 13);
        ClientSize = new Size(438, 273);
        ControlBox = false;
        Controls.Add(EmailComments);
        Controls.Add(Label3);
        Controls.Add(Label2);
        Controls.Add(_RecipientsEmailAddress);
        Controls.Add(_Cancel);
        Controls.Add(IDComboBox);
        Controls.Add(Label1);
        Controls.Add(_OKButton);
        FormBorderStyle = FormBorderStyle.FixedDialog;
        Icon = (Icon)resources.GetObject("$this.Icon");
        Name = "EmailTriggerByIDClass";
        StartPosition = FormStartPosition.CenterScreen;
        Text = "Create Email Trigger by Card ID";
        ResumeLayout(false);
        PerformLayout();
    }

    private void OKButton_Click(object sender, EventArgs e)
    {
        ServerDataAccess ServDat = new();
        // Reads the ID from the dataset row at the selected index, not from the item text.
        // SelectedIndex is at least 0 whenever the list has items, because BuildIDComboBox selects
        // the first one and the DropDownList style allows no free text.
        ServDat.AddCardIDEmailTrigger(CardsDataset.Tables["Cards"].Rows[IDComboBox.SelectedIndex]["CardID"].ToString().Trim(), RecipientsEmailAddress.Text.Trim(), EmailComments.Text.Trim(), Global.AdminID);
        Close();
    }

    private void CancelButton_Click(object sender, EventArgs e)
    {
        Close();
    }

    private void EmailTriggerByIDClass_Load(object sender, EventArgs e)
    {
        ServerDataAccess ServDat = new();
        if (ServDat.NumberOfCards() == 0)
        {
            Interaction.MsgBox("You can not set up a trigger by card because there are no cards in the system.\rPlease try again once cards are present in the database.", MsgBoxStyle.Critical, "No Cards In Database");
            Close();
        }
        BuildIDComboBox();
        EmailComments.Text = "";
    }

    public void BuildIDComboBox()
    {
        IDComboBox.Items.Clear();
        ServerDataAccess ServDat = new();
        CardsDataset.Clear();
        // Replaces the dataset, then adds each row's trimmed CardID in row order, which keeps item
        // indexes equal to row indexes. For CardIDs A, B, C, item 1 is B and maps to Rows[1].
        CardsDataset = ServDat.RetrieveCustomDataset("SELECT CardID FROM Cards ORDER BY CardID", "Cards");
        int loopTo = CardsDataset.Tables["Cards"].Rows.Count - 1;
        for (int I = 0; I <= loopTo; I++)
        {
            string IDTemp = CardsDataset.Tables["Cards"].Rows[I]["CardID"].ToString().Trim();
            _ = IDComboBox.Items.Add(IDTemp);
        }
        // An empty result leaves nothing selected, with SelectedIndex at -1.
        if (IDComboBox.Items.Count > 0)
        {
            IDComboBox.SelectedIndex = 0;
        }
    }

    private void RecipientsEmailAddress_TextChanged(object sender, EventArgs e)
    {
        // Checks only that "@" is present: "a@b" enables Create and "ab" disables it. Create
        // starts disabled in the designer, so an empty address cannot be submitted.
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
