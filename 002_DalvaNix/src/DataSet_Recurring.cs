using System.ComponentModel;
using System.Data;

namespace DalvaNix
{
    /// <summary>
    /// Typed dataset the report designer binds to: one table, "RecurringHolidays". The report form replaces it with the
    /// dataset it builds before the report is refreshed.
    /// </summary>
    public class DataSet_Recurring : DataSet
    {
        public DataSet_Recurring()
        {
            DataSetName = "DataSet_Recurring";
            DataTable table = Tables.Add("RecurringHolidays");
            foreach (string column in new[] { "HolidayID", "Name", "StartMonth", "StartDate", "StartTime", "EndMonth", "EndDate", "EndTime" })
                table.Columns.Add(column);
        }
    }
}

namespace DalvaNix.DataSet_RecurringTableAdapters
{
    /// <summary>
    /// The designer's adapter for the "RecurringHolidays" table. The report forms never call Fill, so only the flag the designer sets is kept.
    /// </summary>
    public class RecurringHolidaysTableAdapter : Component
    {
        public bool ClearBeforeFill { get; set; }
    }
}
