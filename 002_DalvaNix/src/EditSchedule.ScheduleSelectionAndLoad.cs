/*
 * Loads one row of the Schedules table into an edit form so the user can see that schedule's
 * current settings. A caller first passes the schedule's ID as a string through SetScheduleToEdit.
 * When the form's Load handler runs, it turns that string into a number, queries the server for
 * the matching row and copies the row into the controls. The row holds eight numbered intervals,
 * each with a start text, an end text and eight day flags (Sun through Sat, then Hol). Each column
 * suffix matches its control's suffix, so Start3 shows Interval3Start and Wed3 shows Wed3. The
 * retrieved DataSet is kept on the form in ScheduleDataset rather than in a local.
 */
using System;
using System.Globalization;

namespace DalvaNix
{
    public partial class EditSchedule : System.Windows.Forms.Form
    {
        /// <summary>
        /// Only stores the ID; nothing is queried here. It must be called before the form loads,
        /// because EditSchedule_Load reads ScheduleToEdit once, and calling it afterwards does not
        /// refresh the controls.
        /// </summary>
        public void SetScheduleToEdit(string ScheduleID) => ScheduleToEdit = ScheduleID;

        /// <summary>
        /// Runs on the form's Load event and fills text boxes and check boxes from the first row of
        /// the result. It only ever sets check boxes to checked, so a flag that is not "True"
        /// leaves that box in whatever state it already had.
        /// </summary>
        private void EditSchedule_Load(object sender, EventArgs e)
        {
            // A new data-access object is created on each load and is used only for the single
            // query below.
            var dataAccess = new ServerDataAccess();
            // Reset inactivity timeout.
            Global.InactivityTimer = 0;
            string query;
            long scheduleId;
            // The Boolean result of TryParse is ignored, so a null, empty or non-numeric
            // ScheduleToEdit leaves scheduleId at 0 and the query asks for ScheduleID 0.
            // NumberStyles.Integer accepts surrounding whitespace and a leading sign, so " 42 "
            // parses as 42, while "4.2" or "42a" fail and give 0. The invariant culture makes the
            // parse independent of the user's regional settings.
            long.TryParse(ScheduleToEdit, NumberStyles.Integer, CultureInfo.InvariantCulture, out scheduleId);
            // The ID is parsed to a long and formatted back with the invariant culture, so only an
            // optional minus sign and digits reach the SQL text. For "42" the query reads SELECT *
            // FROM Schedules WHERE ScheduleID =42.
            query = "SELECT * FROM Schedules WHERE ScheduleID =" + scheduleId.ToString(CultureInfo.InvariantCulture);
            // Every read below looks the table up by the name "Schedules", so this second argument
            // must stay in step with those lookups.
            ScheduleDataset = dataAccess.RetrieveCustomDataset(query, "Schedules");

            // Every read uses Rows[0], so the query must return at least one row; with no match,
            // indexing row 0 throws and the rest of the form is not filled. Convert.ToString turns
            // a DBNull column into an empty string, so a null name shows as a blank box, and Trim
            // strips leading and trailing spaces from the stored value.
            ScheduleName.Text = Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["ScheduleName"]).Trim();
            // Start and end values are copied as trimmed text with no parsing or format check, so
            // whatever the column holds is shown as is. The same pattern repeats for intervals 1
            // through 8, each filling one Start and one End box.
            Start1.Text = Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Interval1Start"]).Trim();
            End1.Text = Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Interval1End"]).Trim();
            Start2.Text = Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Interval2Start"]).Trim();
            End2.Text = Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Interval2End"]).Trim();
            Start3.Text = Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Interval3Start"]).Trim();
            End3.Text = Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Interval3End"]).Trim();
            Start4.Text = Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Interval4Start"]).Trim();
            End4.Text = Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Interval4End"]).Trim();
            Start5.Text = Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Interval5Start"]).Trim();
            End5.Text = Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Interval5End"]).Trim();
            Start6.Text = Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Interval6Start"]).Trim();
            End6.Text = Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Interval6End"]).Trim();
            Start7.Text = Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Interval7Start"]).Trim();
            End7.Text = Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Interval7End"]).Trim();
            Start8.Text = Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Interval8Start"]).Trim();
            // Interval8End is the last text value; everything after it maps Boolean flag columns
            // onto check boxes.
            End8.Text = Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Interval8End"]).Trim();

            // A Boolean column converts to the string "True" or "False", and the comparison is
            // exact and case-sensitive, so only a true value checks the box. "False", DBNull
            // (which converts to an empty string) or a lowercase "true" held in a text column all
            // leave the box untouched. The same test repeats for every flag below.
            if (Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Sun1"]) == "True")
            {
                Sun1.Checked = true;
            }

            if (Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Mon1"]) == "True")
            {
                Mon1.Checked = true;
            }

            if (Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Tue1"]) == "True")
            {
                Tue1.Checked = true;
            }

            if (Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Wed1"]) == "True")
            {
                Wed1.Checked = true;
            }

            if (Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Thu1"]) == "True")
            {
                Thu1.Checked = true;
            }

            if (Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Fri1"]) == "True")
            {
                Fri1.Checked = true;
            }

            if (Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Sat1"]) == "True")
            {
                Sat1.Checked = true;
            }

            // Each interval has eight flags, Sun through Sat followed by Hol, which gives 64 flag
            // columns across the eight intervals.
            if (Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Hol1"]) == "True")
            {
                Hol1.Checked = true;
            }

            // Interval 2 flags start here; from this point each block of eight checks maps the
            // columns ending in the interval number to the check boxes with the same suffix.
            if (Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Sun2"]) == "True")
            {
                Sun2.Checked = true;
            }

            if (Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Mon2"]) == "True")
            {
                Mon2.Checked = true;
            }

            if (Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Tue2"]) == "True")
            {
                Tue2.Checked = true;
            }

            if (Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Wed2"]) == "True")
            {
                Wed2.Checked = true;
            }

            if (Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Thu2"]) == "True")
            {
                Thu2.Checked = true;
            }

            if (Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Fri2"]) == "True")
            {
                Fri2.Checked = true;
            }

            if (Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Sat2"]) == "True")
            {
                Sat2.Checked = true;
            }

            if (Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Hol2"]) == "True")
            {
                Hol2.Checked = true;
            }

            // Interval 3 day flags, with the same column-to-box mapping and the same exact "True"
            // test.
            if (Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Sun3"]) == "True")
            {
                Sun3.Checked = true;
            }

            if (Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Mon3"]) == "True")
            {
                Mon3.Checked = true;
            }

            if (Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Tue3"]) == "True")
            {
                Tue3.Checked = true;
            }

            if (Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Wed3"]) == "True")
            {
                Wed3.Checked = true;
            }

            if (Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Thu3"]) == "True")
            {
                Thu3.Checked = true;
            }

            if (Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Fri3"]) == "True")
            {
                Fri3.Checked = true;
            }

            if (Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Sat3"]) == "True")
            {
                Sat3.Checked = true;
            }

            if (Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Hol3"]) == "True")
            {
                Hol3.Checked = true;
            }

            // Interval 4 day flags; a mismatch between a column name and an existing column would
            // throw at this lookup rather than skip the box.
            if (Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Sun4"]) == "True")
            {
                Sun4.Checked = true;
            }

            if (Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Mon4"]) == "True")
            {
                Mon4.Checked = true;
            }

            if (Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Tue4"]) == "True")
            {
                Tue4.Checked = true;
            }

            if (Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Wed4"]) == "True")
            {
                Wed4.Checked = true;
            }

            if (Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Thu4"]) == "True")
            {
                Thu4.Checked = true;
            }

            if (Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Fri4"]) == "True")
            {
                Fri4.Checked = true;
            }

            if (Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Sat4"]) == "True")
            {
                Sat4.Checked = true;
            }

            if (Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Hol4"]) == "True")
            {
                Hol4.Checked = true;
            }

            // Interval 5 day flags, following the same order of Sun through Sat, then Hol.
            if (Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Sun5"]) == "True")
            {
                Sun5.Checked = true;
            }

            if (Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Mon5"]) == "True")
            {
                Mon5.Checked = true;
            }

            if (Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Tue5"]) == "True")
            {
                Tue5.Checked = true;
            }

            if (Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Wed5"]) == "True")
            {
                Wed5.Checked = true;
            }

            if (Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Thu5"]) == "True")
            {
                Thu5.Checked = true;
            }

            if (Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Fri5"]) == "True")
            {
                Fri5.Checked = true;
            }

            if (Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Sat5"]) == "True")
            {
                Sat5.Checked = true;
            }

            if (Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Hol5"]) == "True")
            {
                Hol5.Checked = true;
            }

            // Interval 6 day flags; unchecked boxes here are never cleared, only left as they
            // were.
            if (Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Sun6"]) == "True")
            {
                Sun6.Checked = true;
            }

            if (Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Mon6"]) == "True")
            {
                Mon6.Checked = true;
            }

            if (Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Tue6"]) == "True")
            {
                Tue6.Checked = true;
            }

            if (Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Wed6"]) == "True")
            {
                Wed6.Checked = true;
            }

            if (Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Thu6"]) == "True")
            {
                Thu6.Checked = true;
            }

            if (Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Fri6"]) == "True")
            {
                Fri6.Checked = true;
            }

            if (Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Sat6"]) == "True")
            {
                Sat6.Checked = true;
            }

            if (Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Hol6"]) == "True")
            {
                Hol6.Checked = true;
            }

            // Interval 7 day flags, read from the same first row as every other value.
            if (Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Sun7"]) == "True")
            {
                Sun7.Checked = true;
            }

            if (Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Mon7"]) == "True")
            {
                Mon7.Checked = true;
            }

            if (Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Tue7"]) == "True")
            {
                Tue7.Checked = true;
            }

            if (Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Wed7"]) == "True")
            {
                Wed7.Checked = true;
            }

            if (Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Thu7"]) == "True")
            {
                Thu7.Checked = true;
            }

            if (Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Fri7"]) == "True")
            {
                Fri7.Checked = true;
            }

            if (Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Sat7"]) == "True")
            {
                Sat7.Checked = true;
            }

            if (Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Hol7"]) == "True")
            {
                Hol7.Checked = true;
            }

            // Interval 8 day flags, the last block of the 64.
            if (Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Sun8"]) == "True")
            {
                Sun8.Checked = true;
            }

            if (Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Mon8"]) == "True")
            {
                Mon8.Checked = true;
            }

            if (Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Tue8"]) == "True")
            {
                Tue8.Checked = true;
            }

            if (Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Wed8"]) == "True")
            {
                Wed8.Checked = true;
            }

            if (Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Thu8"]) == "True")
            {
                Thu8.Checked = true;
            }

            if (Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Fri8"]) == "True")
            {
                Fri8.Checked = true;
            }

            if (Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Sat8"]) == "True")
            {
                Sat8.Checked = true;
            }

            // After this last flag the handler returns. The loaded row stays in ScheduleDataset,
            // while the controls now hold separate copies of its values, so editing a control does
            // not by itself change the DataSet.
            if (Convert.ToString(ScheduleDataset.Tables["Schedules"].Rows[0]["Hol8"]) == "True")
            {
                Hol8.Checked = true;
            }
        }
    }
}
