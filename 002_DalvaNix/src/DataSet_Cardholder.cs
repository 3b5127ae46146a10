using System.ComponentModel;
using System.Data;

namespace DalvaNix
{
    /// <summary>
    /// Typed dataset the report designer binds to: one table, "Cardholders". The report form replaces it with the
    /// dataset it builds before the report is refreshed.
    /// </summary>
    public class DataSet_Cardholder : DataSet
    {
        public DataSet_Cardholder()
        {
            DataSetName = "DataSet_Cardholder";
            DataTable table = Tables.Add("Cardholders");
            foreach (string column in new[] { "ID", "FirstName", "LastName", "Initial", "AdminBoolean", "Address1", "Address2", "City", "State", "Country", "Zip", "Phone1", "Phone2", "PhoneCell", "Company", "Position", "Department", "Fax", "Email", "Web" })
                table.Columns.Add(column);
        }
    }
}

namespace DalvaNix.DataSet_CardholderTableAdapters
{
    /// <summary>
    /// The designer's adapter for the "Cardholders" table. The report forms never call Fill, so only the flag the designer sets is kept.
    /// </summary>
    public class CardholdersTableAdapter : Component
    {
        public bool ClearBeforeFill { get; set; }
    }
}
