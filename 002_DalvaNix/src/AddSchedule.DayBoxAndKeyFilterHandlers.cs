using System;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.VisualBasic;

namespace DalvaNix
{
	public partial class AddSchedule : Form
	{
		private void Start5_KeyPress1(object sender, KeyPressEventArgs e)
		{
			if ((e.KeyChar > '/' && e.KeyChar < ':') || e.KeyChar == '\b')
			{
				e.Handled = false;
			}
			else
			{
				e.Handled = true;
			}
		}

		private void Start6_KeyPress1(object sender, KeyPressEventArgs e)
		{
			if ((e.KeyChar > '/' && e.KeyChar < ':') || e.KeyChar == '\b')
			{
				e.Handled = false;
			}
			else
			{
				e.Handled = true;
			}
		}

		private void Start7_KeyPress1(object sender, KeyPressEventArgs e)
		{
			if ((e.KeyChar > '/' && e.KeyChar < ':') || e.KeyChar == '\b')
			{
				e.Handled = false;
			}
			else
			{
				e.Handled = true;
			}
		}

		private void Start8_KeyPress1(object sender, KeyPressEventArgs e)
		{
			if ((e.KeyChar > '/' && e.KeyChar < ':') || e.KeyChar == '\b')
			{
				e.Handled = false;
			}
			else
			{
				e.Handled = true;
			}
		}

		private void End1_KeyPress1(object sender, KeyPressEventArgs e)
		{
			if ((e.KeyChar > '/' && e.KeyChar < ':') || e.KeyChar == '\b')
			{
				e.Handled = false;
			}
			else
			{
				e.Handled = true;
			}
		}

		private void End2_KeyPress1(object sender, KeyPressEventArgs e)
		{
			if ((e.KeyChar > '/' && e.KeyChar < ':') || e.KeyChar == '\b')
			{
				e.Handled = false;
			}
			else
			{
				e.Handled = true;
			}
		}

		private void End3_KeyPress1(object sender, KeyPressEventArgs e)
		{
			if ((e.KeyChar > '/' && e.KeyChar < ':') || e.KeyChar == '\b')
			{
				e.Handled = false;
			}
			else
			{
				e.Handled = true;
			}
		}

		private void End4_KeyPress1(object sender, KeyPressEventArgs e)
		{
			if ((e.KeyChar > '/' && e.KeyChar < ':') || e.KeyChar == '\b')
			{
				e.Handled = false;
			}
			else
			{
				e.Handled = true;
			}
		}

		private void End5_KeyPress1(object sender, KeyPressEventArgs e)
		{
			if ((e.KeyChar > '/' && e.KeyChar < ':') || e.KeyChar == '\b')
			{
				e.Handled = false;
			}
			else
			{
				e.Handled = true;
			}
		}

		private void End6_KeyPress1(object sender, KeyPressEventArgs e)
		{
			if ((e.KeyChar > '/' && e.KeyChar < ':') || e.KeyChar == '\b')
			{
				e.Handled = false;
			}
			else
			{
				e.Handled = true;
			}
		}

		private void End7_KeyPress1(object sender, KeyPressEventArgs e)
		{
			if ((e.KeyChar > '/' && e.KeyChar < ':') || e.KeyChar == '\b')
			{
				e.Handled = false;
			}
			else
			{
				e.Handled = true;
			}
		}

		private void End8_KeyPress1(object sender, KeyPressEventArgs e)
		{
			if ((e.KeyChar > '/' && e.KeyChar < ':') || e.KeyChar == '\b')
			{
				e.Handled = false;
			}
			else
			{
				e.Handled = true;
			}
		}

		private void ScheduleName_KeyPress(object sender, KeyPressEventArgs e)
		{
			if (e.KeyChar == '[' | e.KeyChar == ']')
			{
				e.Handled = true;
			}
			else
			{
				e.Handled = false;
			}
		}

		private void CancelButton_Click(object sender, EventArgs e)
		{
			ButtonPressed = "CANCEL";
			Close();
		}
		private void Sun1_CheckedChanged(object sender, EventArgs e)
		{
			if (Sun1.Checked)
			{
				Sun1.BackColor = Color.Green;
			}
			else
			{
				Sun1.BackColor = Color.Red;
			}
		}

		private void Mon1_CheckedChanged(object sender, EventArgs e)
		{
			if (Mon1.Checked)
			{
				Mon1.BackColor = Color.Green;
			}
			else
			{
				Mon1.BackColor = Color.Red;
			}
		}

		private void Tue1_CheckedChanged(object sender, EventArgs e)
		{
			if (Tue1.Checked)
			{
				Tue1.BackColor = Color.Green;
			}
			else
			{
				Tue1.BackColor = Color.Red;
			}
		}

		private void Wed1_CheckedChanged(object sender, EventArgs e)
		{
			if (Wed1.Checked)
			{
				Wed1.BackColor = Color.Green;
			}
			else
			{
				Wed1.BackColor = Color.Red;
			}
		}

		private void Thu1_CheckedChanged(object sender, EventArgs e)
		{
			if (Thu1.Checked)
			{
				Thu1.BackColor = Color.Green;
			}
			else
			{
				Thu1.BackColor = Color.Red;
			}
		}

		private void Fri1_CheckedChanged(object sender, EventArgs e)
		{
			if (Fri1.Checked)
			{
				Fri1.BackColor = Color.Green;
			}
			else
			{
				Fri1.BackColor = Color.Red;
			}
		}

		private void Sat1_CheckedChanged(object sender, EventArgs e)
		{
			if (Sat1.Checked)
			{
				Sat1.BackColor = Color.Green;
			}
			else
			{
				Sat1.BackColor = Color.Red;
			}
		}

		private void Hol1_CheckedChanged(object sender, EventArgs e)
		{
			if (Hol1.Checked)
			{
				Hol1.BackColor = Color.Green;
			}
			else
			{
				Hol1.BackColor = Color.Red;
			}
		}

		private void Sun2_CheckedChanged(object sender, EventArgs e)
		{
			if (Sun2.Checked)
			{
				Sun2.BackColor = Color.Green;
			}
			else
			{
				Sun2.BackColor = Color.Red;
			}
		}

		private void Mon2_CheckedChanged(object sender, EventArgs e)
		{
			if (Mon2.Checked)
			{
				Mon2.BackColor = Color.Green;
			}
			else
			{
				Mon2.BackColor = Color.Red;
			}
		}

		private void Tue2_CheckedChanged(object sender, EventArgs e)
		{
			if (Tue2.Checked)
			{
				Tue2.BackColor = Color.Green;
			}
			else
			{
				Tue2.BackColor = Color.Red;
			}
		}

		private void Wed2_CheckedChanged(object sender, EventArgs e)
		{
			if (Wed2.Checked)
			{
				Wed2.BackColor = Color.Green;
			}
			else
			{
				Wed2.BackColor = Color.Red;
			}
		}

		private void Thu2_CheckedChanged(object sender, EventArgs e)
		{
			if (Thu2.Checked)
			{
				Thu2.BackColor = Color.Green;
			}
			else
			{
				Thu2.BackColor = Color.Red;
			}
		}

		private void Fri2_CheckedChanged(object sender, EventArgs e)
		{
			if (Fri2.Checked)
			{
				Fri2.BackColor = Color.Green;
			}
			else
			{
				Fri2.BackColor = Color.Red;
			}
		}

		private void Sat2_CheckedChanged(object sender, EventArgs e)
		{
			if (Sat2.Checked)
			{
				Sat2.BackColor = Color.Green;
			}
			else
			{
				Sat2.BackColor = Color.Red;
			}
		}

		private void Hol2_CheckedChanged(object sender, EventArgs e)
		{
			if (Hol2.Checked)
			{
				Hol2.BackColor = Color.Green;
			}
			else
			{
				Hol2.BackColor = Color.Red;
			}
		}

		private void Sun3_CheckedChanged(object sender, EventArgs e)
		{
			if (Sun3.Checked)
			{
				Sun3.BackColor = Color.Green;
			}
			else
			{
				Sun3.BackColor = Color.Red;
			}
		}

		private void Mon3_CheckedChanged(object sender, EventArgs e)
		{
			if (Mon3.Checked)
			{
				Mon3.BackColor = Color.Green;
			}
			else
			{
				Mon3.BackColor = Color.Red;
			}
		}

		private void Tue3_CheckedChanged(object sender, EventArgs e)
		{
			if (Tue3.Checked)
			{
				Tue3.BackColor = Color.Green;
			}
			else
			{
				Tue3.BackColor = Color.Red;
			}
		}

		private void Wed3_CheckedChanged(object sender, EventArgs e)
		{
			if (Wed3.Checked)
			{
				Wed3.BackColor = Color.Green;
			}
			else
			{
				Wed3.BackColor = Color.Red;
			}
		}

		private void Thu3_CheckedChanged(object sender, EventArgs e)
		{
			if (Thu3.Checked)
			{
				Thu3.BackColor = Color.Green;
			}
			else
			{
				Thu3.BackColor = Color.Red;
			}
		}

		private void Fri3_CheckedChanged(object sender, EventArgs e)
		{
			if (Fri3.Checked)
			{
				Fri3.BackColor = Color.Green;
			}
			else
			{
				Fri3.BackColor = Color.Red;
			}
		}

		private void Sat3_CheckedChanged(object sender, EventArgs e)
		{
			if (Sat3.Checked)
			{
				Sat3.BackColor = Color.Green;
			}
			else
			{
				Sat3.BackColor = Color.Red;
			}
		}

		private void Hol3_CheckedChanged(object sender, EventArgs e)
		{
			if (Hol3.Checked)
			{
				Hol3.BackColor = Color.Green;
			}
			else
			{
				Hol3.BackColor = Color.Red;
			}
		}

		private void Sun4_CheckedChanged(object sender, EventArgs e)
		{
			if (Sun4.Checked)
			{
				Sun4.BackColor = Color.Green;
			}
			else
			{
				Sun4.BackColor = Color.Red;
			}
		}

		private void Mon4_CheckedChanged(object sender, EventArgs e)
		{
			if (Mon4.Checked)
			{
				Mon4.BackColor = Color.Green;
			}
			else
			{
				Mon4.BackColor = Color.Red;
			}
		}

		private void Tue4_CheckedChanged(object sender, EventArgs e)
		{
			if (Tue4.Checked)
			{
				Tue4.BackColor = Color.Green;
			}
			else
			{
				Tue4.BackColor = Color.Red;
			}
		}

		private void Wed4_CheckedChanged(object sender, EventArgs e)
		{
			if (Wed4.Checked)
			{
				Wed4.BackColor = Color.Green;
			}
			else
			{
				Wed4.BackColor = Color.Red;
			}
		}

		private void Thu4_CheckedChanged(object sender, EventArgs e)
		{
			if (Thu4.Checked)
			{
				Thu4.BackColor = Color.Green;
			}
			else
			{
				Thu4.BackColor = Color.Red;
			}
		}

		private void Fri4_CheckedChanged(object sender, EventArgs e)
		{
			if (Fri4.Checked)
			{
				Fri4.BackColor = Color.Green;
			}
			else
			{
				Fri4.BackColor = Color.Red;
			}
		}

		private void Sat4_CheckedChanged(object sender, EventArgs e)
		{
			if (Sat4.Checked)
			{
				Sat4.BackColor = Color.Green;
			}
			else
			{
				Sat4.BackColor = Color.Red;
			}
		}

		private void Hol4_CheckedChanged(object sender, EventArgs e)
		{
			if (Hol4.Checked)
			{
				Hol4.BackColor = Color.Green;
			}
			else
			{
				Hol4.BackColor = Color.Red;
			}
		}

		private void Sun5_CheckedChanged(object sender, EventArgs e)
		{
			if (Sun5.Checked)
			{
				Sun5.BackColor = Color.Green;
			}
			else
			{
				Sun5.BackColor = Color.Red;
			}
		}

		private void Mon5_CheckedChanged(object sender, EventArgs e)
		{
			if (Mon5.Checked)
			{
				Mon5.BackColor = Color.Green;
			}
			else
			{
				Mon5.BackColor = Color.Red;
			}
		}

		private void Tue5_CheckedChanged(object sender, EventArgs e)
		{
			if (Tue5.Checked)
			{
				Tue5.BackColor = Color.Green;
			}
			else
			{
				Tue5.BackColor = Color.Red;
			}
		}

		private void Wed5_CheckedChanged(object sender, EventArgs e)
		{
			if (Wed5.Checked)
			{
				Wed5.BackColor = Color.Green;
			}
			else
			{
				Wed5.BackColor = Color.Red;
			}
		}

		private void Thu5_CheckedChanged(object sender, EventArgs e)
		{
			if (Thu5.Checked)
			{
				Thu5.BackColor = Color.Green;
			}
			else
			{
				Thu5.BackColor = Color.Red;
			}
		}

		private void Fri5_CheckedChanged(object sender, EventArgs e)
		{
			if (Fri5.Checked)
			{
				Fri5.BackColor = Color.Green;
			}
			else
			{
				Fri5.BackColor = Color.Red;
			}
		}

		private void Sat5_CheckedChanged(object sender, EventArgs e)
		{
			if (Sat5.Checked)
			{
				Sat5.BackColor = Color.Green;
			}
			else
			{
				Sat5.BackColor = Color.Red;
			}
		}

		private void Hol5_CheckedChanged(object sender, EventArgs e)
		{
			if (Hol5.Checked)
			{
				Hol5.BackColor = Color.Green;
			}
			else
			{
				Hol5.BackColor = Color.Red;
			}
		}

		private void Sun6_CheckedChanged(object sender, EventArgs e)
		{
			if (Sun6.Checked)
			{
				Sun6.BackColor = Color.Green;
			}
			else
			{
				Sun6.BackColor = Color.Red;
			}
		}

		private void Mon6_CheckedChanged(object sender, EventArgs e)
		{
			if (Mon6.Checked)
			{
				Mon6.BackColor = Color.Green;
			}
			else
			{
				Mon6.BackColor = Color.Red;
			}
		}

		private void Tue6_CheckedChanged(object sender, EventArgs e)
		{
			if (Tue6.Checked)
			{
				Tue6.BackColor = Color.Green;
			}
			else
			{
				Tue6.BackColor = Color.Red;
			}
		}

		private void Wed6_CheckedChanged(object sender, EventArgs e)
		{
			if (Wed6.Checked)
			{
				Wed6.BackColor = Color.Green;
			}
			else
			{
				Wed6.BackColor = Color.Red;
			}
		}

		private void Thu6_CheckedChanged(object sender, EventArgs e)
		{
			if (Thu6.Checked)
			{
				Thu6.BackColor = Color.Green;
			}
			else
			{
				Thu6.BackColor = Color.Red;
			}
		}

		private void Fri6_CheckedChanged(object sender, EventArgs e)
		{
			if (Fri6.Checked)
			{
				Fri6.BackColor = Color.Green;
			}
			else
			{
				Fri6.BackColor = Color.Red;
			}
		}

		private void Sat6_CheckedChanged(object sender, EventArgs e)
		{
			if (Sat6.Checked)
			{
				Sat6.BackColor = Color.Green;
			}
			else
			{
				Sat6.BackColor = Color.Red;
			}
		}

		private void Hol6_CheckedChanged(object sender, EventArgs e)
		{
			if (Hol6.Checked)
			{
				Hol6.BackColor = Color.Green;
			}
			else
			{
				Hol6.BackColor = Color.Red;
			}
		}

		private void Sun7_CheckedChanged(object sender, EventArgs e)
		{
			if (Sun7.Checked)
			{
				Sun7.BackColor = Color.Green;
			}
			else
			{
				Sun7.BackColor = Color.Red;
			}
		}

		private void Mon7_CheckedChanged(object sender, EventArgs e)
		{
			if (Mon7.Checked)
			{
				Mon7.BackColor = Color.Green;
			}
			else
			{
				Mon7.BackColor = Color.Red;
			}
		}

		private void Tue7_CheckedChanged(object sender, EventArgs e)
		{
			if (Tue7.Checked)
			{
				Tue7.BackColor = Color.Green;
			}
			else
			{
				Tue7.BackColor = Color.Red;
			}
		}

		private void Wed7_CheckedChanged(object sender, EventArgs e)
		{
			if (Wed7.Checked)
			{
				Wed7.BackColor = Color.Green;
			}
			else
			{
				Wed7.BackColor = Color.Red;
			}
		}

		private void Thu7_CheckedChanged(object sender, EventArgs e)
		{
			if (Thu7.Checked)
			{
				Thu7.BackColor = Color.Green;
			}
			else
			{
				Thu7.BackColor = Color.Red;
			}
		}

		private void Fri7_CheckedChanged(object sender, EventArgs e)
		{
			if (Fri7.Checked)
			{
				Fri7.BackColor = Color.Green;
			}
			else
			{
				Fri7.BackColor = Color.Red;
			}
		}

		private void Sat7_CheckedChanged(object sender, EventArgs e)
		{
			if (Sat7.Checked)
			{
				Sat7.BackColor = Color.Green;
			}
			else
			{
				Sat7.BackColor = Color.Red;
			}
		}

		private void Hol7_CheckedChanged(object sender, EventArgs e)
		{
			if (Hol7.Checked)
			{
				Hol7.BackColor = Color.Green;
			}
			else
			{
				Hol7.BackColor = Color.Red;
			}
		}

		private void Sun8_CheckedChanged(object sender, EventArgs e)
		{
			if (Sun8.Checked)
			{
				Sun8.BackColor = Color.Green;
			}
			else
			{
				Sun8.BackColor = Color.Red;
			}
		}

		private void Mon8_CheckedChanged(object sender, EventArgs e)
		{
			if (Mon8.Checked)
			{
				Mon8.BackColor = Color.Green;
			}
			else
			{
				Mon8.BackColor = Color.Red;
			}
		}

		private void Tue8_CheckedChanged(object sender, EventArgs e)
		{
			if (Tue8.Checked)
			{
				Tue8.BackColor = Color.Green;
			}
			else
			{
				Tue8.BackColor = Color.Red;
			}
		}

		private void Wed8_CheckedChanged(object sender, EventArgs e)
		{
			if (Wed8.Checked)
			{
				Wed8.BackColor = Color.Green;
			}
			else
			{
				Wed8.BackColor = Color.Red;
			}
		}

		private void Thu8_CheckedChanged(object sender, EventArgs e)
		{
			if (Thu8.Checked)
			{
				Thu8.BackColor = Color.Green;
			}
			else
			{
				Thu8.BackColor = Color.Red;
			}
		}

		private void Fri8_CheckedChanged(object sender, EventArgs e)
		{
			if (Fri8.Checked)
			{
				Fri8.BackColor = Color.Green;
			}
			else
			{
				Fri8.BackColor = Color.Red;
			}
		}

		private void Sat8_CheckedChanged(object sender, EventArgs e)
		{
			if (Sat8.Checked)
			{
				Sat8.BackColor = Color.Green;
			}
			else
			{
				Sat8.BackColor = Color.Red;
			}
		}

		private void Hol8_CheckedChanged(object sender, EventArgs e)
		{
			if (Hol8.Checked)
			{
				Hol8.BackColor = Color.Green;
			}
			else
			{
				Hol8.BackColor = Color.Red;
			}
		}
	}
}
