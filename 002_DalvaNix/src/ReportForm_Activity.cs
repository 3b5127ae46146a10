using System;
using System.Data;
using System.Windows.Forms;

namespace DalvaNix
{
    public partial class ReportForm_Activity
    {
        public ReportForm_Activity()
        {
            InitializeComponent();
        }
        /// <summary>
        /// Call before the form is shown: Load binds whatever DS holds then, and this form never
        /// queries the database itself. The dataset needs a table named "History".
        /// </summary>
        public void SetDataset(DataSet dsData)
        {
            DS = dsData;
        }
        public void SetTitle(string title)
        {
            Text = title;
        }
        private void ActivityReportForm_Load(object sender, EventArgs e)
        {
            HistoryBindingSource.DataSource = DS;
            ReportViewer1.RefreshReport();
        }
    }
}
