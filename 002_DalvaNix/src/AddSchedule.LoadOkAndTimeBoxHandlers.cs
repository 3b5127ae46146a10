/*
 * Collects a new schedule from a form and saves it: a name plus eight numbered intervals, each
 * with a start box, an end box and a row of day check boxes. AddSchedule_Load fills every box with
 * a default. The KeyPress handlers let only digits and backspace into the time boxes, and the
 * LostFocus handlers left-pad each time to four characters. OKButton_Click rejects the first
 * invalid or out-of-order time, copies the eight rows into arrays indexed 1 to 8, and passes them
 * to ServerDataAccess.AddScheduleToDatabase. On success it logs, sets ButtonPressed and closes.
 * The Load and MouseMove handlers both zero the shared Global.InactivityTimer.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace DalvaNix
{

    public partial class AddSchedule : global::System.Windows.Forms.Form
    {

        /// <summary>
        /// Puts the form into a known starting state, so OKButton_Click always finds text in all
        /// sixteen time boxes, even for intervals the user never touches.
        /// </summary>
        private void AddSchedule_Load(object sender, global::System.EventArgs e)
        {
            // Zeroes the shared Global.InactivityTimer when the form opens. AddSchedule_MouseMove
            // does the same on every mouse movement, so both count as user activity.
            global::DalvaNix.Global.InactivityTimer = 0;

            // Default name. OKButton_Click trims trailing whitespace from it before saving and
            // logging, but does not otherwise check it, so an unedited form is saved under this
            // name.
            ScheduleName.Text = "New Schedule";

            // Every start and end box starts at "0000", so an interval left alone runs from 0000
            // to 0000. It passes the ordering checks in OKButton_Click because 0 > 0 is false, and
            // it is still sent to the database with the other seven intervals.
            Start1.Text = "0000";
            End1.Text = "0000";

            // Intervals two to eight get the same "0000" default as interval one. Their LostFocus
            // padding leaves these four-character values unchanged.
            Start2.Text = "0000";
            End2.Text = "0000";

            Start3.Text = "0000";
            End3.Text = "0000";

            Start4.Text = "0000";
            End4.Text = "0000";

            Start5.Text = "0000";
            End5.Text = "0000";

            Start6.Text = "0000";
            End6.Text = "0000";

            Start7.Text = "0000";
            End7.Text = "0000";

            Start8.Text = "0000";
            End8.Text = "0000";

        }

        /// <summary>
        /// Validates and saves the schedule. The guards run in a fixed order: all eight start
        /// times, then all eight end times, then each interval's start-versus-end order. The first
        /// failure shows one message box and returns with the form still open, so the user fixes
        /// one error per click. Only when every check passes are the rows copied into arrays and
        /// sent to the database.
        /// </summary>
        private void OKButton_Click(object sender, global::System.EventArgs e)
        {
            // Sized 9 so that interval n sits at index n. Index 0 is never written, so it stays
            // null in the string arrays and false in the bool arrays. It is passed to
            // AddScheduleToDatabase like the rest.
            string[] startTimeString = new string[9];
            string[] endTimeString = new string[9];

            // One bool array per check-box column. Each array is filled from the check boxes whose
            // names start with the matching letters, for example Su from Sun1..Sun8 and Ho from
            // Hol1..Hol8. All eight arrays use the same 1-to-8 indexing as the time strings.
            bool[] Su = new bool[9];
            bool[] Mo = new bool[9];
            bool[] Tu = new bool[9];
            bool[] We = new bool[9];
            bool[] Th = new bool[9];
            bool[] Fr = new bool[9];
            bool[] Sa = new bool[9];
            bool[] Ho = new bool[9];

            // Created before validation but used only after every check passes. It is used twice:
            // once to save and, on success, once to log.
            ServerDataAccess serverDataAccess = new ServerDataAccess();
            // CheckTimeValidity gets the raw box text. Because LostFocus has already padded it, a
            // typed "930" arrives here as "0930". A box with more than four digits keeps its full
            // length, since PadLeft never truncates.
            if (!TimeRoutines.CheckTimeValidity(Start1.Text))
            {
                string MessageString;

                // Each message names the interval by ordinal, so the user can find the box. MsgBox
                // with OkOnly blocks until it is dismissed, and the return that follows stops all
                // later checks.
                MessageString = "The first start time is invalid.  Check the minutes and note that the largest start time is the last minute of the day, 23:59";
                _ = Interaction.MsgBox(MessageString, MsgBoxStyle.OkOnly, null);
                return;
            }
            else if (!TimeRoutines.CheckTimeValidity(Start2.Text))
            {
                string MessageString;

                MessageString = "The second start time is invalid.  Check the minutes and note that the largest start time is the last minute of the day, 23:59";
                _ = Interaction.MsgBox(MessageString, MsgBoxStyle.OkOnly, null);
                return;
            }
            else if (!TimeRoutines.CheckTimeValidity(Start3.Text))
            {
                string MessageString;

                MessageString = "The third start time is invalid.  Check the minutes and note that the largest start time is the last minute of the day, 23:59";
                _ = Interaction.MsgBox(MessageString, MsgBoxStyle.OkOnly, null);
                return;
            }
            else if (!TimeRoutines.CheckTimeValidity(Start4.Text))
            {
                string MessageString;

                MessageString = "The fourth start time is invalid.  Check the minutes and note that the largest start time is the last minute of the day, 23:59";
                _ = Interaction.MsgBox(MessageString, MsgBoxStyle.OkOnly, null);
                return;
            }
            else if (!TimeRoutines.CheckTimeValidity(Start5.Text))
            {
                string MessageString;

                MessageString = "The fifth start time is invalid.  Check the minutes and note that the largest start time is the last minute of the day, 23:59";
                _ = Interaction.MsgBox(MessageString, MsgBoxStyle.OkOnly, null);
                return;
            }
            else if (!TimeRoutines.CheckTimeValidity(Start6.Text))
            {
                string MessageString;

                MessageString = "The sixth start time is invalid.  Check the minutes and note that the largest start time is the last minute of the day, 23:59";
                _ = Interaction.MsgBox(MessageString, MsgBoxStyle.OkOnly, null);
                return;
            }
            else if (!TimeRoutines.CheckTimeValidity(Start7.Text))
            {
                string MessageString;

                MessageString = "The seventh start time is invalid.  Check the minutes and note that the largest start time is the last minute of the day, 23:59";
                _ = Interaction.MsgBox(MessageString, MsgBoxStyle.OkOnly, null);
                return;
            }
            else if (!TimeRoutines.CheckTimeValidity(Start8.Text))
            {
                string MessageString;

                MessageString = "The eighth start time time is invalid.  Check the minutes and note that the largest start time is the last minute of the day, 23:59";
                _ = Interaction.MsgBox(MessageString, MsgBoxStyle.OkOnly, null);
                return;
            }
            else if (!TimeRoutines.CheckTimeValidity(End1.Text))
            {
                string MessageString;

                // End times are checked only after all eight start times pass. A bad end time in
                // interval one is therefore reported after a bad start time in interval eight.
                MessageString = "The first end time is invalid.  Check the minutes and note that the largest start time is the last minute of the day, 23:59";
                _ = Interaction.MsgBox(MessageString, MsgBoxStyle.OkOnly, null);
                return;
            }
            else if (!TimeRoutines.CheckTimeValidity(End2.Text))
            {
                string MessageString;

                MessageString = "The second end time is invalid.  Check the minutes and note that the largest start time is the last minute of the day, 23:59";
                _ = Interaction.MsgBox(MessageString, MsgBoxStyle.OkOnly, null);
                return;
            }
            else if (!TimeRoutines.CheckTimeValidity(End3.Text))
            {
                string MessageString;

                MessageString = "The third end time is invalid.  Check the minutes and note that the largest start time is the last minute of the day, 23:59";
                _ = Interaction.MsgBox(MessageString, MsgBoxStyle.OkOnly, null);
                return;
            }
            else if (!TimeRoutines.CheckTimeValidity(End4.Text))
            {
                string MessageString;

                MessageString = "The fourth end time time is invalid.  Check the minutes and note that the largest start time is the last minute of the day, 23:59";
                _ = Interaction.MsgBox(MessageString, MsgBoxStyle.OkOnly, null);
                return;
            }
            else if (!TimeRoutines.CheckTimeValidity(End5.Text))
            {
                string MessageString;

                MessageString = "The fifth end time is invalid.  Check the minutes and note that the largest start time is the last minute of the day, 23:59";
                _ = Interaction.MsgBox(MessageString, MsgBoxStyle.OkOnly, null);
                return;
            }
            else if (!TimeRoutines.CheckTimeValidity(End6.Text))
            {
                string MessageString;

                MessageString = "The sixth end time is invalid.  Check the minutes and note that the largest start time is the last minute of the day, 23:59";
                _ = Interaction.MsgBox(MessageString, MsgBoxStyle.OkOnly, null);
                return;
            }
            else if (!TimeRoutines.CheckTimeValidity(End7.Text))
            {
                string MessageString;

                MessageString = "The seventh end time is invalid.  Check the minutes and note that the largest start time is the last minute of the day, 23:59";
                _ = Interaction.MsgBox(MessageString, MsgBoxStyle.OkOnly, null);
                return;
            }
            else if (!TimeRoutines.CheckTimeValidity(End8.Text))
            {
                string MessageString;

                MessageString = "The eighth end time is invalid.  Check the minutes and note that the largest start time is the last minute of the day, 23:59";
                _ = Interaction.MsgBox(MessageString, MsgBoxStyle.OkOnly, null);
                return;
            }

            else if (Conversions.ToInteger(Start1.Text) > Conversions.ToInteger(End1.Text))
            {
                string MessageString;

                // Reached only when all sixteen boxes passed CheckTimeValidity.
                // Conversions.ToInteger reads the texts as numbers, so "0930" becomes 930 and
                // "1700" becomes 1700. 930 > 1700 is false, so that interval passes. Equal times
                // such as 1200 and 1200 also pass, because only a strictly greater start is
                // rejected.
                MessageString = "There is an error in the first interval.  The start time must be before the end time.";
                _ = Interaction.MsgBox(MessageString, MsgBoxStyle.OkOnly, null);
                return;
            }
            else if (Conversions.ToInteger(Start2.Text) > Conversions.ToInteger(End2.Text))
            {
                string MessageString;

                // Same strict-greater test for interval two. For example, start "1800" and end
                // "0800" give 1800 > 800, so this message appears and nothing is saved.
                MessageString = "There is an error in the second interval.  The start time must be before the end time.";
                _ = Interaction.MsgBox(MessageString, MsgBoxStyle.OkOnly, null);
                return;
            }
            else if (Conversions.ToInteger(Start3.Text) > Conversions.ToInteger(End3.Text))
            {
                string MessageString;

                MessageString = "There is an error in the third interval.  The start time must be before the end time.";
                _ = Interaction.MsgBox(MessageString, MsgBoxStyle.OkOnly, null);
                return;
            }
            else if (Conversions.ToInteger(Start4.Text) > Conversions.ToInteger(End4.Text))
            {
                string MessageString;

                MessageString = "There is an error in the fourth interval.  The start time must be before the end time.";
                _ = Interaction.MsgBox(MessageString, MsgBoxStyle.OkOnly, null);
                return;
            }
            else if (Conversions.ToInteger(Start5.Text) > Conversions.ToInteger(End5.Text))
            {
                string MessageString;

                MessageString = "There is an error in the fifth interval.  The start time must be before the end time.";
                _ = Interaction.MsgBox(MessageString, MsgBoxStyle.OkOnly, null);
                return;
            }
            else if (Conversions.ToInteger(Start6.Text) > Conversions.ToInteger(End6.Text))
            {
                string MessageString;

                MessageString = "There is an error in the sixth interval.  The start time must be before the end time.";
                _ = Interaction.MsgBox(MessageString, MsgBoxStyle.OkOnly, null);
                return;
            }
            else if (Conversions.ToInteger(Start7.Text) > Conversions.ToInteger(End7.Text))
            {
                string MessageString;

                MessageString = "There is an error in the seventh interval.  The start time must be before the end time.";
                _ = Interaction.MsgBox(MessageString, MsgBoxStyle.OkOnly, null);
                return;
            }
            else if (Conversions.ToInteger(Start8.Text) > Conversions.ToInteger(End8.Text))
            {
                string MessageString;

                // Last ordering guard. Once past it, every interval holds two valid times with
                // start not greater than end, and the method goes on to collect the rows.
                MessageString = "There is an error in the eighth interval.  The start time must be before the end time.";
                _ = Interaction.MsgBox(MessageString, MsgBoxStyle.OkOnly, null);
                return;
            }


            // TrimEnd drops only trailing whitespace. The value is stored at index 1 to match the
            // interval number, and the numeric form checked above is not stored, so the database
            // receives the four-character text.
            startTimeString[1] = Start1.Text.TrimEnd();
            endTimeString[1] = End1.Text.TrimEnd();

            // Only CheckState.Checked gives true. Unchecked and Indeterminate both give false, so
            // a check box left in the indeterminate state counts as an unselected day.
            if (Sun1.CheckState == global::System.Windows.Forms.CheckState.Checked)
            {
                Su[1] = true;
            }
            else
            {
                Su[1] = false;
            }

            if (Mon1.CheckState == global::System.Windows.Forms.CheckState.Checked)
            {
                Mo[1] = true;
            }
            else
            {
                Mo[1] = false;
            }

            if (Tue1.CheckState == global::System.Windows.Forms.CheckState.Checked)
            {
                Tu[1] = true;
            }
            else
            {
                Tu[1] = false;
            }

            if (Wed1.CheckState == global::System.Windows.Forms.CheckState.Checked)
            {
                We[1] = true;
            }
            else
            {
                We[1] = false;
            }

            if (Thu1.CheckState == global::System.Windows.Forms.CheckState.Checked)
            {
                Th[1] = true;
            }
            else
            {
                Th[1] = false;
            }

            if (Fri1.CheckState == global::System.Windows.Forms.CheckState.Checked)
            {
                Fr[1] = true;
            }
            else
            {
                Fr[1] = false;
            }

            if (Sat1.CheckState == global::System.Windows.Forms.CheckState.Checked)
            {
                Sa[1] = true;
            }
            else
            {
                Sa[1] = false;
            }

            // The Ho column is filled the same way as the seven day columns, from the Hol check
            // box of the same row.
            if (Hol1.CheckState == global::System.Windows.Forms.CheckState.Checked)
            {
                Ho[1] = true;
            }
            else
            {
                Ho[1] = false;
            }

            // Row two repeats row one's pattern into index 2. A change to how one row is read has
            // to be made in all eight rows to keep the arrays consistent.
            startTimeString[2] = Start2.Text.TrimEnd();
            endTimeString[2] = End2.Text.TrimEnd();

            if (Sun2.CheckState == global::System.Windows.Forms.CheckState.Checked)
            {
                Su[2] = true;
            }
            else
            {
                Su[2] = false;
            }

            if (Mon2.CheckState == global::System.Windows.Forms.CheckState.Checked)
            {
                Mo[2] = true;
            }
            else
            {
                Mo[2] = false;
            }

            if (Tue2.CheckState == global::System.Windows.Forms.CheckState.Checked)
            {
                Tu[2] = true;
            }
            else
            {
                Tu[2] = false;
            }

            if (Wed2.CheckState == global::System.Windows.Forms.CheckState.Checked)
            {
                We[2] = true;
            }
            else
            {
                We[2] = false;
            }

            if (Thu2.CheckState == global::System.Windows.Forms.CheckState.Checked)
            {
                Th[2] = true;
            }
            else
            {
                Th[2] = false;
            }

            if (Fri2.CheckState == global::System.Windows.Forms.CheckState.Checked)
            {
                Fr[2] = true;
            }
            else
            {
                Fr[2] = false;
            }

            if (Sat2.CheckState == global::System.Windows.Forms.CheckState.Checked)
            {
                Sa[2] = true;
            }
            else
            {
                Sa[2] = false;
            }

            if (Hol2.CheckState == global::System.Windows.Forms.CheckState.Checked)
            {
                Ho[2] = true;
            }
            else
            {
                Ho[2] = false;
            }

            // Row three fills index 3 of every array.
            startTimeString[3] = Start3.Text.TrimEnd();
            endTimeString[3] = End3.Text.TrimEnd();

            if (Sun3.CheckState == global::System.Windows.Forms.CheckState.Checked)
            {
                Su[3] = true;
            }
            else
            {
                Su[3] = false;
            }

            if (Mon3.CheckState == global::System.Windows.Forms.CheckState.Checked)
            {
                Mo[3] = true;
            }
            else
            {
                Mo[3] = false;
            }

            if (Tue3.CheckState == global::System.Windows.Forms.CheckState.Checked)
            {
                Tu[3] = true;
            }
            else
            {
                Tu[3] = false;
            }

            if (Wed3.CheckState == global::System.Windows.Forms.CheckState.Checked)
            {
                We[3] = true;
            }
            else
            {
                We[3] = false;
            }

            if (Thu3.CheckState == global::System.Windows.Forms.CheckState.Checked)
            {
                Th[3] = true;
            }
            else
            {
                Th[3] = false;
            }

            if (Fri3.CheckState == global::System.Windows.Forms.CheckState.Checked)
            {
                Fr[3] = true;
            }
            else
            {
                Fr[3] = false;
            }

            if (Sat3.CheckState == global::System.Windows.Forms.CheckState.Checked)
            {
                Sa[3] = true;
            }
            else
            {
                Sa[3] = false;
            }

            if (Hol3.CheckState == global::System.Windows.Forms.CheckState.Checked)
            {
                Ho[3] = true;
            }
            else
            {
                Ho[3] = false;
            }

            // Row four fills index 4 of every array.
            startTimeString[4] = Start4.Text.TrimEnd();
            endTimeString[4] = End4.Text.TrimEnd();

            if (Sun4.CheckState == global::System.Windows.Forms.CheckState.Checked)
            {
                Su[4] = true;
            }
            else
            {
                Su[4] = false;
            }

            if (Mon4.CheckState == global::System.Windows.Forms.CheckState.Checked)
            {
                Mo[4] = true;
            }
            else
            {
                Mo[4] = false;
            }

            if (Tue4.CheckState == global::System.Windows.Forms.CheckState.Checked)
            {
                Tu[4] = true;
            }
            else
            {
                Tu[4] = false;
            }

            if (Wed4.CheckState == global::System.Windows.Forms.CheckState.Checked)
            {
                We[4] = true;
            }
            else
            {
                We[4] = false;
            }

            if (Thu4.CheckState == global::System.Windows.Forms.CheckState.Checked)
            {
                Th[4] = true;
            }
            else
            {
                Th[4] = false;
            }

            if (Fri4.CheckState == global::System.Windows.Forms.CheckState.Checked)
            {
                Fr[4] = true;
            }
            else
            {
                Fr[4] = false;
            }

            if (Sat4.CheckState == global::System.Windows.Forms.CheckState.Checked)
            {
                Sa[4] = true;
            }
            else
            {
                Sa[4] = false;
            }

            if (Hol4.CheckState == global::System.Windows.Forms.CheckState.Checked)
            {
                Ho[4] = true;
            }
            else
            {
                Ho[4] = false;
            }

            // Row five fills index 5 of every array.
            startTimeString[5] = Start5.Text.TrimEnd();
            endTimeString[5] = End5.Text.TrimEnd();

            if (Sun5.CheckState == global::System.Windows.Forms.CheckState.Checked)
            {
                Su[5] = true;
            }
            else
            {
                Su[5] = false;
            }

            if (Mon5.CheckState == global::System.Windows.Forms.CheckState.Checked)
            {
                Mo[5] = true;
            }
            else
            {
                Mo[5] = false;
            }

            if (Tue5.CheckState == global::System.Windows.Forms.CheckState.Checked)
            {
                Tu[5] = true;
            }
            else
            {
                Tu[5] = false;
            }

            if (Wed5.CheckState == global::System.Windows.Forms.CheckState.Checked)
            {
                We[5] = true;
            }
            else
            {
                We[5] = false;
            }

            if (Thu5.CheckState == global::System.Windows.Forms.CheckState.Checked)
            {
                Th[5] = true;
            }
            else
            {
                Th[5] = false;
            }

            if (Fri5.CheckState == global::System.Windows.Forms.CheckState.Checked)
            {
                Fr[5] = true;
            }
            else
            {
                Fr[5] = false;
            }

            if (Sat5.CheckState == global::System.Windows.Forms.CheckState.Checked)
            {
                Sa[5] = true;
            }
            else
            {
                Sa[5] = false;
            }

            if (Hol5.CheckState == global::System.Windows.Forms.CheckState.Checked)
            {
                Ho[5] = true;
            }
            else
            {
                Ho[5] = false;
            }

            // Row six fills index 6 of every array.
            startTimeString[6] = Start6.Text.TrimEnd();
            endTimeString[6] = End6.Text.TrimEnd();

            if (Sun6.CheckState == global::System.Windows.Forms.CheckState.Checked)
            {
                Su[6] = true;
            }
            else
            {
                Su[6] = false;
            }

            if (Mon6.CheckState == global::System.Windows.Forms.CheckState.Checked)
            {
                Mo[6] = true;
            }
            else
            {
                Mo[6] = false;
            }

            if (Tue6.CheckState == global::System.Windows.Forms.CheckState.Checked)
            {
                Tu[6] = true;
            }
            else
            {
                Tu[6] = false;
            }

            if (Wed6.CheckState == global::System.Windows.Forms.CheckState.Checked)
            {
                We[6] = true;
            }
            else
            {
                We[6] = false;
            }

            if (Thu6.CheckState == global::System.Windows.Forms.CheckState.Checked)
            {
                Th[6] = true;
            }
            else
            {
                Th[6] = false;
            }

            if (Fri6.CheckState == global::System.Windows.Forms.CheckState.Checked)
            {
                Fr[6] = true;
            }
            else
            {
                Fr[6] = false;
            }

            if (Sat6.CheckState == global::System.Windows.Forms.CheckState.Checked)
            {
                Sa[6] = true;
            }
            else
            {
                Sa[6] = false;
            }

            if (Hol6.CheckState == global::System.Windows.Forms.CheckState.Checked)
            {
                Ho[6] = true;
            }
            else
            {
                Ho[6] = false;
            }

            // Row seven fills index 7 of every array.
            startTimeString[7] = Start7.Text.TrimEnd();
            endTimeString[7] = End7.Text.TrimEnd();

            if (Sun7.CheckState == global::System.Windows.Forms.CheckState.Checked)
            {
                Su[7] = true;
            }
            else
            {
                Su[7] = false;
            }

            if (Mon7.CheckState == global::System.Windows.Forms.CheckState.Checked)
            {
                Mo[7] = true;
            }
            else
            {
                Mo[7] = false;
            }

            if (Tue7.CheckState == global::System.Windows.Forms.CheckState.Checked)
            {
                Tu[7] = true;
            }
            else
            {
                Tu[7] = false;
            }

            if (Wed7.CheckState == global::System.Windows.Forms.CheckState.Checked)
            {
                We[7] = true;
            }
            else
            {
                We[7] = false;
            }

            if (Thu7.CheckState == global::System.Windows.Forms.CheckState.Checked)
            {
                Th[7] = true;
            }
            else
            {
                Th[7] = false;
            }

            if (Fri7.CheckState == global::System.Windows.Forms.CheckState.Checked)
            {
                Fr[7] = true;
            }
            else
            {
                Fr[7] = false;
            }

            if (Sat7.CheckState == global::System.Windows.Forms.CheckState.Checked)
            {
                Sa[7] = true;
            }
            else
            {
                Sa[7] = false;
            }

            if (Hol7.CheckState == global::System.Windows.Forms.CheckState.Checked)
            {
                Ho[7] = true;
            }
            else
            {
                Ho[7] = false;
            }

            // Row eight fills index 8, the last slot of the 9-element arrays.
            startTimeString[8] = Start8.Text.TrimEnd();
            endTimeString[8] = End8.Text.TrimEnd();

            if (Sun8.CheckState == global::System.Windows.Forms.CheckState.Checked)
            {
                Su[8] = true;
            }
            else
            {
                Su[8] = false;
            }

            if (Mon8.CheckState == global::System.Windows.Forms.CheckState.Checked)
            {
                Mo[8] = true;
            }
            else
            {
                Mo[8] = false;
            }

            if (Tue8.CheckState == global::System.Windows.Forms.CheckState.Checked)
            {
                Tu[8] = true;
            }
            else
            {
                Tu[8] = false;
            }

            if (Wed8.CheckState == global::System.Windows.Forms.CheckState.Checked)
            {
                We[8] = true;
            }
            else
            {
                We[8] = false;
            }

            if (Thu8.CheckState == global::System.Windows.Forms.CheckState.Checked)
            {
                Th[8] = true;
            }
            else
            {
                Th[8] = false;
            }

            if (Fri8.CheckState == global::System.Windows.Forms.CheckState.Checked)
            {
                Fr[8] = true;
            }
            else
            {
                Fr[8] = false;
            }

            if (Sat8.CheckState == global::System.Windows.Forms.CheckState.Checked)
            {
                Sa[8] = true;
            }
            else
            {
                Sa[8] = false;
            }

            if (Hol8.CheckState == global::System.Windows.Forms.CheckState.Checked)
            {
                Ho[8] = true;
            }
            else
            {
                Ho[8] = false;
            }
            // The day arrays are passed starting with Mo and ending with Su and Ho, not in the
            // Su-first order they were filled. This order has to match AddScheduleToDatabase's
            // parameter list or the days would be stored against the wrong columns. The name is
            // trimmed the same way for the save and the log.
            if (serverDataAccess.AddScheduleToDatabase(ScheduleName.Text.TrimEnd(), startTimeString, endTimeString, Mo, Tu, We, Th, Fr, Sa, Su, Ho))
            {
                // Logged only after a successful save. It records the trimmed name with the
                // "MESSAGE" tag and the number 15, fills the remaining text parameters with empty
                // strings, and attributes the entry to Global.AdminID.
                serverDataAccess.Log("Schedule added: " + ScheduleName.Text.TrimEnd(), "MESSAGE", 15, "", "", "", "", "", "", "", "", "", "", "", "", global::DalvaNix.Global.AdminID);
            }
            else
            {
                // A failed save returns without closing, showing a message or setting
                // ButtonPressed, so the user's entries stay on screen.
                return;
            }

            // ButtonPressed becomes "OK" only on this path, after validation and a successful
            // save. Every earlier return leaves it as it was.
            ButtonPressed = "OK";
            Close();
        }

        /// <summary>
        /// Moving the mouse over the form zeroes the shared inactivity counter, the same reset
        /// AddSchedule_Load does on opening.
        /// </summary>
        private void AddSchedule_MouseMove(object sender, global::System.Windows.Forms.MouseEventArgs e)
        {
            global::DalvaNix.Global.InactivityTimer = 0;
        }

        /// <summary>
        /// Lets through only codes 48 to 57 (the characters '0' to '9') and 8 (backspace). &amp;
        /// binds tighter than |, so the test reads (digit) or (backspace). For example, '7' is code
        /// 55 and is allowed, while ':' is code 58 and is blocked. Setting Handled to true discards
        /// the key, which is why times are typed as "0930" rather than "09:30".
        /// </summary>
        private void Start1_KeyPress(object sender, global::System.Windows.Forms.KeyPressEventArgs e)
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

        /// <summary>
        /// Same digit-and-backspace filter for the second start box. All sixteen time boxes use an
        /// identical test, so the boxes accept the same input.
        /// </summary>
        private void Start2_KeyPress(object sender, global::System.Windows.Forms.KeyPressEventArgs e)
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

        /// <summary>
        /// Third start box, same filter: codes 48 to 57 and 8 pass, everything else is discarded.
        /// </summary>
        private void Start3_KeyPress(object sender, global::System.Windows.Forms.KeyPressEventArgs e)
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

        /// <summary>
        /// Fourth start box, same filter.
        /// </summary>
        private void Start4_KeyPress(object sender, global::System.Windows.Forms.KeyPressEventArgs e)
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

        /// <summary>
        /// Fifth start box, same filter.
        /// </summary>
        private void Start5_KeyPress(object sender, global::System.Windows.Forms.KeyPressEventArgs e)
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

        /// <summary>
        /// Sixth start box, same filter.
        /// </summary>
        private void Start6_KeyPress(object sender, global::System.Windows.Forms.KeyPressEventArgs e)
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

        /// <summary>
        /// Seventh start box, same filter.
        /// </summary>
        private void Start7_KeyPress(object sender, global::System.Windows.Forms.KeyPressEventArgs e)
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

        /// <summary>
        /// Eighth start box, same filter.
        /// </summary>
        private void Start8_KeyPress(object sender, global::System.Windows.Forms.KeyPressEventArgs e)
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

        /// <summary>
        /// End boxes use the same filter as the start boxes. This keeps their text numeric, which
        /// Conversions.ToInteger in OKButton_Click depends on.
        /// </summary>
        private void End1_KeyPress(object sender, global::System.Windows.Forms.KeyPressEventArgs e)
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

        /// <summary>
        /// Second end box, same filter.
        /// </summary>
        private void End2_KeyPress(object sender, global::System.Windows.Forms.KeyPressEventArgs e)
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

        /// <summary>
        /// Third end box, same filter.
        /// </summary>
        private void End3_KeyPress(object sender, global::System.Windows.Forms.KeyPressEventArgs e)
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

        /// <summary>
        /// Fourth end box, same filter.
        /// </summary>
        private void End4_KeyPress(object sender, global::System.Windows.Forms.KeyPressEventArgs e)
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

        /// <summary>
        /// Fifth end box, same filter.
        /// </summary>
        private void End5_KeyPress(object sender, global::System.Windows.Forms.KeyPressEventArgs e)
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

        /// <summary>
        /// Sixth end box, same filter.
        /// </summary>
        private void End6_KeyPress(object sender, global::System.Windows.Forms.KeyPressEventArgs e)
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

        /// <summary>
        /// Seventh end box, same filter.
        /// </summary>
        private void End7_KeyPress(object sender, global::System.Windows.Forms.KeyPressEventArgs e)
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

        /// <summary>
        /// Eighth end box, same filter.
        /// </summary>
        private void End8_KeyPress(object sender, global::System.Windows.Forms.KeyPressEventArgs e)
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

        /// <summary>
        /// Left-pads with zeros to four characters when focus leaves the box: "930" becomes "0930",
        /// "5" becomes "0005", and an empty box becomes "0000". Text of four or more characters is
        /// left as is, so "12345" stays five digits.
        /// </summary>
        private void Start1_LostFocus(object sender, global::System.EventArgs e)
        {
            Start1.Text = Start1.Text.PadLeft(4, '0');
        }

        /// <summary>
        /// Same four-character zero padding for the second start box.
        /// </summary>
        private void Start2_LostFocus(object sender, global::System.EventArgs e)
        {
            Start2.Text = Start2.Text.PadLeft(4, '0');
        }

        /// <summary>
        /// Third start box, same padding.
        /// </summary>
        private void Start3_LostFocus(object sender, global::System.EventArgs e)
        {
            Start3.Text = Start3.Text.PadLeft(4, '0');
        }

        /// <summary>
        /// Fourth start box, same padding.
        /// </summary>
        private void Start4_LostFocus(object sender, global::System.EventArgs e)
        {
            Start4.Text = Start4.Text.PadLeft(4, '0');
        }

        /// <summary>
        /// Fifth start box, same padding.
        /// </summary>
        private void Start5_LostFocus(object sender, global::System.EventArgs e)
        {
            Start5.Text = Start5.Text.PadLeft(4, '0');
        }

        /// <summary>
        /// Sixth start box, same padding.
        /// </summary>
        private void Start6_LostFocus(object sender, global::System.EventArgs e)
        {
            Start6.Text = Start6.Text.PadLeft(4, '0');
        }

        /// <summary>
        /// Seventh start box, same padding.
        /// </summary>
        private void Start7_LostFocus(object sender, global::System.EventArgs e)
        {
            Start7.Text = Start7.Text.PadLeft(4, '0');
        }

        /// <summary>
        /// Eighth start box, same padding.
        /// </summary>
        private void Start8_LostFocus(object sender, global::System.EventArgs e)
        {
            Start8.Text = Start8.Text.PadLeft(4, '0');
        }

        /// <summary>
        /// End boxes are padded the same way, so a typed "17" becomes "0017" before the ordering
        /// check compares it with its start.
        /// </summary>
        private void End1_LostFocus(object sender, global::System.EventArgs e)
        {
            End1.Text = End1.Text.PadLeft(4, '0');
        }

        /// <summary>
        /// Second end box, same padding.
        /// </summary>
        private void End2_LostFocus(object sender, global::System.EventArgs e)
        {
            End2.Text = End2.Text.PadLeft(4, '0');
        }

        /// <summary>
        /// Third end box, same padding.
        /// </summary>
        private void End3_LostFocus(object sender, global::System.EventArgs e)
        {
            End3.Text = End3.Text.PadLeft(4, '0');
        }

        /// <summary>
        /// Fourth end box, same padding.
        /// </summary>
        private void End4_LostFocus(object sender, global::System.EventArgs e)
        {
            End4.Text = End4.Text.PadLeft(4, '0');
        }

        /// <summary>
        /// Fifth end box, same padding.
        /// </summary>
        private void End5_LostFocus(object sender, global::System.EventArgs e)
        {
            End5.Text = End5.Text.PadLeft(4, '0');
        }

        /// <summary>
        /// Sixth end box, same padding.
        /// </summary>
        private void End6_LostFocus(object sender, global::System.EventArgs e)
        {
            End6.Text = End6.Text.PadLeft(4, '0');
        }

        /// <summary>
        /// Seventh end box, same padding.
        /// </summary>
        private void End7_LostFocus(object sender, global::System.EventArgs e)
        {
            End7.Text = End7.Text.PadLeft(4, '0');
        }

        /// <summary>
        /// Eighth end box, same padding.
        /// </summary>
        private void End8_LostFocus(object sender, global::System.EventArgs e)
        {
            End8.Text = End8.Text.PadLeft(4, '0');
        }

        /// <summary>
        /// Same test as Start1_KeyPress: digits and backspace pass, everything else is discarded.
        /// If both handlers run for one key, they set Handled to the same value.
        /// </summary>
        private void Start1_KeyPress1(object sender, global::System.Windows.Forms.KeyPressEventArgs e)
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

        /// <summary>
        /// Same filter as Start2_KeyPress.
        /// </summary>
        private void Start2_KeyPress1(object sender, global::System.Windows.Forms.KeyPressEventArgs e)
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

        /// <summary>
        /// Same filter as Start3_KeyPress.
        /// </summary>
        private void Start3_KeyPress1(object sender, global::System.Windows.Forms.KeyPressEventArgs e)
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

        /// <summary>
        /// Same filter as Start4_KeyPress. It follows the same digit-and-backspace rule as every
        /// other KeyPress handler here.
        /// </summary>
        private void Start4_KeyPress1(object sender, global::System.Windows.Forms.KeyPressEventArgs e)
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
}
