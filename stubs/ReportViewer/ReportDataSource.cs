// Stands in for Microsoft.Reporting.WinForms.ReportDataSource and ReportDataSourceCollection (Microsoft Report
// Viewer control): a named data source (DalvaNix passes a BindingSource) and the list of them.
using System.Collections.ObjectModel;

namespace Microsoft.Reporting.WinForms
{
    public class ReportDataSource
    {
        public string Name { get; set; }

        public object Value { get; set; }
    }

    public class ReportDataSourceCollection : Collection<ReportDataSource>
    {
    }
}
