/*
 * Validates and saves edits to one schedule record: eight start/end time pairs, and for each pair
 * eight checkbox flags (Sun through Sat, plus Hol). OKButton_Click checks every time field with
 * TimeRoutines.CheckTimeValidity, then checks that each pair's start is not later than its end. It
 * stops at the first failure and shows one message box for it. When every check passes, it copies
 * the text fields and checkbox states into row 0 of the "Schedules" table in ScheduleDataset,
 * hands that dataset to ServerDataAccess to update, rename, log and possibly request a sync, and
 * then closes the form. The other two handlers reset a shared inactivity counter on mouse movement
 * and limit typed characters in a field to digits and backspace.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Windows.Forms;
namespace DalvaNix
{
	public partial class EditSchedule : Form
	{
		/// <summary>
		/// Runs when OK is pressed and either saves and closes, or reports exactly one problem and
		/// leaves the form open. Validation is one long else-if chain, so later checks run only
		/// when every earlier one passed. The order is all eight start times, then all eight end
		/// times, then the eight start-versus-end comparisons. If the first start time and the
		/// third end time are both bad, only the first start time is reported. The user must press
		/// OK again after correcting it to learn about the third end time.
		/// </summary>
		private void OKButton_Click(object sender, EventArgs e)
		{
			// Set by whichever branch of the chain fails, and read after the chain to decide
			// whether anything is written. It starts false, so with no failure the save block
			// runs.
			bool hasError = false;
			// The validity rule itself lives in TimeRoutines.CheckTimeValidity. This handler only
			// relies on its true/false answer for each raw text field, with no trimming done
			// first.
			if (!TimeRoutines.CheckTimeValidity(this.Start1.Text))
			{
				Interaction.MsgBox("The first start time is invalid.  Check the minutes and note that the largest start time is the last minute of the day, 23:49", MsgBoxStyle.OkOnly, null);
				hasError = true;
			}
			else if (!TimeRoutines.CheckTimeValidity(this.Start2.Text))
			{
				Interaction.MsgBox("The second start time is invalid.  Check the minutes and note that the largest start time is the last minute of the day, 23:49", MsgBoxStyle.OkOnly, null);
				hasError = true;
			}
			else if (!TimeRoutines.CheckTimeValidity(this.Start3.Text))
			{
				Interaction.MsgBox("The third start time is invalid.  Check the minutes and note that the largest start time is the last minute of the day, 23:49", MsgBoxStyle.OkOnly, null);
				hasError = true;
			}
			else if (!TimeRoutines.CheckTimeValidity(this.Start4.Text))
			{
				Interaction.MsgBox("The fourth start time is invalid.  Check the minutes and note that the largest start time is the last minute of the day, 23:49", MsgBoxStyle.OkOnly, null);
				hasError = true;
			}
			else if (!TimeRoutines.CheckTimeValidity(this.Start5.Text))
			{
				Interaction.MsgBox("The fifth start time is invalid.  Check the minutes and note that the largest start time is the last minute of the day, 23:49", MsgBoxStyle.OkOnly, null);
				hasError = true;
			}
			else if (!TimeRoutines.CheckTimeValidity(this.Start6.Text))
			{
				Interaction.MsgBox("The sixth start time is invalid.  Check the minutes and note that the largest start time is the last minute of the day, 23:49", MsgBoxStyle.OkOnly, null);
				hasError = true;
			}
			else if (!TimeRoutines.CheckTimeValidity(this.Start7.Text))
			{
				Interaction.MsgBox("The seventh start time is invalid.  Check the minutes and note that the largest start time is the last minute of the day, 23:49", MsgBoxStyle.OkOnly, null);
				hasError = true;
			}
			else if (!TimeRoutines.CheckTimeValidity(this.Start8.Text))
			{
				Interaction.MsgBox("The eighth start time time is invalid.  Check the minutes and note that the largest start time is the last minute of the day, 23:49", MsgBoxStyle.OkOnly, null);
				hasError = true;
			}
			else if (!TimeRoutines.CheckTimeValidity(this.End1.Text))
			{
				// End times are checked only after all eight start times have passed, so an
				// invalid end time is never reported while any start time is still invalid.
				Interaction.MsgBox("The first end time is invalid.  Check the minutes and note that the largest start time is the last minute of the day, 23:49", MsgBoxStyle.OkOnly, null);
				hasError = true;
			}
			else if (!TimeRoutines.CheckTimeValidity(this.End2.Text))
			{
				Interaction.MsgBox("The second end time is invalid.  Check the minutes and note that the largest start time is the last minute of the day, 23:49", MsgBoxStyle.OkOnly, null);
				hasError = true;
			}
			else if (!TimeRoutines.CheckTimeValidity(this.End3.Text))
			{
				Interaction.MsgBox("The third end time is invalid.  Check the minutes and note that the largest start time is the last minute of the day, 23:49", MsgBoxStyle.OkOnly, null);
				hasError = true;
			}
			else if (!TimeRoutines.CheckTimeValidity(this.End4.Text))
			{
				Interaction.MsgBox("The fourth end time time is invalid.  Check the minutes and note that the largest start time is the last minute of the day, 23:49", MsgBoxStyle.OkOnly, null);
				hasError = true;
			}
			else if (!TimeRoutines.CheckTimeValidity(this.End5.Text))
			{
				Interaction.MsgBox("The fifth end time is invalid.  Check the minutes and note that the largest start time is the last minute of the day, 23:49", MsgBoxStyle.OkOnly, null);
				hasError = true;
			}
			else if (!TimeRoutines.CheckTimeValidity(this.End6.Text))
			{
				Interaction.MsgBox("The sixth end time is invalid.  Check the minutes and note that the largest start time is the last minute of the day, 23:49", MsgBoxStyle.OkOnly, null);
				hasError = true;
			}
			else if (!TimeRoutines.CheckTimeValidity(this.End7.Text))
			{
				Interaction.MsgBox("The seventh end time is invalid.  Check the minutes and note that the largest start time is the last minute of the day, 23:49", MsgBoxStyle.OkOnly, null);
				hasError = true;
			}
			else if (!TimeRoutines.CheckTimeValidity(this.End8.Text))
			{
				Interaction.MsgBox("The eighth end time is invalid.  Check the minutes and note that the largest start time is the last minute of the day, 23:49", MsgBoxStyle.OkOnly, null);
				// This is the last per-field check. From here on, all sixteen time fields have
				// been accepted by CheckTimeValidity, which the integer conversions in the
				// comparisons below depend on.
				hasError = true;
			}
			else if (Conversions.ToInteger(this.Start1.Text) > Conversions.ToInteger(this.End1.Text))
			{
				// Conversions.ToInteger parses each text as a whole number, so the times are
				// compared numerically rather than as strings. For example, a start of "800" and
				// an end of "1700" compare as 800 > 1700, which is false, so the pair passes.
				// ToInteger raises an exception for text it cannot parse, so these comparisons
				// rely on the validity checks above having accepted each field. Because the test
				// is strictly greater-than, a start equal to its end is accepted.
				Interaction.MsgBox("There is an error in the first interval.  The start time must be before the end time.", MsgBoxStyle.OkOnly, null);
				hasError = true;
			}
			else if (Conversions.ToInteger(this.Start2.Text) > Conversions.ToInteger(this.End2.Text))
			{
				Interaction.MsgBox("There is an error in the second interval.  The start time must be before the end time.", MsgBoxStyle.OkOnly, null);
				hasError = true;
			}
			else if (Conversions.ToInteger(this.Start3.Text) > Conversions.ToInteger(this.End3.Text))
			{
				Interaction.MsgBox("There is an error in the third interval.  The start time must be before the end time.", MsgBoxStyle.OkOnly, null);
				hasError = true;
			}
			else if (Conversions.ToInteger(this.Start4.Text) > Conversions.ToInteger(this.End4.Text))
			{
				Interaction.MsgBox("There is an error in the fourth interval.  The start time must be before the end time.", MsgBoxStyle.OkOnly, null);
				hasError = true;
			}
			else if (Conversions.ToInteger(this.Start5.Text) > Conversions.ToInteger(this.End5.Text))
			{
				Interaction.MsgBox("There is an error in the fifth interval.  The start time must be before the end time.", MsgBoxStyle.OkOnly, null);
				hasError = true;
			}
			else if (Conversions.ToInteger(this.Start6.Text) > Conversions.ToInteger(this.End6.Text))
			{
				Interaction.MsgBox("There is an error in the sixth interval.  The start time must be before the end time.", MsgBoxStyle.OkOnly, null);
				hasError = true;
			}
			else if (Conversions.ToInteger(this.Start7.Text) > Conversions.ToInteger(this.End7.Text))
			{
				Interaction.MsgBox("There is an error in the seventh interval.  The start time must be before the end time.", MsgBoxStyle.OkOnly, null);
				hasError = true;
			}
			else if (Conversions.ToInteger(this.Start8.Text) > Conversions.ToInteger(this.End8.Text))
			{
				Interaction.MsgBox("There is an error in the eighth interval.  The start time must be before the end time.", MsgBoxStyle.OkOnly, null);
				hasError = true;
			}

			// Nothing in the dataset changes and no server call is made unless every check passed.
			// On failure the method just returns with the form still open and the user's edits
			// intact.
			if (!hasError)
			{
				// The stored name must be read before the row is overwritten below. It is the only
				// record of which schedule is being renamed, and both UpdateSchedule and
				// RenameScheduleNameInAccessLevelMatrix receive it. Trim removes whitespace from
				// both ends of the stored value.
				string oldScheduleName = Convert.ToString(this.ScheduleDataset.Tables["Schedules"].Rows[0]["ScheduleName"]).Trim();
				// TrimEnd with an empty character array removes trailing whitespace only, so any
				// leading spaces typed in the name box are kept in the new name.
				string newScheduleName = this.ScheduleName.Text.TrimEnd(new char[] {});				

				// Every write below targets Rows[0], so the table is expected to hold the edited
				// schedule as its first row. An empty table would make this index throw before any
				// column is written.
				this.ScheduleDataset.Tables["Schedules"].Rows[0]["ScheduleName"] = this.ScheduleName.Text.TrimEnd(new char[] {});
				// Times are stored back as trimmed text, not as the integers used in the
				// comparisons above. Each Interval{n}Start and Interval{n}End column takes the
				// value of the matching Start{n} and End{n} box.
				this.ScheduleDataset.Tables["Schedules"].Rows[0]["Interval1Start"] = this.Start1.Text.TrimEnd(new char[] {});
				this.ScheduleDataset.Tables["Schedules"].Rows[0]["Interval1End"] = this.End1.Text.TrimEnd(new char[] {});
				this.ScheduleDataset.Tables["Schedules"].Rows[0]["Interval2Start"] = this.Start2.Text.TrimEnd(new char[] {});
				this.ScheduleDataset.Tables["Schedules"].Rows[0]["Interval2End"] = this.End2.Text.TrimEnd(new char[] {});
				this.ScheduleDataset.Tables["Schedules"].Rows[0]["Interval3Start"] = this.Start3.Text.TrimEnd(new char[] {});
				this.ScheduleDataset.Tables["Schedules"].Rows[0]["Interval3End"] = this.End3.Text.TrimEnd(new char[] {});
				this.ScheduleDataset.Tables["Schedules"].Rows[0]["Interval4Start"] = this.Start4.Text.TrimEnd(new char[] {});
				this.ScheduleDataset.Tables["Schedules"].Rows[0]["Interval4End"] = this.End4.Text.TrimEnd(new char[] {});
				this.ScheduleDataset.Tables["Schedules"].Rows[0]["Interval5Start"] = this.Start5.Text.TrimEnd(new char[] {});
				this.ScheduleDataset.Tables["Schedules"].Rows[0]["Interval5End"] = this.End5.Text.TrimEnd(new char[] {});
				this.ScheduleDataset.Tables["Schedules"].Rows[0]["Interval6Start"] = this.Start6.Text.TrimEnd(new char[] {});
				this.ScheduleDataset.Tables["Schedules"].Rows[0]["Interval6End"] = this.End6.Text.TrimEnd(new char[] {});
				this.ScheduleDataset.Tables["Schedules"].Rows[0]["Interval7Start"] = this.Start7.Text.TrimEnd(new char[] {});
				this.ScheduleDataset.Tables["Schedules"].Rows[0]["Interval7End"] = this.End7.Text.TrimEnd(new char[] {});
				this.ScheduleDataset.Tables["Schedules"].Rows[0]["Interval8Start"] = this.Start8.Text.TrimEnd(new char[] {});
				this.ScheduleDataset.Tables["Schedules"].Rows[0]["Interval8End"] = this.End8.Text.TrimEnd(new char[] {});				
				// Each checkbox is written to the column with the same name, as 1 when checked and
				// 0 otherwise. Because only CheckState.Checked counts, a box left in the
				// Indeterminate state is saved as 0, the same as unchecked. The digit suffix ties
				// each group of eight flags to the interval with that number.
				if (Sun1.CheckState == CheckState.Checked)
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Sun1"] = 1;
				}
				else
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Sun1"] = 0;
				}
				if (Mon1.CheckState == CheckState.Checked)
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Mon1"] = 1;
				}
				else
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Mon1"] = 0;
				}
				if (Tue1.CheckState == CheckState.Checked)
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Tue1"] = 1;
				}
				else
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Tue1"] = 0;
				}
				if (Wed1.CheckState == CheckState.Checked)
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Wed1"] = 1;
				}
				else
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Wed1"] = 0;
				}
				if (Thu1.CheckState == CheckState.Checked)
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Thu1"] = 1;
				}
				else
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Thu1"] = 0;
				}
				if (Fri1.CheckState == CheckState.Checked)
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Fri1"] = 1;
				}
				else
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Fri1"] = 0;
				}
				if (Sat1.CheckState == CheckState.Checked)
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Sat1"] = 1;
				}
				else
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Sat1"] = 0;
				}
				if (Hol1.CheckState == CheckState.Checked)
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Hol1"] = 1;
				}
				else
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Hol1"] = 0;
				}
				// Flags for the second interval begin here and follow the same 1/0 pattern as the
				// first. The remaining groups repeat it through the eighth interval.
				if (Sun2.CheckState == CheckState.Checked)
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Sun2"] = 1;
				}
				else
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Sun2"] = 0;
				}
				if (Mon2.CheckState == CheckState.Checked)
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Mon2"] = 1;
				}
				else
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Mon2"] = 0;
				}
				if (Tue2.CheckState == CheckState.Checked)
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Tue2"] = 1;
				}
				else
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Tue2"] = 0;
				}
				if (Wed2.CheckState == CheckState.Checked)
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Wed2"] = 1;
				}
				else
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Wed2"] = 0;
				}
				if (Thu2.CheckState == CheckState.Checked)
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Thu2"] = 1;
				}
				else
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Thu2"] = 0;
				}
				if (Fri2.CheckState == CheckState.Checked)
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Fri2"] = 1;
				}
				else
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Fri2"] = 0;
				}
				if (Sat2.CheckState == CheckState.Checked)
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Sat2"] = 1;
				}
				else
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Sat2"] = 0;
				}
				if (Hol2.CheckState == CheckState.Checked)
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Hol2"] = 1;
				}
				else
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Hol2"] = 0;
				}
				if (Sun3.CheckState == CheckState.Checked)
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Sun3"] = 1;
				}
				else
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Sun3"] = 0;
				}
				if (Mon3.CheckState == CheckState.Checked)
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Mon3"] = 1;
				}
				else
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Mon3"] = 0;
				}
				if (Tue3.CheckState == CheckState.Checked)
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Tue3"] = 1;
				}
				else
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Tue3"] = 0;
				}
				if (Wed3.CheckState == CheckState.Checked)
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Wed3"] = 1;
				}
				else
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Wed3"] = 0;
				}
				if (Thu3.CheckState == CheckState.Checked)
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Thu3"] = 1;
				}
				else
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Thu3"] = 0;
				}
				if (Fri3.CheckState == CheckState.Checked)
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Fri3"] = 1;
				}
				else
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Fri3"] = 0;
				}
				if (Sat3.CheckState == CheckState.Checked)
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Sat3"] = 1;
				}
				else
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Sat3"] = 0;
				}
				if (Hol3.CheckState == CheckState.Checked)
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Hol3"] = 1;
				}
				else
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Hol3"] = 0;
				}
				if (Sun4.CheckState == CheckState.Checked)
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Sun4"] = 1;
				}
				else
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Sun4"] = 0;
				}
				if (Mon4.CheckState == CheckState.Checked)
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Mon4"] = 1;
				}
				else
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Mon4"] = 0;
				}
				if (Tue4.CheckState == CheckState.Checked)
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Tue4"] = 1;
				}
				else
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Tue4"] = 0;
				}
				if (Wed4.CheckState == CheckState.Checked)
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Wed4"] = 1;
				}
				else
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Wed4"] = 0;
				}
				if (Thu4.CheckState == CheckState.Checked)
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Thu4"] = 1;
				}
				else
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Thu4"] = 0;
				}
				if (Fri4.CheckState == CheckState.Checked)
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Fri4"] = 1;
				}
				else
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Fri4"] = 0;
				}
				if (Sat4.CheckState == CheckState.Checked)
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Sat4"] = 1;
				}
				else
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Sat4"] = 0;
				}
				if (Hol4.CheckState == CheckState.Checked)
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Hol4"] = 1;
				}
				else
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Hol4"] = 0;
				}
				// Fifth interval's flags. The column names match the checkbox names exactly, so
				// renaming a control or column on either side requires the same change on the
				// other.
				if (Sun5.CheckState == CheckState.Checked)
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Sun5"] = 1;
				}
				else
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Sun5"] = 0;
				}
				if (Mon5.CheckState == CheckState.Checked)
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Mon5"] = 1;
				}
				else
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Mon5"] = 0;
				}
				if (Tue5.CheckState == CheckState.Checked)
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Tue5"] = 1;
				}
				else
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Tue5"] = 0;
				}
				if (Wed5.CheckState == CheckState.Checked)
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Wed5"] = 1;
				}
				else
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Wed5"] = 0;
				}
				if (Thu5.CheckState == CheckState.Checked)
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Thu5"] = 1;
				}
				else
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Thu5"] = 0;
				}
				if (Fri5.CheckState == CheckState.Checked)
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Fri5"] = 1;
				}
				else
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Fri5"] = 0;
				}
				if (Sat5.CheckState == CheckState.Checked)
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Sat5"] = 1;
				}
				else
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Sat5"] = 0;
				}
				if (Hol5.CheckState == CheckState.Checked)
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Hol5"] = 1;
				}
				else
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Hol5"] = 0;
				}
				if (Sun6.CheckState == CheckState.Checked)
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Sun6"] = 1;
				}
				else
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Sun6"] = 0;
				}
				if (Mon6.CheckState == CheckState.Checked)
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Mon6"] = 1;
				}
				else
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Mon6"] = 0;
				}
				if (Tue6.CheckState == CheckState.Checked)
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Tue6"] = 1;
				}
				else
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Tue6"] = 0;
				}
				if (Wed6.CheckState == CheckState.Checked)
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Wed6"] = 1;
				}
				else
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Wed6"] = 0;
				}
				if (Thu6.CheckState == CheckState.Checked)
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Thu6"] = 1;
				}
				else
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Thu6"] = 0;
				}
				if (Fri6.CheckState == CheckState.Checked)
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Fri6"] = 1;
				}
				else
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Fri6"] = 0;
				}
				if (Sat6.CheckState == CheckState.Checked)
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Sat6"] = 1;
				}
				else
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Sat6"] = 0;
				}
				if (Hol6.CheckState == CheckState.Checked)
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Hol6"] = 1;
				}
				else
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Hol6"] = 0;
				}
				if (Sun7.CheckState == CheckState.Checked)
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Sun7"] = 1;
				}
				else
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Sun7"] = 0;
				}
				if (Mon7.CheckState == CheckState.Checked)
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Mon7"] = 1;
				}
				else
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Mon7"] = 0;
				}
				if (Tue7.CheckState == CheckState.Checked)
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Tue7"] = 1;
				}
				else
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Tue7"] = 0;
				}
				if (Wed7.CheckState == CheckState.Checked)
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Wed7"] = 1;
				}
				else
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Wed7"] = 0;
				}
				if (Thu7.CheckState == CheckState.Checked)
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Thu7"] = 1;
				}
				else
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Thu7"] = 0;
				}
				if (Fri7.CheckState == CheckState.Checked)
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Fri7"] = 1;
				}
				else
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Fri7"] = 0;
				}
				if (Sat7.CheckState == CheckState.Checked)
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Sat7"] = 1;
				}
				else
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Sat7"] = 0;
				}
				if (Hol7.CheckState == CheckState.Checked)
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Hol7"] = 1;
				}
				else
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Hol7"] = 0;
				}
				if (Sun8.CheckState == CheckState.Checked)
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Sun8"] = 1;
				}
				else
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Sun8"] = 0;
				}
				if (Mon8.CheckState == CheckState.Checked)
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Mon8"] = 1;
				}
				else
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Mon8"] = 0;
				}
				if (Tue8.CheckState == CheckState.Checked)
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Tue8"] = 1;
				}
				else
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Tue8"] = 0;
				}
				if (Wed8.CheckState == CheckState.Checked)
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Wed8"] = 1;
				}
				else
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Wed8"] = 0;
				}
				if (Thu8.CheckState == CheckState.Checked)
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Thu8"] = 1;
				}
				else
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Thu8"] = 0;
				}
				if (Fri8.CheckState == CheckState.Checked)
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Fri8"] = 1;
				}
				else
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Fri8"] = 0;
				}
				if (Sat8.CheckState == CheckState.Checked)
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Sat8"] = 1;
				}
				else
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Sat8"] = 0;
				}
				// This is the last flag written. At this point row 0 holds the name, all sixteen
				// times and all sixty-four flags from the form, ready to be passed to the server
				// layer as one dataset.
				if (Hol8.CheckState == CheckState.Checked)
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Hol8"] = 1;
				}
				else
				{
					this.ScheduleDataset.Tables["Schedules"].Rows[0]["Hol8"] = 0;
				}

				// A fresh ServerDataAccess instance is created for this save. The same instance is
				// used for the update, the rename, the log entry and the status call that follow.
				ServerDataAccess sda = new ServerDataAccess();

				// The whole dataset goes to the server together with the name the schedule had
				// before editing. That old name lets a renamed schedule be matched to its existing
				// record, because the row itself now carries only the new name.
				sda.UpdateSchedule(this.ScheduleDataset,oldScheduleName);
				// Runs after the schedule update and on every save, even when the name was not
				// changed. In that case the old and new names are usually the same string, apart
				// from any difference between Trim and TrimEnd.
				sda.RenameScheduleNameInAccessLevelMatrix(oldScheduleName, newScheduleName);
				// Records the change under the new, trailing-trimmed name. Environment.MachineName
				// fills two of the positional arguments and Global.AdminID identifies who made the
				// change. The fixed values are passed through exactly as shown.
				sda.Log("Schedule Changed: " + this.ScheduleName.Text.TrimEnd(new char[] {}), "MESSAGE", 17, "", "", "", "", "", "", "", Environment.MachineName, "", Environment.MachineName, "", "", Global.AdminID);

				// A full-synchronization status is requested only when
				// Global.SyncableDevicesPresent reports true. Otherwise the save finishes without
				// changing the client status.
				if (Global.SyncableDevicesPresent() == true)
				{
					sda.SetClientStatus("System requires full synchronization.");
				}

				// Closing happens only on the successful path, after all server calls have
				// returned. An exception from any of those calls would leave the form open.
				this.Close();
			}

		}

		/// <summary>
		/// Any mouse movement over the form sets the shared Global.InactivityTimer back to zero, so
		/// whatever code reads that counter sees the user as active.
		/// </summary>
		private void EditSchedule_MouseMove(object sender, MouseEventArgs e)
		{
			Global.InactivityTimer = 0;
		}
		/// <summary>
		/// Filters typed characters by their UTF-16 code. In C#, &amp; binds tighter than |, so the
		/// test reads as (code above 47 and below 58) or (code equals 8). That accepts the digits
		/// '0' to '9' (codes 48 to 57) and backspace (code 8). For example, '5' is 53 and passes
		/// through, while ':' is 58 and is blocked, so a colon cannot be typed.
		/// </summary>
		private void Start1_KeyPress(object sender, KeyPressEventArgs e)
		{
			if (Strings.AscW(e.KeyChar) > 47 & Strings.AscW(e.KeyChar) < 58 | Strings.AscW(e.KeyChar) == 8)
			{
				// Handled = false lets the text box process the key normally, so the digit is
				// inserted or the backspace deletes.
				e.Handled = false;
				return;
			}
			else
			{
				// Handled = true stops the character from reaching the text box, so letters,
				// punctuation and spaces are dropped as they are typed.
				e.Handled = true;
				return;
			}
		}
	}
}
