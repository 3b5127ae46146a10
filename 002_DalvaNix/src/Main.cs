/*
 * Declares the state of the main window form: fields for the current tree, reader, door and device
 * selection, paired current and previous last-change strings for six data groups, a status view
 * mode, and the menus, toolbar, status bar, tree, grid and list controls it holds. The constructor
 * hooks the form's Load, FormClosing and MouseMove events and then calls InitializeComponent. Nine
 * MenuItem fields are reached through internal properties whose synchronized setters detach the
 * Click handler from the previous item and attach it to the new one, so assigning one of those
 * properties is what rewires that menu entry.
 */
#pragma warning disable IDE1006 // Disable the Naming Styles warning

using System;
using System.ComponentModel;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace DalvaNix
{
    public partial class Main : System.Windows.Forms.Form
    {
        /// <summary>
        /// Both strings are null until assigned, so any code reading them must cope with null
        /// before the first assignment.
        /// </summary>
        private string TreeText;
        private string TreeTag;
        private string SelectedReaderConnection;
        /// <summary>
        /// Defaults to 0 before any assignment, while SelectedReaderConnection above starts null.
        /// </summary>
        private int SelectedReaderType;

        /// <summary>
        /// Six last-change strings, each paired by name with a Previous field below; all of them
        /// start null.
        /// </summary>
        private string AccessLevelLastChange;
        private string CardholdersLastChange;
        private string HardwareLastChange;
        private string EventHolidaysLastChange;
        private string SchedulesLastChange;
        private string RecurringHolidaysLastChange;

        /// <summary>
        /// Field initializers run before the constructor body, so each Previous value holds the
        /// construction moment as text, formatted with the current culture, before Load or any
        /// other handler can run. Right after construction, for example, AccessLevelLastChange is
        /// null while PreviousAccessLevelLastChange holds that timestamp text, so the two do not
        /// match until the current value is given equal text.
        /// </summary>
        private string PreviousAccessLevelLastChange = System.DateTime.Now.ToString();
        private string PreviousCardholdersLastChange = System.DateTime.Now.ToString();
        private string PreviousHardwareLastChange = System.DateTime.Now.ToString();
        private string PreviousEventHolidaysLastChange = System.DateTime.Now.ToString();
        private string PreviousSchedulesLastChange = System.DateTime.Now.ToString();
        private string PreviousRecurringHolidaysLastChange = System.DateTime.Now.ToString();

        /// <summary>
        /// Public, so code outside the form can read and set it; as a bool field it starts false.
        /// </summary>
        public bool OperatorLoggedIn;

        /// <summary>
        /// Also set at construction, but kept as a DateTime rather than text, so it can be compared
        /// or subtracted as a time without parsing.
        /// </summary>
        private DateTime LastActivityCheckTime = System.DateTime.Now;
        /// <summary>
        /// StatusViewMode starts at 0 and CurrentStatusViewMode at 1, so the pair differ from the
        /// start until one of them is assigned.
        /// </summary>
        private int StatusViewMode;
        private int CurrentStatusViewMode = 1;

        /// <summary>
        /// Null until a value is stored here.
        /// </summary>
        private string SelectedDoorID;

        /// <summary>
        /// Each event gets exactly one handler added per construction, so building the form once
        /// registers each handler once.
        /// </summary>
        public Main()
        {
            // Load is raised when the form is first shown, not during the constructor, so
            // attaching it before InitializeComponent still lets Main_Load see the built controls.
            Load += new EventHandler(this.Main_Load);
            FormClosing += new FormClosingEventHandler(this.Main_FormClosing);
            this.MouseMove += new MouseEventHandler(this.Main_MouseMove);
            // Runs after the event hookups; any assignment it makes through the wrapper properties
            // below goes through their setters and so attaches the matching Click handler.
            InitializeComponent();
        }

        /// <summary>
        /// Backing field for MenuItem121; assign through the property, because writing the field
        /// directly moves no Click handler.
        /// </summary>
        private MenuItem _MenuItem121;

        /// <summary>
        /// Whichever item this property holds raises MenuItem121_Click_1 when clicked.
        /// </summary>
        internal MenuItem MenuItem121
        {
            // Synchronized on an instance member locks this form object, so the getters and
            // setters of all nine wrapper properties take the same lock and cannot interleave with
            // each other.
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem121;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                // Detaching first means a replaced item no longer calls into this form. Delegate
                // removal matches on target and method, so the new delegate built here removes the
                // one added earlier.
                if (_MenuItem121 != null)
                {
                    _MenuItem121.Click -= new EventHandler(this.MenuItem121_Click_1);
                }

                // Null is accepted: assigning null only detaches and leaves the field empty, and
                // assigning null when it is already null changes nothing.
                _MenuItem121 = value;
                // Reassigning the same item removes and then re-adds the handler, so it stays
                // registered once rather than twice.
                if (_MenuItem121 != null)
                {
                    _MenuItem121.Click += new EventHandler(this.MenuItem121_Click_1);
                }
            }
        }

        /// <summary>
        /// Same detach-then-attach pattern as MenuItem121, bound to MenuItem128_Click_1.
        /// </summary>
        private MenuItem _MenuItem128;

        internal MenuItem MenuItem128
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem128;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem128 != null)
                {
                    _MenuItem128.Click -= new EventHandler(this.MenuItem128_Click_1);
                }

                _MenuItem128 = value;
                if (_MenuItem128 != null)
                {
                    _MenuItem128.Click += new EventHandler(this.MenuItem128_Click_1);
                }
            }
        }

        /// <summary>
        /// Its backing field _MenuItem159 is declared further down among the plain fields; C#
        /// member order does not matter. Clicks go to DoorsReport_Click_1, whose name differs from
        /// the item's.
        /// </summary>
        internal MenuItem MenuItem159
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem159;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem159 != null)
                {
                    _MenuItem159.Click -= new EventHandler(this.DoorsReport_Click_1);
                }

                _MenuItem159 = value;
                if (_MenuItem159 != null)
                {
                    _MenuItem159.Click += new EventHandler(this.DoorsReport_Click_1);
                }
            }
        }

        /// <summary>
        /// Backed by _MenuItem163 and routed to CardholdersCondensedReport_Click_1, so trace this
        /// entry by its handler name rather than its number.
        /// </summary>
        internal MenuItem MenuItem163
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem163;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem163 != null)
                {
                    _MenuItem163.Click -= new EventHandler(this.CardholdersCondensedReport_Click_1);
                }

                _MenuItem163 = value;
                if (_MenuItem163 != null)
                {
                    _MenuItem163.Click += new EventHandler(this.CardholdersCondensedReport_Click_1);
                }
            }
        }

        /// <summary>
        /// MenuItem165, MenuItem166 and MenuItem167 repeat the pattern, each bound to its own
        /// numbered _Click_1 handler.
        /// </summary>
        internal MenuItem MenuItem165
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem165;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem165 != null)
                {
                    _MenuItem165.Click -= new EventHandler(this.MenuItem165_Click_1);
                }

                _MenuItem165 = value;
                if (_MenuItem165 != null)
                {
                    _MenuItem165.Click += new EventHandler(this.MenuItem165_Click_1);
                }
            }
        }

        internal MenuItem MenuItem166
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem166;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem166 != null)
                {
                    _MenuItem166.Click -= new EventHandler(this.MenuItem166_Click_1);
                }

                _MenuItem166 = value;
                if (_MenuItem166 != null)
                {
                    _MenuItem166.Click += new EventHandler(this.MenuItem166_Click_1);
                }
            }
        }

        internal MenuItem MenuItem167
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem167;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem167 != null)
                {
                    _MenuItem167.Click -= new EventHandler(this.MenuItem167_Click_1);
                }

                _MenuItem167 = value;
                if (_MenuItem167 != null)
                {
                    _MenuItem167.Click += new EventHandler(this.MenuItem167_Click_1);
                }
            }
        }

        /// <summary>
        /// These plain fields have no wrapper property, so assigning them attaches no handler by
        /// itself.
        /// </summary>
        private MenuItem MenuItemTools;
        private ContextMenu RefreshConfigTreeMenu;
        private MenuItem MenuItem181;
        private MenuItem MenuItem182;
        private MenuItem MenuItem183;
        private MenuItem _MenuItem185;

        /// <summary>
        /// Bound to MenuItem185_Click, without the _Click_1 suffix the other numbered wrappers use.
        /// </summary>
        internal MenuItem MenuItem185
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MenuItem185;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MenuItem185 != null)
                {
                    _MenuItem185.Click -= new EventHandler(this.MenuItem185_Click);
                }

                _MenuItem185 = value;
                if (_MenuItem185 != null)
                {
                    _MenuItem185.Click += new EventHandler(this.MenuItem185_Click);
                }
            }
        }

        private MenuItem MenuItem188;
        private MenuItem _AdminShowCardDetail;

        /// <summary>
        /// A named wrapper in the same pattern, routing clicks to AdminShowCardDetail_Click;
        /// _CardholderShowCardDetail below is declared only as a plain field.
        /// </summary>
        internal MenuItem AdminShowCardDetail
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _AdminShowCardDetail;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_AdminShowCardDetail != null)
                {
                    _AdminShowCardDetail.Click -= new EventHandler(this.AdminShowCardDetail_Click);
                }

                _AdminShowCardDetail = value;
                if (_AdminShowCardDetail != null)
                {
                    _AdminShowCardDetail.Click += new EventHandler(this.AdminShowCardDetail_Click);
                }
            }
        }

        private MenuItem MenuItem25;
        private MenuItem _CardholderShowCardDetail;
        private MenuItem _MenuItem186;
        private MenuItem MenuItem45;

        private readonly ServerCommunications s = new ServerCommunications();
        private MenuItem _MenuItem132;
        private MenuItem MenuItem133;
        private MenuItem MenuItem141;
        private MenuItem MenuItem30;
        private MenuItem MenuItem134;
        private MenuItem _MenuItem148;
        private MenuItem MenuItem154;
        private MenuItem _MenuItem152;
        private MenuItem _MenuItem157;
        private MenuItem _MenuItem158;
        private MenuItem MenuItem140;
        private MenuItem MenuItem142;
        private MenuItem _MenuItem136;
        private MenuItem MenuItem143;
        private MenuItem _MenuItem139;
        private ContextMenu ActivityViewPopup;

        private MenuItem _MenuItem159;
        private MenuItem _MenuItem170;
        private MenuItem _MenuItem163;
        private MenuItem MenuItem173;
        private MenuItem _MenuItem165;
        private MenuItem _MenuItem166;
        private MenuItem _MenuItem167;
        private MenuItem MenuItem174;
        private MenuItem MenuItem176;
        private MenuItem _MenuItem175;
        private MenuItem _MenuItem177;
        private MenuItem _MenuItem178;
        private MenuItem _MenuItem179;
        private MenuItem MenuItem180;
        private MenuItem _MenuItem171;
        private MenuItem _MenuItem184;

        /// <summary>
        /// Readonly fixes the array reference, not its contents: the 2011 slots, indices 0 through
        /// 2010, start null and can each be written. An index of 2011 or more throws
        /// IndexOutOfRangeException.
        /// </summary>
        private readonly string[] PostedActivity = new string[2011];
        private MenuItem MenuItem4;
        private MenuItem MenuItem6;
        private MenuItem _MenuItem15;
        private MenuItem MenuItem16;
        private MenuItem MenuItem17;
        private MenuItem MenuItem18;
        private MenuItem MenuItem22;
        private MenuItem MenuItem26;
        private MenuItem MenuItem52;
        private MenuItem MenuItem189;
        private MenuItem MenuItem190;
        private MenuItem MenuItem191;
        private MenuItem MenuItem192;
        private MenuItem MenuItem193;
        private MenuItem MenuItem194;
        private MenuItem MenuItem195;
        private MenuItem MenuItem196;
        private MenuItem _MenuItem197;
        private MenuItem MenuItem36;
        private MenuItem MenuItem51;
        private MenuItem _MenuItem198;
        private MenuItem _MenuItem199;
        private MenuItem MenuItem200;
        private MenuItem _MenuItem130;
        private MenuItem MenuItem131;
        private MenuItem MenuItem201;
        private MenuItem MenuItem204;
        private MenuItem _MenuItem205;
        private MenuItem MenuItem129;
        private MenuItem _MenuItem212;
        private MenuItem _MenuItem213;
        private MenuItem _MenuItem215;
        private MenuItem MenuItem187;
        private MenuItem _MenuItem209;
        private MenuItem MenuItem219;
        private MenuItem MenuItem216;
        private MenuItem _MenuItem217;
        private MenuItem _MenuItem218;
        private MenuItem _MenuItem225;
        private MenuItem MenuItem226;
        private ToolBarButton ToolBarButton7;
        private ToolBarButton DoorStatus;

        private ToolBarButton DeviceStatus;
        private ToolBarButton ToolBarButton8;
        private ToolBarButton LogOnOffButton;
        private MenuItem _MenuItem228;
        private MenuItem MenuItem229;
        private MenuItem MenuItem232;
        private MenuItem _MenuItem231;
        private MenuItem _MenuItem230;
        private MenuItem MenuItem233;
        private MenuItem _MenuItem234;
        private MenuItem MenuItem235;
        private MenuItem MenuItem242;
        private ContextMenu _DeviceMenuAsyncronous;
        private MenuItem _MenuItem246;
        private MenuItem MenuItem247;
        private MenuItem _MenuItem248;
        private MenuItem _MenuItem253;
        private MenuItem MenuItem254;
        private MenuItem _MenuItem255;
        private MenuItem MenuItem243;
        private ContextMenu _StatusPopupAsyncronous;
        private MenuItem _MenuItem250;
        private MenuItem MenuItem251;
        private MenuItem _MenuItem252;
        private MenuItem MenuItem259;
        private MenuItem _MenuItem260;
        private MenuItem MenuItem261;
        private MenuItem _MenuItem262;
        private MenuItem _MenuItem244;
        private MenuItem _MenuItem245;
        private MenuItem MenuItem258;
        private MenuItem _MenuItem257;
        private MenuItem MenuItem256;
        private MenuItem _MenuItem249;
        private MenuItem _MenuItem263;
        private MenuItem _MenuItem264;
        private MenuItem MenuItem7;
        private MenuItem MenuItem202;
        /// <summary>
        /// With System.Windows.Forms imported and no other Timer namespace in scope, Timer here is
        /// the Windows Forms timer, whose Tick runs on the UI thread, so its handlers may touch
        /// controls directly.
        /// </summary>
        private Timer _TimeDisplayUpdate;
        private MenuItem MenuItem43;
        private MenuItem MenuItem44;
        private MenuItem _MenuItem207;
        private MenuItem _MenuItem203;
        private MenuItem _MenuItem266;
        private MenuItem _MenuItem214;
        private MenuItem MenuItem267;
        private MenuItem _MenuItem268;
        private MenuItem _MenuItem269;
        private MenuItem MenuItem270;
        private MenuItem _MenuItem271;
        private ContextMenu DoorStatusMenu;
        private MenuItem _MenuItem3;
        private MenuItem MenuItem5;
        private MenuItem MenuItem272;
        private MenuItem _MenuItem273;
        private MenuItem _MenuItem274;
        private MenuItem MenuItem275;
        private MenuItem _MenuItem276;
        private MenuItem MenuItem277;
        private MenuItem _MenuItem278;
        private MenuItem _MenuItem279;
        private MenuItem MenuItem280;
        private MenuItem _MenuItem281;
        private MenuItem _Enabled4;
        private MenuItem _Enabled1;
        private MenuItem _Enabled3;
        private MenuItem _Enabled2;
        private MenuItem MenuItem282;
        private ContextMenu _StatusPopupHighpowerOne;
        private MenuItem MenuItem283;
        private MenuItem _MenuItem284;
        private MenuItem _MenuItem285;
        private MenuItem MenuItem286;
        private MenuItem _MenuItem287;
        private MenuItem MenuItem293;
        private MenuItem _MenuItem294;
        private MenuItem MenuItem295;
        private MenuItem _MenuItem296;
        private MenuItem MenuItem297;
        private MenuItem _MenuItem298;
        private ContextMenu _DeviceMenuHighpowerOne;
        private MenuItem _MenuItem288;
        private MenuItem MenuItem289;
        private MenuItem _MenuItem290;
        private MenuItem _MenuItem291;
        private MenuItem _MenuItem299;
        private MenuItem _MenuItem302;
        private MenuItem MenuItem305;
        private MenuItem _MenuItem306;
        private MenuItem MenuItem307;
        private MenuItem _MenuItem308;
        private MenuItem MenuItem309;
        private MenuItem _MenuItem310;
        private MenuItem MenuItem301;
        private MenuItem _MenuItem300;
        private MenuItem MenuItem292;
        private MenuItem MenuItem303;
        private MenuItem _MenuItem304;
        private ToolBarButton ToolBarButton4;
        private ToolBarButton ToolBarButton5;
        private MenuItem MenuItem312;
        private MenuItem MenuItem313;
        private MenuItem MenuItem314;
        private MenuItem MenuItem311;
        private MenuItem menuItem1;
        private MenuItem menuItem2;
        private MenuItem CSV_Data_Import;
        private MenuItem menuItem3;
        private TextBox _StatusCaption;
        private DataGridView StatusView;
        private Splitter splitter2;
        private TextBox textBox1;
        /// <summary>
        /// The four ColumnHeader fields that follow belong to list views; the order they appear on
        /// screen is set when they are added to a view, not by their order here.
        /// </summary>
        private ListView ActivityView;
        private ColumnHeader DateT;
        private ColumnHeader EventMessage;
        private ColumnHeader LocationColHeader;
        private ColumnHeader UserName;
        private ToolBarButton toolBarButton3;
        private MenuItem MenuItem149;

        /// <summary>
        /// Static, so one array is shared by every Main instance and stays null until some code
        /// assigns it.
        /// </summary>
        public static string[] IPList;
        /// <summary>
        /// Null until assigned, like SelectedDoorID.
        /// </summary>
        private string SelectedDeviceID;
        #region components gathered from InitializeComponent method

        /// <summary>
        /// An IContainer disposes each component added to it when the container itself is disposed.
        /// </summary>
        private System.ComponentModel.IContainer components;
        private StatusBar _StatusBar1;
        private MainMenu MainMenu1;
        private MenuItem _MenuItem9;
        private MenuItem MenuItem12;
        private ImageList ToolbarIcons;
        private MenuItem _MenuItem2;
        private MenuItem MenuItem20;
        private MenuItem MenuItem21;
        private MenuItem MenuItem23;
        private MenuItem MenuItem24;
        private MenuItem MenuItem28;
        private MenuItem MenuItem29;
        private MenuItem MenuItem31;
        private MenuItem MenuItem32;
        private MenuItem MenuItem33;
        private MenuItem MenuItem34;
        private MenuItem _MenuItem35;
        private MenuItem MenuItem37;
        private MenuItem MenuItem39;
        private MenuItem MenuItem40;
        private MenuItem MenuItem41;
        private MenuItem MenuItem11;
        private MenuItem MenuItem38;
        private MenuItem MenuItem42;
        private MenuItem MenuItem46;
        private MenuItem _MenuItem47;
        private MenuItem _MenuItem48;
        private MenuItem MenuItem49;
        private MenuItem _MenuItem50;
        /// <summary>
        /// A Windows Forms ToolBarButton has no Click event of its own; presses surface through the
        /// owning ToolBar's ButtonClick event, whose arguments name the button pressed.
        /// </summary>
        private ToolBar _MainToolBar;
        private ToolBarButton CardsButton;
        private ToolBarButton SyncButton;
        private ToolBarButton StatusButton;
        private ToolBarButton AlarmButton;
        private ToolBarButton ToolBarButton1;
        private ToolBarButton ToolBarButton2;
        private ToolBarButton Help;
        private ToolBarButton CloseButtonMenu;
        private MenuItem MenuItem27;
        private MenuItem MenuItem54;
        private MenuItem _MenuItem64;
        private MenuItem _MenuItem65;
        private MenuItem _MenuItem66;
        private MenuItem MenuItem67;
        private MenuItem _MenuItem71;
        private MenuItem _MenuItem77;
        private MenuItem MenuItem79;
        private MenuItem _MenuItem81;
        private MenuItem MenuItem82;
        private MenuItem _MenuItem53;
        private MenuItem MenuItem55;
        private MenuItem _MenuItem56;
        private MenuItem _MenuItem58;
        private MenuItem _MenuItem59;
        private MenuItem MenuItem57;
        private MenuItem MenuItem61;
        private MenuItem MenuItem60;
        private MenuItem MenuItem62;
        private MenuItem MenuItem63;
        private MenuItem MenuItem68;
        private MenuItem MenuItem69;
        private MenuItem MenuItem72;
        private MenuItem MenuItem73;
        private MenuItem MenuItem74;
        private MenuItem MenuItem75;
        private MenuItem MenuItem76;
        private MenuItem MenuItem78;
        private MenuItem MenuItem80;
        private MenuItem MenuItem83;
        private MenuItem MenuItem84;
        private MenuItem MenuItem85;
        /// <summary>
        /// These panels are drawn only while the status bar's ShowPanels property is true;
        /// otherwise the bar shows its single Text value.
        /// </summary>
        private StatusBarPanel StatusBarOperator;
        private StatusBarPanel StatusBarTime;
        private StatusBarPanel StatusBarDate;
        private StatusBarPanel StatusBarInfo;
        private Splitter Splitter1;
        private TreeView _ItemTree;
        private MenuItem _MenuItem86;
        /// <summary>
        /// A ContextMenu appears only once it is assigned to a control's ContextMenu property or
        /// shown explicitly with Show at a point.
        /// </summary>
        private ContextMenu AdminMenu;
        private ContextMenu CardholderMenu;
        private MenuItem MenuItem89;
        private MenuItem _MenuItem88;
        private MenuItem MenuItem90;
        private MenuItem MenuItem91;
        private MenuItem _MenuItem92;
        private MenuItem MenuItem93;
        private MenuItem MenuItem94;
        private ContextMenu DevicesMenu;
        private MenuItem _MenuItem99;
        private MenuItem MenuItem100;
        private MenuItem MenuItem101;
        private ContextMenu SchedulesMenu;
        private MenuItem _MenuItem102;
        private MenuItem MenuItem103;
        private MenuItem MenuItem104;
        private ContextMenu EventMenu;
        private MenuItem _MenuItem105;
        private MenuItem MenuItem106;
        private MenuItem MenuItem107;
        private ContextMenu RecurringMenu;
        private MenuItem _MenuItem108;
        private MenuItem MenuItem109;
        private MenuItem MenuItem110;
        private ContextMenu AccessLevelMenu;
        private MenuItem _MenuItem111;
        private MenuItem MenuItem112;
        private MenuItem MenuItem113;
        private MenuItem _MenuItem114;
        private ContextMenu Administrator;
        private MenuItem MenuItem115;
        private ContextMenu Card;
        private MenuItem _MenuItem116;
        private ContextMenu Cardholder;
        private MenuItem _MenuItem117;
        private MenuItem MenuItem119;
        private ContextMenu _DeviceMenuSynchronous;
        private MenuItem _MenuItem122;
        private MenuItem _MenuItem123;
        private ContextMenu DoorMenu;
        private MenuItem _MenuItem124;
        /// <summary>
        /// Also a Windows Forms timer: it ticks only while enabled and while the UI thread is
        /// pumping messages, so long work on that thread delays its ticks.
        /// </summary>
        private Timer _ClientInactivityTimer;
        private MenuItem MenuItem125;
        private MenuItem _MenuItemDatabase;
        private MenuItem _MenuItemSystem;
        private MenuItem _MenuItemReports;
        private MenuItem _MenuItemHelp;
        private MenuItem _MenuItemOptions;
        private MenuItem _MenuItemExit;
        private MenuItem _MenuItemLog;
        private MenuItem _MenuItem8;
        private MenuItem MenuItem87;
        private ToolTip ToolTip1;
        private MenuItem MenuItem13;
        private ContextMenu Schedule;
        private MenuItem _MenuItem14;
        private MenuItem _MenuItem19;
        private ContextMenu RecurringHolidayMenu;
        private ContextMenu EventHolidayMenu;
        private MenuItem _MenuItem95;
        private MenuItem _MenuItem96;
        private MenuItem MenuItem97;
        private MenuItem MenuItem98;
        private MenuItem _MenuItem70;
        private MenuItem _MenuItem126;
        private MenuItem _MenuItem127;
        private ContextMenu AccessLevelMatrixMenu;
        private MenuItem MenuItem146;
        private MenuItem MenuItem162;
        private MenuItem MenuItem168;
        private MenuItem MenuItem169;
        private MenuItem MenuItem120;
        private MenuItem ForcedDoorModes;
        private MenuItem UnlockScheduleModes;
        private MenuItem DoorSeparator;
        /// <summary>
        /// Like the other toolbar buttons, it reports presses through the toolbar's ButtonClick
        /// event rather than on its own.
        /// </summary>
        private ToolBarButton GetHistory;
        #endregion
    }
}
#pragma warning restore IDE1006 // Enable the Naming Styles warning
