/*
 * Shows every EventHolidays row as a report. Each time the form loads it queries the server again
 * and binds the returned table to the viewer. SetTitle only changes the window caption.
 */
using System;
using System.Windows.Forms;

namespace DalvaNix
{
    public partial class ReportForm_EventHolidays
    {
        public ReportForm_EventHolidays()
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
            DS = clDatabase.RetrieveCustomDataset("SELECT * FROM EventHolidays;", "EventHolidays");
            EventHolidaysBindingSource.DataSource = DS;
            ReportViewer1.RefreshReport();
        }
    }
}
