using System;

namespace DalvaNix
{
	/// <summary>
	/// Dialog that sets the clock of a HighpowerOne controller (types 150 and 160): the Set Clock dialog, with the
	/// controller's own clock command. DeviceIDExternal names the device and must be set before the dialog is shown.
	/// </summary>
	public class ClockSetHighpowerOne : ClockSet
	{
		public ClockSetHighpowerOne()
		{
			base.Name = "ClockSetHighpowerOne";
		}

		/// <summary>
		/// As for the other HighpowerOne commands: writes the "F875ddMMyyyyHHmmss" clock string and logs the message
		/// when the reply holds "OK".
		/// </summary>
		internal override void SendClock(ServerCommunications serverCommunications, DateTime date, DateTime time)
		{
			serverCommunications.SendCommandToServer("104", this.DeviceIDExternal, TimeRoutines.HighpowerOneTime(date, time), "SUCCESS", "HIGH", "203", "Clock set by operator: " + Global.AdminName, "", "OK");
		}
	}
}
