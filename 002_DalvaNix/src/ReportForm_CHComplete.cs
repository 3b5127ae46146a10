/*
 * When the form loads, it fetches every cardholder's full contact record and replaces each row's
 * last name with a server lookup by ID. It then binds the table to the complete report and renders
 * it.
 */
using Microsoft.VisualBasic.CompilerServices;
using DalvaNix.My;
using System;
using System.Data;
using System.Windows.Forms;
using Microsoft.Reporting.WinForms;

namespace DalvaNix
{
    public partial class ReportForm_CHComplete
    {
        private DataSet DS;

        public ReportForm_CHComplete()
        {
            InitializeComponent();
        }

        private void ActivityReportForm_Load(object sender, EventArgs e)
        {
            var ServerData = new ServerDataAccess();
            DS = ServerData.RetrieveCustomDataset("SELECT ID,FirstName,LastName,Initial,Address1,Address2,City,State,Country,Zip,Phone1,Phone2,PhoneCell,Company,Position,Department,Fax,Email,Web FROM Cardholders", "Cardholders");
            // The loop overwrites each row's Lastname with the trimmed name looked up by that
            // row's trimmed ID; with zero rows the loop body never runs.
            for (int i = 0, loopTo = DS.Tables["Cardholders"].Rows.Count - 1; i <= loopTo; i++)
                DS.Tables["Cardholders"].Rows[i]["Lastname"] = ServerData.LookupCardholderName(DS.Tables["Cardholders"].Rows[i]["ID"].ToString().Trim()).Trim();
            CardholdersBindingSource.DataSource = DS;
            ReportViewer1.RefreshReport();
        }
    }
}
