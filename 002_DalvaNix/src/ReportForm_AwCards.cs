/*
 * Shows the condensed administrator report with cards: on Load it takes the dataset built by
 * ReportForm_CHwCards.WithCards and binds it to the report viewer.
 */
using Microsoft.VisualBasic.CompilerServices;
using DalvaNix.My;
using System;
using System.Data;
using System.Windows.Forms;
using Microsoft.Reporting.WinForms;

namespace DalvaNix
{
    public partial class ReportForm_AwCards
    {
        private DataSet DS;

        public ReportForm_AwCards()
        {
            InitializeComponent();
        }

        private void ActivityReportForm_Load(object sender, EventArgs e)
        {
            // The administrators, each followed by its cards, as in the users' report.
            DS = ReportForm_CHwCards.WithCards(true);
            // Replaces the designer's empty DataSet_Cardholder; the binding keeps its Cardholders
            // member.
            CardholdersBindingSource.DataSource = DS;
            ReportViewer1.RefreshReport();
        }
    }
}
