/*
 * When the form loads, it fetches the cardholders flagged as admins, sorted by last name, from the
 * server. It then hands that data to the embedded report through the binding source.
 */
using Microsoft.VisualBasic.CompilerServices;
using DalvaNix.My;
using System;
using System.Data;
using System.Windows.Forms;
using Microsoft.Reporting.WinForms;

namespace DalvaNix
{
    public partial class ReportForm_AdminCondensed
    {
        private DataSet DS;

        public ReportForm_AdminCondensed()
        {
            InitializeComponent();
        }

        private void ActivityReportForm_Load(object sender, EventArgs e)
        {
            var ServerData = new ServerDataAccess();
            DS = ServerData.RetrieveCustomDataset("SELECT FirstName,LastName,Initial,AdminBoolean FROM Cardholders WHERE AdminBoolean = '1' ORDER BY Lastname", "Cardholders");
            // The table name passed above must stay "Cardholders", because the binding source's
            // DataMember selects that table from DS.
            CardholdersBindingSource.DataSource = DS;
            ReportViewer1.RefreshReport();
        }
    }
}
