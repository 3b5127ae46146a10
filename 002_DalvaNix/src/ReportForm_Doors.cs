/*
 * Shows the doors report in a viewer: a caller passes data through SetDataset before showing the
 * form, and Load binds it and renders.
 */
namespace DalvaNix
{
    using System;
    using System.Windows.Forms;

    public partial class ReportForm_Doors : Form
    {
        public ReportForm_Doors()
        {
            InitializeComponent();
        }

        public void SetDataset(System.Data.DataSet dsData)
        {
            DS = dsData;
        }

        public void SetTitle(string title)
        {
            Text = title;
        }

        private void ActivityReportForm_Load(object sender, System.EventArgs e)
        {
            // Replaces the designer's empty typed dataset; DS stays null unless SetDataset ran
            // first.
            DoorsBindingSource.DataSource = DS;
            ReportViewer1.RefreshReport();
        }
    }
}
