/*
 * Sets position, size, caption and tab order for interval 2–4 time boxes, labels and day toggle
 * buttons.
 */
using System.Windows.Forms;
using System.Drawing;

namespace DalvaNix
{
	public partial class AddSchedule : Form
	{
		/// <summary>
		/// The debugger steps over this layout code rather than into it.
		/// </summary>
		[System.Diagnostics.DebuggerStepThrough]
		private void InitializeComponentPart2()
		{
			this.CheckBox311.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox312.Appearance = Appearance.Button;
			this.CheckBox312.Location = new Point(472, 16);
			this.CheckBox312.Name = "CheckBox312";
			this.CheckBox312.Size = new Size(56, 24);
			this.CheckBox312.TabIndex = 26;
			this.CheckBox312.Text = "Holidays";
			this.CheckBox312.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox313.Appearance = Appearance.Button;
			this.CheckBox313.Location = new Point(392, 16);
			this.CheckBox313.Name = "CheckBox313";
			this.CheckBox313.Size = new Size(40, 24);
			this.CheckBox313.TabIndex = 24;
			this.CheckBox313.Text = "Fri";
			this.CheckBox313.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox314.Appearance = Appearance.Button;
			this.CheckBox314.Location = new Point(192, 16);
			this.CheckBox314.Name = "CheckBox314";
			this.CheckBox314.Size = new Size(40, 24);
			this.CheckBox314.TabIndex = 19;
			this.CheckBox314.Text = "Sun";
			this.CheckBox314.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox315.Appearance = Appearance.Button;
			this.CheckBox315.Location = new Point(232, 16);
			this.CheckBox315.Name = "CheckBox315";
			this.CheckBox315.Size = new Size(40, 24);
			this.CheckBox315.TabIndex = 20;
			this.CheckBox315.Text = "Mon";
			this.CheckBox315.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox316.Appearance = Appearance.Button;
			this.CheckBox316.Location = new Point(272, 16);
			this.CheckBox316.Name = "CheckBox316";
			this.CheckBox316.Size = new Size(40, 24);
			this.CheckBox316.TabIndex = 21;
			this.CheckBox316.Text = "Tue";
			this.CheckBox316.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox317.Appearance = Appearance.Button;
			this.CheckBox317.Location = new Point(312, 16);
			this.CheckBox317.Name = "CheckBox317";
			this.CheckBox317.Size = new Size(40, 24);
			this.CheckBox317.TabIndex = 22;
			this.CheckBox317.Text = "Wed";
			this.CheckBox317.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox318.Appearance = Appearance.Button;
			this.CheckBox318.Location = new Point(352, 16);
			this.CheckBox318.Name = "CheckBox318";
			this.CheckBox318.Size = new Size(40, 24);
			this.CheckBox318.TabIndex = 23;
			this.CheckBox318.Text = "Thu";
			this.CheckBox318.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox319.Appearance = Appearance.Button;
			this.CheckBox319.Location = new Point(432, 16);
			this.CheckBox319.Name = "CheckBox319";
			this.CheckBox319.Size = new Size(40, 24);
			this.CheckBox319.TabIndex = 25;
			this.CheckBox319.Text = "Sat";
			this.CheckBox319.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox320.Appearance = Appearance.Button;
			this.CheckBox320.Location = new Point(472, 16);
			this.CheckBox320.Name = "CheckBox320";
			this.CheckBox320.Size = new Size(56, 24);
			this.CheckBox320.TabIndex = 26;
			this.CheckBox320.Text = "Holidays";
			this.CheckBox320.TextAlign = ContentAlignment.MiddleCenter;
			//
			// _End2
			//
			this._End2.Location = new Point(152, 144);
			this._End2.MaxLength = 4;
			this._End2.Name = "_End2";
			this._End2.Size = new Size(48, 20);
			this._End2.TabIndex = 216;
			//
			// _Start2
			//
			this._Start2.Location = new Point(88, 144);
			this._Start2.MaxLength = 4;
			this._Start2.Name = "_Start2";
			this._Start2.Size = new Size(48, 20);
			this._Start2.TabIndex = 215;
			//
			// Label18
			//
			this.Label18.Location = new Point(24, 144);
			this.Label18.Name = "Label18";
			this.Label18.Size = new Size(56, 24);
			this.Label18.TabIndex = 217;
			this.Label18.Text = "Interval 2:";
			this.Label18.TextAlign = ContentAlignment.MiddleCenter;
			//
			// GroupBox30
			//
			this.GroupBox30.Controls.Add(this.TextBox32);
			this.GroupBox30.Controls.Add(this.TextBox33);
			this.GroupBox30.Controls.Add(this.Label19);
			this.GroupBox30.Controls.Add(this.GroupBox31);
			this.GroupBox30.Controls.Add(this.GroupBox35);
			this.GroupBox30.Controls.Add(this.CheckBox265);
			this.GroupBox30.Controls.Add(this.CheckBox266);
			this.GroupBox30.Controls.Add(this.CheckBox267);
			this.GroupBox30.Controls.Add(this.CheckBox268);
			this.GroupBox30.Controls.Add(this.CheckBox269);
			this.GroupBox30.Controls.Add(this.CheckBox270);
			this.GroupBox30.Controls.Add(this.CheckBox271);
			this.GroupBox30.Controls.Add(this.CheckBox272);
			this.GroupBox30.Location = new Point(16, 128);
			this.GroupBox30.Name = "GroupBox30";
			this.GroupBox30.Size = new Size(544, 48);
			this.GroupBox30.TabIndex = 218;
			this.GroupBox30.TabStop = false;
			this.TextBox32.Location = new Point(136, 16);
			this.TextBox32.Name = "TextBox32";
			this.TextBox32.Size = new Size(48, 20);
			this.TextBox32.TabIndex = 162;
			this.TextBox33.Location = new Point(72, 16);
			this.TextBox33.Name = "TextBox33";
			this.TextBox33.Size = new Size(48, 20);
			this.TextBox33.TabIndex = 161;
			this.Label19.Location = new Point(8, 16);
			this.Label19.Name = "Label19";
			this.Label19.Size = new Size(56, 24);
			this.Label19.TabIndex = 163;
			this.Label19.Text = "Interval 1:";
			this.Label19.TextAlign = ContentAlignment.MiddleCenter;
			//
			// GroupBox31
			//
			this.GroupBox31.Controls.Add(this.TextBox34);
			this.GroupBox31.Controls.Add(this.TextBox35);
			this.GroupBox31.Controls.Add(this.Label20);
			this.GroupBox31.Controls.Add(this.GroupBox32);
			this.GroupBox31.Controls.Add(this.GroupBox34);
			this.GroupBox31.Controls.Add(this.CheckBox249);
			this.GroupBox31.Controls.Add(this.CheckBox250);
			this.GroupBox31.Controls.Add(this.CheckBox251);
			this.GroupBox31.Controls.Add(this.CheckBox252);
			this.GroupBox31.Controls.Add(this.CheckBox253);
			this.GroupBox31.Controls.Add(this.CheckBox254);
			this.GroupBox31.Controls.Add(this.CheckBox255);
			this.GroupBox31.Controls.Add(this.CheckBox256);
			this.GroupBox31.Location = new Point(0, 0);
			this.GroupBox31.Name = "GroupBox31";
			this.GroupBox31.Size = new Size(544, 48);
			this.GroupBox31.TabIndex = 164;
			this.GroupBox31.TabStop = false;
			this.TextBox34.Location = new Point(136, 16);
			this.TextBox34.Name = "TextBox34";
			this.TextBox34.Size = new Size(48, 20);
			this.TextBox34.TabIndex = 162;
			this.TextBox35.Location = new Point(72, 16);
			this.TextBox35.Name = "TextBox35";
			this.TextBox35.Size = new Size(48, 20);
			this.TextBox35.TabIndex = 161;
			this.Label20.Location = new Point(8, 16);
			this.Label20.Name = "Label20";
			this.Label20.Size = new Size(56, 24);
			this.Label20.TabIndex = 163;
			this.Label20.Text = "Interval 1:";
			this.Label20.TextAlign = ContentAlignment.MiddleCenter;
			//
			// GroupBox32
			//
			this.GroupBox32.Controls.Add(this.GroupBox33);
			this.GroupBox32.Controls.Add(this._Fri2);
			this.GroupBox32.Controls.Add(this._Sun2);
			this.GroupBox32.Controls.Add(this._Mon2);
			this.GroupBox32.Controls.Add(this._Tue2);
			this.GroupBox32.Controls.Add(this._Wed2);
			this.GroupBox32.Controls.Add(this._Thu2);
			this.GroupBox32.Controls.Add(this._Sat2);
			this.GroupBox32.Controls.Add(this._Hol2);
			this.GroupBox32.Location = new Point(0, 0);
			this.GroupBox32.Name = "GroupBox32";
			this.GroupBox32.Size = new Size(544, 48);
			this.GroupBox32.TabIndex = 164;
			this.GroupBox32.TabStop = false;
			//
			// GroupBox33
			//
			this.GroupBox33.Controls.Add(this.CheckBox225);
			this.GroupBox33.Controls.Add(this.CheckBox226);
			this.GroupBox33.Controls.Add(this.CheckBox227);
			this.GroupBox33.Controls.Add(this.CheckBox228);
			this.GroupBox33.Controls.Add(this.CheckBox229);
			this.GroupBox33.Controls.Add(this.CheckBox230);
			this.GroupBox33.Controls.Add(this.CheckBox231);
			this.GroupBox33.Controls.Add(this.CheckBox232);
			this.GroupBox33.Location = new Point(0, 48);
			this.GroupBox33.Name = "GroupBox33";
			this.GroupBox33.Size = new Size(544, 48);
			this.GroupBox33.TabIndex = 160;
			this.GroupBox33.TabStop = false;
			this.CheckBox225.Appearance = Appearance.Button;
			this.CheckBox225.Location = new Point(392, 16);
			this.CheckBox225.Name = "CheckBox225";
			this.CheckBox225.Size = new Size(40, 24);
			this.CheckBox225.TabIndex = 24;
			this.CheckBox225.Text = "Fri";
			this.CheckBox225.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox226.Appearance = Appearance.Button;
			this.CheckBox226.Location = new Point(192, 16);
			this.CheckBox226.Name = "CheckBox226";
			this.CheckBox226.Size = new Size(40, 24);
			this.CheckBox226.TabIndex = 19;
			this.CheckBox226.Text = "Sun";
			this.CheckBox226.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox227.Appearance = Appearance.Button;
			this.CheckBox227.Location = new Point(232, 16);
			this.CheckBox227.Name = "CheckBox227";
			this.CheckBox227.Size = new Size(40, 24);
			this.CheckBox227.TabIndex = 20;
			this.CheckBox227.Text = "Mon";
			this.CheckBox227.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox228.Appearance = Appearance.Button;
			this.CheckBox228.Location = new Point(272, 16);
			this.CheckBox228.Name = "CheckBox228";
			this.CheckBox228.Size = new Size(40, 24);
			this.CheckBox228.TabIndex = 21;
			this.CheckBox228.Text = "Tue";
			this.CheckBox228.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox229.Appearance = Appearance.Button;
			this.CheckBox229.Location = new Point(312, 16);
			this.CheckBox229.Name = "CheckBox229";
			this.CheckBox229.Size = new Size(40, 24);
			this.CheckBox229.TabIndex = 22;
			this.CheckBox229.Text = "Wed";
			this.CheckBox229.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox230.Appearance = Appearance.Button;
			this.CheckBox230.Location = new Point(352, 16);
			this.CheckBox230.Name = "CheckBox230";
			this.CheckBox230.Size = new Size(40, 24);
			this.CheckBox230.TabIndex = 23;
			this.CheckBox230.Text = "Thu";
			this.CheckBox230.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox231.Appearance = Appearance.Button;
			this.CheckBox231.Location = new Point(432, 16);
			this.CheckBox231.Name = "CheckBox231";
			this.CheckBox231.Size = new Size(40, 24);
			this.CheckBox231.TabIndex = 25;
			this.CheckBox231.Text = "Sat";
			this.CheckBox231.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox232.Appearance = Appearance.Button;
			this.CheckBox232.Location = new Point(472, 16);
			this.CheckBox232.Name = "CheckBox232";
			this.CheckBox232.Size = new Size(56, 24);
			this.CheckBox232.TabIndex = 26;
			this.CheckBox232.Text = "Holidays";
			this.CheckBox232.TextAlign = ContentAlignment.MiddleCenter;
			//
			// _Fri2
			//
			this._Fri2.Appearance = Appearance.Button;
			this._Fri2.BackColor = Color.Red;
			this._Fri2.ForeColor = Color.White;
			this._Fri2.Location = new Point(392, 16);
			this._Fri2.Name = "_Fri2";
			this._Fri2.Size = new Size(40, 24);
			this._Fri2.TabIndex = 24;
			this._Fri2.Text = "Fri";
			this._Fri2.TextAlign = ContentAlignment.MiddleCenter;
			this._Fri2.UseVisualStyleBackColor = false;
			//
			// _Sun2
			//
			this._Sun2.Appearance = Appearance.Button;
			this._Sun2.BackColor = Color.Red;
			this._Sun2.ForeColor = Color.White;
			this._Sun2.Location = new Point(192, 16);
			this._Sun2.Name = "_Sun2";
			this._Sun2.Size = new Size(40, 24);
			this._Sun2.TabIndex = 19;
			this._Sun2.Text = "Sun";
			this._Sun2.TextAlign = ContentAlignment.MiddleCenter;
			this._Sun2.UseVisualStyleBackColor = false;
			//
			// _Mon2
			//
			this._Mon2.Appearance = Appearance.Button;
			this._Mon2.BackColor = Color.Red;
			this._Mon2.ForeColor = Color.White;
			this._Mon2.Location = new Point(232, 16);
			this._Mon2.Name = "_Mon2";
			this._Mon2.Size = new Size(40, 24);
			this._Mon2.TabIndex = 20;
			this._Mon2.Text = "Mon";
			this._Mon2.TextAlign = ContentAlignment.MiddleCenter;
			this._Mon2.UseVisualStyleBackColor = false;
			//
			// _Tue2
			//
			this._Tue2.Appearance = Appearance.Button;
			this._Tue2.BackColor = Color.Red;
			this._Tue2.ForeColor = Color.White;
			this._Tue2.Location = new Point(272, 16);
			this._Tue2.Name = "_Tue2";
			this._Tue2.Size = new Size(40, 24);
			this._Tue2.TabIndex = 21;
			this._Tue2.Text = "Tue";
			this._Tue2.TextAlign = ContentAlignment.MiddleCenter;
			this._Tue2.UseVisualStyleBackColor = false;
			//
			// _Wed2
			//
			this._Wed2.Appearance = Appearance.Button;
			this._Wed2.BackColor = Color.Red;
			this._Wed2.ForeColor = Color.White;
			this._Wed2.Location = new Point(312, 16);
			this._Wed2.Name = "_Wed2";
			this._Wed2.Size = new Size(40, 24);
			this._Wed2.TabIndex = 22;
			this._Wed2.Text = "Wed";
			this._Wed2.TextAlign = ContentAlignment.MiddleCenter;
			this._Wed2.UseVisualStyleBackColor = false;
			//
			// _Thu2
			//
			this._Thu2.Appearance = Appearance.Button;
			this._Thu2.BackColor = Color.Red;
			this._Thu2.ForeColor = Color.White;
			this._Thu2.Location = new Point(352, 16);
			this._Thu2.Name = "_Thu2";
			this._Thu2.Size = new Size(40, 24);
			this._Thu2.TabIndex = 23;
			this._Thu2.Text = "Thu";
			this._Thu2.TextAlign = ContentAlignment.MiddleCenter;
			this._Thu2.UseVisualStyleBackColor = false;
			//
			// _Sat2
			//
			this._Sat2.Appearance = Appearance.Button;
			this._Sat2.BackColor = Color.Red;
			this._Sat2.ForeColor = Color.White;
			this._Sat2.Location = new Point(432, 16);
			this._Sat2.Name = "_Sat2";
			this._Sat2.Size = new Size(40, 24);
			this._Sat2.TabIndex = 25;
			this._Sat2.Text = "Sat";
			this._Sat2.TextAlign = ContentAlignment.MiddleCenter;
			this._Sat2.UseVisualStyleBackColor = false;
			//
			// _Hol2
			//
			this._Hol2.Appearance = Appearance.Button;
			this._Hol2.BackColor = Color.Red;
			this._Hol2.ForeColor = Color.White;
			this._Hol2.Location = new Point(472, 16);
			this._Hol2.Name = "_Hol2";
			this._Hol2.Size = new Size(64, 24);
			this._Hol2.TabIndex = 26;
			this._Hol2.Text = "Holidays";
			this._Hol2.TextAlign = ContentAlignment.MiddleCenter;
			this._Hol2.UseVisualStyleBackColor = false;
			//
			// GroupBox34
			//
			this.GroupBox34.Controls.Add(this.CheckBox241);
			this.GroupBox34.Controls.Add(this.CheckBox242);
			this.GroupBox34.Controls.Add(this.CheckBox243);
			this.GroupBox34.Controls.Add(this.CheckBox244);
			this.GroupBox34.Controls.Add(this.CheckBox245);
			this.GroupBox34.Controls.Add(this.CheckBox246);
			this.GroupBox34.Controls.Add(this.CheckBox247);
			this.GroupBox34.Controls.Add(this.CheckBox248);
			this.GroupBox34.Location = new Point(0, 48);
			this.GroupBox34.Name = "GroupBox34";
			this.GroupBox34.Size = new Size(544, 48);
			this.GroupBox34.TabIndex = 160;
			this.GroupBox34.TabStop = false;
			this.CheckBox241.Appearance = Appearance.Button;
			this.CheckBox241.Location = new Point(392, 16);
			this.CheckBox241.Name = "CheckBox241";
			this.CheckBox241.Size = new Size(40, 24);
			this.CheckBox241.TabIndex = 24;
			this.CheckBox241.Text = "Fri";
			this.CheckBox241.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox242.Appearance = Appearance.Button;
			this.CheckBox242.Location = new Point(192, 16);
			this.CheckBox242.Name = "CheckBox242";
			this.CheckBox242.Size = new Size(40, 24);
			this.CheckBox242.TabIndex = 19;
			this.CheckBox242.Text = "Sun";
			this.CheckBox242.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox243.Appearance = Appearance.Button;
			this.CheckBox243.Location = new Point(232, 16);
			this.CheckBox243.Name = "CheckBox243";
			this.CheckBox243.Size = new Size(40, 24);
			this.CheckBox243.TabIndex = 20;
			this.CheckBox243.Text = "Mon";
			this.CheckBox243.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox244.Appearance = Appearance.Button;
			this.CheckBox244.Location = new Point(272, 16);
			this.CheckBox244.Name = "CheckBox244";
			this.CheckBox244.Size = new Size(40, 24);
			this.CheckBox244.TabIndex = 21;
			this.CheckBox244.Text = "Tue";
			this.CheckBox244.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox245.Appearance = Appearance.Button;
			this.CheckBox245.Location = new Point(312, 16);
			this.CheckBox245.Name = "CheckBox245";
			this.CheckBox245.Size = new Size(40, 24);
			this.CheckBox245.TabIndex = 22;
			this.CheckBox245.Text = "Wed";
			this.CheckBox245.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox246.Appearance = Appearance.Button;
			this.CheckBox246.Location = new Point(352, 16);
			this.CheckBox246.Name = "CheckBox246";
			this.CheckBox246.Size = new Size(40, 24);
			this.CheckBox246.TabIndex = 23;
			this.CheckBox246.Text = "Thu";
			this.CheckBox246.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox247.Appearance = Appearance.Button;
			this.CheckBox247.Location = new Point(432, 16);
			this.CheckBox247.Name = "CheckBox247";
			this.CheckBox247.Size = new Size(40, 24);
			this.CheckBox247.TabIndex = 25;
			this.CheckBox247.Text = "Sat";
			this.CheckBox247.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox248.Appearance = Appearance.Button;
			this.CheckBox248.Location = new Point(472, 16);
			this.CheckBox248.Name = "CheckBox248";
			this.CheckBox248.Size = new Size(56, 24);
			this.CheckBox248.TabIndex = 26;
			this.CheckBox248.Text = "Holidays";
			this.CheckBox248.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox249.Appearance = Appearance.Button;
			this.CheckBox249.Location = new Point(392, 16);
			this.CheckBox249.Name = "CheckBox249";
			this.CheckBox249.Size = new Size(40, 24);
			this.CheckBox249.TabIndex = 24;
			this.CheckBox249.Text = "Fri";
			this.CheckBox249.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox250.Appearance = Appearance.Button;
			this.CheckBox250.Location = new Point(192, 16);
			this.CheckBox250.Name = "CheckBox250";
			this.CheckBox250.Size = new Size(40, 24);
			this.CheckBox250.TabIndex = 19;
			this.CheckBox250.Text = "Sun";
			this.CheckBox250.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox251.Appearance = Appearance.Button;
			this.CheckBox251.Location = new Point(232, 16);
			this.CheckBox251.Name = "CheckBox251";
			this.CheckBox251.Size = new Size(40, 24);
			this.CheckBox251.TabIndex = 20;
			this.CheckBox251.Text = "Mon";
			this.CheckBox251.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox252.Appearance = Appearance.Button;
			this.CheckBox252.Location = new Point(272, 16);
			this.CheckBox252.Name = "CheckBox252";
			this.CheckBox252.Size = new Size(40, 24);
			this.CheckBox252.TabIndex = 21;
			this.CheckBox252.Text = "Tue";
			this.CheckBox252.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox253.Appearance = Appearance.Button;
			this.CheckBox253.Location = new Point(312, 16);
			this.CheckBox253.Name = "CheckBox253";
			this.CheckBox253.Size = new Size(40, 24);
			this.CheckBox253.TabIndex = 22;
			this.CheckBox253.Text = "Wed";
			this.CheckBox253.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox254.Appearance = Appearance.Button;
			this.CheckBox254.Location = new Point(352, 16);
			this.CheckBox254.Name = "CheckBox254";
			this.CheckBox254.Size = new Size(40, 24);
			this.CheckBox254.TabIndex = 23;
			this.CheckBox254.Text = "Thu";
			this.CheckBox254.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox255.Appearance = Appearance.Button;
			this.CheckBox255.Location = new Point(432, 16);
			this.CheckBox255.Name = "CheckBox255";
			this.CheckBox255.Size = new Size(40, 24);
			this.CheckBox255.TabIndex = 25;
			this.CheckBox255.Text = "Sat";
			this.CheckBox255.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox256.Appearance = Appearance.Button;
			this.CheckBox256.Location = new Point(472, 16);
			this.CheckBox256.Name = "CheckBox256";
			this.CheckBox256.Size = new Size(56, 24);
			this.CheckBox256.TabIndex = 26;
			this.CheckBox256.Text = "Holidays";
			this.CheckBox256.TextAlign = ContentAlignment.MiddleCenter;
			//
			// GroupBox35
			//
			this.GroupBox35.Controls.Add(this.CheckBox257);
			this.GroupBox35.Controls.Add(this.CheckBox258);
			this.GroupBox35.Controls.Add(this.CheckBox259);
			this.GroupBox35.Controls.Add(this.CheckBox260);
			this.GroupBox35.Controls.Add(this.CheckBox261);
			this.GroupBox35.Controls.Add(this.CheckBox262);
			this.GroupBox35.Controls.Add(this.CheckBox263);
			this.GroupBox35.Controls.Add(this.CheckBox264);
			this.GroupBox35.Location = new Point(0, 48);
			this.GroupBox35.Name = "GroupBox35";
			this.GroupBox35.Size = new Size(544, 48);
			this.GroupBox35.TabIndex = 160;
			this.GroupBox35.TabStop = false;
			this.CheckBox257.Appearance = Appearance.Button;
			this.CheckBox257.Location = new Point(392, 16);
			this.CheckBox257.Name = "CheckBox257";
			this.CheckBox257.Size = new Size(40, 24);
			this.CheckBox257.TabIndex = 24;
			this.CheckBox257.Text = "Fri";
			this.CheckBox257.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox258.Appearance = Appearance.Button;
			this.CheckBox258.Location = new Point(192, 16);
			this.CheckBox258.Name = "CheckBox258";
			this.CheckBox258.Size = new Size(40, 24);
			this.CheckBox258.TabIndex = 19;
			this.CheckBox258.Text = "Sun";
			this.CheckBox258.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox259.Appearance = Appearance.Button;
			this.CheckBox259.Location = new Point(232, 16);
			this.CheckBox259.Name = "CheckBox259";
			this.CheckBox259.Size = new Size(40, 24);
			this.CheckBox259.TabIndex = 20;
			this.CheckBox259.Text = "Mon";
			this.CheckBox259.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox260.Appearance = Appearance.Button;
			this.CheckBox260.Location = new Point(272, 16);
			this.CheckBox260.Name = "CheckBox260";
			this.CheckBox260.Size = new Size(40, 24);
			this.CheckBox260.TabIndex = 21;
			this.CheckBox260.Text = "Tue";
			this.CheckBox260.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox261.Appearance = Appearance.Button;
			this.CheckBox261.Location = new Point(312, 16);
			this.CheckBox261.Name = "CheckBox261";
			this.CheckBox261.Size = new Size(40, 24);
			this.CheckBox261.TabIndex = 22;
			this.CheckBox261.Text = "Wed";
			this.CheckBox261.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox262.Appearance = Appearance.Button;
			this.CheckBox262.Location = new Point(352, 16);
			this.CheckBox262.Name = "CheckBox262";
			this.CheckBox262.Size = new Size(40, 24);
			this.CheckBox262.TabIndex = 23;
			this.CheckBox262.Text = "Thu";
			this.CheckBox262.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox263.Appearance = Appearance.Button;
			this.CheckBox263.Location = new Point(432, 16);
			this.CheckBox263.Name = "CheckBox263";
			this.CheckBox263.Size = new Size(40, 24);
			this.CheckBox263.TabIndex = 25;
			this.CheckBox263.Text = "Sat";
			this.CheckBox263.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox264.Appearance = Appearance.Button;
			this.CheckBox264.Location = new Point(472, 16);
			this.CheckBox264.Name = "CheckBox264";
			this.CheckBox264.Size = new Size(56, 24);
			this.CheckBox264.TabIndex = 26;
			this.CheckBox264.Text = "Holidays";
			this.CheckBox264.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox265.Appearance = Appearance.Button;
			this.CheckBox265.Location = new Point(392, 16);
			this.CheckBox265.Name = "CheckBox265";
			this.CheckBox265.Size = new Size(40, 24);
			this.CheckBox265.TabIndex = 24;
			this.CheckBox265.Text = "Fri";
			this.CheckBox265.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox266.Appearance = Appearance.Button;
			this.CheckBox266.Location = new Point(192, 16);
			this.CheckBox266.Name = "CheckBox266";
			this.CheckBox266.Size = new Size(40, 24);
			this.CheckBox266.TabIndex = 19;
			this.CheckBox266.Text = "Sun";
			this.CheckBox266.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox267.Appearance = Appearance.Button;
			this.CheckBox267.Location = new Point(232, 16);
			this.CheckBox267.Name = "CheckBox267";
			this.CheckBox267.Size = new Size(40, 24);
			this.CheckBox267.TabIndex = 20;
			this.CheckBox267.Text = "Mon";
			this.CheckBox267.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox268.Appearance = Appearance.Button;
			this.CheckBox268.Location = new Point(272, 16);
			this.CheckBox268.Name = "CheckBox268";
			this.CheckBox268.Size = new Size(40, 24);
			this.CheckBox268.TabIndex = 21;
			this.CheckBox268.Text = "Tue";
			this.CheckBox268.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox269.Appearance = Appearance.Button;
			this.CheckBox269.Location = new Point(312, 16);
			this.CheckBox269.Name = "CheckBox269";
			this.CheckBox269.Size = new Size(40, 24);
			this.CheckBox269.TabIndex = 22;
			this.CheckBox269.Text = "Wed";
			this.CheckBox269.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox270.Appearance = Appearance.Button;
			this.CheckBox270.Location = new Point(352, 16);
			this.CheckBox270.Name = "CheckBox270";
			this.CheckBox270.Size = new Size(40, 24);
			this.CheckBox270.TabIndex = 23;
			this.CheckBox270.Text = "Thu";
			this.CheckBox270.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox271.Appearance = Appearance.Button;
			this.CheckBox271.Location = new Point(432, 16);
			this.CheckBox271.Name = "CheckBox271";
			this.CheckBox271.Size = new Size(40, 24);
			this.CheckBox271.TabIndex = 25;
			this.CheckBox271.Text = "Sat";
			this.CheckBox271.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox272.Appearance = Appearance.Button;
			this.CheckBox272.Location = new Point(472, 16);
			this.CheckBox272.Name = "CheckBox272";
			this.CheckBox272.Size = new Size(56, 24);
			this.CheckBox272.TabIndex = 26;
			this.CheckBox272.Text = "Holidays";
			this.CheckBox272.TextAlign = ContentAlignment.MiddleCenter;
			//
			// _End3
			//
			this._End3.Location = new Point(152, 184);
			this._End3.MaxLength = 4;
			this._End3.Name = "_End3";
			this._End3.Size = new Size(48, 20);
			this._End3.TabIndex = 212;
			//
			// _Start3
			//
			this._Start3.Location = new Point(88, 184);
			this._Start3.MaxLength = 4;
			this._Start3.Name = "_Start3";
			this._Start3.Size = new Size(48, 20);
			this._Start3.TabIndex = 211;
			//
			// Label15
			//
			this.Label15.Location = new Point(24, 184);
			this.Label15.Name = "Label15";
			this.Label15.Size = new Size(56, 24);
			this.Label15.TabIndex = 213;
			this.Label15.Text = "Interval 3:";
			this.Label15.TextAlign = ContentAlignment.MiddleCenter;
			//
			// GroupBox24
			//
			this.GroupBox24.Controls.Add(this.TextBox26);
			this.GroupBox24.Controls.Add(this.TextBox27);
			this.GroupBox24.Controls.Add(this.Label16);
			this.GroupBox24.Controls.Add(this.GroupBox25);
			this.GroupBox24.Controls.Add(this.GroupBox29);
			this.GroupBox24.Controls.Add(this.CheckBox217);
			this.GroupBox24.Controls.Add(this.CheckBox218);
			this.GroupBox24.Controls.Add(this.CheckBox219);
			this.GroupBox24.Controls.Add(this.CheckBox220);
			this.GroupBox24.Controls.Add(this.CheckBox221);
			this.GroupBox24.Controls.Add(this.CheckBox222);
			this.GroupBox24.Controls.Add(this.CheckBox223);
			this.GroupBox24.Controls.Add(this.CheckBox224);
			this.GroupBox24.Location = new Point(16, 168);
			this.GroupBox24.Name = "GroupBox24";
			this.GroupBox24.Size = new Size(544, 48);
			this.GroupBox24.TabIndex = 214;
			this.GroupBox24.TabStop = false;
			this.TextBox26.Location = new Point(136, 16);
			this.TextBox26.Name = "TextBox26";
			this.TextBox26.Size = new Size(48, 20);
			this.TextBox26.TabIndex = 162;
			this.TextBox27.Location = new Point(72, 16);
			this.TextBox27.Name = "TextBox27";
			this.TextBox27.Size = new Size(48, 20);
			this.TextBox27.TabIndex = 161;
			this.Label16.Location = new Point(8, 16);
			this.Label16.Name = "Label16";
			this.Label16.Size = new Size(56, 24);
			this.Label16.TabIndex = 163;
			this.Label16.Text = "Interval 1:";
			this.Label16.TextAlign = ContentAlignment.MiddleCenter;
			//
			// GroupBox25
			//
			this.GroupBox25.Controls.Add(this.TextBox28);
			this.GroupBox25.Controls.Add(this.TextBox29);
			this.GroupBox25.Controls.Add(this.Label17);
			this.GroupBox25.Controls.Add(this.GroupBox26);
			this.GroupBox25.Controls.Add(this.GroupBox28);
			this.GroupBox25.Controls.Add(this.CheckBox201);
			this.GroupBox25.Controls.Add(this.CheckBox202);
			this.GroupBox25.Controls.Add(this.CheckBox203);
			this.GroupBox25.Controls.Add(this.CheckBox204);
			this.GroupBox25.Controls.Add(this.CheckBox205);
			this.GroupBox25.Controls.Add(this.CheckBox206);
			this.GroupBox25.Controls.Add(this.CheckBox207);
			this.GroupBox25.Controls.Add(this.CheckBox208);
			this.GroupBox25.Location = new Point(0, 0);
			this.GroupBox25.Name = "GroupBox25";
			this.GroupBox25.Size = new Size(544, 48);
			this.GroupBox25.TabIndex = 164;
			this.GroupBox25.TabStop = false;
			this.TextBox28.Location = new Point(136, 16);
			this.TextBox28.Name = "TextBox28";
			this.TextBox28.Size = new Size(48, 20);
			this.TextBox28.TabIndex = 162;
			this.TextBox29.Location = new Point(72, 16);
			this.TextBox29.Name = "TextBox29";
			this.TextBox29.Size = new Size(48, 20);
			this.TextBox29.TabIndex = 161;
			this.Label17.Location = new Point(8, 16);
			this.Label17.Name = "Label17";
			this.Label17.Size = new Size(56, 24);
			this.Label17.TabIndex = 163;
			this.Label17.Text = "Interval 1:";
			this.Label17.TextAlign = ContentAlignment.MiddleCenter;
			//
			// GroupBox26
			//
			this.GroupBox26.Controls.Add(this.GroupBox27);
			this.GroupBox26.Controls.Add(this._Fri3);
			this.GroupBox26.Controls.Add(this._Sun3);
			this.GroupBox26.Controls.Add(this._Mon3);
			this.GroupBox26.Controls.Add(this._Tue3);
			this.GroupBox26.Controls.Add(this._Wed3);
			this.GroupBox26.Controls.Add(this._Thu3);
			this.GroupBox26.Controls.Add(this._Sat3);
			this.GroupBox26.Controls.Add(this._Hol3);
			this.GroupBox26.Location = new Point(0, 0);
			this.GroupBox26.Name = "GroupBox26";
			this.GroupBox26.Size = new Size(544, 48);
			this.GroupBox26.TabIndex = 164;
			this.GroupBox26.TabStop = false;
			//
			// GroupBox27
			//
			this.GroupBox27.Controls.Add(this.CheckBox177);
			this.GroupBox27.Controls.Add(this.CheckBox178);
			this.GroupBox27.Controls.Add(this.CheckBox179);
			this.GroupBox27.Controls.Add(this.CheckBox180);
			this.GroupBox27.Controls.Add(this.CheckBox181);
			this.GroupBox27.Controls.Add(this.CheckBox182);
			this.GroupBox27.Controls.Add(this.CheckBox183);
			this.GroupBox27.Controls.Add(this.CheckBox184);
			this.GroupBox27.Location = new Point(0, 48);
			this.GroupBox27.Name = "GroupBox27";
			this.GroupBox27.Size = new Size(544, 48);
			this.GroupBox27.TabIndex = 160;
			this.GroupBox27.TabStop = false;
			this.CheckBox177.Appearance = Appearance.Button;
			this.CheckBox177.Location = new Point(392, 16);
			this.CheckBox177.Name = "CheckBox177";
			this.CheckBox177.Size = new Size(40, 24);
			this.CheckBox177.TabIndex = 24;
			this.CheckBox177.Text = "Fri";
			this.CheckBox177.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox178.Appearance = Appearance.Button;
			this.CheckBox178.Location = new Point(192, 16);
			this.CheckBox178.Name = "CheckBox178";
			this.CheckBox178.Size = new Size(40, 24);
			this.CheckBox178.TabIndex = 19;
			this.CheckBox178.Text = "Sun";
			this.CheckBox178.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox179.Appearance = Appearance.Button;
			this.CheckBox179.Location = new Point(232, 16);
			this.CheckBox179.Name = "CheckBox179";
			this.CheckBox179.Size = new Size(40, 24);
			this.CheckBox179.TabIndex = 20;
			this.CheckBox179.Text = "Mon";
			this.CheckBox179.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox180.Appearance = Appearance.Button;
			this.CheckBox180.Location = new Point(272, 16);
			this.CheckBox180.Name = "CheckBox180";
			this.CheckBox180.Size = new Size(40, 24);
			this.CheckBox180.TabIndex = 21;
			this.CheckBox180.Text = "Tue";
			this.CheckBox180.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox181.Appearance = Appearance.Button;
			this.CheckBox181.Location = new Point(312, 16);
			this.CheckBox181.Name = "CheckBox181";
			this.CheckBox181.Size = new Size(40, 24);
			this.CheckBox181.TabIndex = 22;
			this.CheckBox181.Text = "Wed";
			this.CheckBox181.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox182.Appearance = Appearance.Button;
			this.CheckBox182.Location = new Point(352, 16);
			this.CheckBox182.Name = "CheckBox182";
			this.CheckBox182.Size = new Size(40, 24);
			this.CheckBox182.TabIndex = 23;
			this.CheckBox182.Text = "Thu";
			this.CheckBox182.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox183.Appearance = Appearance.Button;
			this.CheckBox183.Location = new Point(432, 16);
			this.CheckBox183.Name = "CheckBox183";
			this.CheckBox183.Size = new Size(40, 24);
			this.CheckBox183.TabIndex = 25;
			this.CheckBox183.Text = "Sat";
			this.CheckBox183.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox184.Appearance = Appearance.Button;
			this.CheckBox184.Location = new Point(472, 16);
			this.CheckBox184.Name = "CheckBox184";
			this.CheckBox184.Size = new Size(56, 24);
			this.CheckBox184.TabIndex = 26;
			this.CheckBox184.Text = "Holidays";
			this.CheckBox184.TextAlign = ContentAlignment.MiddleCenter;
			//
			// _Fri3
			//
			this._Fri3.Appearance = Appearance.Button;
			this._Fri3.BackColor = Color.Red;
			this._Fri3.ForeColor = Color.White;
			this._Fri3.Location = new Point(392, 16);
			this._Fri3.Name = "_Fri3";
			this._Fri3.Size = new Size(40, 24);
			this._Fri3.TabIndex = 24;
			this._Fri3.Text = "Fri";
			this._Fri3.TextAlign = ContentAlignment.MiddleCenter;
			this._Fri3.UseVisualStyleBackColor = false;
			//
			// _Sun3
			//
			this._Sun3.Appearance = Appearance.Button;
			this._Sun3.BackColor = Color.Red;
			this._Sun3.ForeColor = Color.White;
			this._Sun3.Location = new Point(192, 16);
			this._Sun3.Name = "_Sun3";
			this._Sun3.Size = new Size(40, 24);
			this._Sun3.TabIndex = 19;
			this._Sun3.Text = "Sun";
			this._Sun3.TextAlign = ContentAlignment.MiddleCenter;
			this._Sun3.UseVisualStyleBackColor = false;
			//
			// _Mon3
			//
			this._Mon3.Appearance = Appearance.Button;
			this._Mon3.BackColor = Color.Red;
			this._Mon3.ForeColor = Color.White;
			this._Mon3.Location = new Point(232, 16);
			this._Mon3.Name = "_Mon3";
			this._Mon3.Size = new Size(40, 24);
			this._Mon3.TabIndex = 20;
			this._Mon3.Text = "Mon";
			this._Mon3.TextAlign = ContentAlignment.MiddleCenter;
			this._Mon3.UseVisualStyleBackColor = false;
			//
			// _Tue3
			//
			this._Tue3.Appearance = Appearance.Button;
			this._Tue3.BackColor = Color.Red;
			this._Tue3.ForeColor = Color.White;
			this._Tue3.Location = new Point(272, 16);
			this._Tue3.Name = "_Tue3";
			this._Tue3.Size = new Size(40, 24);
			this._Tue3.TabIndex = 21;
			this._Tue3.Text = "Tue";
			this._Tue3.TextAlign = ContentAlignment.MiddleCenter;
			this._Tue3.UseVisualStyleBackColor = false;
			//
			// _Wed3
			//
			this._Wed3.Appearance = Appearance.Button;
			this._Wed3.BackColor = Color.Red;
			this._Wed3.ForeColor = Color.White;
			this._Wed3.Location = new Point(312, 16);
			this._Wed3.Name = "_Wed3";
			this._Wed3.Size = new Size(40, 24);
			this._Wed3.TabIndex = 22;
			this._Wed3.Text = "Wed";
			this._Wed3.TextAlign = ContentAlignment.MiddleCenter;
			this._Wed3.UseVisualStyleBackColor = false;
			//
			// _Thu3
			//
			this._Thu3.Appearance = Appearance.Button;
			this._Thu3.BackColor = Color.Red;
			this._Thu3.ForeColor = Color.White;
			this._Thu3.Location = new Point(352, 16);
			this._Thu3.Name = "_Thu3";
			this._Thu3.Size = new Size(40, 24);
			this._Thu3.TabIndex = 23;
			this._Thu3.Text = "Thu";
			this._Thu3.TextAlign = ContentAlignment.MiddleCenter;
			this._Thu3.UseVisualStyleBackColor = false;
			//
			// _Sat3
			//
			this._Sat3.Appearance = Appearance.Button;
			this._Sat3.BackColor = Color.Red;
			this._Sat3.ForeColor = Color.White;
			this._Sat3.Location = new Point(432, 16);
			this._Sat3.Name = "_Sat3";
			this._Sat3.Size = new Size(40, 24);
			this._Sat3.TabIndex = 25;
			this._Sat3.Text = "Sat";
			this._Sat3.TextAlign = ContentAlignment.MiddleCenter;
			this._Sat3.UseVisualStyleBackColor = false;
			//
			// _Hol3
			//
			this._Hol3.Appearance = Appearance.Button;
			this._Hol3.BackColor = Color.Red;
			this._Hol3.ForeColor = Color.White;
			this._Hol3.Location = new Point(472, 16);
			this._Hol3.Name = "_Hol3";
			this._Hol3.Size = new Size(64, 24);
			this._Hol3.TabIndex = 26;
			this._Hol3.Text = "Holidays";
			this._Hol3.TextAlign = ContentAlignment.MiddleCenter;
			this._Hol3.UseVisualStyleBackColor = false;
			//
			// GroupBox28
			//
			this.GroupBox28.Controls.Add(this.CheckBox193);
			this.GroupBox28.Controls.Add(this.CheckBox194);
			this.GroupBox28.Controls.Add(this.CheckBox195);
			this.GroupBox28.Controls.Add(this.CheckBox196);
			this.GroupBox28.Controls.Add(this.CheckBox197);
			this.GroupBox28.Controls.Add(this.CheckBox198);
			this.GroupBox28.Controls.Add(this.CheckBox199);
			this.GroupBox28.Controls.Add(this.CheckBox200);
			this.GroupBox28.Location = new Point(0, 48);
			this.GroupBox28.Name = "GroupBox28";
			this.GroupBox28.Size = new Size(544, 48);
			this.GroupBox28.TabIndex = 160;
			this.GroupBox28.TabStop = false;
			this.CheckBox193.Appearance = Appearance.Button;
			this.CheckBox193.Location = new Point(392, 16);
			this.CheckBox193.Name = "CheckBox193";
			this.CheckBox193.Size = new Size(40, 24);
			this.CheckBox193.TabIndex = 24;
			this.CheckBox193.Text = "Fri";
			this.CheckBox193.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox194.Appearance = Appearance.Button;
			this.CheckBox194.Location = new Point(192, 16);
			this.CheckBox194.Name = "CheckBox194";
			this.CheckBox194.Size = new Size(40, 24);
			this.CheckBox194.TabIndex = 19;
			this.CheckBox194.Text = "Sun";
			this.CheckBox194.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox195.Appearance = Appearance.Button;
			this.CheckBox195.Location = new Point(232, 16);
			this.CheckBox195.Name = "CheckBox195";
			this.CheckBox195.Size = new Size(40, 24);
			this.CheckBox195.TabIndex = 20;
			this.CheckBox195.Text = "Mon";
			this.CheckBox195.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox196.Appearance = Appearance.Button;
			this.CheckBox196.Location = new Point(272, 16);
			this.CheckBox196.Name = "CheckBox196";
			this.CheckBox196.Size = new Size(40, 24);
			this.CheckBox196.TabIndex = 21;
			this.CheckBox196.Text = "Tue";
			this.CheckBox196.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox197.Appearance = Appearance.Button;
			this.CheckBox197.Location = new Point(312, 16);
			this.CheckBox197.Name = "CheckBox197";
			this.CheckBox197.Size = new Size(40, 24);
			this.CheckBox197.TabIndex = 22;
			this.CheckBox197.Text = "Wed";
			this.CheckBox197.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox198.Appearance = Appearance.Button;
			this.CheckBox198.Location = new Point(352, 16);
			this.CheckBox198.Name = "CheckBox198";
			this.CheckBox198.Size = new Size(40, 24);
			this.CheckBox198.TabIndex = 23;
			this.CheckBox198.Text = "Thu";
			this.CheckBox198.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox199.Appearance = Appearance.Button;
			this.CheckBox199.Location = new Point(432, 16);
			this.CheckBox199.Name = "CheckBox199";
			this.CheckBox199.Size = new Size(40, 24);
			this.CheckBox199.TabIndex = 25;
			this.CheckBox199.Text = "Sat";
			this.CheckBox199.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox200.Appearance = Appearance.Button;
			this.CheckBox200.Location = new Point(472, 16);
			this.CheckBox200.Name = "CheckBox200";
			this.CheckBox200.Size = new Size(56, 24);
			this.CheckBox200.TabIndex = 26;
			this.CheckBox200.Text = "Holidays";
			this.CheckBox200.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox201.Appearance = Appearance.Button;
			this.CheckBox201.Location = new Point(392, 16);
			this.CheckBox201.Name = "CheckBox201";
			this.CheckBox201.Size = new Size(40, 24);
			this.CheckBox201.TabIndex = 24;
			this.CheckBox201.Text = "Fri";
			this.CheckBox201.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox202.Appearance = Appearance.Button;
			this.CheckBox202.Location = new Point(192, 16);
			this.CheckBox202.Name = "CheckBox202";
			this.CheckBox202.Size = new Size(40, 24);
			this.CheckBox202.TabIndex = 19;
			this.CheckBox202.Text = "Sun";
			this.CheckBox202.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox203.Appearance = Appearance.Button;
			this.CheckBox203.Location = new Point(232, 16);
			this.CheckBox203.Name = "CheckBox203";
			this.CheckBox203.Size = new Size(40, 24);
			this.CheckBox203.TabIndex = 20;
			this.CheckBox203.Text = "Mon";
			this.CheckBox203.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox204.Appearance = Appearance.Button;
			this.CheckBox204.Location = new Point(272, 16);
			this.CheckBox204.Name = "CheckBox204";
			this.CheckBox204.Size = new Size(40, 24);
			this.CheckBox204.TabIndex = 21;
			this.CheckBox204.Text = "Tue";
			this.CheckBox204.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox205.Appearance = Appearance.Button;
			this.CheckBox205.Location = new Point(312, 16);
			this.CheckBox205.Name = "CheckBox205";
			this.CheckBox205.Size = new Size(40, 24);
			this.CheckBox205.TabIndex = 22;
			this.CheckBox205.Text = "Wed";
			this.CheckBox205.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox206.Appearance = Appearance.Button;
			this.CheckBox206.Location = new Point(352, 16);
			this.CheckBox206.Name = "CheckBox206";
			this.CheckBox206.Size = new Size(40, 24);
			this.CheckBox206.TabIndex = 23;
			this.CheckBox206.Text = "Thu";
			this.CheckBox206.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox207.Appearance = Appearance.Button;
			this.CheckBox207.Location = new Point(432, 16);
			this.CheckBox207.Name = "CheckBox207";
			this.CheckBox207.Size = new Size(40, 24);
			this.CheckBox207.TabIndex = 25;
			this.CheckBox207.Text = "Sat";
			this.CheckBox207.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox208.Appearance = Appearance.Button;
			this.CheckBox208.Location = new Point(472, 16);
			this.CheckBox208.Name = "CheckBox208";
			this.CheckBox208.Size = new Size(56, 24);
			this.CheckBox208.TabIndex = 26;
			this.CheckBox208.Text = "Holidays";
			this.CheckBox208.TextAlign = ContentAlignment.MiddleCenter;
			//
			// GroupBox29
			//
			this.GroupBox29.Controls.Add(this.CheckBox209);
			this.GroupBox29.Controls.Add(this.CheckBox210);
			this.GroupBox29.Controls.Add(this.CheckBox211);
			this.GroupBox29.Controls.Add(this.CheckBox212);
			this.GroupBox29.Controls.Add(this.CheckBox213);
			this.GroupBox29.Controls.Add(this.CheckBox214);
			this.GroupBox29.Controls.Add(this.CheckBox215);
			this.GroupBox29.Controls.Add(this.CheckBox216);
			this.GroupBox29.Location = new Point(0, 48);
			this.GroupBox29.Name = "GroupBox29";
			this.GroupBox29.Size = new Size(544, 48);
			this.GroupBox29.TabIndex = 160;
			this.GroupBox29.TabStop = false;
			this.CheckBox209.Appearance = Appearance.Button;
			this.CheckBox209.Location = new Point(392, 16);
			this.CheckBox209.Name = "CheckBox209";
			this.CheckBox209.Size = new Size(40, 24);
			this.CheckBox209.TabIndex = 24;
			this.CheckBox209.Text = "Fri";
			this.CheckBox209.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox210.Appearance = Appearance.Button;
			this.CheckBox210.Location = new Point(192, 16);
			this.CheckBox210.Name = "CheckBox210";
			this.CheckBox210.Size = new Size(40, 24);
			this.CheckBox210.TabIndex = 19;
			this.CheckBox210.Text = "Sun";
			this.CheckBox210.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox211.Appearance = Appearance.Button;
			this.CheckBox211.Location = new Point(232, 16);
			this.CheckBox211.Name = "CheckBox211";
			this.CheckBox211.Size = new Size(40, 24);
			this.CheckBox211.TabIndex = 20;
			this.CheckBox211.Text = "Mon";
			this.CheckBox211.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox212.Appearance = Appearance.Button;
			this.CheckBox212.Location = new Point(272, 16);
			this.CheckBox212.Name = "CheckBox212";
			this.CheckBox212.Size = new Size(40, 24);
			this.CheckBox212.TabIndex = 21;
			this.CheckBox212.Text = "Tue";
			this.CheckBox212.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox213.Appearance = Appearance.Button;
			this.CheckBox213.Location = new Point(312, 16);
			this.CheckBox213.Name = "CheckBox213";
			this.CheckBox213.Size = new Size(40, 24);
			this.CheckBox213.TabIndex = 22;
			this.CheckBox213.Text = "Wed";
			this.CheckBox213.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox214.Appearance = Appearance.Button;
			this.CheckBox214.Location = new Point(352, 16);
			this.CheckBox214.Name = "CheckBox214";
			this.CheckBox214.Size = new Size(40, 24);
			this.CheckBox214.TabIndex = 23;
			this.CheckBox214.Text = "Thu";
			this.CheckBox214.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox215.Appearance = Appearance.Button;
			this.CheckBox215.Location = new Point(432, 16);
			this.CheckBox215.Name = "CheckBox215";
			this.CheckBox215.Size = new Size(40, 24);
			this.CheckBox215.TabIndex = 25;
			this.CheckBox215.Text = "Sat";
			this.CheckBox215.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox216.Appearance = Appearance.Button;
			this.CheckBox216.Location = new Point(472, 16);
			this.CheckBox216.Name = "CheckBox216";
			this.CheckBox216.Size = new Size(56, 24);
			this.CheckBox216.TabIndex = 26;
			this.CheckBox216.Text = "Holidays";
			this.CheckBox216.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox217.Appearance = Appearance.Button;
			this.CheckBox217.Location = new Point(392, 16);
			this.CheckBox217.Name = "CheckBox217";
			this.CheckBox217.Size = new Size(40, 24);
			this.CheckBox217.TabIndex = 24;
			this.CheckBox217.Text = "Fri";
			this.CheckBox217.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox218.Appearance = Appearance.Button;
			this.CheckBox218.Location = new Point(192, 16);
			this.CheckBox218.Name = "CheckBox218";
			this.CheckBox218.Size = new Size(40, 24);
			this.CheckBox218.TabIndex = 19;
			this.CheckBox218.Text = "Sun";
			this.CheckBox218.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox219.Appearance = Appearance.Button;
			this.CheckBox219.Location = new Point(232, 16);
			this.CheckBox219.Name = "CheckBox219";
			this.CheckBox219.Size = new Size(40, 24);
			this.CheckBox219.TabIndex = 20;
			this.CheckBox219.Text = "Mon";
			this.CheckBox219.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox220.Appearance = Appearance.Button;
			this.CheckBox220.Location = new Point(272, 16);
			this.CheckBox220.Name = "CheckBox220";
			this.CheckBox220.Size = new Size(40, 24);
			this.CheckBox220.TabIndex = 21;
			this.CheckBox220.Text = "Tue";
			this.CheckBox220.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox221.Appearance = Appearance.Button;
			this.CheckBox221.Location = new Point(312, 16);
			this.CheckBox221.Name = "CheckBox221";
			this.CheckBox221.Size = new Size(40, 24);
			this.CheckBox221.TabIndex = 22;
			this.CheckBox221.Text = "Wed";
			this.CheckBox221.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox222.Appearance = Appearance.Button;
			this.CheckBox222.Location = new Point(352, 16);
			this.CheckBox222.Name = "CheckBox222";
			this.CheckBox222.Size = new Size(40, 24);
			this.CheckBox222.TabIndex = 23;
			this.CheckBox222.Text = "Thu";
			this.CheckBox222.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox223.Appearance = Appearance.Button;
			this.CheckBox223.Location = new Point(432, 16);
			this.CheckBox223.Name = "CheckBox223";
			this.CheckBox223.Size = new Size(40, 24);
			this.CheckBox223.TabIndex = 25;
			this.CheckBox223.Text = "Sat";
			this.CheckBox223.TextAlign = ContentAlignment.MiddleCenter;
			this.CheckBox224.Appearance = Appearance.Button;
			this.CheckBox224.Location = new Point(472, 16);
			this.CheckBox224.Name = "CheckBox224";
			this.CheckBox224.Size = new Size(56, 24);
			this.CheckBox224.TabIndex = 26;
			this.CheckBox224.Text = "Holidays";
			this.CheckBox224.TextAlign = ContentAlignment.MiddleCenter;
			//
			// _End4
			//
			this._End4.Location = new Point(152, 224);
			this._End4.MaxLength = 4;
			this._End4.Name = "_End4";
			this._End4.Size = new Size(48, 20);
			this._End4.TabIndex = 208;
			//
			// _Start4
			//
			this._Start4.Location = new Point(88, 224);
			this._Start4.MaxLength = 4;
			this._Start4.Name = "_Start4";
			this._Start4.Size = new Size(48, 20);
			this._Start4.TabIndex = 207;
			//
			// Label12
			//
			this.Label12.Location = new Point(24, 224);
			this.Label12.Name = "Label12";
			this.Label12.Size = new Size(56, 24);
			this.Label12.TabIndex = 209;
			this.Label12.Text = "Interval 4:";
			this.Label12.TextAlign = ContentAlignment.MiddleCenter;
			//
			// GroupBox18
			//
			this.GroupBox18.Controls.Add(this.TextBox20);
		}
	}
}
