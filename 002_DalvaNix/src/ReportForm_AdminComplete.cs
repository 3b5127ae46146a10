using Microsoft.VisualBasic.CompilerServices;
using DalvaNix.My;
using System;
using System.Data;
using System.Windows.Forms;
using Microsoft.Reporting.WinForms;

namespace DalvaNix
{
    public partial class ReportForm_AdminComplete
    {
        private DataSet DS;

        public ReportForm_AdminComplete()
        {
            InitializeComponent();
        }

        private void ActivityReportForm_Load(object sender, EventArgs e)
        {
            var ServerData = new ServerDataAccess();
            // The complete user report restricted to administrators, sorted by last name as the
            // condensed administrator report is.
            DS = ServerData.RetrieveCustomDataset("SELECT ID,FirstName,LastName,Initial,Address1,Address2,City,State,Country,Zip,Phone1,Phone2,PhoneCell,Company,Position,Department,Fax,Email,Web FROM Cardholders WHERE AdminBoolean = '1' ORDER BY Lastname", "Cardholders");
            // As in the complete user report, LastName shows the name the server resolves from
            // the trimmed ID.
            for (int i = 0, loopTo = DS.Tables["Cardholders"].Rows.Count - 1; i <= loopTo; i++)
                DS.Tables["Cardholders"].Rows[i]["Lastname"] = ServerData.LookupCardholderName(DS.Tables["Cardholders"].Rows[i]["ID"].ToString().Trim()).Trim();
            CardholdersBindingSource.DataSource = DS;
            ReportViewer1.RefreshReport();
        }
    }
}
