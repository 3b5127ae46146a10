using System.Data;

namespace DalvaNix
{
    /// <summary>
    /// Typed dataset the report designer binds to: one table, "Cards". The report form replaces it with the
    /// dataset it builds before the report is refreshed.
    /// </summary>
    public class DataSet_Cards : DataSet
    {
        public DataSet_Cards()
        {
            DataSetName = "DataSet_Cards";
            DataTable table = Tables.Add("Cards");
            foreach (string column in new[] { "CardID", "CardholderID", "AccessLevel", "CreationDate", "Status", "CardExpires", "ExpirationDate", "PanicModeSetCard", "PanicModeResetCard" })
                table.Columns.Add(column);
        }
    }
}
