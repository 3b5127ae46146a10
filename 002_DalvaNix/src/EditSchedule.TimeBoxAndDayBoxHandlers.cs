/*
 * Limits what can be typed into the schedule editor's time boxes to digits, pads those boxes to
 * four characters when they lose focus, and colors the day check boxes by their state. Most Start
 * and End boxes have two key handlers with the same test, and the key filter plus the focus-loss
 * padding turn a short digit entry such as 930 into 0930. The schedule name box blocks only the
 * two square bracket characters. The day and holiday handlers paint their own box green when it is
 * checked and red when it is cleared, each time the state changes. Cancel just calls Close.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace DalvaNix
{
	public partial class EditSchedule : Form
	{
		/// <summary>
		/// Accepts digit keys and Backspace and swallows every other character, so typing can put
		/// only digits into the box. Setting Handled to true stops the control from inserting the
		/// character; false lets it through.
		/// </summary>
		private void Start2_KeyPress(object sender, KeyPressEventArgs e)
		{
			// The checked context covers only comparisons of character codes, so nothing here can
			// overflow and it never throws.
			checked
			{
				// The & binds tighter than |, so this reads as (code is 48 through 57) or (code is
				// 8). For example, '5' is 53 and passes, '/' is 47 and ':' is 58 and both fail,
				// and Backspace is 8 and passes so entries can still be corrected. Both sides are
				// always evaluated because & and | do not short-circuit.
				if (Strings.AscW(e.KeyChar) > 47 & Strings.AscW(e.KeyChar) < 58 | Strings.AscW(e.KeyChar) == 8)
				{
					// Set explicitly rather than left at its default, so the result here replaces
					// any value an earlier handler of the same event may have set.
					e.Handled = false;
				}
				else
				{
					// Marking the event handled discards the key, so a letter such as 'a' (code
					// 97) or a colon never reaches the text.
					e.Handled = true;
				}
			}
		}

		/// <summary>
		/// Identical filter to the one above; it never reads sender, so its result depends only on
		/// the key typed.
		/// </summary>
		private void Start3_KeyPress(object sender, KeyPressEventArgs e)
		{
			checked
			{
				if (Strings.AscW(e.KeyChar) > 47 & Strings.AscW(e.KeyChar) < 58 | Strings.AscW(e.KeyChar) == 8)
				{
					e.Handled = false;
				}
				else
				{
					e.Handled = true;
				}
			}
		}

		/// <summary>
		/// Same digit-and-Backspace filter; both branches assign Handled, so the choice never
		/// depends on what ran before.
		/// </summary>
		private void Start4_KeyPress(object sender, KeyPressEventArgs e)
		{
			checked
			{
				if (Strings.AscW(e.KeyChar) > 47 & Strings.AscW(e.KeyChar) < 58 | Strings.AscW(e.KeyChar) == 8)
				{
					e.Handled = false;
				}
				else
				{
					e.Handled = true;
				}
			}
		}

		/// <summary>
		/// Same filter; control keys other than Backspace, such as Enter (code 13), fall outside
		/// both tests and are marked handled.
		/// </summary>
		private void Start5_KeyPress(object sender, KeyPressEventArgs e)
		{
			checked
			{
				if (Strings.AscW(e.KeyChar) > 47 & Strings.AscW(e.KeyChar) < 58 | Strings.AscW(e.KeyChar) == 8)
				{
					e.Handled = false;
				}
				else
				{
					e.Handled = true;
				}
			}
		}

		/// <summary>
		/// Same filter; a minus sign (45) or a full stop (46) lies just below 48 and is dropped, so
		/// negative or decimal values cannot be typed.
		/// </summary>
		private void Start6_KeyPress(object sender, KeyPressEventArgs e)
		{
			checked
			{
				if (Strings.AscW(e.KeyChar) > 47 & Strings.AscW(e.KeyChar) < 58 | Strings.AscW(e.KeyChar) == 8)
				{
					e.Handled = false;
				}
				else
				{
					e.Handled = true;
				}
			}
		}

		/// <summary>
		/// Same filter as the Start handlers above it.
		/// </summary>
		private void Start7_KeyPress(object sender, KeyPressEventArgs e)
		{
			checked
			{
				if (Strings.AscW(e.KeyChar) > 47 & Strings.AscW(e.KeyChar) < 58 | Strings.AscW(e.KeyChar) == 8)
				{
					e.Handled = false;
				}
				else
				{
					e.Handled = true;
				}
			}
		}

		/// <summary>
		/// Same filter; with every Start KeyPress method using this exact test, all start boxes
		/// take the same character set.
		/// </summary>
		private void Start8_KeyPress(object sender, KeyPressEventArgs e)
		{
			checked
			{
				if (Strings.AscW(e.KeyChar) > 47 & Strings.AscW(e.KeyChar) < 58 | Strings.AscW(e.KeyChar) == 8)
				{
					e.Handled = false;
				}
				else
				{
					e.Handled = true;
				}
			}
		}

		/// <summary>
		/// The End handlers apply the same test as the Start handlers, so start and end times
		/// accept the same digits and Backspace.
		/// </summary>
		private void End1_KeyPress(object sender, KeyPressEventArgs e)
		{
			checked
			{
				if (Strings.AscW(e.KeyChar) > 47 & Strings.AscW(e.KeyChar) < 58 | Strings.AscW(e.KeyChar) == 8)
				{
					e.Handled = false;
				}
				else
				{
					e.Handled = true;
				}
			}
		}

		/// <summary>
		/// Same digit-and-Backspace test for the End boxes.
		/// </summary>
		private void End2_KeyPress(object sender, KeyPressEventArgs e)
		{
			checked
			{
				if (Strings.AscW(e.KeyChar) > 47 & Strings.AscW(e.KeyChar) < 58 | Strings.AscW(e.KeyChar) == 8)
				{
					e.Handled = false;
				}
				else
				{
					e.Handled = true;
				}
			}
		}

		private void End3_KeyPress(object sender, KeyPressEventArgs e)
		{
			checked
			{
				if (Strings.AscW(e.KeyChar) > 47 & Strings.AscW(e.KeyChar) < 58 | Strings.AscW(e.KeyChar) == 8)
				{
					e.Handled = false;
				}
				else
				{
					e.Handled = true;
				}
			}
		}

		/// <summary>
		/// Same test; a space (32) is rejected, so a time cannot be typed with a separator such as
		/// "09 30".
		/// </summary>
		private void End4_KeyPress(object sender, KeyPressEventArgs e)
		{
			checked
			{
				if (Strings.AscW(e.KeyChar) > 47 & Strings.AscW(e.KeyChar) < 58 | Strings.AscW(e.KeyChar) == 8)
				{
					e.Handled = false;
				}
				else
				{
					e.Handled = true;
				}
			}
		}

		private void End5_KeyPress(object sender, KeyPressEventArgs e)
		{
			checked
			{
				if (Strings.AscW(e.KeyChar) > 47 & Strings.AscW(e.KeyChar) < 58 | Strings.AscW(e.KeyChar) == 8)
				{
					e.Handled = false;
				}
				else
				{
					e.Handled = true;
				}
			}
		}

		private void End6_KeyPress(object sender, KeyPressEventArgs e)
		{
			checked
			{
				if (Strings.AscW(e.KeyChar) > 47 & Strings.AscW(e.KeyChar) < 58 | Strings.AscW(e.KeyChar) == 8)
				{
					e.Handled = false;
				}
				else
				{
					e.Handled = true;
				}
			}
		}

		private void End7_KeyPress(object sender, KeyPressEventArgs e)
		{
			checked
			{
				if (Strings.AscW(e.KeyChar) > 47 & Strings.AscW(e.KeyChar) < 58 | Strings.AscW(e.KeyChar) == 8)
				{
					e.Handled = false;
				}
				else
				{
					e.Handled = true;
				}
			}
		}

		/// <summary>
		/// Same filter as the other End handlers.
		/// </summary>
		private void End8_KeyPress(object sender, KeyPressEventArgs e)
		{
			checked
			{
				if (Strings.AscW(e.KeyChar) > 47 & Strings.AscW(e.KeyChar) < 58 | Strings.AscW(e.KeyChar) == 8)
				{
					e.Handled = false;
				}
				else
				{
					e.Handled = true;
				}
			}
		}

		/// <summary>
		/// Pads the text on the left with zeros up to four characters: "930" becomes "0930", "7"
		/// becomes "0007", and an empty box becomes "0000". Text that is already four or more
		/// characters long comes back unchanged, because PadLeft only adds and never shortens.
		/// </summary>
		private void Start1_LostFocus(object sender, EventArgs e)
		{
			Start1.Text = Start1.Text.PadLeft(4, '0');
		}

		/// <summary>
		/// Same padding; a box holding "12345" keeps all five characters, since nothing here trims
		/// to four.
		/// </summary>
		private void Start2_LostFocus(object sender, EventArgs e)
		{
			Start2.Text = Start2.Text.PadLeft(4, '0');
		}

		private void Start3_LostFocus(object sender, EventArgs e)
		{
			Start3.Text = Start3.Text.PadLeft(4, '0');
		}

		private void Start4_LostFocus(object sender, EventArgs e)
		{
			Start4.Text = Start4.Text.PadLeft(4, '0');
		}

		/// <summary>
		/// Same four-character zero padding, applied when focus leaves the box.
		/// </summary>
		private void Start5_LostFocus(object sender, EventArgs e)
		{
			Start5.Text = Start5.Text.PadLeft(4, '0');
		}

		private void Start6_LostFocus(object sender, EventArgs e)
		{
			Start6.Text = Start6.Text.PadLeft(4, '0');
		}

		private void Start7_LostFocus(object sender, EventArgs e)
		{
			Start7.Text = Start7.Text.PadLeft(4, '0');
		}

		private void Start8_LostFocus(object sender, EventArgs e)
		{
			Start8.Text = Start8.Text.PadLeft(4, '0');
		}

		/// <summary>
		/// End boxes are padded the same way, so a start of "800" and an end of "1700" read "0800"
		/// and "1700" after focus moves on.
		/// </summary>
		private void End1_LostFocus(object sender, EventArgs e)
		{
			End1.Text = End1.Text.PadLeft(4, '0');
		}

		private void End2_LostFocus(object sender, EventArgs e)
		{
			End2.Text = End2.Text.PadLeft(4, '0');
		}

		private void End3_LostFocus(object sender, EventArgs e)
		{
			End3.Text = End3.Text.PadLeft(4, '0');
		}

		private void End4_LostFocus(object sender, EventArgs e)
		{
			End4.Text = End4.Text.PadLeft(4, '0');
		}

		/// <summary>
		/// Same padding; a box left holding "0" becomes "0000".
		/// </summary>
		private void End5_LostFocus(object sender, EventArgs e)
		{
			End5.Text = End5.Text.PadLeft(4, '0');
		}

		private void End6_LostFocus(object sender, EventArgs e)
		{
			End6.Text = End6.Text.PadLeft(4, '0');
		}

		private void End7_LostFocus(object sender, EventArgs e)
		{
			End7.Text = End7.Text.PadLeft(4, '0');
		}

		/// <summary>
		/// Same padding as the other End boxes.
		/// </summary>
		private void End8_LostFocus(object sender, EventArgs e)
		{
			End8.Text = End8.Text.PadLeft(4, '0');
		}

		/// <summary>
		/// Repeats the test of the KeyPress handlers above, so whichever of the two methods a box
		/// uses, digits and Backspace pass and everything else is dropped.
		/// </summary>
		private void Start1_KeyPress1(object sender, KeyPressEventArgs e)
		{
			checked
			{
				// Same (48 to 57) or 8 condition; '0' at 48 is the lowest digit accepted and '9'
				// at 57 the highest.
				if (Strings.AscW(e.KeyChar) > 47 & Strings.AscW(e.KeyChar) < 58 | Strings.AscW(e.KeyChar) == 8)
				{
					e.Handled = false;
				}
				else
				{
					e.Handled = true;
				}
			}
		}

		private void Start2_KeyPress1(object sender, KeyPressEventArgs e)
		{
			checked
			{
				if (Strings.AscW(e.KeyChar) > 47 & Strings.AscW(e.KeyChar) < 58 | Strings.AscW(e.KeyChar) == 8)
				{
					e.Handled = false;
				}
				else
				{
					e.Handled = true;
				}
			}
		}

		private void Start3_KeyPress1(object sender, KeyPressEventArgs e)
		{
			checked
			{
				if (Strings.AscW(e.KeyChar) > 47 & Strings.AscW(e.KeyChar) < 58 | Strings.AscW(e.KeyChar) == 8)
				{
					e.Handled = false;
				}
				else
				{
					e.Handled = true;
				}
			}
		}

		/// <summary>
		/// Same test as the other KeyPress1 handlers; if two filters ran for one key, both would
		/// reach the same Handled value.
		/// </summary>
		private void Start4_KeyPress1(object sender, KeyPressEventArgs e)
		{
			checked
			{
				if (Strings.AscW(e.KeyChar) > 47 & Strings.AscW(e.KeyChar) < 58 | Strings.AscW(e.KeyChar) == 8)
				{
					e.Handled = false;
				}
				else
				{
					e.Handled = true;
				}
			}
		}

		private void Start5_KeyPress1(object sender, KeyPressEventArgs e)
		{
			checked
			{
				if (Strings.AscW(e.KeyChar) > 47 & Strings.AscW(e.KeyChar) < 58 | Strings.AscW(e.KeyChar) == 8)
				{
					e.Handled = false;
				}
				else
				{
					e.Handled = true;
				}
			}
		}

		private void Start6_KeyPress1(object sender, KeyPressEventArgs e)
		{
			checked
			{
				if (Strings.AscW(e.KeyChar) > 47 & Strings.AscW(e.KeyChar) < 58 | Strings.AscW(e.KeyChar) == 8)
				{
					e.Handled = false;
				}
				else
				{
					e.Handled = true;
				}
			}
		}

		private void Start7_KeyPress1(object sender, KeyPressEventArgs e)
		{
			checked
			{
				if (Strings.AscW(e.KeyChar) > 47 & Strings.AscW(e.KeyChar) < 58 | Strings.AscW(e.KeyChar) == 8)
				{
					e.Handled = false;
				}
				else
				{
					e.Handled = true;
				}
			}
		}

		private void Start8_KeyPress1(object sender, KeyPressEventArgs e)
		{
			checked
			{
				if (Strings.AscW(e.KeyChar) > 47 & Strings.AscW(e.KeyChar) < 58 | Strings.AscW(e.KeyChar) == 8)
				{
					e.Handled = false;
				}
				else
				{
					e.Handled = true;
				}
			}
		}

		/// <summary>
		/// The End KeyPress1 handlers use the identical test, so their outcome matches the End
		/// KeyPress handlers key for key.
		/// </summary>
		private void End1_KeyPress1(object sender, KeyPressEventArgs e)
		{
			checked
			{
				if (Strings.AscW(e.KeyChar) > 47 & Strings.AscW(e.KeyChar) < 58 | Strings.AscW(e.KeyChar) == 8)
				{
					e.Handled = false;
				}
				else
				{
					e.Handled = true;
				}
			}
		}

		private void End2_KeyPress1(object sender, KeyPressEventArgs e)
		{
			checked
			{
				if (Strings.AscW(e.KeyChar) > 47 & Strings.AscW(e.KeyChar) < 58 | Strings.AscW(e.KeyChar) == 8)
				{
					e.Handled = false;
				}
				else
				{
					e.Handled = true;
				}
			}
		}

		private void End3_KeyPress1(object sender, KeyPressEventArgs e)
		{
			checked
			{
				if (Strings.AscW(e.KeyChar) > 47 & Strings.AscW(e.KeyChar) < 58 | Strings.AscW(e.KeyChar) == 8)
				{
					e.Handled = false;
				}
				else
				{
					e.Handled = true;
				}
			}
		}

		private void End4_KeyPress1(object sender, KeyPressEventArgs e)
		{
			checked
			{
				if (Strings.AscW(e.KeyChar) > 47 & Strings.AscW(e.KeyChar) < 58 | Strings.AscW(e.KeyChar) == 8)
				{
					e.Handled = false;
				}
				else
				{
					e.Handled = true;
				}
			}
		}

		/// <summary>
		/// Same digit-and-Backspace filter.
		/// </summary>
		private void End5_KeyPress1(object sender, KeyPressEventArgs e)
		{
			checked
			{
				if (Strings.AscW(e.KeyChar) > 47 & Strings.AscW(e.KeyChar) < 58 | Strings.AscW(e.KeyChar) == 8)
				{
					e.Handled = false;
				}
				else
				{
					e.Handled = true;
				}
			}
		}

		private void End6_KeyPress1(object sender, KeyPressEventArgs e)
		{
			checked
			{
				if (Strings.AscW(e.KeyChar) > 47 & Strings.AscW(e.KeyChar) < 58 | Strings.AscW(e.KeyChar) == 8)
				{
					e.Handled = false;
				}
				else
				{
					e.Handled = true;
				}
			}
		}

		private void End7_KeyPress1(object sender, KeyPressEventArgs e)
		{
			checked
			{
				if (Strings.AscW(e.KeyChar) > 47 & Strings.AscW(e.KeyChar) < 58 | Strings.AscW(e.KeyChar) == 8)
				{
					e.Handled = false;
				}
				else
				{
					e.Handled = true;
				}
			}
		}

		/// <summary>
		/// Same filter as the other KeyPress1 handlers.
		/// </summary>
		private void End8_KeyPress1(object sender, KeyPressEventArgs e)
		{
			checked
			{
				if (Strings.AscW(e.KeyChar) > 47 & Strings.AscW(e.KeyChar) < 58 | Strings.AscW(e.KeyChar) == 8)
				{
					e.Handled = false;
				}
				else
				{
					e.Handled = true;
				}
			}
		}

		/// <summary>
		/// Blocks only '[' (91) and ']' (93) and lets every other key through, including digits,
		/// spaces and Backspace, so a typed name can hold any character except square brackets.
		/// </summary>
		private void ScheduleName_KeyPress(object sender, KeyPressEventArgs e)
		{
			checked
			{
				// The sense is the reverse of the time filters: here a match sets Handled to true
				// and everything else passes.
				if (Strings.AscW(e.KeyChar) == 91 | Strings.AscW(e.KeyChar) == 93)
				{
					e.Handled = true;
				}
				else
				{
					// Every key other than the two brackets is allowed, with no length or
					// character-class check in this handler.
					e.Handled = false;
				}
			}
		}

		/// <summary>
		/// Closes the form directly; nothing on this path reads or stores the values in the edit
		/// boxes.
		/// </summary>
		private void CancelButton_Click(object sender, EventArgs e)
		{
			Close();
		}

		/// <summary>
		/// Shows the box's state by color: checking Sun1 paints it green and clearing it paints
		/// red. The color changes only when CheckedChanged fires, so after each toggle it matches
		/// the new Checked value.
		/// </summary>
		private void Sun1_CheckedChanged(object sender, EventArgs e)
		{
			if (Sun1.Checked)
			{
				// Green marks a checked box; the else branch makes sure an unchecked box never
				// keeps the green.
				Sun1.BackColor = Color.Green;
			}
			else
			{
				Sun1.BackColor = Color.Red;
			}
		}

		/// <summary>
		/// Same green-for-checked, red-for-unchecked rule for Mon1; the method touches only its own
		/// box.
		/// </summary>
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

		/// <summary>
		/// Same color rule for Wed1.
		/// </summary>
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

		/// <summary>
		/// The holiday box follows the same color rule as the weekday boxes of its row.
		/// </summary>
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

		/// <summary>
		/// The second row of day boxes, Sun2 through Hol2, uses the same rule; each method reads
		/// and colors only the box it names.
		/// </summary>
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

		/// <summary>
		/// Same rule for the second holiday box.
		/// </summary>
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

		/// <summary>
		/// Third row, Sun3 through Hol3, with the same two-color rule.
		/// </summary>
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

		/// <summary>
		/// Same rule for the third holiday box.
		/// </summary>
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

		/// <summary>
		/// Fourth row, Sun4 through Hol4, with the same two-color rule.
		/// </summary>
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

		/// <summary>
		/// Fifth row, Sun5 through Hol5; toggling a box twice returns it to its first color, since
		/// the color depends only on Checked.
		/// </summary>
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

		/// <summary>
		/// Sixth row, Sun6 through Hol6, with the same two-color rule.
		/// </summary>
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

		/// <summary>
		/// Seventh row, Sun7 through Hol7, with the same two-color rule.
		/// </summary>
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

		/// <summary>
		/// Eighth row of day boxes, with the same green and red rule.
		/// </summary>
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

		/// <summary>
		/// Same rule for Sat8: checked gives green, unchecked gives red.
		/// </summary>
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
	}
}
