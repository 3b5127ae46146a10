// Stands in for Microsoft.SqlServer.Management.Common.ServerConnection (SQL Server Management Objects),
// which does not run under Mono: only the members ServerManager and TelviVan call, over System.Data.SqlClient.
// As in SMO, a connection opened by Connect stays open until Disconnect, so USE carries to later statements.
using System;
using System.Data.SqlClient;

namespace Microsoft.SqlServer.Management.Common
{
    public class ServerConnection
    {
        private SqlConnection connection;

        public string ConnectionString { get; set; }

        public void Connect()
        {
            if (connection == null)
            {
                SqlConnection opened = new SqlConnection(ConnectionString);
                opened.Open();
                connection = opened;
            }
        }

        public int ExecuteNonQuery(string sqlCommand)
        {
            Connect();
            using (SqlCommand command = new SqlCommand(sqlCommand, connection))
                return command.ExecuteNonQuery();
        }

        // SMO reports Major.Minor.Build, e.g. 15.0.2000 for "15.00.2000".
        public Version ServerVersion
        {
            get
            {
                Connect();
                return new Version(connection.ServerVersion);
            }
        }

        // The texts SMO sends for its transactions.
        public void BeginTransaction()
        {
            ExecuteNonQuery("BEGIN TRANSACTION");
        }

        public void CommitTransaction()
        {
            ExecuteNonQuery("if (@@trancount > 0) COMMIT TRANSACTION");
        }

        public void Disconnect()
        {
            if (connection != null)
            {
                connection.Close();
                connection = null;
            }
        }
    }
}
