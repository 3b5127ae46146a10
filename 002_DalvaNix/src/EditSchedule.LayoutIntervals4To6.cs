/*
 * Sets layout, captions and parenting for nested group boxes, red day-toggle buttons and
 * four-character interval start/end boxes.
 */
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;

using Microsoft.VisualBasic;

namespace DalvaNix
{
public partial class EditSchedule : System.Windows.Forms.Form
{
    [System.Diagnostics.DebuggerStepThrough()]
    private void InitializeComponentPart3()
    {
        this.GroupBox18.Controls.Add(this.TextBox21);
        this.GroupBox18.Controls.Add(this.Label13);
        this.GroupBox18.Controls.Add(this.GroupBox19);
        this.GroupBox18.Controls.Add(this.GroupBox23);
        this.GroupBox18.Controls.Add(this.CheckBox169);
        this.GroupBox18.Controls.Add(this.CheckBox170);
        this.GroupBox18.Controls.Add(this.CheckBox171);
        this.GroupBox18.Controls.Add(this.CheckBox172);
        this.GroupBox18.Controls.Add(this.CheckBox173);
        this.GroupBox18.Controls.Add(this.CheckBox174);
        this.GroupBox18.Controls.Add(this.CheckBox175);
        this.GroupBox18.Controls.Add(this.CheckBox176);
        this.GroupBox18.Location = new System.Drawing.Point(16, 208);
        this.GroupBox18.Name = "GroupBox18";
        this.GroupBox18.Size = new System.Drawing.Size(544, 48);
        this.GroupBox18.TabIndex = 210;
        this.GroupBox18.TabStop = false;
        //
        //TextBox20
        //
        this.TextBox20.Location = new System.Drawing.Point(136, 16);
        this.TextBox20.Name = "TextBox20";
        this.TextBox20.Size = new System.Drawing.Size(48, 20);
        this.TextBox20.TabIndex = 162;
        //
        //TextBox21
        //
        this.TextBox21.Location = new System.Drawing.Point(72, 16);
        this.TextBox21.Name = "TextBox21";
        this.TextBox21.Size = new System.Drawing.Size(48, 20);
        this.TextBox21.TabIndex = 161;
        //
        //Label13
        //
        this.Label13.Location = new System.Drawing.Point(8, 16);
        this.Label13.Name = "Label13";
        this.Label13.Size = new System.Drawing.Size(56, 24);
        this.Label13.TabIndex = 163;
        this.Label13.Text = "Interval 1:";
        this.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //GroupBox19
        //
        this.GroupBox19.Controls.Add(this.TextBox22);
        this.GroupBox19.Controls.Add(this.TextBox23);
        this.GroupBox19.Controls.Add(this.Label14);
        this.GroupBox19.Controls.Add(this.GroupBox20);
        this.GroupBox19.Controls.Add(this.GroupBox22);
        this.GroupBox19.Controls.Add(this.CheckBox153);
        this.GroupBox19.Controls.Add(this.CheckBox154);
        this.GroupBox19.Controls.Add(this.CheckBox155);
        this.GroupBox19.Controls.Add(this.CheckBox156);
        this.GroupBox19.Controls.Add(this.CheckBox157);
        this.GroupBox19.Controls.Add(this.CheckBox158);
        this.GroupBox19.Controls.Add(this.CheckBox159);
        this.GroupBox19.Controls.Add(this.CheckBox160);
        this.GroupBox19.Location = new System.Drawing.Point(0, 0);
        this.GroupBox19.Name = "GroupBox19";
        this.GroupBox19.Size = new System.Drawing.Size(544, 48);
        this.GroupBox19.TabIndex = 164;
        this.GroupBox19.TabStop = false;
        //
        //TextBox22
        //
        this.TextBox22.Location = new System.Drawing.Point(136, 16);
        this.TextBox22.Name = "TextBox22";
        this.TextBox22.Size = new System.Drawing.Size(48, 20);
        this.TextBox22.TabIndex = 162;
        //
        //TextBox23
        //
        this.TextBox23.Location = new System.Drawing.Point(72, 16);
        this.TextBox23.Name = "TextBox23";
        this.TextBox23.Size = new System.Drawing.Size(48, 20);
        this.TextBox23.TabIndex = 161;
        //
        //Label14
        //
        this.Label14.Location = new System.Drawing.Point(8, 16);
        this.Label14.Name = "Label14";
        this.Label14.Size = new System.Drawing.Size(56, 24);
        this.Label14.TabIndex = 163;
        this.Label14.Text = "Interval 1:";
        this.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //GroupBox20
        //
        this.GroupBox20.Controls.Add(this.GroupBox21);
        this.GroupBox20.Controls.Add(this._Fri4);
        this.GroupBox20.Controls.Add(this._Sun4);
        this.GroupBox20.Controls.Add(this._Mon4);
        this.GroupBox20.Controls.Add(this._Tue4);
        this.GroupBox20.Controls.Add(this._Wed4);
        this.GroupBox20.Controls.Add(this._Thu4);
        this.GroupBox20.Controls.Add(this._Sat4);
        this.GroupBox20.Controls.Add(this._Hol4);
        this.GroupBox20.Location = new System.Drawing.Point(0, 0);
        this.GroupBox20.Name = "GroupBox20";
        this.GroupBox20.Size = new System.Drawing.Size(544, 48);
        this.GroupBox20.TabIndex = 164;
        this.GroupBox20.TabStop = false;
        //
        //GroupBox21
        //
        this.GroupBox21.Controls.Add(this.CheckBox129);
        this.GroupBox21.Controls.Add(this.CheckBox130);
        this.GroupBox21.Controls.Add(this.CheckBox131);
        this.GroupBox21.Controls.Add(this.CheckBox132);
        this.GroupBox21.Controls.Add(this.CheckBox133);
        this.GroupBox21.Controls.Add(this.CheckBox134);
        this.GroupBox21.Controls.Add(this.CheckBox135);
        this.GroupBox21.Controls.Add(this.CheckBox136);
        this.GroupBox21.Location = new System.Drawing.Point(0, 48);
        this.GroupBox21.Name = "GroupBox21";
        this.GroupBox21.Size = new System.Drawing.Size(544, 48);
        this.GroupBox21.TabIndex = 160;
        this.GroupBox21.TabStop = false;
        //
        //CheckBox129
        //
        this.CheckBox129.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox129.Location = new System.Drawing.Point(392, 16);
        this.CheckBox129.Name = "CheckBox129";
        this.CheckBox129.Size = new System.Drawing.Size(40, 24);
        this.CheckBox129.TabIndex = 24;
        this.CheckBox129.Text = "Fri";
        this.CheckBox129.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox130
        //
        this.CheckBox130.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox130.Location = new System.Drawing.Point(192, 16);
        this.CheckBox130.Name = "CheckBox130";
        this.CheckBox130.Size = new System.Drawing.Size(40, 24);
        this.CheckBox130.TabIndex = 19;
        this.CheckBox130.Text = "Sun";
        this.CheckBox130.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox131
        //
        this.CheckBox131.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox131.Location = new System.Drawing.Point(232, 16);
        this.CheckBox131.Name = "CheckBox131";
        this.CheckBox131.Size = new System.Drawing.Size(40, 24);
        this.CheckBox131.TabIndex = 20;
        this.CheckBox131.Text = "Mon";
        this.CheckBox131.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox132
        //
        this.CheckBox132.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox132.Location = new System.Drawing.Point(272, 16);
        this.CheckBox132.Name = "CheckBox132";
        this.CheckBox132.Size = new System.Drawing.Size(40, 24);
        this.CheckBox132.TabIndex = 21;
        this.CheckBox132.Text = "Tue";
        this.CheckBox132.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox133
        //
        this.CheckBox133.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox133.Location = new System.Drawing.Point(312, 16);
        this.CheckBox133.Name = "CheckBox133";
        this.CheckBox133.Size = new System.Drawing.Size(40, 24);
        this.CheckBox133.TabIndex = 22;
        this.CheckBox133.Text = "Wed";
        this.CheckBox133.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox134
        //
        this.CheckBox134.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox134.Location = new System.Drawing.Point(352, 16);
        this.CheckBox134.Name = "CheckBox134";
        this.CheckBox134.Size = new System.Drawing.Size(40, 24);
        this.CheckBox134.TabIndex = 23;
        this.CheckBox134.Text = "Thu";
        this.CheckBox134.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox135
        //
        this.CheckBox135.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox135.Location = new System.Drawing.Point(432, 16);
        this.CheckBox135.Name = "CheckBox135";
        this.CheckBox135.Size = new System.Drawing.Size(40, 24);
        this.CheckBox135.TabIndex = 25;
        this.CheckBox135.Text = "Sat";
        this.CheckBox135.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox136
        //
        this.CheckBox136.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox136.Location = new System.Drawing.Point(472, 16);
        this.CheckBox136.Name = "CheckBox136";
        this.CheckBox136.Size = new System.Drawing.Size(56, 24);
        this.CheckBox136.TabIndex = 26;
        this.CheckBox136.Text = "Holidays";
        this.CheckBox136.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //_Fri4
        //
        this._Fri4.Appearance = System.Windows.Forms.Appearance.Button;
        this._Fri4.BackColor = System.Drawing.Color.Red;
        this._Fri4.ForeColor = System.Drawing.Color.White;
        this._Fri4.Location = new System.Drawing.Point(392, 16);
        this._Fri4.Name = "_Fri4";
        this._Fri4.Size = new System.Drawing.Size(40, 24);
        this._Fri4.TabIndex = 24;
        this._Fri4.Text = "Fri";
        this._Fri4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        this._Fri4.UseVisualStyleBackColor = false;
        //
        //_Sun4
        //
        this._Sun4.Appearance = System.Windows.Forms.Appearance.Button;
        this._Sun4.BackColor = System.Drawing.Color.Red;
        this._Sun4.ForeColor = System.Drawing.Color.White;
        this._Sun4.Location = new System.Drawing.Point(192, 16);
        this._Sun4.Name = "_Sun4";
        this._Sun4.Size = new System.Drawing.Size(40, 24);
        this._Sun4.TabIndex = 19;
        this._Sun4.Text = "Sun";
        this._Sun4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        this._Sun4.UseVisualStyleBackColor = false;
        //
        //_Mon4
        //
        this._Mon4.Appearance = System.Windows.Forms.Appearance.Button;
        this._Mon4.BackColor = System.Drawing.Color.Red;
        this._Mon4.ForeColor = System.Drawing.Color.White;
        this._Mon4.Location = new System.Drawing.Point(232, 16);
        this._Mon4.Name = "_Mon4";
        this._Mon4.Size = new System.Drawing.Size(40, 24);
        this._Mon4.TabIndex = 20;
        this._Mon4.Text = "Mon";
        this._Mon4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        this._Mon4.UseVisualStyleBackColor = false;
        //
        //_Tue4
        //
        this._Tue4.Appearance = System.Windows.Forms.Appearance.Button;
        this._Tue4.BackColor = System.Drawing.Color.Red;
        this._Tue4.ForeColor = System.Drawing.Color.White;
        this._Tue4.Location = new System.Drawing.Point(272, 16);
        this._Tue4.Name = "_Tue4";
        this._Tue4.Size = new System.Drawing.Size(40, 24);
        this._Tue4.TabIndex = 21;
        this._Tue4.Text = "Tue";
        this._Tue4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        this._Tue4.UseVisualStyleBackColor = false;
        //
        //_Wed4
        //
        this._Wed4.Appearance = System.Windows.Forms.Appearance.Button;
        this._Wed4.BackColor = System.Drawing.Color.Red;
        this._Wed4.ForeColor = System.Drawing.Color.White;
        this._Wed4.Location = new System.Drawing.Point(312, 16);
        this._Wed4.Name = "_Wed4";
        this._Wed4.Size = new System.Drawing.Size(40, 24);
        this._Wed4.TabIndex = 22;
        this._Wed4.Text = "Wed";
        this._Wed4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        this._Wed4.UseVisualStyleBackColor = false;
        //
        //_Thu4
        //
        this._Thu4.Appearance = System.Windows.Forms.Appearance.Button;
        this._Thu4.BackColor = System.Drawing.Color.Red;
        this._Thu4.ForeColor = System.Drawing.Color.White;
        this._Thu4.Location = new System.Drawing.Point(352, 16);
        this._Thu4.Name = "_Thu4";
        this._Thu4.Size = new System.Drawing.Size(40, 24);
        this._Thu4.TabIndex = 23;
        this._Thu4.Text = "Thu";
        this._Thu4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        this._Thu4.UseVisualStyleBackColor = false;
        //
        //_Sat4
        //
        this._Sat4.Appearance = System.Windows.Forms.Appearance.Button;
        this._Sat4.BackColor = System.Drawing.Color.Red;
        this._Sat4.ForeColor = System.Drawing.Color.White;
        this._Sat4.Location = new System.Drawing.Point(432, 16);
        this._Sat4.Name = "_Sat4";
        this._Sat4.Size = new System.Drawing.Size(40, 24);
        this._Sat4.TabIndex = 25;
        this._Sat4.Text = "Sat";
        this._Sat4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        this._Sat4.UseVisualStyleBackColor = false;
        //
        //_Hol4
        //
        this._Hol4.Appearance = System.Windows.Forms.Appearance.Button;
        this._Hol4.BackColor = System.Drawing.Color.Red;
        this._Hol4.ForeColor = System.Drawing.Color.White;
        this._Hol4.Location = new System.Drawing.Point(472, 16);
        this._Hol4.Name = "_Hol4";
        this._Hol4.Size = new System.Drawing.Size(64, 24);
        this._Hol4.TabIndex = 26;
        this._Hol4.Text = "Holidays";
        this._Hol4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        this._Hol4.UseVisualStyleBackColor = false;
        //
        //GroupBox22
        //
        this.GroupBox22.Controls.Add(this.CheckBox145);
        this.GroupBox22.Controls.Add(this.CheckBox146);
        this.GroupBox22.Controls.Add(this.CheckBox147);
        this.GroupBox22.Controls.Add(this.CheckBox148);
        this.GroupBox22.Controls.Add(this.CheckBox149);
        this.GroupBox22.Controls.Add(this.CheckBox150);
        this.GroupBox22.Controls.Add(this.CheckBox151);
        this.GroupBox22.Controls.Add(this.CheckBox152);
        this.GroupBox22.Location = new System.Drawing.Point(0, 48);
        this.GroupBox22.Name = "GroupBox22";
        this.GroupBox22.Size = new System.Drawing.Size(544, 48);
        this.GroupBox22.TabIndex = 160;
        this.GroupBox22.TabStop = false;
        //
        //CheckBox145
        //
        this.CheckBox145.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox145.Location = new System.Drawing.Point(392, 16);
        this.CheckBox145.Name = "CheckBox145";
        this.CheckBox145.Size = new System.Drawing.Size(40, 24);
        this.CheckBox145.TabIndex = 24;
        this.CheckBox145.Text = "Fri";
        this.CheckBox145.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox146
        //
        this.CheckBox146.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox146.Location = new System.Drawing.Point(192, 16);
        this.CheckBox146.Name = "CheckBox146";
        this.CheckBox146.Size = new System.Drawing.Size(40, 24);
        this.CheckBox146.TabIndex = 19;
        this.CheckBox146.Text = "Sun";
        this.CheckBox146.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox147
        //
        this.CheckBox147.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox147.Location = new System.Drawing.Point(232, 16);
        this.CheckBox147.Name = "CheckBox147";
        this.CheckBox147.Size = new System.Drawing.Size(40, 24);
        this.CheckBox147.TabIndex = 20;
        this.CheckBox147.Text = "Mon";
        this.CheckBox147.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox148
        //
        this.CheckBox148.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox148.Location = new System.Drawing.Point(272, 16);
        this.CheckBox148.Name = "CheckBox148";
        this.CheckBox148.Size = new System.Drawing.Size(40, 24);
        this.CheckBox148.TabIndex = 21;
        this.CheckBox148.Text = "Tue";
        this.CheckBox148.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox149
        //
        this.CheckBox149.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox149.Location = new System.Drawing.Point(312, 16);
        this.CheckBox149.Name = "CheckBox149";
        this.CheckBox149.Size = new System.Drawing.Size(40, 24);
        this.CheckBox149.TabIndex = 22;
        this.CheckBox149.Text = "Wed";
        this.CheckBox149.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox150
        //
        this.CheckBox150.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox150.Location = new System.Drawing.Point(352, 16);
        this.CheckBox150.Name = "CheckBox150";
        this.CheckBox150.Size = new System.Drawing.Size(40, 24);
        this.CheckBox150.TabIndex = 23;
        this.CheckBox150.Text = "Thu";
        this.CheckBox150.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox151
        //
        this.CheckBox151.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox151.Location = new System.Drawing.Point(432, 16);
        this.CheckBox151.Name = "CheckBox151";
        this.CheckBox151.Size = new System.Drawing.Size(40, 24);
        this.CheckBox151.TabIndex = 25;
        this.CheckBox151.Text = "Sat";
        this.CheckBox151.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox152
        //
        this.CheckBox152.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox152.Location = new System.Drawing.Point(472, 16);
        this.CheckBox152.Name = "CheckBox152";
        this.CheckBox152.Size = new System.Drawing.Size(56, 24);
        this.CheckBox152.TabIndex = 26;
        this.CheckBox152.Text = "Holidays";
        this.CheckBox152.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox153
        //
        this.CheckBox153.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox153.Location = new System.Drawing.Point(392, 16);
        this.CheckBox153.Name = "CheckBox153";
        this.CheckBox153.Size = new System.Drawing.Size(40, 24);
        this.CheckBox153.TabIndex = 24;
        this.CheckBox153.Text = "Fri";
        this.CheckBox153.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox154
        //
        this.CheckBox154.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox154.Location = new System.Drawing.Point(192, 16);
        this.CheckBox154.Name = "CheckBox154";
        this.CheckBox154.Size = new System.Drawing.Size(40, 24);
        this.CheckBox154.TabIndex = 19;
        this.CheckBox154.Text = "Sun";
        this.CheckBox154.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox155
        //
        this.CheckBox155.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox155.Location = new System.Drawing.Point(232, 16);
        this.CheckBox155.Name = "CheckBox155";
        this.CheckBox155.Size = new System.Drawing.Size(40, 24);
        this.CheckBox155.TabIndex = 20;
        this.CheckBox155.Text = "Mon";
        this.CheckBox155.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox156
        //
        this.CheckBox156.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox156.Location = new System.Drawing.Point(272, 16);
        this.CheckBox156.Name = "CheckBox156";
        this.CheckBox156.Size = new System.Drawing.Size(40, 24);
        this.CheckBox156.TabIndex = 21;
        this.CheckBox156.Text = "Tue";
        this.CheckBox156.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox157
        //
        this.CheckBox157.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox157.Location = new System.Drawing.Point(312, 16);
        this.CheckBox157.Name = "CheckBox157";
        this.CheckBox157.Size = new System.Drawing.Size(40, 24);
        this.CheckBox157.TabIndex = 22;
        this.CheckBox157.Text = "Wed";
        this.CheckBox157.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox158
        //
        this.CheckBox158.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox158.Location = new System.Drawing.Point(352, 16);
        this.CheckBox158.Name = "CheckBox158";
        this.CheckBox158.Size = new System.Drawing.Size(40, 24);
        this.CheckBox158.TabIndex = 23;
        this.CheckBox158.Text = "Thu";
        this.CheckBox158.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox159
        //
        this.CheckBox159.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox159.Location = new System.Drawing.Point(432, 16);
        this.CheckBox159.Name = "CheckBox159";
        this.CheckBox159.Size = new System.Drawing.Size(40, 24);
        this.CheckBox159.TabIndex = 25;
        this.CheckBox159.Text = "Sat";
        this.CheckBox159.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox160
        //
        this.CheckBox160.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox160.Location = new System.Drawing.Point(472, 16);
        this.CheckBox160.Name = "CheckBox160";
        this.CheckBox160.Size = new System.Drawing.Size(56, 24);
        this.CheckBox160.TabIndex = 26;
        this.CheckBox160.Text = "Holidays";
        this.CheckBox160.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //GroupBox23
        //
        this.GroupBox23.Controls.Add(this.CheckBox161);
        this.GroupBox23.Controls.Add(this.CheckBox162);
        this.GroupBox23.Controls.Add(this.CheckBox163);
        this.GroupBox23.Controls.Add(this.CheckBox164);
        this.GroupBox23.Controls.Add(this.CheckBox165);
        this.GroupBox23.Controls.Add(this.CheckBox166);
        this.GroupBox23.Controls.Add(this.CheckBox167);
        this.GroupBox23.Controls.Add(this.CheckBox168);
        this.GroupBox23.Location = new System.Drawing.Point(0, 48);
        this.GroupBox23.Name = "GroupBox23";
        this.GroupBox23.Size = new System.Drawing.Size(544, 48);
        this.GroupBox23.TabIndex = 160;
        this.GroupBox23.TabStop = false;
        //
        //CheckBox161
        //
        this.CheckBox161.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox161.Location = new System.Drawing.Point(392, 16);
        this.CheckBox161.Name = "CheckBox161";
        this.CheckBox161.Size = new System.Drawing.Size(40, 24);
        this.CheckBox161.TabIndex = 24;
        this.CheckBox161.Text = "Fri";
        this.CheckBox161.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox162
        //
        this.CheckBox162.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox162.Location = new System.Drawing.Point(192, 16);
        this.CheckBox162.Name = "CheckBox162";
        this.CheckBox162.Size = new System.Drawing.Size(40, 24);
        this.CheckBox162.TabIndex = 19;
        this.CheckBox162.Text = "Sun";
        this.CheckBox162.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox163
        //
        this.CheckBox163.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox163.Location = new System.Drawing.Point(232, 16);
        this.CheckBox163.Name = "CheckBox163";
        this.CheckBox163.Size = new System.Drawing.Size(40, 24);
        this.CheckBox163.TabIndex = 20;
        this.CheckBox163.Text = "Mon";
        this.CheckBox163.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox164
        //
        this.CheckBox164.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox164.Location = new System.Drawing.Point(272, 16);
        this.CheckBox164.Name = "CheckBox164";
        this.CheckBox164.Size = new System.Drawing.Size(40, 24);
        this.CheckBox164.TabIndex = 21;
        this.CheckBox164.Text = "Tue";
        this.CheckBox164.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox165
        //
        this.CheckBox165.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox165.Location = new System.Drawing.Point(312, 16);
        this.CheckBox165.Name = "CheckBox165";
        this.CheckBox165.Size = new System.Drawing.Size(40, 24);
        this.CheckBox165.TabIndex = 22;
        this.CheckBox165.Text = "Wed";
        this.CheckBox165.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox166
        //
        this.CheckBox166.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox166.Location = new System.Drawing.Point(352, 16);
        this.CheckBox166.Name = "CheckBox166";
        this.CheckBox166.Size = new System.Drawing.Size(40, 24);
        this.CheckBox166.TabIndex = 23;
        this.CheckBox166.Text = "Thu";
        this.CheckBox166.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox167
        //
        this.CheckBox167.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox167.Location = new System.Drawing.Point(432, 16);
        this.CheckBox167.Name = "CheckBox167";
        this.CheckBox167.Size = new System.Drawing.Size(40, 24);
        this.CheckBox167.TabIndex = 25;
        this.CheckBox167.Text = "Sat";
        this.CheckBox167.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox168
        //
        this.CheckBox168.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox168.Location = new System.Drawing.Point(472, 16);
        this.CheckBox168.Name = "CheckBox168";
        this.CheckBox168.Size = new System.Drawing.Size(56, 24);
        this.CheckBox168.TabIndex = 26;
        this.CheckBox168.Text = "Holidays";
        this.CheckBox168.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox169
        //
        this.CheckBox169.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox169.Location = new System.Drawing.Point(392, 16);
        this.CheckBox169.Name = "CheckBox169";
        this.CheckBox169.Size = new System.Drawing.Size(40, 24);
        this.CheckBox169.TabIndex = 24;
        this.CheckBox169.Text = "Fri";
        this.CheckBox169.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox170
        //
        this.CheckBox170.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox170.Location = new System.Drawing.Point(192, 16);
        this.CheckBox170.Name = "CheckBox170";
        this.CheckBox170.Size = new System.Drawing.Size(40, 24);
        this.CheckBox170.TabIndex = 19;
        this.CheckBox170.Text = "Sun";
        this.CheckBox170.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox171
        //
        this.CheckBox171.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox171.Location = new System.Drawing.Point(232, 16);
        this.CheckBox171.Name = "CheckBox171";
        this.CheckBox171.Size = new System.Drawing.Size(40, 24);
        this.CheckBox171.TabIndex = 20;
        this.CheckBox171.Text = "Mon";
        this.CheckBox171.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox172
        //
        this.CheckBox172.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox172.Location = new System.Drawing.Point(272, 16);
        this.CheckBox172.Name = "CheckBox172";
        this.CheckBox172.Size = new System.Drawing.Size(40, 24);
        this.CheckBox172.TabIndex = 21;
        this.CheckBox172.Text = "Tue";
        this.CheckBox172.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox173
        //
        this.CheckBox173.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox173.Location = new System.Drawing.Point(312, 16);
        this.CheckBox173.Name = "CheckBox173";
        this.CheckBox173.Size = new System.Drawing.Size(40, 24);
        this.CheckBox173.TabIndex = 22;
        this.CheckBox173.Text = "Wed";
        this.CheckBox173.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox174
        //
        this.CheckBox174.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox174.Location = new System.Drawing.Point(352, 16);
        this.CheckBox174.Name = "CheckBox174";
        this.CheckBox174.Size = new System.Drawing.Size(40, 24);
        this.CheckBox174.TabIndex = 23;
        this.CheckBox174.Text = "Thu";
        this.CheckBox174.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox175
        //
        this.CheckBox175.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox175.Location = new System.Drawing.Point(432, 16);
        this.CheckBox175.Name = "CheckBox175";
        this.CheckBox175.Size = new System.Drawing.Size(40, 24);
        this.CheckBox175.TabIndex = 25;
        this.CheckBox175.Text = "Sat";
        this.CheckBox175.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox176
        //
        this.CheckBox176.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox176.Location = new System.Drawing.Point(472, 16);
        this.CheckBox176.Name = "CheckBox176";
        this.CheckBox176.Size = new System.Drawing.Size(56, 24);
        this.CheckBox176.TabIndex = 26;
        this.CheckBox176.Text = "Holidays";
        this.CheckBox176.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //_End5
        //
        this._End5.Location = new System.Drawing.Point(152, 264);
        this._End5.MaxLength = 4;
        this._End5.Name = "_End5";
        this._End5.Size = new System.Drawing.Size(48, 20);
        this._End5.TabIndex = 204;
        //
        //_Start5
        //
        this._Start5.Location = new System.Drawing.Point(88, 264);
        this._Start5.MaxLength = 4;
        this._Start5.Name = "_Start5";
        this._Start5.Size = new System.Drawing.Size(48, 20);
        this._Start5.TabIndex = 203;
        //
        //Label7
        //
        this.Label7.Location = new System.Drawing.Point(24, 264);
        this.Label7.Name = "Label7";
        this.Label7.Size = new System.Drawing.Size(56, 24);
        this.Label7.TabIndex = 205;
        this.Label7.Text = "Interval 5:";
        this.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //GroupBox12
        //
        this.GroupBox12.Controls.Add(this.TextBox14);
        this.GroupBox12.Controls.Add(this.TextBox15);
        this.GroupBox12.Controls.Add(this.Label8);
        this.GroupBox12.Controls.Add(this.GroupBox13);
        this.GroupBox12.Controls.Add(this.GroupBox17);
        this.GroupBox12.Controls.Add(this.CheckBox121);
        this.GroupBox12.Controls.Add(this.CheckBox122);
        this.GroupBox12.Controls.Add(this.CheckBox123);
        this.GroupBox12.Controls.Add(this.CheckBox124);
        this.GroupBox12.Controls.Add(this.CheckBox125);
        this.GroupBox12.Controls.Add(this.CheckBox126);
        this.GroupBox12.Controls.Add(this.CheckBox127);
        this.GroupBox12.Controls.Add(this.CheckBox128);
        this.GroupBox12.Location = new System.Drawing.Point(16, 248);
        this.GroupBox12.Name = "GroupBox12";
        this.GroupBox12.Size = new System.Drawing.Size(544, 48);
        this.GroupBox12.TabIndex = 206;
        this.GroupBox12.TabStop = false;
        //
        //TextBox14
        //
        this.TextBox14.Location = new System.Drawing.Point(136, 16);
        this.TextBox14.Name = "TextBox14";
        this.TextBox14.Size = new System.Drawing.Size(48, 20);
        this.TextBox14.TabIndex = 162;
        //
        //TextBox15
        //
        this.TextBox15.Location = new System.Drawing.Point(72, 16);
        this.TextBox15.Name = "TextBox15";
        this.TextBox15.Size = new System.Drawing.Size(48, 20);
        this.TextBox15.TabIndex = 161;
        //
        //Label8
        //
        this.Label8.Location = new System.Drawing.Point(8, 16);
        this.Label8.Name = "Label8";
        this.Label8.Size = new System.Drawing.Size(56, 24);
        this.Label8.TabIndex = 163;
        this.Label8.Text = "Interval 1:";
        this.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //GroupBox13
        //
        this.GroupBox13.Controls.Add(this.TextBox16);
        this.GroupBox13.Controls.Add(this.TextBox17);
        this.GroupBox13.Controls.Add(this.Label9);
        this.GroupBox13.Controls.Add(this.GroupBox14);
        this.GroupBox13.Controls.Add(this.GroupBox16);
        this.GroupBox13.Controls.Add(this.CheckBox105);
        this.GroupBox13.Controls.Add(this.CheckBox106);
        this.GroupBox13.Controls.Add(this.CheckBox107);
        this.GroupBox13.Controls.Add(this.CheckBox108);
        this.GroupBox13.Controls.Add(this.CheckBox109);
        this.GroupBox13.Controls.Add(this.CheckBox110);
        this.GroupBox13.Controls.Add(this.CheckBox111);
        this.GroupBox13.Controls.Add(this.CheckBox112);
        this.GroupBox13.Location = new System.Drawing.Point(0, 0);
        this.GroupBox13.Name = "GroupBox13";
        this.GroupBox13.Size = new System.Drawing.Size(544, 48);
        this.GroupBox13.TabIndex = 164;
        this.GroupBox13.TabStop = false;
        //
        //TextBox16
        //
        this.TextBox16.Location = new System.Drawing.Point(136, 16);
        this.TextBox16.Name = "TextBox16";
        this.TextBox16.Size = new System.Drawing.Size(48, 20);
        this.TextBox16.TabIndex = 162;
        //
        //TextBox17
        //
        this.TextBox17.Location = new System.Drawing.Point(72, 16);
        this.TextBox17.Name = "TextBox17";
        this.TextBox17.Size = new System.Drawing.Size(48, 20);
        this.TextBox17.TabIndex = 161;
        //
        //Label9
        //
        this.Label9.Location = new System.Drawing.Point(8, 16);
        this.Label9.Name = "Label9";
        this.Label9.Size = new System.Drawing.Size(56, 24);
        this.Label9.TabIndex = 163;
        this.Label9.Text = "Interval 1:";
        this.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //GroupBox14
        //
        this.GroupBox14.Controls.Add(this.GroupBox15);
        this.GroupBox14.Controls.Add(this._Fri5);
        this.GroupBox14.Controls.Add(this._Sun5);
        this.GroupBox14.Controls.Add(this._Mon5);
        this.GroupBox14.Controls.Add(this._Tue5);
        this.GroupBox14.Controls.Add(this._Wed5);
        this.GroupBox14.Controls.Add(this._Thu5);
        this.GroupBox14.Controls.Add(this._Sat5);
        this.GroupBox14.Controls.Add(this._Hol5);
        this.GroupBox14.Location = new System.Drawing.Point(0, 0);
        this.GroupBox14.Name = "GroupBox14";
        this.GroupBox14.Size = new System.Drawing.Size(544, 48);
        this.GroupBox14.TabIndex = 164;
        this.GroupBox14.TabStop = false;
        //
        //GroupBox15
        //
        this.GroupBox15.Controls.Add(this.CheckBox81);
        this.GroupBox15.Controls.Add(this.CheckBox82);
        this.GroupBox15.Controls.Add(this.CheckBox83);
        this.GroupBox15.Controls.Add(this.CheckBox84);
        this.GroupBox15.Controls.Add(this.CheckBox85);
        this.GroupBox15.Controls.Add(this.CheckBox86);
        this.GroupBox15.Controls.Add(this.CheckBox87);
        this.GroupBox15.Controls.Add(this.CheckBox88);
        this.GroupBox15.Location = new System.Drawing.Point(0, 48);
        this.GroupBox15.Name = "GroupBox15";
        this.GroupBox15.Size = new System.Drawing.Size(544, 48);
        this.GroupBox15.TabIndex = 160;
        this.GroupBox15.TabStop = false;
        //
        //CheckBox81
        //
        this.CheckBox81.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox81.Location = new System.Drawing.Point(392, 16);
        this.CheckBox81.Name = "CheckBox81";
        this.CheckBox81.Size = new System.Drawing.Size(40, 24);
        this.CheckBox81.TabIndex = 24;
        this.CheckBox81.Text = "Fri";
        this.CheckBox81.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox82
        //
        this.CheckBox82.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox82.Location = new System.Drawing.Point(192, 16);
        this.CheckBox82.Name = "CheckBox82";
        this.CheckBox82.Size = new System.Drawing.Size(40, 24);
        this.CheckBox82.TabIndex = 19;
        this.CheckBox82.Text = "Sun";
        this.CheckBox82.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox83
        //
        this.CheckBox83.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox83.Location = new System.Drawing.Point(232, 16);
        this.CheckBox83.Name = "CheckBox83";
        this.CheckBox83.Size = new System.Drawing.Size(40, 24);
        this.CheckBox83.TabIndex = 20;
        this.CheckBox83.Text = "Mon";
        this.CheckBox83.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox84
        //
        this.CheckBox84.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox84.Location = new System.Drawing.Point(272, 16);
        this.CheckBox84.Name = "CheckBox84";
        this.CheckBox84.Size = new System.Drawing.Size(40, 24);
        this.CheckBox84.TabIndex = 21;
        this.CheckBox84.Text = "Tue";
        this.CheckBox84.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox85
        //
        this.CheckBox85.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox85.Location = new System.Drawing.Point(312, 16);
        this.CheckBox85.Name = "CheckBox85";
        this.CheckBox85.Size = new System.Drawing.Size(40, 24);
        this.CheckBox85.TabIndex = 22;
        this.CheckBox85.Text = "Wed";
        this.CheckBox85.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox86
        //
        this.CheckBox86.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox86.Location = new System.Drawing.Point(352, 16);
        this.CheckBox86.Name = "CheckBox86";
        this.CheckBox86.Size = new System.Drawing.Size(40, 24);
        this.CheckBox86.TabIndex = 23;
        this.CheckBox86.Text = "Thu";
        this.CheckBox86.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox87
        //
        this.CheckBox87.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox87.Location = new System.Drawing.Point(432, 16);
        this.CheckBox87.Name = "CheckBox87";
        this.CheckBox87.Size = new System.Drawing.Size(40, 24);
        this.CheckBox87.TabIndex = 25;
        this.CheckBox87.Text = "Sat";
        this.CheckBox87.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox88
        //
        this.CheckBox88.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox88.Location = new System.Drawing.Point(472, 16);
        this.CheckBox88.Name = "CheckBox88";
        this.CheckBox88.Size = new System.Drawing.Size(56, 24);
        this.CheckBox88.TabIndex = 26;
        this.CheckBox88.Text = "Holidays";
        this.CheckBox88.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //_Fri5
        //
        this._Fri5.Appearance = System.Windows.Forms.Appearance.Button;
        this._Fri5.BackColor = System.Drawing.Color.Red;
        this._Fri5.ForeColor = System.Drawing.Color.White;
        this._Fri5.Location = new System.Drawing.Point(392, 16);
        this._Fri5.Name = "_Fri5";
        this._Fri5.Size = new System.Drawing.Size(40, 24);
        this._Fri5.TabIndex = 24;
        this._Fri5.Text = "Fri";
        this._Fri5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        this._Fri5.UseVisualStyleBackColor = false;
        //
        //_Sun5
        //
        this._Sun5.Appearance = System.Windows.Forms.Appearance.Button;
        this._Sun5.BackColor = System.Drawing.Color.Red;
        this._Sun5.ForeColor = System.Drawing.Color.White;
        this._Sun5.Location = new System.Drawing.Point(192, 16);
        this._Sun5.Name = "_Sun5";
        this._Sun5.Size = new System.Drawing.Size(40, 24);
        this._Sun5.TabIndex = 19;
        this._Sun5.Text = "Sun";
        this._Sun5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        this._Sun5.UseVisualStyleBackColor = false;
        //
        //_Mon5
        //
        this._Mon5.Appearance = System.Windows.Forms.Appearance.Button;
        this._Mon5.BackColor = System.Drawing.Color.Red;
        this._Mon5.ForeColor = System.Drawing.Color.White;
        this._Mon5.Location = new System.Drawing.Point(232, 16);
        this._Mon5.Name = "_Mon5";
        this._Mon5.Size = new System.Drawing.Size(40, 24);
        this._Mon5.TabIndex = 20;
        this._Mon5.Text = "Mon";
        this._Mon5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        this._Mon5.UseVisualStyleBackColor = false;
        //
        //_Tue5
        //
        this._Tue5.Appearance = System.Windows.Forms.Appearance.Button;
        this._Tue5.BackColor = System.Drawing.Color.Red;
        this._Tue5.ForeColor = System.Drawing.Color.White;
        this._Tue5.Location = new System.Drawing.Point(272, 16);
        this._Tue5.Name = "_Tue5";
        this._Tue5.Size = new System.Drawing.Size(40, 24);
        this._Tue5.TabIndex = 21;
        this._Tue5.Text = "Tue";
        this._Tue5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        this._Tue5.UseVisualStyleBackColor = false;
        //
        //_Wed5
        //
        this._Wed5.Appearance = System.Windows.Forms.Appearance.Button;
        this._Wed5.BackColor = System.Drawing.Color.Red;
        this._Wed5.ForeColor = System.Drawing.Color.White;
        this._Wed5.Location = new System.Drawing.Point(312, 16);
        this._Wed5.Name = "_Wed5";
        this._Wed5.Size = new System.Drawing.Size(40, 24);
        this._Wed5.TabIndex = 22;
        this._Wed5.Text = "Wed";
        this._Wed5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        this._Wed5.UseVisualStyleBackColor = false;
        //
        //_Thu5
        //
        this._Thu5.Appearance = System.Windows.Forms.Appearance.Button;
        this._Thu5.BackColor = System.Drawing.Color.Red;
        this._Thu5.ForeColor = System.Drawing.Color.White;
        this._Thu5.Location = new System.Drawing.Point(352, 16);
        this._Thu5.Name = "_Thu5";
        this._Thu5.Size = new System.Drawing.Size(40, 24);
        this._Thu5.TabIndex = 23;
        this._Thu5.Text = "Thu";
        this._Thu5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        this._Thu5.UseVisualStyleBackColor = false;
        //
        //_Sat5
        //
        this._Sat5.Appearance = System.Windows.Forms.Appearance.Button;
        this._Sat5.BackColor = System.Drawing.Color.Red;
        this._Sat5.ForeColor = System.Drawing.Color.White;
        this._Sat5.Location = new System.Drawing.Point(432, 16);
        this._Sat5.Name = "_Sat5";
        this._Sat5.Size = new System.Drawing.Size(40, 24);
        this._Sat5.TabIndex = 25;
        this._Sat5.Text = "Sat";
        this._Sat5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        this._Sat5.UseVisualStyleBackColor = false;
        //
        //_Hol5
        //
        this._Hol5.Appearance = System.Windows.Forms.Appearance.Button;
        this._Hol5.BackColor = System.Drawing.Color.Red;
        this._Hol5.ForeColor = System.Drawing.Color.White;
        this._Hol5.Location = new System.Drawing.Point(472, 16);
        this._Hol5.Name = "_Hol5";
        this._Hol5.Size = new System.Drawing.Size(64, 24);
        this._Hol5.TabIndex = 26;
        this._Hol5.Text = "Holidays";
        this._Hol5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        this._Hol5.UseVisualStyleBackColor = false;
        //
        //GroupBox16
        //
        this.GroupBox16.Controls.Add(this.CheckBox97);
        this.GroupBox16.Controls.Add(this.CheckBox98);
        this.GroupBox16.Controls.Add(this.CheckBox99);
        this.GroupBox16.Controls.Add(this.CheckBox100);
        this.GroupBox16.Controls.Add(this.CheckBox101);
        this.GroupBox16.Controls.Add(this.CheckBox102);
        this.GroupBox16.Controls.Add(this.CheckBox103);
        this.GroupBox16.Controls.Add(this.CheckBox104);
        this.GroupBox16.Location = new System.Drawing.Point(0, 48);
        this.GroupBox16.Name = "GroupBox16";
        this.GroupBox16.Size = new System.Drawing.Size(544, 48);
        this.GroupBox16.TabIndex = 160;
        this.GroupBox16.TabStop = false;
        //
        //CheckBox97
        //
        this.CheckBox97.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox97.Location = new System.Drawing.Point(392, 16);
        this.CheckBox97.Name = "CheckBox97";
        this.CheckBox97.Size = new System.Drawing.Size(40, 24);
        this.CheckBox97.TabIndex = 24;
        this.CheckBox97.Text = "Fri";
        this.CheckBox97.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox98
        //
        this.CheckBox98.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox98.Location = new System.Drawing.Point(192, 16);
        this.CheckBox98.Name = "CheckBox98";
        this.CheckBox98.Size = new System.Drawing.Size(40, 24);
        this.CheckBox98.TabIndex = 19;
        this.CheckBox98.Text = "Sun";
        this.CheckBox98.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox99
        //
        this.CheckBox99.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox99.Location = new System.Drawing.Point(232, 16);
        this.CheckBox99.Name = "CheckBox99";
        this.CheckBox99.Size = new System.Drawing.Size(40, 24);
        this.CheckBox99.TabIndex = 20;
        this.CheckBox99.Text = "Mon";
        this.CheckBox99.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox100
        //
        this.CheckBox100.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox100.Location = new System.Drawing.Point(272, 16);
        this.CheckBox100.Name = "CheckBox100";
        this.CheckBox100.Size = new System.Drawing.Size(40, 24);
        this.CheckBox100.TabIndex = 21;
        this.CheckBox100.Text = "Tue";
        this.CheckBox100.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox101
        //
        this.CheckBox101.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox101.Location = new System.Drawing.Point(312, 16);
        this.CheckBox101.Name = "CheckBox101";
        this.CheckBox101.Size = new System.Drawing.Size(40, 24);
        this.CheckBox101.TabIndex = 22;
        this.CheckBox101.Text = "Wed";
        this.CheckBox101.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox102
        //
        this.CheckBox102.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox102.Location = new System.Drawing.Point(352, 16);
        this.CheckBox102.Name = "CheckBox102";
        this.CheckBox102.Size = new System.Drawing.Size(40, 24);
        this.CheckBox102.TabIndex = 23;
        this.CheckBox102.Text = "Thu";
        this.CheckBox102.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox103
        //
        this.CheckBox103.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox103.Location = new System.Drawing.Point(432, 16);
        this.CheckBox103.Name = "CheckBox103";
        this.CheckBox103.Size = new System.Drawing.Size(40, 24);
        this.CheckBox103.TabIndex = 25;
        this.CheckBox103.Text = "Sat";
        this.CheckBox103.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox104
        //
        this.CheckBox104.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox104.Location = new System.Drawing.Point(472, 16);
        this.CheckBox104.Name = "CheckBox104";
        this.CheckBox104.Size = new System.Drawing.Size(56, 24);
        this.CheckBox104.TabIndex = 26;
        this.CheckBox104.Text = "Holidays";
        this.CheckBox104.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox105
        //
        this.CheckBox105.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox105.Location = new System.Drawing.Point(392, 16);
        this.CheckBox105.Name = "CheckBox105";
        this.CheckBox105.Size = new System.Drawing.Size(40, 24);
        this.CheckBox105.TabIndex = 24;
        this.CheckBox105.Text = "Fri";
        this.CheckBox105.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox106
        //
        this.CheckBox106.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox106.Location = new System.Drawing.Point(192, 16);
        this.CheckBox106.Name = "CheckBox106";
        this.CheckBox106.Size = new System.Drawing.Size(40, 24);
        this.CheckBox106.TabIndex = 19;
        this.CheckBox106.Text = "Sun";
        this.CheckBox106.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox107
        //
        this.CheckBox107.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox107.Location = new System.Drawing.Point(232, 16);
        this.CheckBox107.Name = "CheckBox107";
        this.CheckBox107.Size = new System.Drawing.Size(40, 24);
        this.CheckBox107.TabIndex = 20;
        this.CheckBox107.Text = "Mon";
        this.CheckBox107.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox108
        //
        this.CheckBox108.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox108.Location = new System.Drawing.Point(272, 16);
        this.CheckBox108.Name = "CheckBox108";
        this.CheckBox108.Size = new System.Drawing.Size(40, 24);
        this.CheckBox108.TabIndex = 21;
        this.CheckBox108.Text = "Tue";
        this.CheckBox108.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox109
        //
        this.CheckBox109.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox109.Location = new System.Drawing.Point(312, 16);
        this.CheckBox109.Name = "CheckBox109";
        this.CheckBox109.Size = new System.Drawing.Size(40, 24);
        this.CheckBox109.TabIndex = 22;
        this.CheckBox109.Text = "Wed";
        this.CheckBox109.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox110
        //
        this.CheckBox110.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox110.Location = new System.Drawing.Point(352, 16);
        this.CheckBox110.Name = "CheckBox110";
        this.CheckBox110.Size = new System.Drawing.Size(40, 24);
        this.CheckBox110.TabIndex = 23;
        this.CheckBox110.Text = "Thu";
        this.CheckBox110.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox111
        //
        this.CheckBox111.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox111.Location = new System.Drawing.Point(432, 16);
        this.CheckBox111.Name = "CheckBox111";
        this.CheckBox111.Size = new System.Drawing.Size(40, 24);
        this.CheckBox111.TabIndex = 25;
        this.CheckBox111.Text = "Sat";
        this.CheckBox111.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox112
        //
        this.CheckBox112.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox112.Location = new System.Drawing.Point(472, 16);
        this.CheckBox112.Name = "CheckBox112";
        this.CheckBox112.Size = new System.Drawing.Size(56, 24);
        this.CheckBox112.TabIndex = 26;
        this.CheckBox112.Text = "Holidays";
        this.CheckBox112.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //GroupBox17
        //
        this.GroupBox17.Controls.Add(this.CheckBox113);
        this.GroupBox17.Controls.Add(this.CheckBox114);
        this.GroupBox17.Controls.Add(this.CheckBox115);
        this.GroupBox17.Controls.Add(this.CheckBox116);
        this.GroupBox17.Controls.Add(this.CheckBox117);
        this.GroupBox17.Controls.Add(this.CheckBox118);
        this.GroupBox17.Controls.Add(this.CheckBox119);
        this.GroupBox17.Controls.Add(this.CheckBox120);
        this.GroupBox17.Location = new System.Drawing.Point(0, 48);
        this.GroupBox17.Name = "GroupBox17";
        this.GroupBox17.Size = new System.Drawing.Size(544, 48);
        this.GroupBox17.TabIndex = 160;
        this.GroupBox17.TabStop = false;
        //
        //CheckBox113
        //
        this.CheckBox113.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox113.Location = new System.Drawing.Point(392, 16);
        this.CheckBox113.Name = "CheckBox113";
        this.CheckBox113.Size = new System.Drawing.Size(40, 24);
        this.CheckBox113.TabIndex = 24;
        this.CheckBox113.Text = "Fri";
        this.CheckBox113.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox114
        //
        this.CheckBox114.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox114.Location = new System.Drawing.Point(192, 16);
        this.CheckBox114.Name = "CheckBox114";
        this.CheckBox114.Size = new System.Drawing.Size(40, 24);
        this.CheckBox114.TabIndex = 19;
        this.CheckBox114.Text = "Sun";
        this.CheckBox114.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox115
        //
        this.CheckBox115.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox115.Location = new System.Drawing.Point(232, 16);
        this.CheckBox115.Name = "CheckBox115";
        this.CheckBox115.Size = new System.Drawing.Size(40, 24);
        this.CheckBox115.TabIndex = 20;
        this.CheckBox115.Text = "Mon";
        this.CheckBox115.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox116
        //
        this.CheckBox116.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox116.Location = new System.Drawing.Point(272, 16);
        this.CheckBox116.Name = "CheckBox116";
        this.CheckBox116.Size = new System.Drawing.Size(40, 24);
        this.CheckBox116.TabIndex = 21;
        this.CheckBox116.Text = "Tue";
        this.CheckBox116.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox117
        //
        this.CheckBox117.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox117.Location = new System.Drawing.Point(312, 16);
        this.CheckBox117.Name = "CheckBox117";
        this.CheckBox117.Size = new System.Drawing.Size(40, 24);
        this.CheckBox117.TabIndex = 22;
        this.CheckBox117.Text = "Wed";
        this.CheckBox117.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox118
        //
        this.CheckBox118.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox118.Location = new System.Drawing.Point(352, 16);
        this.CheckBox118.Name = "CheckBox118";
        this.CheckBox118.Size = new System.Drawing.Size(40, 24);
        this.CheckBox118.TabIndex = 23;
        this.CheckBox118.Text = "Thu";
        this.CheckBox118.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox119
        //
        this.CheckBox119.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox119.Location = new System.Drawing.Point(432, 16);
        this.CheckBox119.Name = "CheckBox119";
        this.CheckBox119.Size = new System.Drawing.Size(40, 24);
        this.CheckBox119.TabIndex = 25;
        this.CheckBox119.Text = "Sat";
        this.CheckBox119.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox120
        //
        this.CheckBox120.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox120.Location = new System.Drawing.Point(472, 16);
        this.CheckBox120.Name = "CheckBox120";
        this.CheckBox120.Size = new System.Drawing.Size(56, 24);
        this.CheckBox120.TabIndex = 26;
        this.CheckBox120.Text = "Holidays";
        this.CheckBox120.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox121
        //
        this.CheckBox121.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox121.Location = new System.Drawing.Point(392, 16);
        this.CheckBox121.Name = "CheckBox121";
        this.CheckBox121.Size = new System.Drawing.Size(40, 24);
        this.CheckBox121.TabIndex = 24;
        this.CheckBox121.Text = "Fri";
        this.CheckBox121.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox122
        //
        this.CheckBox122.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox122.Location = new System.Drawing.Point(192, 16);
        this.CheckBox122.Name = "CheckBox122";
        this.CheckBox122.Size = new System.Drawing.Size(40, 24);
        this.CheckBox122.TabIndex = 19;
        this.CheckBox122.Text = "Sun";
        this.CheckBox122.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox123
        //
        this.CheckBox123.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox123.Location = new System.Drawing.Point(232, 16);
        this.CheckBox123.Name = "CheckBox123";
        this.CheckBox123.Size = new System.Drawing.Size(40, 24);
        this.CheckBox123.TabIndex = 20;
        this.CheckBox123.Text = "Mon";
        this.CheckBox123.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox124
        //
        this.CheckBox124.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox124.Location = new System.Drawing.Point(272, 16);
        this.CheckBox124.Name = "CheckBox124";
        this.CheckBox124.Size = new System.Drawing.Size(40, 24);
        this.CheckBox124.TabIndex = 21;
        this.CheckBox124.Text = "Tue";
        this.CheckBox124.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox125
        //
        this.CheckBox125.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox125.Location = new System.Drawing.Point(312, 16);
        this.CheckBox125.Name = "CheckBox125";
        this.CheckBox125.Size = new System.Drawing.Size(40, 24);
        this.CheckBox125.TabIndex = 22;
        this.CheckBox125.Text = "Wed";
        this.CheckBox125.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox126
        //
        this.CheckBox126.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox126.Location = new System.Drawing.Point(352, 16);
        this.CheckBox126.Name = "CheckBox126";
        this.CheckBox126.Size = new System.Drawing.Size(40, 24);
        this.CheckBox126.TabIndex = 23;
        this.CheckBox126.Text = "Thu";
        this.CheckBox126.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox127
        //
        this.CheckBox127.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox127.Location = new System.Drawing.Point(432, 16);
        this.CheckBox127.Name = "CheckBox127";
        this.CheckBox127.Size = new System.Drawing.Size(40, 24);
        this.CheckBox127.TabIndex = 25;
        this.CheckBox127.Text = "Sat";
        this.CheckBox127.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //CheckBox128
        //
        this.CheckBox128.Appearance = System.Windows.Forms.Appearance.Button;
        this.CheckBox128.Location = new System.Drawing.Point(472, 16);
        this.CheckBox128.Name = "CheckBox128";
        this.CheckBox128.Size = new System.Drawing.Size(56, 24);
        this.CheckBox128.TabIndex = 26;
        this.CheckBox128.Text = "Holidays";
        this.CheckBox128.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //_End6
        //
        this._End6.Location = new System.Drawing.Point(152, 304);
        this._End6.MaxLength = 4;
        this._End6.Name = "_End6";
        this._End6.Size = new System.Drawing.Size(48, 20);
        this._End6.TabIndex = 200;
        //
        //_Start6
        //
        this._Start6.Location = new System.Drawing.Point(88, 304);
        this._Start6.MaxLength = 4;
        this._Start6.Name = "_Start6";
        this._Start6.Size = new System.Drawing.Size(48, 20);
        this._Start6.TabIndex = 199;
        //
        //Label3
        //
        this.Label3.Location = new System.Drawing.Point(24, 304);
        this.Label3.Name = "Label3";
        this.Label3.Size = new System.Drawing.Size(56, 24);
        this.Label3.TabIndex = 201;
        this.Label3.Text = "Interval 6:";
        this.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //GroupBox6
        //
        this.GroupBox6.Controls.Add(this.TextBox8);
        this.GroupBox6.Controls.Add(this.TextBox9);
        this.GroupBox6.Controls.Add(this.Label4);
        this.GroupBox6.Controls.Add(this.GroupBox8);
        this.GroupBox6.Controls.Add(this.GroupBox7);
        this.GroupBox6.Controls.Add(this.CheckBox41);
        this.GroupBox6.Controls.Add(this.CheckBox42);
        this.GroupBox6.Controls.Add(this.CheckBox43);
        this.GroupBox6.Controls.Add(this.CheckBox44);
        this.GroupBox6.Controls.Add(this.CheckBox45);
        this.GroupBox6.Controls.Add(this.CheckBox46);
        this.GroupBox6.Controls.Add(this.CheckBox47);
        this.GroupBox6.Controls.Add(this.CheckBox48);
        this.GroupBox6.Location = new System.Drawing.Point(16, 288);
        this.GroupBox6.Name = "GroupBox6";
        this.GroupBox6.Size = new System.Drawing.Size(544, 48);
        this.GroupBox6.TabIndex = 202;
        this.GroupBox6.TabStop = false;
        //
        //TextBox8
        //
        this.TextBox8.Location = new System.Drawing.Point(136, 16);
        this.TextBox8.Name = "TextBox8";
        this.TextBox8.Size = new System.Drawing.Size(48, 20);
        this.TextBox8.TabIndex = 162;
        //
        //TextBox9
        //
        this.TextBox9.Location = new System.Drawing.Point(72, 16);
        this.TextBox9.Name = "TextBox9";
        this.TextBox9.Size = new System.Drawing.Size(48, 20);
        this.TextBox9.TabIndex = 161;
        //
        //Label4
        //
        this.Label4.Location = new System.Drawing.Point(8, 16);
        this.Label4.Name = "Label4";
        this.Label4.Size = new System.Drawing.Size(56, 24);
        this.Label4.TabIndex = 163;
        this.Label4.Text = "Interval 1:";
        this.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //GroupBox8
        //
        this.GroupBox8.Controls.Add(this.TextBox10);
        this.GroupBox8.Controls.Add(this.TextBox11);
        this.GroupBox8.Controls.Add(this.Label5);
        this.GroupBox8.Controls.Add(this.GroupBox10);
        this.GroupBox8.Controls.Add(this.GroupBox9);
        this.GroupBox8.Controls.Add(this.CheckBox57);
        this.GroupBox8.Controls.Add(this.CheckBox58);
        this.GroupBox8.Controls.Add(this.CheckBox59);
        this.GroupBox8.Controls.Add(this.CheckBox60);
        this.GroupBox8.Controls.Add(this.CheckBox61);
        this.GroupBox8.Controls.Add(this.CheckBox62);
        this.GroupBox8.Controls.Add(this.CheckBox63);
        this.GroupBox8.Controls.Add(this.CheckBox64);
        this.GroupBox8.Location = new System.Drawing.Point(0, 0);
        this.GroupBox8.Name = "GroupBox8";
        this.GroupBox8.Size = new System.Drawing.Size(544, 48);
        this.GroupBox8.TabIndex = 164;
        this.GroupBox8.TabStop = false;
        //
        //TextBox10
        //
        this.TextBox10.Location = new System.Drawing.Point(136, 16);
        this.TextBox10.Name = "TextBox10";
        this.TextBox10.Size = new System.Drawing.Size(48, 20);
        this.TextBox10.TabIndex = 162;
        //
        //TextBox11
        //
        this.TextBox11.Location = new System.Drawing.Point(72, 16);
        this.TextBox11.Name = "TextBox11";
        this.TextBox11.Size = new System.Drawing.Size(48, 20);
        this.TextBox11.TabIndex = 161;
        //
        //Label5
        //
        this.Label5.Location = new System.Drawing.Point(8, 16);
        this.Label5.Name = "Label5";
        this.Label5.Size = new System.Drawing.Size(56, 24);
        this.Label5.TabIndex = 163;
        this.Label5.Text = "Interval 1:";
        this.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
        //
        //GroupBox10
        //
        this.GroupBox10.Controls.Add(this.GroupBox11);
        this.GroupBox10.Controls.Add(this._Fri6);
        this.GroupBox10.Controls.Add(this._Sun6);
        this.GroupBox10.Controls.Add(this._Mon6);
        this.GroupBox10.Controls.Add(this._Tue6);
        this.GroupBox10.Controls.Add(this._Wed6);
        this.GroupBox10.Controls.Add(this._Thu6);
        this.GroupBox10.Controls.Add(this._Sat6);
        this.GroupBox10.Controls.Add(this._Hol6);
        this.GroupBox10.Location = new System.Drawing.Point(0, 0);
        this.GroupBox10.Name = "GroupBox10";
        this.GroupBox10.Size = new System.Drawing.Size(544, 48);
        this.GroupBox10.TabIndex = 164;
        this.GroupBox10.TabStop = false;
    }
}
}
