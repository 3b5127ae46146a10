/*
 * Builds the schedule editor: eight start/end interval text boxes and day/holiday toggle rows,
 * each wired to its own handler.
 */
namespace DalvaNix
{
    using System;
    using System.Diagnostics;
    using System.Drawing;
    using System.Management;
    using System.Runtime.CompilerServices;
    using System.Windows.Forms;
    public partial class EditSchedule : Form
    {
        /// <summary>
        /// Layout is suspended first, and the three part calls at the end finish the setup.
        /// </summary>
        [DebuggerStepThrough]
        private void InitializeComponent()
        {
            this._OKButton = new System.Windows.Forms.Button();
            this._OKButton.Click += new System.EventHandler(this.OKButton_Click);
            this.GroupBox2 = new System.Windows.Forms.GroupBox();
            this.Label6 = new System.Windows.Forms.Label();
            this.Label11 = new System.Windows.Forms.Label();
            this.Label10 = new System.Windows.Forms.Label();
            this._End1 = new System.Windows.Forms.TextBox();
            this._End1.LostFocus += new System.EventHandler(this.End1_LostFocus);
            this._End1.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.End1_KeyPress1);
            this._Start1 = new System.Windows.Forms.TextBox();
            this._Start1.LostFocus += new System.EventHandler(this.Start1_LostFocus);
            this._Start1.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.Start1_KeyPress1);
            this.Label21 = new System.Windows.Forms.Label();
            this.GroupBox36 = new System.Windows.Forms.GroupBox();
            this.TextBox38 = new System.Windows.Forms.TextBox();
            this.TextBox39 = new System.Windows.Forms.TextBox();
            this.Label22 = new System.Windows.Forms.Label();
            this.GroupBox37 = new System.Windows.Forms.GroupBox();
            this.TextBox40 = new System.Windows.Forms.TextBox();
            this.TextBox41 = new System.Windows.Forms.TextBox();
            this.Label23 = new System.Windows.Forms.Label();
            this.GroupBox38 = new System.Windows.Forms.GroupBox();
            this.GroupBox39 = new System.Windows.Forms.GroupBox();
            this.CheckBox273 = new System.Windows.Forms.CheckBox();
            this.CheckBox274 = new System.Windows.Forms.CheckBox();
            this.CheckBox275 = new System.Windows.Forms.CheckBox();
            this.CheckBox276 = new System.Windows.Forms.CheckBox();
            this.CheckBox277 = new System.Windows.Forms.CheckBox();
            this.CheckBox278 = new System.Windows.Forms.CheckBox();
            this.CheckBox279 = new System.Windows.Forms.CheckBox();
            this.CheckBox280 = new System.Windows.Forms.CheckBox();
            this._Fri1 = new System.Windows.Forms.CheckBox();
            this._Fri1.CheckedChanged += new System.EventHandler(this.Fri1_CheckedChanged);
            this._Sun1 = new System.Windows.Forms.CheckBox();
            this._Sun1.CheckedChanged += new System.EventHandler(this.Sun1_CheckedChanged);
            this._Mon1 = new System.Windows.Forms.CheckBox();
            this._Mon1.CheckedChanged += new System.EventHandler(this.Mon1_CheckedChanged);
            this._Tue1 = new System.Windows.Forms.CheckBox();
            this._Tue1.CheckedChanged += new System.EventHandler(this.Tue1_CheckedChanged);
            this._Wed1 = new System.Windows.Forms.CheckBox();
            this._Wed1.CheckedChanged += new System.EventHandler(this.Wed1_CheckedChanged);
            this._Thu1 = new System.Windows.Forms.CheckBox();
            this._Thu1.CheckedChanged += new System.EventHandler(this.Thu1_CheckedChanged);
            this._Sat1 = new System.Windows.Forms.CheckBox();
            this._Sat1.CheckedChanged += new System.EventHandler(this.Sat1_CheckedChanged);
            this._Hol1 = new System.Windows.Forms.CheckBox();
            this._Hol1.CheckedChanged += new System.EventHandler(this.Hol1_CheckedChanged);
            this.GroupBox40 = new System.Windows.Forms.GroupBox();
            this.CheckBox289 = new System.Windows.Forms.CheckBox();
            this.CheckBox290 = new System.Windows.Forms.CheckBox();
            this.CheckBox291 = new System.Windows.Forms.CheckBox();
            this.CheckBox292 = new System.Windows.Forms.CheckBox();
            this.CheckBox293 = new System.Windows.Forms.CheckBox();
            this.CheckBox294 = new System.Windows.Forms.CheckBox();
            this.CheckBox295 = new System.Windows.Forms.CheckBox();
            this.CheckBox296 = new System.Windows.Forms.CheckBox();
            this.CheckBox297 = new System.Windows.Forms.CheckBox();
            this.CheckBox298 = new System.Windows.Forms.CheckBox();
            this.CheckBox299 = new System.Windows.Forms.CheckBox();
            this.CheckBox300 = new System.Windows.Forms.CheckBox();
            this.CheckBox301 = new System.Windows.Forms.CheckBox();
            this.CheckBox302 = new System.Windows.Forms.CheckBox();
            this.CheckBox303 = new System.Windows.Forms.CheckBox();
            this.CheckBox304 = new System.Windows.Forms.CheckBox();
            this.GroupBox41 = new System.Windows.Forms.GroupBox();
            this.CheckBox305 = new System.Windows.Forms.CheckBox();
            this.CheckBox306 = new System.Windows.Forms.CheckBox();
            this.CheckBox307 = new System.Windows.Forms.CheckBox();
            this.CheckBox308 = new System.Windows.Forms.CheckBox();
            this.CheckBox309 = new System.Windows.Forms.CheckBox();
            this.CheckBox310 = new System.Windows.Forms.CheckBox();
            this.CheckBox311 = new System.Windows.Forms.CheckBox();
            this.CheckBox312 = new System.Windows.Forms.CheckBox();
            this.CheckBox313 = new System.Windows.Forms.CheckBox();
            this.CheckBox314 = new System.Windows.Forms.CheckBox();
            this.CheckBox315 = new System.Windows.Forms.CheckBox();
            this.CheckBox316 = new System.Windows.Forms.CheckBox();
            this.CheckBox317 = new System.Windows.Forms.CheckBox();
            this.CheckBox318 = new System.Windows.Forms.CheckBox();
            this.CheckBox319 = new System.Windows.Forms.CheckBox();
            this.CheckBox320 = new System.Windows.Forms.CheckBox();
            this._End2 = new System.Windows.Forms.TextBox();
            this._End2.LostFocus += new System.EventHandler(this.End2_LostFocus);
            this._End2.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.End2_KeyPress1);
            this._Start2 = new System.Windows.Forms.TextBox();
            this._Start2.LostFocus += new System.EventHandler(this.Start2_LostFocus);
            this._Start2.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.Start2_KeyPress1);
            this.Label18 = new System.Windows.Forms.Label();
            this.GroupBox30 = new System.Windows.Forms.GroupBox();
            this.TextBox32 = new System.Windows.Forms.TextBox();
            this.TextBox33 = new System.Windows.Forms.TextBox();
            this.Label19 = new System.Windows.Forms.Label();
            this.GroupBox31 = new System.Windows.Forms.GroupBox();
            this.TextBox34 = new System.Windows.Forms.TextBox();
            this.TextBox35 = new System.Windows.Forms.TextBox();
            this.Label20 = new System.Windows.Forms.Label();
            this.GroupBox32 = new System.Windows.Forms.GroupBox();
            this.GroupBox33 = new System.Windows.Forms.GroupBox();
            this.CheckBox225 = new System.Windows.Forms.CheckBox();
            this.CheckBox226 = new System.Windows.Forms.CheckBox();
            this.CheckBox227 = new System.Windows.Forms.CheckBox();
            this.CheckBox228 = new System.Windows.Forms.CheckBox();
            this.CheckBox229 = new System.Windows.Forms.CheckBox();
            this.CheckBox230 = new System.Windows.Forms.CheckBox();
            this.CheckBox231 = new System.Windows.Forms.CheckBox();
            this.CheckBox232 = new System.Windows.Forms.CheckBox();
            this._Fri2 = new System.Windows.Forms.CheckBox();
            this._Fri2.CheckedChanged += new System.EventHandler(this.Fri2_CheckedChanged);
            this._Sun2 = new System.Windows.Forms.CheckBox();
            this._Sun2.CheckedChanged += new System.EventHandler(this.Sun2_CheckedChanged);
            this._Mon2 = new System.Windows.Forms.CheckBox();
            this._Mon2.CheckedChanged += new System.EventHandler(this.Mon2_CheckedChanged);
            this._Tue2 = new System.Windows.Forms.CheckBox();
            this._Tue2.CheckedChanged += new System.EventHandler(this.Tue2_CheckedChanged);
            this._Wed2 = new System.Windows.Forms.CheckBox();
            this._Wed2.CheckedChanged += new System.EventHandler(this.Wed2_CheckedChanged);
            this._Thu2 = new System.Windows.Forms.CheckBox();
            this._Thu2.CheckedChanged += new System.EventHandler(this.Thu2_CheckedChanged);
            this._Sat2 = new System.Windows.Forms.CheckBox();
            this._Sat2.CheckedChanged += new System.EventHandler(this.Sat2_CheckedChanged);
            this._Hol2 = new System.Windows.Forms.CheckBox();
            this._Hol2.CheckedChanged += new System.EventHandler(this.Hol2_CheckedChanged);
            this.GroupBox34 = new System.Windows.Forms.GroupBox();
            this.CheckBox241 = new System.Windows.Forms.CheckBox();
            this.CheckBox242 = new System.Windows.Forms.CheckBox();
            this.CheckBox243 = new System.Windows.Forms.CheckBox();
            this.CheckBox244 = new System.Windows.Forms.CheckBox();
            this.CheckBox245 = new System.Windows.Forms.CheckBox();
            this.CheckBox246 = new System.Windows.Forms.CheckBox();
            this.CheckBox247 = new System.Windows.Forms.CheckBox();
            this.CheckBox248 = new System.Windows.Forms.CheckBox();
            this.CheckBox249 = new System.Windows.Forms.CheckBox();
            this.CheckBox250 = new System.Windows.Forms.CheckBox();
            this.CheckBox251 = new System.Windows.Forms.CheckBox();
            this.CheckBox252 = new System.Windows.Forms.CheckBox();
            this.CheckBox253 = new System.Windows.Forms.CheckBox();
            this.CheckBox254 = new System.Windows.Forms.CheckBox();
            this.CheckBox255 = new System.Windows.Forms.CheckBox();
            this.CheckBox256 = new System.Windows.Forms.CheckBox();
            this.GroupBox35 = new System.Windows.Forms.GroupBox();
            this.CheckBox257 = new System.Windows.Forms.CheckBox();
            this.CheckBox258 = new System.Windows.Forms.CheckBox();
            this.CheckBox259 = new System.Windows.Forms.CheckBox();
            this.CheckBox260 = new System.Windows.Forms.CheckBox();
            this.CheckBox261 = new System.Windows.Forms.CheckBox();
            this.CheckBox262 = new System.Windows.Forms.CheckBox();
            this.CheckBox263 = new System.Windows.Forms.CheckBox();
            this.CheckBox264 = new System.Windows.Forms.CheckBox();
            this.CheckBox265 = new System.Windows.Forms.CheckBox();
            this.CheckBox266 = new System.Windows.Forms.CheckBox();
            this.CheckBox267 = new System.Windows.Forms.CheckBox();
            this.CheckBox268 = new System.Windows.Forms.CheckBox();
            this.CheckBox269 = new System.Windows.Forms.CheckBox();
            this.CheckBox270 = new System.Windows.Forms.CheckBox();
            this.CheckBox271 = new System.Windows.Forms.CheckBox();
            this.CheckBox272 = new System.Windows.Forms.CheckBox();
            this._End3 = new System.Windows.Forms.TextBox();
            this._End3.LostFocus += new System.EventHandler(this.End3_LostFocus);
            this._End3.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.End3_KeyPress1);
            this._Start3 = new System.Windows.Forms.TextBox();
            this._Start3.LostFocus += new System.EventHandler(this.Start3_LostFocus);
            this._Start3.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.Start3_KeyPress1);
            this.Label15 = new System.Windows.Forms.Label();
            this.GroupBox24 = new System.Windows.Forms.GroupBox();
            this.TextBox26 = new System.Windows.Forms.TextBox();
            this.TextBox27 = new System.Windows.Forms.TextBox();
            this.Label16 = new System.Windows.Forms.Label();
            this.GroupBox25 = new System.Windows.Forms.GroupBox();
            this.TextBox28 = new System.Windows.Forms.TextBox();
            this.TextBox29 = new System.Windows.Forms.TextBox();
            this.Label17 = new System.Windows.Forms.Label();
            this.GroupBox26 = new System.Windows.Forms.GroupBox();
            this.GroupBox27 = new System.Windows.Forms.GroupBox();
            this.CheckBox177 = new System.Windows.Forms.CheckBox();
            this.CheckBox178 = new System.Windows.Forms.CheckBox();
            this.CheckBox179 = new System.Windows.Forms.CheckBox();
            this.CheckBox180 = new System.Windows.Forms.CheckBox();
            this.CheckBox181 = new System.Windows.Forms.CheckBox();
            this.CheckBox182 = new System.Windows.Forms.CheckBox();
            this.CheckBox183 = new System.Windows.Forms.CheckBox();
            this.CheckBox184 = new System.Windows.Forms.CheckBox();
            this._Fri3 = new System.Windows.Forms.CheckBox();
            this._Fri3.CheckedChanged += new System.EventHandler(this.Fri3_CheckedChanged);
            this._Sun3 = new System.Windows.Forms.CheckBox();
            this._Sun3.CheckedChanged += new System.EventHandler(this.Sun3_CheckedChanged);
            this._Mon3 = new System.Windows.Forms.CheckBox();
            this._Mon3.CheckedChanged += new System.EventHandler(this.Mon3_CheckedChanged);
            this._Tue3 = new System.Windows.Forms.CheckBox();
            this._Tue3.CheckedChanged += new System.EventHandler(this.Tue3_CheckedChanged);
            this._Wed3 = new System.Windows.Forms.CheckBox();
            this._Wed3.CheckedChanged += new System.EventHandler(this.Wed3_CheckedChanged);
            this._Thu3 = new System.Windows.Forms.CheckBox();
            this._Thu3.CheckedChanged += new System.EventHandler(this.Thu3_CheckedChanged);
            this._Sat3 = new System.Windows.Forms.CheckBox();
            this._Sat3.CheckedChanged += new System.EventHandler(this.Sat3_CheckedChanged);
            this._Hol3 = new System.Windows.Forms.CheckBox();
            this._Hol3.CheckedChanged += new System.EventHandler(this.Hol3_CheckedChanged);
            this.GroupBox28 = new System.Windows.Forms.GroupBox();
            this.CheckBox193 = new System.Windows.Forms.CheckBox();
            this.CheckBox194 = new System.Windows.Forms.CheckBox();
            this.CheckBox195 = new System.Windows.Forms.CheckBox();
            this.CheckBox196 = new System.Windows.Forms.CheckBox();
            this.CheckBox197 = new System.Windows.Forms.CheckBox();
            this.CheckBox198 = new System.Windows.Forms.CheckBox();
            this.CheckBox199 = new System.Windows.Forms.CheckBox();
            this.CheckBox200 = new System.Windows.Forms.CheckBox();
            this.CheckBox201 = new System.Windows.Forms.CheckBox();
            this.CheckBox202 = new System.Windows.Forms.CheckBox();
            this.CheckBox203 = new System.Windows.Forms.CheckBox();
            this.CheckBox204 = new System.Windows.Forms.CheckBox();
            this.CheckBox205 = new System.Windows.Forms.CheckBox();
            this.CheckBox206 = new System.Windows.Forms.CheckBox();
            this.CheckBox207 = new System.Windows.Forms.CheckBox();
            this.CheckBox208 = new System.Windows.Forms.CheckBox();
            this.GroupBox29 = new System.Windows.Forms.GroupBox();
            this.CheckBox209 = new System.Windows.Forms.CheckBox();
            this.CheckBox210 = new System.Windows.Forms.CheckBox();
            this.CheckBox211 = new System.Windows.Forms.CheckBox();
            this.CheckBox212 = new System.Windows.Forms.CheckBox();
            this.CheckBox213 = new System.Windows.Forms.CheckBox();
            this.CheckBox214 = new System.Windows.Forms.CheckBox();
            this.CheckBox215 = new System.Windows.Forms.CheckBox();
            this.CheckBox216 = new System.Windows.Forms.CheckBox();
            this.CheckBox217 = new System.Windows.Forms.CheckBox();
            this.CheckBox218 = new System.Windows.Forms.CheckBox();
            this.CheckBox219 = new System.Windows.Forms.CheckBox();
            this.CheckBox220 = new System.Windows.Forms.CheckBox();
            this.CheckBox221 = new System.Windows.Forms.CheckBox();
            this.CheckBox222 = new System.Windows.Forms.CheckBox();
            this.CheckBox223 = new System.Windows.Forms.CheckBox();
            this.CheckBox224 = new System.Windows.Forms.CheckBox();
            this._End4 = new System.Windows.Forms.TextBox();
            this._End4.LostFocus += new System.EventHandler(this.End4_LostFocus);
            this._End4.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.End4_KeyPress1);
            this._Start4 = new System.Windows.Forms.TextBox();
            this._Start4.LostFocus += new System.EventHandler(this.Start4_LostFocus);
            this._Start4.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.Start4_KeyPress1);
            this.Label12 = new System.Windows.Forms.Label();
            this.GroupBox18 = new System.Windows.Forms.GroupBox();
            this.TextBox20 = new System.Windows.Forms.TextBox();
            this.TextBox21 = new System.Windows.Forms.TextBox();
            this.Label13 = new System.Windows.Forms.Label();
            this.GroupBox19 = new System.Windows.Forms.GroupBox();
            this.TextBox22 = new System.Windows.Forms.TextBox();
            this.TextBox23 = new System.Windows.Forms.TextBox();
            this.Label14 = new System.Windows.Forms.Label();
            this.GroupBox20 = new System.Windows.Forms.GroupBox();
            this.GroupBox21 = new System.Windows.Forms.GroupBox();
            this.CheckBox129 = new System.Windows.Forms.CheckBox();
            this.CheckBox130 = new System.Windows.Forms.CheckBox();
            this.CheckBox131 = new System.Windows.Forms.CheckBox();
            this.CheckBox132 = new System.Windows.Forms.CheckBox();
            this.CheckBox133 = new System.Windows.Forms.CheckBox();
            this.CheckBox134 = new System.Windows.Forms.CheckBox();
            this.CheckBox135 = new System.Windows.Forms.CheckBox();
            this.CheckBox136 = new System.Windows.Forms.CheckBox();
            this._Fri4 = new System.Windows.Forms.CheckBox();
            this._Fri4.CheckedChanged += new System.EventHandler(this.Fri4_CheckedChanged);
            this._Sun4 = new System.Windows.Forms.CheckBox();
            this._Sun4.CheckedChanged += new System.EventHandler(this.Sun4_CheckedChanged);
            this._Mon4 = new System.Windows.Forms.CheckBox();
            this._Mon4.CheckedChanged += new System.EventHandler(this.Mon4_CheckedChanged);
            this._Tue4 = new System.Windows.Forms.CheckBox();
            this._Tue4.CheckedChanged += new System.EventHandler(this.Tue4_CheckedChanged);
            this._Wed4 = new System.Windows.Forms.CheckBox();
            this._Wed4.CheckedChanged += new System.EventHandler(this.Wed4_CheckedChanged);
            this._Thu4 = new System.Windows.Forms.CheckBox();
            this._Thu4.CheckedChanged += new System.EventHandler(this.Thu4_CheckedChanged);
            this._Sat4 = new System.Windows.Forms.CheckBox();
            this._Sat4.CheckedChanged += new System.EventHandler(this.Sat4_CheckedChanged);
            this._Hol4 = new System.Windows.Forms.CheckBox();
            this._Hol4.CheckedChanged += new System.EventHandler(this.Hol4_CheckedChanged);
            this.GroupBox22 = new System.Windows.Forms.GroupBox();
            this.CheckBox145 = new System.Windows.Forms.CheckBox();
            this.CheckBox146 = new System.Windows.Forms.CheckBox();
            this.CheckBox147 = new System.Windows.Forms.CheckBox();
            this.CheckBox148 = new System.Windows.Forms.CheckBox();
            this.CheckBox149 = new System.Windows.Forms.CheckBox();
            this.CheckBox150 = new System.Windows.Forms.CheckBox();
            this.CheckBox151 = new System.Windows.Forms.CheckBox();
            this.CheckBox152 = new System.Windows.Forms.CheckBox();
            this.CheckBox153 = new System.Windows.Forms.CheckBox();
            this.CheckBox154 = new System.Windows.Forms.CheckBox();
            this.CheckBox155 = new System.Windows.Forms.CheckBox();
            this.CheckBox156 = new System.Windows.Forms.CheckBox();
            this.CheckBox157 = new System.Windows.Forms.CheckBox();
            this.CheckBox158 = new System.Windows.Forms.CheckBox();
            this.CheckBox159 = new System.Windows.Forms.CheckBox();
            this.CheckBox160 = new System.Windows.Forms.CheckBox();
            this.GroupBox23 = new System.Windows.Forms.GroupBox();
            this.CheckBox161 = new System.Windows.Forms.CheckBox();
            this.CheckBox162 = new System.Windows.Forms.CheckBox();
            this.CheckBox163 = new System.Windows.Forms.CheckBox();
            this.CheckBox164 = new System.Windows.Forms.CheckBox();
            this.CheckBox165 = new System.Windows.Forms.CheckBox();
            this.CheckBox166 = new System.Windows.Forms.CheckBox();
            this.CheckBox167 = new System.Windows.Forms.CheckBox();
            this.CheckBox168 = new System.Windows.Forms.CheckBox();
            this.CheckBox169 = new System.Windows.Forms.CheckBox();
            this.CheckBox170 = new System.Windows.Forms.CheckBox();
            this.CheckBox171 = new System.Windows.Forms.CheckBox();
            this.CheckBox172 = new System.Windows.Forms.CheckBox();
            this.CheckBox173 = new System.Windows.Forms.CheckBox();
            this.CheckBox174 = new System.Windows.Forms.CheckBox();
            this.CheckBox175 = new System.Windows.Forms.CheckBox();
            this.CheckBox176 = new System.Windows.Forms.CheckBox();
            this._End5 = new System.Windows.Forms.TextBox();
            this._End5.LostFocus += new System.EventHandler(this.End5_LostFocus);
            this._End5.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.End5_KeyPress1);
            this._Start5 = new System.Windows.Forms.TextBox();
            this._Start5.LostFocus += new System.EventHandler(this.Start5_LostFocus);
            this._Start5.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.Start5_KeyPress1);
            this.Label7 = new System.Windows.Forms.Label();
            this.GroupBox12 = new System.Windows.Forms.GroupBox();
            this.TextBox14 = new System.Windows.Forms.TextBox();
            this.TextBox15 = new System.Windows.Forms.TextBox();
            this.Label8 = new System.Windows.Forms.Label();
            this.GroupBox13 = new System.Windows.Forms.GroupBox();
            this.TextBox16 = new System.Windows.Forms.TextBox();
            this.TextBox17 = new System.Windows.Forms.TextBox();
            this.Label9 = new System.Windows.Forms.Label();
            this.GroupBox14 = new System.Windows.Forms.GroupBox();
            this.GroupBox15 = new System.Windows.Forms.GroupBox();
            this.CheckBox81 = new System.Windows.Forms.CheckBox();
            this.CheckBox82 = new System.Windows.Forms.CheckBox();
            this.CheckBox83 = new System.Windows.Forms.CheckBox();
            this.CheckBox84 = new System.Windows.Forms.CheckBox();
            this.CheckBox85 = new System.Windows.Forms.CheckBox();
            this.CheckBox86 = new System.Windows.Forms.CheckBox();
            this.CheckBox87 = new System.Windows.Forms.CheckBox();
            this.CheckBox88 = new System.Windows.Forms.CheckBox();
            this._Fri5 = new System.Windows.Forms.CheckBox();
            this._Fri5.CheckedChanged += new System.EventHandler(this.Fri5_CheckedChanged);
            this._Sun5 = new System.Windows.Forms.CheckBox();
            this._Sun5.CheckedChanged += new System.EventHandler(this.Sun5_CheckedChanged);
            this._Mon5 = new System.Windows.Forms.CheckBox();
            this._Mon5.CheckedChanged += new System.EventHandler(this.Mon5_CheckedChanged);
            this._Tue5 = new System.Windows.Forms.CheckBox();
            this._Tue5.CheckedChanged += new System.EventHandler(this.Tue5_CheckedChanged);
            this._Wed5 = new System.Windows.Forms.CheckBox();
            this._Wed5.CheckedChanged += new System.EventHandler(this.Wed5_CheckedChanged);
            this._Thu5 = new System.Windows.Forms.CheckBox();
            this._Thu5.CheckedChanged += new System.EventHandler(this.Thu5_CheckedChanged);
            this._Sat5 = new System.Windows.Forms.CheckBox();
            this._Sat5.CheckedChanged += new System.EventHandler(this.Sat5_CheckedChanged);
            this._Hol5 = new System.Windows.Forms.CheckBox();
            this._Hol5.CheckedChanged += new System.EventHandler(this.Hol5_CheckedChanged);
            this.GroupBox16 = new System.Windows.Forms.GroupBox();
            this.CheckBox97 = new System.Windows.Forms.CheckBox();
            this.CheckBox98 = new System.Windows.Forms.CheckBox();
            this.CheckBox99 = new System.Windows.Forms.CheckBox();
            this.CheckBox100 = new System.Windows.Forms.CheckBox();
            this.CheckBox101 = new System.Windows.Forms.CheckBox();
            this.CheckBox102 = new System.Windows.Forms.CheckBox();
            this.CheckBox103 = new System.Windows.Forms.CheckBox();
            this.CheckBox104 = new System.Windows.Forms.CheckBox();
            this.CheckBox105 = new System.Windows.Forms.CheckBox();
            this.CheckBox106 = new System.Windows.Forms.CheckBox();
            this.CheckBox107 = new System.Windows.Forms.CheckBox();
            this.CheckBox108 = new System.Windows.Forms.CheckBox();
            this.CheckBox109 = new System.Windows.Forms.CheckBox();
            this.CheckBox110 = new System.Windows.Forms.CheckBox();
            this.CheckBox111 = new System.Windows.Forms.CheckBox();
            this.CheckBox112 = new System.Windows.Forms.CheckBox();
            this.GroupBox17 = new System.Windows.Forms.GroupBox();
            this.CheckBox113 = new System.Windows.Forms.CheckBox();
            this.CheckBox114 = new System.Windows.Forms.CheckBox();
            this.CheckBox115 = new System.Windows.Forms.CheckBox();
            this.CheckBox116 = new System.Windows.Forms.CheckBox();
            this.CheckBox117 = new System.Windows.Forms.CheckBox();
            this.CheckBox118 = new System.Windows.Forms.CheckBox();
            this.CheckBox119 = new System.Windows.Forms.CheckBox();
            this.CheckBox120 = new System.Windows.Forms.CheckBox();
            this.CheckBox121 = new System.Windows.Forms.CheckBox();
            this.CheckBox122 = new System.Windows.Forms.CheckBox();
            this.CheckBox123 = new System.Windows.Forms.CheckBox();
            this.CheckBox124 = new System.Windows.Forms.CheckBox();
            this.CheckBox125 = new System.Windows.Forms.CheckBox();
            this.CheckBox126 = new System.Windows.Forms.CheckBox();
            this.CheckBox127 = new System.Windows.Forms.CheckBox();
            this.CheckBox128 = new System.Windows.Forms.CheckBox();
            this._End6 = new System.Windows.Forms.TextBox();
            this._End6.LostFocus += new System.EventHandler(this.End6_LostFocus);
            this._End6.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.End6_KeyPress1);
            this._Start6 = new System.Windows.Forms.TextBox();
            this._Start6.LostFocus += new System.EventHandler(this.Start6_LostFocus);
            this._Start6.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.Start6_KeyPress1);
            this.Label3 = new System.Windows.Forms.Label();
            this.GroupBox6 = new System.Windows.Forms.GroupBox();
            this.TextBox8 = new System.Windows.Forms.TextBox();
            this.TextBox9 = new System.Windows.Forms.TextBox();
            this.Label4 = new System.Windows.Forms.Label();
            this.GroupBox8 = new System.Windows.Forms.GroupBox();
            this.TextBox10 = new System.Windows.Forms.TextBox();
            this.TextBox11 = new System.Windows.Forms.TextBox();
            this.Label5 = new System.Windows.Forms.Label();
            this.GroupBox10 = new System.Windows.Forms.GroupBox();
            this.GroupBox11 = new System.Windows.Forms.GroupBox();
            this.CheckBox65 = new System.Windows.Forms.CheckBox();
            this.CheckBox66 = new System.Windows.Forms.CheckBox();
            this.CheckBox67 = new System.Windows.Forms.CheckBox();
            this.CheckBox68 = new System.Windows.Forms.CheckBox();
            this.CheckBox69 = new System.Windows.Forms.CheckBox();
            this.CheckBox70 = new System.Windows.Forms.CheckBox();
            this.CheckBox71 = new System.Windows.Forms.CheckBox();
            this.CheckBox72 = new System.Windows.Forms.CheckBox();
            this._Fri6 = new System.Windows.Forms.CheckBox();
            this._Fri6.CheckedChanged += new System.EventHandler(this.Fri6_CheckedChanged);
            this._Sun6 = new System.Windows.Forms.CheckBox();
            this._Sun6.CheckedChanged += new System.EventHandler(this.Sun6_CheckedChanged);
            this._Mon6 = new System.Windows.Forms.CheckBox();
            this._Mon6.CheckedChanged += new System.EventHandler(this.Mon6_CheckedChanged);
            this._Tue6 = new System.Windows.Forms.CheckBox();
            this._Tue6.CheckedChanged += new System.EventHandler(this.Tue6_CheckedChanged);
            this._Wed6 = new System.Windows.Forms.CheckBox();
            this._Wed6.CheckedChanged += new System.EventHandler(this.Wed6_CheckedChanged);
            this._Thu6 = new System.Windows.Forms.CheckBox();
            this._Thu6.CheckedChanged += new System.EventHandler(this.Thu6_CheckedChanged);
            this._Sat6 = new System.Windows.Forms.CheckBox();
            this._Sat6.CheckedChanged += new System.EventHandler(this.Sat6_CheckedChanged);
            this._Hol6 = new System.Windows.Forms.CheckBox();
            this._Hol6.CheckedChanged += new System.EventHandler(this.Hol6_CheckedChanged);
            this.GroupBox9 = new System.Windows.Forms.GroupBox();
            this.CheckBox49 = new System.Windows.Forms.CheckBox();
            this.CheckBox50 = new System.Windows.Forms.CheckBox();
            this.CheckBox51 = new System.Windows.Forms.CheckBox();
            this.CheckBox52 = new System.Windows.Forms.CheckBox();
            this.CheckBox53 = new System.Windows.Forms.CheckBox();
            this.CheckBox54 = new System.Windows.Forms.CheckBox();
            this.CheckBox55 = new System.Windows.Forms.CheckBox();
            this.CheckBox56 = new System.Windows.Forms.CheckBox();
            this.CheckBox57 = new System.Windows.Forms.CheckBox();
            this.CheckBox58 = new System.Windows.Forms.CheckBox();
            this.CheckBox59 = new System.Windows.Forms.CheckBox();
            this.CheckBox60 = new System.Windows.Forms.CheckBox();
            this.CheckBox61 = new System.Windows.Forms.CheckBox();
            this.CheckBox62 = new System.Windows.Forms.CheckBox();
            this.CheckBox63 = new System.Windows.Forms.CheckBox();
            this.CheckBox64 = new System.Windows.Forms.CheckBox();
            this.GroupBox7 = new System.Windows.Forms.GroupBox();
            this.CheckBox33 = new System.Windows.Forms.CheckBox();
            this.CheckBox34 = new System.Windows.Forms.CheckBox();
            this.CheckBox35 = new System.Windows.Forms.CheckBox();
            this.CheckBox36 = new System.Windows.Forms.CheckBox();
            this.CheckBox37 = new System.Windows.Forms.CheckBox();
            this.CheckBox38 = new System.Windows.Forms.CheckBox();
            this.CheckBox39 = new System.Windows.Forms.CheckBox();
            this.CheckBox40 = new System.Windows.Forms.CheckBox();
            this.CheckBox41 = new System.Windows.Forms.CheckBox();
            this.CheckBox42 = new System.Windows.Forms.CheckBox();
            this.CheckBox43 = new System.Windows.Forms.CheckBox();
            this.CheckBox44 = new System.Windows.Forms.CheckBox();
            this.CheckBox45 = new System.Windows.Forms.CheckBox();
            this.CheckBox46 = new System.Windows.Forms.CheckBox();
            this.CheckBox47 = new System.Windows.Forms.CheckBox();
            this.CheckBox48 = new System.Windows.Forms.CheckBox();
            this._End7 = new System.Windows.Forms.TextBox();
            this._End7.LostFocus += new System.EventHandler(this.End7_LostFocus);
            this._End7.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.End7_KeyPress1);
            this._Start7 = new System.Windows.Forms.TextBox();
            this._Start7.LostFocus += new System.EventHandler(this.Start7_LostFocus);
            this._Start7.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.Start7_KeyPress1);
            this.Label2 = new System.Windows.Forms.Label();
            this.GroupBox4 = new System.Windows.Forms.GroupBox();
            this.GroupBox5 = new System.Windows.Forms.GroupBox();
            this.CheckBox17 = new System.Windows.Forms.CheckBox();
            this.CheckBox18 = new System.Windows.Forms.CheckBox();
            this.CheckBox19 = new System.Windows.Forms.CheckBox();
            this.CheckBox20 = new System.Windows.Forms.CheckBox();
            this.CheckBox21 = new System.Windows.Forms.CheckBox();
            this.CheckBox22 = new System.Windows.Forms.CheckBox();
            this.CheckBox23 = new System.Windows.Forms.CheckBox();
            this.CheckBox24 = new System.Windows.Forms.CheckBox();
            this._Fri7 = new System.Windows.Forms.CheckBox();
            this._Fri7.CheckedChanged += new System.EventHandler(this.Fri7_CheckedChanged);
            this._Sun7 = new System.Windows.Forms.CheckBox();
            this._Sun7.CheckedChanged += new System.EventHandler(this.Sun7_CheckedChanged);
            this._Mon7 = new System.Windows.Forms.CheckBox();
            this._Mon7.CheckedChanged += new System.EventHandler(this.Mon7_CheckedChanged);
            this._Tue7 = new System.Windows.Forms.CheckBox();
            this._Tue7.CheckedChanged += new System.EventHandler(this.Tue7_CheckedChanged);
            this._Wed7 = new System.Windows.Forms.CheckBox();
            this._Wed7.CheckedChanged += new System.EventHandler(this.Wed7_CheckedChanged);
            this._Thu7 = new System.Windows.Forms.CheckBox();
            this._Thu7.CheckedChanged += new System.EventHandler(this.Thu7_CheckedChanged);
            this._Sat7 = new System.Windows.Forms.CheckBox();
            this._Sat7.CheckedChanged += new System.EventHandler(this.Sat7_CheckedChanged);
            this._Hol7 = new System.Windows.Forms.CheckBox();
            this._Hol7.CheckedChanged += new System.EventHandler(this.Hol7_CheckedChanged);
            this._End8 = new System.Windows.Forms.TextBox();
            this._End8.LostFocus += new System.EventHandler(this.End8_LostFocus);
            this._End8.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.End8_KeyPress1);
            this._Start8 = new System.Windows.Forms.TextBox();
            this._Start8.LostFocus += new System.EventHandler(this.Start8_LostFocus);
            this._Start8.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.Start8_KeyPress1);
            this.Label1 = new System.Windows.Forms.Label();
            this.GroupBox1 = new System.Windows.Forms.GroupBox();
            this.GroupBox3 = new System.Windows.Forms.GroupBox();
            this.CheckBox9 = new System.Windows.Forms.CheckBox();
            this.CheckBox10 = new System.Windows.Forms.CheckBox();
            this.CheckBox11 = new System.Windows.Forms.CheckBox();
            this.CheckBox12 = new System.Windows.Forms.CheckBox();
            this.CheckBox13 = new System.Windows.Forms.CheckBox();
            this.CheckBox14 = new System.Windows.Forms.CheckBox();
            this.CheckBox15 = new System.Windows.Forms.CheckBox();
            this.CheckBox16 = new System.Windows.Forms.CheckBox();
            this._Fri8 = new System.Windows.Forms.CheckBox();
            this._Fri8.CheckedChanged += new System.EventHandler(this.Fri8_CheckedChanged);
            this._Sun8 = new System.Windows.Forms.CheckBox();
            this._Sun8.CheckedChanged += new System.EventHandler(this.Sun8_CheckedChanged);
            this._Mon8 = new System.Windows.Forms.CheckBox();
            this._Mon8.CheckedChanged += new System.EventHandler(this.Mon8_CheckedChanged);
            this._Tue8 = new System.Windows.Forms.CheckBox();
            this._Tue8.CheckedChanged += new System.EventHandler(this.Tue8_CheckedChanged);
            this._Wed8 = new System.Windows.Forms.CheckBox();
            this._Wed8.CheckedChanged += new System.EventHandler(this.Wed8_CheckedChanged);
            this._Thu8 = new System.Windows.Forms.CheckBox();
            this._Thu8.CheckedChanged += new System.EventHandler(this.Thu8_CheckedChanged);
            this._Sat8 = new System.Windows.Forms.CheckBox();
            this._Sat8.CheckedChanged += new System.EventHandler(this.Sat8_CheckedChanged);
            this._Hol8 = new System.Windows.Forms.CheckBox();
            this._Hol8.CheckedChanged += new System.EventHandler(this.Hol8_CheckedChanged);
            this.GroupBox42 = new System.Windows.Forms.GroupBox();
            this.DescriptionLabel = new System.Windows.Forms.Label();
            this._ScheduleName = new System.Windows.Forms.TextBox();
            this._ScheduleName.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.ScheduleName_KeyPress);
            this._Cancel = new System.Windows.Forms.Button();
            this._Cancel.Click += new System.EventHandler(this.CancelButton_Click);
            this.Label24 = new System.Windows.Forms.Label();
            this.GroupBox2.SuspendLayout();
            this.GroupBox36.SuspendLayout();
            this.GroupBox37.SuspendLayout();
            this.GroupBox38.SuspendLayout();
            this.GroupBox39.SuspendLayout();
            this.GroupBox40.SuspendLayout();
            this.GroupBox41.SuspendLayout();
            this.GroupBox30.SuspendLayout();
            this.GroupBox31.SuspendLayout();
            this.GroupBox32.SuspendLayout();
            this.GroupBox33.SuspendLayout();
            this.GroupBox34.SuspendLayout();
            this.GroupBox35.SuspendLayout();
            this.GroupBox24.SuspendLayout();
            this.GroupBox25.SuspendLayout();
            this.GroupBox26.SuspendLayout();
            this.GroupBox27.SuspendLayout();
            this.GroupBox28.SuspendLayout();
            this.GroupBox29.SuspendLayout();
            this.GroupBox18.SuspendLayout();
            this.GroupBox19.SuspendLayout();
            this.GroupBox20.SuspendLayout();
            this.GroupBox21.SuspendLayout();
            this.GroupBox22.SuspendLayout();
            this.GroupBox23.SuspendLayout();
            this.GroupBox12.SuspendLayout();
            this.GroupBox13.SuspendLayout();
            this.GroupBox14.SuspendLayout();
            this.GroupBox15.SuspendLayout();
            this.GroupBox16.SuspendLayout();
            this.GroupBox17.SuspendLayout();
            this.GroupBox6.SuspendLayout();
            this.GroupBox8.SuspendLayout();
            this.GroupBox10.SuspendLayout();
            this.GroupBox11.SuspendLayout();
            this.GroupBox9.SuspendLayout();
            this.GroupBox7.SuspendLayout();
            this.GroupBox4.SuspendLayout();
            this.GroupBox5.SuspendLayout();
            this.GroupBox1.SuspendLayout();
            this.GroupBox3.SuspendLayout();
            this.GroupBox42.SuspendLayout();
            this.SuspendLayout();
            // 
            // _OKButton
            // 
            this._OKButton.Location = new System.Drawing.Point(488, 432);
            this._OKButton.Name = "_OKButton";
            this._OKButton.Size = new System.Drawing.Size(80, 24);
            this._OKButton.TabIndex = 11;
            this._OKButton.Text = "Update";
            // 
            // GroupBox2
            // 
            this.GroupBox2.Controls.Add(this.Label6);
            this.GroupBox2.Controls.Add(this.Label11);
            this.GroupBox2.Controls.Add(this.Label10);
            this.GroupBox2.Location = new System.Drawing.Point(16, 56);
            this.GroupBox2.Name = "GroupBox2";
            this.GroupBox2.Size = new System.Drawing.Size(544, 40);
            this.GroupBox2.TabIndex = 192;
            this.GroupBox2.TabStop = false;
            // 
            // Label6
            // 
            this.Label6.Location = new System.Drawing.Point(192, 16);
            this.Label6.Name = "Label6";
            this.Label6.Size = new System.Drawing.Size(336, 16);
            this.Label6.TabIndex = 152;
            this.Label6.Text = "Days of Week Schedule is Activated";
            this.Label6.TextAlign = System.Drawing.ContentAlignment.BottomCenter;
            // 
            // Label11
            // 
            this.Label11.Location = new System.Drawing.Point(144, 16);
            this.Label11.Name = "Label11";
            this.Label11.Size = new System.Drawing.Size(32, 16);
            this.Label11.TabIndex = 154;
            this.Label11.Text = "End";
            this.Label11.TextAlign = System.Drawing.ContentAlignment.BottomCenter;
            // 
            // Label10
            // 
            this.Label10.Location = new System.Drawing.Point(80, 16);
            this.Label10.Name = "Label10";
            this.Label10.Size = new System.Drawing.Size(32, 16);
            this.Label10.TabIndex = 153;
            this.Label10.Text = "Start";
            this.Label10.TextAlign = System.Drawing.ContentAlignment.BottomCenter;
            // 
            // _End1
            // 
            this._End1.Location = new System.Drawing.Point(152, 104);
            this._End1.MaxLength = 4;
            this._End1.Name = "_End1";
            this._End1.Size = new System.Drawing.Size(48, 20);
            this._End1.TabIndex = 220;
            // 
            // _Start1
            // 
            this._Start1.Location = new System.Drawing.Point(88, 104);
            this._Start1.MaxLength = 4;
            this._Start1.Name = "_Start1";
            this._Start1.Size = new System.Drawing.Size(48, 20);
            this._Start1.TabIndex = 219;
            // 
            // Label21
            // 
            this.Label21.Location = new System.Drawing.Point(24, 104);
            this.Label21.Name = "Label21";
            this.Label21.Size = new System.Drawing.Size(56, 24);
            this.Label21.TabIndex = 221;
            this.Label21.Text = "Interval 1:";
            this.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // GroupBox36
            // 
            this.GroupBox36.Controls.Add(this.TextBox38);
            this.GroupBox36.Controls.Add(this.TextBox39);
            this.GroupBox36.Controls.Add(this.Label22);
            this.GroupBox36.Controls.Add(this.GroupBox37);
            this.GroupBox36.Controls.Add(this.GroupBox41);
            this.GroupBox36.Controls.Add(this.CheckBox313);
            this.GroupBox36.Controls.Add(this.CheckBox314);
            this.GroupBox36.Controls.Add(this.CheckBox315);
            this.GroupBox36.Controls.Add(this.CheckBox316);
            this.GroupBox36.Controls.Add(this.CheckBox317);
            this.GroupBox36.Controls.Add(this.CheckBox318);
            this.GroupBox36.Controls.Add(this.CheckBox319);
            this.GroupBox36.Controls.Add(this.CheckBox320);
            this.GroupBox36.Location = new System.Drawing.Point(16, 88);
            this.GroupBox36.Name = "GroupBox36";
            this.GroupBox36.Size = new System.Drawing.Size(544, 48);
            this.GroupBox36.TabIndex = 222;
            this.GroupBox36.TabStop = false;
            // 
            // TextBox38
            // 
            this.TextBox38.Location = new System.Drawing.Point(136, 16);
            this.TextBox38.Name = "TextBox38";
            this.TextBox38.Size = new System.Drawing.Size(48, 20);
            this.TextBox38.TabIndex = 162;
            // 
            // TextBox39
            // 
            this.TextBox39.Location = new System.Drawing.Point(72, 16);
            this.TextBox39.Name = "TextBox39";
            this.TextBox39.Size = new System.Drawing.Size(48, 20);
            this.TextBox39.TabIndex = 161;
            // 
            // Label22
            // 
            this.Label22.Location = new System.Drawing.Point(8, 16);
            this.Label22.Name = "Label22";
            this.Label22.Size = new System.Drawing.Size(56, 24);
            this.Label22.TabIndex = 163;
            this.Label22.Text = "Interval 1:";
            this.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // GroupBox37
            // 
            this.GroupBox37.Controls.Add(this.TextBox40);
            this.GroupBox37.Controls.Add(this.TextBox41);
            this.GroupBox37.Controls.Add(this.Label23);
            this.GroupBox37.Controls.Add(this.GroupBox38);
            this.GroupBox37.Controls.Add(this.GroupBox40);
            this.GroupBox37.Controls.Add(this.CheckBox297);
            this.GroupBox37.Controls.Add(this.CheckBox298);
            this.GroupBox37.Controls.Add(this.CheckBox299);
            this.GroupBox37.Controls.Add(this.CheckBox300);
            this.GroupBox37.Controls.Add(this.CheckBox301);
            this.GroupBox37.Controls.Add(this.CheckBox302);
            this.GroupBox37.Controls.Add(this.CheckBox303);
            this.GroupBox37.Controls.Add(this.CheckBox304);
            this.GroupBox37.Location = new System.Drawing.Point(0, 0);
            this.GroupBox37.Name = "GroupBox37";
            this.GroupBox37.Size = new System.Drawing.Size(544, 48);
            this.GroupBox37.TabIndex = 164;
            this.GroupBox37.TabStop = false;
            // 
            // TextBox40
            // 
            this.TextBox40.Location = new System.Drawing.Point(136, 16);
            this.TextBox40.Name = "TextBox40";
            this.TextBox40.Size = new System.Drawing.Size(48, 20);
            this.TextBox40.TabIndex = 162;
            // 
            // TextBox41
            // 
            this.TextBox41.Location = new System.Drawing.Point(72, 16);
            this.TextBox41.Name = "TextBox41";
            this.TextBox41.Size = new System.Drawing.Size(48, 20);
            this.TextBox41.TabIndex = 161;
            // 
            // Label23
            // 
            this.Label23.Location = new System.Drawing.Point(8, 16);
            this.Label23.Name = "Label23";
            this.Label23.Size = new System.Drawing.Size(56, 24);
            this.Label23.TabIndex = 163;
            this.Label23.Text = "Interval 1:";
            this.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // GroupBox38
            // 
            this.GroupBox38.Controls.Add(this.GroupBox39);
            this.GroupBox38.Controls.Add(this._Fri1);
            this.GroupBox38.Controls.Add(this._Sun1);
            this.GroupBox38.Controls.Add(this._Mon1);
            this.GroupBox38.Controls.Add(this._Tue1);
            this.GroupBox38.Controls.Add(this._Wed1);
            this.GroupBox38.Controls.Add(this._Thu1);
            this.GroupBox38.Controls.Add(this._Sat1);
            this.GroupBox38.Controls.Add(this._Hol1);
            this.GroupBox38.Location = new System.Drawing.Point(0, 0);
            this.GroupBox38.Name = "GroupBox38";
            this.GroupBox38.Size = new System.Drawing.Size(544, 48);
            this.GroupBox38.TabIndex = 164;
            this.GroupBox38.TabStop = false;
            // 
            // GroupBox39
            // 
            this.GroupBox39.Controls.Add(this.CheckBox273);
            this.GroupBox39.Controls.Add(this.CheckBox274);
            this.GroupBox39.Controls.Add(this.CheckBox275);
            this.GroupBox39.Controls.Add(this.CheckBox276);
            this.GroupBox39.Controls.Add(this.CheckBox277);
            this.GroupBox39.Controls.Add(this.CheckBox278);
            this.GroupBox39.Controls.Add(this.CheckBox279);
            this.GroupBox39.Controls.Add(this.CheckBox280);
            this.GroupBox39.Location = new System.Drawing.Point(0, 48);
            this.GroupBox39.Name = "GroupBox39";
            this.GroupBox39.Size = new System.Drawing.Size(544, 48);
            this.GroupBox39.TabIndex = 160;
            this.GroupBox39.TabStop = false;
            // 
            // CheckBox273
            // 
            this.CheckBox273.Appearance = System.Windows.Forms.Appearance.Button;
            this.CheckBox273.Location = new System.Drawing.Point(392, 16);
            this.CheckBox273.Name = "CheckBox273";
            this.CheckBox273.Size = new System.Drawing.Size(40, 24);
            this.CheckBox273.TabIndex = 24;
            this.CheckBox273.Text = "Fri";
            this.CheckBox273.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox274
            // 
            this.CheckBox274.Appearance = System.Windows.Forms.Appearance.Button;
            this.CheckBox274.Location = new System.Drawing.Point(192, 16);
            this.CheckBox274.Name = "CheckBox274";
            this.CheckBox274.Size = new System.Drawing.Size(40, 24);
            this.CheckBox274.TabIndex = 19;
            this.CheckBox274.Text = "Sun";
            this.CheckBox274.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox275
            // 
            this.CheckBox275.Appearance = System.Windows.Forms.Appearance.Button;
            this.CheckBox275.Location = new System.Drawing.Point(232, 16);
            this.CheckBox275.Name = "CheckBox275";
            this.CheckBox275.Size = new System.Drawing.Size(40, 24);
            this.CheckBox275.TabIndex = 20;
            this.CheckBox275.Text = "Mon";
            this.CheckBox275.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox276
            // 
            this.CheckBox276.Appearance = System.Windows.Forms.Appearance.Button;
            this.CheckBox276.Location = new System.Drawing.Point(272, 16);
            this.CheckBox276.Name = "CheckBox276";
            this.CheckBox276.Size = new System.Drawing.Size(40, 24);
            this.CheckBox276.TabIndex = 21;
            this.CheckBox276.Text = "Tue";
            this.CheckBox276.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox277
            // 
            this.CheckBox277.Appearance = System.Windows.Forms.Appearance.Button;
            this.CheckBox277.Location = new System.Drawing.Point(312, 16);
            this.CheckBox277.Name = "CheckBox277";
            this.CheckBox277.Size = new System.Drawing.Size(40, 24);
            this.CheckBox277.TabIndex = 22;
            this.CheckBox277.Text = "Wed";
            this.CheckBox277.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox278
            // 
            this.CheckBox278.Appearance = System.Windows.Forms.Appearance.Button;
            this.CheckBox278.Location = new System.Drawing.Point(352, 16);
            this.CheckBox278.Name = "CheckBox278";
            this.CheckBox278.Size = new System.Drawing.Size(40, 24);
            this.CheckBox278.TabIndex = 23;
            this.CheckBox278.Text = "Thu";
            this.CheckBox278.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox279
            // 
            this.CheckBox279.Appearance = System.Windows.Forms.Appearance.Button;
            this.CheckBox279.Location = new System.Drawing.Point(432, 16);
            this.CheckBox279.Name = "CheckBox279";
            this.CheckBox279.Size = new System.Drawing.Size(40, 24);
            this.CheckBox279.TabIndex = 25;
            this.CheckBox279.Text = "Sat";
            this.CheckBox279.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox280
            // 
            this.CheckBox280.Appearance = System.Windows.Forms.Appearance.Button;
            this.CheckBox280.Location = new System.Drawing.Point(472, 16);
            this.CheckBox280.Name = "CheckBox280";
            this.CheckBox280.Size = new System.Drawing.Size(56, 24);
            this.CheckBox280.TabIndex = 26;
            this.CheckBox280.Text = "Holidays";
            this.CheckBox280.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // _Fri1
            // 
            this._Fri1.Appearance = System.Windows.Forms.Appearance.Button;
            this._Fri1.BackColor = System.Drawing.Color.Red;
            this._Fri1.ForeColor = System.Drawing.Color.White;
            this._Fri1.Location = new System.Drawing.Point(392, 16);
            this._Fri1.Name = "_Fri1";
            this._Fri1.Size = new System.Drawing.Size(40, 24);
            this._Fri1.TabIndex = 24;
            this._Fri1.Text = "Fri";
            this._Fri1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this._Fri1.UseVisualStyleBackColor = false;
            // 
            // _Sun1
            // 
            this._Sun1.Appearance = System.Windows.Forms.Appearance.Button;
            this._Sun1.BackColor = System.Drawing.Color.Red;
            this._Sun1.ForeColor = System.Drawing.Color.White;
            this._Sun1.Location = new System.Drawing.Point(192, 16);
            this._Sun1.Name = "_Sun1";
            this._Sun1.Size = new System.Drawing.Size(40, 24);
            this._Sun1.TabIndex = 19;
            this._Sun1.Text = "Sun";
            this._Sun1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this._Sun1.UseVisualStyleBackColor = false;
            // 
            // _Mon1
            // 
            this._Mon1.Appearance = System.Windows.Forms.Appearance.Button;
            this._Mon1.BackColor = System.Drawing.Color.Red;
            this._Mon1.ForeColor = System.Drawing.Color.White;
            this._Mon1.Location = new System.Drawing.Point(232, 16);
            this._Mon1.Name = "_Mon1";
            this._Mon1.Size = new System.Drawing.Size(40, 24);
            this._Mon1.TabIndex = 20;
            this._Mon1.Text = "Mon";
            this._Mon1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this._Mon1.UseVisualStyleBackColor = false;
            // 
            // _Tue1
            // 
            this._Tue1.Appearance = System.Windows.Forms.Appearance.Button;
            this._Tue1.BackColor = System.Drawing.Color.Red;
            this._Tue1.ForeColor = System.Drawing.Color.White;
            this._Tue1.Location = new System.Drawing.Point(272, 16);
            this._Tue1.Name = "_Tue1";
            this._Tue1.Size = new System.Drawing.Size(40, 24);
            this._Tue1.TabIndex = 21;
            this._Tue1.Text = "Tue";
            this._Tue1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this._Tue1.UseVisualStyleBackColor = false;
            // 
            // _Wed1
            // 
            this._Wed1.Appearance = System.Windows.Forms.Appearance.Button;
            this._Wed1.BackColor = System.Drawing.Color.Red;
            this._Wed1.ForeColor = System.Drawing.Color.White;
            this._Wed1.Location = new System.Drawing.Point(312, 16);
            this._Wed1.Name = "_Wed1";
            this._Wed1.Size = new System.Drawing.Size(40, 24);
            this._Wed1.TabIndex = 22;
            this._Wed1.Text = "Wed";
            this._Wed1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this._Wed1.UseVisualStyleBackColor = false;
            // 
            // _Thu1
            // 
            this._Thu1.Appearance = System.Windows.Forms.Appearance.Button;
            this._Thu1.BackColor = System.Drawing.Color.Red;
            this._Thu1.ForeColor = System.Drawing.Color.White;
            this._Thu1.Location = new System.Drawing.Point(352, 16);
            this._Thu1.Name = "_Thu1";
            this._Thu1.Size = new System.Drawing.Size(40, 24);
            this._Thu1.TabIndex = 23;
            this._Thu1.Text = "Thu";
            this._Thu1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this._Thu1.UseVisualStyleBackColor = false;
            // 
            // _Sat1
            // 
            this._Sat1.Appearance = System.Windows.Forms.Appearance.Button;
            this._Sat1.BackColor = System.Drawing.Color.Red;
            this._Sat1.ForeColor = System.Drawing.Color.White;
            this._Sat1.Location = new System.Drawing.Point(432, 16);
            this._Sat1.Name = "_Sat1";
            this._Sat1.Size = new System.Drawing.Size(40, 24);
            this._Sat1.TabIndex = 25;
            this._Sat1.Text = "Sat";
            this._Sat1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this._Sat1.UseVisualStyleBackColor = false;
            // 
            // _Hol1
            // 
            this._Hol1.Appearance = System.Windows.Forms.Appearance.Button;
            this._Hol1.BackColor = System.Drawing.Color.Red;
            this._Hol1.ForeColor = System.Drawing.Color.White;
            this._Hol1.Location = new System.Drawing.Point(472, 16);
            this._Hol1.Name = "_Hol1";
            this._Hol1.Size = new System.Drawing.Size(64, 24);
            this._Hol1.TabIndex = 26;
            this._Hol1.Text = "Holidays";
            this._Hol1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this._Hol1.UseVisualStyleBackColor = false;
            // 
            // GroupBox40
            // 
            this.GroupBox40.Controls.Add(this.CheckBox289);
            this.GroupBox40.Controls.Add(this.CheckBox290);
            this.GroupBox40.Controls.Add(this.CheckBox291);
            this.GroupBox40.Controls.Add(this.CheckBox292);
            this.GroupBox40.Controls.Add(this.CheckBox293);
            this.GroupBox40.Controls.Add(this.CheckBox294);
            this.GroupBox40.Controls.Add(this.CheckBox295);
            this.GroupBox40.Controls.Add(this.CheckBox296);
            this.GroupBox40.Location = new System.Drawing.Point(0, 48);
            this.GroupBox40.Name = "GroupBox40";
            this.GroupBox40.Size = new System.Drawing.Size(544, 48);
            this.GroupBox40.TabIndex = 160;
            this.GroupBox40.TabStop = false;
            // 
            // CheckBox289
            // 
            this.CheckBox289.Appearance = System.Windows.Forms.Appearance.Button;
            this.CheckBox289.Location = new System.Drawing.Point(392, 16);
            this.CheckBox289.Name = "CheckBox289";
            this.CheckBox289.Size = new System.Drawing.Size(40, 24);
            this.CheckBox289.TabIndex = 24;
            this.CheckBox289.Text = "Fri";
            this.CheckBox289.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox290
            // 
            this.CheckBox290.Appearance = System.Windows.Forms.Appearance.Button;
            this.CheckBox290.Location = new System.Drawing.Point(192, 16);
            this.CheckBox290.Name = "CheckBox290";
            this.CheckBox290.Size = new System.Drawing.Size(40, 24);
            this.CheckBox290.TabIndex = 19;
            this.CheckBox290.Text = "Sun";
            this.CheckBox290.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox291
            // 
            this.CheckBox291.Appearance = System.Windows.Forms.Appearance.Button;
            this.CheckBox291.Location = new System.Drawing.Point(232, 16);
            this.CheckBox291.Name = "CheckBox291";
            this.CheckBox291.Size = new System.Drawing.Size(40, 24);
            this.CheckBox291.TabIndex = 20;
            this.CheckBox291.Text = "Mon";
            this.CheckBox291.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox292
            // 
            this.CheckBox292.Appearance = System.Windows.Forms.Appearance.Button;
            this.CheckBox292.Location = new System.Drawing.Point(272, 16);
            this.CheckBox292.Name = "CheckBox292";
            this.CheckBox292.Size = new System.Drawing.Size(40, 24);
            this.CheckBox292.TabIndex = 21;
            this.CheckBox292.Text = "Tue";
            this.CheckBox292.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox293
            // 
            this.CheckBox293.Appearance = System.Windows.Forms.Appearance.Button;
            this.CheckBox293.Location = new System.Drawing.Point(312, 16);
            this.CheckBox293.Name = "CheckBox293";
            this.CheckBox293.Size = new System.Drawing.Size(40, 24);
            this.CheckBox293.TabIndex = 22;
            this.CheckBox293.Text = "Wed";
            this.CheckBox293.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox294
            // 
            this.CheckBox294.Appearance = System.Windows.Forms.Appearance.Button;
            this.CheckBox294.Location = new System.Drawing.Point(352, 16);
            this.CheckBox294.Name = "CheckBox294";
            this.CheckBox294.Size = new System.Drawing.Size(40, 24);
            this.CheckBox294.TabIndex = 23;
            this.CheckBox294.Text = "Thu";
            this.CheckBox294.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox295
            // 
            this.CheckBox295.Appearance = System.Windows.Forms.Appearance.Button;
            this.CheckBox295.Location = new System.Drawing.Point(432, 16);
            this.CheckBox295.Name = "CheckBox295";
            this.CheckBox295.Size = new System.Drawing.Size(40, 24);
            this.CheckBox295.TabIndex = 25;
            this.CheckBox295.Text = "Sat";
            this.CheckBox295.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox296
            // 
            this.CheckBox296.Appearance = System.Windows.Forms.Appearance.Button;
            this.CheckBox296.Location = new System.Drawing.Point(472, 16);
            this.CheckBox296.Name = "CheckBox296";
            this.CheckBox296.Size = new System.Drawing.Size(56, 24);
            this.CheckBox296.TabIndex = 26;
            this.CheckBox296.Text = "Holidays";
            this.CheckBox296.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox297
            // 
            this.CheckBox297.Appearance = System.Windows.Forms.Appearance.Button;
            this.CheckBox297.Location = new System.Drawing.Point(392, 16);
            this.CheckBox297.Name = "CheckBox297";
            this.CheckBox297.Size = new System.Drawing.Size(40, 24);
            this.CheckBox297.TabIndex = 24;
            this.CheckBox297.Text = "Fri";
            this.CheckBox297.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox298
            // 
            this.CheckBox298.Appearance = System.Windows.Forms.Appearance.Button;
            this.CheckBox298.Location = new System.Drawing.Point(192, 16);
            this.CheckBox298.Name = "CheckBox298";
            this.CheckBox298.Size = new System.Drawing.Size(40, 24);
            this.CheckBox298.TabIndex = 19;
            this.CheckBox298.Text = "Sun";
            this.CheckBox298.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox299
            // 
            this.CheckBox299.Appearance = System.Windows.Forms.Appearance.Button;
            this.CheckBox299.Location = new System.Drawing.Point(232, 16);
            this.CheckBox299.Name = "CheckBox299";
            this.CheckBox299.Size = new System.Drawing.Size(40, 24);
            this.CheckBox299.TabIndex = 20;
            this.CheckBox299.Text = "Mon";
            this.CheckBox299.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox300
            // 
            this.CheckBox300.Appearance = System.Windows.Forms.Appearance.Button;
            this.CheckBox300.Location = new System.Drawing.Point(272, 16);
            this.CheckBox300.Name = "CheckBox300";
            this.CheckBox300.Size = new System.Drawing.Size(40, 24);
            this.CheckBox300.TabIndex = 21;
            this.CheckBox300.Text = "Tue";
            this.CheckBox300.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox301
            // 
            this.CheckBox301.Appearance = System.Windows.Forms.Appearance.Button;
            this.CheckBox301.Location = new System.Drawing.Point(312, 16);
            this.CheckBox301.Name = "CheckBox301";
            this.CheckBox301.Size = new System.Drawing.Size(40, 24);
            this.CheckBox301.TabIndex = 22;
            this.CheckBox301.Text = "Wed";
            this.CheckBox301.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox302
            // 
            this.CheckBox302.Appearance = System.Windows.Forms.Appearance.Button;
            this.CheckBox302.Location = new System.Drawing.Point(352, 16);
            this.CheckBox302.Name = "CheckBox302";
            this.CheckBox302.Size = new System.Drawing.Size(40, 24);
            this.CheckBox302.TabIndex = 23;
            this.CheckBox302.Text = "Thu";
            this.CheckBox302.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox303
            // 
            this.CheckBox303.Appearance = System.Windows.Forms.Appearance.Button;
            this.CheckBox303.Location = new System.Drawing.Point(432, 16);
            this.CheckBox303.Name = "CheckBox303";
            this.CheckBox303.Size = new System.Drawing.Size(40, 24);
            this.CheckBox303.TabIndex = 25;
            this.CheckBox303.Text = "Sat";
            this.CheckBox303.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox304
            // 
            this.CheckBox304.Appearance = System.Windows.Forms.Appearance.Button;
            this.CheckBox304.Location = new System.Drawing.Point(472, 16);
            this.CheckBox304.Name = "CheckBox304";
            this.CheckBox304.Size = new System.Drawing.Size(56, 24);
            this.CheckBox304.TabIndex = 26;
            this.CheckBox304.Text = "Holidays";
            this.CheckBox304.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // GroupBox41
            // 
            this.GroupBox41.Controls.Add(this.CheckBox305);
            this.GroupBox41.Controls.Add(this.CheckBox306);
            this.GroupBox41.Controls.Add(this.CheckBox307);
            this.GroupBox41.Controls.Add(this.CheckBox308);
            this.GroupBox41.Controls.Add(this.CheckBox309);
            this.GroupBox41.Controls.Add(this.CheckBox310);
            this.GroupBox41.Controls.Add(this.CheckBox311);
            this.GroupBox41.Controls.Add(this.CheckBox312);
            this.GroupBox41.Location = new System.Drawing.Point(0, 48);
            this.GroupBox41.Name = "GroupBox41";
            this.GroupBox41.Size = new System.Drawing.Size(544, 48);
            this.GroupBox41.TabIndex = 160;
            this.GroupBox41.TabStop = false;
            // 
            // CheckBox305
            // 
            this.CheckBox305.Appearance = System.Windows.Forms.Appearance.Button;
            this.CheckBox305.Location = new System.Drawing.Point(392, 16);
            this.CheckBox305.Name = "CheckBox305";
            this.CheckBox305.Size = new System.Drawing.Size(40, 24);
            this.CheckBox305.TabIndex = 24;
            this.CheckBox305.Text = "Fri";
            this.CheckBox305.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox306
            // 
            this.CheckBox306.Appearance = System.Windows.Forms.Appearance.Button;
            this.CheckBox306.Location = new System.Drawing.Point(192, 16);
            this.CheckBox306.Name = "CheckBox306";
            this.CheckBox306.Size = new System.Drawing.Size(40, 24);
            this.CheckBox306.TabIndex = 19;
            this.CheckBox306.Text = "Sun";
            this.CheckBox306.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox307
            // 
            this.CheckBox307.Appearance = System.Windows.Forms.Appearance.Button;
            this.CheckBox307.Location = new System.Drawing.Point(232, 16);
            this.CheckBox307.Name = "CheckBox307";
            this.CheckBox307.Size = new System.Drawing.Size(40, 24);
            this.CheckBox307.TabIndex = 20;
            this.CheckBox307.Text = "Mon";
            this.CheckBox307.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox308
            // 
            this.CheckBox308.Appearance = System.Windows.Forms.Appearance.Button;
            this.CheckBox308.Location = new System.Drawing.Point(272, 16);
            this.CheckBox308.Name = "CheckBox308";
            this.CheckBox308.Size = new System.Drawing.Size(40, 24);
            this.CheckBox308.TabIndex = 21;
            this.CheckBox308.Text = "Tue";
            this.CheckBox308.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox309
            // 
            this.CheckBox309.Appearance = System.Windows.Forms.Appearance.Button;
            this.CheckBox309.Location = new System.Drawing.Point(312, 16);
            this.CheckBox309.Name = "CheckBox309";
            this.CheckBox309.Size = new System.Drawing.Size(40, 24);
            this.CheckBox309.TabIndex = 22;
            this.CheckBox309.Text = "Wed";
            this.CheckBox309.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox310
            // 
            this.CheckBox310.Appearance = System.Windows.Forms.Appearance.Button;
            this.CheckBox310.Location = new System.Drawing.Point(352, 16);
            this.CheckBox310.Name = "CheckBox310";
            this.CheckBox310.Size = new System.Drawing.Size(40, 24);
            this.CheckBox310.TabIndex = 23;
            this.CheckBox310.Text = "Thu";
            this.CheckBox310.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox311
            // 
            this.CheckBox311.Appearance = System.Windows.Forms.Appearance.Button;
            this.CheckBox311.Location = new System.Drawing.Point(432, 16);
            this.CheckBox311.Name = "CheckBox311";
            this.CheckBox311.Size = new System.Drawing.Size(40, 24);
            this.CheckBox311.TabIndex = 25;
            this.CheckBox311.Text = "Sat";
            this.InitializeComponentPart2();
            this.InitializeComponentPart3();
            this.InitializeComponentPart4();
        }
    }
}
