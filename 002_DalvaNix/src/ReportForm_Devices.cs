/*
 * When the form opens, loads the door rows from the server ordered by DoorName, replaces each
 * row's Property1 with the device name looked up from its DeviceID, then binds the table to the
 * report viewer.
 */
using System;
using System.Windows.Forms;

namespace DalvaNix
{
    public partial class ReportForm_Devices
    {
        public ReportForm_Devices()
        {
            InitializeComponent();
        }
        private void ActivityReportForm_Load(object sender, EventArgs e)
        {
            ServerDataAccess clDatabase = new ServerDataAccess();
            DS = clDatabase.RetrieveCustomDataset("SELECT Property1,DoorName,DoorNumber,UnlockDelay,DeviceID,MediaType FROM Doors ORDER BY DoorName", "Doors");
            string strDeviceName;
            string strDeviceID;
            for (int iIndex = 0, loopTo = DS.Tables["Doors"].Rows.Count - 1; iIndex <= loopTo; iIndex++)
            {
                strDeviceID = DS.Tables["Doors"].Rows[iIndex]["DeviceID"].ToString().Trim();
                strDeviceName = clDatabase.LookupDeviceNameByDeviceID(strDeviceID).Trim();
                // Property1 is overwritten with the trimmed name found for the row's trimmed
                // DeviceID, making one lookup call per row before the table is bound.
                DS.Tables["Doors"].Rows[iIndex]["Property1"] = strDeviceName;
            }

            DoorsBindingSource.DataSource = DS;
            ReportViewer1.RefreshReport();
        }
    }
}
