/*
 * Maintains cardholder records and their access cards. It browses a DataSet of all cardholders,
 * edits, adds or deletes one, and can take a webcam still as the photo. In browse mode the
 * controls are data-bound, and the BindingContext position for "Cardholders" picks the row shown.
 * Edit and New drop the bindings and fill or clear the controls by hand; Save writes them through
 * ServerDataAccess, reloads the DataSet and rebinds at the saved row. Card edits sit in CardLevels
 * until Save replaces the stored cards, while ModifiedIDs and CardsToMove queue partial-sync IDs
 * and card moves. Toolbar actions are picked by button index.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.ComponentModel;
using System.Data;
using System.Data.SqlClient;
using System.Diagnostics;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Cryptography = TORRELIOServer.Cryptography;

namespace DalvaNix
{
    /// <summary>
    /// Save does not write into CardholdersDataset. It sends the control values through
    /// ServerDataAccess and then replaces the whole set with a fresh copy, so the record on screen
    /// is tracked by binding position and found again by its ID after each reload.
    /// </summary>
    [DesignerGenerated]
    internal class CardholdersForm : Form
    {
        /// <summary>
        /// Used only when the form closes, to send one command to the server if ChangesMade was set
        /// by pressing Save or Delete.
        /// </summary>
        private ServerCommunications s = new ServerCommunications();

        /// <summary>
        /// Working copy of the shown cardholder's cards, one row per card in a table named "Cards"
        /// whose columns are all strings (see CreateEmptyCardLevels). FillCardLevels reloads it
        /// from the server on navigation, Edit and Cancel, and the card handlers edit its rows in
        /// place. Save deletes the cardholder's stored cards and writes this table back whole.
        /// </summary>
        private DataSet CardLevels = new DataSet();

        /// <summary>
        /// All cardholder rows, table "Cardholders", as returned by
        /// RetrieveEntireCardholdersDataset. Save, Delete and Refresh replace the instance, so the
        /// bindings are cleared first and added again afterwards against the new set. A row index
        /// taken before a reload may name a different cardholder after it.
        /// </summary>
        private DataSet CardholdersDataset = new DataSet();

        /// <summary>
        /// Trimmed number of the card shown in the properties panel, set when a card is selected or
        /// Edit starts. MoveButton_Click hands it to the move dialog, and the selection handler
        /// finds the card's CardLevels row with it.
        /// </summary>
        private string CardNumberInUse;

        /// <summary>
        /// Card IDs whose settings changed during the current Edit or New. AddCardIDToModifiedList
        /// keeps them unique, and they are reset to empty when either mode starts. Save in edit
        /// mode turns them into a "Cards" table with a CardID column for SavePartialSyncIDs. IDs
        /// longer than the devices' formatted length are not added, because those need a full sync
        /// instead.
        /// </summary>
        private string[] ModifiedIDs = Array.Empty<string>();

        /// <summary>
        /// Moves picked with the Move button during an edit, one row per card holding CardID and
        /// the target CardholderID. It has no table until CreateCardsToMoveDataset runs at the
        /// start of Edit, and MoveAllSelectedCards applies the rows during Save.
        /// </summary>
        private DataSet CardsToMove = new DataSet();

        /// <summary>
        /// Window style flags combined with | when PreviewVideo creates the capture window, making
        /// it a visible child drawn inside the PictureBox.
        /// </summary>
        private const int WS_CHILD = 1073741824;

        private const int WS_VISIBLE = 268435456;

        /// <summary>
        /// Window message identifiers that PreviewVideo, CaptureImage and StopPreviewWindow send to
        /// the capture window through SendMessage: connect and disconnect the driver, copy a frame,
        /// and set scaling, preview rate and preview on.
        /// </summary>
        private const short WM_CAP_DRIVER_CONNECT = 1034;

        private const short WM_CAP_DRIVER_DISCONNECT = 1035;

        private const short WM_CAP_EDIT_COPY = 1054;

        private const short WM_CAP_SET_SCALE = 1077;

        private const short WM_CAP_SET_PREVIEWRATE = 1076;

        private const short WM_CAP_SET_PREVIEW = 1074;

        /// <summary>
        /// Flags for SetWindowPos in PreviewVideo. With both set only the width and height change,
        /// so the window stays at the PictureBox's top-left corner.
        /// </summary>
        private const short SWP_NOMOVE = 2;

        private const short SWP_NOZORDER = 4;

        /// <summary>
        /// Passed as the insert-after window to SetWindowPos. SWP_NOZORDER makes Windows ignore
        /// that argument, so the capture window's z-order is left as it was.
        /// </summary>
        private const int HWND_BOTTOM = 1;

        /// <summary>
        /// Index of the capture driver in use, taken from the selected row of lstVideoSources when
        /// Preview is pressed, or -1 if nothing is selected. It is also the driver number sent with
        /// the connect and disconnect messages.
        /// </summary>
        private int VideoSource;
        /// <summary>
        /// Handle of the capture window made by PreviewVideo. It is kept so CaptureImage can ask
        /// the window for a frame and StopPreviewWindow can disconnect and destroy it; it holds 0
        /// until the first preview.
        /// </summary>
        private int hWnd;

        /// <summary>
        /// 1 while editing an existing record, 2 while creating a new one. The Edit and New toolbar
        /// cases set it, and Save and CheckInputBeforeSaving read it to choose the update or insert
        /// path and the password rule. It starts at 0 and is not cleared after a save.
        /// </summary>
        private int EditMode;

        /// <summary>
        /// True when the record being edited was already an administrator when Edit began; Cancel
        /// and a successful edit save reset it. CheckInputBeforeSaving uses it to keep the last
        /// administrator from being demoted and to skip password confirmation for existing
        /// administrators.
        /// </summary>
        private bool UserIsAdmin;

        /// <summary>
        /// Mirrors whether LockControls or UnLockControls ran last. The card selection code enables
        /// MoveButton only while this is false.
        /// </summary>
        private bool ControlsLocked;

        private ToolBarButton RefreshButton;

        private ToolBarButton ToolBarButton7;
        /// <summary>
        /// Read-only and bound to the ID column in browse mode. CheckInputBeforeSaving passes its
        /// text to the admin-login uniqueness check, and Edit and New grey it out while the record
        /// is open.
        /// </summary>
        private TextBox CardHolderIDText;

        private Label IDLabel;
        private Button _btnClear;
        private Button _btnCancel;
        private Button _btnPreview;
        private Button _btnCapturePhoto;
        private ListBox lstVideoSources;

        private Label PictureSourceLabel;

        private PictureBox PictureBox1;

        private DateTimePicker _ExpirationDatePicker;
        private CheckBox _CardExpires;

        private ToolTip ExpirationDateToolTip;
        /// <summary>
        /// Second password box. Whenever CheckInputBeforeSaving asks for confirmation, its text
        /// must match AdminPassword and be at least four characters long. It is cleared after each
        /// successful save.
        /// </summary>
        private TextBox AdminPasswordVerification;

        private Label AdminPWordLabelV;
        private Label Label8;

        /// <summary>
        /// Set by any change to AdminPassword's text, including clearing a non-empty box from code,
        /// and reset after a successful save. It makes an empty password an error in edit mode,
        /// forces the confirmation check, and is passed to UpdateCardholderInformation.
        /// </summary>
        private bool ChangePasswordForAdmin;

        /// <summary>
        /// The panic set and reset checkboxes exclude each other: checking one disables the other
        /// and the expiry and access-level controls. Both write their state into the current card's
        /// CardLevels row.
        /// </summary>
        private CheckBox PanicSetCardChkBox;

        private CheckBox PanicResetCardChkbox;

        /// <summary>
        /// Set when Save or Delete is pressed, even if validation fails or the delete is declined.
        /// The FormClosed handler then notifies the server.
        /// </summary>
        private bool ChangesMade;

        /// <summary>
        /// Owns the ImageList and the expiration ToolTip created in InitializeComponent and is
        /// disposed with the form in Dispose.
        /// </summary>
        private IContainer components;
        private TabControl _TabControl1;
        private ToolBar _ToolBar1;
        private ToolBarButton NewButton;
        private ToolBarButton EditButton;
        private ToolBarButton SaveButton;
        private ToolBarButton DeleteButton;
        private ToolBarButton ToolBarButton1;
        private ToolBarButton ToolBarButton2;
        private ToolBarButton ToolBarButton3;
        private ToolBarButton SearchButton;
        private ToolBarButton ToolBarButton4;
        private ImageList ImageList1;
        private ToolBarButton Cancel;
        private TabPage TabCards;
        private TabPage TabProfile;
        private TabPage TabNotes;
        private TabPage TabAdmin;
        private CheckBox _AdminCheck;
        private Label AdminLoginName;
        private GroupBox GroupBox2;
        private GroupBox GroupBox3;
        private ToolBarButton BulkEnroll;
        private ToolBarButton ToolBarButton5;
        private Label Label5;
        private Label ActivationDateText;
        private ToolBarButton PreviousButton;
        private ToolBarButton NextButton;
        private ToolBarButton ToolBarButton6;
        private Label _Data1Label;
        private Label _Data2Label;
        private Label _Data4Label;
        private Label _Data3Label;
        private Label _Data6Label;
        private Label _Data5Label;
        private Label _Data8Label;
        private Label _Data7Label;
        private Label _Data12Label;
        private Label _Data11Label;
        private Label _Data10Label;
        private Label _Data9Label;
        private Label _Data14Label;
        private Label _Data13Label;
        private TabPage TabData;
        private GroupBox MiscBox;
        private GroupBox NotesBox;
        private GroupBox GroupBox4;
        private Label CountryLabel;
        private Label City;
        private Label Address2;
        private Label Address1;
        private Label StateLabel;
        private Label ZipLabel;
        private Label WebLabel;
        private Label EmailLabel;
        private Label FaxLabel;
        private Label Phone2;
        private Label Phone1;
        private TextBox CountryText;
        private TextBox CityText;
        private TextBox Address2Text;
        private TextBox Address1Text;
        private TextBox StateText;
        private TextBox ZipText;
        private Label PositionLabel;
        private Label CompanyNameLabel;
        private ToolBarButton CloseButtonMenu;
        private TextBox Initial;
        private Label FirstNameLabel;
        private Label InitialLabel;
        private Label PhoneMobile;
        private TextBox Phone2Text;
        private TextBox Phone1Text;
        private TextBox PhoneCellText;
        private TextBox PositionText;
        private TextBox CompanyText;
        private TextBox WebText;
        private TextBox EmailText;
        private TextBox FaxText;
        private TextBox _AdminPassword;
        private Label AdminPWordLabel;
        private TextBox AdminLogin;
        private Label DepartmentLabel;
        private TextBox DepartmentText;
        private TextBox Data14Text;
        private TextBox Data13Text;
        private TextBox Data12Text;
        private TextBox Data11Text;
        private TextBox Data10Text;
        private TextBox Data9Text;
        private TextBox Data8Text;
        private TextBox Data7Text;
        private TextBox Data6Text;
        private TextBox Data5Text;
        private TextBox Data4Text;
        private TextBox Data3Text;
        private TextBox Data2Text;
        private TextBox Data1Text;
        private RichTextBox NotesText;
        /// <summary>
        /// Drop-down of full names shown in browse mode in place of LastNameTextBox. Picking an
        /// entry moves the binding position, which changes the cardholder on display.
        /// </summary>
        private ComboBox _LastNameBox;
        private Label LastNameLabel;
        /// <summary>
        /// Plain last-name box used during Edit and New. Browse mode hides it and shows LastNameBox
        /// instead, and Save reads the last name from here.
        /// </summary>
        private TextBox LastNameTextBox;
        private TextBox FirstName;
        /// <summary>
        /// Card IDs of the shown cardholder, rebuilt from CardLevels by PopulateCardListBox.
        /// Selecting one loads that card's row into the properties panel.
        /// </summary>
        private ListBox _CardListBox;
        private Button _RemoveButton;
        private Button _AddButton;
        private Button _BulkEnrollButton;
        private OpenFileDialog OpenFileDialog1;
        /// <summary>
        /// Read-only display of the selected card ID. The card handlers find the CardLevels row
        /// from its trimmed text, so it has to match the selected list item.
        /// </summary>
        private TextBox CardNumber;
        /// <summary>
        /// Items are "No Access" followed by "ID - Name" strings. The selection handler stores only
        /// the text before the first space as the card's level.
        /// </summary>
        private ComboBox _AccessLevelsCombo;
        /// <summary>
        /// Fixed list of status names from PopulateStatusCombo. The chosen text is copied straight
        /// into the card's Status column.
        /// </summary>
        private ComboBox _StatusCombo;
        private Label CardNumberText;
        /// <summary>
        /// Shows the date LookupCardActivationDate returns for the selected card. While it shows
        /// "Not Saved to Database." the Move button stays off, because the card is not stored yet.
        /// </summary>
        private TextBox ActivationDate;
        private GroupBox CardPropertiesBox;
        private Label StatusText;
        /// <summary>
        /// Enabled only in edit mode and only for a card that is already stored. A move is recorded
        /// in CardsToMove and carried out on Save.
        /// </summary>
        private Button _MoveButton;

        /// <summary>
        /// Load and MouseMove are hooked before InitializeComponent builds the controls; neither
        /// event fires until the form is shown. The constructor then turns off Cancel (index 3) and
        /// Save (index 4), so the first view is browse mode.
        /// </summary>
        public CardholdersForm()
        {
            Load += CardholdersForm_Load;
            MouseMove += CardholdersForm_MouseMove;
            InitializeComponent();
            MakePanicCardsTooltip();
            ToolBar1.Buttons[3].Enabled = false;
            ToolBar1.Buttons[4].Enabled = false;
        }

        /// <summary>
        /// Every wrapped control property follows one pattern. The setter unhooks this form's
        /// handler from the control it held and hooks it to the new one, so swapping a control
        /// never leaves the handler on the old control or attaches it twice. InitializeComponent
        /// assigns the backing fields and wires handlers itself, so these setters only matter when
        /// code assigns the property later.
        /// </summary>
        internal Button BtnClear { [MethodImpl(MethodImplOptions.Synchronized)] get => _btnClear; [MethodImpl(MethodImplOptions.Synchronized)] set { if (_btnClear != null) _btnClear.Click -= BtnClear_Click; _btnClear = value; if (_btnClear != null) _btnClear.Click += BtnClear_Click; } }

        internal Button BtnCancel { [MethodImpl(MethodImplOptions.Synchronized)] get => _btnCancel; [MethodImpl(MethodImplOptions.Synchronized)] set { if (_btnCancel != null) _btnCancel.Click -= BtnCancel_Click; _btnCancel = value; if (_btnCancel != null) _btnCancel.Click += BtnCancel_Click; } }

        internal Button BtnPreview { [MethodImpl(MethodImplOptions.Synchronized)] get => _btnPreview; [MethodImpl(MethodImplOptions.Synchronized)] set { if (_btnPreview != null) _btnPreview.Click -= BtnPreview_Click; _btnPreview = value; if (_btnPreview != null) _btnPreview.Click += BtnPreview_Click; } }

        internal Button BtnCapturePhoto { [MethodImpl(MethodImplOptions.Synchronized)] get => _btnCapturePhoto; [MethodImpl(MethodImplOptions.Synchronized)] set { if (_btnCapturePhoto != null) _btnCapturePhoto.Click -= BtnCapturePhoto_Click; _btnCapturePhoto = value; if (_btnCapturePhoto != null) _btnCapturePhoto.Click += BtnCapturePhoto_Click; } }

        /// <summary>
        /// Two handlers split the work. ValueChanged writes the picked date into the card's row,
        /// and CloseUp, raised when the user closes the calendar, queues the card for partial sync.
        /// </summary>
        internal DateTimePicker ExpirationDatePicker { [MethodImpl(MethodImplOptions.Synchronized)] get => _ExpirationDatePicker; [MethodImpl(MethodImplOptions.Synchronized)] set { if (_ExpirationDatePicker != null) { _ExpirationDatePicker.CloseUp -= ExpirationDatePicker_CloseUp; _ExpirationDatePicker.ValueChanged -= ExpirationDatePicker_ValueChanged; } _ExpirationDatePicker = value; if (_ExpirationDatePicker != null) { _ExpirationDatePicker.CloseUp += ExpirationDatePicker_CloseUp; _ExpirationDatePicker.ValueChanged += ExpirationDatePicker_ValueChanged; } } }

        /// <summary>
        /// CheckedChanged stores the expiry flag in the card's row and enables the date picker,
        /// while Click queues the card for partial sync. Both can queue the same ID, and
        /// AddCardIDToModifiedList keeps it once.
        /// </summary>
        internal CheckBox CardExpires { [MethodImpl(MethodImplOptions.Synchronized)] get => _CardExpires; [MethodImpl(MethodImplOptions.Synchronized)] set { if (_CardExpires != null) { _CardExpires.CheckedChanged -= CardExpires_CheckedChanged; _CardExpires.Click -= CardExpires_Click; } _CardExpires = value; if (_CardExpires != null) { _CardExpires.CheckedChanged += CardExpires_CheckedChanged; _CardExpires.Click += CardExpires_Click; } } }

        /// <summary>
        /// Disposes the component container, which holds the image list and the tooltip, before the
        /// base form disposes its controls.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }

            base.Dispose(disposing);
        }
        /// <summary>
        /// The tab control's MouseMove is hooked separately because moving the mouse over a child
        /// control does not raise the form's own MouseMove. Each large child therefore resets the
        /// inactivity counter itself.
        /// </summary>
        internal TabControl TabControl1
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _TabControl1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_TabControl1 != null)
                {
                    _TabControl1.MouseMove -= TabControl1_MouseMove;
                }

                _TabControl1 = value;
                if (_TabControl1 != null)
                {
                    _TabControl1.MouseMove += TabControl1_MouseMove;
                }
            }
        }

        /// <summary>
        /// ButtonClick drives every toolbar action through ToolBar1_ButtonClick. MouseMove resets
        /// the inactivity counter like the form's and the tab control's handlers.
        /// </summary>
        internal ToolBar ToolBar1
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _ToolBar1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_ToolBar1 != null)
                {
                    _ToolBar1.ButtonClick -= ToolBar1_ButtonClick;
                    _ToolBar1.MouseMove -= ToolBar1_MouseMove;
                }

                _ToolBar1 = value;
                if (_ToolBar1 != null)
                {
                    _ToolBar1.ButtonClick += ToolBar1_ButtonClick;
                    _ToolBar1.MouseMove += ToolBar1_MouseMove;
                }
            }
        }

        /// <summary>
        /// CheckedChanged turns the administrator login and password fields on or off to follow the
        /// check box.
        /// </summary>
        internal CheckBox AdminCheck
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _AdminCheck;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_AdminCheck != null)
                {
                    _AdminCheck.CheckedChanged -= AdminCheck_CheckedChanged;
                }

                _AdminCheck = value;
                if (_AdminCheck != null)
                {
                    _AdminCheck.CheckedChanged += AdminCheck_CheckedChanged;
                }
            }
        }

        /// <summary>
        /// All fourteen DataNLabel properties hook Click to a handler that opens the rename dialog
        /// for that custom field and then reloads every label's text.
        /// </summary>
        internal Label Data1Label
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Data1Label;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Data1Label != null)
                {
                    _Data1Label.Click -= Data1Label_Click;
                }

                _Data1Label = value;
                if (_Data1Label != null)
                {
                    _Data1Label.Click += Data1Label_Click;
                }
            }
        }

        internal Label Data2Label
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Data2Label;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Data2Label != null)
                {
                    _Data2Label.Click -= Data2Label_Click;
                }

                _Data2Label = value;
                if (_Data2Label != null)
                {
                    _Data2Label.Click += Data2Label_Click;
                }
            }
        }

        internal Label Data4Label
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Data4Label;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Data4Label != null)
                {
                    _Data4Label.Click -= Data4Label_Click;
                }

                _Data4Label = value;
                if (_Data4Label != null)
                {
                    _Data4Label.Click += Data4Label_Click;
                }
            }
        }

        internal Label Data3Label
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Data3Label;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Data3Label != null)
                {
                    _Data3Label.Click -= Data3Label_Click;
                }

                _Data3Label = value;
                if (_Data3Label != null)
                {
                    _Data3Label.Click += Data3Label_Click;
                }
            }
        }

        internal Label Data6Label
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Data6Label;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Data6Label != null)
                {
                    _Data6Label.Click -= Data6Label_Click;
                }

                _Data6Label = value;
                if (_Data6Label != null)
                {
                    _Data6Label.Click += Data6Label_Click;
                }
            }
        }

        internal Label Data5Label
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Data5Label;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Data5Label != null)
                {
                    _Data5Label.Click -= Data5Label_Click;
                }

                _Data5Label = value;
                if (_Data5Label != null)
                {
                    _Data5Label.Click += Data5Label_Click;
                }
            }
        }

        internal Label Data8Label
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Data8Label;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Data8Label != null)
                {
                    _Data8Label.Click -= Data8Label_Click;
                }

                _Data8Label = value;
                if (_Data8Label != null)
                {
                    _Data8Label.Click += Data8Label_Click;
                }
            }
        }

        internal Label Data7Label
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Data7Label;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Data7Label != null)
                {
                    _Data7Label.Click -= Data7Label_Click;
                }

                _Data7Label = value;
                if (_Data7Label != null)
                {
                    _Data7Label.Click += Data7Label_Click;
                }
            }
        }

        internal Label Data12Label
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Data12Label;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Data12Label != null)
                {
                    _Data12Label.Click -= Data12Label_Click;
                }

                _Data12Label = value;
                if (_Data12Label != null)
                {
                    _Data12Label.Click += Data12Label_Click;
                }
            }
        }

        internal Label Data11Label
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Data11Label;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Data11Label != null)
                {
                    _Data11Label.Click -= Data11Label_Click;
                }

                _Data11Label = value;
                if (_Data11Label != null)
                {
                    _Data11Label.Click += Data11Label_Click;
                }
            }
        }

        internal Label Data10Label
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Data10Label;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Data10Label != null)
                {
                    _Data10Label.Click -= Data10Label_Click;
                }

                _Data10Label = value;
                if (_Data10Label != null)
                {
                    _Data10Label.Click += Data10Label_Click;
                }
            }
        }

        internal Label Data9Label
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Data9Label;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Data9Label != null)
                {
                    _Data9Label.Click -= Data9Label_Click;
                }

                _Data9Label = value;
                if (_Data9Label != null)
                {
                    _Data9Label.Click += Data9Label_Click;
                }
            }
        }

        internal Label Data14Label
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Data14Label;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Data14Label != null)
                {
                    _Data14Label.Click -= Data14Label_Click;
                }

                _Data14Label = value;
                if (_Data14Label != null)
                {
                    _Data14Label.Click += Data14Label_Click;
                }
            }
        }

        internal Label Data13Label
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Data13Label;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Data13Label != null)
                {
                    _Data13Label.Click -= Data13Label_Click;
                }

                _Data13Label = value;
                if (_Data13Label != null)
                {
                    _Data13Label.Click += Data13Label_Click;
                }
            }
        }

        /// <summary>
        /// TextChanged only raises ChangePasswordForAdmin, which tells Save that the password must
        /// be validated and stored.
        /// </summary>
        internal TextBox AdminPassword
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _AdminPassword;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_AdminPassword != null)
                {
                    _AdminPassword.TextChanged -= AdminPassword_TextChanged;
                }

                _AdminPassword = value;
                if (_AdminPassword != null)
                {
                    _AdminPassword.TextChanged += AdminPassword_TextChanged;
                }
            }
        }

        /// <summary>
        /// SelectionChangeCommitted fires only when the user picks an entry, and it moves the
        /// binding position and the card list. SelectedIndexChanged also fires for changes made by
        /// code, and it only resets the card panel and the photo.
        /// </summary>
        internal ComboBox LastNameBox
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _LastNameBox;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_LastNameBox != null)
                {
                    _LastNameBox.SelectionChangeCommitted -= LastNameBox_SelectionChangeCommitted;
                    _LastNameBox.SelectedIndexChanged -= LastNameBox_SelectedIndexChanged;
                }

                _LastNameBox = value;
                if (_LastNameBox != null)
                {
                    _LastNameBox.SelectionChangeCommitted += LastNameBox_SelectionChangeCommitted;
                    _LastNameBox.SelectedIndexChanged += LastNameBox_SelectedIndexChanged;
                }
            }
        }

        /// <summary>
        /// SelectedIndexChanged copies the chosen card's settings from CardLevels into the
        /// properties panel.
        /// </summary>
        internal ListBox CardListBox
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _CardListBox;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_CardListBox != null)
                {
                    _CardListBox.SelectedIndexChanged -= CardListBox_SelectedIndexChanged;
                }

                _CardListBox = value;
                if (_CardListBox != null)
                {
                    _CardListBox.SelectedIndexChanged += CardListBox_SelectedIndexChanged;
                }
            }
        }

        internal Button RemoveButton
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _RemoveButton;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_RemoveButton != null)
                {
                    _RemoveButton.Click -= RemoveButton_Click;
                }

                _RemoveButton = value;
                if (_RemoveButton != null)
                {
                    _RemoveButton.Click += RemoveButton_Click;
                }
            }
        }

        internal Button AddButton
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _AddButton;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_AddButton != null)
                {
                    _AddButton.Click -= AddButton_Click;
                }

                _AddButton = value;
                if (_AddButton != null)
                {
                    _AddButton.Click += AddButton_Click;
                }
            }
        }

        internal Button BulkEnrollButton
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _BulkEnrollButton;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_BulkEnrollButton != null)
                {
                    _BulkEnrollButton.Click -= BulkEnrollButton_Click;
                }

                _BulkEnrollButton = value;
                if (_BulkEnrollButton != null)
                {
                    _BulkEnrollButton.Click += BulkEnrollButton_Click;
                }
            }
        }

        /// <summary>
        /// SelectedIndexChanged parses the picked level ID into the current card's row and queues
        /// the card for partial sync.
        /// </summary>
        internal ComboBox AccessLevelsCombo
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _AccessLevelsCombo;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_AccessLevelsCombo != null)
                {
                    _AccessLevelsCombo.SelectedIndexChanged -= AccessLevelsCombo_SelectedIndexChanged;
                }

                _AccessLevelsCombo = value;
                if (_AccessLevelsCombo != null)
                {
                    _AccessLevelsCombo.SelectedIndexChanged += AccessLevelsCombo_SelectedIndexChanged;
                }
            }
        }

        /// <summary>
        /// SelectedIndexChanged writes the status into the card's row on every change, including
        /// changes made by code when a card is shown. Only SelectionChangeCommitted, which a user's
        /// pick raises, queues the card for partial sync.
        /// </summary>
        internal ComboBox StatusCombo
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _StatusCombo;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_StatusCombo != null)
                {
                    _StatusCombo.SelectedIndexChanged -= StatusCombo_SelectedIndexChanged;
                    _StatusCombo.SelectionChangeCommitted -= StatusCombo_SelectionChangeCommitted;
                }

                _StatusCombo = value;
                if (_StatusCombo != null)
                {
                    _StatusCombo.SelectedIndexChanged += StatusCombo_SelectedIndexChanged;
                    _StatusCombo.SelectionChangeCommitted += StatusCombo_SelectionChangeCommitted;
                }
            }
        }

        /// <summary>
        /// Click opens the move dialog and records a pending move in CardsToMove.
        /// </summary>
        internal Button MoveButton
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MoveButton;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MoveButton != null)
                {
                    _MoveButton.Click -= MoveButton_Click;
                }

                _MoveButton = value;
                if (_MoveButton != null)
                {
                    _MoveButton.Click += MoveButton_Click;
                }
            }
        }
        /// <summary>
        /// Builds every control, lays out five tabs (Cards, Profile, Data, Notes, Admin) and an
        /// eighteen-button toolbar, and wires handlers directly on the backing fields. The button
        /// order fixes the indices ToolBar1_ButtonClick switches on: 0 Edit, 1 New, 3 Cancel, 4
        /// Save, 6 Delete, 8 Bulk (hidden), 10 Search, 12 Prev, 13 Next, 15 Close, 17 Refresh, and
        /// separators at the other indices. Load replaces the tab SelectedIndex of 1 set here by
        /// selecting the Cards tab. UnBindControls replaces most of the MaxLength values set here
        /// before any editing.
        /// </summary>
        [DebuggerStepThrough]
        private void InitializeComponent()
        {
            components = new Container();
            ComponentResourceManager resources = new ComponentResourceManager(typeof(CardholdersForm));
            _TabControl1 = new TabControl();
            TabCards = new TabPage();
            GroupBox3 = new GroupBox();
            _MoveButton = new Button();
            _MoveButton.Click += MoveButton_Click;
            CardPropertiesBox = new GroupBox();
            PanicResetCardChkbox = new CheckBox();
            PanicResetCardChkbox.CheckedChanged += normalModeCardchkbox_CheckedChanged;
            PanicSetCardChkBox = new CheckBox();
            PanicSetCardChkBox.CheckedChanged += LockdownChkBox_CheckedChanged;
            _ExpirationDatePicker = new DateTimePicker();
            _ExpirationDatePicker.CloseUp += ExpirationDatePicker_CloseUp;
            _ExpirationDatePicker.ValueChanged += ExpirationDatePicker_ValueChanged;
            _CardExpires = new CheckBox();
            _CardExpires.CheckedChanged += CardExpires_CheckedChanged;
            _CardExpires.Click += CardExpires_Click;
            CardNumber = new TextBox();
            CardNumberText = new Label();
            _StatusCombo = new ComboBox();
            _StatusCombo.SelectedIndexChanged += StatusCombo_SelectedIndexChanged;
            _StatusCombo.SelectionChangeCommitted += StatusCombo_SelectionChangeCommitted;
            ActivationDate = new TextBox();
            ActivationDateText = new Label();
            Label5 = new Label();
            _AccessLevelsCombo = new ComboBox();
            _AccessLevelsCombo.SelectedIndexChanged += AccessLevelsCombo_SelectedIndexChanged;
            StatusText = new Label();
            _BulkEnrollButton = new Button();
            _BulkEnrollButton.Click += BulkEnrollButton_Click;
            _RemoveButton = new Button();
            _RemoveButton.Click += RemoveButton_Click;
            _AddButton = new Button();
            _AddButton.Click += AddButton_Click;
            _CardListBox = new ListBox();
            _CardListBox.SelectedIndexChanged += CardListBox_SelectedIndexChanged;
            TabProfile = new TabPage();
            GroupBox4 = new GroupBox();
            DepartmentLabel = new Label();
            DepartmentText = new TextBox();
            PositionLabel = new Label();
            PositionText = new TextBox();
            CompanyNameLabel = new Label();
            CompanyText = new TextBox();
            WebLabel = new Label();
            WebText = new TextBox();
            EmailLabel = new Label();
            EmailText = new TextBox();
            FaxLabel = new Label();
            FaxText = new TextBox();
            ZipLabel = new Label();
            ZipText = new TextBox();
            StateLabel = new Label();
            StateText = new TextBox();
            PhoneMobile = new Label();
            PhoneCellText = new TextBox();
            Phone2 = new Label();
            Phone2Text = new TextBox();
            Phone1 = new Label();
            Phone1Text = new TextBox();
            CountryLabel = new Label();
            CountryText = new TextBox();
            City = new Label();
            CityText = new TextBox();
            Address2 = new Label();
            Address2Text = new TextBox();
            Address1 = new Label();
            Address1Text = new TextBox();
            TabData = new TabPage();
            MiscBox = new GroupBox();
            Label8 = new Label();
            _Data14Label = new Label();
            _Data14Label.Click += Data14Label_Click;
            Data14Text = new TextBox();
            _Data13Label = new Label();
            _Data13Label.Click += Data13Label_Click;
            Data13Text = new TextBox();
            _Data12Label = new Label();
            _Data12Label.Click += Data12Label_Click;
            Data12Text = new TextBox();
            _Data11Label = new Label();
            _Data11Label.Click += Data11Label_Click;
            Data11Text = new TextBox();
            _Data10Label = new Label();
            _Data10Label.Click += Data10Label_Click;
            Data10Text = new TextBox();
            _Data9Label = new Label();
            _Data9Label.Click += Data9Label_Click;
            Data9Text = new TextBox();
            _Data8Label = new Label();
            _Data8Label.Click += Data8Label_Click;
            Data8Text = new TextBox();
            _Data7Label = new Label();
            _Data7Label.Click += Data7Label_Click;
            Data7Text = new TextBox();
            _Data6Label = new Label();
            _Data6Label.Click += Data6Label_Click;
            Data6Text = new TextBox();
            _Data5Label = new Label();
            _Data5Label.Click += Data5Label_Click;
            Data5Text = new TextBox();
            _Data4Label = new Label();
            _Data4Label.Click += Data4Label_Click;
            Data4Text = new TextBox();
            _Data3Label = new Label();
            _Data3Label.Click += Data3Label_Click;
            Data3Text = new TextBox();
            _Data2Label = new Label();
            _Data2Label.Click += Data2Label_Click;
            Data2Text = new TextBox();
            _Data1Label = new Label();
            _Data1Label.Click += Data1Label_Click;
            Data1Text = new TextBox();
            TabNotes = new TabPage();
            NotesBox = new GroupBox();
            NotesText = new RichTextBox();
            TabAdmin = new TabPage();
            GroupBox2 = new GroupBox();
            AdminPasswordVerification = new TextBox();
            AdminPWordLabelV = new Label();
            _AdminPassword = new TextBox();
            _AdminPassword.TextChanged += AdminPassword_TextChanged;
            AdminPWordLabel = new Label();
            AdminLogin = new TextBox();
            AdminLoginName = new Label();
            _AdminCheck = new CheckBox();
            _AdminCheck.CheckedChanged += AdminCheck_CheckedChanged;
            FirstName = new TextBox();
            Initial = new TextBox();
            _ToolBar1 = new ToolBar();
            _ToolBar1.ButtonClick += ToolBar1_ButtonClick;
            _ToolBar1.MouseMove += ToolBar1_MouseMove;
            EditButton = new ToolBarButton();
            NewButton = new ToolBarButton();
            ToolBarButton1 = new ToolBarButton();
            Cancel = new ToolBarButton();
            SaveButton = new ToolBarButton();
            ToolBarButton2 = new ToolBarButton();
            DeleteButton = new ToolBarButton();
            ToolBarButton5 = new ToolBarButton();
            BulkEnroll = new ToolBarButton();
            ToolBarButton3 = new ToolBarButton();
            SearchButton = new ToolBarButton();
            ToolBarButton4 = new ToolBarButton();
            PreviousButton = new ToolBarButton();
            NextButton = new ToolBarButton();
            ToolBarButton6 = new ToolBarButton();
            CloseButtonMenu = new ToolBarButton();
            ToolBarButton7 = new ToolBarButton();
            RefreshButton = new ToolBarButton();
            ImageList1 = new ImageList(components);
            FirstNameLabel = new Label();
            LastNameLabel = new Label();
            InitialLabel = new Label();
            _LastNameBox = new ComboBox();
            _LastNameBox.SelectionChangeCommitted += LastNameBox_SelectionChangeCommitted;
            _LastNameBox.SelectedIndexChanged += LastNameBox_SelectedIndexChanged;
            LastNameTextBox = new TextBox();
            OpenFileDialog1 = new OpenFileDialog();
            CardHolderIDText = new TextBox();
            IDLabel = new Label();
            _btnClear = new Button();
            _btnClear.Click += BtnClear_Click;
            _btnCancel = new Button();
            _btnCancel.Click += BtnCancel_Click;
            _btnPreview = new Button();
            _btnPreview.Click += BtnPreview_Click;
            _btnCapturePhoto = new Button();
            _btnCapturePhoto.Click += BtnCapturePhoto_Click;
            lstVideoSources = new ListBox();
            PictureSourceLabel = new Label();
            PictureBox1 = new PictureBox();
            ExpirationDateToolTip = new ToolTip(components);
            _TabControl1.SuspendLayout();
            TabCards.SuspendLayout();
            GroupBox3.SuspendLayout();
            CardPropertiesBox.SuspendLayout();
            TabProfile.SuspendLayout();
            GroupBox4.SuspendLayout();
            TabData.SuspendLayout();
            MiscBox.SuspendLayout();
            TabNotes.SuspendLayout();
            NotesBox.SuspendLayout();
            TabAdmin.SuspendLayout();
            GroupBox2.SuspendLayout();
            ((ISupportInitialize)PictureBox1).BeginInit();
            SuspendLayout();
            _TabControl1.Controls.Add(TabCards);
            _TabControl1.Controls.Add(TabProfile);
            _TabControl1.Controls.Add(TabData);
            _TabControl1.Controls.Add(TabNotes);
            _TabControl1.Controls.Add(TabAdmin);
            _TabControl1.Location = new Point(8, 97);
            _TabControl1.Name = "_TabControl1";
            _TabControl1.SelectedIndex = 1;
            _TabControl1.Size = new Size(545, 499);
            _TabControl1.TabIndex = 0;
            _TabControl1.MouseMove += TabControl1_MouseMove;
            TabCards.Controls.Add(GroupBox3);
            TabCards.Location = new Point(4, 22);
            TabCards.Name = "TabCards";
            TabCards.Size = new Size(537, 473);
            TabCards.TabIndex = 0;
            TabCards.Text = "Cards";
            TabCards.UseVisualStyleBackColor = true;
            GroupBox3.Controls.Add(_MoveButton);
            GroupBox3.Controls.Add(CardPropertiesBox);
            GroupBox3.Controls.Add(_BulkEnrollButton);
            GroupBox3.Controls.Add(_RemoveButton);
            GroupBox3.Controls.Add(_AddButton);
            GroupBox3.Controls.Add(_CardListBox);
            GroupBox3.Location = new Point(8, 8);
            GroupBox3.Name = "GroupBox3";
            GroupBox3.Size = new Size(526, 462);
            GroupBox3.TabIndex = 0;
            GroupBox3.TabStop = false;
            GroupBox3.Text = "Card Information";
            _MoveButton.Location = new Point(224, 24);
            _MoveButton.Name = "_MoveButton";
            _MoveButton.Size = new Size(64, 24);
            _MoveButton.TabIndex = 102;
            _MoveButton.Text = "Move";
            CardPropertiesBox.Controls.Add(PanicResetCardChkbox);
            CardPropertiesBox.Controls.Add(PanicSetCardChkBox);
            CardPropertiesBox.Controls.Add(_ExpirationDatePicker);
            CardPropertiesBox.Controls.Add(_CardExpires);
            CardPropertiesBox.Controls.Add(CardNumber);
            CardPropertiesBox.Controls.Add(CardNumberText);
            CardPropertiesBox.Controls.Add(_StatusCombo);
            CardPropertiesBox.Controls.Add(ActivationDate);
            CardPropertiesBox.Controls.Add(ActivationDateText);
            CardPropertiesBox.Controls.Add(Label5);
            CardPropertiesBox.Controls.Add(_AccessLevelsCombo);
            CardPropertiesBox.Controls.Add(StatusText);
            CardPropertiesBox.Location = new Point(224, 56);
            CardPropertiesBox.Name = "CardPropertiesBox";
            CardPropertiesBox.Size = new Size(296, 394);
            CardPropertiesBox.TabIndex = 101;
            CardPropertiesBox.TabStop = false;
            CardPropertiesBox.Text = "Card Properties";
            PanicResetCardChkbox.AutoSize = true;
            PanicResetCardChkbox.Location = new Point(8, 314);
            PanicResetCardChkbox.Name = "PanicResetCardChkbox";
            PanicResetCardChkbox.Size = new Size(139, 17);
            PanicResetCardChkbox.TabIndex = 16;
            PanicResetCardChkbox.Text = "Panic-Mode Reset Card";
            PanicResetCardChkbox.UseVisualStyleBackColor = true;
            PanicSetCardChkBox.AutoSize = true;
            PanicSetCardChkBox.Location = new Point(8, 290);
            PanicSetCardChkBox.Name = "PanicSetCardChkBox";
            PanicSetCardChkBox.Size = new Size(127, 17);
            PanicSetCardChkBox.TabIndex = 15;
            PanicSetCardChkBox.Text = "Panic-Mode Set Card";
            PanicSetCardChkBox.UseVisualStyleBackColor = true;
            _ExpirationDatePicker.Enabled = false;
            _ExpirationDatePicker.Location = new Point(8, 201);
            _ExpirationDatePicker.Name = "_ExpirationDatePicker";
            _ExpirationDatePicker.Size = new Size(262, 20);
            _ExpirationDatePicker.TabIndex = 14;
            _CardExpires.AutoSize = true;
            _CardExpires.Location = new Point(11, 178);
            _CardExpires.Name = "_CardExpires";
            _CardExpires.Size = new Size(85, 17);
            _CardExpires.TabIndex = 13;
            _CardExpires.Text = "Card Expires";
            _CardExpires.UseVisualStyleBackColor = true;
            CardNumber.Location = new Point(8, 40);
            CardNumber.Name = "CardNumber";
            CardNumber.ReadOnly = true;
            CardNumber.Size = new Size(195, 20);
            CardNumber.TabIndex = 11;
            CardNumberText.Location = new Point(8, 24);
            CardNumberText.Name = "CardNumberText";
            CardNumberText.Size = new Size(192, 16);
            CardNumberText.TabIndex = 10;
            CardNumberText.Text = "Card Number";
            _StatusCombo.Location = new Point(8, 140);
            _StatusCombo.Name = "_StatusCombo";
            _StatusCombo.Size = new Size(192, 21);
            _StatusCombo.TabIndex = 7;
            ActivationDate.Location = new Point(8, 255);
            ActivationDate.Name = "ActivationDate";
            ActivationDate.ReadOnly = true;
            ActivationDate.Size = new Size(192, 20);
            ActivationDate.TabIndex = 8;
            ActivationDateText.Location = new Point(8, 236);
            ActivationDateText.Name = "ActivationDateText";
            ActivationDateText.Size = new Size(200, 16);
            ActivationDateText.TabIndex = 9;
            ActivationDateText.Text = "Creation Date";
            Label5.Location = new Point(8, 68);
            Label5.Name = "Label5";
            Label5.Size = new Size(160, 16);
            Label5.TabIndex = 4;
            Label5.Text = "Access Level";
            _AccessLevelsCombo.Location = new Point(8, 87);
            _AccessLevelsCombo.Name = "_AccessLevelsCombo";
            _AccessLevelsCombo.Size = new Size(264, 21);
            _AccessLevelsCombo.TabIndex = 5;
            StatusText.Location = new Point(8, 121);
            StatusText.Name = "StatusText";
            StatusText.Size = new Size(176, 16);
            StatusText.TabIndex = 6;
            StatusText.Text = "Status";
            _BulkEnrollButton.Location = new Point(80, 24);
            _BulkEnrollButton.Name = "_BulkEnrollButton";
            _BulkEnrollButton.Size = new Size(64, 24);
            _BulkEnrollButton.TabIndex = 3;
            _BulkEnrollButton.Text = "Bulk Add";
            _RemoveButton.Location = new Point(152, 24);
            _RemoveButton.Name = "_RemoveButton";
            _RemoveButton.Size = new Size(64, 24);
            _RemoveButton.TabIndex = 2;
            _RemoveButton.Text = "Remove";
            _AddButton.Location = new Point(8, 24);
            _AddButton.Name = "_AddButton";
            _AddButton.Size = new Size(64, 24);
            _AddButton.TabIndex = 1;
            _AddButton.Text = "Add";
            _CardListBox.Location = new Point(8, 56);
            _CardListBox.Name = "_CardListBox";
            _CardListBox.Size = new Size(208, 394);
            _CardListBox.TabIndex = 100;
            TabProfile.Controls.Add(GroupBox4);
            TabProfile.Location = new Point(4, 22);
            TabProfile.Name = "TabProfile";
            TabProfile.Size = new Size(537, 473);
            TabProfile.TabIndex = 1;
            TabProfile.Text = "Profile";
            TabProfile.UseVisualStyleBackColor = true;
            GroupBox4.Controls.Add(DepartmentLabel);
            GroupBox4.Controls.Add(DepartmentText);
            GroupBox4.Controls.Add(PositionLabel);
            GroupBox4.Controls.Add(PositionText);
            GroupBox4.Controls.Add(CompanyNameLabel);
            GroupBox4.Controls.Add(CompanyText);
            GroupBox4.Controls.Add(WebLabel);
            GroupBox4.Controls.Add(WebText);
            GroupBox4.Controls.Add(EmailLabel);
            GroupBox4.Controls.Add(EmailText);
            GroupBox4.Controls.Add(FaxLabel);
            GroupBox4.Controls.Add(FaxText);
            GroupBox4.Controls.Add(ZipLabel);
            GroupBox4.Controls.Add(ZipText);
            GroupBox4.Controls.Add(StateLabel);
            GroupBox4.Controls.Add(StateText);
            GroupBox4.Controls.Add(PhoneMobile);
            GroupBox4.Controls.Add(PhoneCellText);
            GroupBox4.Controls.Add(Phone2);
            GroupBox4.Controls.Add(Phone2Text);
            GroupBox4.Controls.Add(Phone1);
            GroupBox4.Controls.Add(Phone1Text);
            GroupBox4.Controls.Add(CountryLabel);
            GroupBox4.Controls.Add(CountryText);
            GroupBox4.Controls.Add(City);
            GroupBox4.Controls.Add(CityText);
            GroupBox4.Controls.Add(Address2);
            GroupBox4.Controls.Add(Address2Text);
            GroupBox4.Controls.Add(Address1);
            GroupBox4.Controls.Add(Address1Text);
            GroupBox4.Location = new Point(8, 8);
            GroupBox4.Name = "GroupBox4";
            GroupBox4.Size = new Size(526, 462);
            GroupBox4.TabIndex = 0;
            GroupBox4.TabStop = false;
            GroupBox4.Text = "Cardholder's Profile";
            DepartmentLabel.Location = new Point(275, 128);
            DepartmentLabel.Name = "DepartmentLabel";
            DepartmentLabel.Size = new Size(176, 16);
            DepartmentLabel.TabIndex = 55;
            DepartmentLabel.Text = "Department";
            DepartmentText.Location = new Point(275, 144);
            DepartmentText.Name = "DepartmentText";
            DepartmentText.Size = new Size(240, 20);
            DepartmentText.TabIndex = 18;
            PositionLabel.Location = new Point(275, 80);
            PositionLabel.Name = "PositionLabel";
            PositionLabel.Size = new Size(152, 16);
            PositionLabel.TabIndex = 53;
            PositionLabel.Text = "Position";
            PositionText.Location = new Point(275, 96);
            PositionText.Name = "PositionText";
            PositionText.Size = new Size(240, 20);
            PositionText.TabIndex = 17;
            CompanyNameLabel.Location = new Point(275, 32);
            CompanyNameLabel.Name = "CompanyNameLabel";
            CompanyNameLabel.Size = new Size(152, 16);
            CompanyNameLabel.TabIndex = 51;
            CompanyNameLabel.Text = "Company Name";
            CompanyText.Location = new Point(275, 48);
            CompanyText.Name = "CompanyText";
            CompanyText.Size = new Size(240, 20);
            CompanyText.TabIndex = 16;
            WebLabel.Location = new Point(275, 320);
            WebLabel.Name = "WebLabel";
            WebLabel.Size = new Size(152, 16);
            WebLabel.TabIndex = 49;
            WebLabel.Text = "Web";
            WebText.Location = new Point(275, 336);
            WebText.MaxLength = 100;
            WebText.Name = "WebText";
            WebText.Size = new Size(240, 20);
            WebText.TabIndex = 15;
            EmailLabel.Location = new Point(275, 272);
            EmailLabel.Name = "EmailLabel";
            EmailLabel.Size = new Size(152, 16);
            EmailLabel.TabIndex = 47;
            EmailLabel.Text = "Email";
            EmailText.Location = new Point(275, 288);
            EmailText.MaxLength = 100;
            EmailText.Name = "EmailText";
            EmailText.Size = new Size(240, 20);
            EmailText.TabIndex = 13;
            FaxLabel.Location = new Point(275, 224);
            FaxLabel.Name = "FaxLabel";
            FaxLabel.Size = new Size(152, 16);
            FaxLabel.TabIndex = 45;
            FaxLabel.Text = "Fax";
            FaxText.Location = new Point(275, 240);
            FaxText.MaxLength = 20;
            FaxText.Name = "FaxText";
            FaxText.Size = new Size(240, 20);
            FaxText.TabIndex = 11;
            ZipLabel.Location = new Point(175, 176);
            ZipLabel.Name = "ZipLabel";
            ZipLabel.Size = new Size(80, 16);
            ZipLabel.TabIndex = 43;
            ZipLabel.Text = "Zip";
            ZipText.Location = new Point(175, 192);
            ZipText.Name = "ZipText";
            ZipText.Size = new Size(80, 20);
            ZipText.TabIndex = 9;
            StateLabel.Location = new Point(175, 128);
            StateLabel.Name = "StateLabel";
            StateLabel.Size = new Size(80, 16);
            StateLabel.TabIndex = 41;
            StateLabel.Text = "State/Province";
            StateText.Location = new Point(175, 144);
            StateText.MaxLength = 30;
            StateText.Name = "StateText";
            StateText.Size = new Size(80, 20);
            StateText.TabIndex = 7;
            PhoneMobile.Location = new Point(16, 320);
            PhoneMobile.Name = "PhoneMobile";
            PhoneMobile.Size = new Size(152, 16);
            PhoneMobile.TabIndex = 39;
            PhoneMobile.Text = "Phone Cell";
            PhoneCellText.Location = new Point(16, 336);
            PhoneCellText.MaxLength = 20;
            PhoneCellText.Name = "PhoneCellText";
            PhoneCellText.Size = new Size(240, 20);
            PhoneCellText.TabIndex = 14;
            Phone2.Location = new Point(16, 272);
            Phone2.Name = "Phone2";
            Phone2.Size = new Size(152, 16);
            Phone2.TabIndex = 37;
            Phone2.Text = "Phone 2";
            Phone2Text.Location = new Point(16, 288);
            Phone2Text.MaxLength = 20;
            Phone2Text.Name = "Phone2Text";
            Phone2Text.Size = new Size(240, 20);
            Phone2Text.TabIndex = 12;
            Phone1.Location = new Point(16, 224);
            Phone1.Name = "Phone1";
            Phone1.Size = new Size(152, 16);
            Phone1.TabIndex = 35;
            Phone1.Text = "Phone 1";
            Phone1Text.Location = new Point(16, 240);
            Phone1Text.MaxLength = 20;
            Phone1Text.Name = "Phone1Text";
            Phone1Text.Size = new Size(240, 20);
            Phone1Text.TabIndex = 10;
            CountryLabel.Location = new Point(16, 176);
            CountryLabel.Name = "CountryLabel";
            CountryLabel.Size = new Size(152, 16);
            CountryLabel.TabIndex = 33;
            CountryLabel.Text = "Country";
            CountryText.Location = new Point(16, 192);
            CountryText.MaxLength = 50;
            CountryText.Name = "CountryText";
            CountryText.Size = new Size(148, 20);
            CountryText.TabIndex = 8;
            City.Location = new Point(16, 128);
            City.Name = "City";
            City.Size = new Size(152, 16);
            City.TabIndex = 31;
            City.Text = "City";
            CityText.Location = new Point(16, 144);
            CityText.MaxLength = 30;
            CityText.Name = "CityText";
            CityText.Size = new Size(148, 20);
            CityText.TabIndex = 6;
            Address2.Location = new Point(16, 80);
            Address2.Name = "Address2";
            Address2.Size = new Size(152, 16);
            Address2.TabIndex = 29;
            Address2.Text = "Address 2";
            Address2Text.Location = new Point(16, 96);
            Address2Text.MaxLength = 40;
            Address2Text.Name = "Address2Text";
            Address2Text.Size = new Size(240, 20);
            Address2Text.TabIndex = 5;
            Address1.Location = new Point(16, 32);
            Address1.Name = "Address1";
            Address1.Size = new Size(152, 16);
            Address1.TabIndex = 27;
            Address1.Text = "Address 1";
            Address1Text.HideSelection = false;
            Address1Text.Location = new Point(16, 48);
            Address1Text.MaxLength = 40;
            Address1Text.Name = "Address1Text";
            Address1Text.Size = new Size(240, 20);
            Address1Text.TabIndex = 4;
            TabData.Controls.Add(MiscBox);
            TabData.Location = new Point(4, 22);
            TabData.Name = "TabData";
            TabData.Size = new Size(537, 473);
            TabData.TabIndex = 4;
            TabData.Text = "Data";
            TabData.UseVisualStyleBackColor = true;
            MiscBox.Controls.Add(Label8);
            MiscBox.Controls.Add(_Data14Label);
            MiscBox.Controls.Add(Data14Text);
            MiscBox.Controls.Add(_Data13Label);
            MiscBox.Controls.Add(Data13Text);
            MiscBox.Controls.Add(_Data12Label);
            MiscBox.Controls.Add(Data12Text);
            MiscBox.Controls.Add(_Data11Label);
            MiscBox.Controls.Add(Data11Text);
            MiscBox.Controls.Add(_Data10Label);
            MiscBox.Controls.Add(Data10Text);
            MiscBox.Controls.Add(_Data9Label);
            MiscBox.Controls.Add(Data9Text);
            MiscBox.Controls.Add(_Data8Label);
            MiscBox.Controls.Add(Data8Text);
            MiscBox.Controls.Add(_Data7Label);
            MiscBox.Controls.Add(Data7Text);
            MiscBox.Controls.Add(_Data6Label);
            MiscBox.Controls.Add(Data6Text);
            MiscBox.Controls.Add(_Data5Label);
            MiscBox.Controls.Add(Data5Text);
            MiscBox.Controls.Add(_Data4Label);
            MiscBox.Controls.Add(Data4Text);
            MiscBox.Controls.Add(_Data3Label);
            MiscBox.Controls.Add(Data3Text);
            MiscBox.Controls.Add(_Data2Label);
            MiscBox.Controls.Add(Data2Text);
            MiscBox.Controls.Add(_Data1Label);
            MiscBox.Controls.Add(Data1Text);
            MiscBox.Location = new Point(8, 8);
            MiscBox.Name = "MiscBox";
            MiscBox.Size = new Size(526, 462);
            MiscBox.TabIndex = 0;
            MiscBox.TabStop = false;
            MiscBox.Text = "Additional Data Fields";
            Label8.AutoSize = true;
            Label8.ForeColor = Color.Gray;
            Label8.Location = new Point(16, 435);
            Label8.Name = "Label8";
            Label8.Size = new Size(187, 13);
            Label8.TabIndex = 33;
            Label8.Text = "Click on a label to rename a data field.";
            _Data14Label.Location = new Point(275, 320);
            _Data14Label.Name = "_Data14Label";
            _Data14Label.Size = new Size(240, 16);
            _Data14Label.TabIndex = 27;
            _Data14Label.Text = "Data 14";
            Data14Text.Location = new Point(275, 336);
            Data14Text.MaxLength = 40;
            Data14Text.Name = "Data14Text";
            Data14Text.Size = new Size(240, 20);
            Data14Text.TabIndex = 32;
            _Data13Label.Location = new Point(16, 320);
            _Data13Label.Name = "_Data13Label";
            _Data13Label.Size = new Size(240, 16);
            _Data13Label.TabIndex = 25;
            _Data13Label.Text = "Data 13";
            Data13Text.Location = new Point(16, 336);
            Data13Text.MaxLength = 40;
            Data13Text.Name = "Data13Text";
            Data13Text.Size = new Size(240, 20);
            Data13Text.TabIndex = 31;
            _Data12Label.Location = new Point(275, 272);
            _Data12Label.Name = "_Data12Label";
            _Data12Label.Size = new Size(240, 16);
            _Data12Label.TabIndex = 23;
            _Data12Label.Text = "Data 12";
            Data12Text.Location = new Point(275, 288);
            Data12Text.MaxLength = 40;
            Data12Text.Name = "Data12Text";
            Data12Text.Size = new Size(240, 20);
            Data12Text.TabIndex = 30;
            _Data11Label.Location = new Point(16, 272);
            _Data11Label.Name = "_Data11Label";
            _Data11Label.Size = new Size(240, 16);
            _Data11Label.TabIndex = 21;
            _Data11Label.Text = "Data 11";
            Data11Text.Location = new Point(16, 288);
            Data11Text.MaxLength = 40;
            Data11Text.Name = "Data11Text";
            Data11Text.Size = new Size(240, 20);
            Data11Text.TabIndex = 29;
            _Data10Label.Location = new Point(275, 224);
            _Data10Label.Name = "_Data10Label";
            _Data10Label.Size = new Size(240, 16);
            _Data10Label.TabIndex = 19;
            _Data10Label.Text = "Data 10";
            Data10Text.Location = new Point(275, 240);
            Data10Text.MaxLength = 40;
            Data10Text.Name = "Data10Text";
            Data10Text.Size = new Size(240, 20);
            Data10Text.TabIndex = 28;
            _Data9Label.Location = new Point(16, 224);
            _Data9Label.Name = "_Data9Label";
            _Data9Label.Size = new Size(240, 16);
            _Data9Label.TabIndex = 17;
            _Data9Label.Text = "Data 9";
            Data9Text.Location = new Point(16, 240);
            Data9Text.MaxLength = 40;
            Data9Text.Name = "Data9Text";
            Data9Text.Size = new Size(240, 20);
            Data9Text.TabIndex = 27;
            _Data8Label.Location = new Point(275, 176);
            _Data8Label.Name = "_Data8Label";
            _Data8Label.Size = new Size(240, 16);
            _Data8Label.TabIndex = 15;
            _Data8Label.Text = "Data 8";
            Data8Text.Location = new Point(275, 192);
            Data8Text.MaxLength = 40;
            Data8Text.Name = "Data8Text";
            Data8Text.Size = new Size(264, 20);
            Data8Text.TabIndex = 26;
            _Data7Label.Location = new Point(16, 176);
            _Data7Label.Name = "_Data7Label";
            _Data7Label.Size = new Size(240, 16);
            _Data7Label.TabIndex = 13;
            _Data7Label.Text = "Data 7";
            Data7Text.Location = new Point(16, 192);
            Data7Text.MaxLength = 40;
            Data7Text.Name = "Data7Text";
            Data7Text.Size = new Size(240, 20);
            Data7Text.TabIndex = 25;
            _Data6Label.Location = new Point(275, 128);
            _Data6Label.Name = "_Data6Label";
            _Data6Label.Size = new Size(240, 16);
            _Data6Label.TabIndex = 11;
            _Data6Label.Text = "Data 6";
            Data6Text.Location = new Point(275, 144);
            Data6Text.MaxLength = 40;
            Data6Text.Name = "Data6Text";
            Data6Text.Size = new Size(240, 20);
            Data6Text.TabIndex = 24;
            _Data5Label.Location = new Point(16, 128);
            _Data5Label.Name = "_Data5Label";
            _Data5Label.Size = new Size(240, 16);
            _Data5Label.TabIndex = 9;
            _Data5Label.Text = "Data 5";
            Data5Text.Location = new Point(16, 144);
            Data5Text.MaxLength = 40;
            Data5Text.Name = "Data5Text";
            Data5Text.Size = new Size(240, 20);
            Data5Text.TabIndex = 23;
            _Data4Label.Location = new Point(275, 80);
            _Data4Label.Name = "_Data4Label";
            _Data4Label.Size = new Size(240, 16);
            _Data4Label.TabIndex = 7;
            _Data4Label.Text = "Data 4";
            Data4Text.Location = new Point(275, 96);
            Data4Text.MaxLength = 40;
            Data4Text.Name = "Data4Text";
            Data4Text.Size = new Size(240, 20);
            Data4Text.TabIndex = 22;
            _Data3Label.Location = new Point(16, 80);
            _Data3Label.Name = "_Data3Label";
            _Data3Label.Size = new Size(240, 16);
            _Data3Label.TabIndex = 5;
            _Data3Label.Text = "Data 3";
            Data3Text.Location = new Point(16, 96);
            Data3Text.MaxLength = 40;
            Data3Text.Name = "Data3Text";
            Data3Text.Size = new Size(240, 20);
            Data3Text.TabIndex = 21;
            _Data2Label.Location = new Point(275, 32);
            _Data2Label.Name = "_Data2Label";
            _Data2Label.Size = new Size(240, 16);
            _Data2Label.TabIndex = 3;
            _Data2Label.Text = "Data 2";
            Data2Text.Location = new Point(275, 48);
            Data2Text.MaxLength = 40;
            Data2Text.Name = "Data2Text";
            Data2Text.Size = new Size(240, 20);
            Data2Text.TabIndex = 20;
            _Data1Label.Location = new Point(16, 32);
            _Data1Label.Name = "_Data1Label";
            _Data1Label.Size = new Size(240, 16);
            _Data1Label.TabIndex = 1;
            _Data1Label.Text = "Data 1";
            Data1Text.Location = new Point(16, 48);
            Data1Text.MaxLength = 40;
            Data1Text.Name = "Data1Text";
            Data1Text.Size = new Size(240, 20);
            Data1Text.TabIndex = 19;
            TabNotes.Controls.Add(NotesBox);
            TabNotes.Location = new Point(4, 22);
            TabNotes.Name = "TabNotes";
            TabNotes.Size = new Size(537, 473);
            TabNotes.TabIndex = 3;
            TabNotes.Text = "Notes";
            TabNotes.UseVisualStyleBackColor = true;
            NotesBox.Controls.Add(NotesText);
            NotesBox.Location = new Point(8, 8);
            NotesBox.Name = "NotesBox";
            NotesBox.Size = new Size(526, 462);
            NotesBox.TabIndex = 0;
            NotesBox.TabStop = false;
            NotesBox.Text = "Additional Notes";
            NotesText.Location = new Point(8, 24);
            NotesText.MaxLength = 6000;
            NotesText.Name = "NotesText";
            NotesText.Size = new Size(504, 432);
            NotesText.TabIndex = 33;
            NotesText.Text = "";
            TabAdmin.Controls.Add(GroupBox2);
            TabAdmin.Location = new Point(4, 22);
            TabAdmin.Name = "TabAdmin";
            TabAdmin.Size = new Size(537, 473);
            TabAdmin.TabIndex = 5;
            TabAdmin.Text = "Admin";
            TabAdmin.UseVisualStyleBackColor = true;
            GroupBox2.Controls.Add(AdminPasswordVerification);
            GroupBox2.Controls.Add(AdminPWordLabelV);
            GroupBox2.Controls.Add(_AdminPassword);
            GroupBox2.Controls.Add(AdminPWordLabel);
            GroupBox2.Controls.Add(AdminLogin);
            GroupBox2.Controls.Add(AdminLoginName);
            GroupBox2.Controls.Add(_AdminCheck);
            GroupBox2.Location = new Point(3, 8);
            GroupBox2.Name = "GroupBox2";
            GroupBox2.Size = new Size(531, 216);
            GroupBox2.TabIndex = 10;
            GroupBox2.TabStop = false;
            GroupBox2.Text = "Administrative Rights";
            AdminPasswordVerification.Enabled = false;
            AdminPasswordVerification.Location = new Point(16, 166);
            AdminPasswordVerification.MaxLength = 20;
            AdminPasswordVerification.Name = "AdminPasswordVerification";
            AdminPasswordVerification.PasswordChar = '*';
            AdminPasswordVerification.Size = new Size(264, 20);
            AdminPasswordVerification.TabIndex = 36;
            AdminPWordLabelV.Enabled = false;
            AdminPWordLabelV.Location = new Point(16, 150);
            AdminPWordLabelV.Name = "AdminPWordLabelV";
            AdminPWordLabelV.Size = new Size(273, 20);
            AdminPWordLabelV.TabIndex = 36;
            AdminPWordLabelV.Text = "Administrator Password Verification";
            _AdminPassword.Enabled = false;
            _AdminPassword.Location = new Point(16, 112);
            _AdminPassword.MaxLength = 20;
            _AdminPassword.Name = "_AdminPassword";
            _AdminPassword.PasswordChar = '*';
            _AdminPassword.Size = new Size(264, 20);
            _AdminPassword.TabIndex = 35;
            AdminPWordLabel.Enabled = false;
            AdminPWordLabel.Location = new Point(16, 96);
            AdminPWordLabel.Name = "AdminPWordLabel";
            AdminPWordLabel.Size = new Size(160, 16);
            AdminPWordLabel.TabIndex = 11;
            AdminPWordLabel.Text = "Administrator Password";
            AdminLogin.Enabled = false;
            AdminLogin.Location = new Point(16, 64);
            AdminLogin.MaxLength = 20;
            AdminLogin.Name = "AdminLogin";
            AdminLogin.Size = new Size(264, 20);
            AdminLogin.TabIndex = 34;
            AdminLoginName.Enabled = false;
            AdminLoginName.Location = new Point(16, 48);
            AdminLoginName.Name = "AdminLoginName";
            AdminLoginName.Size = new Size(160, 16);
            AdminLoginName.TabIndex = 9;
            AdminLoginName.Text = "Administrator Login";
            _AdminCheck.Location = new Point(24, 24);
            _AdminCheck.Name = "_AdminCheck";
            _AdminCheck.Size = new Size(224, 16);
            _AdminCheck.TabIndex = 7;
            _AdminCheck.Text = "User is also an Administrator";
            FirstName.Location = new Point(8, 63);
            FirstName.MaxLength = 20;
            FirstName.Name = "FirstName";
            FirstName.Size = new Size(104, 20);
            FirstName.TabIndex = 1;
            Initial.Location = new Point(352, 64);
            Initial.MaxLength = 2;
            Initial.Name = "Initial";
            Initial.Size = new Size(56, 20);
            Initial.TabIndex = 3;
            _ToolBar1.Appearance = ToolBarAppearance.Flat;
            _ToolBar1.Buttons.AddRange(new ToolBarButton[] { EditButton, NewButton, ToolBarButton1, Cancel, SaveButton, ToolBarButton2, DeleteButton, ToolBarButton5, BulkEnroll, ToolBarButton3, SearchButton, ToolBarButton4, PreviousButton, NextButton, ToolBarButton6, CloseButtonMenu, ToolBarButton7, RefreshButton });
            _ToolBar1.DropDownArrows = true;
            _ToolBar1.ImageList = ImageList1;
            _ToolBar1.Location = new Point(0, 0);
            _ToolBar1.Name = "_ToolBar1";
            _ToolBar1.ShowToolTips = true;
            _ToolBar1.Size = new Size(559, 42);
            _ToolBar1.TabIndex = 5;
            EditButton.ImageIndex = 7;
            EditButton.Name = "EditButton";
            EditButton.Text = "Edit";
            NewButton.ImageIndex = 8;
            NewButton.Name = "NewButton";
            NewButton.Text = "New";
            ToolBarButton1.Name = "ToolBarButton1";
            ToolBarButton1.Style = ToolBarButtonStyle.Separator;
            Cancel.ImageIndex = 6;
            Cancel.Name = "Cancel";
            Cancel.Text = "Cancel";
            SaveButton.ImageIndex = 12;
            SaveButton.Name = "SaveButton";
            SaveButton.Text = "Save";
            ToolBarButton2.Name = "ToolBarButton2";
            ToolBarButton2.Style = ToolBarButtonStyle.Separator;
            DeleteButton.ImageIndex = 9;
            DeleteButton.Name = "DeleteButton";
            DeleteButton.Text = "Delete";
            ToolBarButton5.Name = "ToolBarButton5";
            ToolBarButton5.Style = ToolBarButtonStyle.Separator;
            BulkEnroll.ImageIndex = 8;
            BulkEnroll.Name = "BulkEnroll";
            BulkEnroll.Text = "Bulk";
            BulkEnroll.Visible = false;
            ToolBarButton3.Name = "ToolBarButton3";
            ToolBarButton3.Style = ToolBarButtonStyle.Separator;
            ToolBarButton3.Visible = false;
            SearchButton.ImageIndex = 5;
            SearchButton.Name = "SearchButton";
            SearchButton.Text = "Search";
            ToolBarButton4.Name = "ToolBarButton4";
            ToolBarButton4.Style = ToolBarButtonStyle.Separator;
            PreviousButton.ImageIndex = 13;
            PreviousButton.Name = "PreviousButton";
            PreviousButton.Text = "Prev.";
            NextButton.ImageIndex = 14;
            NextButton.Name = "NextButton";
            NextButton.Text = "Next";
            ToolBarButton6.Name = "ToolBarButton6";
            ToolBarButton6.Style = ToolBarButtonStyle.Separator;
            CloseButtonMenu.ImageIndex = 11;
            CloseButtonMenu.Name = "CloseButtonMenu";
            CloseButtonMenu.Text = "Close";
            ToolBarButton7.Name = "ToolBarButton7";
            ToolBarButton7.Style = ToolBarButtonStyle.Separator;
            RefreshButton.ImageIndex = 18;
            RefreshButton.Name = "RefreshButton";
            RefreshButton.Text = "Refresh";
            ImageList1.ImageStream = (ImageListStreamer)resources.GetObject("ImageList1.ImageStream");
            ImageList1.TransparentColor = Color.Transparent;
            ImageList1.Images.SetKeyName(0, "");
            ImageList1.Images.SetKeyName(1, "");
            ImageList1.Images.SetKeyName(2, "");
            ImageList1.Images.SetKeyName(3, "");
            ImageList1.Images.SetKeyName(4, "");
            ImageList1.Images.SetKeyName(5, "");
            ImageList1.Images.SetKeyName(6, "");
            ImageList1.Images.SetKeyName(7, "");
            ImageList1.Images.SetKeyName(8, "");
            ImageList1.Images.SetKeyName(9, "");
            ImageList1.Images.SetKeyName(10, "");
            ImageList1.Images.SetKeyName(11, "");
            ImageList1.Images.SetKeyName(12, "");
            ImageList1.Images.SetKeyName(13, "");
            ImageList1.Images.SetKeyName(14, "");
            ImageList1.Images.SetKeyName(15, "shell32_dll_Ico1365_ico_Ico1.ico");
            ImageList1.Images.SetKeyName(16, "shell32_dll_Ico895_ico_Ico1.ico");
            ImageList1.Images.SetKeyName(17, "shell32_dll_Ico965_ico_Ico1.ico");
            ImageList1.Images.SetKeyName(18, "shell32_dll_Ico972_ico_Ico1.ico");
            ImageList1.Images.SetKeyName(19, "danfingerprint.png");
            FirstNameLabel.Location = new Point(8, 48);
            FirstNameLabel.Name = "FirstNameLabel";
            FirstNameLabel.Size = new Size(104, 16);
            FirstNameLabel.TabIndex = 7;
            FirstNameLabel.Text = "First Name";
            LastNameLabel.Location = new Point(120, 48);
            LastNameLabel.Name = "LastNameLabel";
            LastNameLabel.Size = new Size(120, 16);
            LastNameLabel.TabIndex = 8;
            LastNameLabel.Text = "Last Name";
            InitialLabel.Location = new Point(352, 48);
            InitialLabel.Name = "InitialLabel";
            InitialLabel.Size = new Size(40, 16);
            InitialLabel.TabIndex = 9;
            InitialLabel.Text = "Initial";
            _LastNameBox.DropDownStyle = ComboBoxStyle.DropDownList;
            _LastNameBox.Location = new Point(8, 63);
            _LastNameBox.MaxDropDownItems = 39;
            _LastNameBox.Name = "_LastNameBox";
            _LastNameBox.Size = new Size(545, 21);
            _LastNameBox.TabIndex = 11;
            LastNameTextBox.Location = new Point(120, 64);
            LastNameTextBox.MaxLength = 50;
            LastNameTextBox.Name = "LastNameTextBox";
            LastNameTextBox.Size = new Size(224, 20);
            LastNameTextBox.TabIndex = 2;
            CardHolderIDText.Location = new Point(497, 37);
            CardHolderIDText.MaxLength = 10;
            CardHolderIDText.Name = "CardHolderIDText";
            CardHolderIDText.ReadOnly = true;
            CardHolderIDText.Size = new Size(56, 20);
            CardHolderIDText.TabIndex = 100;
            CardHolderIDText.TabStop = false;
            IDLabel.Location = new Point(496, 18);
            IDLabel.Name = "IDLabel";
            IDLabel.Size = new Size(57, 16);
            IDLabel.TabIndex = 13;
            IDLabel.Text = "Record ID";
            IDLabel.TextAlign = ContentAlignment.MiddleLeft;
            _btnClear.Enabled = false;
            _btnClear.Location = new Point(562, 303);
            _btnClear.Name = "_btnClear";
            _btnClear.Size = new Size(55, 23);
            _btnClear.TabIndex = 107;
            _btnClear.Text = "Clear";
            _btnClear.UseVisualStyleBackColor = true;
            _btnClear.Visible = false;
            _btnCancel.Enabled = false;
            _btnCancel.Location = new Point(623, 274);
            _btnCancel.Name = "_btnCancel";
            _btnCancel.Size = new Size(53, 23);
            _btnCancel.TabIndex = 106;
            _btnCancel.Text = "Cancel";
            _btnCancel.UseVisualStyleBackColor = true;
            _btnCancel.Visible = false;
            _btnPreview.Enabled = false;
            _btnPreview.Location = new Point(562, 274);
            _btnPreview.Name = "_btnPreview";
            _btnPreview.Size = new Size(55, 23);
            _btnPreview.TabIndex = 105;
            _btnPreview.Text = "Preview";
            _btnPreview.UseVisualStyleBackColor = true;
            _btnPreview.Visible = false;
            _btnCapturePhoto.Enabled = false;
            _btnCapturePhoto.Location = new Point(682, 274);
            _btnCapturePhoto.Name = "_btnCapturePhoto";
            _btnCapturePhoto.Size = new Size(80, 23);
            _btnCapturePhoto.TabIndex = 104;
            _btnCapturePhoto.Text = "Capture";
            _btnCapturePhoto.UseVisualStyleBackColor = true;
            _btnCapturePhoto.Visible = false;
            lstVideoSources.Enabled = false;
            lstVideoSources.FormattingEnabled = true;
            lstVideoSources.Location = new Point(562, 368);
            lstVideoSources.Name = "lstVideoSources";
            lstVideoSources.Size = new Size(200, 43);
            lstVideoSources.TabIndex = 103;
            lstVideoSources.Visible = false;
            PictureSourceLabel.AutoSize = true;
            PictureSourceLabel.Location = new Point(559, 352);
            PictureSourceLabel.Name = "PictureSourceLabel";
            PictureSourceLabel.Size = new Size(123, 13);
            PictureSourceLabel.TabIndex = 102;
            PictureSourceLabel.Text = "Video Source (Webcam)";
            PictureSourceLabel.Visible = false;
            PictureBox1.BorderStyle = BorderStyle.Fixed3D;
            PictureBox1.Location = new Point(562, 116);
            PictureBox1.Name = "PictureBox1";
            PictureBox1.Size = new Size(200, 150);
            PictureBox1.SizeMode = PictureBoxSizeMode.Zoom;
            PictureBox1.TabIndex = 101;
            PictureBox1.TabStop = false;
            PictureBox1.Visible = false;
            AutoScaleBaseSize = new Size(5, 13);
            ClientSize = new Size(559, 608);
            ControlBox = false;
            Controls.Add(_LastNameBox);
            Controls.Add(_btnClear);
            Controls.Add(_btnCancel);
            Controls.Add(_btnPreview);
            Controls.Add(_btnCapturePhoto);
            Controls.Add(lstVideoSources);
            Controls.Add(PictureSourceLabel);
            Controls.Add(PictureBox1);
            Controls.Add(IDLabel);
            Controls.Add(CardHolderIDText);
            Controls.Add(Initial);
            Controls.Add(FirstName);
            Controls.Add(InitialLabel);
            Controls.Add(LastNameLabel);
            Controls.Add(FirstNameLabel);
            Controls.Add(_ToolBar1);
            Controls.Add(_TabControl1);
            Controls.Add(LastNameTextBox);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            Icon = (Icon)resources.GetObject("$this.Icon");
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "CardholdersForm";
            StartPosition = FormStartPosition.CenterScreen;
            Text = "User Data (Browse)";
            FormClosed += CardholdersForm_FormClosed;
            _TabControl1.ResumeLayout(false);
            TabCards.ResumeLayout(false);
            GroupBox3.ResumeLayout(false);
            CardPropertiesBox.ResumeLayout(false);
            CardPropertiesBox.PerformLayout();
            TabProfile.ResumeLayout(false);
            GroupBox4.ResumeLayout(false);
            GroupBox4.PerformLayout();
            TabData.ResumeLayout(false);
            MiscBox.ResumeLayout(false);
            MiscBox.PerformLayout();
            TabNotes.ResumeLayout(false);
            NotesBox.ResumeLayout(false);
            TabAdmin.ResumeLayout(false);
            GroupBox2.ResumeLayout(false);
            GroupBox2.PerformLayout();
            ((ISupportInitialize)PictureBox1).EndInit();
            ResumeLayout(false);
            PerformLayout();
        }

        /// <summary>
        /// Sets up browse mode for the first time. It fetches all cardholders, loads the cards of
        /// the row at the new binding position, fills the status and access-level lists, binds and
        /// locks the controls, and shows the photo. CardLevels is filled before PopulateCardListBox
        /// reads it, and the data labels are renamed last.
        /// </summary>
        private void CardholdersForm_Load(object sender, EventArgs e)
        {
            // Starts false, so closing without a save or delete sends nothing to the server.
            ChangesMade = false;
            var DataAccess = new ServerDataAccess();

            // Setup the Expiration date tooltip
            ExpirationDateToolTip.SetToolTip(CardExpires, "This feature may require a sync to drop out cards on some hardware.");
            // Probes the capture drivers and fills lstVideoSources; with no driver found, Preview
            // is disabled.
            ListVideoSources();

            // Setup the browse buttons to be enabled
            ToolBar1.Buttons[0].Enabled = true;
            ToolBar1.Buttons[1].Enabled = true;
            // Browse-mode toolbar: Edit, New, Delete, Bulk, Search, Prev and Next are on (indices
            // 0, 1, 6, 8, 10, 12, 13), and Cancel and Save (3, 4) are off. Cancel and a successful
            // Save set the same pattern and also turn Close and Refresh back on.
            ToolBar1.Buttons[3].Enabled = false;
            ToolBar1.Buttons[4].Enabled = false;
            ToolBar1.Buttons[6].Enabled = true;
            ToolBar1.Buttons[8].Enabled = true;
            ToolBar1.Buttons[10].Enabled = true;
            ToolBar1.Buttons[12].Enabled = true;
            ToolBar1.Buttons[13].Enabled = true;

            // Change the Form Name
            Text = "User Data (Browse)";

            // Have the Last Name Textbox be invisible
            LastNameTextBox.Visible = false;
            // Browse mode shows the full-name drop-down on the row where edit mode shows separate
            // first-name, last-name and initial boxes.
            LastNameBox.Visible = true;
            FirstNameLabel.Text = "Name";

            // Have the first name label spell out "Name" rather than "First Name" since it contains full name.
            LastNameLabel.Visible = false;

            // Have the Initial and Last Name Labels be invisible.
            InitialLabel.Visible = false;

            // Retrieve Complete Dataset of Cardholders
            CardholdersDataset = DataAccess.RetrieveEntireCardholdersDataset();

            // Fill Card Levels with stuff
            var CardFillKey = CardholdersDataset.Tables["Cardholders"].Rows[BindingContext[CardholdersDataset, "Cardholders"].Position]["ID"].ToString().Trim();
            // The binding manager for the set just fetched starts at position 0, so this is the
            // first cardholder's ID. The table must hold at least one row here, because position
            // -1 is not a valid row index.
            FillCardLevels(CardFillKey);

            // Populate the Status Combo
            PopulateStatusCombo();

            // Bind the Controls in the Form
            BindControls(0);

            // Lock the controls in place
            LockControls();

            // Populate the Cardholder's Cards ListBox
            PopulateCardListBox();

            // Populate the Access Level combo box
            PopulateAccessLevelsCombo();
            // Get & Display the Photo for the Cardholder
            if (BindingContext[CardholdersDataset, "Cardholders"].Position != -1)
            {
                // Loads the photo of the row just bound; the -1 check covers a table with no rows.
                LoadCardholderImage(Conversions.ToString(CardholdersDataset.Tables["Cardholders"].Rows[BindingContext[CardholdersDataset, "Cardholders"].Position]["ID"]));
            }
            // Resets the shared inactivity counter, the same one the MouseMove handlers clear, so
            // opening the form counts as activity.
            Global.InactivityTimer = 0;

            // Set the form focus to the toolbar
            ToolBar1.Focus();

            // Setup control enablement/disablement
            TabControl1.SelectTab(0); // Start with the cards tab
            // Custom field names are read from the server last and replace the "Data N"
            // placeholder label texts.
            UpdateDataLabels();
        }

        /// <summary>
        /// One ToolTip serves both panic checkboxes with the same warning text.
        /// </summary>
        private void MakePanicCardsTooltip()
        {
            var panictooltip = new ToolTip();
            // AutoPopDelay of 20000 ms keeps the long warning up for 20 seconds; the 500 ms delays
            // show it half a second after hovering, and ShowAlways shows it even when the form is
            // not active.
            panictooltip.AutoPopDelay = 20000;
            panictooltip.InitialDelay = 500;
            panictooltip.ReshowDelay = 500;
            panictooltip.ShowAlways = true;
            var panictooltipinfo = "Panic mode features require a reliable connection to" + " the TORRELIO server software to implement lockdown over multiple controllers.  Controllers can lock down locally on activation." + "Use global panic mode at your own risk as we can not guaranty performance over various networks and server configurations.";

            panictooltip.SetToolTip(PanicSetCardChkBox, panictooltipinfo);
            panictooltip.SetToolTip(PanicResetCardChkbox, panictooltipinfo);
        }

        /// <summary>
        /// Each of the fourteen custom data labels gets its display name from FieldName using the
        /// keys "Data1" to "Data14", one lookup per label. The rename handlers call this again so a
        /// renamed field shows at once.
        /// </summary>
        private void UpdateDataLabels()
        {
            // Update the custom field names
            var DataLabelsInformation = new ServerDataAccess();
            Data1Label.Text = DataLabelsInformation.FieldName("Data1").Trim();
            Data2Label.Text = DataLabelsInformation.FieldName("Data2").Trim();
            Data3Label.Text = DataLabelsInformation.FieldName("Data3").Trim();
            Data4Label.Text = DataLabelsInformation.FieldName("Data4").Trim();
            Data5Label.Text = DataLabelsInformation.FieldName("Data5").Trim();
            Data6Label.Text = DataLabelsInformation.FieldName("Data6").Trim();
            Data7Label.Text = DataLabelsInformation.FieldName("Data7").Trim();
            Data8Label.Text = DataLabelsInformation.FieldName("Data8").Trim();
            Data9Label.Text = DataLabelsInformation.FieldName("Data9").Trim();
            Data10Label.Text = DataLabelsInformation.FieldName("Data10").Trim();
            Data11Label.Text = DataLabelsInformation.FieldName("Data11").Trim();
            Data12Label.Text = DataLabelsInformation.FieldName("Data12").Trim();
            Data13Label.Text = DataLabelsInformation.FieldName("Data13").Trim();
            Data14Label.Text = DataLabelsInformation.FieldName("Data14").Trim();
        }

        /// <summary>
        /// Single dispatcher for the toolbar: the clicked button's index in ToolBar1.Buttons
        /// selects the action. Inserting or reordering buttons in InitializeComponent would shift
        /// every case below. Indices with no case fall to default and do nothing.
        /// </summary>
        private void ToolBar1_ButtonClick(object sender, ToolBarButtonClickEventArgs e)
        {
            int CardholderPosition;
            byte[] AdminPasswordInBytes;
            Cryptography myCrypto;

            var DataAccess = new ServerDataAccess();
            // IndexOf counts the separators and the hidden Bulk button, so Edit is 0 and Refresh
            // is 17.
            int ButtonCounter = ToolBar1.Buttons.IndexOf(e.Button);            // This is the position of the button playing the event

            switch (ButtonCounter)
            {
                // Edit: reloads the record's cards, switches the toolbar to Cancel and Save,
                // unbinds the controls and fills them by hand. Typing then changes only the
                // controls, not the DataSet, so Cancel can rebind to unchanged data and Save reads
                // the control values.
                case 0:
                            // Put the Controls into the edit mode...
                    EditMode = 1;
                    // A new edit starts with an empty partial-sync queue, so IDs left from an
                    // earlier cancelled edit are not sent.
                    ModifiedIDs = Array.Empty<string>();
                    var EditingCardholderID = CardholdersDataset.Tables["Cardholders"].Rows[BindingContext[CardholdersDataset, "Cardholders"].Position]["ID"].ToString().Trim(); 
                     // Reloads CardLevels from the server so the edit starts from the stored card
                     // settings and drops any local leftovers.
                     FillCardLevels(EditingCardholderID);
                    // Only Cancel (3) and Save (4) stay usable. Close (15) and Refresh (17) are
                    // also disabled, so the record cannot be closed or reloaded in the middle of
                    // an edit.
                    ToolBar1.Buttons[0].Enabled = false;
                    ToolBar1.Buttons[1].Enabled = false;
                    ToolBar1.Buttons[3].Enabled = true;
                    ToolBar1.Buttons[4].Enabled = true;
                    ToolBar1.Buttons[6].Enabled = false;
                    ToolBar1.Buttons[8].Enabled = false;
                    ToolBar1.Buttons[10].Enabled = false;
                    ToolBar1.Buttons[12].Enabled = false;
                    ToolBar1.Buttons[13].Enabled = false;
                    ToolBar1.Buttons[15].Enabled = false;
                    ToolBar1.Buttons[17].Enabled = false;
                    Text = "User Data (Edit)";
                    LastNameTextBox.Visible = true;    // Switch out the combo box for the last name box
                    LastNameBox.Visible = false;  // Switch out the combo box for the last name box
                    FirstNameLabel.Text = "First Name";   // Change the first name label to "First Name"
                    LastNameLabel.Visible = true;   // Have the Last Name Label be visible for editing
                    InitialLabel.Visible = true;    // Have the Initial Label be visible for editing
                    LastNameBox.Enabled = true;
                    UnLockControls();
                    // UnLockControls runs first. UnBindControls then resets MaxLength on each text
                    // box, and FillControls copies the current row in, turning DBNull into empty
                    // text.
                    UnBindControls();

                    // Populate Controls with the proper data.
                    FillControls();
                    // With no cards the properties panel has nothing to show, so the panel and
                    // Remove stay disabled until AddButton or BulkEnrollButton adds a card.
                    if (CardListBox.Items.Count == 0)
                    {
                        CardNumber.Text = "";
                        RemoveButton.Enabled = false;
                        CardPropertiesBox.Enabled = false;
                    }

                    // An existing administrator gets the login and password fields enabled.
                    // UserIsAdmin records that status for the last-administrator check in
                    // CheckInputBeforeSaving.
                    if (AdminCheck.Checked)
                    {
                        AdminLoginName.Enabled = true;
                        AdminLogin.Enabled = true;
                        AdminPassword.Enabled = true;
                        AdminPWordLabel.Enabled = true;
                        AdminPasswordVerification.Enabled = true;
                        UserIsAdmin = true;
                    }

                    // Records the card shown after FillControls, so a Move during this edit starts
                    // from that card.
                    CardNumberInUse = CardNumber.Text.TrimEnd();
                    // Move is allowed only for a card that is already stored: the controls must be
                    // unlocked and the activation date must not be the "Not Saved to Database."
                    // text. The next two checks turn Move off again for that text or for an empty
                    // list.
                    if (!ControlsLocked)
                    {
                        if (ActivationDate.Text != "Not Saved to Database.")
                        {
                            MoveButton.Enabled = true;
                        }
                    }
                    if (ActivationDate.Text == "Not Saved to Database.")
                    {
                        MoveButton.Enabled = false;
                    }
                    if (CardListBox.Items.Count == 0)
                    {
                        MoveButton.Enabled = false;
                    }
                    // CardsToMove gets its empty table here, so pending moves belong to this edit
                    // only and MoveButton_Click has a table to add to.
                    CreateCardsToMoveDataset();

                    // Disable the selection of the id.
                    IDLabel.Enabled = false;
                    // The record ID cannot change while editing, so its label and box are greyed
                    // out.
                    CardHolderIDText.Enabled = false;
                    break;

                        // New 
                        case 1:
                    // New: sets EditMode 2 and empties the CardLevels table and the partial-sync
                    // queue. The controls are unlocked, unbound and cleared, and the photo is
                    // removed, so Save stores only a photo taken for this record.
                    EditMode = 2;
                    CreateEmptyCardLevels();
                    ModifiedIDs = Array.Empty<string>();
                    ToolBar1.Buttons[0].Enabled = false;
                    ToolBar1.Buttons[1].Enabled = false;
                    ToolBar1.Buttons[3].Enabled = true;
                    ToolBar1.Buttons[4].Enabled = true;
                    ToolBar1.Buttons[6].Enabled = false;
                    ToolBar1.Buttons[8].Enabled = false;
                    ToolBar1.Buttons[10].Enabled = false;
                    ToolBar1.Buttons[12].Enabled = false;
                    ToolBar1.Buttons[13].Enabled = false;
                    ToolBar1.Buttons[15].Enabled = false;
                    ToolBar1.Buttons[17].Enabled = false;
                    CardNumber.Text = "";
                    CardHolderIDText.Text = "";
                    Text = "User Data (New)";
                    LastNameTextBox.Visible = true;       // Switch out the combo box for the last name box
                    LastNameBox.Visible = false;     // Switch out the combo box for the last name box
                    FirstNameLabel.Text = "First Name";      // Change the first name label to "First Name"
                    LastNameLabel.Visible = true;      // Have the Last Name Label be visible for editing
                    InitialLabel.Visible = true;       // Have the Initial Label be visible for editing
                    UnLockControls();
                    UnBindControls();
                    // ClearControls also empties CardListBox, so the card check below finds zero
                    // items and the card panel stays disabled until a card is added.
                    ClearControls();
                    CardNumberInUse = CardNumber.Text.TrimEnd();
                    // A new cardholder has no stored cards, so there is nothing to move.
                    MoveButton.Enabled = false;
                    IDLabel.Enabled = false;
                    CardHolderIDText.Enabled = false;
                    PictureBox1.Image = null;

                    if (CardListBox.Items.Count == 0)
                    {
                        CardNumber.Text = "";
                        RemoveButton.Enabled = false;
                        CardPropertiesBox.Enabled = false;
                    }
                    
                    // Puts the cursor in the first-name box, the first field of the new record.
                    FirstName.Focus();
                    break;

        // Cancel: returns to browse mode and rebinds at the current position. Edits existed only
        // in the controls, so rebinding shows the stored values again. Pending moves in
        // CardsToMove are not applied, because only Save calls MoveAllSelectedCards.
        case 3:
                            // Put the Controls into Browse Mode...
                    ToolBar1.Buttons[0].Enabled = true;
                    ToolBar1.Buttons[1].Enabled = true;
                    ToolBar1.Buttons[3].Enabled = false;
                    ToolBar1.Buttons[4].Enabled = false;
                    ToolBar1.Buttons[6].Enabled = true;
                    ToolBar1.Buttons[8].Enabled = true;
                    ToolBar1.Buttons[10].Enabled = true;
                    ToolBar1.Buttons[12].Enabled = true;
                    ToolBar1.Buttons[13].Enabled = true;
                    ToolBar1.Buttons[15].Enabled = true;
                    ToolBar1.Buttons[17].Enabled = true;
                    Text = "User Data (Browse)";
                    LockControls();

                    // Have the last name combo box be visible
                    LastNameTextBox.Visible = false;    // Switch out the combo box for the last name box
                    LastNameBox.Visible = true;  // Switch out the combo box for the last name box
                    FirstNameLabel.Text = "Name";   // Change the first name label to "First Name"
                                                    // Have the first name label spell out "Name" rather than "First Name" since it contains full name.
                    LastNameLabel.Visible = false;   // Have the Last Name Label be visible for editing
                    InitialLabel.Visible = false;    // Have the Initial Label be visible for editing

                    // Bind the Controls in the Form
                    BindControls(BindingContext[CardholdersDataset, "Cardholders"].Position);
                    // Reloads the cards of the bound row from the server, discarding the
                    // CardLevels changes made during this edit.
                    RefreshCardListBox();

                    // Reset status variable
                    UserIsAdmin = false;
                    // Turns back on the record ID label and box that Edit and New grey out.
                    IDLabel.Enabled = true;
                    CardHolderIDText.Enabled = true;
                            
                    // Get & Display the Photo for the Cardholder
                    if (BindingContext[CardholdersDataset, "Cardholders"].Position != -1)
                    {
                        // Reloads the stored photo, replacing any image captured but not saved.
                        LoadCardholderImage(Conversions.ToString(CardholdersDataset.Tables["Cardholders"].Rows[BindingContext[CardholdersDataset, "Cardholders"].Position]["ID"]));
                    }

                    // Stop Preview window if it's currently active
                    StopPreviewWindow();
                    break;

                // Save: validates first. On failure it shows the message and stays in edit or new
                // mode with the controls unlocked, so the input can be corrected. On success the
                // form returns to browse mode and EditMode picks update (1) or insert (2). Both
                // paths end by reloading the DataSet and rebinding at the saved record's row,
                // found by ID.
                case 4:
                            // Save any new/changed data in the dataset...
                    ChangesMade = true;
                    Text = "User Data (Browse)";
                    string InputCheck; // checked once: the check itself re-ticks the last administrator
                    // CheckInputBeforeSaving returns "OK" or the first error message; any other
                    // string blocks the save.
                    if ((InputCheck = CheckInputBeforeSaving()) != "OK")
                    {
                        Interaction.MsgBox(InputCheck, MsgBoxStyle.OkOnly);
                    }
                    else
                    {
                        // Browse-mode toolbar, the same pattern Cancel sets.
                        ToolBar1.Buttons[0].Enabled = true;
                        ToolBar1.Buttons[1].Enabled = true;
                        ToolBar1.Buttons[3].Enabled = false;
                        ToolBar1.Buttons[4].Enabled = false;
                        ToolBar1.Buttons[6].Enabled = true;
                        ToolBar1.Buttons[8].Enabled = true;
                        ToolBar1.Buttons[10].Enabled = true;
                        ToolBar1.Buttons[12].Enabled = true;
                        ToolBar1.Buttons[13].Enabled = true;
                        ToolBar1.Buttons[15].Enabled = true;
                        ToolBar1.Buttons[17].Enabled = true;
                        LastNameTextBox.Visible = false;                // Change name box back to a combo box...
                        LastNameBox.Visible = true;                         // Change name box back to a combo box...
                        FirstNameLabel.Text = "Name";                       // Switch the first name label to just name...
                        LastNameLabel.Visible = false;                  // Hide the Last Name Label...
                        InitialLabel.Visible = false;                   // Hide the Initial Label...
                        // Edit or New already removed the bindings. Clearing them again leaves no
                        // stale binding for BindControls to collide with after the reload.
                        UnBindControls();                            // Unbind the controls in the form...
                        // Row index of the edited record in the current set, read before the set
                        // is replaced below.
                        int CardholderPos = BindingContext[CardholdersDataset, "Cardholders"].Position;
                        // Update path. The password bytes stay empty unless the record is marked
                        // as an administrator.
                        if (EditMode == 1)
                        {

                            // EditMode 1 saves the updated data onto the current database
                            AdminPasswordInBytes = new byte[0];
                            myCrypto = new Cryptography();
                            if (AdminCheck.Checked)
                            {
                                // How the bytes are formed from the trimmed password is left to
                                // CreateDBPassword.
                                AdminPasswordInBytes = myCrypto.CreateDBPassword((AdminPassword.Text.TrimEnd()));
                            }
                            // Despite its name, this holds the cardholder's value from the ID
                            // column, not a row position. It keys the update, the card query and
                            // the search for the record after the reload.
                            CardholderPosition = Conversions.ToInteger(CardholdersDataset.Tables["Cardholders"].Rows[CardholderPos]["ID"]);

                            // Get the current position in the dataset to save changes to...
                            var FirstNameValue = FirstName.Text.TrimEnd();
                            var LastNameValue = LastNameTextBox.Text.TrimEnd();
                            var InitialValue = Initial.Text.TrimEnd();
                            var Address1Value = Address1Text.Text.TrimEnd();
                            var Address2Value = Address2Text.Text.TrimEnd();
                            var CityValue = CityText.Text.TrimEnd();
                            var StateVal = StateText.Text.TrimEnd();
                            var CountryValue = CountryText.Text.TrimEnd();
                            var ZipValue = ZipText.Text.TrimEnd();
                            var Phone1Value = Phone1Text.Text.TrimEnd();
                            var Phone2Value = Phone2Text.Text.TrimEnd();
                            var PhoneCellValue = PhoneCellText.Text.TrimEnd();
                            var CompanyValue = CompanyText.Text.TrimEnd();
                            var PositionValue = PositionText.Text.TrimEnd();
                            var DepartmentValue = DepartmentText.Text.TrimEnd();
                            var FaxValue = FaxText.Text.TrimEnd();
                            var EmailValue = EmailText.Text.TrimEnd();
                            var WebValue = WebText.Text.TrimEnd();
                            var Data1Value = Data1Text.Text.TrimEnd();
                            var Data2Value = Data2Text.Text.TrimEnd();
                            var Data3Value = Data3Text.Text.TrimEnd();
                            var Data4Value = Data4Text.Text.TrimEnd();
                            var Data5Value = Data5Text.Text.TrimEnd();
                            var Data6Value = Data6Text.Text.TrimEnd();
                            var Data7Value = Data7Text.Text.TrimEnd();
                            var Data8Value = Data8Text.Text.TrimEnd();
                            var Data9Value = Data9Text.Text.TrimEnd();
                            var Data10Value = Data10Text.Text.TrimEnd();
                            var Data11Value = Data11Text.Text.TrimEnd();
                            var Data12Value = Data12Text.Text.TrimEnd();
                            var Data13Value = Data13Text.Text.TrimEnd();
                            var Data14Value = Data14Text.Text.TrimEnd();
                            var NotesValue = NotesText.Text.TrimEnd();
                            // Converting the CheckState gives true for Checked and Indeterminate
                            // and false for Unchecked.
                            bool IsCardholderAdmin = Conversions.ToBoolean(AdminCheck.CheckState);
                            var AdminLoginValue = AdminLogin.Text.TrimEnd();

                            // Update data layer 
                            DataAccess.UpdateCardholderInformation(FirstNameValue, LastNameValue, InitialValue, Address1Value, 
                                Address2Value, CityValue, StateVal, CountryValue, ZipValue, Phone1Value, Phone2Value, 
                                PhoneCellValue, CompanyValue, PositionValue, DepartmentValue, FaxValue, EmailValue, WebValue, 
                                Data1Value, Data2Value, Data3Value, Data4Value, Data5Value, Data6Value, Data7Value, Data8Value, 
                                Data9Value, Data10Value, Data11Value, Data12Value, Data13Value, Data14Value, NotesValue, 
                                IsCardholderAdmin, AdminLoginValue, AdminPasswordInBytes, ChangePasswordForAdmin, CardholderPosition.ToString());

                            // Update Image for this cardholder
                            if (PictureBox1.Image != null)
                            {
                                // The photo is re-encoded as JPEG in memory, whatever format it
                                // was captured or loaded in.
                                var PhotoStreamMemory = new MemoryStream();
                                PictureBox1.Image.Save(PhotoStreamMemory, System.Drawing.Imaging.ImageFormat.Jpeg);
                                var PhotoByteArray = PhotoStreamMemory.GetBuffer();
                                PhotoStreamMemory.Close();
                                // The ID is read again from the binding position. The set has not
                                // been reloaded yet, so this is the same row as CardholderPos.
                                DataAccess.SaveCardholderImage(Conversions.ToString(CardholdersDataset.Tables["Cardholders"].Rows[BindingContext[CardholdersDataset, "Cardholders"].Position]["ID"]).TrimEnd(), PhotoByteArray);
                            }


                            //  only Add Card IDs if they didn't already exist in the card levels table...
                            string currentCardholderID = CardholdersDataset.Tables["Cardholders"].Rows[CardholderPos]["ID"].ToString().Trim();
                            // Lists the cards stored for this cardholder before they are deleted
                            // below, so the cards this edit removed can be logged.
                            var AllMatchingCards = DataAccess.RetrieveCustomDataset("SELECT CardID FROM Cards WHERE CardholderID = '" + CardholderPosition.ToString() + "'", "Cards");

                            // This logs cards that are in the server but not in the client.
                            for (int i = 0, loopTo = AllMatchingCards.Tables["Cards"].Rows.Count - 1; i <= loopTo; i++)
                            {
                                // One pass per stored card with an inner scan over CardLevels; 5
                                // stored cards and 4 local ones mean up to 20 comparisons.
                                string updatedCardToken = AllMatchingCards.Tables["Cards"].Rows[i]["CardID"].ToString().Trim();
                                // The flag turns true when the stored card is found in CardLevels,
                                // so the log entry below is written only for cards missing from
                                // it.
                                bool NotInLevelsTable = false;
                                for (int j = 0, loopTo1 = CardLevels.Tables["Cards"].Rows.Count - 1; j <= loopTo1; j++)
                                {
                                    if ((CardLevels.Tables["Cards"].Rows[j]["CardID"].ToString().Trim() ?? "") == (updatedCardToken ?? ""))
                                    {
                                        NotInLevelsTable = true;
                                        break;
                                    }
                                }
                                // Cards taken out with Remove are absent from CardLevels, and each
                                // gets one log entry.
                                if (!NotInLevelsTable)
                                    DataAccess.Log(("Card removed: ") + updatedCardToken, "MESSAGE", 721, "", "", "", "", "", "", Global.AdminName, "", "", Environment.MachineName.Trim(), "", "", "");
                            }

                            // Replace rather than merge: every stored card of this cardholder is
                            // deleted and the whole CardLevels table is written back, so local
                            // edits, additions and removals all take effect together.
                            DataAccess.DeleteAllCardsWithCertainCardholderID(currentCardholderID);

                            // Add the card dataset to the DB
                            for (int i = 0, loopTo5 = CardLevels.Tables["Cards"].Rows.Count - 1; i <= loopTo5; i++)
                                CardLevels.Tables["Cards"].Rows[i]["DateCulture"] = CultureInfo.CurrentCulture.ToString();

                            // The loop above stamps each row's DateCulture with the current
                            // culture name. ExpirationDate holds culture-formatted short-date
                            // text, and the day and month order differs between cultures such as
                            // en-US and en-GB.
                            DataAccess.AddCardDatasetToDatabase(CardLevels, currentCardholderID);
                            UserIsAdmin = false;
                            // Runs after the cards are re-added. A moved card is still in
                            // CardLevels, so it was just written back under this cardholder;
                            // MoveCardToNewUser now reassigns it, making the move the last write
                            // for that card.
                            MoveAllSelectedCards();
                            // The partial-sync request is a one-column table named "Cards" with a
                            // CardID column, the same names CardLevels uses, so SavePartialSyncIDs
                            // gets the same shape from both save paths.
                            var PartialSyncCardIDs = new DataSet();
                            var PartialSyncTable = new DataTable("Cards");
                            PartialSyncTable.Columns.Add("CardID");
                            PartialSyncCardIDs.Tables.Add(PartialSyncTable);

                            // Convert modifiedIDs into PartialSync Table
                            int i0 = 0;
                            // Copies each queued ID into its own row; i0 tracks the same position
                            // as the foreach.
                            foreach (string card in ModifiedIDs)
                            {
                                var NewPartialSyncRow = PartialSyncCardIDs.Tables["Cards"].NewRow();
                                (NewPartialSyncRow)[0] = ModifiedIDs[i0];
                                i0 = i0 + 1;
                                PartialSyncCardIDs.Tables["Cards"].Rows.Add(NewPartialSyncRow);
                            }
                            // Only the IDs touched during this edit are sent, not every card of
                            // the cardholder as on the insert path.
                            DataAccess.SavePartialSyncIDs(PartialSyncCardIDs);
                            DataAccess.DatabaseLastChangeStamp();
                            LockControls();
                            // Replaces the DataSet with the server's current rows, so the name
                            // list and the bound fields show what was stored.
                            CardholdersDataset = DataAccess.RetrieveEntireCardholdersDataset();
                            int CardPosition = 0;
                            // The fresh set may order its rows differently, so the saved record is
                            // found again by ID; position 0 is used if no row matches.
                            for (int i = 0, loopTo6 = CardholdersDataset.Tables["Cardholders"].Rows.Count - 1; i <= loopTo6; i++)
                            {
                                if ((CardholdersDataset.Tables["Cardholders"].Rows[i]["ID"].ToString().Trim() ?? "") == (CardholderPosition.ToString().Trim() ?? ""))
                                {
                                    CardPosition = i;
                                    break;
                                }
                            }
                            // Creates the bindings against the new set at the found row;
                            // RefreshCardListBox further down reads this position.
                            BindControls(CardPosition);
                        }
                        // Insert path: the server returns the new cardholder's ID, which then keys
                        // the photo, the cards, and the search for the record's row after the
                        // reload.
                        if (EditMode == 2)
                        {
                            // Mode 2 adds a new dataset to the current records

                            // Add the new cardholder information to the cardholders table
                            AdminPasswordInBytes = new byte[0];
                            myCrypto = new Cryptography();
                            if (AdminCheck.Checked)
                            {
                                AdminPasswordInBytes = myCrypto.CreateDBPassword((AdminPassword.Text.TrimEnd()));
                            }
                            // Sends the same fields as the update path, trimmed the same way.
                            // There is no password-change flag, because CheckInputBeforeSaving
                            // already required a password for a new administrator.
                            var NewCardholderID = DataAccess.AddCardholderToDatabase(FirstName.Text.TrimEnd(), LastNameTextBox.Text.TrimEnd(), Initial.Text.TrimEnd(),
                                Address1Text.Text.TrimEnd(), Address2Text.Text.TrimEnd(), CityText.Text.TrimEnd(), StateText.Text.TrimEnd(),  
                                CountryText.Text.TrimEnd(), ZipText.Text.TrimEnd(), Phone1Text.Text.TrimEnd(), Phone2Text.Text.TrimEnd(), 
                                PhoneCellText.Text.TrimEnd(), CompanyText.Text.TrimEnd(), PositionText.Text.TrimEnd(), DepartmentText.Text.TrimEnd(), 
                                FaxText.Text.TrimEnd(), EmailText.Text.TrimEnd(), WebText.Text.TrimEnd(), Data1Text.Text.TrimEnd(), Data2Text.Text.TrimEnd(), 
                                Data3Text.Text.TrimEnd(), Data4Text.Text.TrimEnd(), Data5Text.Text.TrimEnd(), Data6Text.Text.TrimEnd(), Data7Text.Text.TrimEnd(), 
                                Data8Text.Text.TrimEnd(), Data9Text.Text.TrimEnd(), Data10Text.Text.TrimEnd(), Data11Text.Text.TrimEnd(), Data12Text.Text.TrimEnd(), 
                                Data13Text.Text.TrimEnd(), Data14Text.Text.TrimEnd(), NotesText.Text.TrimEnd(), Conversions.ToBoolean(AdminCheck.CheckState), 
                                AdminLogin.Text.TrimEnd(), AdminPasswordInBytes);


                            // The log text reads "Card Holder Added: Last, First by Admin: name",
                            // built from the trimmed values just saved.
                            var AddCardholderDetails = "Card Holder Added: " + LastNameTextBox.Text.TrimEnd() + ", " + FirstName.Text.TrimEnd() + " by Admin: " + Global.AdminName.TrimEnd();
                            DataAccess.Log(AddCardholderDetails, "MESSAGE", 20, "", "", "", "", "", "", "", "", "", "", "", "", Global.AdminID);

                            // Put the image in this CHs image field...
                            if (PictureBox1.Image != null)
                            {
                                var PhotoStreamMemory = new MemoryStream();
                                PictureBox1.Image.Save(PhotoStreamMemory, System.Drawing.Imaging.ImageFormat.Jpeg);
                                var PhotoByteArray = PhotoStreamMemory.GetBuffer();
                                PhotoStreamMemory.Close();
                                // The photo is stored under the new ID returned above.
                                DataAccess.SaveCardholderImage(NewCardholderID.ToString(), PhotoByteArray);
                            }

                            // Add the new card dataset to the cards table with the new cardholder link
                            for (int i = 0, loopTo7 = CardLevels.Tables["Cards"].Rows.Count - 1; i <= loopTo7; i++)
                                CardLevels.Tables["Cards"].Rows[i]["DateCulture"] = CultureInfo.CurrentCulture.ToString();
                            // Every card row is stamped with the current culture before the
                            // insert, as on the update path; no delete step is needed for a record
                            // created just now.
                            DataAccess.AddCardDatasetToDatabase(CardLevels, NewCardholderID.ToString());

                            // Save all new or edited card IDs for partial syncs
                            DataAccess.SavePartialSyncIDs(CardLevels);
                            // The call above queues all cards of the new record for partial sync
                            // by passing CardLevels itself, which has the same "Cards"/CardID
                            // shape as the update path's table.
                            LockControls();

                            // Update the local table
                            CardholdersDataset = DataAccess.RetrieveEntireCardholdersDataset();

                            // Bind them...
                            int CardPosition = 0;
                            // Finds the new record by ID in the reloaded set, using position 0 if
                            // it is not there.
                            for (int i = 0, loopTo8 = CardholdersDataset.Tables["Cardholders"].Rows.Count - 1; i <= loopTo8; i++)
                            {
                                if ((CardholdersDataset.Tables["Cardholders"].Rows[i]["ID"].ToString().Trim() ?? "") == (NewCardholderID.ToString().Trim() ?? ""))
                                {
                                    CardPosition = i;
                                    break;
                                }
                            }
                            BindControls(CardPosition);
                        }
                        // Both change stamps are written after either path; the update path has
                        // already written the database stamp once, before the reload.
                        DataAccess.DatabaseLastChangeStamp();
                        DataAccess.CardholdersLastChangeStamp();
                        AdminPasswordVerification.Text = "";
                        // Selects the first card so the panel shows it; RefreshCardListBox below
                        // rebuilds the list and selects index 0 again.
                        if (CardListBox.Items.Count > 0)
                        {
                            CardListBox.SelectedIndex = 0;
                        }

                        // When changing the last names box, it must reset the first card in the box...
                        if (CardListBox.Items.Count > 0)
                        {
                            // CardNumber now holds the first card from the selection above, so
                            // that card's activation date is looked up.
                            ActivationDate.Text = DataAccess.LookupCardActivationDate(CardNumber.Text);
                        }
                        RefreshCardListBox();
                        // The flag is cleared last because BindControls above set AdminPassword to
                        // empty, which counts as a text change when the box held text.
                        ChangePasswordForAdmin = false;
                        IDLabel.Enabled = true;
                        CardHolderIDText.Enabled = true;
                    }

                    break;

                    // Delete: asks for confirmation, then removes the cardholder's cards and the
                    // cardholder on the server and queues the removed card IDs for partial sync.
                    // Whatever the answer, the set is reloaded and the form rebinds at the first
                    // row. The Delete button stays off while the prompt is open and comes back on
                    // at the end.
                    case 6:
                            // Delete this cardholder's info...
                    ChangesMade = true;
                    ToolBar1.Buttons[6].Enabled = false;
                    // Only the Yes button continues; No goes straight to the reload below.
                    if (Interaction.MsgBox("Are you sure you want to delete this user?", MsgBoxStyle.Question | MsgBoxStyle.YesNo, "Delete User?") == MsgBoxResult.Yes)
                    {
                        // Get the current cardholder position, cardholder ID, and name information
                        UnBindControls();
                        ClearControls();
                        CardholderPosition = BindingContext[CardholdersDataset, "Cardholders"].Position;
                        // Here the value really is the binding position; it goes through a string
                        // back to the same integer for row indexing.
                        int CardholderPositionInteger = Conversions.ToInteger(CardholderPosition.ToString().Trim());
                        var CardholderName = CardholdersDataset.Tables["Cardholders"].Rows[CardholderPositionInteger]["FirstName"].ToString().Trim();
                        var CardholderLastName = CardholdersDataset.Tables["Cardholders"].Rows[CardholderPositionInteger]["LastName"].ToString().Trim();
                        // The ID, last name and first name are read before anything is deleted,
                        // because the delete and log calls need them.
                        var CardholderUniqueIDForLocalDatabase = CardholdersDataset.Tables["Cardholders"].Rows[CardholderPositionInteger]["ID"].ToString().Trim();

                        // Verify that the user isn't an admin. There needs to be at least one admin in the system at all times for
                        // Access authentication
                        if (DataAccess.NumberOfAdmins() == 1 & DataAccess.IsCardholderAdmin(CardholderUniqueIDForLocalDatabase))
                        {
                            // Reached when NumberOfAdmins is exactly 1 and this record is an
                            // administrator. Because & does not short-circuit, both server queries
                            // run even when the count is not 1.
                            Interaction.MsgBox("There must be at least one administrator with each system to ensure that someone can log in.  Please do not delete all of the Administrators.", MsgBoxStyle.OkOnly);
                            ToolBar1.Buttons[6].Enabled = true;
                            break;
                        }

                        var GetCardIDs = "SELECT CardID FROM Cards WHERE CardholderID ='" + Conversions.ToInteger(CardholderUniqueIDForLocalDatabase) + "';";
                        // The card IDs are fetched before the cards are deleted, since afterwards
                        // the query would find none; they are then handed to SavePartialSyncIDs.
                        var CardIDsForPartialSync = DataAccess.RetrieveCustomDataset(GetCardIDs, "Cards");

                        // Delete all the cards associated with the cardholder
                        DataAccess.DeleteAllCardsWithCertainCardholderID(CardholderUniqueIDForLocalDatabase);
                        DataAccess.SavePartialSyncIDs(CardIDsForPartialSync);

                        // Delete the cardholder
                        DataAccess.DeleteCardholderByID(CardholderUniqueIDForLocalDatabase, CardholderLastName.Trim() + "," + CardholderName.Trim(), Global.AdminID);
                    }

                    // Cancel Editing mode and reset the controls to the new data...
                    UnBindControls();
                    // The reloaded set gets a new binding manager starting at position 0, so
                    // RefreshCardListBox below loads the first cardholder's cards, matching
                    // BindControls(0).
                    CardholdersDataset = DataAccess.RetrieveEntireCardholdersDataset();

                    // Refresh the card list box with new information...
                    RefreshCardListBox();
                    DataAccess.CardholdersLastChangeStamp();
                    DataAccess.DatabaseLastChangeStamp();
                    BindControls(0);  // This has to be a zero
                    // Turns the Delete button back on after it was disabled at the start of this
                    // case.
                    ToolBar1.Buttons[6].Enabled = true;
                    break;

                     // Search: a modal dialog returns the chosen cardholder's ID in IDFound, which
                     // is empty when nothing was chosen. The row with that ID becomes the binding
                     // position and its cards are loaded.
                     case 10:
                var CardholderSearch = new Search(); 
                    // Search for an existing cardholder...
                    CardholderSearch.ShowDialog();
                    if (!string.IsNullOrEmpty(CardholderSearch.IDFound))
                    {
                    
                        // Linear scan over all rows, comparing each row's ID without trailing
                        // spaces; the first match wins and the loop ends.
                        for (int i = 0, loopTo10 = CardholdersDataset.Tables["Cardholders"].Rows.Count - 1; i <= loopTo10; i++)
                        {
                            if ((Conversions.ToString(CardholdersDataset.Tables["Cardholders"].Rows[i]["ID"]).TrimEnd() ?? "") == (CardholderSearch.IDFound ?? ""))
                            {
                                BindingContext[CardholdersDataset, "Cardholders"].Position = i;
                                FillCardLevels(CardholdersDataset.Tables["Cardholders"].Rows[BindingContext[CardholdersDataset, "Cardholders"].Position]["ID"].ToString().Trim());
                                RefreshCardListBox();

                                // A cardholder with no cards leaves nothing selected, so the panel
                                // fields are blanked by hand.
                                if (CardListBox.Items.Count == 0)
                                {
                                    CardNumber.Text = "";
                                    AccessLevelsCombo.Text = "";
                                    StatusCombo.Text = "";
                                    ActivationDate.Text = "";
                                }

                                break;
                            }
                        }
                    }

                    break;

                // Prev: the binding manager clamps the position, so at row 0 it stays 0 and the
                // same cardholder's cards and photo are loaded again. With 5 rows at position 2,
                // Prev moves to 1 and loads row 1's cards.
                case 12:
                            // Move back one card....

                    BindingContext[CardholdersDataset, "Cardholders"].Position -= 1;
                    FillCardLevels(CardholdersDataset.Tables["Cardholders"].Rows[BindingContext[CardholdersDataset, "Cardholders"].Position]["ID"].ToString().Trim());
                    RefreshCardListBox();

                    if (CardListBox.Items.Count == 0)
                    {
                        CardNumber.Text = "";
                        AccessLevelsCombo.Text = "";
                        StatusCombo.Text = "";
                        ActivationDate.Text = "";
                    }
                    // The photo is loaded by the trimmed ID at the new position.
                    if (BindingContext[CardholdersDataset, "Cardholders"].Position != -1)
                    {
                        var PhotoKey = Conversions.ToString(CardholdersDataset.Tables["Cardholders"].Rows[BindingContext[CardholdersDataset, "Cardholders"].Position]["ID"]).Trim();
                        LoadCardholderImage(PhotoKey);
                    }

                    break;

                // Next: the mirror of Prev. At the last row, position 4 of 5, the position stays
                // 4.
                case 13:
                            // Move forward one card
                    BindingContext[CardholdersDataset, "Cardholders"].Position += 1;
                    FillCardLevels(CardholdersDataset.Tables["Cardholders"].Rows[BindingContext[CardholdersDataset, "Cardholders"].Position]["ID"].ToString().Trim());
                    RefreshCardListBox();

                    if (CardListBox.Items.Count == 0)
                    {
                        CardNumber.Text = "";
                        AccessLevelsCombo.Text = "";
                        StatusCombo.Text = "";
                        ActivationDate.Text = "";
                    }
                    if (BindingContext[CardholdersDataset, "Cardholders"].Position != -1)
                    {
                        var PhotoKey = Conversions.ToString(CardholdersDataset.Tables["Cardholders"].Rows[BindingContext[CardholdersDataset, "Cardholders"].Position]["ID"]).Trim();
                        LoadCardholderImage(PhotoKey);
                    }

                    break;

                // Close only closes the form; the server command, if any, is sent from the
                // FormClosed handler.
                case 15:
                            // Close the Editing Form...
                    Close();
                    break;

                // Refresh: drops the bindings, fetches the set again and rebinds at row 0.
                // RefreshCardListBox runs on the new manager's starting position 0, so the card
                // list and the bound fields both show the first cardholder.
                case 17:
                            // Reload the cardholders from the server...
                    UnBindControls();
                    CardholdersDataset = DataAccess.RetrieveEntireCardholdersDataset();
                    RefreshCardListBox();
                    BindControls(0);
                    break;
                default:
                    break; // Just do nothing if the test doesn't yield anything we know about
            }
        }

        /// <summary>
        /// Requires Enabled as well as Checked, so changes to the bound check box while it is
        /// disabled in browse mode leave the admin fields off. It also enables the confirmation
        /// label and box, which UnLockControls leaves alone.
        /// </summary>
        private void AdminCheck_CheckedChanged(object sender, EventArgs e)
        {
            // Set the admin controls to enabled or disabled based on whether or not Administrator is checked
            if (AdminCheck.Checked & AdminCheck.Enabled)
            {
                AdminLogin.Enabled = true;
                AdminPassword.Enabled = true;
                AdminLoginName.Enabled = true;
                AdminPWordLabel.Enabled = true;
                AdminPWordLabelV.Enabled = true;
                AdminPasswordVerification.Enabled = true;
            }
            else
            {
                AdminLogin.Enabled = false;
                AdminPassword.Enabled = false;
                AdminLoginName.Enabled = false;
                AdminPWordLabel.Enabled = false;
                AdminPWordLabelV.Enabled = false;
                AdminPasswordVerification.Enabled = false;
            }
        }

        /// <summary>
        /// Shows a file picker limited to BMP, JPEG and GIF names and reports the chosen path in a
        /// message box.
        /// </summary>
        private void PhotoBrowseButton_Click(object sender, EventArgs e)
        {

            // Establish the image types this form can accept
            OpenFileDialog1.Filter = "*.bmp|*.bmp|*.jpg|*.jpg|*.gif|*.gif";
            // The Filter string above alternates display text and pattern, separated by |, giving
            // three choices.
            OpenFileDialog1.Title = "Add Photo";

            // If a file has been selected then place it in the text box provided
            if (OpenFileDialog1.ShowDialog() == DialogResult.OK)
            {
                Interaction.MsgBox(OpenFileDialog1.FileName);
            }
        }

        /// <summary>
        /// Browse-mode lock: text boxes become read-only, so their bound text stays visible and
        /// selectable, while the buttons, combos, admin controls and camera controls are disabled.
        /// ControlsLocked records the state for the Move button logic.
        /// </summary>
        private void LockControls()
        {
            // Lock
            FirstName.ReadOnly = true;
            // Also hides the edit-only last-name box; the callers show LastNameBox in its place.
            LastNameTextBox.Visible = false;
            Initial.ReadOnly = true;
            Address1Text.ReadOnly = true;
            Address2Text.ReadOnly = true;
            CityText.ReadOnly = true;
            StateText.ReadOnly = true;
            ZipText.ReadOnly = true;
            CountryText.ReadOnly = true;
            Phone1Text.ReadOnly = true;
            Phone2Text.ReadOnly = true;
            PhoneCellText.ReadOnly = true;
            FaxText.ReadOnly = true;
            CompanyText.ReadOnly = true;
            PositionText.ReadOnly = true;
            EmailText.ReadOnly = true;
            WebText.ReadOnly = true;
            Data1Text.ReadOnly = true;
            Data2Text.ReadOnly = true;
            Data3Text.ReadOnly = true;
            Data4Text.ReadOnly = true;
            Data5Text.ReadOnly = true;
            Data6Text.ReadOnly = true;
            Data7Text.ReadOnly = true;
            Data8Text.ReadOnly = true;
            Data9Text.ReadOnly = true;
            Data10Text.ReadOnly = true;
            Data11Text.ReadOnly = true;
            Data12Text.ReadOnly = true;
            Data13Text.ReadOnly = true;
            Data14Text.ReadOnly = true;
            NotesText.ReadOnly = true;
            DepartmentText.ReadOnly = true;
            AdminCheck.Enabled = false;
            AdminLogin.Enabled = false;
            AdminPassword.Enabled = false;
            AdminPasswordVerification.Enabled = false;
            AddButton.Enabled = false;
            RemoveButton.Enabled = false;
            BulkEnrollButton.Enabled = false;
            StatusCombo.Enabled = false;
            AccessLevelsCombo.Enabled = false;
            CardNumberText.Enabled = false;
            ActivationDateText.Enabled = false;
            CardNumber.Enabled = false;
            ActivationDate.Enabled = false;
            StatusText.Enabled = false;
            // Disabling the group box disables every control inside it, including the panic
            // checkboxes and the expiry controls.
            CardPropertiesBox.Enabled = false;
            BulkEnrollButton.Enabled = false;
            MoveButton.Enabled = false;
            BtnPreview.Enabled = false;
            BtnCancel.Enabled = false;
            BtnCapturePhoto.Enabled = false;
            lstVideoSources.Enabled = false;
            PictureSourceLabel.Enabled = false;
            BtnClear.Enabled = false;
            // Read by the card selection code and the Edit case before they enable Move.
            ControlsLocked = true;
        }

        /// <summary>
        /// Edit-mode unlock: reverses LockControls for the fields, the card buttons and the camera
        /// list. Move, Capture and Cancel are left for their own flows to enable. Admin login and
        /// password open only if the record is already an administrator; the confirmation box is
        /// left to AdminCheck_CheckedChanged and the Edit case.
        /// </summary>
        private void UnLockControls()
        {
            // Unlock
            FirstName.ReadOnly = false;
            LastNameTextBox.Visible = true;
            Initial.ReadOnly = false;
            Address1Text.ReadOnly = false;
            Address2Text.ReadOnly = false;
            CityText.ReadOnly = false;
            StateText.ReadOnly = false;
            ZipText.ReadOnly = false;
            CountryText.ReadOnly = false;
            Phone1Text.ReadOnly = false;
            Phone2Text.ReadOnly = false;
            PhoneCellText.ReadOnly = false;
            FaxText.ReadOnly = false;
            CompanyText.ReadOnly = false;
            PositionText.ReadOnly = false;
            EmailText.ReadOnly = false;
            WebText.ReadOnly = false;
            Data1Text.ReadOnly = false;
            Data2Text.ReadOnly = false;
            Data3Text.ReadOnly = false;
            Data4Text.ReadOnly = false;
            Data5Text.ReadOnly = false;
            Data6Text.ReadOnly = false;
            Data7Text.ReadOnly = false;
            Data8Text.ReadOnly = false;
            Data9Text.ReadOnly = false;
            Data10Text.ReadOnly = false;
            Data11Text.ReadOnly = false;
            Data12Text.ReadOnly = false;
            Data13Text.ReadOnly = false;
            Data14Text.ReadOnly = false;
            NotesText.ReadOnly = false;
            DepartmentText.ReadOnly = false;
            AdminCheck.Enabled = true;
            if (AdminCheck.CheckState == CheckState.Checked)
            {
                AdminLogin.Enabled = true;
            }
            if (AdminCheck.CheckState == CheckState.Checked)
            {
                AdminPassword.Enabled = true;
            }
            AddButton.Enabled = true;
            // Remove is enabled even when the list is empty; the Edit and New cases turn it off
            // again when there are no cards.
            RemoveButton.Enabled = true;
            StatusCombo.Enabled = true;
            AccessLevelsCombo.Enabled = true;
            CardNumberText.Enabled = true;
            ActivationDateText.Enabled = true;
            CardNumber.Enabled = true;
            ActivationDate.Enabled = true;
            StatusText.Enabled = true;
            // The Edit and New cases disable this panel again when the list is empty.
            CardPropertiesBox.Enabled = true;
            BulkEnrollButton.Enabled = true;
            PictureSourceLabel.Enabled = true;
            BtnPreview.Enabled = true;
            BtnClear.Enabled = true;
            lstVideoSources.Enabled = true;
            ControlsLocked = false;
        }

        /// <summary>
        /// Binds each profile field to its Cardholders column and then sets the binding position,
        /// so the controls show row Position. Adding a binding to a property that already has one
        /// throws, so each call must follow UnBindControls or come on a fresh form. Save, for
        /// example, calls UnBindControls, reloads the set, then calls this with the saved row's
        /// index.
        /// </summary>
        private void BindControls(int Position)
        {

            // Bind the data
            FirstName.DataBindings.Add("Text", CardholdersDataset, "Cardholders.FirstName".Trim());
            // The drop-down's items come from the table itself and display FullName. Its Text is
            // also bound, through the DataSet path, to the same column.
            LastNameBox.DataSource = CardholdersDataset.Tables["Cardholders"];
            LastNameBox.DisplayMember = "FullName".Trim();
            LastNameBox.DataBindings.Add("Text", CardholdersDataset, "Cardholders.FullName".Trim());
            LastNameTextBox.DataBindings.Add("Text", CardholdersDataset, "Cardholders.Lastname".Trim());
            Initial.DataBindings.Add("Text", CardholdersDataset, "Cardholders.Initial".Trim());
            Address1Text.DataBindings.Add("Text", CardholdersDataset, "Cardholders.Address1".Trim());
            Address2Text.DataBindings.Add("Text", CardholdersDataset, "Cardholders.Address2".Trim());
            CityText.DataBindings.Add("Text", CardholdersDataset, "Cardholders.City".Trim());
            StateText.DataBindings.Add("Text", CardholdersDataset, "Cardholders.State".Trim());
            CountryText.DataBindings.Add("Text", CardholdersDataset, "Cardholders.Country".Trim());
            ZipText.DataBindings.Add("Text", CardholdersDataset, "Cardholders.Zip".Trim());
            Phone1Text.DataBindings.Add("Text", CardholdersDataset, "Cardholders.Phone1".Trim());
            Phone2Text.DataBindings.Add("Text", CardholdersDataset, "Cardholders.Phone2".Trim());
            PhoneCellText.DataBindings.Add("Text", CardholdersDataset, "Cardholders.PhoneCell".Trim());
            CompanyText.DataBindings.Add("Text", CardholdersDataset, "Cardholders.Company".Trim());
            PositionText.DataBindings.Add("Text", CardholdersDataset, "Cardholders.Position".Trim());
            DepartmentText.DataBindings.Add("Text", CardholdersDataset, "Cardholders.Department".Trim());
            FaxText.DataBindings.Add("Text", CardholdersDataset, "Cardholders.Fax".Trim());
            EmailText.DataBindings.Add("Text", CardholdersDataset, "Cardholders.Email".Trim());
            WebText.DataBindings.Add("Text", CardholdersDataset, "Cardholders.Web".Trim());
            Data1Text.DataBindings.Add("Text", CardholdersDataset, "Cardholders.Data1".Trim());
            Data2Text.DataBindings.Add("Text", CardholdersDataset, "Cardholders.Data2".Trim());
            Data3Text.DataBindings.Add("Text", CardholdersDataset, "Cardholders.Data3".Trim());
            Data4Text.DataBindings.Add("Text", CardholdersDataset, "Cardholders.Data4".Trim());
            Data5Text.DataBindings.Add("Text", CardholdersDataset, "Cardholders.Data5".Trim());
            Data6Text.DataBindings.Add("Text", CardholdersDataset, "Cardholders.Data6".Trim());
            Data7Text.DataBindings.Add("Text", CardholdersDataset, "Cardholders.Data7".Trim());
            Data8Text.DataBindings.Add("Text", CardholdersDataset, "Cardholders.Data8".Trim());
            Data9Text.DataBindings.Add("Text", CardholdersDataset, "Cardholders.Data9".Trim());
            Data10Text.DataBindings.Add("Text", CardholdersDataset, "Cardholders.Data10".Trim());
            Data11Text.DataBindings.Add("Text", CardholdersDataset, "Cardholders.Data11".Trim());
            Data12Text.DataBindings.Add("Text", CardholdersDataset, "Cardholders.Data12".Trim());
            Data13Text.DataBindings.Add("Text", CardholdersDataset, "Cardholders.Data13".Trim());
            Data14Text.DataBindings.Add("Text", CardholdersDataset, "Cardholders.Data14".Trim());
            NotesText.DataBindings.Add("Text", CardholdersDataset, "Cardholders.Notes".Trim());
            // AdminCheck binds Checked, not Text, to AdminBoolean. In browse mode it is disabled,
            // so AdminCheck_CheckedChanged keeps the admin fields off.
            AdminCheck.DataBindings.Add("Checked", CardholdersDataset, "Cardholders.AdminBoolean");
            AdminLogin.DataBindings.Add("Text", CardholdersDataset, "Cardholders.AdminLogin".Trim());
            CardHolderIDText.DataBindings.Add("Text", CardholdersDataset, "Cardholders.ID".Trim());
            // The password is not bound or shown; it is emptied for each bound record.
            AdminPassword.Text = "";
            // Set last so the bindings just added show this row; the binding manager clamps a
            // value outside the row range.
            BindingContext[CardholdersDataset, "Cardholders"].Position = Position;
        }

        /// <summary>
        /// Removes every binding BindControls added and resets the typing limits. Edit, New, Save,
        /// Delete and Refresh call it before text is filled in or the set is replaced, so these
        /// limits are the ones in force while editing.
        /// </summary>
        private void UnBindControls()
        {

            // UnBind the data and set the Max lengths for the textboxes again...
            FirstName.DataBindings.Clear();
            // MaxLength limits only what the user types; text set by code, as FillControls does,
            // can be longer.
            FirstName.MaxLength = 20;
            LastNameBox.DataBindings.Clear();
            LastNameTextBox.DataBindings.Clear();
            LastNameTextBox.MaxLength = 50;
            Initial.DataBindings.Clear();
            Initial.MaxLength = 2;
            Address1Text.DataBindings.Clear();
            Address1Text.MaxLength = 40;
            Address2Text.DataBindings.Clear();
            Address2Text.MaxLength = 40;
            CityText.DataBindings.Clear();
            CityText.MaxLength = 30;
            StateText.DataBindings.Clear();
            StateText.MaxLength = 30;
            CountryText.DataBindings.Clear();
            CountryText.MaxLength = 50;
            ZipText.DataBindings.Clear();
            ZipText.MaxLength = 20;
            Phone1Text.DataBindings.Clear();
            Phone1Text.MaxLength = 20;
            Phone2Text.DataBindings.Clear();
            Phone2Text.MaxLength = 20;
            PhoneCellText.DataBindings.Clear();
            PhoneCellText.MaxLength = 20;
            CompanyText.DataBindings.Clear();
            // CompanyText has no limit in InitializeComponent; from here on, editing caps it at
            // 60.
            CompanyText.MaxLength = 60;
            PositionText.DataBindings.Clear();
            PositionText.MaxLength = 40;
            DepartmentText.DataBindings.Clear();
            DepartmentText.MaxLength = 40;
            FaxText.DataBindings.Clear();
            FaxText.MaxLength = 20;
            EmailText.DataBindings.Clear();
            // Email and Web allow 100 characters in InitializeComponent but only 40 once this has
            // run.
            EmailText.MaxLength = 40;
            WebText.DataBindings.Clear();
            WebText.MaxLength = 40;
            Data1Text.DataBindings.Clear();
            Data1Text.MaxLength = 40;
            Data2Text.DataBindings.Clear();
            Data2Text.MaxLength = 40;
            Data3Text.DataBindings.Clear();
            Data3Text.MaxLength = 40;
            Data4Text.DataBindings.Clear();
            Data4Text.MaxLength = 40;
            Data5Text.DataBindings.Clear();
            Data5Text.MaxLength = 40;
            Data6Text.DataBindings.Clear();
            Data6Text.MaxLength = 40;
            Data7Text.DataBindings.Clear();
            Data7Text.MaxLength = 40;
            Data8Text.DataBindings.Clear();
            Data8Text.MaxLength = 40;
            Data9Text.DataBindings.Clear();
            Data9Text.MaxLength = 40;
            Data10Text.DataBindings.Clear();
            Data10Text.MaxLength = 40;
            Data11Text.DataBindings.Clear();
            Data11Text.MaxLength = 40;
            Data12Text.DataBindings.Clear();
            Data12Text.MaxLength = 40;
            Data13Text.DataBindings.Clear();
            Data13Text.MaxLength = 40;
            Data14Text.DataBindings.Clear();
            Data14Text.MaxLength = 40;
            NotesText.DataBindings.Clear();
            NotesText.MaxLength = 6000;
            AdminCheck.DataBindings.Clear();
            AdminLogin.DataBindings.Clear();
            AdminLogin.MaxLength = 20;
            // BindControls never binds the password box, so this Clear removes nothing; its limit
            // is reset with the rest.
            AdminPassword.DataBindings.Clear();
            CardHolderIDText.DataBindings.Clear();
            AdminPassword.MaxLength = 20;
        }

        /// <summary>
        /// Blanks every field for a new record, unchecks AdminCheck and empties the card list.
        /// </summary>
        private void ClearControls()
        {

            // Clear the controls...
            FirstName.Text = "";
            LastNameBox.Text = "";
            LastNameTextBox.Text = "";
            Initial.Text = "";
            Address1Text.Text = "";
            Address2Text.Text = "";
            CityText.Text = "";
            StateText.Text = "";
            CountryText.Text = "";
            ZipText.Text = "";
            Phone1Text.Text = "";
            Phone2Text.Text = "";
            PhoneCellText.Text = "";
            CompanyText.Text = "";
            PositionText.Text = "";
            DepartmentText.Text = "";
            FaxText.Text = "";
            EmailText.Text = "";
            WebText.Text = "";
            Data1Text.Text = "";
            Data2Text.Text = "";
            Data3Text.Text = "";
            Data4Text.Text = "";
            Data5Text.Text = "";
            Data6Text.Text = "";
            Data7Text.Text = "";
            Data8Text.Text = "";
            Data9Text.Text = "";
            Data10Text.Text = "";
            Data11Text.Text = "";
            Data12Text.Text = "";
            Data13Text.Text = "";
            Data14Text.Text = "";
            NotesText.Text = "";
            // Unchecking raises AdminCheck_CheckedChanged when the box was checked, which turns
            // the admin fields off.
            AdminCheck.Checked = false;
            AdminLogin.Text = "";
            AdminPassword.Text = "";
            AdminPasswordVerification.Text = "";
            CardHolderIDText.Text = "";
            // Removes the list items only; CardLevels keeps its rows, so New builds its empty
            // table separately.
            CardListBox.Items.Clear();
        }

        /// <summary>
        /// Copies the current row into the unbound controls for editing, turning each DBNull into
        /// empty text and trimming trailing spaces. It reads the row at the binding position, so it
        /// must run while that position still points at the record chosen for Edit.
        /// </summary>
        private void FillControls()
        {

            // Fill the controls in manually so they may be edited...
            var CurrentRow = BindingContext[CardholdersDataset, "Cardholders"].Position;
            // Reused for every column: "" for DBNull, otherwise the trimmed text, then copied into
            // the matching control.
            string ValueToPassIntoText;
            if (CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["FirstName"] == System.DBNull.Value)
            {
                ValueToPassIntoText = "";
            }
            else
            {
                ValueToPassIntoText = Conversions.ToString(CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["FirstName"]).TrimEnd();
            }

            FirstName.Text = ValueToPassIntoText;
            if (CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["LastName"] == System.DBNull.Value)
            {
                ValueToPassIntoText = "";
            }
            else
            {
                ValueToPassIntoText = Conversions.ToString(CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["LastName"]).TrimEnd();
            }

            LastNameTextBox.Text = ValueToPassIntoText;
            if (CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["Initial"] == System.DBNull.Value)
            {
                ValueToPassIntoText = "";
            }
            else
            {
                ValueToPassIntoText = Conversions.ToString(CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["Initial"]).TrimEnd();
            }

            Initial.Text = ValueToPassIntoText;
            if (CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["Address1"] == System.DBNull.Value)
            {
                ValueToPassIntoText = "";
            }
            else
            {
                ValueToPassIntoText = Conversions.ToString(CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["Address1"]).TrimEnd();
            }

            Address1Text.Text = ValueToPassIntoText;
            if (CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["Address2"] == System.DBNull.Value)
            {
                ValueToPassIntoText = "";
            }
            else
            {
                ValueToPassIntoText = Conversions.ToString(CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["Address2"]).TrimEnd();
            }

            Address2Text.Text = ValueToPassIntoText;
            if (CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["City"] == System.DBNull.Value)
            {
                ValueToPassIntoText = "";
            }
            else
            {
                ValueToPassIntoText = Conversions.ToString(CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["City"]).TrimEnd();
            }

            CityText.Text = ValueToPassIntoText;
            if (CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["State"] == System.DBNull.Value)
            {
                ValueToPassIntoText = "";
            }
            else
            {
                ValueToPassIntoText = Conversions.ToString(CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["State"]).TrimEnd();
            }

            StateText.Text = ValueToPassIntoText;
            if (CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["Country"] == System.DBNull.Value)
            {
                ValueToPassIntoText = "";
            }
            else
            {
                ValueToPassIntoText = Conversions.ToString(CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["Country"]).TrimEnd();
            }

            CountryText.Text = ValueToPassIntoText;
            if (CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["Zip"] == System.DBNull.Value)
            {
                ValueToPassIntoText = "";
            }
            else
            {
                ValueToPassIntoText = Conversions.ToString(CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["Zip"]).TrimEnd();
            }

            ZipText.Text = ValueToPassIntoText;
            if (CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["Phone1"] == System.DBNull.Value)
            {
                ValueToPassIntoText = "";
            }
            else
            {
                ValueToPassIntoText = Conversions.ToString(CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["Phone1"]).TrimEnd();
            }

            Phone1Text.Text = ValueToPassIntoText;
            if (CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["Phone2"] == System.DBNull.Value)
            {
                ValueToPassIntoText = "";
            }
            else
            {
                ValueToPassIntoText = Conversions.ToString(CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["Phone2"]).TrimEnd();
            }

            Phone2Text.Text = ValueToPassIntoText;
            if (CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["PhoneCell"] == System.DBNull.Value)
            {
                ValueToPassIntoText = "";
            }
            else
            {
                ValueToPassIntoText = Conversions.ToString(CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["PhoneCell"]).TrimEnd();
            }

            PhoneCellText.Text = ValueToPassIntoText;
            if (CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["Company"] == System.DBNull.Value)
            {
                ValueToPassIntoText = "";
            }
            else
            {
                ValueToPassIntoText = Conversions.ToString(CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["Company"]).TrimEnd();
            }

            CompanyText.Text = ValueToPassIntoText;
            if (CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["Position"] == System.DBNull.Value)
            {
                ValueToPassIntoText = "";
            }
            else
            {
                ValueToPassIntoText = Conversions.ToString(CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["Position"]).TrimEnd();
            }

            PositionText.Text = ValueToPassIntoText;
            if (CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["Department"] == System.DBNull.Value)
            {
                ValueToPassIntoText = "";
            }
            else
            {
                ValueToPassIntoText = Conversions.ToString(CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["Department"]).TrimEnd();
            }

            DepartmentText.Text = ValueToPassIntoText;
            if (CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["Fax"] == System.DBNull.Value)
            {
                ValueToPassIntoText = "";
            }
            else
            {
                ValueToPassIntoText = Conversions.ToString(CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["Fax"]).TrimEnd();
            }

            FaxText.Text = ValueToPassIntoText;
            if (CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["Email"] == System.DBNull.Value)
            {
                ValueToPassIntoText = "";
            }
            else
            {
                ValueToPassIntoText = Conversions.ToString(CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["Email"]).TrimEnd();
            }

            EmailText.Text = ValueToPassIntoText;
            if (CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["Web"] == System.DBNull.Value)
            {
                ValueToPassIntoText = "";
            }
            else
            {
                ValueToPassIntoText = Conversions.ToString(CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["Web"]).TrimEnd();
            }

            WebText.Text = ValueToPassIntoText;
            if (CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["Data1"] == System.DBNull.Value)
            {
                ValueToPassIntoText = "";
            }
            else
            {
                ValueToPassIntoText = Conversions.ToString(CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["Data1"]).TrimEnd();
            }

            Data1Text.Text = ValueToPassIntoText;
            if (CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["Data2"] == System.DBNull.Value)
            {
                ValueToPassIntoText = "";
            }
            else
            {
                ValueToPassIntoText = Conversions.ToString(CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["Data2"]).TrimEnd();
            }

            Data2Text.Text = ValueToPassIntoText;
            if (CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["Data3"] == System.DBNull.Value)
            {
                ValueToPassIntoText = "";
            }
            else
            {
                ValueToPassIntoText = Conversions.ToString(CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["Data3"]).TrimEnd();
            }

            Data3Text.Text = ValueToPassIntoText;
            if (CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["Data4"] == System.DBNull.Value)
            {
                ValueToPassIntoText = "";
            }
            else
            {
                ValueToPassIntoText = Conversions.ToString(CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["Data4"]).TrimEnd();
            }

            Data4Text.Text = ValueToPassIntoText;
            if (CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["Data5"] == System.DBNull.Value)
            {
                ValueToPassIntoText = "";
            }
            else
            {
                ValueToPassIntoText = Conversions.ToString(CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["Data5"]).TrimEnd();
            }

            Data5Text.Text = ValueToPassIntoText;
            if (CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["Data6"] == System.DBNull.Value)
            {
                ValueToPassIntoText = "";
            }
            else
            {
                ValueToPassIntoText = Conversions.ToString(CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["Data6"]).TrimEnd();
            }

            Data6Text.Text = ValueToPassIntoText;
            if (CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["Data7"] == System.DBNull.Value)
            {
                ValueToPassIntoText = "";
            }
            else
            {
                ValueToPassIntoText = Conversions.ToString(CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["Data7"]).TrimEnd();
            }

            Data7Text.Text = ValueToPassIntoText;
            if (CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["Data8"] == System.DBNull.Value)
            {
                ValueToPassIntoText = "";
            }
            else
            {
                ValueToPassIntoText = Conversions.ToString(CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["Data8"]).TrimEnd();
            }

            Data8Text.Text = ValueToPassIntoText;
            if (CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["Data9"] == System.DBNull.Value)
            {
                ValueToPassIntoText = "";
            }
            else
            {
                ValueToPassIntoText = Conversions.ToString(CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["Data9"]).TrimEnd();
            }

            Data9Text.Text = ValueToPassIntoText;
            if (CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["Data10"] == System.DBNull.Value)
            {
                ValueToPassIntoText = "";
            }
            else
            {
                ValueToPassIntoText = Conversions.ToString(CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["Data10"]).TrimEnd();
            }

            Data10Text.Text = ValueToPassIntoText;
            if (CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["Data11"] == System.DBNull.Value)
            {
                ValueToPassIntoText = "";
            }
            else
            {
                ValueToPassIntoText = Conversions.ToString(CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["Data11"]).TrimEnd();
            }

            Data11Text.Text = ValueToPassIntoText;
            if (CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["Data12"] == System.DBNull.Value)
            {
                ValueToPassIntoText = "";
            }
            else
            {
                ValueToPassIntoText = Conversions.ToString(CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["Data12"]).TrimEnd();
            }

            Data12Text.Text = ValueToPassIntoText;
            if (CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["Data13"] == System.DBNull.Value)
            {
                ValueToPassIntoText = "";
            }
            else
            {
                ValueToPassIntoText = Conversions.ToString(CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["Data13"]).TrimEnd();
            }

            Data13Text.Text = ValueToPassIntoText;
            if (CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["Data14"] == System.DBNull.Value)
            {
                ValueToPassIntoText = "";
            }
            else
            {
                ValueToPassIntoText = Conversions.ToString(CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["Data14"]).TrimEnd();
            }

            Data14Text.Text = ValueToPassIntoText;
            if (CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["Notes"] == System.DBNull.Value)
            {
                ValueToPassIntoText = "";
            }
            else
            {
                ValueToPassIntoText = Conversions.ToString(CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["Notes"]).TrimEnd();
            }

            NotesText.Text = ValueToPassIntoText;
            // AdminBoolean is converted to bool, with DBNull counting as not an administrator.
            // Setting Checked raises AdminCheck_CheckedChanged when the value changes, and the
            // check box is already enabled at this point in Edit, so the admin fields follow it.
            if (CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["AdminBoolean"] == System.DBNull.Value)
            {
                AdminCheck.Checked = false;
            }
            else
            {
                AdminCheck.Checked = Conversions.ToBoolean(CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["AdminBoolean"]);
            }

            if (CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["AdminLogin"] == System.DBNull.Value)
            {
                ValueToPassIntoText = "";
            }
            else
            {
                ValueToPassIntoText = Conversions.ToString(CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["AdminLogin"]).TrimEnd();
            }

            AdminLogin.Text = ValueToPassIntoText;
            // The password is not loaded from the row. The box stays empty unless the user types a
            // new one, which sets ChangePasswordForAdmin.
            AdminPassword.Text = "";
            if (CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["ID"] == System.DBNull.Value)
            {
                ValueToPassIntoText = "";
            }
            else
            {
                ValueToPassIntoText = Conversions.ToString(CardholdersDataset.Tables["Cardholders"].Rows[CurrentRow]["ID"]).TrimEnd();
            }

            CardHolderIDText.Text = ValueToPassIntoText;
        }

        /// <summary>
        /// Adds one card typed into the AddCard dialog. The card must not be assigned to anyone on
        /// the server or already be in this list. An accepted ID goes into the list and into
        /// CardLevels with default settings and becomes the selected card. An ID longer than
        /// LongestCardLength, while syncable devices exist, gets a full-sync warning and is not
        /// queued; otherwise it is queued for partial sync.
        /// </summary>
        private void AddButton_Click(object sender, EventArgs e)
        {

            // Add a new card to the cardholder...
            var DataAccess = new ServerDataAccess();
            var AddCardform = new AddCard();
            AddCardform.ShowDialog(this);
            // The dialog text must be non-empty and ButtonClicked must be "OK"; & evaluates both
            // sides.
            if (!string.IsNullOrEmpty(AddCardform.CardID.Text) & AddCardform.ButtonClicked == "OK")
            {
                // A true result is treated as the ID already being in use, which the message in
                // the last else branch reports.
                bool CardIsAvailable = DataAccess.CheckForCardID(AddCardform.CardID.Text);
                if (!CardIsAvailable)
                {
                    bool card_already_existed = false;

                    // Don't add the card if there is a card in the box already...
                    for (int i = 0, loopTo = CardListBox.Items.Count - 1; i <= loopTo; i++)
                    {
                        // Compares the dialog's untrimmed text with each listed ID and keeps
                        // scanning to the end even after a match.
                        if ((Conversions.ToString(CardListBox.Items[i]) ?? "") == (AddCardform.CardID.Text ?? ""))
                            card_already_existed = true;
                    }
                    if (!card_already_existed)
                    {
                        // Normal route, everything runs OK, card ID doesn't exist in the various tables
                        CardListBox.Items.Add(AddCardform.CardID.Text.TrimEnd());
                        // Selecting the new last item on the next line raises
                        // CardListBox_SelectedIndexChanged, which fills the panel from the row
                        // added here.
                        AddCardToCardLevels(AddCardform.CardID.Text.TrimEnd());
                        CardListBox.SelectedIndex = CardListBox.Items.Count - 1;
                        // With LongestCardLength 8 and a syncable device present, ID 123456789 (9
                        // characters) gets the warning and stays out of ModifiedIDs, while the
                        // 8-character 12345678 is queued.
                        if (AddCardform.CardID.Text.Trim().Length > DataAccess.LongestCardLength() & SyncableDevicesPresent())
                        {
                            Interaction.MsgBox("The card ID entered is longer in length than the device memories are formatted for." + "  Please perform a full sync after editing this record.", MsgBoxStyle.Exclamation, "Full Sync Required");
                        }
                        else
                        {
                            AddCardIDToModifiedList(AddCardform.CardID.Text.Trim());
                        }
                    }
                    else
                    {
                        Interaction.MsgBox("This Card ID has already been added to this cardholder.  Please enter a unique card ID.", MsgBoxStyle.OkOnly);
                    }
                }
                else
                {
                    Interaction.MsgBox("This card is already assigned to another Cardholder. Please check your card number.", MsgBoxStyle.OkOnly);
                }
            }
            // Runs even when the dialog was cancelled, so the card controls reflect whether any
            // card is listed.
            if (CardListBox.Items.Count > 0)
            {
                RemoveButton.Enabled = true;
                CardPropertiesBox.Enabled = true;
            }
        }

        /// <summary>
        /// Rebuilds the list from CardLevels in row order and selects the first card, which raises
        /// the selection handler to fill the panel. It runs after FillCardLevels, so the list and
        /// the table agree row for row.
        /// </summary>
        private void PopulateCardListBox()
        {
            int cr = CardLevels.Tables["Cards"].Rows.Count;
            CardListBox.Items.Clear();
            // cr was read before the clear; each item is the raw CardID cell value.
            for (int i = 0, loopTo = cr - 1; i <= loopTo; i++)
                CardListBox.Items.Add(CardLevels.Tables["Cards"].Rows[i]["CardID"]);
            if (CardListBox.Items.Count > 0)
            {
                CardListBox.SelectedIndex = 0;
            }
        }

        /// <summary>
        /// Copies the combo's index into the dataset's binding position, which drives the bound
        /// profile fields, then loads the picked cardholder's cards.
        /// </summary>
        private void LastNameBox_SelectionChangeCommitted(object sender, EventArgs e)
        {
            // This works because the combo's items are the table's rows in order, so the item
            // index equals the row index.
            BindingContext[CardholdersDataset, "Cardholders"].Position = LastNameBox.SelectedIndex;
            var CardFillKey = (CardholdersDataset.Tables["Cardholders"].Rows[BindingContext[CardholdersDataset, "Cardholders"].Position]["ID"].ToString().Trim());

            // The status list is refilled after the cards are loaded, so the panel's status text
            // has items to match.
            FillCardLevels(CardFillKey);
            PopulateCardListBox();
            PopulateStatusCombo();
        }

        /// <summary>
        /// Removes the selected card from the list and from CardLevels and queues its ID whatever
        /// its length. The item above the removed one is selected next, or the first item. Removing
        /// index 2 of 4 leaves 3 items and selects index 1; removing the last index 3 of 4 selects
        /// index 0.
        /// </summary>
        private void RemoveButton_Click(object sender, EventArgs e)
        {

            // Remove a card from the list box and the output dataset
            int SelectedOld = 0;
            // Needs a selected item; with none, nothing is removed and only the selection and
            // button states are updated.
            if (CardListBox.Items.Count > 0 & CardListBox.SelectedIndex != -1)
            {
                SelectedOld = CardListBox.SelectedIndex;
                var StringToRemove = CardListBox.Items[CardListBox.SelectedIndex].ToString().Trim();
                CardListBox.Items.RemoveAt(CardListBox.SelectedIndex);
                // DataRow.Delete on a row in Added state removes it from the table at once. Every
                // row here was added with Rows.Add since the table was last rebuilt, so the table
                // shrinks and its indexes stay in step with the list.
                DeleteCardFromCardLevels(StringToRemove);
                AddCardIDToModifiedList(StringToRemove);
            }
            // SelectedOld < Count holds when the removed item was not the last one, and
            // SelectedOld > 0 when it was not the first.
            if (CardListBox.Items.Count > 0 & SelectedOld < CardListBox.Items.Count & SelectedOld > 0)
            {
                CardListBox.SelectedIndex = SelectedOld - 1;
            }
            else if (CardListBox.Items.Count > 0)
            {
                CardListBox.SelectedIndex = 0;
            }
            if (CardListBox.Items.Count == 0)
            {
                RemoveButton.Enabled = false;
                CardPropertiesBox.Enabled = false;
            }
        }

        /// <summary>
        /// Validates the record before saving and returns "OK" or the text of the first failing
        /// rule. The rules run in this order: admin login present, admin password present (new
        /// records, or edits that changed it), admin login unique, last name present, the only
        /// administrator not demoted, and password confirmation. The caller shows the message and
        /// stays in edit mode.
        /// </summary>
        public string CheckInputBeforeSaving()
        {
            // Check to ensure that certain data is correct before saving it...
            var CheckInputForErrors = new ServerDataAccess();
            string ToReturn;
            // First rule: a record marked as an administrator needs a login name.
            if (AdminCheck.CheckState == CheckState.Checked & string.IsNullOrEmpty(AdminLogin.Text))
            {
                ToReturn = "The Administrator name must be complete if the Administrator option is selected.\r" + "Please supply a name for the Administrator.";
                return ToReturn;
            }
            else
            {
                // A new administrator must have a password, since none has been stored yet.
                if (AdminCheck.CheckState == CheckState.Checked & string.IsNullOrEmpty(AdminPassword.Text) & EditMode == 2)
                {
                    ToReturn = "The Administrator password must be complete if the Administrator option is selected.\r" + "Please supply a password for the Administrator.";
                    return ToReturn;
                }

                // When editing, an empty password is an error only after the box was changed; if
                // it was left untouched, no password is required.
                if (AdminCheck.CheckState == CheckState.Checked & string.IsNullOrEmpty(AdminPassword.Text) & EditMode == 1 & ChangePasswordForAdmin)
                {
                    ToReturn = "The Administrator password must be complete if the Administrator option is selected.\r" + "Please supply a password for the Administrator.";
                    return ToReturn;
                }
            }
            // The record's own ID is passed along with the login. A true result from
            // CheckForAdminLogin counts as a duplicate, but only when AdminCheck is checked.
            if (CheckInputForErrors.CheckForAdminLogin(AdminLogin.Text.TrimEnd(), CardHolderIDText.Text.Trim()) & AdminCheck.CheckState == CheckState.Checked)
            {
                ToReturn = "The Administrator Login is not unique.  Please re-enter a unique" + " Login name for this Administrator.";
                return ToReturn;
            }
            if (string.IsNullOrEmpty(LastNameTextBox.Text.Trim()))
            {
                ToReturn = "The user's last name should be specified.  Please enter a last name.";
                return ToReturn;
            }
            // Blocks demoting the last administrator: the count is at most 1, this record was an
            // administrator when Edit began, and the box is now unchecked.
            if (CheckInputForErrors.NumberOfAdmins() <= 1 & UserIsAdmin & !AdminCheck.Checked)
            {
                AdminCheck.Checked = true;
                ToReturn = "There must be at least one administrator in your database.  Leave" + " this user as an administrator until an additional administrator is added.";
                return ToReturn;
            }
            // Password confirmation is required for a new record, for a record that was not an
            // administrator before this edit, or when the password box was changed. An existing
            // administrator saved without touching the password skips it.
            if (AdminCheck.Checked & (EditMode == 2 | !UserIsAdmin | ChangePasswordForAdmin))
            {
                var VerifiedAdminPassword = (AdminPasswordVerification.Text.Trim());
                var AdminPasswordValue = (AdminPassword.Text.Trim());
                // Both values are trimmed before the comparison, so leading or trailing spaces in
                // either box do not cause a mismatch.
                var correctPass = (AdminPasswordValue ?? "") == (VerifiedAdminPassword ?? "");
                if (!correctPass)
                {
                    ToReturn = "Please verify that the password entered matches in both Administrator password fields.";
                    return ToReturn;
                }
                // Count() counts the characters of the untrimmed confirmation text, and 3 or fewer
                // fail: "abc" is rejected, "abcd" passes.
                if (AdminPasswordVerification.Text.Count() <= 3)
                {
                    ToReturn = "AdminPasswords must have atleast 4 characters minimum.";
                    return ToReturn;
                }
            }
            return "OK";
        }

        /// <summary>
        /// Moving the mouse over the form resets the shared inactivity counter to 0.
        /// </summary>
        private void CardholdersForm_MouseMove(object sender, MouseEventArgs e)
        {
            Global.InactivityTimer = 0;
        }

        /// <summary>
        /// Same reset as the form's handler, for movement over the tab control.
        /// </summary>
        private void TabControl1_MouseMove(object sender, MouseEventArgs e)
        {
            Global.InactivityTimer = 0;
        }

        /// <summary>
        /// Same reset, for movement over the toolbar.
        /// </summary>
        private void ToolBar1_MouseMove(object sender, MouseEventArgs e)
        {
            Global.InactivityTimer = 0;
        }

        /// <summary>
        /// Shows the selected card's settings: its number, its activation date from the server, and
        /// the status, access level, expiry and panic flags from its CardLevels row. With nothing
        /// selected the panel is blanked and the expiry date set to a month ahead. Setting the
        /// checkboxes can raise their change handlers, which write the values back into the same
        /// row.
        /// </summary>
        private void CardListBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            ServerDataAccess DataAccess = new ServerDataAccess();
            if (CardListBox.SelectedItems.Count != 0)
            {
                CardNumber.Text = CardListBox.SelectedItems[0].ToString();
                // One server lookup per selection.
                var ActivationDateFromDatabase = DataAccess.LookupCardActivationDate(CardNumber.Text);
                ActivationDate.Text = ActivationDateFromDatabase;
                var SetCardStatusComboBox = TableStatus(CardNumber.Text);
                StatusCombo.Text = SetCardStatusComboBox;
                // TableStatus and TableLevel return "" when the card has no row. A level of "NA"
                // shows as No Access, and any other level as "ID - Name", matching the combo's
                // items.
                var TableLevelValue = TableLevel(CardNumber.Text);
                if (TableLevelValue != "NA")
                {
                    AccessLevelsCombo.Text = TableLevelValue.TrimEnd() + " - " + DataAccess.RetrieveAccessLevelName(TableLevelValue);
                }
                else
                {
                    AccessLevelsCombo.Text = "No Access";
                }
                // Keeps the trimmed number for Move and for the row lookup below.
                CardNumberInUse = CardNumber.Text.TrimEnd();
                if (!ControlsLocked)
                {
                    if (ActivationDate.Text != "Not Saved to Database.")
                    {
                        MoveButton.Enabled = true;
                    }
                }
                if (ActivationDate.Text == "Not Saved to Database.")
                {
                    MoveButton.Enabled = false;
                }
                // FindCardNumberIndex returns 0 when nothing matches.
                int RelavantIndex = FindCardNumberIndex(CardNumberInUse);
                // Flags are stored as text such as "True", and Conversions.ToBoolean turns them
                // back into bool.
                if (Conversions.ToBoolean(CardLevels.Tables["Cards"].Rows[RelavantIndex]["CardExpires"]))
                {
                    CardExpires.Checked = true;
                }
                else
                {
                    CardExpires.Checked = false;
                }
                // The picker is set only when the row has a date; otherwise it keeps its current
                // value.
                if (!string.IsNullOrEmpty(CardLevels.Tables["Cards"].Rows[RelavantIndex]["ExpirationDate"].ToString()))
                {
                    ExpirationDatePicker.Value = Conversions.ToDate(CardLevels.Tables["Cards"].Rows[RelavantIndex]["ExpirationDate"]);
                }
                if (Conversions.ToBoolean(CardLevels.Tables["Cards"].Rows[RelavantIndex]["PanicModeSetCard"]))
                {
                    PanicSetCardChkBox.Checked = true;
                }
                else
                {
                    PanicSetCardChkBox.Checked = false;
                }
                if (Conversions.ToBoolean(CardLevels.Tables["Cards"].Rows[RelavantIndex]["PanicModeResetCard"]))
                {
                    PanicResetCardChkbox.Checked = true;
                }
                else
                {
                    PanicResetCardChkbox.Checked = false;
                }
            }
            else
            {
                // No selection: clear the panel. The guard at the top of the expiry and panic
                // handlers keeps these resets from writing into CardLevels.
                CardNumber.Text = "";
                ActivationDate.Text = "";
                AccessLevelsCombo.Text = "";
                MoveButton.Enabled = false;
                // The default expiry shown is a month from now, the same offset
                // AddCardToCardLevels gives new cards.
                ExpirationDatePicker.Value = DateTime.Now.AddMonths(1);
                CardExpires.Checked = false;
                PanicSetCardChkBox.Checked = false;
                PanicResetCardChkbox.Checked = false;
            }
        }

        /// <summary>
        /// Fills the level list with "No Access" first, then one "ID - Name" entry per AccessLevels
        /// row, sorted by name. AccessLevelsCombo_SelectedIndexChanged parses this ID-first format
        /// back, so "12 - Front Door" stores 12.
        /// </summary>
        private void PopulateAccessLevelsCombo()
        {

            // This Sub goes through the Levels database and provides a drop down list of the potential levels for users to have...
            var DataAccess = new ServerDataAccess();
            var CurrentSQLStatement = "SELECT * FROM AccessLevels ORDER BY AccessLevelName";
            var PopulateAccessDatasetTable = DataAccess.RetrieveCustomDataset(CurrentSQLStatement, "AccessLevels");
            AccessLevelsCombo.Items.Clear();
            // Entry 0 stands for no level, stored as "NA".
            AccessLevelsCombo.Items.Add("No Access");
            string CompleteID;
            for (int i = 0, loopTo = PopulateAccessDatasetTable.Tables["AccessLevels"].Rows.Count - 1; i <= loopTo; i++)
            {
                CompleteID = Conversions.ToString(PopulateAccessDatasetTable.Tables["AccessLevels"].Rows[i]["AccessLevelName"]).TrimEnd();
                // The name is trimmed but the ID is not.
                CompleteID = Conversions.ToString(PopulateAccessDatasetTable.Tables["AccessLevels"].Rows[i]["ID"]) + " - " + CompleteID;
                AccessLevelsCombo.Items.Add(CompleteID);
            }
        }

        /// <summary>
        /// Seven fixed status names. The picked text is stored as it is in the card's Status
        /// column.
        /// </summary>
        public void PopulateStatusCombo()
        {
            StatusCombo.Items.Clear();
            StatusCombo.Items.Add("Active");
            StatusCombo.Items.Add("Inactive");
            StatusCombo.Items.Add("Lost");
            StatusCombo.Items.Add("Stolen");
            StatusCombo.Items.Add("Destroyed");
            StatusCombo.Items.Add("Expired");
            StatusCombo.Items.Add("Suspended");
        }

        /// <summary>
        /// Rebuilds CardLevels from the server's copy of one cardholder's cards and normalises each
        /// row: empty CardExpires and panic flags become false, and an empty ExpirationDate becomes
        /// today. An empty result, with no table or no rows, leaves CardLevels empty but present,
        /// so later code can still count its rows.
        /// </summary>
        public void FillCardLevels(string CardholderIDValue)
        {

            // This Sub Fills the CardLevels dataset with info that contains the cardholder and CardID
            var DataAccess = new ServerDataAccess();
            // The old table is dropped first, so an empty lookup leaves no cards from the previous
            // cardholder.
            CreateEmptyCardLevels();
            var SetCardLevels = DataAccess.FillCardLevels(CardholderIDValue);
            // The data layer may return a DataSet with no tables, which means no cards.
            if (SetCardLevels.Tables.Count != 0)
            {
                // There are cards for this cardholder...
                if (SetCardLevels.Tables["Cards"].Rows.Count != 0)
                {
                    DataTable NewTable;
                    DataRow RowToAdd;
                    for (int i = 0, loopTo = SetCardLevels.Tables["Cards"].Rows.Count - 1; i <= loopTo; i++)
                    {
                        NewTable = CardLevels.Tables["Cards"];
                        RowToAdd = NewTable.NewRow();
                        RowToAdd["CardID"] = SetCardLevels.Tables["Cards"].Rows[i]["CardID"];
                        RowToAdd["AccessLevel"] = SetCardLevels.Tables["Cards"].Rows[i]["AccessLevel"];
                        RowToAdd["Status"] = SetCardLevels.Tables["Cards"].Rows[i]["Status"];
                        // ToString() of DBNull is empty, so NULL columns take the defaults here.
                        if (string.IsNullOrEmpty(SetCardLevels.Tables["Cards"].Rows[i]["CardExpires"].ToString()))
                        {
                            RowToAdd["CardExpires"] = false;
                        }
                        else
                        {
                            RowToAdd["CardExpires"] = Conversions.ToBoolean(SetCardLevels.Tables["Cards"].Rows[i]["CardExpires"]);
                        }
                        // DateTime values go into a string column as text and are turned back with
                        // Conversions.ToDate when read.
                        if (string.IsNullOrEmpty(SetCardLevels.Tables["Cards"].Rows[i]["ExpirationDate"].ToString()))
                        {
                            RowToAdd["ExpirationDate"] = DateTime.Today;
                        }
                        else
                        {
                            RowToAdd["ExpirationDate"] = Conversions.ToDate(SetCardLevels.Tables["Cards"].Rows[i]["ExpirationDate"]);
                        }
                        // Three-way handling: empty becomes false, a true value becomes true, and
                        // anything else becomes false.
                        if (string.IsNullOrEmpty(SetCardLevels.Tables["Cards"].Rows[i]["PanicModeSetCard"].ToString()))
                        {
                            RowToAdd["PanicModeSetCard"] = false;
                        }
                        else if (Conversions.ToBoolean(SetCardLevels.Tables["Cards"].Rows[i]["PanicModeSetCard"]))
                        {
                            RowToAdd["PanicModeSetCard"] = true;
                        }
                        else
                        {
                            RowToAdd["PanicModeSetCard"] = false;
                        }
                        if (string.IsNullOrEmpty(SetCardLevels.Tables["Cards"].Rows[i]["PanicModeResetCard"].ToString()))
                        {
                            RowToAdd["PanicModeResetCard"] = false;
                        }
                        else if (Conversions.ToBoolean(SetCardLevels.Tables["Cards"].Rows[i]["PanicModeResetCard"]))
                        {
                            RowToAdd["PanicModeResetCard"] = true;
                        }
                        else
                        {
                            RowToAdd["PanicModeResetCard"] = false;
                        }
                        NewTable.Rows.Add(RowToAdd);
                    }
                }
            }
        }

        /// <summary>
        /// Returns the first matching card's AccessLevel, trimmed, or "NA" when no row matches or
        /// the table is empty. "NA" is also what a card with no level stores, so a caller sees both
        /// cases the same way.
        /// </summary>
        public string FindLevelofCardID(string CardID)
        {

            // This finds the level associated with a card. It returns the Level ID NA if none is found...
            if (CardLevels.Tables["Cards"].Rows.Count != 0)
            {
                for (int i = 0, loopTo = CardLevels.Tables["Cards"].Rows.Count - 1; i <= loopTo; i++)
                {
                    if ((Conversions.ToString(CardLevels.Tables["Cards"].Rows[i]["CardID"]).Trim() ?? "") == (CardID.Trim() ?? ""))
                    {
                        return Conversions.ToString(CardLevels.Tables["Cards"].Rows[i]["AccessLevel"]).Trim();
                    }
                }
            }
            return "NA";
        }

        /// <summary>
        /// Stores the picked level for the shown card: "No Access" becomes "NA", and anything else
        /// becomes the text before the first space, the ID in the "ID - Name" format. The card is
        /// queued for partial sync unless its ID is too long for the devices' format while syncable
        /// devices exist.
        /// </summary>
        private void AccessLevelsCombo_SelectedIndexChanged(object sender, EventArgs e)
        {

            // This sub assures that the changes in the access level combo box are reflected in the card information...
            int CurrentIndex;
            var CurrentCard = CardNumber.Text;
            var CurrentLevel = AccessLevelsCombo.Text;
            CurrentIndex = FindCardNumberIndex(CurrentCard.Trim());
            var DataAccess = new ServerDataAccess();
            // Both sides of & are evaluated, so LongestCardLength and the device query both run on
            // every change.
            if (!(CurrentCard.Trim().Length > DataAccess.LongestCardLength() & SyncableDevicesPresent()))
            {
                AddCardIDToModifiedList(CurrentCard.Trim());
            }
            if (CurrentLevel == "No Access")
            {
                CardLevels.Tables["Cards"].Rows[CurrentIndex]["AccessLevel"] = "NA";
                return;
            }
            {
                // IndexOf finds the first space: for "12 - Front Door" it is 2, so Substring(0, 2)
                // gives "12".
                int SpaceIndex = CurrentLevel.IndexOf(" ", StringComparison.Ordinal);
                CurrentLevel = CurrentLevel.Substring(0, SpaceIndex).TrimEnd();
                CardLevels.Tables["Cards"].Rows[CurrentIndex]["AccessLevel"] = CurrentLevel;
            }
        }

        /// <summary>
        /// Linear search of CardLevels for a trimmed CardID equal to the argument, which callers
        /// pass already trimmed. Returns the row index, or 0 rather than -1 when nothing matches;
        /// callers index the table with the result directly.
        /// </summary>
        public int FindCardNumberIndex(string CardNumber)
        {
            for (int i = 0, loopTo = CardLevels.Tables["Cards"].Rows.Count - 1; i <= loopTo; i++)
            {
                if ((Conversions.ToString(CardLevels.Tables["Cards"].Rows[i]["CardID"]).Trim() ?? "") == (CardNumber ?? ""))
                {
                    return i;
                }
            }
            return 0;
        }

        /// <summary>
        /// Default settings for a card added by hand: no access level ("NA"), Active, not expiring,
        /// panic flags off, and an expiry date one month ahead stored as the current culture's
        /// short-date text.
        /// </summary>
        public void AddCardToCardLevels(string CardID)
        {
            var NewRow = CardLevels.Tables["Cards"].NewRow();
            NewRow["CardID"] = CardID.Trim();
            NewRow["AccessLevel"] = "NA";
            NewRow["Status"] = "Active";
            NewRow["CardExpires"] = false;
            NewRow["ExpirationDate"] = DateTime.Now.AddMonths(1).ToShortDateString();
            NewRow["PanicModeSetCard"] = false;
            NewRow["PanicModeResetCard"] = false;
            CardLevels.Tables["Cards"].Rows.Add(NewRow);
        }

        /// <summary>
        /// Bulk-enrol variant that uses the dialog's level, status and expiry. It also adds the ID
        /// to CardListBox, which AddCardToCardLevels leaves to its caller.
        /// </summary>
        public void AddCardToLevels(string CardID, string LevelID, string Status, bool CardExpires, DateTime ExpirationDate)
        {
            var NewRow = CardLevels.Tables["Cards"].NewRow();
            NewRow["CardID"] = CardID.Trim();
            NewRow["AccessLevel"] = LevelID;
            NewRow["Status"] = Status;
            NewRow["CardExpires"] = CardExpires;
            NewRow["ExpirationDate"] = ExpirationDate.ToShortDateString();
            NewRow["PanicModeSetCard"] = false;
            NewRow["PanicModeResetCard"] = false;
            CardLevels.Tables["Cards"].Rows.Add(NewRow);
            CardListBox.Items.Add(CardID);
        }

        /// <summary>
        /// Deletes the first row whose trimmed CardID equals the trimmed argument; an unknown ID
        /// changes nothing.
        /// </summary>
        public void DeleteCardFromCardLevels(string CardID)
        {
            int i;
            for (i = 0; i <= CardLevels.Tables["Cards"].Rows.Count - 1; i++)
            {
                if ((Conversions.ToString(CardLevels.Tables["Cards"].Rows[i]["CardID"]).Trim() ?? "") == (CardID.Trim() ?? ""))
                {
                    // Returns right after Delete, so the loop does not go on over the shrunken row
                    // count.
                    CardLevels.Tables["Cards"].Rows[i].Delete();
                    return;
                }
            }
        }

        /// <summary>
        /// Reloads the current cardholder's cards from the server, rebuilds the list and refills
        /// the status combo, dropping any unsaved CardLevels changes. It reads the row at the
        /// binding position, so after a reload it shows the new set's current row.
        /// </summary>
        public void RefreshCardListBox()
        {
            FillCardLevels(CardholdersDataset.Tables["Cardholders"].Rows[BindingContext[CardholdersDataset, "Cardholders"].Position]["ID"].ToString());
            PopulateCardListBox();
            PopulateStatusCombo();
        }

        /// <summary>
        /// Empties CardLevels and gives it one "Cards" table of eight columns. Columns.Add(name)
        /// creates string columns, so flags and dates are kept as text; the table's locale is set
        /// to InvariantCulture.
        /// </summary>
        public void CreateEmptyCardLevels()
        {
            CardLevels.Tables.Clear();
            var NewTable = new DataTable("Cards"); NewTable.Locale = CultureInfo.InvariantCulture;
            // These column names are what FillCardLevels, the card handlers and
            // AddCardDatasetToDatabase read and write.
            NewTable.Columns.Add("CardID");
            NewTable.Columns.Add("AccessLevel");
            NewTable.Columns.Add("Status");
            NewTable.Columns.Add("CardExpires");
            NewTable.Columns.Add("ExpirationDate");
            NewTable.Columns.Add("DateCulture");
            NewTable.Columns.Add("PanicModeSetCard");
            NewTable.Columns.Add("PanicModeResetCard");
            CardLevels.Tables.Add(NewTable);
        }

        /// <summary>
        /// Adds a numbered range of cards from the BulkAdd dialog, start to end inclusive, each
        /// optionally left-padded with zeros. Any ID already stored on the server is skipped and
        /// reported once at the end; new IDs get the dialog's level, status and expiry. Long IDs on
        /// systems with syncable devices give one full-sync warning instead of being queued.
        /// </summary>
        private void BulkEnrollButton_Click(object sender, EventArgs e)
        {

            // Enroll a bunch of cards based on the restrictions of the numbers given
            var DataAccess = new ServerDataAccess();
            bool FoundCertainCards = false;
            int CurrentCardNumber;
            bool FoundInList;
            var BulkEnrollBox = new BulkAdd();
            var CardNumberRetrievalSQL = "SELECT * FROM Cards";
            // All stored cards are read once, before the dialog opens, and each candidate is
            // compared with this snapshot; cards added in this session but not yet saved are not
            // in it.
            var CardNumberRetrieval = DataAccess.RetrieveCustomDataset(CardNumberRetrievalSQL, "Cards");
            bool toolongcardIDs = false;
            BulkEnrollBox.ShowDialog();
            // Any result other than "Cancel" goes ahead.
            if (BulkEnrollBox.ButtonClicked != "Cancel")
            {
                int LastCardNumber = BulkEnrollBox.EndCardID;
                // Inclusive range: StartCardID 100 to EndCardID 104 gives five IDs, and a start
                // above the end adds nothing.
                for (CurrentCardNumber = BulkEnrollBox.StartCardID; CurrentCardNumber <= LastCardNumber; CurrentCardNumber++)
                {
                    // Add the Cards - Determine whether or not to pad the Card IDs with Zeroes
                    if (!BulkEnrollBox.PadIDs)
                    {
                        // Don't pad the numbers with zeroes...
                        FoundInList = false;

                        // Verify that the card is not already in cardlevels
                        for (int i = 0, loopTo = CardNumberRetrieval.Tables["Cards"].Rows.Count - 1; i <= loopTo; i++)
                        {
                            // Each candidate scans every stored row without stopping at a match;
                            // 1000 stored cards and a range of 50 make 50,000 comparisons.
                            if ((CurrentCardNumber.ToString().TrimEnd() ?? "") == (Conversions.ToString(CardNumberRetrieval.Tables["Cards"].Rows[i]["CardID"]).TrimEnd() ?? ""))
                            {
                                FoundInList = true;
                            }
                        }
                        if (!FoundInList)
                        {
                            AddCardToLevels(CurrentCardNumber.ToString(), BulkEnrollBox.AccLevelID, BulkEnrollBox.CardStat, BulkEnrollBox.CardsExpire, BulkEnrollBox.ExpirationDate);
                            // The length check, the device check and the queue decision are made
                            // for each card, adding two data-layer calls per card.
                            if (CurrentCardNumber.ToString().Trim().Length > DataAccess.LongestCardLength() & SyncableDevicesPresent())
                            {
                                toolongcardIDs = true;
                            }
                            else
                            {
                                AddCardIDToModifiedList(CurrentCardNumber.ToString().Trim());
                            }
                        }
                        else
                        {
                            FoundCertainCards = true;
                        }
                    }
                    else
                    {
                        // Pad the Numbers with zeroes...
                        FoundInList = false;

                        // Verify that the card is not already in cardlevels
                        for (int i = 0, loopTo1 = CardNumberRetrieval.Tables["Cards"].Rows.Count - 1; i <= loopTo1; i++)
                        {
                            // PadLeft fills to PadLength with leading zeros and never truncates:
                            // 42 with length 6 becomes 000042, while 1234567 stays 1234567.
                            if ((CurrentCardNumber.ToString().TrimEnd().PadLeft(BulkEnrollBox.PadLength, '0') ?? "") == (Conversions.ToString(CardNumberRetrieval.Tables["Cards"].Rows[i]["CardID"]).TrimEnd() ?? ""))
                            {
                                FoundInList = true;
                            }
                        }
                        if (!FoundInList)
                        {
                            string PaddedCardID = CurrentCardNumber.ToString().TrimEnd().PadLeft(BulkEnrollBox.PadLength, '0');
                            AddCardToLevels(PaddedCardID, BulkEnrollBox.AccLevelID, BulkEnrollBox.CardStat, BulkEnrollBox.CardsExpire, BulkEnrollBox.ExpirationDate);

                            if (PaddedCardID.Trim().Length > DataAccess.LongestCardLength() & SyncableDevicesPresent())
                            {
                                toolongcardIDs = true;
                            }
                            else
                            {
                                AddCardIDToModifiedList(PaddedCardID.Trim());
                            }
                        }
                        else
                        {
                            FoundCertainCards = true;
                        }
                    }
                }
                // Each warning appears at most once per run, after the whole range has been
                // processed.
                if (FoundCertainCards)
                {
                    Interaction.MsgBox("Some Card IDs in the range provided were already in the database.  These Card" + " IDs were skipped during enroll.", MsgBoxStyle.Information);
                }
                if (toolongcardIDs)
                {
                    Interaction.MsgBox("A card ID generated is longer in length than the device memories are formatted for." + "  Please perform a full sync after editing this record.", MsgBoxStyle.Exclamation, "Full Sync Required");
                }
                // Selects the last listed card; with an empty list this sets -1, which just clears
                // the selection.
                CardListBox.SelectedIndex = CardListBox.Items.Count - 1;
            }
            if (CardListBox.Items.Count > 0)
            {
                RemoveButton.Enabled = true;
                CardPropertiesBox.Enabled = true;
            }
        }

        /// <summary>
        /// Writes the combo's text into the Status column of the shown card's row. It runs for
        /// changes made by code too; queuing is left to StatusCombo_SelectionChangeCommitted.
        /// </summary>
        private void StatusCombo_SelectedIndexChanged(object sender, EventArgs e)
        {
            string CurrentStatus;
            int CurrentCardIndex;
            var CurrentCard = CardNumber.Text;
            CurrentCardIndex = FindCardNumberIndex(CurrentCard.Trim());
            CurrentStatus = StatusCombo.Text.TrimEnd();
            CardLevels.Tables["Cards"].Rows[CurrentCardIndex]["Status"] = CurrentStatus;
        }

        /// <summary>
        /// Asks for a target cardholder for the shown card. On "Move" to a different cardholder, it
        /// records the card and the target in CardsToMove and removes the card from the list. The
        /// card stays in CardLevels: Save writes it back under this cardholder, then
        /// MoveAllSelectedCards reassigns it.
        /// </summary>
        private void MoveButton_Click(object sender, EventArgs e)
        {

            // Moves the card from one user to another....
            var MoveSelectedCard = new MoveCard();
            int MyPosition = BindingContext[CardholdersDataset, "Cardholders"].Position;
            int MyCardholderID = Conversions.ToInteger(CardholdersDataset.Tables["Cardholders"].Rows[MyPosition]["ID"].ToString().Trim());
            // CardNumberInUse is the trimmed number of the card shown.
            MoveSelectedCard.SetCardNumberToMove(CardNumberInUse);
            MoveSelectedCard.ShowDialog();
            // Both IDs are compared as integers, so moving a card to its current holder is
            // ignored.
            if (MoveSelectedCard.ButtonClicked == "Move" && Conversions.ToInteger(MyCardholderID) != Conversions.ToInteger(MoveSelectedCard.SelectedID))
            {
                var NewTable = CardsToMove.Tables["Cards"];
                var NewRow = CardsToMove.Tables["Cards"].NewRow();
                NewRow["CardID"] = CardNumber.Text.TrimEnd();
                NewRow["CardholderID"] = MoveSelectedCard.SelectedID;
                NewTable.Rows.Add(NewRow);
                // Removing the item changes the selection, so the panel shows another card or goes
                // blank.
                CardListBox.Items.RemoveAt(CardListBox.SelectedIndex);
            }
        }

        /// <summary>
        /// Recreates CardsToMove with an empty two-column "Cards" table, dropping moves from any
        /// earlier edit.
        /// </summary>
        public void CreateCardsToMoveDataset()
        {
            CardsToMove.Tables.Clear();
            var NewTable = new DataTable("Cards"); NewTable.Locale = CultureInfo.InvariantCulture;
            NewTable.Columns.Add("CardID");
            NewTable.Columns.Add("CardholderID");
            CardsToMove.Tables.Add(NewTable);
        }

        /// <summary>
        /// Applies each recorded move through MoveCardToNewUser with trimmed IDs, in the order the
        /// moves were made; an empty table makes no calls.
        /// </summary>
        public void MoveAllSelectedCards()
        {
            var DataAccess = new ServerDataAccess();
            string CardID;
            string CardholderID;
            for (int i = 0, loopTo = CardsToMove.Tables["Cards"].Rows.Count - 1; i <= loopTo; i++)
            {
                CardID = CardsToMove.Tables["Cards"].Rows[i]["CardID"].ToString().Trim();
                CardholderID = CardsToMove.Tables["Cards"].Rows[i]["CardholderID"].ToString().Trim();
                DataAccess.MoveCardToNewUser(CardID, CardholderID);
            }
        }

        /// <summary>
        /// Returns the trimmed Status of the matching card, or "" when none matches. Unlike
        /// FindLevelofCardID it scans every row, so the last match wins.
        /// </summary>
        public string TableStatus(string CardID)
        {
            int i;
            var ReturnValue = "";
            for (i = 0; i <= CardLevels.Tables["Cards"].Rows.Count - 1; i++)
            {
                if ((Conversions.ToString(CardLevels.Tables["Cards"].Rows[i]["CardID"]).TrimEnd() ?? "") == (CardID.TrimEnd() ?? ""))
                {
                    ReturnValue = Conversions.ToString(CardLevels.Tables["Cards"].Rows[i]["Status"]).TrimEnd();
                }
            }
            return ReturnValue;
        }

        /// <summary>
        /// Same scan as TableStatus, for AccessLevel: "" when no row matches, and "NA" for a card
        /// stored with no level.
        /// </summary>
        public string TableLevel(string CardID)
        {
            int i;
            var ReturnValue = "";
            for (i = 0; i <= CardLevels.Tables["Cards"].Rows.Count - 1; i++)
            {
                if ((Conversions.ToString(CardLevels.Tables["Cards"].Rows[i]["CardID"]).TrimEnd() ?? "") == (CardID.TrimEnd() ?? ""))
                {
                    ReturnValue = Conversions.ToString(CardLevels.Tables["Cards"].Rows[i]["AccessLevel"]).TrimEnd();
                }
            }
            return ReturnValue;
        }

        /// <summary>
        /// Fires for index changes made by code as well as for user picks. It blanks the card panel
        /// when no cards are listed and loads the photo for the current binding position.
        /// </summary>
        private void LastNameBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (CardListBox.Items.Count == 0)
            {
                CardNumber.Text = "";
                AccessLevelsCombo.Text = "";
                StatusCombo.Text = "";
                ActivationDate.Text = "";
            }
            // An IndexOutOfRangeException from the row lookup is swallowed, leaving the photo that
            // was shown.
            try
            {
                if (BindingContext[CardholdersDataset, "Cardholders"].Position != -1)
                {
                    LoadCardholderImage(Conversions.ToString(CardholdersDataset.Tables["Cardholders"].Rows[BindingContext[CardholdersDataset, "Cardholders"].Position]["ID"]));
                }
            }
            catch (IndexOutOfRangeException)
            {
            }
        }

        /// <summary>
        /// Any text change, typed or set by code, marks the password as changed.
        /// </summary>
        private void AdminPassword_TextChanged(object sender, EventArgs e)
        {
            ChangePasswordForAdmin = true;
        }

        /// <summary>
        /// Starts a live preview from the selected driver in PictureBox1 and switches the buttons
        /// so that only Capture and Cancel are usable.
        /// </summary>
        private void BtnPreview_Click(object sender, EventArgs e)
        {
            // The list row number is used directly as the driver index.
            VideoSource = lstVideoSources.SelectedIndex;
            PreviewVideo(PictureBox1);
            BtnClear.Enabled = false;
            BtnCapturePhoto.Enabled = true;
            BtnCancel.Enabled = true;
            BtnPreview.Enabled = false;
        }

        /// <summary>
        /// Creates a capture window as a child of the PictureBox, connects it to driver VideoSource
        /// and starts the preview; the window is destroyed if connecting fails. hWnd keeps the
        /// handle for capturing and stopping.
        /// </summary>
        private void PreviewVideo(PictureBox pbCtrl)
    {
        // Local helper: the window title is the driver index as text, the size starts at 0 by 0,
        // and the parent is the PictureBox's handle.
        int capCreateCaptureWindowA()
        {
            int capCreateCaptureWindowAlret = NativeMethods.capCreateCaptureWindowA(VideoSource.ToString(), WS_CHILD | WS_VISIBLE, 0, 0, 0, 0, (int)pbCtrl.Handle, 0);
            return capCreateCaptureWindowAlret;
        }

            hWnd = capCreateCaptureWindowA();
            // SendMessage returns nonzero when the driver connects, and ToBoolean turns that into
            // the branch condition.
            if (Conversions.ToBoolean(NativeMethods.SendMessage(hWnd, WM_CAP_DRIVER_CONNECT, VideoSource, 0)))
            {
                // Conversions.ToInteger(true) gives -1, a nonzero value that acts as "on" for
                // these messages.
                NativeMethods.SendMessage(hWnd, WM_CAP_SET_SCALE, Conversions.ToInteger(true), 0);
                NativeMethods.SendMessage(hWnd, WM_CAP_SET_PREVIEWRATE, 30, 0);
                NativeMethods.SendMessage(hWnd, WM_CAP_SET_PREVIEW, Conversions.ToInteger(true), 0);
                // Resizes the window to the PictureBox's size; the flags keep its position and
                // z-order.
                NativeMethods.SetWindowPos(hWnd, HWND_BOTTOM, 0, 0, pbCtrl.Width, pbCtrl.Height, SWP_NOMOVE | SWP_NOZORDER);
            }
            else
            {
                // A failed connect leaves no window behind.
                NativeMethods.DestroyWindow(hWnd);
            }
        }

        /// <summary>
        /// Asks capture driver slots 0 to 9 for a description and lists each one that answers. The
        /// first entry is selected, and Preview is disabled when no driver answers.
        /// </summary>
        private void ListVideoSources()
        {
            // Buffers of 100 spaces are passed for the name and the version, matching the length
            // arguments of 100.
            string szName = Strings.Space(100);
            string szVer = Strings.Space(100);
            lstVideoSources.Items.Clear();
            for (int i = 0; i <= 9; i++)
            {
                // True means slot i has a driver; the item added is the szName string.
                if (NativeMethods.capGetDriverDescriptionA(Conversions.ToShort(i), szName, 100, szVer, 100))
                {
                    lstVideoSources.Items.Add(szName);
                }
                if (lstVideoSources.Items.Count != 0)
                {
                    lstVideoSources.SelectedIndex = 0;
                }
                if (lstVideoSources.Items.Count == 0)
                {
                    BtnPreview.Enabled = false;
                }
            }
        }

        /// <summary>
        /// Grabs the current preview frame into PictureBox1 and puts the buttons back to their
        /// pre-preview state, with Clear available.
        /// </summary>
        private void BtnCapturePhoto_Click(object sender, EventArgs e)
        {
            CaptureImage();
            BtnCapturePhoto.Enabled = false;
            BtnClear.Enabled = true;
            BtnCancel.Enabled = false;
            BtnPreview.Enabled = true;
        }

        /// <summary>
        /// Has the capture window copy its frame to the clipboard, then reads it back as a Bitmap,
        /// replacing the clipboard's previous content. The preview is stopped only when a bitmap
        /// arrived; if none did, the picture box is cleared.
        /// </summary>
        private void CaptureImage()
        {
            IDataObject iData;
            Image tempImage = null;
            NativeMethods.SendMessage(hWnd, WM_CAP_EDIT_COPY, 0, 0);
            iData = Clipboard.GetDataObject();
            if (iData.GetDataPresent(typeof(Bitmap)))
            {
                tempImage = (Image)iData.GetData(typeof(Bitmap));
                StopPreviewWindow();
            }
            // Stretch mode fills the 200 by 150 box, the same mode LoadCardholderImage uses.
            PictureBox1.Image = tempImage;
            PictureBox1.SizeMode = PictureBoxSizeMode.StretchImage;
        }

        /// <summary>
        /// Disconnects driver VideoSource and destroys the capture window in hWnd. The toolbar's
        /// Cancel case also calls this after leaving edit mode.
        /// </summary>
        private void StopPreviewWindow()
        {
            NativeMethods.SendMessage(hWnd, WM_CAP_DRIVER_DISCONNECT, VideoSource, 0);
            NativeMethods.DestroyWindow(hWnd);
        }

        /// <summary>
        /// Stops the preview without capturing and turns Preview and Clear back on.
        /// </summary>
        private void BtnCancel_Click(object sender, EventArgs e)
        {
            BtnPreview.Enabled = true;
            BtnClear.Enabled = true;
            BtnCancel.Enabled = false;
            BtnCapturePhoto.Enabled = false;
            StopPreviewWindow();
        }

        /// <summary>
        /// Loads the stored photo for a cardholder ID and shows it stretched. The box is cleared
        /// first, so an empty array, a null array or unreadable data leaves no photo. The
        /// MemoryStream stays open because GDI+ needs the source stream for as long as the image
        /// exists.
        /// </summary>
        private void LoadCardholderImage(string CardholderID)
        {
            var PictureDataAccess = new ServerDataAccess();

            // This function loads the image associated
            var ImageAsByteArray = PictureDataAccess.LoadCardholderImage(CardholderID);
            PictureBox1.Image = null;
            try
            {
                // Count() on a null array throws ArgumentNullException, which is caught below.
                if (ImageAsByteArray.Count() > 0)
                {
                    // Image.FromStream throws ArgumentException for data that is not a valid
                    // image.
                    var ReturnImage = Image.FromStream(new MemoryStream(ImageAsByteArray));
                    PictureBox1.Image = ReturnImage;
                    PictureBox1.SizeMode = PictureBoxSizeMode.StretchImage;
                }
            }
            catch (ArgumentNullException)
            {
                PictureBox1.Image = null;
            }
            catch (ArgumentException)
            {
                PictureBox1.Image = null;
            }
        }

        /// <summary>
        /// Removes the photo from the box only. Save writes a photo only when the box holds one.
        /// </summary>
        private void BtnClear_Click(object sender, EventArgs e)
        {
            PictureBox1.Image = null;
        }

        /// <summary>
        /// Stores the expiry flag for the shown card and enables the date picker only while the box
        /// is checked. The card is queued unless its ID is too long for the devices' format while
        /// syncable devices exist.
        /// </summary>
        private void CardExpires_CheckedChanged(object sender, EventArgs e)
        {
            if (CardListBox.SelectedIndex == -1) return; // no card selected: only the display is being cleared
            int CurrentIndex;
            var CurrentCard = CardNumber.Text;
            CurrentIndex = FindCardNumberIndex(CurrentCard.Trim());
            if (CardExpires.Checked == false)
            {
                ExpirationDatePicker.Enabled = false;
                CardLevels.Tables["Cards"].Rows[CurrentIndex]["CardExpires"] = false;
            }
            else
            {
                ExpirationDatePicker.Enabled = true;
                CardLevels.Tables["Cards"].Rows[CurrentIndex]["CardExpires"] = true;
            }
            var DataAccess = new ServerDataAccess();
            if (!(CurrentCard.Trim().Length > DataAccess.LongestCardLength() & SyncableDevicesPresent()))
            {
                AddCardIDToModifiedList(CurrentCard.Trim());
            }
        }

        /// <summary>
        /// CloseUp fires when the user closes the calendar, so only the user's date choices queue
        /// the card; ValueChanged stores the date itself.
        /// </summary>
        private void ExpirationDatePicker_CloseUp(object sender, EventArgs e)
        {
            var DataAccess = new ServerDataAccess();

            // This ensures only partial sync when user changes the expiration date
            if (!(CardNumber.Text.Trim().Length > DataAccess.LongestCardLength() & SyncableDevicesPresent()))
            {
                AddCardIDToModifiedList(CardNumber.Text.Trim());
            }
        }

        /// <summary>
        /// Stores the picker's date as the current culture's short-date text, together with the
        /// name of the culture that formatted it.
        /// </summary>
        private void ExpirationDatePicker_ValueChanged(object sender, EventArgs e)
        {
            if (CardListBox.SelectedIndex == -1) return; // no card selected: only the display is being cleared
            int CurrentIndex;
            var CurrentCard = CardNumber.Text;
            CurrentIndex = FindCardNumberIndex(CurrentCard.Trim());
            CardLevels.Tables["Cards"].Rows[CurrentIndex]["ExpirationDate"] = ExpirationDatePicker.Value.ToShortDateString();
            CardLevels.Tables["Cards"].Rows[CurrentIndex]["DateCulture"] = CultureInfo.CurrentCulture.ToString();
        }

        /// <summary>
        /// KeyPress filter: accepts the digits 0 to 9 (character codes 48 to 57) and Backspace (8),
        /// and marks every other key as handled so it is not inserted. &amp; binds tighter than |,
        /// so the test reads as digit or Backspace.
        /// </summary>
        private void TextBox1_KeyPress(object sender, KeyPressEventArgs e)
        {

            // This allows only integers to be entered into a text box
            if (Strings.AscW(e.KeyChar) > 47 & Strings.AscW(e.KeyChar) < 58 | Strings.AscW(e.KeyChar) == 8)
            {
                e.Handled = false;
            }
            else
            {
                e.Handled = true;
            }
        }

        /// <summary>
        /// Opens the rename dialog for the Data1 column with the label's current text, then reloads
        /// all fourteen labels from the server so the new name shows. The other thirteen handlers
        /// differ only in the field key and the label.
        /// </summary>
        private void Data1Label_Click(object sender, EventArgs e)
        {
            var RenameLabelField = new RenameDataField();
            RenameLabelField.SetFieldName("Data1");
            RenameLabelField.ExternalFieldName = Data1Label.Text.Trim();
            RenameLabelField.ShowDialog();
            UpdateDataLabels();
        }

        private void Data2Label_Click(object sender, EventArgs e)
        {
            var RenameLabelField = new RenameDataField();
            RenameLabelField.SetFieldName("Data2");
            RenameLabelField.ExternalFieldName = Data2Label.Text.Trim();
            RenameLabelField.ShowDialog();
            UpdateDataLabels();
        }

        private void Data3Label_Click(object sender, EventArgs e)
        {
            var RenameLabelField = new RenameDataField();
            RenameLabelField.SetFieldName("Data3");
            RenameLabelField.ExternalFieldName = Data3Label.Text.Trim();
            RenameLabelField.ShowDialog();
            UpdateDataLabels();
        }

        private void Data4Label_Click(object sender, EventArgs e)
        {
            var RenameLabelField = new RenameDataField();
            RenameLabelField.SetFieldName("Data4");
            RenameLabelField.ExternalFieldName = Data4Label.Text.Trim();
            RenameLabelField.ShowDialog();
            UpdateDataLabels();
        }

        private void Data5Label_Click(object sender, EventArgs e)
        {
            var RenameLabelField = new RenameDataField();
            RenameLabelField.SetFieldName("Data5");
            RenameLabelField.ExternalFieldName = Data5Label.Text.Trim();
            RenameLabelField.ShowDialog();
            UpdateDataLabels();
        }

        private void Data6Label_Click(object sender, EventArgs e)
        {
            var RenameLabelField = new RenameDataField();
            RenameLabelField.SetFieldName("Data6");
            RenameLabelField.ExternalFieldName = Data6Label.Text.Trim();
            RenameLabelField.ShowDialog();
            UpdateDataLabels();
        }

        private void Data7Label_Click(object sender, EventArgs e)
        {
            var RenameLabelField = new RenameDataField();
            RenameLabelField.SetFieldName("Data7");
            RenameLabelField.ExternalFieldName = Data7Label.Text.Trim();
            RenameLabelField.ShowDialog();
            UpdateDataLabels();
        }

        private void Data8Label_Click(object sender, EventArgs e)
        {
            var RenameLabelField = new RenameDataField();
            RenameLabelField.SetFieldName("Data8");
            RenameLabelField.ExternalFieldName = Data8Label.Text.Trim();
            RenameLabelField.ShowDialog();
            UpdateDataLabels();
        }

        private void Data9Label_Click(object sender, EventArgs e)
        {
            var RenameLabelField = new RenameDataField();
            RenameLabelField.SetFieldName("Data9");
            RenameLabelField.ExternalFieldName = Data9Label.Text.Trim();
            RenameLabelField.ShowDialog();
            UpdateDataLabels();
        }

        private void Data10Label_Click(object sender, EventArgs e)
        {
            var RenameLabelField = new RenameDataField();
            RenameLabelField.SetFieldName("Data10");
            RenameLabelField.ExternalFieldName = Data10Label.Text.Trim();
            RenameLabelField.ShowDialog();
            UpdateDataLabels();
        }

        private void Data11Label_Click(object sender, EventArgs e)
        {
            var RenameLabelField = new RenameDataField();
            RenameLabelField.SetFieldName("Data11");
            RenameLabelField.ExternalFieldName = Data11Label.Text.Trim();
            RenameLabelField.ShowDialog();
            UpdateDataLabels();
        }

        private void Data12Label_Click(object sender, EventArgs e)
        {
            var RenameLabelField = new RenameDataField();
            RenameLabelField.SetFieldName("Data12");
            RenameLabelField.ExternalFieldName = Data12Label.Text.Trim();
            RenameLabelField.ShowDialog();
            UpdateDataLabels();
        }

        private void Data13Label_Click(object sender, EventArgs e)
        {
            var RenameLabelField = new RenameDataField();
            RenameLabelField.SetFieldName("Data13");
            RenameLabelField.ExternalFieldName = Data13Label.Text.Trim();
            RenameLabelField.ShowDialog();
            UpdateDataLabels();
        }

        private void Data14Label_Click(object sender, EventArgs e)
        {
            var RenameLabelField = new RenameDataField();
            RenameLabelField.SetFieldName("Data14");
            RenameLabelField.ExternalFieldName = Data14Label.Text.Trim();
            RenameLabelField.ShowDialog();
            UpdateDataLabels();
        }

        /// <summary>
        /// Raised only by a user's pick, so only status changes made by the user queue the card;
        /// StatusCombo_SelectedIndexChanged has already stored the value.
        /// </summary>
        private void StatusCombo_SelectionChangeCommitted(object sender, EventArgs e)
        {
            var CurrentCard = CardNumber.Text;
            var DataAccess = new ServerDataAccess();
            if (!(CurrentCard.Trim().Length > DataAccess.LongestCardLength() & SyncableDevicesPresent()))
            {
                AddCardIDToModifiedList(CurrentCard.Trim());
            }
        }

        /// <summary>
        /// Queues the card for partial sync on a user click; CheckedChanged stores the flag itself.
        /// </summary>
        private void CardExpires_Click(object sender, EventArgs e)
        {
            var DataAccess = new ServerDataAccess();
            if (!(CardNumber.Text.Trim().Length > DataAccess.LongestCardLength() & SyncableDevicesPresent()))
            {
                AddCardIDToModifiedList(CardNumber.Text.Trim());
            }
        }

        /// <summary>
        /// Appends a trimmed card ID to ModifiedIDs unless an equal trimmed ID is already there.
        /// With ["A", "B"], " B " is ignored and "C" makes the array ["A", "B", "C"].
        /// </summary>
        private void AddCardIDToModifiedList(string CardID)
        {
            bool AlreadyInQueue = false;
            int q = 0;
            // q tracks the foreach position so the element can be read by index.
            foreach (string card in ModifiedIDs)
            {
                if ((ModifiedIDs[q].Trim() ?? "") == (CardID.Trim() ?? ""))
                {
                    AlreadyInQueue = true;
                    break;
                }
                q += 1;
            }
            if (!AlreadyInQueue)
            {
                // Array.Resize copies everything into a new array one slot longer, so each add
                // copies the whole queue.
                Array.Resize(ref ModifiedIDs, ModifiedIDs.Length + 1);
                ModifiedIDs[ModifiedIDs.Length - 1] = CardID.Trim();
            }
        }

        /// <summary>
        /// Returns true when the Devices table holds at least one device with DeviceType 8, 0 or
        /// 50, running the query again on each call. Callers pair it with LongestCardLength to
        /// choose between queuing a card for partial sync and warning that a full sync is needed.
        /// </summary>
        private bool SyncableDevicesPresent()
        {
            var DataAccess = new ServerDataAccess();
            var SearchDeviceIDsSQL = "SELECT DeviceID,DeviceType FROM Devices WHERE (DeviceType = '8') OR (DeviceType = '0') OR (DeviceType = '50')";
            var DevicesInDatabaseSet = DataAccess.RetrieveCustomDataset(SearchDeviceIDsSQL, "Devices");
            if (DevicesInDatabaseSet.Tables["Devices"].Rows.Count == 0)
            {
                return false;
            }
            else
            {
                return true;
            }
        }

        private void CardholdersForm_FormClosed(object sender, FormClosedEventArgs e)
        {
            if (ChangesMade)
            {
                // Sent with priority "HIGH" only when Save or Delete was pressed during this
                // session.
                s.SendCommandToServer("138", "", "", "", "HIGH", "", "", "", "");
            }
        }

        /// <summary>
        /// Panic-set box: stores the flag in the shown card's row. While checked, it disables the
        /// reset box, the expiry check box, the access-level combo and the date picker. Unchecking
        /// turns all of them back on except the picker, which follows CardExpires. Any exception
        /// here is swallowed.
        /// </summary>
        private void LockdownChkBox_CheckedChanged(object sender, EventArgs e)
        {
            if (CardListBox.SelectedIndex == -1) return; // no card selected: only the display is being cleared
            try
            {
                int CurrentIndex;
                var CurrentCard = CardNumber.Text;
                CurrentIndex = FindCardNumberIndex(CurrentCard.Trim());
                if (PanicSetCardChkBox.Checked)
                {
                    PanicResetCardChkbox.Enabled = false;
                    CardLevels.Tables["Cards"].Rows[CurrentIndex]["PanicModeSetCard"] = true;
                    CardExpires.Enabled = false;
                    _AccessLevelsCombo.Enabled = false;
                    _ExpirationDatePicker.Enabled = false;
                }
                else
                {
                    PanicResetCardChkbox.Enabled = true;
                    CardLevels.Tables["Cards"].Rows[CurrentIndex]["PanicModeSetCard"] = false;
                    CardExpires.Enabled = true;
                    _AccessLevelsCombo.Enabled = true;
                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Mirror of LockdownChkBox_CheckedChanged for the panic-reset flag; it disables the set
        /// box while checked.
        /// </summary>
        private void normalModeCardchkbox_CheckedChanged(object sender, EventArgs e)
        {
            if (CardListBox.SelectedIndex == -1) return; // no card selected: only the display is being cleared
            try
            {
                int CurrentIndex;
                var CurrentCard = CardNumber.Text;
                CurrentIndex = FindCardNumberIndex(CurrentCard.Trim());
                if (PanicResetCardChkbox.Checked)
                {
                    PanicSetCardChkBox.Enabled = false;
                    CardLevels.Tables["Cards"].Rows[CurrentIndex]["PanicModeResetCard"] = true;
                    CardExpires.Enabled = false;
                    _AccessLevelsCombo.Enabled = false;
                    _ExpirationDatePicker.Enabled = false;
                }
                else
                {
                    PanicSetCardChkBox.Enabled = true;
                    CardLevels.Tables["Cards"].Rows[CurrentIndex]["PanicModeResetCard"] = false;
                    CardExpires.Enabled = true;
                    _AccessLevelsCombo.Enabled = true;
                }
            }
            catch (Exception)
            {
            }
        }
    }
}
