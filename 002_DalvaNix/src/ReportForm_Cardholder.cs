/*
 * When the form loads, it shows a condensed, last-name-sorted list of all cardholders' names
 * fetched from the server. SetTitle changes the window caption.
 */
using Microsoft.VisualBasic.CompilerServices;
using DalvaNix.My;
using System;
using System.Data;
using System.Windows.Forms;
using Microsoft.Reporting.WinForms;

namespace DalvaNix
{
    public partial class ReportForm_Cardholder
    {
        private DataSet DS;

        public ReportForm_Cardholder()
        {
            InitializeComponent();
        }

        public void SetDataset(DataSet dsData)
        {
            DS = dsData;
        }

        /// <summary>
        /// Replaces the designer's default caption.
        /// </summary>
        public void SetTitle(string title)
        {
            Text = title;
        }

        private void ActivityReportForm_Load(object sender, EventArgs e)
        {
            var ServerData = new ServerDataAccess();
            // Fills a table named "Cardholders", which the binding source's DataMember selects for
            // the report.
            DS = ServerData.RetrieveCustomDataset("SELECT FirstName,LastName,Initial FROM Cardholders ORDER BY Lastname", "Cardholders");
            CardholdersBindingSource.DataSource = DS;
            ReportViewer1.RefreshReport();
        }
    }
}
