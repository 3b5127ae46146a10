/*
 * Drives the main window's live status displays and the operator actions that act on devices and
 * doors. Worker threads update the status bar, the activity list and the status grid through
 * methods that check InvokeRequired and re-enter themselves on the UI thread, dropping the call if
 * the form is already disposed. UpdateStatusView compares StatusViewMode with
 * CurrentStatusViewMode to switch the grid between a device layout and a door layout, then either
 * rebuilds the rows or updates them in place from the database. Menu and toolbar handlers find a
 * device from SelectedDoorID, SelectedDeviceID or TreeTag and pass numeric codes and payloads to
 * s.SendCommandToServer, choosing the payload by the stored device type.
 */
using System;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using System.Security.AccessControl;
using System.Diagnostics;
using Missing = System.Reflection.Missing;
using System.Management;
using System.Data.SqlClient;
using System.Runtime.CompilerServices;
using Microsoft.VisualBasic;
using Microsoft.Reporting.WinForms;
using Constants = Microsoft.VisualBasic.Constants;
using Conversions = Microsoft.VisualBasic.CompilerServices.Conversions;

namespace DalvaNix
{
	public partial class Main : Form
	{
		#region  Windows Controls 




		/// <summary>
		/// Reads every device row and passes code 133 for each one. Only when that reply, trimmed
		/// and upper-cased, equals TRUE does it follow with code 103, the same code the
		/// single-device disconnect handlers pass. The query has no filter on Enabled, so disabled
		/// devices are included.
		/// </summary>
		private void DisconnectAllDevices_Click(object sender, EventArgs e)
		{
			ServerDataAccess DataAccess = new ServerDataAccess();
			DataSet DeviceDataset = DataAccess.RetrieveCustomDataset("SELECT DeviceName,DeviceID,DeviceType,NetworkID,Property1,Property2, Enabled FROM Devices;", "Devices");

			for (int i = 0, loopTo = DeviceDataset.Tables["Devices"].Rows.Count - 1; i <= loopTo; i++)
			{
				string NewDeviceID = Convert.ToString(DeviceDataset.Tables["Devices"].Rows[i]["DeviceID"]).Trim();
				if (s.SendCommandToServer("133", NewDeviceID, "", "", "").Trim().ToUpper() == "TRUE")
					s.SendCommandToServer("103", NewDeviceID, "", "", "");
			}
		}

		#endregion

		#region  Global Data and objects 

		#endregion

		#region  Device Panels and other link updates 

		#region  Window update functions 

		#region  Info Post Status Bar 

		/// <summary>
		/// Writes operator, time and date into the status bar panels; the TimeDisplayUpdate timer
		/// calls it on each tick. The operator panel is filled from Global.AdminName, not from the
		/// AdminName argument, so the value a caller passes there is not what appears.
		/// </summary>
		private void SetStatusBarText(string AdminName, string T, string D)
		{
			// This call allows the worker thread to call the dialog box asynchronously.
			if (StatusBar1.InvokeRequired)
			{
				// From a non-UI thread the same method is re-entered through Control.Invoke, which
				// blocks the calling thread until the UI thread has run it with the same three
				// arguments.
				var ank = new SetStatusBarTextCallback(SetStatusBarText);
				// If the form is disposed while the call is pending, Invoke throws
				// ObjectDisposedException, which is swallowed, so late updates during shutdown are
				// dropped without error.
				try
				{
					Invoke(ank, new object[] { AdminName, T, D });
				}
				catch (ObjectDisposedException)
				{
				}
			}
			else
			{
				StatusBarOperator.Text = Global.AdminName;
				StatusBarTime.Text = T;
				StatusBarDate.Text = D;
			}
		}

		/// <summary>
		/// Puts the text into StatusBarInfo exactly as given. InfoPost and ClearInfoPostText write
		/// the same panel, so whichever of the three runs last decides what is shown.
		/// </summary>
		private void SetClientUpdateTimeText(string TSString)
		{
			// This call allows the worker thread to call the dialog box asynchronously.
			if (StatusBar1.InvokeRequired)
			{
				var ank = new SetClientUpdateTimeCallback(SetClientUpdateTimeText);
				try
				{
					Invoke(ank, new object[] { TSString });
				}
				catch (ObjectDisposedException)
				{
				}
			}
			else
			{
				StatusBarInfo.Text = TSString;
			}
		}

		/// <summary>
		/// Works like SetClientUpdateTimeText but prefixes one space. For example, "Saved" is shown
		/// as " Saved".
		/// </summary>
		private void InfoPost(string TextToPost)
		{
			if (StatusBar1.InvokeRequired)
			{
				var ank = new InfoPostCallback(InfoPost);
				try
				{
					Invoke(ank, new object[] { TextToPost });
				}
				catch (ObjectDisposedException)
				{
				}
			}
			else
			{
				StatusBarInfo.Text = " " + TextToPost;
			}
		}

		/// <summary>
		/// Empties the info panel. Its delegate takes no parameters, so Invoke is called without an
		/// argument array.
		/// </summary>
		private void ClearInfoPostText()
		{
			if (StatusBar1.InvokeRequired)
			{
				var ank = new ClearInfoPostCallback(ClearInfoPostText);
				try
				{
					Invoke(ank);
				}
				catch (ObjectDisposedException)
				{
				}
			}
			else
			{
				StatusBarInfo.Text = "";
			}
		}

		#endregion

		#region  Activity View Populate 

		/// <summary>
		/// Adds History rows to the top of ActivityView, skips any HistoryID that
		/// IsActivityIDInStack already knows, and then trims the list to 2000 entries. Each row is
		/// inserted at index 0, so within one dataset the last row ends up on top. An empty History
		/// table leaves the list untouched, and the trim step does not run either.
		/// </summary>
		private void UpdateActivityHandler(DataSet HistoryDataset)
		{
			var DataAccess = new ServerDataAccess();
			// This call allows the worker thread to call the dialog box asynchronously.
			if (ActivityView.InvokeRequired)
			{
				// Marshals to the UI thread with the dataset as the single argument; the else
				// branches below then run on that thread.
				var ank = new UpdateActivityCallback(UpdateActivityHandler);
				try
				{
					Invoke(ank, new object[] { HistoryDataset });
				}
				catch (ObjectDisposedException)
				{
				}
			}
			else if (HistoryDataset.Tables["History"].Rows.Count > 0)
			{
				ListViewItem UpdateCard;
				int i;
				int loopTo = HistoryDataset.Tables["History"].Rows.Count - 1;
				for (i = 0; i <= loopTo; i++)
				{
					// HistoryID is trimmed both here and where it is recorded below, so the lookup
					// and the record always use the same form of the ID.
					if (!IsActivityIDInStack(HistoryDataset.Tables["History"].Rows[i]["HistoryID"].ToString().TrimEnd()))
					{
						// The first column shows HardwareTimestamp when it has a value and falls
						// back to Timestamp otherwise. A DBNull field converts to an empty string,
						// so it also falls back.
						if (string.IsNullOrEmpty(HistoryDataset.Tables["History"].Rows[i]["HardwareTimestamp"].ToString()))
						{
							UpdateCard = ActivityView.Items.Insert(0, Convert.ToString(HistoryDataset.Tables["History"].Rows[i]["Timestamp"]).TrimEnd());
						}
						else
						{
							UpdateCard = ActivityView.Items.Insert(0, Convert.ToString(HistoryDataset.Tables["History"].Rows[i]["HardwareTimestamp"]).TrimEnd());
						}

						// The ID is recorded right after insertion, so a later dataset that
						// repeats this HistoryID is skipped.
						AddActivityToStack(HistoryDataset.Tables["History"].Rows[i]["HistoryID"].ToString().TrimEnd());

						// LogType is compared after invariant upper-casing, so "alarm" and "ALARM"
						// match the same case. ALARM and FAIL share white on red, and any value
						// not listed keeps the list's default colours.
						switch (Convert.ToString(HistoryDataset.Tables["History"].Rows[i]["LogType"]).TrimEnd().ToUpper(System.Globalization.CultureInfo.InvariantCulture))
						{
							case "MESSAGE":
								{
                                    UpdateCard.ForeColor = System.Drawing.Color.White;
                                    UpdateCard.BackColor = System.Drawing.Color.Black;
									break;
								}

							case "SUCCESS":
								{
                                    UpdateCard.ForeColor = System.Drawing.Color.Black;
                                    UpdateCard.BackColor = System.Drawing.Color.Lime;
									break;
								}

							case "ALARM":
								{
                                    UpdateCard.ForeColor = System.Drawing.Color.White;
                                    UpdateCard.BackColor = System.Drawing.Color.Red;
									break;
								}

							case "FAIL":
								{
                                    UpdateCard.ForeColor = System.Drawing.Color.White;
                                    UpdateCard.BackColor = System.Drawing.Color.Red;
									break;
								}

							case "POST":
								{
                                    UpdateCard.ForeColor = System.Drawing.Color.Black;
                                    UpdateCard.BackColor = System.Drawing.Color.Orange;
									break;
								}
						}

						// Subitems fill the columns after the timestamp in order, so they must be
						// added as message, then location, then user.
						UpdateCard.SubItems.Add(Convert.ToString(HistoryDataset.Tables["History"].Rows[i]["Message"]).TrimEnd());
						string LocationName;
						// DoorName takes priority over Location. Only a DoorName that is empty
						// after trimming trailing spaces falls back to Location.
						if (!string.IsNullOrEmpty(Convert.ToString(HistoryDataset.Tables["History"].Rows[i]["DoorName"]).TrimEnd()))
						{
							LocationName = Convert.ToString(HistoryDataset.Tables["History"].Rows[i]["DoorName"]).TrimEnd();
						}
						else
						{
							LocationName = HistoryDataset.Tables["History"].Rows[i]["Location"].ToString().TrimEnd();
						}

						UpdateCard.SubItems.Add(LocationName);
						UpdateCard.SubItems.Add(Convert.ToString(HistoryDataset.Tables["History"].Rows[i]["UserName"]).Trim());
					}
				}

				// Holds the list to at most 2000 rows by dropping from the end, where the earliest
				// inserts sit. For example, 2003 items give loopTo1 = 3, so three RemoveAt calls
				// on the last index leave 2000.
				int MaxInfoCount = 2000;
				if (ActivityView.Items.Count > MaxInfoCount)
				{
					int loopTo1 = ActivityView.Items.Count - MaxInfoCount;
					for (i = 1; i <= loopTo1; i++)
						ActivityView.Items.RemoveAt(ActivityView.Items.Count - 1);
				}
			}
		}

		#endregion

		#endregion

        /// <summary>
        /// Refreshes the status bar clock with the current culture's long time and long date
        /// formats.
        /// </summary>
        private void TimeDisplayUpdate_Tick(object sender, EventArgs e)
		{
			SetStatusBarText(Global.AdminName, DateTime.Now.ToLongTimeString(), DateTime.Now.ToLongDateString());
		}

		#region  Reports 
		/// <summary>
		/// Opens the report form modally, so the handler returns only after the form is closed.
		/// </summary>
		private void MenuItem207_Click(object sender, EventArgs e)
		{
			ReportForm_CHwCards ReportForm = new ReportForm_CHwCards();
			ReportForm.ShowDialog();
		}

		private void MenuItem203_Click(object sender, EventArgs e)
		{
			ReportForm_AwCards ReportForm = new ReportForm_AwCards();
			ReportForm.ShowDialog();
		}
		#endregion
		/// <summary>
		/// Opens the visits report generator modally, in the same way as the other report menu
		/// items.
		/// </summary>
		private void MenuItem35_Click(object sender, EventArgs e)
		{
			//Open visits Report
			Generator_VisitsReport ReportForm = new Generator_VisitsReport();
			ReportForm.ShowDialog();
		}
		#region  ASync socket managment 

		/// <summary>
		/// Takes the device ID from TreeTag after its first seven characters and passes code 102
		/// with HIGH as the last argument; the reply is discarded. If TreeTag is shorter than seven
		/// characters, Substring throws.
		/// </summary>
		private void AsyncPortConnect_Click(object sender, EventArgs e)
		{
			string NewDeviceID = TreeTag.Substring(7).TrimEnd();
            _ = s.SendCommandToServer("102", NewDeviceID, "", "", "HIGH");
		}

		private void AsyncPortDisconnect_Click(object sender, EventArgs e)
		{
			// Code 103 is passed only after a Yes answer; No leaves the device as it was.
			if (Interaction.MsgBox("Disconnecting an online device will prevent the device from working, including card processing.  Are you sure you want to disconnect?", Constants.vbYesNo, "Disconnect Online Device") == Constants.vbYes)
			{
				string NewDeviceID = TreeTag.Substring(7).TrimEnd();
                _ = s.SendCommandToServer("103", NewDeviceID, "", "", "HIGH");
			}
		}

		/// <summary>
		/// Same code 102 as AsyncPortConnect_Click, but aimed at SelectedDeviceID instead of the
		/// TreeTag device.
		/// </summary>
		private void MenuItem268_Click(object sender, EventArgs e)
		{
            _ = s.SendCommandToServer("102", SelectedDeviceID, "", "", "HIGH");
		}

		/// <summary>
		/// Same confirmation and code 103 as AsyncPortDisconnect_Click, aimed at SelectedDeviceID.
		/// </summary>
		private void MenuItem269_Click(object sender, EventArgs e)
		{
			if (Interaction.MsgBox("Disconnecting an online device will prevent the device from working, including card processing.  Are you sure you want to disconnect?", Constants.vbYesNo, "Disconnect Online Device") == Constants.vbYes)
			{
                _ = s.SendCommandToServer("103", SelectedDeviceID, "", "", "HIGH");
			}
		}
		/// <summary>
		/// Shows or hides toolbar buttons 2 and 3 and three menu items together, depending on
		/// Global.SyncableDevicesPresent. The buttons are chosen by index, so adding or moving a
		/// toolbar button changes which ones are toggled.
		/// </summary>
		private void SyncAllAvailability()
		{
			if (Global.SyncableDevicesPresent() == false)
			{
				MainToolBar.Buttons[3].Visible = false;
				MainToolBar.Buttons[2].Visible = false;
				_MenuItem148.Visible = false;
				MenuItem30.Visible = false;
				_MenuItem175.Visible = false;
			}
			else
			{
				MainToolBar.Buttons[3].Visible = true;
				MainToolBar.Buttons[2].Visible = true;
				_MenuItem148.Visible = true;
				MenuItem30.Visible = true;
				_MenuItem175.Visible = true;
			}
		}

		#endregion




		/// <summary>
		/// Opens the cardholder report form modally.
		/// </summary>
		private void MenuItem271_Click_1(object sender, EventArgs e)
		{
			ReportForm_CardholderFPActive ReportForm = new ReportForm_CardholderFPActive();
			ReportForm.ShowDialog();
		}


		#region  Door Status Popup 
		/// <summary>
		/// Unlocks the selected door from the console. The door's device and that device's type
		/// code decide the payload. Each branch that sends anything first passes code 102 for the
		/// device, then code 104 with a type-specific string built from the door's unlock delay. A
		/// type that is not listed, or a null type, sends nothing.
		/// </summary>
		private void MenuItem281_Click(object sender, EventArgs e)
		{
            var DataAccess = new ServerDataAccess();
			string DeviceID = DataAccess.LookupDeviceIDByDoorID(SelectedDoorID);
			string t = DataAccess.LookupDeviceTypeByDeviceID(DeviceID);

			// A null type becomes an empty string, which matches no case, so the method ends
			// without sending.
			switch (t ?? "")
			{
				case "0": //aph4
					{
						string DoorName = DataAccess.LookupDoorNameByDoorID(SelectedDoorID);
						string UnlockDelay = DataAccess.LookupUnlockDelayForDoor(SelectedDoorID);
                        s.SendCommandToServer("102", DeviceID, "", "", "HIGH");
                        // Example: an unlock delay of "7" is padded to "07", giving the payload
                        // "!07". A delay that is already two or more characters long is left as it
                        // is.
                        s.SendCommandToServer("104", DeviceID, "!" + UnlockDelay.PadLeft(2, '0'), "", "HIGH", "200");
                        // A second 104 call, with code 207, carries a SUCCESS entry that names the
                        // operator and the door.
                        s.SendCommandToServer("104", DeviceID, "", "SUCCESS", "HIGH", "207", "Access Granted by Operator: " + Global.AdminName, DoorName);
						break;
					}
				case "8": //aph1200 or 1600
					{
						string DoorName = DataAccess.LookupDoorNameByDoorID(SelectedDoorID);
						string DoorNumber = DataAccess.LookupDoorNumberByDoorID(SelectedDoorID);
						string UnlockDelay = DataAccess.LookupUnlockDelayForDoor(SelectedDoorID);
						// For this type, doors 0 and 1 differ only in the payload prefix, "!"
						// versus "^". Any other door number sends nothing, not even code 102.
						if (DoorNumber.TrimEnd() == "0")
						{
                            s.SendCommandToServer("102", DeviceID, "", "", "HIGH");
                            s.SendCommandToServer("104", DeviceID, "!" + UnlockDelay.PadLeft(2, '0'), "", "HIGH", "200");
                            s.SendCommandToServer("104", DeviceID, "", "SUCCESS", "HIGH", "207", "Access Granted by Operator: " + Global.AdminName, DoorName);
						}

						if (DoorNumber.TrimEnd() == "1")
						{
                            s.SendCommandToServer("102", DeviceID, "", "", "HIGH");
                            s.SendCommandToServer("104", DeviceID, "^" + UnlockDelay.PadLeft(2, '0'), "", "HIGH", "200");
                            s.SendCommandToServer("104", DeviceID, "", "SUCCESS", "HIGH", "207", "Access Granted by Operator: " + Global.AdminName, DoorName);
						}

						break;
					}
				case "100": //H10
					{
						string UnlockDelay = DataAccess.LookupUnlockDelayForDoor(SelectedDoorID);
                        s.SendCommandToServer("102", DeviceID, "", "", "HIGH");
                        // The payload is F01, the padded delay, the character with code 3, the
                        // literal UNLOCKEDBYADMIN and the trimmed admin ID. For example, delay 5
                        // and admin ID 12 give F0105, then that character, then UNLOCKEDBYADMIN12.
                        s.SendCommandToServer("104", DeviceID, "F01" + UnlockDelay.PadLeft(2, '0') + Strings.Chr(3) + "UNLOCKEDBYADMIN" + Global.AdminID.Trim(), "", "HIGH", "201");
						break;
					}

				case "110": //H10
					{
						string DoorName = DataAccess.LookupDoorNameByDoorID(SelectedDoorID);
						string UnlockDelay = DataAccess.LookupUnlockDelayForDoor(SelectedDoorID);
                        s.SendCommandToServer("102", DeviceID, "", "", "HIGH");
                        // This type sends the unlock delay unpadded with code 230, then a separate
                        // 207 entry that ends with OK.
                        s.SendCommandToServer("104", DeviceID, UnlockDelay, "SUCCESS", "HIGH", "230", "Access Granted by Operator: " + Global.AdminName, DoorName);
                        s.SendCommandToServer("104", DeviceID, "", "SUCCESS", "HIGH", "207", "Access Granted by Operator: " + Global.AdminName, DoorName, "OK");
						break;
					}

                case "150": //H10 with an extra reader
                    {
                        string DoorName = DataAccess.LookupDoorNameByDoorID(SelectedDoorID);
                        string UnlockDelay = DataAccess.LookupUnlockDelayForDoor(SelectedDoorID);
                        string DoorNumber = DataAccess.LookupDoorNumberByDoorID(SelectedDoorID);
                        s.SendCommandToServer("102", DeviceID, "", "", "HIGH");
                        // Types 150 and 160 build the same payload: F010, the trimmed door number
                        // and the padded delay. For example, door 2 with delay 5 gives F010205. No
                        // separate 207 call follows.
                        s.SendCommandToServer("104", DeviceID, "F010" + DoorNumber.Trim() + UnlockDelay.PadLeft(2, '0'), "SUCCESS", "HIGH", "203", "Access Granted by Operator: " + Global.AdminName, DoorName, "OK");
                        break;
                    }

                case "160": //H10 with an extra reader
                    {
                        string DoorName = DataAccess.LookupDoorNameByDoorID(SelectedDoorID);
                        string UnlockDelay = DataAccess.LookupUnlockDelayForDoor(SelectedDoorID);
                        string DoorNumber = DataAccess.LookupDoorNumberByDoorID(SelectedDoorID);
                        s.SendCommandToServer("102", DeviceID, "", "", "HIGH");
                        s.SendCommandToServer("104", DeviceID, "F010" + DoorNumber.Trim() + UnlockDelay.PadLeft(2, '0'), "SUCCESS", "HIGH", "203", "Access Granted by Operator: " + Global.AdminName, DoorName, "OK");
                        break;
                    }
			}
		}


		/// <summary>
		/// Opens the door properties dialog modally for SelectedDoorID. Only an OK result passes
		/// code 138 with an empty device ID and then records a hardware change stamp; any other
		/// button leaves both undone.
		/// </summary>
		private void MenuItem3_Click_1(object sender, EventArgs e)
		{
            var DataAccess = new ServerDataAccess();
			var Door = new DoorProperties();
			Door.SetDoorName(DataAccess.LookupDoorNameByDoorID(SelectedDoorID));
			Door.SetdoorID(SelectedDoorID);
			Door.ShowDialog(this);
			if (Door.ButtonPressed == "OK")
			{
				s.SendCommandToServer("138", "", "", "", "HIGH");
				DataAccess.HardwareLastChangeStamp();
			}
		}

		/// <summary>
		/// Turns the first-person-in feature off for the selected door, using the payload each
		/// device type expects. Types 0 and 8 pass code 102 before 104. Types 100 and 110 send only
		/// a 104 with code 226 and an empty payload. Types 150 and 160 send F480 followed by the
		/// trimmed door number. Unknown types send nothing.
		/// </summary>
		private void MenuItem278_Click(object sender, EventArgs e)
		{
			//Set Disable first card in 
            var DataAccess = new ServerDataAccess();

			string DeviceID = DataAccess.LookupDeviceIDByDoorID(SelectedDoorID);
			string t = DataAccess.LookupDeviceTypeByDeviceID(DeviceID);

			switch (t ?? "")
			{
				case "0": //aph4
					{
						string DoorName = DataAccess.LookupDoorNameByDoorID(SelectedDoorID);
                        s.SendCommandToServer("102", DeviceID, "", "", "HIGH");
                        s.SendCommandToServer("104", DeviceID, "FP0", "SUCCESS", "HIGH", "203", "First person in feature disabled.", DoorName, "A");
						break;
					}
				case "8": //aph1200 or 1600
					{
						string DoorName = DataAccess.LookupDoorNameByDoorID(SelectedDoorID);
						string DoorNumber = DataAccess.LookupDoorNumberByDoorID(SelectedDoorID);
						// On type 8, door 0 uses X0570 and door 1 uses X0650; any other door
						// number sends nothing.
						if (DoorNumber.TrimEnd() == "0")
						{
                            s.SendCommandToServer("102", DeviceID, "", "", "HIGH");
                            s.SendCommandToServer("104", DeviceID, "X0570", "SUCCESS", "HIGH", "203", "First person in feature disabled.", DoorName, "O");
						}

						if (DoorNumber.TrimEnd() == "1")
						{
                            s.SendCommandToServer("102", DeviceID, "", "", "HIGH");
                            s.SendCommandToServer("104", DeviceID, "X0650", "SUCCESS", "HIGH", "203", "First person in feature disabled.", DoorName, "O");
						}

						break;
					}
				case "100": //H10
					{
						string DoorName = DataAccess.LookupDoorNameByDoorID(SelectedDoorID);
                        s.SendCommandToServer("104", DeviceID, "", "SUCCESS", "HIGH", "226", "First person in feature disabled.", DoorName, "OK");
						break;
					}

				case "110": //H10
					{
						string DoorName = DataAccess.LookupDoorNameByDoorID(SelectedDoorID);
                        s.SendCommandToServer("104", DeviceID, "", "SUCCESS", "HIGH", "226", "First person in feature disabled.", DoorName, "OK");
						break;
					}

                case "150": //H10 with an extra reader
                    {
                        string DoorName = DataAccess.LookupDoorNameByDoorID(SelectedDoorID);
                        string DoorNumber = DataAccess.LookupDoorNumberByDoorID(SelectedDoorID);
                        // Example: door number 1 gives the payload F4801.
                        s.SendCommandToServer("104", DeviceID, "F480" + DoorNumber.Trim(), "SUCCESS", "HIGH", "203", "First person in feature disabled.", DoorName, "OK");

                        break;
                    }
                case "160": //H10 with an extra reader
                    {
                        string DoorName = DataAccess.LookupDoorNameByDoorID(SelectedDoorID);
                        string DoorNumber = DataAccess.LookupDoorNumberByDoorID(SelectedDoorID);
                        s.SendCommandToServer("104", DeviceID, "F480" + DoorNumber.Trim(), "SUCCESS", "HIGH", "203", "First person in feature disabled.", DoorName, "OK");

                        break;
                    }
			}
		}

		/// <summary>
		/// Mirrors MenuItem278_Click but turns the feature on. The payload digits change from 0 to
		/// 1 (FP1, X0571, X0651, F481) and code 225 replaces 226. SelectedDoorID is copied once
		/// into ThisDoorID, so every lookup in this call uses that same value.
		/// </summary>
		private void MenuItem279_Click(object sender, EventArgs e)
		{
            var DataAccess = new ServerDataAccess();
			string ThisDoorID = SelectedDoorID;
			string DeviceID = DataAccess.LookupDeviceIDByDoorID(ThisDoorID);
			string t = DataAccess.LookupDeviceTypeByDeviceID(DeviceID);
			switch (t ?? "")
			{
				case "0": //aph4
					{
						string DoorName = DataAccess.LookupDoorNameByDoorID(ThisDoorID);
                        s.SendCommandToServer("102", DeviceID, "", "", "HIGH");
                        s.SendCommandToServer("104", DeviceID, "FP1", "SUCCESS", "HIGH", "203", "First person in feature enabled.", DoorName, "A");
						break;
					}
				case "8": //aph1200 or 1600
					{
						string DoorName = DataAccess.LookupDoorNameByDoorID(ThisDoorID);
						string DoorNumber = DataAccess.LookupDoorNumberByDoorID(ThisDoorID);
						if (DoorNumber.TrimEnd() == "0")
						{
                            s.SendCommandToServer("102", DeviceID, "", "", "HIGH");
                            s.SendCommandToServer("104", DeviceID, "X0571", "SUCCESS", "HIGH", "203", "First person in feature enabled.", DoorName, "O");
						}

						if (DoorNumber.TrimEnd() == "1")
						{
                            s.SendCommandToServer("102", DeviceID, "", "", "HIGH");
                            s.SendCommandToServer("104", DeviceID, "X0651", "SUCCESS", "HIGH", "203", "First person in feature enabled.", DoorName, "O");
						}

						break;
					}

				case "100": //H10
					{
						string DoorName = DataAccess.LookupDoorNameByDoorID(ThisDoorID);
                        s.SendCommandToServer("104", DeviceID, "", "SUCCESS", "HIGH", "225", "First person in feature enabled.", DoorName, "OK");
						break;
					}

				case "110": //H10
					{
						string DoorName = DataAccess.LookupDoorNameByDoorID(ThisDoorID);
                        s.SendCommandToServer("104", DeviceID, "", "SUCCESS", "HIGH", "225", "First person in feature enabled.", DoorName, "OK");
						break;
					}

                case "150": //H10 with an extra reader
                    {
                        string DoorName = DataAccess.LookupDoorNameByDoorID(ThisDoorID);
                        string DoorNumber = DataAccess.LookupDoorNumberByDoorID(ThisDoorID);
                        s.SendCommandToServer("104", DeviceID, "F481" + DoorNumber.Trim(), "SUCCESS", "HIGH", "203", "First person in feature enabled.", DoorName, "OK");
                        break;
                    }
                case "160": //H10 with an extra reader
                    {
                        string DoorName = DataAccess.LookupDoorNameByDoorID(ThisDoorID);
                        string DoorNumber = DataAccess.LookupDoorNumberByDoorID(ThisDoorID);
                        s.SendCommandToServer("104", DeviceID, "F481" + DoorNumber.Trim(), "SUCCESS", "HIGH", "203", "First person in feature enabled.", DoorName, "OK");
                        break;
                    }

            }
		}
        #endregion

        #region  Data Status Window Manager 

        /// <summary>
        /// Refreshes the status grid on the UI thread. When StatusViewMode differs from
        /// CurrentStatusViewMode, the columns are first rebuilt for the new mode. Any exception
        /// from the lookups or from the grid updates is swallowed, so a failed refresh leaves the
        /// grid in whatever state it had reached.
        /// </summary>
        private void UpdateStatusView()
		{


			if (StatusView.InvokeRequired)
			{
				var ank = new UpdateStatusViewCallback(UpdateStatusView);
				try
				{
					Invoke(ank);
				}
				catch (ObjectDisposedException)
				{
				}
			}
			else
			{
				try
				{
					if (StatusViewMode != CurrentStatusViewMode)
					{
						switch (StatusViewMode)
						{
							case 0:
								{
									ConfigureStatusViewforDevices();
									break;
								}

							case 1:
								{
									ConfigureStatusViewforDoors();
									break;
								}
						}

						// This is set even when StatusViewMode is neither 0 nor 1. An unknown mode
						// therefore configures no columns and is not retried on the next call.
						CurrentStatusViewMode = StatusViewMode;
					}

					var DataAccess = new ServerDataAccess();
					switch (CurrentStatusViewMode)
					{
						case 0:
							{
								// A difference between the Devices row count and the grid's row
								// count forces a full rebuild; equal counts only refresh the
								// values in place.
								int DeviceDBCount = Conversions.ToInteger(DataAccess.ExecuteScalar("SELECT count( * ) as total_record FROM Devices"));
								int CountCheck = StatusView.Rows.Count;
								if (DeviceDBCount != CountCheck) // Then Main Activity count doesn't match the database count. Must be rebuild completely.
								{
									// Rows are cleared before repopulating; otherwise the new rows
									// would be appended after the existing ones.
									StatusView.Rows.Clear();
									PopulateStatusViewWithDevices();
								}
								else
								{
									UpdateStatusViewDevices();
								}

								break;
							}

						case 1:
							{
								// The door mode uses the same count rule against the Doors table.
								int DoorDBCount = Conversions.ToInteger(DataAccess.ExecuteScalar("SELECT count( * ) as total_record FROM Doors"));
								int CountCheck = StatusView.Rows.Count;
								if (DoorDBCount != CountCheck) // Then Main Activity count doesn't match the database count. Must be rebuild completely.
								{
									StatusView.Rows.Clear();
									PopulateStatusViewWithDoors();
								}
								else
								{
									UpdateStatusViewDoors();
								}

								break;
							}
					}
				}
				catch (Exception)
				{
				}
			}
		}

		/// <summary>
		/// Builds the four-column device layout. ColumnCount must be set before Columns[0] to
		/// Columns[3] are indexed, because setting it is what creates those columns; widths are in
		/// pixels.
		/// </summary>
		public void ConfigureStatusViewforDevices()
		{
			//This is called as a standard subroutine because the buffer is zero at this point. 

			StatusView.Columns.Clear();
			StatusCaption.Text = " Device Status";
			StatusView.ColumnCount = 4;
			StatusView.Columns[0].Name = "Devices";
			StatusView.Columns[0].Width = 135;
			StatusView.Columns[1].Name = "Connection";
			StatusView.Columns[1].Width = 212;
			StatusView.Columns[2].Name = "Status";
			StatusView.Columns[2].Width = 135;
            StatusView.Columns[3].Name = "Speed";
			StatusView.Columns[3].Width = 200;
            StatusView.RowsDefaultCellStyle.BackColor = System.Drawing.SystemColors.Control;

        }

		/// <summary>
		/// Builds the three-column door layout. The column order here must match the cell indexes
		/// used by PopulateStatusViewWithDoors and UpdateStatusViewDoors.
		/// </summary>
		public void ConfigureStatusViewforDoors()
		{

			//This is called as a standard subroutine because the buffer is zero at this point. 
			StatusView.Columns.Clear();
			StatusCaption.Text = " Door Status";


			StatusView.ColumnCount = 3;
			StatusView.Columns[0].Name = "Name";
			StatusView.Columns[0].Width = 135;
			StatusView.Columns[1].Name = "Position";

			StatusView.Columns[1].Width = 200;

			StatusView.Columns[2].Name = "State";

			StatusView.Columns[2].Width = 382;


            StatusView.RowsDefaultCellStyle.BackColor = SystemColors.Control;

        }

		/// <summary>
		/// Adds one grid row per device. The Connection cell joins the IP and the port, each looked
		/// up separately for the row, with " :" between them. Property1 sets the state and colour
		/// and is also shown unchanged under Speed. The row Tag holds the trimmed DeviceID.
		/// </summary>
		public void PopulateStatusViewWithDevices()
		{
            var DataAccess = new ServerDataAccess();
			DataSet Dataset = DataAccess.RetrieveCustomDataset("SELECT DeviceName,DeviceID,Property1 FROM Devices", "Devices");
			foreach (DataRow row in Dataset.Tables[0].Rows)
			{
                string TagName = Convert.ToString(row["DeviceID"]).TrimEnd();
                string DeviceName = Convert.ToString(row["DeviceName"]).TrimEnd();
                var newviewitem = new DataGridViewRow();
                // CreateCells gives the row one cell per current grid column, so the device layout
                // must already be configured before this runs.
                newviewitem.CreateCells(StatusView);
                newviewitem.Cells[0].Value = DeviceName;
                newviewitem.Cells[1].Value = DataAccess.LookupIPByDeviceID(TagName) + " :" + DataAccess.LookupPortByDeviceID(TagName);
                string DStatus = Convert.ToString(row["Property1"]).TrimEnd();
                string DSpeed = DStatus;
				// IndexOf returns -1 when "ms." is absent. Any other position, including 0, counts
				// as Connected, so an empty Property1 shows Disconnected.
				switch (DStatus.IndexOf("ms.", StringComparison.Ordinal))
				{
					case var @case when @case != -1:
						{
							DStatus = "Connected";
                            newviewitem.DefaultCellStyle.ForeColor = Color.Green;
							break;
						}

					default:
						{
							DStatus = "Disconnected";
                            newviewitem.DefaultCellStyle.ForeColor = Color.Red;
							break;
						}
				}
				 
                newviewitem.Cells[2].Value = DStatus;
                newviewitem.Cells[3].Value = DSpeed;
                newviewitem.Tag = TagName;
				StatusView.Rows.Add(newviewitem);
			}
		}

		/// <summary>
		/// Refreshes state and speed for rows already in the grid. Each database row is matched to
		/// grid rows by trimmed device name in column 0, and every grid row with that name is
		/// updated. The colour is set again each time, so a device that changes state switches
		/// between green and red.
		/// </summary>
		public void UpdateStatusViewDevices()
		{
            var DataAccess = new ServerDataAccess();
			DataSet OnlineDevices = DataAccess.RetrieveCustomDataset("SELECT DeviceName,DeviceID,Property1 FROM Devices", "Devices"); // Executed even during refresh attempts.


			var loopTo = OnlineDevices.Tables[0].Rows.Count - 1;
			for (int i = 0; i <= loopTo; i++)
			{
                string DStatus = Convert.ToString(OnlineDevices.Tables[0].Rows[i]["Property1"]).TrimEnd();
                string DSpeed = DStatus;
				switch (DStatus.IndexOf("ms.", StringComparison.Ordinal))
				{
					case var @case when @case != -1:
						{
							DStatus = "Connected";
							break;
						}

					default:
						{
							DStatus = "Disconnected";
							break;
						}
				}

				// Database names that no grid row carries are ignored here; only a count change in
				// UpdateStatusView adds rows.
				foreach (DataGridViewRow r in StatusView.Rows)
				{
					if (Convert.ToString(r.Cells[0].Value).TrimEnd() == Convert.ToString(OnlineDevices.Tables[0].Rows[i]["DeviceName"]).TrimEnd())
					{
						r.Cells[2].Value = DStatus;
                        r.Cells[3].Value = DSpeed;
                        if (DStatus == "Connected")
						{
                            r.DefaultCellStyle.ForeColor = System.Drawing.Color.Green;
						}
						else
						{
                            r.DefaultCellStyle.ForeColor = System.Drawing.Color.Red;
                        }
					}

				}

			}
		}

		/// <summary>
		/// Adds one row per door. DPSStatus "0" or "1" maps to Closed or Open, and any other value
		/// to blank. Property1 "0" or "1" maps to Locked or Unlocked, and any other value to blank.
		/// The row Tag holds the trimmed DoorID.
		/// </summary>
		public void PopulateStatusViewWithDoors()
		{
            var DataAccess = new ServerDataAccess();
			DataSet DoorDataset = DataAccess.RetrieveCustomDataset("SELECT DoorName,DoorID,DPSStatus,Property1 FROM Doors;", "Doors");
			foreach (DataRow row in DoorDataset.Tables[0].Rows)
			{
                string DeviceName = Convert.ToString(row["DoorName"]).TrimEnd();
                string DPosition = Convert.ToString(row["DPSStatus"]).TrimEnd();
                string DLock = Convert.ToString(row["Property1"]).TrimEnd();
                string StatusID = Convert.ToString(row["DoorID"]).TrimEnd();
                DataGridViewRow newviewitem;

				switch (DPosition ?? "")
				{
					case "0":
					    DPosition = "Closed";
						break;
					case "1":
					    DPosition = "Open";
						break;
					case "NA":
					    DPosition = "";
						break;
					default:
					    DPosition = "";
						break;
				}

				switch (DLock ?? "")
				{
					case "0":
					    DLock = "Locked";
						break;
					case "1":
					    DLock = "Unlocked";
						break;
					default:
					    DLock = "";
						break;
				}

                newviewitem = new DataGridViewRow();
                newviewitem.CreateCells(StatusView);
                newviewitem.Cells[0].Value = DeviceName;
                newviewitem.Cells[1].Value = DPosition;
                newviewitem.Cells[2].Value = DLock;
				// The colour rules run in order, so later ones override earlier ones. Closed and
				// locked, or closed with an unknown lock state, gives green; an unknown position
				// gives gray. Example: DPSStatus 1 with Property1 0 gives Open and Locked, and the
				// row ends red.
				if (DPosition == "Closed" & DLock == "Locked")
				{
                    newviewitem.DefaultCellStyle.ForeColor = Color.Green;
				}

				if (DPosition == "Closed" & string.IsNullOrEmpty(DLock))
				{
                    newviewitem.DefaultCellStyle.ForeColor = Color.Green;
				}

				if (string.IsNullOrEmpty(DPosition))
				{
                    newviewitem.DefaultCellStyle.ForeColor = Color.Gray;
				}

				// An open door, or a closed one that is unlocked, shows red.
				if (DPosition == "Open" | (DPosition == "Closed" & DLock == "Unlocked"))
				{
                    newviewitem.DefaultCellStyle.ForeColor = Color.Red;
				}

                newviewitem.Tag = StatusID;
				StatusView.Rows.Add(newviewitem);
			}
		}

		/// <summary>
		/// Updates the position and lock text of grid rows whose column 0 matches a door name,
		/// using the same value mapping as PopulateStatusViewWithDoors. It writes no colour, so
		/// each row keeps the colour chosen when it was created.
		/// </summary>
		public void UpdateStatusViewDoors()
		{
            var DataAccess = new ServerDataAccess();
			DataSet NewUpDataset = DataAccess.RetrieveCustomDataset("SELECT DoorName,DPSStatus,Property1 FROM Doors;", "Doors"); // Executed even during refresh attempts.

			var loopTo = NewUpDataset.Tables[0].Rows.Count - 1;
			for (int i = 0; i <= loopTo; i++)
			{
                string DPosition = Convert.ToString(NewUpDataset.Tables[0].Rows[i]["DPSStatus"]).TrimEnd();
                string DLock = Convert.ToString(NewUpDataset.Tables[0].Rows[i]["Property1"]).TrimEnd();

				switch (DPosition ?? "")
				{
					case "0":
					    DPosition = "Closed";
						break;
					case "1":
					    DPosition = "Open";
						break;
					case "NA":
					    DPosition = "";
						break;
					default:
					    DPosition = "";
						break;
				}

				switch (DLock ?? "")
				{
					case "0":
					    DLock = "Locked";
						break;
					case "1":
					    DLock = "Unlocked";
						break;
					default:
					    DLock = "";
						break;
				}

				foreach (DataGridViewRow r in StatusView.Rows)
				{
					if (Convert.ToString(r.Cells[0].Value).TrimEnd() == Convert.ToString(NewUpDataset.Tables[0].Rows[i]["DoorName"]).TrimEnd())
					{
						r.Cells[1].Value = DPosition;
						r.Cells[2].Value = DLock;
					}
				}

			}
		}

		#endregion

		#endregion


		/// <summary>
		/// Toggles the Enabled flag of the TreeTag device. Turning it off asks first and, on Yes,
		/// stores false, passes code 103 and clears the check. Turning it on stores true and passes
		/// code 102 with no prompt. The check mark is set here in code, so it changes only when the
		/// action is carried out.
		/// </summary>
		private void Enabled1_Click(object sender, EventArgs e)
		{
			//enable disable device
			var DataAccess = new ServerDataAccess();
			if (Enabled1.Checked)
			{
				if (Interaction.MsgBox("Disabling an online device will prevent the device from working, including card processing.  Are you sure you want to disconnect?", Constants.vbYesNo, "Disconnect Online Device") == Constants.vbYes)
				{
					string NewDeviceID = TreeTag.Substring(7).TrimEnd();
					DataAccess.ChangeDeviceEnabledStatus(NewDeviceID, false);
                    _ = s.SendCommandToServer("103", NewDeviceID, "", "", "HIGH");
					Enabled1.Checked = false;
				}
			}
			else
			{
				string NewDeviceID = TreeTag.Substring(7).TrimEnd();
				DataAccess.ChangeDeviceEnabledStatus(NewDeviceID, true);
                _ = s.SendCommandToServer("102", NewDeviceID, "", "", "HIGH");
				Enabled1.Checked = true;
			}
		}

		/// <summary>
		/// Same toggle as Enabled1_Click, including the confirmation before disabling, but for
		/// SelectedDeviceID.
		/// </summary>
		private void Enabled2_Click(object sender, EventArgs e)
		{
			var DataAccess = new ServerDataAccess();
			if (Enabled2.Checked)
			{
				if (Interaction.MsgBox("Disabling an online device will prevent the device from working, including card processing.  Are you sure you want to disconnect?", Constants.vbYesNo, "Disconnect Online Device") == Constants.vbYes)
				{
					string DeviceID = SelectedDeviceID;
					DataAccess.ChangeDeviceEnabledStatus(DeviceID, false);
                    _ = s.SendCommandToServer("103", DeviceID, "", "", "HIGH");
					Enabled2.Checked = false;
				}
			}
			else
			{
				string DeviceID = SelectedDeviceID;
				DataAccess.ChangeDeviceEnabledStatus(DeviceID, true);
                _ = s.SendCommandToServer("102", DeviceID, "", "", "HIGH");
				Enabled2.Checked = true;
			}
		}

		/// <summary>
		/// Same toggle for SelectedDeviceID, but it disables without any confirmation prompt.
		/// </summary>
		private void Enabled3_Click(object sender, EventArgs e)
		{
			var DataAccess = new ServerDataAccess();
            if (Enabled3.Checked)
            {
                string NewDeviceID = SelectedDeviceID;
                DataAccess.ChangeDeviceEnabledStatus(NewDeviceID, false);
                _ = s.SendCommandToServer("103", NewDeviceID, "", "", "HIGH");
                Enabled3.Checked = false;
            }
            else
            {
                string newDeviceID = SelectedDeviceID;
                DataAccess.ChangeDeviceEnabledStatus(newDeviceID, true);
                _ = s.SendCommandToServer("102", newDeviceID, "", "", "HIGH");
                Enabled3.Checked = true;
            }
		}
	}
}
