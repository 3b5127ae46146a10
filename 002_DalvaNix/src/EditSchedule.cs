/*
 * A Windows Forms dialog for editing a schedule, laid out as eight numbered blocks of controls
 * plus a name box, a description label and OK and Cancel buttons. Each block has a _Start and an
 * _End text box and a row of day check boxes named Sun to Sat and Hol, alongside labels, group
 * boxes and numbered check boxes. Wrapper properties sit over the backing fields, so assigning a
 * control through one moves its event subscriptions from the old control to the new one. The
 * constructor subscribes the form's Load and MouseMove events and then calls InitializeComponent.
 * ScheduleDataset and ScheduleToEdit are per-instance state that any handler on the form can
 * reach.
 */
using System.Windows.Forms;
using System.ComponentModel;
using System.Data;
using System.Runtime.CompilerServices;


namespace DalvaNix
{
    public partial class EditSchedule : Form
    {
        /// <summary>
        /// Label24 is declared ahead of every block, and GroupBox42, DescriptionLabel,
        /// _ScheduleName and _Cancel are declared after the last one, so these five controls belong
        /// to no numbered block.
        /// </summary>
        private System.Windows.Forms.Label Label24;
        /// <summary>
        /// The initializer runs before the constructor body, so this DataSet exists, with no
        /// tables, from construction onward and is never null when Load fires.
        /// </summary>
        private System.Data.DataSet ScheduleDataset = new System.Data.DataSet();
        /// <summary>
        /// Nothing in the constructor assigns this, so it stays null until some caller sets it;
        /// code that reads it before then gets null.
        /// </summary>
        private string ScheduleToEdit;
        /// <summary>
        /// Being readonly, this can only be assigned in an initializer or a constructor, and
        /// neither shown one assigns it, which is why Dispose checks it for null before disposing
        /// it.
        /// </summary>
        private readonly System.ComponentModel.IContainer components;
        /// <summary>
        /// Backing field for OKButton. Only assignment through the property hooks the Click
        /// handler, so writing this field directly leaves the new button with no handler.
        /// </summary>
        private System.Windows.Forms.Button _OKButton;
        /// <summary>
        /// Block 1 starts here. Its numbered check boxes are CheckBox273 to 280, then two groups of
        /// sixteen, 289 to 304 and 305 to 320, beside two TextBox pairs, 38/39 and 40/41.
        /// </summary>
        private System.Windows.Forms.GroupBox GroupBox2;
        private System.Windows.Forms.Label Label6;
        private System.Windows.Forms.Label Label11;
        private System.Windows.Forms.Label Label10;
        /// <summary>
        /// Backing fields for the block 1 end and start boxes. Their LostFocus and KeyPress
        /// handlers are attached only when a control is assigned through End1 or Start1.
        /// </summary>
        private System.Windows.Forms.TextBox _End1;
        private System.Windows.Forms.TextBox _Start1;
        private System.Windows.Forms.Label Label21;
        private System.Windows.Forms.GroupBox GroupBox36;
        private System.Windows.Forms.TextBox TextBox38;
        private System.Windows.Forms.TextBox TextBox39;
        private System.Windows.Forms.Label Label22;
        private System.Windows.Forms.GroupBox GroupBox37;
        private System.Windows.Forms.TextBox TextBox40;
        private System.Windows.Forms.TextBox TextBox41;
        private System.Windows.Forms.Label Label23;
        private System.Windows.Forms.GroupBox GroupBox38;
        private System.Windows.Forms.GroupBox GroupBox39;
        private System.Windows.Forms.CheckBox CheckBox273;
        private System.Windows.Forms.CheckBox CheckBox274;
        private System.Windows.Forms.CheckBox CheckBox275;
        private System.Windows.Forms.CheckBox CheckBox276;
        private System.Windows.Forms.CheckBox CheckBox277;
        private System.Windows.Forms.CheckBox CheckBox278;
        private System.Windows.Forms.CheckBox CheckBox279;
        private System.Windows.Forms.CheckBox CheckBox280;
        /// <summary>
        /// Block 1's day boxes are declared Fri first, then Sun to Thu, Sat and Hol. This order has
        /// no effect, because code reaches each box by its name.
        /// </summary>
        private System.Windows.Forms.CheckBox _Fri1;
        private System.Windows.Forms.CheckBox _Sun1;
        private System.Windows.Forms.CheckBox _Mon1;
        private System.Windows.Forms.CheckBox _Tue1;
        private System.Windows.Forms.CheckBox _Wed1;
        private System.Windows.Forms.CheckBox _Thu1;
        private System.Windows.Forms.CheckBox _Sat1;
        private System.Windows.Forms.CheckBox _Hol1;
        private System.Windows.Forms.GroupBox GroupBox40;
        /// <summary>
        /// Sixteen boxes inside GroupBox40 and, below, sixteen more inside GroupBox41, numbered in
        /// a continuous run from 289 to 320.
        /// </summary>
        private System.Windows.Forms.CheckBox CheckBox289;
        private System.Windows.Forms.CheckBox CheckBox290;
        private System.Windows.Forms.CheckBox CheckBox291;
        private System.Windows.Forms.CheckBox CheckBox292;
        private System.Windows.Forms.CheckBox CheckBox293;
        private System.Windows.Forms.CheckBox CheckBox294;
        private System.Windows.Forms.CheckBox CheckBox295;
        private System.Windows.Forms.CheckBox CheckBox296;
        private System.Windows.Forms.CheckBox CheckBox297;
        private System.Windows.Forms.CheckBox CheckBox298;
        private System.Windows.Forms.CheckBox CheckBox299;
        private System.Windows.Forms.CheckBox CheckBox300;
        private System.Windows.Forms.CheckBox CheckBox301;
        private System.Windows.Forms.CheckBox CheckBox302;
        private System.Windows.Forms.CheckBox CheckBox303;
        private System.Windows.Forms.CheckBox CheckBox304;
        private System.Windows.Forms.GroupBox GroupBox41;
        private System.Windows.Forms.CheckBox CheckBox305;
        private System.Windows.Forms.CheckBox CheckBox306;
        private System.Windows.Forms.CheckBox CheckBox307;
        private System.Windows.Forms.CheckBox CheckBox308;
        private System.Windows.Forms.CheckBox CheckBox309;
        private System.Windows.Forms.CheckBox CheckBox310;
        private System.Windows.Forms.CheckBox CheckBox311;
        private System.Windows.Forms.CheckBox CheckBox312;
        private System.Windows.Forms.CheckBox CheckBox313;
        private System.Windows.Forms.CheckBox CheckBox314;
        private System.Windows.Forms.CheckBox CheckBox315;
        private System.Windows.Forms.CheckBox CheckBox316;
        private System.Windows.Forms.CheckBox CheckBox317;
        private System.Windows.Forms.CheckBox CheckBox318;
        private System.Windows.Forms.CheckBox CheckBox319;
        private System.Windows.Forms.CheckBox CheckBox320;
        /// <summary>
        /// Block 2 repeats block 1's layout with lower numbers. For example, its check boxes run
        /// CheckBox225 to 232, then 241 to 256 and 257 to 272, and its text boxes are 32 to 35.
        /// </summary>
        private System.Windows.Forms.TextBox _End2;
        private System.Windows.Forms.TextBox _Start2;
        private System.Windows.Forms.Label Label18;
        private System.Windows.Forms.GroupBox GroupBox30;
        private System.Windows.Forms.TextBox TextBox32;
        private System.Windows.Forms.TextBox TextBox33;
        private System.Windows.Forms.Label Label19;
        private System.Windows.Forms.GroupBox GroupBox31;
        private System.Windows.Forms.TextBox TextBox34;
        private System.Windows.Forms.TextBox TextBox35;
        private System.Windows.Forms.Label Label20;
        private System.Windows.Forms.GroupBox GroupBox32;
        private System.Windows.Forms.GroupBox GroupBox33;
        private System.Windows.Forms.CheckBox CheckBox225;
        private System.Windows.Forms.CheckBox CheckBox226;
        private System.Windows.Forms.CheckBox CheckBox227;
        private System.Windows.Forms.CheckBox CheckBox228;
        private System.Windows.Forms.CheckBox CheckBox229;
        private System.Windows.Forms.CheckBox CheckBox230;
        private System.Windows.Forms.CheckBox CheckBox231;
        private System.Windows.Forms.CheckBox CheckBox232;
        /// <summary>
        /// Block 2's day boxes carry the suffix 2. Code that picks a block's boxes by building the
        /// name from a number depends on this suffix matching the block.
        /// </summary>
        private System.Windows.Forms.CheckBox _Fri2;
        private System.Windows.Forms.CheckBox _Sun2;
        private System.Windows.Forms.CheckBox _Mon2;
        private System.Windows.Forms.CheckBox _Tue2;
        private System.Windows.Forms.CheckBox _Wed2;
        private System.Windows.Forms.CheckBox _Thu2;
        private System.Windows.Forms.CheckBox _Sat2;
        private System.Windows.Forms.CheckBox _Hol2;
        private System.Windows.Forms.GroupBox GroupBox34;
        private System.Windows.Forms.CheckBox CheckBox241;
        private System.Windows.Forms.CheckBox CheckBox242;
        private System.Windows.Forms.CheckBox CheckBox243;
        private System.Windows.Forms.CheckBox CheckBox244;
        private System.Windows.Forms.CheckBox CheckBox245;
        private System.Windows.Forms.CheckBox CheckBox246;
        private System.Windows.Forms.CheckBox CheckBox247;
        private System.Windows.Forms.CheckBox CheckBox248;
        private System.Windows.Forms.CheckBox CheckBox249;
        private System.Windows.Forms.CheckBox CheckBox250;
        private System.Windows.Forms.CheckBox CheckBox251;
        private System.Windows.Forms.CheckBox CheckBox252;
        private System.Windows.Forms.CheckBox CheckBox253;
        private System.Windows.Forms.CheckBox CheckBox254;
        private System.Windows.Forms.CheckBox CheckBox255;
        private System.Windows.Forms.CheckBox CheckBox256;
        private System.Windows.Forms.GroupBox GroupBox35;
        private System.Windows.Forms.CheckBox CheckBox257;
        private System.Windows.Forms.CheckBox CheckBox258;
        private System.Windows.Forms.CheckBox CheckBox259;
        private System.Windows.Forms.CheckBox CheckBox260;
        private System.Windows.Forms.CheckBox CheckBox261;
        private System.Windows.Forms.CheckBox CheckBox262;
        private System.Windows.Forms.CheckBox CheckBox263;
        private System.Windows.Forms.CheckBox CheckBox264;
        private System.Windows.Forms.CheckBox CheckBox265;
        private System.Windows.Forms.CheckBox CheckBox266;
        private System.Windows.Forms.CheckBox CheckBox267;
        private System.Windows.Forms.CheckBox CheckBox268;
        private System.Windows.Forms.CheckBox CheckBox269;
        private System.Windows.Forms.CheckBox CheckBox270;
        private System.Windows.Forms.CheckBox CheckBox271;
        private System.Windows.Forms.CheckBox CheckBox272;
        /// <summary>
        /// Block 3 follows the same pattern, using CheckBox177 to 184 and 193 to 224 and TextBox26
        /// to 29.
        /// </summary>
        private System.Windows.Forms.TextBox _End3;
        private System.Windows.Forms.TextBox _Start3;
        private System.Windows.Forms.Label Label15;
        private System.Windows.Forms.GroupBox GroupBox24;
        private System.Windows.Forms.TextBox TextBox26;
        private System.Windows.Forms.TextBox TextBox27;
        private System.Windows.Forms.Label Label16;
        private System.Windows.Forms.GroupBox GroupBox25;
        private System.Windows.Forms.TextBox TextBox28;
        private System.Windows.Forms.TextBox TextBox29;
        private System.Windows.Forms.Label Label17;
        private System.Windows.Forms.GroupBox GroupBox26;
        private System.Windows.Forms.GroupBox GroupBox27;
        private System.Windows.Forms.CheckBox CheckBox177;
        private System.Windows.Forms.CheckBox CheckBox178;
        private System.Windows.Forms.CheckBox CheckBox179;
        private System.Windows.Forms.CheckBox CheckBox180;
        private System.Windows.Forms.CheckBox CheckBox181;
        private System.Windows.Forms.CheckBox CheckBox182;
        private System.Windows.Forms.CheckBox CheckBox183;
        private System.Windows.Forms.CheckBox CheckBox184;
        private System.Windows.Forms.CheckBox _Fri3;
        private System.Windows.Forms.CheckBox _Sun3;
        private System.Windows.Forms.CheckBox _Mon3;
        private System.Windows.Forms.CheckBox _Tue3;
        private System.Windows.Forms.CheckBox _Wed3;
        private System.Windows.Forms.CheckBox _Thu3;
        private System.Windows.Forms.CheckBox _Sat3;
        private System.Windows.Forms.CheckBox _Hol3;
        private System.Windows.Forms.GroupBox GroupBox28;
        private System.Windows.Forms.CheckBox CheckBox193;
        private System.Windows.Forms.CheckBox CheckBox194;
        private System.Windows.Forms.CheckBox CheckBox195;
        private System.Windows.Forms.CheckBox CheckBox196;
        private System.Windows.Forms.CheckBox CheckBox197;
        private System.Windows.Forms.CheckBox CheckBox198;
        private System.Windows.Forms.CheckBox CheckBox199;
        private System.Windows.Forms.CheckBox CheckBox200;
        private System.Windows.Forms.CheckBox CheckBox201;
        private System.Windows.Forms.CheckBox CheckBox202;
        private System.Windows.Forms.CheckBox CheckBox203;
        private System.Windows.Forms.CheckBox CheckBox204;
        private System.Windows.Forms.CheckBox CheckBox205;
        private System.Windows.Forms.CheckBox CheckBox206;
        private System.Windows.Forms.CheckBox CheckBox207;
        private System.Windows.Forms.CheckBox CheckBox208;
        private System.Windows.Forms.GroupBox GroupBox29;
        private System.Windows.Forms.CheckBox CheckBox209;
        private System.Windows.Forms.CheckBox CheckBox210;
        private System.Windows.Forms.CheckBox CheckBox211;
        private System.Windows.Forms.CheckBox CheckBox212;
        private System.Windows.Forms.CheckBox CheckBox213;
        private System.Windows.Forms.CheckBox CheckBox214;
        private System.Windows.Forms.CheckBox CheckBox215;
        private System.Windows.Forms.CheckBox CheckBox216;
        private System.Windows.Forms.CheckBox CheckBox217;
        private System.Windows.Forms.CheckBox CheckBox218;
        private System.Windows.Forms.CheckBox CheckBox219;
        private System.Windows.Forms.CheckBox CheckBox220;
        private System.Windows.Forms.CheckBox CheckBox221;
        private System.Windows.Forms.CheckBox CheckBox222;
        private System.Windows.Forms.CheckBox CheckBox223;
        private System.Windows.Forms.CheckBox CheckBox224;
        /// <summary>
        /// Block 4 uses CheckBox129 to 136 and 145 to 176 and TextBox20 to 23, one step lower again
        /// than block 3.
        /// </summary>
        private System.Windows.Forms.TextBox _End4;
        private System.Windows.Forms.TextBox _Start4;
        private System.Windows.Forms.Label Label12;
        private System.Windows.Forms.GroupBox GroupBox18;
        private System.Windows.Forms.TextBox TextBox20;
        private System.Windows.Forms.TextBox TextBox21;
        private System.Windows.Forms.Label Label13;
        private System.Windows.Forms.GroupBox GroupBox19;
        private System.Windows.Forms.TextBox TextBox22;
        private System.Windows.Forms.TextBox TextBox23;
        private System.Windows.Forms.Label Label14;
        private System.Windows.Forms.GroupBox GroupBox20;
        private System.Windows.Forms.GroupBox GroupBox21;
        private System.Windows.Forms.CheckBox CheckBox129;
        private System.Windows.Forms.CheckBox CheckBox130;
        private System.Windows.Forms.CheckBox CheckBox131;
        private System.Windows.Forms.CheckBox CheckBox132;
        private System.Windows.Forms.CheckBox CheckBox133;
        private System.Windows.Forms.CheckBox CheckBox134;
        private System.Windows.Forms.CheckBox CheckBox135;
        private System.Windows.Forms.CheckBox CheckBox136;
        private System.Windows.Forms.CheckBox _Fri4;
        private System.Windows.Forms.CheckBox _Sun4;
        private System.Windows.Forms.CheckBox _Mon4;
        private System.Windows.Forms.CheckBox _Tue4;
        private System.Windows.Forms.CheckBox _Wed4;
        private System.Windows.Forms.CheckBox _Thu4;
        private System.Windows.Forms.CheckBox _Sat4;
        private System.Windows.Forms.CheckBox _Hol4;
        private System.Windows.Forms.GroupBox GroupBox22;
        private System.Windows.Forms.CheckBox CheckBox145;
        private System.Windows.Forms.CheckBox CheckBox146;
        private System.Windows.Forms.CheckBox CheckBox147;
        private System.Windows.Forms.CheckBox CheckBox148;
        private System.Windows.Forms.CheckBox CheckBox149;
        private System.Windows.Forms.CheckBox CheckBox150;
        private System.Windows.Forms.CheckBox CheckBox151;
        private System.Windows.Forms.CheckBox CheckBox152;
        private System.Windows.Forms.CheckBox CheckBox153;
        private System.Windows.Forms.CheckBox CheckBox154;
        private System.Windows.Forms.CheckBox CheckBox155;
        private System.Windows.Forms.CheckBox CheckBox156;
        private System.Windows.Forms.CheckBox CheckBox157;
        private System.Windows.Forms.CheckBox CheckBox158;
        private System.Windows.Forms.CheckBox CheckBox159;
        private System.Windows.Forms.CheckBox CheckBox160;
        private System.Windows.Forms.GroupBox GroupBox23;
        private System.Windows.Forms.CheckBox CheckBox161;
        private System.Windows.Forms.CheckBox CheckBox162;
        private System.Windows.Forms.CheckBox CheckBox163;
        private System.Windows.Forms.CheckBox CheckBox164;
        private System.Windows.Forms.CheckBox CheckBox165;
        private System.Windows.Forms.CheckBox CheckBox166;
        private System.Windows.Forms.CheckBox CheckBox167;
        private System.Windows.Forms.CheckBox CheckBox168;
        private System.Windows.Forms.CheckBox CheckBox169;
        private System.Windows.Forms.CheckBox CheckBox170;
        private System.Windows.Forms.CheckBox CheckBox171;
        private System.Windows.Forms.CheckBox CheckBox172;
        private System.Windows.Forms.CheckBox CheckBox173;
        private System.Windows.Forms.CheckBox CheckBox174;
        private System.Windows.Forms.CheckBox CheckBox175;
        private System.Windows.Forms.CheckBox CheckBox176;
        /// <summary>
        /// Block 5 uses CheckBox81 to 88 and 97 to 128 and TextBox14 to 17.
        /// </summary>
        private System.Windows.Forms.TextBox _End5;
        private System.Windows.Forms.TextBox _Start5;
        private System.Windows.Forms.Label Label7;
        private System.Windows.Forms.GroupBox GroupBox12;
        private System.Windows.Forms.TextBox TextBox14;
        private System.Windows.Forms.TextBox TextBox15;
        private System.Windows.Forms.Label Label8;
        private System.Windows.Forms.GroupBox GroupBox13;
        private System.Windows.Forms.TextBox TextBox16;
        private System.Windows.Forms.TextBox TextBox17;
        private System.Windows.Forms.Label Label9;
        private System.Windows.Forms.GroupBox GroupBox14;
        private System.Windows.Forms.GroupBox GroupBox15;
        private System.Windows.Forms.CheckBox CheckBox81;
        private System.Windows.Forms.CheckBox CheckBox82;
        private System.Windows.Forms.CheckBox CheckBox83;
        private System.Windows.Forms.CheckBox CheckBox84;
        private System.Windows.Forms.CheckBox CheckBox85;
        private System.Windows.Forms.CheckBox CheckBox86;
        private System.Windows.Forms.CheckBox CheckBox87;
        private System.Windows.Forms.CheckBox CheckBox88;
        private System.Windows.Forms.CheckBox _Fri5;
        private System.Windows.Forms.CheckBox _Sun5;
        private System.Windows.Forms.CheckBox _Mon5;
        private System.Windows.Forms.CheckBox _Tue5;
        private System.Windows.Forms.CheckBox _Wed5;
        private System.Windows.Forms.CheckBox _Thu5;
        private System.Windows.Forms.CheckBox _Sat5;
        private System.Windows.Forms.CheckBox _Hol5;
        private System.Windows.Forms.GroupBox GroupBox16;
        private System.Windows.Forms.CheckBox CheckBox97;
        private System.Windows.Forms.CheckBox CheckBox98;
        private System.Windows.Forms.CheckBox CheckBox99;
        private System.Windows.Forms.CheckBox CheckBox100;
        private System.Windows.Forms.CheckBox CheckBox101;
        private System.Windows.Forms.CheckBox CheckBox102;
        private System.Windows.Forms.CheckBox CheckBox103;
        private System.Windows.Forms.CheckBox CheckBox104;
        private System.Windows.Forms.CheckBox CheckBox105;
        private System.Windows.Forms.CheckBox CheckBox106;
        private System.Windows.Forms.CheckBox CheckBox107;
        private System.Windows.Forms.CheckBox CheckBox108;
        private System.Windows.Forms.CheckBox CheckBox109;
        private System.Windows.Forms.CheckBox CheckBox110;
        private System.Windows.Forms.CheckBox CheckBox111;
        private System.Windows.Forms.CheckBox CheckBox112;
        private System.Windows.Forms.GroupBox GroupBox17;
        private System.Windows.Forms.CheckBox CheckBox113;
        private System.Windows.Forms.CheckBox CheckBox114;
        private System.Windows.Forms.CheckBox CheckBox115;
        private System.Windows.Forms.CheckBox CheckBox116;
        private System.Windows.Forms.CheckBox CheckBox117;
        private System.Windows.Forms.CheckBox CheckBox118;
        private System.Windows.Forms.CheckBox CheckBox119;
        private System.Windows.Forms.CheckBox CheckBox120;
        private System.Windows.Forms.CheckBox CheckBox121;
        private System.Windows.Forms.CheckBox CheckBox122;
        private System.Windows.Forms.CheckBox CheckBox123;
        private System.Windows.Forms.CheckBox CheckBox124;
        private System.Windows.Forms.CheckBox CheckBox125;
        private System.Windows.Forms.CheckBox CheckBox126;
        private System.Windows.Forms.CheckBox CheckBox127;
        private System.Windows.Forms.CheckBox CheckBox128;
        /// <summary>
        /// Block 6 breaks the descending pattern inside the block. Its group boxes are declared as
        /// 10, 11, 9 and 7, and its check boxes as 65 to 72, then 49 to 64, then 33 to 48, so names
        /// give no reliable order here.
        /// </summary>
        private System.Windows.Forms.TextBox _End6;
        private System.Windows.Forms.TextBox _Start6;
        private System.Windows.Forms.Label Label3;
        private System.Windows.Forms.GroupBox GroupBox6;
        private System.Windows.Forms.TextBox TextBox8;
        private System.Windows.Forms.TextBox TextBox9;
        private System.Windows.Forms.Label Label4;
        private System.Windows.Forms.GroupBox GroupBox8;
        private System.Windows.Forms.TextBox TextBox10;
        private System.Windows.Forms.TextBox TextBox11;
        private System.Windows.Forms.Label Label5;
        private System.Windows.Forms.GroupBox GroupBox10;
        private System.Windows.Forms.GroupBox GroupBox11;
        private System.Windows.Forms.CheckBox CheckBox65;
        private System.Windows.Forms.CheckBox CheckBox66;
        private System.Windows.Forms.CheckBox CheckBox67;
        private System.Windows.Forms.CheckBox CheckBox68;
        private System.Windows.Forms.CheckBox CheckBox69;
        private System.Windows.Forms.CheckBox CheckBox70;
        private System.Windows.Forms.CheckBox CheckBox71;
        private System.Windows.Forms.CheckBox CheckBox72;
        private System.Windows.Forms.CheckBox _Fri6;
        private System.Windows.Forms.CheckBox _Sun6;
        private System.Windows.Forms.CheckBox _Mon6;
        private System.Windows.Forms.CheckBox _Tue6;
        private System.Windows.Forms.CheckBox _Wed6;
        private System.Windows.Forms.CheckBox _Thu6;
        private System.Windows.Forms.CheckBox _Sat6;
        private System.Windows.Forms.CheckBox _Hol6;
        private System.Windows.Forms.GroupBox GroupBox9;
        private System.Windows.Forms.CheckBox CheckBox49;
        private System.Windows.Forms.CheckBox CheckBox50;
        private System.Windows.Forms.CheckBox CheckBox51;
        private System.Windows.Forms.CheckBox CheckBox52;
        private System.Windows.Forms.CheckBox CheckBox53;
        private System.Windows.Forms.CheckBox CheckBox54;
        private System.Windows.Forms.CheckBox CheckBox55;
        private System.Windows.Forms.CheckBox CheckBox56;
        private System.Windows.Forms.CheckBox CheckBox57;
        private System.Windows.Forms.CheckBox CheckBox58;
        private System.Windows.Forms.CheckBox CheckBox59;
        private System.Windows.Forms.CheckBox CheckBox60;
        private System.Windows.Forms.CheckBox CheckBox61;
        private System.Windows.Forms.CheckBox CheckBox62;
        private System.Windows.Forms.CheckBox CheckBox63;
        private System.Windows.Forms.CheckBox CheckBox64;
        private System.Windows.Forms.GroupBox GroupBox7;
        private System.Windows.Forms.CheckBox CheckBox33;
        private System.Windows.Forms.CheckBox CheckBox34;
        private System.Windows.Forms.CheckBox CheckBox35;
        private System.Windows.Forms.CheckBox CheckBox36;
        private System.Windows.Forms.CheckBox CheckBox37;
        private System.Windows.Forms.CheckBox CheckBox38;
        private System.Windows.Forms.CheckBox CheckBox39;
        private System.Windows.Forms.CheckBox CheckBox40;
        private System.Windows.Forms.CheckBox CheckBox41;
        private System.Windows.Forms.CheckBox CheckBox42;
        private System.Windows.Forms.CheckBox CheckBox43;
        private System.Windows.Forms.CheckBox CheckBox44;
        private System.Windows.Forms.CheckBox CheckBox45;
        private System.Windows.Forms.CheckBox CheckBox46;
        private System.Windows.Forms.CheckBox CheckBox47;
        private System.Windows.Forms.CheckBox CheckBox48;
        /// <summary>
        /// Block 7 is smaller. It has no TextBox pairs and no sixteen-box groups, only start and
        /// end boxes, Label2, two group boxes, CheckBox17 to 24 and the day boxes.
        /// </summary>
        private System.Windows.Forms.TextBox _End7;
        private System.Windows.Forms.TextBox _Start7;
        private System.Windows.Forms.Label Label2;
        private System.Windows.Forms.GroupBox GroupBox4;
        private System.Windows.Forms.GroupBox GroupBox5;
        private System.Windows.Forms.CheckBox CheckBox17;
        private System.Windows.Forms.CheckBox CheckBox18;
        private System.Windows.Forms.CheckBox CheckBox19;
        private System.Windows.Forms.CheckBox CheckBox20;
        private System.Windows.Forms.CheckBox CheckBox21;
        private System.Windows.Forms.CheckBox CheckBox22;
        private System.Windows.Forms.CheckBox CheckBox23;
        private System.Windows.Forms.CheckBox CheckBox24;
        private System.Windows.Forms.CheckBox _Fri7;
        private System.Windows.Forms.CheckBox _Sun7;
        private System.Windows.Forms.CheckBox _Mon7;
        private System.Windows.Forms.CheckBox _Tue7;
        private System.Windows.Forms.CheckBox _Wed7;
        private System.Windows.Forms.CheckBox _Thu7;
        private System.Windows.Forms.CheckBox _Sat7;
        private System.Windows.Forms.CheckBox _Hol7;
        /// <summary>
        /// Block 8 has the same reduced shape as block 7, with CheckBox9 to 16, Label1, GroupBox1
        /// and GroupBox3.
        /// </summary>
        private System.Windows.Forms.TextBox _End8;
        private System.Windows.Forms.TextBox _Start8;
        private System.Windows.Forms.Label Label1;
        private System.Windows.Forms.GroupBox GroupBox1;
        private System.Windows.Forms.GroupBox GroupBox3;
        private System.Windows.Forms.CheckBox CheckBox9;
        private System.Windows.Forms.CheckBox CheckBox10;
        private System.Windows.Forms.CheckBox CheckBox11;
        private System.Windows.Forms.CheckBox CheckBox12;
        private System.Windows.Forms.CheckBox CheckBox13;
        private System.Windows.Forms.CheckBox CheckBox14;
        private System.Windows.Forms.CheckBox CheckBox15;
        private System.Windows.Forms.CheckBox CheckBox16;
        private System.Windows.Forms.CheckBox _Fri8;
        private System.Windows.Forms.CheckBox _Sun8;
        private System.Windows.Forms.CheckBox _Mon8;
        private System.Windows.Forms.CheckBox _Tue8;
        private System.Windows.Forms.CheckBox _Wed8;
        private System.Windows.Forms.CheckBox _Thu8;
        private System.Windows.Forms.CheckBox _Sat8;
        private System.Windows.Forms.CheckBox _Hol8;
        /// <summary>
        /// GroupBox42, DescriptionLabel, _ScheduleName and _Cancel are form-level controls. No
        /// wrapper property is declared for _Cancel or _ScheduleName, so any handlers on them must
        /// be attached elsewhere.
        /// </summary>
        private System.Windows.Forms.GroupBox GroupBox42;
        private System.Windows.Forms.Label DescriptionLabel;
        private System.Windows.Forms.TextBox _ScheduleName;
        private System.Windows.Forms.Button _Cancel;

    #region " Windows Form Designer generated code "

        /// <summary>
        /// Form events are subscribed before InitializeComponent creates the child controls. This
        /// order does no harm, because Load is raised only when the form is first shown, after
        /// construction has finished.
        /// </summary>
        public EditSchedule()
        {
            // EditSchedule_Load runs once, the first time the form is displayed, and not when the
            // form is constructed.
            this.Load += EditSchedule_Load;
            // MouseMove fires only while the pointer is over the form's own client area. Movement
            // over a child control is raised on that child instead.
            this.MouseMove += EditSchedule_MouseMove;

            ////This call is required by the Windows Form Designer.
            InitializeComponent();
        }

        ////Form overrides dispose to clean up the component list.
        protected override void Dispose(bool disposing)
        {
            // The disposing flag is true when Dispose() is called explicitly and false when the
            // finalizer calls this method, so the components container is released only on the
            // explicit path.
            if (disposing)
            {
                // components may be null, since no shown code assigns it. Without this check an
                // explicit Dispose would throw a NullReferenceException.
                if (components != null)
                {
                    components.Dispose();
                }
            }
            // base.Dispose runs on both paths, so the Form's own cleanup happens even when the
            // managed branch is skipped.
            base.Dispose(disposing);
        }

        /// <summary>
        /// Wrapper over _OKButton that keeps exactly one Click subscription to OKButton_Click on
        /// whichever button it currently holds.
        /// </summary>
        internal System.Windows.Forms.Button OKButton
        {
            // Synchronized on an instance accessor takes a lock on this form object, so the getter
            // and setter of every such property on the same form run one at a time.
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _OKButton;
            }

            // The setter moves the subscription in three steps: detach from the old button, store
            // the new one, attach to it. The detach must come first, because after the store the
            // old button can no longer be reached.
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                // The first assignment finds the field null and skips the detach. For example,
                // assigning button A and then button B leaves A with no handler and B with one.
                if (_OKButton != null)
                {
                    _OKButton.Click -= OKButton_Click;
                }

                // Assigning null is allowed. The old button loses its handler and the field stays
                // null, so the getter then returns null.
                _OKButton = value;
                // Reassigning the same button detaches and reattaches it, so it ends with one
                // subscription and not two, and one click still calls OKButton_Click once.
                if (_OKButton != null)
                {
                    _OKButton.Click += OKButton_Click;
                }
            }
        }

        /// <summary>
        /// Wrapper over _End1 that subscribes two handlers at once, LostFocus and KeyPress. Both
        /// must be moved together, or a replaced box keeps half of its wiring.
        /// </summary>
        internal System.Windows.Forms.TextBox End1
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _End1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                // The removals must name the same methods as the additions below. If
                // End1_KeyPress1 is renamed in one place only, the -= becomes a no-op and the old
                // box keeps firing into the form.
                if (_End1 != null)
                {
                    _End1.LostFocus -= End1_LostFocus;
                    _End1.KeyPress -= End1_KeyPress1;
                }

                // Between this store and the subscription below, _End1 holds a box with no
                // handlers. The Synchronized lock keeps another accessor on the form from running
                // in that gap.
                _End1 = value;
                if (_End1 != null)
                {
                    // LostFocus is raised whenever the box loses focus, including when focus moves
                    // to another block's box, so End1_LostFocus can run while the dialog is being
                    // filled in and not only at OK.
                    _End1.LostFocus += End1_LostFocus;
                    _End1.KeyPress += End1_KeyPress1;
                }
            }
        }

        /// <summary>
        /// Start1 mirrors End1 but attaches its own pair of handlers, Start1_LostFocus and
        /// Start1_KeyPress1. The start and end boxes of block 1 are therefore wired separately.
        /// </summary>
        internal System.Windows.Forms.TextBox Start1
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
                    // Detaching from the outgoing start box keeps its events from reaching this
                    // form after another box has taken its place in _Start1.
                    _Start1.LostFocus -= Start1_LostFocus;
                    _Start1.KeyPress -= Start1_KeyPress1;
                }

                _Start1 = value;
                if (_Start1 != null)
                {
                    // KeyPress is raised once per character key, before the character is inserted,
                    // so a handler attached here sees each keystroke rather than the finished
                    // text.
                    _Start1.LostFocus += Start1_LostFocus;
                    _Start1.KeyPress += Start1_KeyPress1;
                }
            }
        }



        /// <summary>
        /// Wrapper over _Fri1 with a single CheckedChanged handler. The other block 1 day boxes
        /// below each get a wrapper of the same shape with their own handler.
        /// </summary>
        internal System.Windows.Forms.CheckBox Fri1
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
                    // CheckedChanged fires on every change to Checked, whether it comes from a
                    // user click or from code, so a handler detached here no longer reacts to
                    // either source on the old box.
                    _Fri1.CheckedChanged -= Fri1_CheckedChanged;
                }

                // Storing the new box before subscribing is what makes Fri1_CheckedChanged follow
                // the replacement box rather than the discarded one.
                _Fri1 = value;
                if (_Fri1 != null)
                {
                    // Subscribing does not raise the event, so Fri1_CheckedChanged does not run
                    // merely because a box was assigned, even one that is already checked.
                    _Fri1.CheckedChanged += Fri1_CheckedChanged;
                }
            }
        }

        /// <summary>
        /// Sun1 keeps Sun1_CheckedChanged attached to the current _Sun1 box, with the same detach,
        /// store, attach order as the other wrappers.
        /// </summary>
        internal System.Windows.Forms.CheckBox Sun1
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
                    // If _Sun1 was never assigned, this removal is skipped. Removing a handler
                    // that was never added would change nothing anyway.
                    _Sun1.CheckedChanged -= Sun1_CheckedChanged;
                }

                _Sun1 = value;
                if (_Sun1 != null)
                {
                    // After this line, exactly one Sun1_CheckedChanged subscription exists for the
                    // current box, however many times the property has been set.
                    _Sun1.CheckedChanged += Sun1_CheckedChanged;
                }
            }
        }

        /// <summary>
        /// Mon1 routes CheckedChanged of the block 1 Mon box to Mon1_CheckedChanged.
        /// </summary>
        internal System.Windows.Forms.CheckBox Mon1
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

                // A null assignment here leaves Mon1 returning null, and no Mon1_CheckedChanged
                // call follows until a non-null box is assigned.
                _Mon1 = value;
                if (_Mon1 != null)
                {
                    _Mon1.CheckedChanged += Mon1_CheckedChanged;
                }
            }
        }

        /// <summary>
        /// Tue1 routes CheckedChanged of the block 1 Tue box to Tue1_CheckedChanged.
        /// </summary>
        internal System.Windows.Forms.CheckBox Tue1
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

                // The getter also takes the instance lock, so reading Tue1 on another thread waits
                // until this assignment and its subscription have finished.
                _Tue1 = value;
                if (_Tue1 != null)
                {
                    _Tue1.CheckedChanged += Tue1_CheckedChanged;
                }
            }
        }

        /// <summary>
        /// Wed1 routes CheckedChanged of the block 1 Wed box to Wed1_CheckedChanged. No Thu1, Sat1
        /// or Hol1 wrapper is declared, so those boxes get no handler through this pattern.
        /// </summary>
        internal System.Windows.Forms.CheckBox Wed1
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
                    // Wed1_CheckedChanged is attached only if the assigned value is non-null,
                    // matching the guard used by every wrapper above.
                    _Wed1.CheckedChanged += Wed1_CheckedChanged;
                }
            }
        }

    #endregion
    }
}
