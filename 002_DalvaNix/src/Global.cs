namespace DalvaNix
{

    static class Global
    {
        // Is the system authenticated with the TORRELIOServer?
        public static bool ServerRegistered = false;

        // Operation timeout...
        public static int ClientTimeout = 0;
        public static bool ClientTimeoutEnabled = false;

        // Auto timeout for Clients and Admins
        public static double InactivityTimer = 0;

        // Logged in?
        public static bool LoginValid = false;

        // Data filters
        public static bool ShowCardsInAdminTree = false;
        public static bool ShowCardsInCardholderTree = false;

        // Card Orders
        public static bool enableCardOrders = false;

        // Preferences
        public static string LastLogin = "admin";

        // Legacy support
        public static bool EnableLegacy = false;

        // Current Admin Info
        public static string AdminID;
        public static string AdminName;

        // TCP Connection Info
        public static string ServerLocation;
        public static int PurgeIntervalDays = 0;
        public static int CommandPort = 0;
        public static bool CommandPortOccupied = false;

        public static byte[] commKey;

        public static byte[] commIV = {
0x7A, 0x1F, 0x93, 0xD8, 0x6B, 0x9E, 0xEF, 0xAF, 0x5E, 0x84, 0x68, 0xFC, 0x6E, 0xF5, 0x83, 0x77
};


        // Check to see if we have any syncable devices in our system, return True/False
        // we are only going to check the devices tables for devices, not the userlocks tables
        public static bool SyncableDevicesPresent()
        {
            ServerDataAccess sda = new ServerDataAccess();

            string Query = "SELECT DeviceID,DeviceType FROM Devices " +
                            "WHERE (DeviceType = '18') " +
                            "OR (DeviceType = '8') " +
                            "OR (DeviceType = '0') " +
                            "OR (DeviceType = '50')";

            System.Data.DataSet sqlDS = sda.RetrieveCustomDataset(Query, "Devices");

            if (sqlDS.Tables["Devices"].Rows.Count == 0)
            {
                return false;
            }
            else { return true; }

        }
    }
}
