using System.ComponentModel;
using System.Data;

namespace DalvaNix
{
    /// <summary>
    /// Typed dataset the report designer binds to: one table, "Doors". The report form replaces it with the
    /// dataset it builds before the report is refreshed.
    /// </summary>
    public class DataSet_Devices : DataSet
    {
        public DataSet_Devices()
        {
            DataSetName = "DataSet_Devices";
            DataTable table = Tables.Add("Doors");
            foreach (string column in new[] { "Property1", "DoorName", "DoorNumber", "UnlockDelay", "DeviceID", "MediaType" })
                table.Columns.Add(column);
        }
    }
}

namespace DalvaNix.DataSet_DevicesTableAdapters
{
    /// <summary>
    /// The designer's adapter for the "Doors" table. The report forms never call Fill, so only the flag the designer sets is kept.
    /// </summary>
    public class DoorsTableAdapter : Component
    {
        public bool ClearBeforeFill { get; set; }
    }
}
