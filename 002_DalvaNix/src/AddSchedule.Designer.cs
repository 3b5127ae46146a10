using System.Diagnostics;
using System.Runtime.CompilerServices;

namespace DalvaNix
{
    public partial class AddSchedule : global::System.Windows.Forms.Form
    {

        [DebuggerStepThrough]
        private void InitializeComponentPart4()
        {
            var resources = new System.ComponentModel.ComponentResourceManager(typeof(DalvaNix.AddSchedule));
            GroupBox11.Controls.Add(CheckBox65);
            GroupBox11.Controls.Add(CheckBox66);
            GroupBox11.Controls.Add(CheckBox67);
            GroupBox11.Controls.Add(CheckBox68);
            GroupBox11.Controls.Add(CheckBox69);
            GroupBox11.Controls.Add(CheckBox70);
            GroupBox11.Controls.Add(CheckBox71);
            GroupBox11.Controls.Add(CheckBox72);
            GroupBox11.Location = new System.Drawing.Point(0, 48);
            GroupBox11.Name = "GroupBox11";
            GroupBox11.Size = new System.Drawing.Size(544, 48);
            GroupBox11.TabIndex = 160;
            GroupBox11.TabStop = false;
            // 
            // CheckBox65
            // 
            CheckBox65.Appearance = System.Windows.Forms.Appearance.Button;
            CheckBox65.Location = new System.Drawing.Point(392, 16);
            CheckBox65.Name = "CheckBox65";
            CheckBox65.Size = new System.Drawing.Size(40, 24);
            CheckBox65.TabIndex = 24;
            CheckBox65.Text = "Fri";
            CheckBox65.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox66
            // 
            CheckBox66.Appearance = System.Windows.Forms.Appearance.Button;
            CheckBox66.Location = new System.Drawing.Point(192, 16);
            CheckBox66.Name = "CheckBox66";
            CheckBox66.Size = new System.Drawing.Size(40, 24);
            CheckBox66.TabIndex = 19;
            CheckBox66.Text = "Sun";
            CheckBox66.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox67
            // 
            CheckBox67.Appearance = System.Windows.Forms.Appearance.Button;
            CheckBox67.Location = new System.Drawing.Point(232, 16);
            CheckBox67.Name = "CheckBox67";
            CheckBox67.Size = new System.Drawing.Size(40, 24);
            CheckBox67.TabIndex = 20;
            CheckBox67.Text = "Mon";
            CheckBox67.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox68
            // 
            CheckBox68.Appearance = System.Windows.Forms.Appearance.Button;
            CheckBox68.Location = new System.Drawing.Point(272, 16);
            CheckBox68.Name = "CheckBox68";
            CheckBox68.Size = new System.Drawing.Size(40, 24);
            CheckBox68.TabIndex = 21;
            CheckBox68.Text = "Tue";
            CheckBox68.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox69
            // 
            CheckBox69.Appearance = System.Windows.Forms.Appearance.Button;
            CheckBox69.Location = new System.Drawing.Point(312, 16);
            CheckBox69.Name = "CheckBox69";
            CheckBox69.Size = new System.Drawing.Size(40, 24);
            CheckBox69.TabIndex = 22;
            CheckBox69.Text = "Wed";
            CheckBox69.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox70
            // 
            CheckBox70.Appearance = System.Windows.Forms.Appearance.Button;
            CheckBox70.Location = new System.Drawing.Point(352, 16);
            CheckBox70.Name = "CheckBox70";
            CheckBox70.Size = new System.Drawing.Size(40, 24);
            CheckBox70.TabIndex = 23;
            CheckBox70.Text = "Thu";
            CheckBox70.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox71
            // 
            CheckBox71.Appearance = System.Windows.Forms.Appearance.Button;
            CheckBox71.Location = new System.Drawing.Point(432, 16);
            CheckBox71.Name = "CheckBox71";
            CheckBox71.Size = new System.Drawing.Size(40, 24);
            CheckBox71.TabIndex = 25;
            CheckBox71.Text = "Sat";
            CheckBox71.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox72
            // 
            CheckBox72.Appearance = System.Windows.Forms.Appearance.Button;
            CheckBox72.Location = new System.Drawing.Point(472, 16);
            CheckBox72.Name = "CheckBox72";
            CheckBox72.Size = new System.Drawing.Size(56, 24);
            CheckBox72.TabIndex = 26;
            CheckBox72.Text = "Holidays";
            CheckBox72.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // _Fri6
            // 
            _Fri6.Appearance = System.Windows.Forms.Appearance.Button;
            _Fri6.BackColor = System.Drawing.Color.Red;
            _Fri6.ForeColor = System.Drawing.Color.White;
            _Fri6.Location = new System.Drawing.Point(392, 16);
            _Fri6.Name = "_Fri6";
            _Fri6.Size = new System.Drawing.Size(40, 24);
            _Fri6.TabIndex = 24;
            _Fri6.Text = "Fri";
            _Fri6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            _Fri6.UseVisualStyleBackColor = false;
            // 
            // _Sun6
            // 
            _Sun6.Appearance = System.Windows.Forms.Appearance.Button;
            _Sun6.BackColor = System.Drawing.Color.Red;
            _Sun6.ForeColor = System.Drawing.Color.White;
            _Sun6.Location = new System.Drawing.Point(192, 16);
            _Sun6.Name = "_Sun6";
            _Sun6.Size = new System.Drawing.Size(40, 24);
            _Sun6.TabIndex = 19;
            _Sun6.Text = "Sun";
            _Sun6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            _Sun6.UseVisualStyleBackColor = false;
            // 
            // _Mon6
            // 
            _Mon6.Appearance = System.Windows.Forms.Appearance.Button;
            _Mon6.BackColor = System.Drawing.Color.Red;
            _Mon6.ForeColor = System.Drawing.Color.White;
            _Mon6.Location = new System.Drawing.Point(232, 16);
            _Mon6.Name = "_Mon6";
            _Mon6.Size = new System.Drawing.Size(40, 24);
            _Mon6.TabIndex = 20;
            _Mon6.Text = "Mon";
            _Mon6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            _Mon6.UseVisualStyleBackColor = false;
            // 
            // _Tue6
            // 
            _Tue6.Appearance = System.Windows.Forms.Appearance.Button;
            _Tue6.BackColor = System.Drawing.Color.Red;
            _Tue6.ForeColor = System.Drawing.Color.White;
            _Tue6.Location = new System.Drawing.Point(272, 16);
            _Tue6.Name = "_Tue6";
            _Tue6.Size = new System.Drawing.Size(40, 24);
            _Tue6.TabIndex = 21;
            _Tue6.Text = "Tue";
            _Tue6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            _Tue6.UseVisualStyleBackColor = false;
            // 
            // _Wed6
            // 
            _Wed6.Appearance = System.Windows.Forms.Appearance.Button;
            _Wed6.BackColor = System.Drawing.Color.Red;
            _Wed6.ForeColor = System.Drawing.Color.White;
            _Wed6.Location = new System.Drawing.Point(312, 16);
            _Wed6.Name = "_Wed6";
            _Wed6.Size = new System.Drawing.Size(40, 24);
            _Wed6.TabIndex = 22;
            _Wed6.Text = "Wed";
            _Wed6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            _Wed6.UseVisualStyleBackColor = false;
            // 
            // _Thu6
            // 
            _Thu6.Appearance = System.Windows.Forms.Appearance.Button;
            _Thu6.BackColor = System.Drawing.Color.Red;
            _Thu6.ForeColor = System.Drawing.Color.White;
            _Thu6.Location = new System.Drawing.Point(352, 16);
            _Thu6.Name = "_Thu6";
            _Thu6.Size = new System.Drawing.Size(40, 24);
            _Thu6.TabIndex = 23;
            _Thu6.Text = "Thu";
            _Thu6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            _Thu6.UseVisualStyleBackColor = false;
            // 
            // _Sat6
            // 
            _Sat6.Appearance = System.Windows.Forms.Appearance.Button;
            _Sat6.BackColor = System.Drawing.Color.Red;
            _Sat6.ForeColor = System.Drawing.Color.White;
            _Sat6.Location = new System.Drawing.Point(432, 16);
            _Sat6.Name = "_Sat6";
            _Sat6.Size = new System.Drawing.Size(40, 24);
            _Sat6.TabIndex = 25;
            _Sat6.Text = "Sat";
            _Sat6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            _Sat6.UseVisualStyleBackColor = false;
            // 
            // _Hol6
            // 
            _Hol6.Appearance = System.Windows.Forms.Appearance.Button;
            _Hol6.BackColor = System.Drawing.Color.Red;
            _Hol6.ForeColor = System.Drawing.Color.White;
            _Hol6.Location = new System.Drawing.Point(472, 16);
            _Hol6.Name = "_Hol6";
            _Hol6.Size = new System.Drawing.Size(64, 24);
            _Hol6.TabIndex = 26;
            _Hol6.Text = "Holidays";
            _Hol6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            _Hol6.UseVisualStyleBackColor = false;
            GroupBox9.Controls.Add(CheckBox49);
            GroupBox9.Controls.Add(CheckBox50);
            GroupBox9.Controls.Add(CheckBox51);
            GroupBox9.Controls.Add(CheckBox52);
            GroupBox9.Controls.Add(CheckBox53);
            GroupBox9.Controls.Add(CheckBox54);
            GroupBox9.Controls.Add(CheckBox55);
            GroupBox9.Controls.Add(CheckBox56);
            GroupBox9.Location = new System.Drawing.Point(0, 48);
            GroupBox9.Name = "GroupBox9";
            GroupBox9.Size = new System.Drawing.Size(544, 48);
            GroupBox9.TabIndex = 160;
            GroupBox9.TabStop = false;
            // 
            // CheckBox49
            // 
            CheckBox49.Appearance = System.Windows.Forms.Appearance.Button;
            CheckBox49.Location = new System.Drawing.Point(392, 16);
            CheckBox49.Name = "CheckBox49";
            CheckBox49.Size = new System.Drawing.Size(40, 24);
            CheckBox49.TabIndex = 24;
            CheckBox49.Text = "Fri";
            CheckBox49.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox50
            // 
            CheckBox50.Appearance = System.Windows.Forms.Appearance.Button;
            CheckBox50.Location = new System.Drawing.Point(192, 16);
            CheckBox50.Name = "CheckBox50";
            CheckBox50.Size = new System.Drawing.Size(40, 24);
            CheckBox50.TabIndex = 19;
            CheckBox50.Text = "Sun";
            CheckBox50.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox51
            // 
            CheckBox51.Appearance = System.Windows.Forms.Appearance.Button;
            CheckBox51.Location = new System.Drawing.Point(232, 16);
            CheckBox51.Name = "CheckBox51";
            CheckBox51.Size = new System.Drawing.Size(40, 24);
            CheckBox51.TabIndex = 20;
            CheckBox51.Text = "Mon";
            CheckBox51.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox52
            // 
            CheckBox52.Appearance = System.Windows.Forms.Appearance.Button;
            CheckBox52.Location = new System.Drawing.Point(272, 16);
            CheckBox52.Name = "CheckBox52";
            CheckBox52.Size = new System.Drawing.Size(40, 24);
            CheckBox52.TabIndex = 21;
            CheckBox52.Text = "Tue";
            CheckBox52.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox53
            // 
            CheckBox53.Appearance = System.Windows.Forms.Appearance.Button;
            CheckBox53.Location = new System.Drawing.Point(312, 16);
            CheckBox53.Name = "CheckBox53";
            CheckBox53.Size = new System.Drawing.Size(40, 24);
            CheckBox53.TabIndex = 22;
            CheckBox53.Text = "Wed";
            CheckBox53.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox54
            // 
            CheckBox54.Appearance = System.Windows.Forms.Appearance.Button;
            CheckBox54.Location = new System.Drawing.Point(352, 16);
            CheckBox54.Name = "CheckBox54";
            CheckBox54.Size = new System.Drawing.Size(40, 24);
            CheckBox54.TabIndex = 23;
            CheckBox54.Text = "Thu";
            CheckBox54.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox55
            // 
            CheckBox55.Appearance = System.Windows.Forms.Appearance.Button;
            CheckBox55.Location = new System.Drawing.Point(432, 16);
            CheckBox55.Name = "CheckBox55";
            CheckBox55.Size = new System.Drawing.Size(40, 24);
            CheckBox55.TabIndex = 25;
            CheckBox55.Text = "Sat";
            CheckBox55.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox56
            // 
            CheckBox56.Appearance = System.Windows.Forms.Appearance.Button;
            CheckBox56.Location = new System.Drawing.Point(472, 16);
            CheckBox56.Name = "CheckBox56";
            CheckBox56.Size = new System.Drawing.Size(56, 24);
            CheckBox56.TabIndex = 26;
            CheckBox56.Text = "Holidays";
            CheckBox56.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox57
            // 
            CheckBox57.Appearance = System.Windows.Forms.Appearance.Button;
            CheckBox57.Location = new System.Drawing.Point(392, 16);
            CheckBox57.Name = "CheckBox57";
            CheckBox57.Size = new System.Drawing.Size(40, 24);
            CheckBox57.TabIndex = 24;
            CheckBox57.Text = "Fri";
            CheckBox57.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox58
            // 
            CheckBox58.Appearance = System.Windows.Forms.Appearance.Button;
            CheckBox58.Location = new System.Drawing.Point(192, 16);
            CheckBox58.Name = "CheckBox58";
            CheckBox58.Size = new System.Drawing.Size(40, 24);
            CheckBox58.TabIndex = 19;
            CheckBox58.Text = "Sun";
            CheckBox58.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox59
            // 
            CheckBox59.Appearance = System.Windows.Forms.Appearance.Button;
            CheckBox59.Location = new System.Drawing.Point(232, 16);
            CheckBox59.Name = "CheckBox59";
            CheckBox59.Size = new System.Drawing.Size(40, 24);
            CheckBox59.TabIndex = 20;
            CheckBox59.Text = "Mon";
            CheckBox59.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox60
            // 
            CheckBox60.Appearance = System.Windows.Forms.Appearance.Button;
            CheckBox60.Location = new System.Drawing.Point(272, 16);
            CheckBox60.Name = "CheckBox60";
            CheckBox60.Size = new System.Drawing.Size(40, 24);
            CheckBox60.TabIndex = 21;
            CheckBox60.Text = "Tue";
            CheckBox60.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox61
            // 
            CheckBox61.Appearance = System.Windows.Forms.Appearance.Button;
            CheckBox61.Location = new System.Drawing.Point(312, 16);
            CheckBox61.Name = "CheckBox61";
            CheckBox61.Size = new System.Drawing.Size(40, 24);
            CheckBox61.TabIndex = 22;
            CheckBox61.Text = "Wed";
            CheckBox61.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox62
            // 
            CheckBox62.Appearance = System.Windows.Forms.Appearance.Button;
            CheckBox62.Location = new System.Drawing.Point(352, 16);
            CheckBox62.Name = "CheckBox62";
            CheckBox62.Size = new System.Drawing.Size(40, 24);
            CheckBox62.TabIndex = 23;
            CheckBox62.Text = "Thu";
            CheckBox62.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox63
            // 
            CheckBox63.Appearance = System.Windows.Forms.Appearance.Button;
            CheckBox63.Location = new System.Drawing.Point(432, 16);
            CheckBox63.Name = "CheckBox63";
            CheckBox63.Size = new System.Drawing.Size(40, 24);
            CheckBox63.TabIndex = 25;
            CheckBox63.Text = "Sat";
            CheckBox63.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox64
            // 
            CheckBox64.Appearance = System.Windows.Forms.Appearance.Button;
            CheckBox64.Location = new System.Drawing.Point(472, 16);
            CheckBox64.Name = "CheckBox64";
            CheckBox64.Size = new System.Drawing.Size(56, 24);
            CheckBox64.TabIndex = 26;
            CheckBox64.Text = "Holidays";
            CheckBox64.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            GroupBox7.Controls.Add(CheckBox33);
            GroupBox7.Controls.Add(CheckBox34);
            GroupBox7.Controls.Add(CheckBox35);
            GroupBox7.Controls.Add(CheckBox36);
            GroupBox7.Controls.Add(CheckBox37);
            GroupBox7.Controls.Add(CheckBox38);
            GroupBox7.Controls.Add(CheckBox39);
            GroupBox7.Controls.Add(CheckBox40);
            GroupBox7.Location = new System.Drawing.Point(0, 48);
            GroupBox7.Name = "GroupBox7";
            GroupBox7.Size = new System.Drawing.Size(544, 48);
            GroupBox7.TabIndex = 160;
            GroupBox7.TabStop = false;
            // 
            // CheckBox33
            // 
            CheckBox33.Appearance = System.Windows.Forms.Appearance.Button;
            CheckBox33.Location = new System.Drawing.Point(392, 16);
            CheckBox33.Name = "CheckBox33";
            CheckBox33.Size = new System.Drawing.Size(40, 24);
            CheckBox33.TabIndex = 24;
            CheckBox33.Text = "Fri";
            CheckBox33.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox34
            // 
            CheckBox34.Appearance = System.Windows.Forms.Appearance.Button;
            CheckBox34.Location = new System.Drawing.Point(192, 16);
            CheckBox34.Name = "CheckBox34";
            CheckBox34.Size = new System.Drawing.Size(40, 24);
            CheckBox34.TabIndex = 19;
            CheckBox34.Text = "Sun";
            CheckBox34.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox35
            // 
            CheckBox35.Appearance = System.Windows.Forms.Appearance.Button;
            CheckBox35.Location = new System.Drawing.Point(232, 16);
            CheckBox35.Name = "CheckBox35";
            CheckBox35.Size = new System.Drawing.Size(40, 24);
            CheckBox35.TabIndex = 20;
            CheckBox35.Text = "Mon";
            CheckBox35.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox36
            // 
            CheckBox36.Appearance = System.Windows.Forms.Appearance.Button;
            CheckBox36.Location = new System.Drawing.Point(272, 16);
            CheckBox36.Name = "CheckBox36";
            CheckBox36.Size = new System.Drawing.Size(40, 24);
            CheckBox36.TabIndex = 21;
            CheckBox36.Text = "Tue";
            CheckBox36.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox37
            // 
            CheckBox37.Appearance = System.Windows.Forms.Appearance.Button;
            CheckBox37.Location = new System.Drawing.Point(312, 16);
            CheckBox37.Name = "CheckBox37";
            CheckBox37.Size = new System.Drawing.Size(40, 24);
            CheckBox37.TabIndex = 22;
            CheckBox37.Text = "Wed";
            CheckBox37.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox38
            // 
            CheckBox38.Appearance = System.Windows.Forms.Appearance.Button;
            CheckBox38.Location = new System.Drawing.Point(352, 16);
            CheckBox38.Name = "CheckBox38";
            CheckBox38.Size = new System.Drawing.Size(40, 24);
            CheckBox38.TabIndex = 23;
            CheckBox38.Text = "Thu";
            CheckBox38.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox39
            // 
            CheckBox39.Appearance = System.Windows.Forms.Appearance.Button;
            CheckBox39.Location = new System.Drawing.Point(432, 16);
            CheckBox39.Name = "CheckBox39";
            CheckBox39.Size = new System.Drawing.Size(40, 24);
            CheckBox39.TabIndex = 25;
            CheckBox39.Text = "Sat";
            CheckBox39.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox40
            // 
            CheckBox40.Appearance = System.Windows.Forms.Appearance.Button;
            CheckBox40.Location = new System.Drawing.Point(472, 16);
            CheckBox40.Name = "CheckBox40";
            CheckBox40.Size = new System.Drawing.Size(56, 24);
            CheckBox40.TabIndex = 26;
            CheckBox40.Text = "Holidays";
            CheckBox40.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox41
            // 
            CheckBox41.Appearance = System.Windows.Forms.Appearance.Button;
            CheckBox41.Location = new System.Drawing.Point(392, 16);
            CheckBox41.Name = "CheckBox41";
            CheckBox41.Size = new System.Drawing.Size(40, 24);
            CheckBox41.TabIndex = 24;
            CheckBox41.Text = "Fri";
            CheckBox41.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox42
            // 
            CheckBox42.Appearance = System.Windows.Forms.Appearance.Button;
            CheckBox42.Location = new System.Drawing.Point(192, 16);
            CheckBox42.Name = "CheckBox42";
            CheckBox42.Size = new System.Drawing.Size(40, 24);
            CheckBox42.TabIndex = 19;
            CheckBox42.Text = "Sun";
            CheckBox42.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox43
            // 
            CheckBox43.Appearance = System.Windows.Forms.Appearance.Button;
            CheckBox43.Location = new System.Drawing.Point(232, 16);
            CheckBox43.Name = "CheckBox43";
            CheckBox43.Size = new System.Drawing.Size(40, 24);
            CheckBox43.TabIndex = 20;
            CheckBox43.Text = "Mon";
            CheckBox43.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox44
            // 
            CheckBox44.Appearance = System.Windows.Forms.Appearance.Button;
            CheckBox44.Location = new System.Drawing.Point(272, 16);
            CheckBox44.Name = "CheckBox44";
            CheckBox44.Size = new System.Drawing.Size(40, 24);
            CheckBox44.TabIndex = 21;
            CheckBox44.Text = "Tue";
            CheckBox44.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox45
            // 
            CheckBox45.Appearance = System.Windows.Forms.Appearance.Button;
            CheckBox45.Location = new System.Drawing.Point(312, 16);
            CheckBox45.Name = "CheckBox45";
            CheckBox45.Size = new System.Drawing.Size(40, 24);
            CheckBox45.TabIndex = 22;
            CheckBox45.Text = "Wed";
            CheckBox45.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox46
            // 
            CheckBox46.Appearance = System.Windows.Forms.Appearance.Button;
            CheckBox46.Location = new System.Drawing.Point(352, 16);
            CheckBox46.Name = "CheckBox46";
            CheckBox46.Size = new System.Drawing.Size(40, 24);
            CheckBox46.TabIndex = 23;
            CheckBox46.Text = "Thu";
            CheckBox46.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox47
            // 
            CheckBox47.Appearance = System.Windows.Forms.Appearance.Button;
            CheckBox47.Location = new System.Drawing.Point(432, 16);
            CheckBox47.Name = "CheckBox47";
            CheckBox47.Size = new System.Drawing.Size(40, 24);
            CheckBox47.TabIndex = 25;
            CheckBox47.Text = "Sat";
            CheckBox47.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox48
            // 
            CheckBox48.Appearance = System.Windows.Forms.Appearance.Button;
            CheckBox48.Location = new System.Drawing.Point(472, 16);
            CheckBox48.Name = "CheckBox48";
            CheckBox48.Size = new System.Drawing.Size(56, 24);
            CheckBox48.TabIndex = 26;
            CheckBox48.Text = "Holidays";
            CheckBox48.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // _End7
            // 
            _End7.Location = new System.Drawing.Point(152, 344);
            _End7.MaxLength = 4;
            _End7.Name = "_End7";
            _End7.Size = new System.Drawing.Size(48, 20);
            _End7.TabIndex = 196;
            // 
            // _Start7
            // 
            _Start7.Location = new System.Drawing.Point(88, 344);
            _Start7.MaxLength = 4;
            _Start7.Name = "_Start7";
            _Start7.Size = new System.Drawing.Size(48, 20);
            _Start7.TabIndex = 195;
            // 
            // Label2
            // 
            Label2.Location = new System.Drawing.Point(24, 344);
            Label2.Name = "Label2";
            Label2.Size = new System.Drawing.Size(56, 24);
            Label2.TabIndex = 197;
            Label2.Text = "Interval 7:";
            Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            GroupBox4.Controls.Add(GroupBox5);
            GroupBox4.Controls.Add(_Fri7);
            GroupBox4.Controls.Add(_Sun7);
            GroupBox4.Controls.Add(_Mon7);
            GroupBox4.Controls.Add(_Tue7);
            GroupBox4.Controls.Add(_Wed7);
            GroupBox4.Controls.Add(_Thu7);
            GroupBox4.Controls.Add(_Sat7);
            GroupBox4.Controls.Add(_Hol7);
            GroupBox4.Location = new System.Drawing.Point(16, 328);
            GroupBox4.Name = "GroupBox4";
            GroupBox4.Size = new System.Drawing.Size(544, 48);
            GroupBox4.TabIndex = 198;
            GroupBox4.TabStop = false;
            GroupBox5.Controls.Add(CheckBox17);
            GroupBox5.Controls.Add(CheckBox18);
            GroupBox5.Controls.Add(CheckBox19);
            GroupBox5.Controls.Add(CheckBox20);
            GroupBox5.Controls.Add(CheckBox21);
            GroupBox5.Controls.Add(CheckBox22);
            GroupBox5.Controls.Add(CheckBox23);
            GroupBox5.Controls.Add(CheckBox24);
            GroupBox5.Location = new System.Drawing.Point(0, 48);
            GroupBox5.Name = "GroupBox5";
            GroupBox5.Size = new System.Drawing.Size(544, 48);
            GroupBox5.TabIndex = 160;
            GroupBox5.TabStop = false;
            // 
            // CheckBox17
            // 
            CheckBox17.Appearance = System.Windows.Forms.Appearance.Button;
            CheckBox17.Location = new System.Drawing.Point(392, 16);
            CheckBox17.Name = "CheckBox17";
            CheckBox17.Size = new System.Drawing.Size(40, 24);
            CheckBox17.TabIndex = 24;
            CheckBox17.Text = "Fri";
            CheckBox17.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox18
            // 
            CheckBox18.Appearance = System.Windows.Forms.Appearance.Button;
            CheckBox18.Location = new System.Drawing.Point(192, 16);
            CheckBox18.Name = "CheckBox18";
            CheckBox18.Size = new System.Drawing.Size(40, 24);
            CheckBox18.TabIndex = 19;
            CheckBox18.Text = "Sun";
            CheckBox18.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox19
            // 
            CheckBox19.Appearance = System.Windows.Forms.Appearance.Button;
            CheckBox19.Location = new System.Drawing.Point(232, 16);
            CheckBox19.Name = "CheckBox19";
            CheckBox19.Size = new System.Drawing.Size(40, 24);
            CheckBox19.TabIndex = 20;
            CheckBox19.Text = "Mon";
            CheckBox19.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox20
            // 
            CheckBox20.Appearance = System.Windows.Forms.Appearance.Button;
            CheckBox20.Location = new System.Drawing.Point(272, 16);
            CheckBox20.Name = "CheckBox20";
            CheckBox20.Size = new System.Drawing.Size(40, 24);
            CheckBox20.TabIndex = 21;
            CheckBox20.Text = "Tue";
            CheckBox20.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox21
            // 
            CheckBox21.Appearance = System.Windows.Forms.Appearance.Button;
            CheckBox21.Location = new System.Drawing.Point(312, 16);
            CheckBox21.Name = "CheckBox21";
            CheckBox21.Size = new System.Drawing.Size(40, 24);
            CheckBox21.TabIndex = 22;
            CheckBox21.Text = "Wed";
            CheckBox21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox22
            // 
            CheckBox22.Appearance = System.Windows.Forms.Appearance.Button;
            CheckBox22.Location = new System.Drawing.Point(352, 16);
            CheckBox22.Name = "CheckBox22";
            CheckBox22.Size = new System.Drawing.Size(40, 24);
            CheckBox22.TabIndex = 23;
            CheckBox22.Text = "Thu";
            CheckBox22.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox23
            // 
            CheckBox23.Appearance = System.Windows.Forms.Appearance.Button;
            CheckBox23.Location = new System.Drawing.Point(432, 16);
            CheckBox23.Name = "CheckBox23";
            CheckBox23.Size = new System.Drawing.Size(40, 24);
            CheckBox23.TabIndex = 25;
            CheckBox23.Text = "Sat";
            CheckBox23.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox24
            // 
            CheckBox24.Appearance = System.Windows.Forms.Appearance.Button;
            CheckBox24.Location = new System.Drawing.Point(472, 16);
            CheckBox24.Name = "CheckBox24";
            CheckBox24.Size = new System.Drawing.Size(56, 24);
            CheckBox24.TabIndex = 26;
            CheckBox24.Text = "Holidays";
            CheckBox24.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // _Fri7
            // 
            _Fri7.Appearance = System.Windows.Forms.Appearance.Button;
            _Fri7.BackColor = System.Drawing.Color.Red;
            _Fri7.ForeColor = System.Drawing.Color.White;
            _Fri7.Location = new System.Drawing.Point(392, 16);
            _Fri7.Name = "_Fri7";
            _Fri7.Size = new System.Drawing.Size(40, 24);
            _Fri7.TabIndex = 24;
            _Fri7.Text = "Fri";
            _Fri7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            _Fri7.UseVisualStyleBackColor = false;
            // 
            // _Sun7
            // 
            _Sun7.Appearance = System.Windows.Forms.Appearance.Button;
            _Sun7.BackColor = System.Drawing.Color.Red;
            _Sun7.ForeColor = System.Drawing.Color.White;
            _Sun7.Location = new System.Drawing.Point(192, 16);
            _Sun7.Name = "_Sun7";
            _Sun7.Size = new System.Drawing.Size(40, 24);
            _Sun7.TabIndex = 19;
            _Sun7.Text = "Sun";
            _Sun7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            _Sun7.UseVisualStyleBackColor = false;
            // 
            // _Mon7
            // 
            _Mon7.Appearance = System.Windows.Forms.Appearance.Button;
            _Mon7.BackColor = System.Drawing.Color.Red;
            _Mon7.ForeColor = System.Drawing.Color.White;
            _Mon7.Location = new System.Drawing.Point(232, 16);
            _Mon7.Name = "_Mon7";
            _Mon7.Size = new System.Drawing.Size(40, 24);
            _Mon7.TabIndex = 20;
            _Mon7.Text = "Mon";
            _Mon7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            _Mon7.UseVisualStyleBackColor = false;
            // 
            // _Tue7
            // 
            _Tue7.Appearance = System.Windows.Forms.Appearance.Button;
            _Tue7.BackColor = System.Drawing.Color.Red;
            _Tue7.ForeColor = System.Drawing.Color.White;
            _Tue7.Location = new System.Drawing.Point(272, 16);
            _Tue7.Name = "_Tue7";
            _Tue7.Size = new System.Drawing.Size(40, 24);
            _Tue7.TabIndex = 21;
            _Tue7.Text = "Tue";
            _Tue7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            _Tue7.UseVisualStyleBackColor = false;
            // 
            // _Wed7
            // 
            _Wed7.Appearance = System.Windows.Forms.Appearance.Button;
            _Wed7.BackColor = System.Drawing.Color.Red;
            _Wed7.ForeColor = System.Drawing.Color.White;
            _Wed7.Location = new System.Drawing.Point(312, 16);
            _Wed7.Name = "_Wed7";
            _Wed7.Size = new System.Drawing.Size(40, 24);
            _Wed7.TabIndex = 22;
            _Wed7.Text = "Wed";
            _Wed7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            _Wed7.UseVisualStyleBackColor = false;
            // 
            // _Thu7
            // 
            _Thu7.Appearance = System.Windows.Forms.Appearance.Button;
            _Thu7.BackColor = System.Drawing.Color.Red;
            _Thu7.ForeColor = System.Drawing.Color.White;
            _Thu7.Location = new System.Drawing.Point(352, 16);
            _Thu7.Name = "_Thu7";
            _Thu7.Size = new System.Drawing.Size(40, 24);
            _Thu7.TabIndex = 23;
            _Thu7.Text = "Thu";
            _Thu7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            _Thu7.UseVisualStyleBackColor = false;
            // 
            // _Sat7
            // 
            _Sat7.Appearance = System.Windows.Forms.Appearance.Button;
            _Sat7.BackColor = System.Drawing.Color.Red;
            _Sat7.ForeColor = System.Drawing.Color.White;
            _Sat7.Location = new System.Drawing.Point(432, 16);
            _Sat7.Name = "_Sat7";
            _Sat7.Size = new System.Drawing.Size(40, 24);
            _Sat7.TabIndex = 25;
            _Sat7.Text = "Sat";
            _Sat7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            _Sat7.UseVisualStyleBackColor = false;
            // 
            // _Hol7
            // 
            _Hol7.Appearance = System.Windows.Forms.Appearance.Button;
            _Hol7.BackColor = System.Drawing.Color.Red;
            _Hol7.ForeColor = System.Drawing.Color.White;
            _Hol7.Location = new System.Drawing.Point(472, 16);
            _Hol7.Name = "_Hol7";
            _Hol7.Size = new System.Drawing.Size(64, 24);
            _Hol7.TabIndex = 26;
            _Hol7.Text = "Holidays";
            _Hol7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            _Hol7.UseVisualStyleBackColor = false;
            // 
            // _End8
            // 
            _End8.Location = new System.Drawing.Point(152, 384);
            _End8.MaxLength = 4;
            _End8.Name = "_End8";
            _End8.Size = new System.Drawing.Size(48, 20);
            _End8.TabIndex = 191;
            // 
            // _Start8
            // 
            _Start8.Location = new System.Drawing.Point(88, 384);
            _Start8.MaxLength = 4;
            _Start8.Name = "_Start8";
            _Start8.Size = new System.Drawing.Size(48, 20);
            _Start8.TabIndex = 190;
            // 
            // Label1
            // 
            Label1.Location = new System.Drawing.Point(24, 384);
            Label1.Name = "Label1";
            Label1.Size = new System.Drawing.Size(56, 24);
            Label1.TabIndex = 193;
            Label1.Text = "Interval 8:";
            Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            GroupBox1.Controls.Add(GroupBox3);
            GroupBox1.Controls.Add(_Fri8);
            GroupBox1.Controls.Add(_Sun8);
            GroupBox1.Controls.Add(_Mon8);
            GroupBox1.Controls.Add(_Tue8);
            GroupBox1.Controls.Add(_Wed8);
            GroupBox1.Controls.Add(_Thu8);
            GroupBox1.Controls.Add(_Sat8);
            GroupBox1.Controls.Add(_Hol8);
            GroupBox1.Location = new System.Drawing.Point(16, 368);
            GroupBox1.Name = "GroupBox1";
            GroupBox1.Size = new System.Drawing.Size(544, 48);
            GroupBox1.TabIndex = 194;
            GroupBox1.TabStop = false;
            GroupBox3.Controls.Add(CheckBox9);
            GroupBox3.Controls.Add(CheckBox10);
            GroupBox3.Controls.Add(CheckBox11);
            GroupBox3.Controls.Add(CheckBox12);
            GroupBox3.Controls.Add(CheckBox13);
            GroupBox3.Controls.Add(CheckBox14);
            GroupBox3.Controls.Add(CheckBox15);
            GroupBox3.Controls.Add(CheckBox16);
            GroupBox3.Location = new System.Drawing.Point(0, 48);
            GroupBox3.Name = "GroupBox3";
            GroupBox3.Size = new System.Drawing.Size(544, 48);
            GroupBox3.TabIndex = 160;
            GroupBox3.TabStop = false;
            // 
            // CheckBox9
            // 
            CheckBox9.Appearance = System.Windows.Forms.Appearance.Button;
            CheckBox9.Location = new System.Drawing.Point(392, 16);
            CheckBox9.Name = "CheckBox9";
            CheckBox9.Size = new System.Drawing.Size(40, 24);
            CheckBox9.TabIndex = 24;
            CheckBox9.Text = "Fri";
            CheckBox9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox10
            // 
            CheckBox10.Appearance = System.Windows.Forms.Appearance.Button;
            CheckBox10.Location = new System.Drawing.Point(192, 16);
            CheckBox10.Name = "CheckBox10";
            CheckBox10.Size = new System.Drawing.Size(40, 24);
            CheckBox10.TabIndex = 19;
            CheckBox10.Text = "Sun";
            CheckBox10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox11
            // 
            CheckBox11.Appearance = System.Windows.Forms.Appearance.Button;
            CheckBox11.Location = new System.Drawing.Point(232, 16);
            CheckBox11.Name = "CheckBox11";
            CheckBox11.Size = new System.Drawing.Size(40, 24);
            CheckBox11.TabIndex = 20;
            CheckBox11.Text = "Mon";
            CheckBox11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox12
            // 
            CheckBox12.Appearance = System.Windows.Forms.Appearance.Button;
            CheckBox12.Location = new System.Drawing.Point(272, 16);
            CheckBox12.Name = "CheckBox12";
            CheckBox12.Size = new System.Drawing.Size(40, 24);
            CheckBox12.TabIndex = 21;
            CheckBox12.Text = "Tue";
            CheckBox12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox13
            // 
            CheckBox13.Appearance = System.Windows.Forms.Appearance.Button;
            CheckBox13.Location = new System.Drawing.Point(312, 16);
            CheckBox13.Name = "CheckBox13";
            CheckBox13.Size = new System.Drawing.Size(40, 24);
            CheckBox13.TabIndex = 22;
            CheckBox13.Text = "Wed";
            CheckBox13.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox14
            // 
            CheckBox14.Appearance = System.Windows.Forms.Appearance.Button;
            CheckBox14.Location = new System.Drawing.Point(352, 16);
            CheckBox14.Name = "CheckBox14";
            CheckBox14.Size = new System.Drawing.Size(40, 24);
            CheckBox14.TabIndex = 23;
            CheckBox14.Text = "Thu";
            CheckBox14.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox15
            // 
            CheckBox15.Appearance = System.Windows.Forms.Appearance.Button;
            CheckBox15.Location = new System.Drawing.Point(432, 16);
            CheckBox15.Name = "CheckBox15";
            CheckBox15.Size = new System.Drawing.Size(40, 24);
            CheckBox15.TabIndex = 25;
            CheckBox15.Text = "Sat";
            CheckBox15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // CheckBox16
            // 
            CheckBox16.Appearance = System.Windows.Forms.Appearance.Button;
            CheckBox16.Location = new System.Drawing.Point(472, 16);
            CheckBox16.Name = "CheckBox16";
            CheckBox16.Size = new System.Drawing.Size(56, 24);
            CheckBox16.TabIndex = 26;
            CheckBox16.Text = "Holidays";
            CheckBox16.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // _Fri8
            // 
            _Fri8.Appearance = System.Windows.Forms.Appearance.Button;
            _Fri8.BackColor = System.Drawing.Color.Red;
            _Fri8.ForeColor = System.Drawing.Color.White;
            _Fri8.Location = new System.Drawing.Point(392, 16);
            _Fri8.Name = "_Fri8";
            _Fri8.Size = new System.Drawing.Size(40, 24);
            _Fri8.TabIndex = 24;
            _Fri8.Text = "Fri";
            _Fri8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            _Fri8.UseVisualStyleBackColor = false;
            // 
            // _Sun8
            // 
            _Sun8.Appearance = System.Windows.Forms.Appearance.Button;
            _Sun8.BackColor = System.Drawing.Color.Red;
            _Sun8.ForeColor = System.Drawing.Color.White;
            _Sun8.Location = new System.Drawing.Point(192, 16);
            _Sun8.Name = "_Sun8";
            _Sun8.Size = new System.Drawing.Size(40, 24);
            _Sun8.TabIndex = 19;
            _Sun8.Text = "Sun";
            _Sun8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            _Sun8.UseVisualStyleBackColor = false;
            // 
            // _Mon8
            // 
            _Mon8.Appearance = System.Windows.Forms.Appearance.Button;
            _Mon8.BackColor = System.Drawing.Color.Red;
            _Mon8.ForeColor = System.Drawing.Color.White;
            _Mon8.Location = new System.Drawing.Point(232, 16);
            _Mon8.Name = "_Mon8";
            _Mon8.Size = new System.Drawing.Size(40, 24);
            _Mon8.TabIndex = 20;
            _Mon8.Text = "Mon";
            _Mon8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            _Mon8.UseVisualStyleBackColor = false;
            // 
            // _Tue8
            // 
            _Tue8.Appearance = System.Windows.Forms.Appearance.Button;
            _Tue8.BackColor = System.Drawing.Color.Red;
            _Tue8.ForeColor = System.Drawing.Color.White;
            _Tue8.Location = new System.Drawing.Point(272, 16);
            _Tue8.Name = "_Tue8";
            _Tue8.Size = new System.Drawing.Size(40, 24);
            _Tue8.TabIndex = 21;
            _Tue8.Text = "Tue";
            _Tue8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            _Tue8.UseVisualStyleBackColor = false;
            // 
            // _Wed8
            // 
            _Wed8.Appearance = System.Windows.Forms.Appearance.Button;
            _Wed8.BackColor = System.Drawing.Color.Red;
            _Wed8.ForeColor = System.Drawing.Color.White;
            _Wed8.Location = new System.Drawing.Point(312, 16);
            _Wed8.Name = "_Wed8";
            _Wed8.Size = new System.Drawing.Size(40, 24);
            _Wed8.TabIndex = 22;
            _Wed8.Text = "Wed";
            _Wed8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            _Wed8.UseVisualStyleBackColor = false;
            // 
            // _Thu8
            // 
            _Thu8.Appearance = System.Windows.Forms.Appearance.Button;
            _Thu8.BackColor = System.Drawing.Color.Red;
            _Thu8.ForeColor = System.Drawing.Color.White;
            _Thu8.Location = new System.Drawing.Point(352, 16);
            _Thu8.Name = "_Thu8";
            _Thu8.Size = new System.Drawing.Size(40, 24);
            _Thu8.TabIndex = 23;
            _Thu8.Text = "Thu";
            _Thu8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            _Thu8.UseVisualStyleBackColor = false;
            // 
            // _Sat8
            // 
            _Sat8.Appearance = System.Windows.Forms.Appearance.Button;
            _Sat8.BackColor = System.Drawing.Color.Red;
            _Sat8.ForeColor = System.Drawing.Color.White;
            _Sat8.Location = new System.Drawing.Point(432, 16);
            _Sat8.Name = "_Sat8";
            _Sat8.Size = new System.Drawing.Size(40, 24);
            _Sat8.TabIndex = 25;
            _Sat8.Text = "Sat";
            _Sat8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            _Sat8.UseVisualStyleBackColor = false;
            // 
            // _Hol8
            // 
            _Hol8.Appearance = System.Windows.Forms.Appearance.Button;
            _Hol8.BackColor = System.Drawing.Color.Red;
            _Hol8.ForeColor = System.Drawing.Color.White;
            _Hol8.Location = new System.Drawing.Point(472, 16);
            _Hol8.Name = "_Hol8";
            _Hol8.Size = new System.Drawing.Size(64, 24);
            _Hol8.TabIndex = 26;
            _Hol8.Text = "Holidays";
            _Hol8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            _Hol8.UseVisualStyleBackColor = false;
            GroupBox42.Controls.Add(DescriptionLabel);
            GroupBox42.Controls.Add(_ScheduleName);
            GroupBox42.Location = new System.Drawing.Point(16, 8);
            GroupBox42.Name = "GroupBox42";
            GroupBox42.Size = new System.Drawing.Size(544, 48);
            GroupBox42.TabIndex = 225;
            GroupBox42.TabStop = false;
            // 
            // DescriptionLabel
            // 
            DescriptionLabel.ImageAlign = System.Drawing.ContentAlignment.TopLeft;
            DescriptionLabel.Location = new System.Drawing.Point(8, 16);
            DescriptionLabel.Name = "DescriptionLabel";
            DescriptionLabel.Size = new System.Drawing.Size(104, 24);
            DescriptionLabel.TabIndex = 226;
            DescriptionLabel.Text = "Name of Schedule:";
            DescriptionLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // _ScheduleName
            // 
            _ScheduleName.Location = new System.Drawing.Point(112, 16);
            _ScheduleName.MaxLength = 35;
            _ScheduleName.Name = "_ScheduleName";
            _ScheduleName.Size = new System.Drawing.Size(240, 20);
            _ScheduleName.TabIndex = 226;
            // 
            // _Cancel
            // 
            _Cancel.Location = new System.Drawing.Point(400, 432);
            _Cancel.Name = "_Cancel";
            _Cancel.Size = new System.Drawing.Size(80, 24);
            _Cancel.TabIndex = 233;
            _Cancel.Text = "Cancel";
            // 
            // Label24
            // 
            Label24.Location = new System.Drawing.Point(24, 427);
            Label24.Name = "Label24";
            Label24.Size = new System.Drawing.Size(189, 19);
            Label24.TabIndex = 244;
            Label24.Text = "Interval Times are in 24-Hour Format";
            Label24.TextAlign = System.Drawing.ContentAlignment.BottomCenter;
            // 
            // AddSchedule
            // 
            AcceptButton = _OKButton;
            AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            ClientSize = new System.Drawing.Size(578, 471);
            ControlBox = false;
            Controls.Add(Label24);
            Controls.Add(_Cancel);
            Controls.Add(GroupBox42);
            Controls.Add(GroupBox2);
            Controls.Add(_End1);
            Controls.Add(_Start1);
            Controls.Add(_End2);
            Controls.Add(_Start2);
            Controls.Add(_End3);
            Controls.Add(_Start3);
            Controls.Add(_End4);
            Controls.Add(_Start4);
            Controls.Add(_End5);
            Controls.Add(_Start5);
            Controls.Add(_End6);
            Controls.Add(_Start6);
            Controls.Add(_End7);
            Controls.Add(_Start7);
            Controls.Add(_End8);
            Controls.Add(_Start8);
            Controls.Add(Label21);
            Controls.Add(GroupBox36);
            Controls.Add(Label18);
            Controls.Add(GroupBox30);
            Controls.Add(Label15);
            Controls.Add(GroupBox24);
            Controls.Add(Label12);
            Controls.Add(GroupBox18);
            Controls.Add(Label7);
            Controls.Add(GroupBox12);
            Controls.Add(Label3);
            Controls.Add(GroupBox6);
            Controls.Add(Label2);
            Controls.Add(GroupBox4);
            Controls.Add(Label1);
            Controls.Add(GroupBox1);
            Controls.Add(_OKButton);
            FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            Icon = (System.Drawing.Icon)resources.GetObject("$this.Icon");
            Name = "AddSchedule";
            StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            Text = "Add Schedule";
            GroupBox2.ResumeLayout(false);
            GroupBox36.ResumeLayout(false);
            GroupBox36.PerformLayout();
            GroupBox37.ResumeLayout(false);
            GroupBox37.PerformLayout();
            GroupBox38.ResumeLayout(false);
            GroupBox39.ResumeLayout(false);
            GroupBox40.ResumeLayout(false);
            GroupBox41.ResumeLayout(false);
            GroupBox30.ResumeLayout(false);
            GroupBox30.PerformLayout();
            GroupBox31.ResumeLayout(false);
            GroupBox31.PerformLayout();
            GroupBox32.ResumeLayout(false);
            GroupBox33.ResumeLayout(false);
            GroupBox34.ResumeLayout(false);
            GroupBox35.ResumeLayout(false);
            GroupBox24.ResumeLayout(false);
            GroupBox24.PerformLayout();
            GroupBox25.ResumeLayout(false);
            GroupBox25.PerformLayout();
            GroupBox26.ResumeLayout(false);
            GroupBox27.ResumeLayout(false);
            GroupBox28.ResumeLayout(false);
            GroupBox29.ResumeLayout(false);
            GroupBox18.ResumeLayout(false);
            GroupBox18.PerformLayout();
            GroupBox19.ResumeLayout(false);
            GroupBox19.PerformLayout();
            GroupBox20.ResumeLayout(false);
            GroupBox21.ResumeLayout(false);
            GroupBox22.ResumeLayout(false);
            GroupBox23.ResumeLayout(false);
            GroupBox12.ResumeLayout(false);
            GroupBox12.PerformLayout();
            GroupBox13.ResumeLayout(false);
            GroupBox13.PerformLayout();
            GroupBox14.ResumeLayout(false);
            GroupBox15.ResumeLayout(false);
            GroupBox16.ResumeLayout(false);
            GroupBox17.ResumeLayout(false);
            GroupBox6.ResumeLayout(false);
            GroupBox6.PerformLayout();
            GroupBox8.ResumeLayout(false);
            GroupBox8.PerformLayout();
            GroupBox10.ResumeLayout(false);
            GroupBox11.ResumeLayout(false);
            GroupBox9.ResumeLayout(false);
            GroupBox7.ResumeLayout(false);
            GroupBox4.ResumeLayout(false);
            GroupBox5.ResumeLayout(false);
            GroupBox1.ResumeLayout(false);
            GroupBox3.ResumeLayout(false);
            GroupBox42.ResumeLayout(false);
            GroupBox42.PerformLayout();
            ResumeLayout(false);
            PerformLayout();
        }
    }
}
