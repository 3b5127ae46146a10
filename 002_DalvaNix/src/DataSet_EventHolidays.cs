using System.ComponentModel;
using System.Data;

namespace DalvaNix
{
    /// <summary>
    /// Typed dataset the report designer binds to: one table, "EventHolidays". The report form replaces it with the
    /// dataset it builds before the report is refreshed.
    /// </summary>
    public class DataSet_EventHolidays : DataSet
    {
        public DataSet_EventHolidays()
        {
            DataSetName = "DataSet_EventHolidays";
            DataTable table = Tables.Add("EventHolidays");
            foreach (string column in new[] { "HolidayID", "Name", "StartDate", "EndDate" })
                table.Columns.Add(column);
        }
    }
}

namespace DalvaNix.DataSet_EventHolidaysTableAdapters
{
    /// <summary>
    /// The designer's adapter for the "EventHolidays" table. The report forms never call Fill, so only the flag the designer sets is kept.
    /// </summary>
    public class EventHolidaysTableAdapter : Component
    {
        public bool ClearBeforeFill { get; set; }
    }
}
