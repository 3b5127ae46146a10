/*
 * Declares the fields of a Windows Forms form and wires a few of its controls to event handlers.
 * The controls fall into eight numbered sets. Each set has a start and an end text box and eight
 * day check boxes (Sun to Sat plus one named Hol). Each set also has unnamed labels, group boxes,
 * text boxes and check boxes, and the form has OK and cancel buttons and a schedule name box. The
 * constructor hooks the form's Load and MouseMove events before building the controls. A few
 * controls are reached through synchronized properties whose setters move handlers from the old
 * control to the new one, so a swap never leaves a handler behind or adds it twice.
 */
using System.ComponentModel;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace DalvaNix
{
    public partial class AddSchedule : Form
    {
        /// <summary>
        /// Load is raised only when the form is first shown, so hooking it before
        /// InitializeComponent still catches it. MouseMove likewise cannot fire until the form has
        /// a window.
        /// </summary>
        public AddSchedule()
        {
            Load += AddSchedule_Load;
            MouseMove += AddSchedule_MouseMove;
            // Control-level handlers are not attached here. They are attached only when a control
            // is assigned through one of the wrapping properties below, so a control assigned
            // straight to its backing field gets none.
            InitializeComponent();
        }

        // Form overrides dispose to clean up the component list.
        protected override void Dispose(bool disposing)
        {
            // The try/finally makes base.Dispose run even if disposing the container throws, so
            // the form's own resources are still released.
            try
            {
                // disposing is false on the finalizer path, where other managed objects must not
                // be touched. The null check covers a form that never created a container.
                if (disposing && components != null)
                {
                    components.Dispose();
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        // Required by the Windows Form Designer
        private readonly IContainer components;

        /// <summary>
        /// Backing field for OKButton. Assigning this field directly skips the setter, so the Click
        /// handler would not follow the new button.
        /// </summary>
        private Button _OKButton;

        internal Button OKButton
        {
            // Synchronized on an instance member locks on the form object itself. This getter and
            // setter, and every other Synchronized accessor of this form, therefore run one at a
            // time per instance.
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _OKButton;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                // Unhooking the previous button first keeps a replaced button from still calling
                // OKButton_Click. It also means reassigning the same button leaves one
                // subscription, not two.
                if (_OKButton != null)
                {
                    _OKButton.Click -= OKButton_Click;
                }

                _OKButton = value;
                // Null is accepted: assigning null only detaches the handler from the old button
                // and leaves the property empty.
                if (_OKButton != null)
                {
                    _OKButton.Click += OKButton_Click;
                }
            }
        }

        /// <summary>
        /// Public and starting as an empty string, not null, so it can be read or compared before
        /// anything assigns it.
        /// </summary>
        public string ButtonPressed = "";

        private GroupBox GroupBox2;
        private Label Label6;
        private Label Label11;
        private Label Label10;
        private TextBox _End1;

        /// <summary>
        /// Two handlers travel with this text box, LostFocus and KeyPress. Both are removed from
        /// the old control and added to the new one in the same setter, so the pair is always
        /// attached to the same instance.
        /// </summary>
        internal TextBox End1
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _End1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_End1 != null)
                {
                    // Both removals must happen before the field changes; once it points at the
                    // new control, the old one can no longer be reached to unhook it.
                    _End1.LostFocus -= End1_LostFocus;
                    _End1.KeyPress -= End1_KeyPress1;
                }

                _End1 = value;
                // A null value leaves the property empty, with neither handler attached anywhere.
                if (_End1 != null)
                {
                    _End1.LostFocus += End1_LostFocus;
                    _End1.KeyPress += End1_KeyPress1;
                }
            }
        }

        private TextBox _Start1;

        /// <summary>
        /// Same pattern as End1, with Start1's own LostFocus and KeyPress handlers. The start box
        /// of set 1 is therefore checked on leaving focus and on each key just as the end box is.
        /// </summary>
        internal TextBox Start1
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Start1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Start1 != null)
                {
                    // As in End1, the old text box loses both subscriptions before the field is
                    // replaced.
                    _Start1.LostFocus -= Start1_LostFocus;
                    _Start1.KeyPress -= Start1_KeyPress1;
                }

                _Start1 = value;
                if (_Start1 != null)
                {
                    _Start1.LostFocus += Start1_LostFocus;
                    _Start1.KeyPress += Start1_KeyPress1;
                }
            }
        }

        private Label Label21;
        private GroupBox GroupBox36;
        private TextBox TextBox38;
        private TextBox TextBox39;
        private Label Label22;
        private GroupBox GroupBox37;
        private TextBox TextBox40;
        private TextBox TextBox41;
        private Label Label23;
        private GroupBox GroupBox38;
        private GroupBox GroupBox39;
        private CheckBox CheckBox273;
        private CheckBox CheckBox274;
        private CheckBox CheckBox275;
        private CheckBox CheckBox276;
        private CheckBox CheckBox277;
        private CheckBox CheckBox278;
        private CheckBox CheckBox279;
        private CheckBox CheckBox280;

        private CheckBox _Fri1;

        /// <summary>
        /// Check-box properties carry only CheckedChanged. That event is raised on every change of
        /// Checked, whether by a click or by code setting the value.
        /// </summary>
        internal CheckBox Fri1
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Fri1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Fri1 != null)
                {
                    // Without this removal, a replaced Fri1 box would keep calling
                    // Fri1_CheckedChanged when toggled.
                    _Fri1.CheckedChanged -= Fri1_CheckedChanged;
                }

                _Fri1 = value;
                if (_Fri1 != null)
                {
                    _Fri1.CheckedChanged += Fri1_CheckedChanged;
                }
            }
        }

        private CheckBox _Sun1;

        /// <summary>
        /// Same single-handler pattern as Fri1, bound to Sun1_CheckedChanged.
        /// </summary>
        internal CheckBox Sun1
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Sun1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Sun1 != null)
                {
                    // Detach from the old box before replacing it, as with Fri1.
                    _Sun1.CheckedChanged -= Sun1_CheckedChanged;
                }

                _Sun1 = value;
                if (_Sun1 != null)
                {
                    _Sun1.CheckedChanged += Sun1_CheckedChanged;
                }
            }
        }

        private CheckBox _Mon1;

        /// <summary>
        /// Same pattern, bound to Mon1_CheckedChanged.
        /// </summary>
        internal CheckBox Mon1
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Mon1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Mon1 != null)
                {
                    _Mon1.CheckedChanged -= Mon1_CheckedChanged;
                }

                _Mon1 = value;
                if (_Mon1 != null)
                {
                    _Mon1.CheckedChanged += Mon1_CheckedChanged;
                }
            }
        }

        private CheckBox _Tue1;

        /// <summary>
        /// Same pattern, bound to Tue1_CheckedChanged.
        /// </summary>
        internal CheckBox Tue1
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Tue1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Tue1 != null)
                {
                    _Tue1.CheckedChanged -= Tue1_CheckedChanged;
                }

                _Tue1 = value;
                if (_Tue1 != null)
                {
                    _Tue1.CheckedChanged += Tue1_CheckedChanged;
                }
            }
        }

        private CheckBox _Wed1;

        /// <summary>
        /// Same pattern, bound to Wed1_CheckedChanged.
        /// </summary>
        internal CheckBox Wed1
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _Wed1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Wed1 != null)
                {
                    _Wed1.CheckedChanged -= Wed1_CheckedChanged;
                }

                _Wed1 = value;
                if (_Wed1 != null)
                {
                    _Wed1.CheckedChanged += Wed1_CheckedChanged;
                }
            }
        }

        /// <summary>
        /// Unlike the other day boxes of set 1, _Thu1, _Sat1 and _Hol1 are bare fields with no
        /// wrapping property, so assigning them attaches no handler.
        /// </summary>
        private CheckBox _Thu1;
        private CheckBox _Sat1;
        private CheckBox _Hol1;
        /// <summary>
        /// GroupBox40 is followed by sixteen numbered check boxes, CheckBox289 to CheckBox304, and
        /// GroupBox41 by sixteen more. Sets 2 to 6 repeat this pair of sixteen-box groups.
        /// </summary>
        private GroupBox GroupBox40;
        private CheckBox CheckBox289;
        private CheckBox CheckBox290;
        private CheckBox CheckBox291;
        private CheckBox CheckBox292;
        private CheckBox CheckBox293;
        private CheckBox CheckBox294;
        private CheckBox CheckBox295;
        private CheckBox CheckBox296;
        private CheckBox CheckBox297;
        private CheckBox CheckBox298;
        private CheckBox CheckBox299;
        private CheckBox CheckBox300;
        private CheckBox CheckBox301;
        private CheckBox CheckBox302;
        private CheckBox CheckBox303;
        private CheckBox CheckBox304;
        private GroupBox GroupBox41;
        private CheckBox CheckBox305;
        private CheckBox CheckBox306;
        private CheckBox CheckBox307;
        private CheckBox CheckBox308;
        private CheckBox CheckBox309;
        private CheckBox CheckBox310;
        private CheckBox CheckBox311;
        private CheckBox CheckBox312;
        private CheckBox CheckBox313;
        private CheckBox CheckBox314;
        private CheckBox CheckBox315;
        private CheckBox CheckBox316;
        private CheckBox CheckBox317;
        private CheckBox CheckBox318;
        private CheckBox CheckBox319;
        private CheckBox CheckBox320;
        /// <summary>
        /// Set 2 starts here and repeats set 1's layout. It has a start/end pair, two
        /// label-group-textbox-pair blocks, two more group boxes, eight numbered check boxes, eight
        /// day boxes and two sixteen-box groups. All are bare fields, so assigning them wires no
        /// events.
        /// </summary>
        private TextBox _End2;
        private TextBox _Start2;
        private Label Label18;
        private GroupBox GroupBox30;
        private TextBox TextBox32;
        private TextBox TextBox33;
        private Label Label19;
        private GroupBox GroupBox31;
        private TextBox TextBox34;
        private TextBox TextBox35;
        private Label Label20;
        private GroupBox GroupBox32;
        private GroupBox GroupBox33;
        private CheckBox CheckBox225;
        private CheckBox CheckBox226;
        private CheckBox CheckBox227;
        private CheckBox CheckBox228;
        private CheckBox CheckBox229;
        private CheckBox CheckBox230;
        private CheckBox CheckBox231;
        private CheckBox CheckBox232;
        /// <summary>
        /// The eight day boxes of set 2, declared in the same order as set 1's: Fri, Sun, Mon, Tue,
        /// Wed, Thu, Sat, Hol.
        /// </summary>
        private CheckBox _Fri2;
        private CheckBox _Sun2;
        private CheckBox _Mon2;
        private CheckBox _Tue2;
        private CheckBox _Wed2;
        private CheckBox _Thu2;
        private CheckBox _Sat2;
        private CheckBox _Hol2;
        /// <summary>
        /// The two sixteen-box groups of set 2: CheckBox241 to CheckBox256, then CheckBox257 to
        /// CheckBox272.
        /// </summary>
        private GroupBox GroupBox34;
        private CheckBox CheckBox241;
        private CheckBox CheckBox242;
        private CheckBox CheckBox243;
        private CheckBox CheckBox244;
        private CheckBox CheckBox245;
        private CheckBox CheckBox246;
        private CheckBox CheckBox247;
        private CheckBox CheckBox248;
        private CheckBox CheckBox249;
        private CheckBox CheckBox250;
        private CheckBox CheckBox251;
        private CheckBox CheckBox252;
        private CheckBox CheckBox253;
        private CheckBox CheckBox254;
        private CheckBox CheckBox255;
        private CheckBox CheckBox256;
        private GroupBox GroupBox35;
        private CheckBox CheckBox257;
        private CheckBox CheckBox258;
        private CheckBox CheckBox259;
        private CheckBox CheckBox260;
        private CheckBox CheckBox261;
        private CheckBox CheckBox262;
        private CheckBox CheckBox263;
        private CheckBox CheckBox264;
        private CheckBox CheckBox265;
        private CheckBox CheckBox266;
        private CheckBox CheckBox267;
        private CheckBox CheckBox268;
        private CheckBox CheckBox269;
        private CheckBox CheckBox270;
        private CheckBox CheckBox271;
        private CheckBox CheckBox272;
        /// <summary>
        /// Set 3 has the same layout as set 2, again as plain fields without handler wiring.
        /// </summary>
        private TextBox _End3;
        private TextBox _Start3;
        private Label Label15;
        private GroupBox GroupBox24;
        private TextBox TextBox26;
        private TextBox TextBox27;
        private Label Label16;
        private GroupBox GroupBox25;
        private TextBox TextBox28;
        private TextBox TextBox29;
        private Label Label17;
        private GroupBox GroupBox26;
        private GroupBox GroupBox27;
        private CheckBox CheckBox177;
        private CheckBox CheckBox178;
        private CheckBox CheckBox179;
        private CheckBox CheckBox180;
        private CheckBox CheckBox181;
        private CheckBox CheckBox182;
        private CheckBox CheckBox183;
        private CheckBox CheckBox184;
        /// <summary>
        /// Day boxes of set 3, in the same Fri-to-Hol order.
        /// </summary>
        private CheckBox _Fri3;
        private CheckBox _Sun3;
        private CheckBox _Mon3;
        private CheckBox _Tue3;
        private CheckBox _Wed3;
        private CheckBox _Thu3;
        private CheckBox _Sat3;
        private CheckBox _Hol3;
        private GroupBox GroupBox28;
        private CheckBox CheckBox193;
        private CheckBox CheckBox194;
        private CheckBox CheckBox195;
        private CheckBox CheckBox196;
        private CheckBox CheckBox197;
        private CheckBox CheckBox198;
        private CheckBox CheckBox199;
        private CheckBox CheckBox200;
        private CheckBox CheckBox201;
        private CheckBox CheckBox202;
        private CheckBox CheckBox203;
        private CheckBox CheckBox204;
        private CheckBox CheckBox205;
        private CheckBox CheckBox206;
        private CheckBox CheckBox207;
        private CheckBox CheckBox208;
        private GroupBox GroupBox29;
        private CheckBox CheckBox209;
        private CheckBox CheckBox210;
        private CheckBox CheckBox211;
        private CheckBox CheckBox212;
        private CheckBox CheckBox213;
        private CheckBox CheckBox214;
        private CheckBox CheckBox215;
        private CheckBox CheckBox216;
        private CheckBox CheckBox217;
        private CheckBox CheckBox218;
        private CheckBox CheckBox219;
        private CheckBox CheckBox220;
        private CheckBox CheckBox221;
        private CheckBox CheckBox222;
        private CheckBox CheckBox223;
        private CheckBox CheckBox224;
        /// <summary>
        /// Set 4 has the same layout, with its sixteen-box groups at GroupBox28 and GroupBox29 for
        /// set 3 here replaced by GroupBox22 and GroupBox23 below.
        /// </summary>
        private TextBox _End4;
        private TextBox _Start4;
        private Label Label12;
        private GroupBox GroupBox18;
        private TextBox TextBox20;
        private TextBox TextBox21;
        private Label Label13;
        private GroupBox GroupBox19;
        private TextBox TextBox22;
        private TextBox TextBox23;
        private Label Label14;
        private GroupBox GroupBox20;
        private GroupBox GroupBox21;
        private CheckBox CheckBox129;
        private CheckBox CheckBox130;
        private CheckBox CheckBox131;
        private CheckBox CheckBox132;
        private CheckBox CheckBox133;
        private CheckBox CheckBox134;
        private CheckBox CheckBox135;
        private CheckBox CheckBox136;
        /// <summary>
        /// Day boxes of set 4.
        /// </summary>
        private CheckBox _Fri4;
        private CheckBox _Sun4;
        private CheckBox _Mon4;
        private CheckBox _Tue4;
        private CheckBox _Wed4;
        private CheckBox _Thu4;
        private CheckBox _Sat4;
        private CheckBox _Hol4;
        private GroupBox GroupBox22;
        private CheckBox CheckBox145;
        private CheckBox CheckBox146;
        private CheckBox CheckBox147;
        private CheckBox CheckBox148;
        private CheckBox CheckBox149;
        private CheckBox CheckBox150;
        private CheckBox CheckBox151;
        private CheckBox CheckBox152;
        private CheckBox CheckBox153;
        private CheckBox CheckBox154;
        private CheckBox CheckBox155;
        private CheckBox CheckBox156;
        private CheckBox CheckBox157;
        private CheckBox CheckBox158;
        private CheckBox CheckBox159;
        private CheckBox CheckBox160;
        private GroupBox GroupBox23;
        private CheckBox CheckBox161;
        private CheckBox CheckBox162;
        private CheckBox CheckBox163;
        private CheckBox CheckBox164;
        private CheckBox CheckBox165;
        private CheckBox CheckBox166;
        private CheckBox CheckBox167;
        private CheckBox CheckBox168;
        private CheckBox CheckBox169;
        private CheckBox CheckBox170;
        private CheckBox CheckBox171;
        private CheckBox CheckBox172;
        private CheckBox CheckBox173;
        private CheckBox CheckBox174;
        private CheckBox CheckBox175;
        private CheckBox CheckBox176;
        /// <summary>
        /// Set 5 has the same layout as sets 2 to 4.
        /// </summary>
        private TextBox _End5;
        private TextBox _Start5;
        private Label Label7;
        private GroupBox GroupBox12;
        private TextBox TextBox14;
        private TextBox TextBox15;
        private Label Label8;
        private GroupBox GroupBox13;
        private TextBox TextBox16;
        private TextBox TextBox17;
        private Label Label9;
        private GroupBox GroupBox14;
        private GroupBox GroupBox15;
        private CheckBox CheckBox81;
        private CheckBox CheckBox82;
        private CheckBox CheckBox83;
        private CheckBox CheckBox84;
        private CheckBox CheckBox85;
        private CheckBox CheckBox86;
        private CheckBox CheckBox87;
        private CheckBox CheckBox88;
        /// <summary>
        /// Day boxes of set 5.
        /// </summary>
        private CheckBox _Fri5;
        private CheckBox _Sun5;
        private CheckBox _Mon5;
        private CheckBox _Tue5;
        private CheckBox _Wed5;
        private CheckBox _Thu5;
        private CheckBox _Sat5;
        private CheckBox _Hol5;
        private GroupBox GroupBox16;
        private CheckBox CheckBox97;
        private CheckBox CheckBox98;
        private CheckBox CheckBox99;
        private CheckBox CheckBox100;
        private CheckBox CheckBox101;
        private CheckBox CheckBox102;
        private CheckBox CheckBox103;
        private CheckBox CheckBox104;
        private CheckBox CheckBox105;
        private CheckBox CheckBox106;
        private CheckBox CheckBox107;
        private CheckBox CheckBox108;
        private CheckBox CheckBox109;
        private CheckBox CheckBox110;
        private CheckBox CheckBox111;
        private CheckBox CheckBox112;
        private GroupBox GroupBox17;
        private CheckBox CheckBox113;
        private CheckBox CheckBox114;
        private CheckBox CheckBox115;
        private CheckBox CheckBox116;
        private CheckBox CheckBox117;
        private CheckBox CheckBox118;
        private CheckBox CheckBox119;
        private CheckBox CheckBox120;
        private CheckBox CheckBox121;
        private CheckBox CheckBox122;
        private CheckBox CheckBox123;
        private CheckBox CheckBox124;
        private CheckBox CheckBox125;
        private CheckBox CheckBox126;
        private CheckBox CheckBox127;
        private CheckBox CheckBox128;
        /// <summary>
        /// Set 6 is the last set with the full layout, including the extra text box pairs and the
        /// two sixteen-box groups.
        /// </summary>
        private TextBox _End6;
        private TextBox _Start6;
        private Label Label3;
        private GroupBox GroupBox6;
        private TextBox TextBox8;
        private TextBox TextBox9;
        private Label Label4;
        private GroupBox GroupBox8;
        private TextBox TextBox10;
        private TextBox TextBox11;
        private Label Label5;
        private GroupBox GroupBox10;
        private GroupBox GroupBox11;
        private CheckBox CheckBox65;
        private CheckBox CheckBox66;
        private CheckBox CheckBox67;
        private CheckBox CheckBox68;
        private CheckBox CheckBox69;
        private CheckBox CheckBox70;
        private CheckBox CheckBox71;
        private CheckBox CheckBox72;
        /// <summary>
        /// Day boxes of set 6.
        /// </summary>
        private CheckBox _Fri6;
        private CheckBox _Sun6;
        private CheckBox _Mon6;
        private CheckBox _Tue6;
        private CheckBox _Wed6;
        private CheckBox _Thu6;
        private CheckBox _Sat6;
        private CheckBox _Hol6;
        /// <summary>
        /// GroupBox9 is declared before GroupBox7 here. Only the field order differs; the fields
        /// themselves are the same kind as in the other sets.
        /// </summary>
        private GroupBox GroupBox9;
        private CheckBox CheckBox49;
        private CheckBox CheckBox50;
        private CheckBox CheckBox51;
        private CheckBox CheckBox52;
        private CheckBox CheckBox53;
        private CheckBox CheckBox54;
        private CheckBox CheckBox55;
        private CheckBox CheckBox56;
        private CheckBox CheckBox57;
        private CheckBox CheckBox58;
        private CheckBox CheckBox59;
        private CheckBox CheckBox60;
        private CheckBox CheckBox61;
        private CheckBox CheckBox62;
        private CheckBox CheckBox63;
        private CheckBox CheckBox64;
        private GroupBox GroupBox7;
        private CheckBox CheckBox33;
        private CheckBox CheckBox34;
        private CheckBox CheckBox35;
        private CheckBox CheckBox36;
        private CheckBox CheckBox37;
        private CheckBox CheckBox38;
        private CheckBox CheckBox39;
        private CheckBox CheckBox40;
        private CheckBox CheckBox41;
        private CheckBox CheckBox42;
        private CheckBox CheckBox43;
        private CheckBox CheckBox44;
        private CheckBox CheckBox45;
        private CheckBox CheckBox46;
        private CheckBox CheckBox47;
        private CheckBox CheckBox48;
        /// <summary>
        /// Sets 7 and 8 are smaller. After the start/end pair come one label, two group boxes,
        /// eight numbered check boxes and the eight day boxes, with no extra text box pairs or
        /// sixteen-box groups.
        /// </summary>
        private TextBox _End7;
        private TextBox _Start7;
        private Label Label2;
        private GroupBox GroupBox4;
        private GroupBox GroupBox5;
        private CheckBox CheckBox17;
        private CheckBox CheckBox18;
        private CheckBox CheckBox19;
        private CheckBox CheckBox20;
        private CheckBox CheckBox21;
        private CheckBox CheckBox22;
        private CheckBox CheckBox23;
        private CheckBox CheckBox24;
        /// <summary>
        /// Day boxes of set 7.
        /// </summary>
        private CheckBox _Fri7;
        private CheckBox _Sun7;
        private CheckBox _Mon7;
        private CheckBox _Tue7;
        private CheckBox _Wed7;
        private CheckBox _Thu7;
        private CheckBox _Sat7;
        private CheckBox _Hol7;
        /// <summary>
        /// Set 8 has the same reduced layout as set 7.
        /// </summary>
        private TextBox _End8;
        private TextBox _Start8;
        private Label Label1;
        private GroupBox GroupBox1;
        private GroupBox GroupBox3;
        private CheckBox CheckBox9;
        private CheckBox CheckBox10;
        private CheckBox CheckBox11;
        private CheckBox CheckBox12;
        private CheckBox CheckBox13;
        private CheckBox CheckBox14;
        private CheckBox CheckBox15;
        private CheckBox CheckBox16;
        /// <summary>
        /// Day boxes of set 8, the last of the numbered sets.
        /// </summary>
        private CheckBox _Fri8;
        private CheckBox _Sun8;
        private CheckBox _Mon8;
        private CheckBox _Tue8;
        private CheckBox _Wed8;
        private CheckBox _Thu8;
        private CheckBox _Sat8;
        private CheckBox _Hol8;
        /// <summary>
        /// The remaining fields lie outside the numbered sets: a group box, a description label,
        /// the schedule name box, a label and the cancel button.
        /// </summary>
        private GroupBox GroupBox42;
        private Label DescriptionLabel;
        /// <summary>
        /// _ScheduleName and _Cancel are bare fields. Unlike OKButton, no property here moves a
        /// handler onto them when they are assigned.
        /// </summary>
        private TextBox _ScheduleName;
        private Label Label24;
        private Button _Cancel;
    }
}
