// Stands in for Microsoft.Reporting.WinForms.ReportViewer (Microsoft Report Viewer control): only the members
// DalvaNix uses. No .rdlc layout can be rendered here, so RefreshReport shows the rows of the report's data
// source in a read-only grid.
using System.Windows.Forms;

namespace Microsoft.Reporting.WinForms
{
    public class ReportViewer : UserControl
    {
        private readonly DataGridView grid = new DataGridView();

        public ReportViewer()
        {
            LocalReport = new LocalReport();
            grid.Dock = DockStyle.Fill;
            grid.ReadOnly = true;
            grid.AllowUserToAddRows = false;
            grid.AllowUserToDeleteRows = false;
            Controls.Add(grid);
        }

        public LocalReport LocalReport { get; }

        public void RefreshReport()
        {
            grid.DataSource = LocalReport.DataSources.Count > 0 ? LocalReport.DataSources[0].Value : null;
        }
    }
}
