/*
 * Builds the recurring holidays report. On load it fetches all RecurringHolidays rows, rewrites
 * their date and time columns as display text, and then binds the table to the viewer. SetTitle
 * only changes the window caption.
 */
using System;
using System.Windows.Forms;

namespace DalvaNix
{
    public partial class ReportForm_RecurringHolidays
    {
        public ReportForm_RecurringHolidays()
        {
            InitializeComponent();
        }

        public void SetTitle(string title)
        {
            Text = title;
        }
        private void ActivityReportForm_Load(object sender, EventArgs e)
        {
            ServerDataAccess clDatabase = new ServerDataAccess();
            DS = clDatabase.RetrieveCustomDataset("SELECT * FROM RecurringHolidays;","RecurringHolidays");
            string strMonth, strDay,strEndMonth,strEndDay,strTime;
            // Each row's month and day values become MM/DD text, stored back into StartDate and
            // EndDate. For example, StartMonth 3 and StartDate 7 give "03/07".
            for (int iIndex = 0, loopTo = DS.Tables["RecurringHolidays"].Rows.Count - 1; iIndex <= loopTo; iIndex++)
            {
                strMonth = DS.Tables["RecurringHolidays"].Rows[iIndex]["StartMonth"].ToString().Trim().PadLeft(2, '0');
                strDay = DS.Tables["RecurringHolidays"].Rows[iIndex]["StartDate"].ToString().Trim().PadLeft(2, '0');
                strEndMonth = DS.Tables["RecurringHolidays"].Rows[iIndex]["EndMonth"].ToString().Trim().PadLeft(2, '0');
                strEndDay = DS.Tables["RecurringHolidays"].Rows[iIndex]["EndDate"].ToString().Trim().PadLeft(2, '0');
                // These writes must come after both day values are read, because StartDate and
                // EndDate are also the source columns. Moving them earlier would read back the
                // formatted text.
                DS.Tables["RecurringHolidays"].Rows[iIndex]["StartDate"]= strMonth + "/" + strDay;
                DS.Tables["RecurringHolidays"].Rows[iIndex]["EndDate"]= strEndMonth + "/" + strEndDay;
                // Times are expected as at least four digits in HHMM form, so "0930" becomes
                // "09:30". A shorter value is padded with leading zeros, and an empty value stays empty.
                strTime = DS.Tables["RecurringHolidays"].Rows[iIndex]["StartTime"].ToString().Trim();
                // "930" pads to "0930" and gives "09:30". A value longer than four characters
                // keeps only its first four, so "12345" gives "12:34".
                strTime = strTime.Length == 0 ? strTime : strTime.PadLeft(4, '0').Substring(0, 2) + ":" + strTime.PadLeft(4, '0').Substring(2, 2);
                DS.Tables["RecurringHolidays"].Rows[iIndex]["StartTime"] = strTime;
                strTime = DS.Tables["RecurringHolidays"].Rows[iIndex]["EndTime"].ToString().Trim();
                strTime = strTime.Length == 0 ? strTime : strTime.PadLeft(4, '0').Substring(0, 2) + ":" + strTime.PadLeft(4, '0').Substring(2, 2);
                DS.Tables["RecurringHolidays"].Rows[iIndex]["EndTime"] = strTime;
            }
            // The table is bound only after every row has been reformatted, so the viewer renders
            // the converted text.
            RecurringHolidaysBindingSource.DataSource = DS;
            ReportViewer1.RefreshReport();
        }
    }
}
