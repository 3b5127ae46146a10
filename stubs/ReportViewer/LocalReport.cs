// Stands in for Microsoft.Reporting.WinForms.LocalReport (Microsoft Report Viewer control): the data sources a
// report is bound to and the name of its embedded layout, the members DalvaNix sets.
namespace Microsoft.Reporting.WinForms
{
    public class LocalReport
    {
        public ReportDataSourceCollection DataSources { get; } = new ReportDataSourceCollection();

        public string ReportEmbeddedResource { get; set; }
    }
}
