/*
 * Part of the main form that fills four branches of ItemTree from database tables, opens a context
 * menu for the tree node that was right-clicked, and runs that menu's commands. Each Populate…Tree
 * method queries a table and passes the DataSet to its handler, and the handler marshals onto the
 * UI thread before rebuilding a fixed top-level node. ItemTree_MouseDown stores the clicked node's
 * text and Tag in TreeText and TreeTag, and later menu handlers read them back, so a right-click
 * must come before any item command. Most add, edit and delete handlers change data, mark the
 * client as needing full synchronization when syncable devices exist, send command "138", and
 * repopulate the affected branches. Login and logout turn a shared set of controls on or off. An
 * inactivity counter in Global, reset by mouse and menu activity, drives an automatic logout.
 */
using System;
using System.Data;
using System.Drawing;
using System.Management;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using DalvaNix.My;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace DalvaNix;

public partial class Main : Form
{
	/// <summary>
	/// Rebuilds top-level node 4 from the "RecurringHolidays" table, giving each row a holiday node
	/// with a start child and an end child. When called off the UI thread it re-invokes itself on
	/// the form's thread with the same DataSet. An ObjectDisposedException raised there, as when
	/// the form has already been closed, is swallowed and the tree is left as it is.
	/// </summary>
	private void PopulateRecurringHolidaysTreeHandler(DataSet HolidaysDataset)
	{
		if (ItemTree.InvokeRequired)
		{
			PopulateRecurringHolidaysCallback populateRecurringHolidaysCallback = PopulateRecurringHolidaysTreeHandler;
			try
			{
				// Invoke is synchronous, so the calling thread resumes only after the UI thread
				// has finished the rebuild below.
				Invoke(populateRecurringHolidaysCallback, new object[1] { HolidaysDataset });
			}
			catch (ObjectDisposedException)
			{
			}
		}
		else
		{
			// The branch is found by fixed position. Clearing it first makes each call replace the
			// holidays instead of appending duplicates after the old ones.
			TreeNode holidaysRoot = ItemTree.Nodes[4];
			holidaysRoot.Nodes.Clear();
			// Count minus one makes the inclusive loop run once per row. An empty table gives -1,
			// so no nodes are added and the branch stays empty.
			int lastRow = HolidaysDataset.Tables["RecurringHolidays"].Rows.Count - 1;
			for (int i = 0; i <= lastRow; i++)
			{
				string holidayName = Strings.RTrim(Convert.ToString(HolidaysDataset.Tables["RecurringHolidays"].Rows[i]["Name"]));
				string holidayID = Strings.RTrim(Convert.ToString(HolidaysDataset.Tables["RecurringHolidays"].Rows[i]["HolidayID"]));
				string startMonth = Strings.RTrim(Convert.ToString(HolidaysDataset.Tables["RecurringHolidays"].Rows[i]["StartMonth"]));
				string startDate = Strings.RTrim(Convert.ToString(HolidaysDataset.Tables["RecurringHolidays"].Rows[i]["StartDate"]));
				string startTime = Strings.RTrim(Convert.ToString(HolidaysDataset.Tables["RecurringHolidays"].Rows[i]["StartTime"]));
				string endMonth = Strings.RTrim(Convert.ToString(HolidaysDataset.Tables["RecurringHolidays"].Rows[i]["EndMonth"]));
				string endDate = Strings.RTrim(Convert.ToString(HolidaysDataset.Tables["RecurringHolidays"].Rows[i]["EndDate"]));
				string endTime = Strings.RTrim(Convert.ToString(HolidaysDataset.Tables["RecurringHolidays"].Rows[i]["EndTime"]));
				TreeNode holidayNode = new TreeNode(holidayName);
				holidaysRoot.Nodes.Add(holidayNode);
				// Nodes[i] is the node just added, because the branch was cleared and each row
				// adds exactly one node. Row index and child index therefore match.
				holidaysRoot.Nodes[i].ImageIndex = 3;
				holidaysRoot.Nodes[i].SelectedImageIndex = 3;
				// ItemTree_MouseDown matches this Tag by its "RecurringHoliday/" prefix.
				// MenuItem95_Click recovers the ID by cutting 17 characters, which is the length
				// of that prefix.
				holidaysRoot.Nodes[i].Tag = "RecurringHoliday/" + holidayID;
				// The time column is read as four characters split into hours and minutes. For
				// example, StartDate "25" and StartTime "0830" give "<month name> 25 @ 08:30". A
				// StartTime shorter than four characters makes Substring throw
				// ArgumentOutOfRangeException.
				string startText = ConvertNumberToMonth(startMonth) + " " + startDate + " @ " + startTime.Substring(0, 2) + ":" + startTime.Substring(2, 2);
				string endText = ConvertNumberToMonth(endMonth) + " " + endDate + " @ " + endTime.Substring(0, 2) + ":" + endTime.Substring(2, 2);
				holidayNode.Nodes.Add(startText);
				// Child 0 always holds the start text with image 22, and child 1 holds the end
				// text with image 23. The same pair is used for event holidays.
				holidayNode.Nodes[0].ImageIndex = 22;
				holidayNode.Nodes[0].SelectedImageIndex = 22;
				holidayNode.Nodes.Add(endText);
				holidayNode.Nodes[1].ImageIndex = 23;
				holidayNode.Nodes[1].SelectedImageIndex = 23;
			}
		}
	}

	/// <summary>
	/// The query runs on whatever thread calls this method. Only the tree update is marshalled by
	/// the handler, so this method can be called from a worker thread.
	/// </summary>
	private void PopulateRecurringHolidaysTree()
	{
		ServerDataAccess serverDataAccess = new ServerDataAccess();
		DataSet holidaysDataset = serverDataAccess.RetrieveCustomDataset("SELECT * FROM RecurringHolidays;", "RecurringHolidays");
		PopulateRecurringHolidaysTreeHandler(holidaysDataset);
	}

	private void PopulateEventHolidaysTree()
	{
		ServerDataAccess serverDataAccess = new ServerDataAccess();
		DataSet holidaysDataset = serverDataAccess.RetrieveCustomDataset("SELECT * FROM EventHolidays;", "EventHolidays");
		PopulateEventHolidaysTreeHandler(holidaysDataset);
	}

	/// <summary>
	/// Rebuilds top-level node 3 from the "EventHolidays" table with the same marshalling and
	/// disposal handling as the recurring handler. Here the start and end children show the
	/// StartDate and EndDate values as Convert.ToString renders them, with no trimming or month
	/// formatting.
	/// </summary>
	private void PopulateEventHolidaysTreeHandler(DataSet HolidaysDataset)
	{
		if (ItemTree.InvokeRequired)
		{
			PopulateEventHolidaysCallback populateEventHolidaysCallback = PopulateEventHolidaysTreeHandler;
			try
			{
				Invoke(populateEventHolidaysCallback, new object[1] { HolidaysDataset });
			}
			catch (ObjectDisposedException)
			{
			}
		}
		else
		{
			TreeNode holidaysRoot = ItemTree.Nodes[3];
			holidaysRoot.Nodes.Clear();
			int lastRow = HolidaysDataset.Tables["EventHolidays"].Rows.Count - 1;
			for (int i = 0; i <= lastRow; i++)
			{
				string holidayName = Strings.RTrim(Convert.ToString(HolidaysDataset.Tables["EventHolidays"].Rows[i]["Name"]));
				string holidayID = Strings.RTrim(Convert.ToString(HolidaysDataset.Tables["EventHolidays"].Rows[i]["HolidayID"]));
				TreeNode holidayNode = new TreeNode(holidayName);
				holidaysRoot.Nodes.Add(holidayNode);
				holidaysRoot.Nodes[i].ImageIndex = 21;
				holidaysRoot.Nodes[i].SelectedImageIndex = 21;
				// "EventHoliday/" is 13 characters long, and MenuItem96_Click strips exactly that
				// many to get the ID.
				holidaysRoot.Nodes[i].Tag = "EventHoliday/" + holidayID;
				holidayNode.Nodes.Add(Convert.ToString(HolidaysDataset.Tables["EventHolidays"].Rows[i]["StartDate"]));
				holidayNode.Nodes[0].ImageIndex = 22;
				holidayNode.Nodes[0].SelectedImageIndex = 22;
				holidayNode.Nodes.Add(Convert.ToString(HolidaysDataset.Tables["EventHolidays"].Rows[i]["EndDate"]));
				holidayNode.Nodes[1].ImageIndex = 23;
				holidayNode.Nodes[1].SelectedImageIndex = 23;
			}
		}
	}

	/// <summary>
	/// Rebuilds top-level node 5 as a flat list with one node per schedule row and no children. The
	/// "Schedule/" prefix is 9 characters long, which is why MenuItem14_Click_1 and
	/// MenuItem19_Click call Substring(9).
	/// </summary>
	private void PopulateSchedulesTreeHandler(DataSet SchedulesDataset)
	{
		if (ItemTree.InvokeRequired)
		{
			PopulateSchedulesTreeCallback populateSchedulesTreeCallback = PopulateSchedulesTreeHandler;
			try
			{
				Invoke(populateSchedulesTreeCallback, new object[1] { SchedulesDataset });
			}
			catch (ObjectDisposedException)
			{
			}
		}
		else
		{
			TreeNode schedulesRoot = ItemTree.Nodes[5];
			schedulesRoot.Nodes.Clear();
			int lastRow = SchedulesDataset.Tables["Schedules"].Rows.Count - 1;
			for (int i = 0; i <= lastRow; i++)
			{
				string scheduleName = Strings.RTrim(Convert.ToString(SchedulesDataset.Tables["Schedules"].Rows[i]["ScheduleName"]));
				string scheduleID = Strings.RTrim(Convert.ToString(SchedulesDataset.Tables["Schedules"].Rows[i]["ScheduleID"]));
				schedulesRoot.Nodes.Add(new TreeNode(scheduleName));
				schedulesRoot.Nodes[i].ImageIndex = 20;
				schedulesRoot.Nodes[i].SelectedImageIndex = 20;
				schedulesRoot.Nodes[i].Tag = "Schedule/" + scheduleID;
			}
		}
	}

	private void PopulateAccessLevelsTree()
	{
		ServerDataAccess serverDataAccess = new ServerDataAccess();
		// ORDER BY ID makes the access-level nodes appear in ID order. Only the name and ID
		// columns are fetched, because the matrix rows come from a separate query.
		DataSet accessLevelDataset = serverDataAccess.RetrieveCustomDataset("SELECT AccessLevelName,ID FROM AccessLevels ORDER BY ID;", "AccessLevels");
		PopulateAccessLevelsTreeHandler(accessLevelDataset);
	}

	/// <summary>
	/// Rebuilds top-level node 6 as a three-level tree: access level, then door, then the schedule
	/// assigned to that door. A second query runs for each access level while on the UI thread, so
	/// N access levels cost N+1 queries in total.
	/// </summary>
	private void PopulateAccessLevelsTreeHandler(DataSet AccessLevelDataset)
	{
		if (ItemTree.InvokeRequired)
		{
			AccessLevelsTreeCallback accessLevelsTreeCallback = PopulateAccessLevelsTreeHandler;
			try
			{
				Invoke(accessLevelsTreeCallback, new object[1] { AccessLevelDataset });
			}
			catch (ObjectDisposedException)
			{
			}
		}
		else
		{
			TreeNode accessLevelsRoot = ItemTree.Nodes[6];
			accessLevelsRoot.Nodes.Clear();
			int lastRow = AccessLevelDataset.Tables["AccessLevels"].Rows.Count - 1;
			for (int i = 0; i <= lastRow; i++)
			{
				string accessLevelName = Strings.RTrim(Convert.ToString(AccessLevelDataset.Tables["AccessLevels"].Rows[i]["AccessLevelName"]));
				string accessLevelID = Strings.RTrim(Convert.ToString(AccessLevelDataset.Tables["AccessLevels"].Rows[i]["ID"]));
				TreeNode accessLevelNode = new TreeNode(accessLevelName);
				accessLevelsRoot.Nodes.Add(accessLevelNode);
				accessLevelsRoot.Nodes[i].ImageIndex = 31;
				accessLevelsRoot.Nodes[i].SelectedImageIndex = 31;
				// "AccessLevelMatrix/" is 18 characters long. DeleteAccessLevel_click and
				// EditAccessLevel_Click cut that many characters to get the ID.
				accessLevelsRoot.Nodes[i].Tag = "AccessLevelMatrix/" + accessLevelID;
				ServerDataAccess serverDataAccess = new ServerDataAccess();
				// Doubling each single quote keeps an ID that contains an apostrophe inside the
				// quoted SQL literal.
				DataSet matrixDataset = serverDataAccess.RetrieveCustomDataset("SELECT * FROM AccessLevelMatrix WHERE AccessLevelID='" + accessLevelID.Replace("'", "''") + "';", "AccessLevelMatrix");
				int lastMatrixRow = matrixDataset.Tables["AccessLevelMatrix"].Rows.Count - 1;
				for (int j = 0; j <= lastMatrixRow; j++)
				{
					TreeNode doorNode = new TreeNode(Strings.RTrim(Convert.ToString(matrixDataset.Tables["AccessLevelMatrix"].Rows[j]["DoorName"])));
					accessLevelNode.Nodes.Add(doorNode);
					accessLevelNode.Nodes[j].ImageIndex = 19;
					accessLevelNode.Nodes[j].SelectedImageIndex = 19;
					string doorID = Strings.RTrim(Convert.ToString(matrixDataset.Tables["AccessLevelMatrix"].Rows[j]["DoorID"]));
					// The door and schedule tags use their own prefixes. "AccessLevelMatrixDoor/"
					// does not start with "AccessLevelMatrix/", so ItemTree_MouseDown shows no
					// menu for these child nodes.
					accessLevelNode.Nodes[j].Tag = "AccessLevelMatrixDoor/" + doorID;
					string scheduleName = Strings.RTrim(Convert.ToString(matrixDataset.Tables["AccessLevelMatrix"].Rows[j]["ScheduleName"]));
					doorNode.Nodes.Add(scheduleName);
					doorNode.Nodes[0].ImageIndex = 20;
					doorNode.Nodes[0].SelectedImageIndex = 20;
					string scheduleID = Strings.RTrim(Convert.ToString(matrixDataset.Tables["AccessLevelMatrix"].Rows[j]["ScheduleID"]));
					doorNode.Nodes[0].Tag = "AccessLevelMatrixSchedule/" + scheduleID;
				}
			}
		}
	}

	/// <summary>
	/// Opens the add-event-holiday dialog. Follow-up work happens only when the dialog's
	/// ButtonPressed is exactly "OK", compared case-sensitively because TextCompare is false. Any
	/// other value leaves the status, the server and the tree untouched.
	/// </summary>
	private void MenuItem58_Click(object sender, EventArgs e)
	{
		AddEventHoliday addEventHoliday = new AddEventHoliday();
		addEventHoliday.ShowDialog(this);
		if (Operators.CompareString(addEventHoliday.ButtonPressed, "OK", TextCompare: false) == 0)
		{
			ServerDataAccess serverDataAccess = new ServerDataAccess();
			// The full-synchronization status is set only when Global.SyncableDevicesPresent
			// reports true. Command "138" is sent in either case.
			if (Global.SyncableDevicesPresent())
			{
				serverDataAccess.SetClientStatus("System requires full synchronization.");
			}
			s.SendCommandToServer("138", "", "", "", "HIGH", "", "", "", "");
			PopulateEventHolidaysTree();
		}
	}

	/// <summary>
	/// Same flow as the event-holiday handler, but it refreshes the recurring-holidays branch.
	/// </summary>
	private void MenuItem59_Click(object sender, EventArgs e)
	{
		AddRecurringHoliday addRecurringHoliday = new AddRecurringHoliday();
		addRecurringHoliday.ShowDialog(this);
		if (Operators.CompareString(addRecurringHoliday.ButtonPressed, "OK", TextCompare: false) == 0)
		{
			ServerDataAccess serverDataAccess = new ServerDataAccess();
			if (Global.SyncableDevicesPresent())
			{
				serverDataAccess.SetClientStatus("System requires full synchronization.");
			}
			s.SendCommandToServer("138", "", "", "", "HIGH", "", "", "", "");
			PopulateRecurringHolidaysTree();
		}
	}

	private void MenuItem81_Click(object sender, EventArgs e)
	{
		AddAccessLevel addAccessLevel = new AddAccessLevel();
		addAccessLevel.ShowDialog(this);
		if (Operators.CompareString(addAccessLevel.ButtonPressed, "OK", TextCompare: false) == 0)
		{
			ServerDataAccess serverDataAccess = new ServerDataAccess();
			if (Global.SyncableDevicesPresent())
			{
				serverDataAccess.SetClientStatus("System requires full synchronization.");
			}
			s.SendCommandToServer("138", "", "", "", "HIGH", "", "", "", "");
			PopulateAccessLevelsTree();
		}
	}

	/// <summary>
	/// Schedules are refreshed, and access levels too, because access-level door nodes show
	/// schedule names that could otherwise go stale. This dialog is shown without an owner.
	/// </summary>
	private void MenuItem53_Click(object sender, EventArgs e)
	{
		AddSchedule addSchedule = new AddSchedule();
		addSchedule.ShowDialog();
		if (Operators.CompareString(addSchedule.ButtonPressed, "OK", TextCompare: false) == 0)
		{
			ServerDataAccess serverDataAccess = new ServerDataAccess();
			if (Global.SyncableDevicesPresent())
			{
				serverDataAccess.SetClientStatus("System requires full synchronization.");
			}
			s.SendCommandToServer("138", "", "", "", "HIGH", "", "", "", "");
			PopulateSchedulesTree();
			PopulateAccessLevelsTree();
		}
	}

	private void MenuItem86_Click(object sender, EventArgs e)
	{
	}

	/// <summary>
	/// On a right-click, selects the node under the pointer and remembers its text and Tag for the
	/// menu handlers, then picks a context menu from the Tag. Root nodes are matched by exact Tag,
	/// and item nodes by prefix. The tags checked are distinct and none is a prefix of another, so
	/// at most one menu opens per click.
	/// </summary>
	private void ItemTree_MouseDown(object sender, MouseEventArgs e)
	{
		ServerDataAccess serverDataAccess = new ServerDataAccess();
		try
		{
			if (e.Button == MouseButtons.Right)
			{
				// GetNodeAt returns null over empty space, in which case nothing is selected and
				// TreeText and TreeTag keep their previous values.
				TreeNode clickedNode = ItemTree.GetNodeAt(e.X, e.Y);
				if (clickedNode == null)
				{
					return;
				}
				ItemTree.SelectedNode = clickedNode;
				TreeText = clickedNode.Text;
				// TreeTag is assigned before the null check. For an untagged node,
				// Convert.ToString(null) gives an empty string, so TreeTag becomes "" and no menu
				// opens.
				TreeTag = Convert.ToString(clickedNode.Tag);
				if (clickedNode.Tag == null)
				{
					return;
				}
				if (Operators.CompareString(Conversions.ToString(clickedNode.Tag), "AdminMain", TextCompare: false) == 0)
				{
					AdminMenu.Show(ItemTree, new Point(e.X, e.Y));
				}
				if (Operators.CompareString(Conversions.ToString(clickedNode.Tag), "CardholderMain", TextCompare: false) == 0)
				{
					CardholderMenu.Show(ItemTree, new Point(e.X, e.Y));
				}
				if (Operators.CompareString(Conversions.ToString(clickedNode.Tag), "AccessLevelMain", TextCompare: false) == 0)
				{
					AccessLevelMenu.Show(ItemTree, new Point(e.X, e.Y));
				}
				if (Operators.CompareString(Conversions.ToString(clickedNode.Tag), "NetworkMain", TextCompare: false) == 0)
				{
					DevicesMenu.Show(ItemTree, new Point(e.X, e.Y));
				}
				if (Operators.CompareString(Conversions.ToString(clickedNode.Tag), "SchedulesMain", TextCompare: false) == 0)
				{
					SchedulesMenu.Show(ItemTree, new Point(e.X, e.Y));
				}
				if (Operators.CompareString(Conversions.ToString(clickedNode.Tag), "EventMain", TextCompare: false) == 0)
				{
					EventMenu.Show(ItemTree, new Point(e.X, e.Y));
				}
				if (Operators.CompareString(Conversions.ToString(clickedNode.Tag), "RecurringMain", TextCompare: false) == 0)
				{
					RecurringMenu.Show(ItemTree, new Point(e.X, e.Y));
				}
				if (Operators.CompareString(Conversions.ToString(clickedNode.Tag), "Card", TextCompare: false) == 0)
				{
					Card.Show(ItemTree, new Point(e.X, e.Y));
				}
				// Characters after "Device/" (7 characters) form the device ID. Its looked-up type
				// picks the menu: "100" or "110" show DeviceMenuAsyncronous, "150" or "160" show
				// DeviceMenuHighpowerOne, and any other value, including an unknown type, shows
				// DeviceMenuSynchronous.
				if (Convert.ToString(clickedNode.Tag).StartsWith("Device/", StringComparison.Ordinal))
				{
					string deviceID = Convert.ToString(clickedNode.Tag).Substring(7).TrimEnd();
					string deviceType = serverDataAccess.LookupDeviceTypeByDeviceID(deviceID);
					switch (deviceType)
					{
					case "100":
					case "110":
						DeviceMenuAsyncronous.Show(ItemTree, new Point(e.X, e.Y));
						break;
					case "150":
					case "160":
						DeviceMenuHighpowerOne.Show(ItemTree, new Point(e.X, e.Y));
						break;
					default:
						DeviceMenuSynchronous.Show(ItemTree, new Point(e.X, e.Y));
						break;
					}
				}
				if (Convert.ToString(clickedNode.Tag).StartsWith("Door/", StringComparison.Ordinal))
				{
					// Characters after "Door/" (5 characters) form the door ID. DoorMenu is shown
					// for every door node.
					string doorID = Convert.ToString(clickedNode.Tag).Substring(5).TrimEnd();
					string doorDeviceID = serverDataAccess.LookupDeviceIDByDoorID(doorID);
					serverDataAccess.LookupDeviceTypeByDeviceID(doorDeviceID);
					DoorMenu.Show(ItemTree, new Point(e.X, e.Y));
				}
				if (Convert.ToString(clickedNode.Tag).StartsWith("Administrator/", StringComparison.Ordinal))
				{
					Administrator.Show(ItemTree, new Point(e.X, e.Y));
				}
				if (Convert.ToString(clickedNode.Tag).StartsWith("Cardholder/", StringComparison.Ordinal))
				{
					Cardholder.Show(ItemTree, new Point(e.X, e.Y));
				}
				if (Convert.ToString(clickedNode.Tag).StartsWith("Schedule/", StringComparison.Ordinal))
				{
					Schedule.Show(ItemTree, new Point(e.X, e.Y));
				}
				if (Convert.ToString(clickedNode.Tag).StartsWith("EventHoliday/", StringComparison.Ordinal))
				{
					EventHolidayMenu.Show(ItemTree, new Point(e.X, e.Y));
				}
				if (Convert.ToString(clickedNode.Tag).StartsWith("RecurringHoliday/", StringComparison.Ordinal))
				{
					RecurringHolidayMenu.Show(ItemTree, new Point(e.X, e.Y));
				}
				if (Convert.ToString(clickedNode.Tag).StartsWith("AccessLevelMatrix/", StringComparison.Ordinal))
				{
					AccessLevelMatrixMenu.Show(ItemTree, new Point(e.X, e.Y));
				}
			}
		}
		catch (NullReferenceException)
		{
			// A NullReferenceException anywhere in the steps above shows the refresh menu at the
			// click point instead of the node's own menu.
			RefreshConfigTreeMenu.Show(ItemTree, new Point(e.X, e.Y));
		}
	}

	private void MenuItem92_Click(object sender, EventArgs e)
	{
		CardholdersForm cardholdersForm = new CardholdersForm();
		cardholdersForm.ShowDialog(this);
	}

	private void MenuItem88_Click(object sender, EventArgs e)
	{
		CardholdersForm cardholdersForm = new CardholdersForm();
		cardholdersForm.ShowDialog(this);
	}

	/// <summary>
	/// Unlike the add handlers above, this one does not check ButtonPressed. The network list is
	/// reloaded, the sync status may be set, and SyncAllAvailability runs however the dialog was
	/// closed.
	/// </summary>
	private void MenuItem99_Click(object sender, EventArgs e)
	{
		AddDevice addDevice = new AddDevice();
		addDevice.ShowDialog(this);
		PopulateTCPIPNetworks();
		ServerDataAccess serverDataAccess = new ServerDataAccess();
		if (Global.SyncableDevicesPresent())
		{
			serverDataAccess.SetClientStatus("System requires full synchronization.");
		}
		SyncAllAvailability();
	}

	private void MenuItem117_Click(object sender, EventArgs e)
	{
		try
		{
			ServerDataAccess serverDataAccess = new ServerDataAccess();
			// Replace removes every occurrence of "Cardholder/" in TreeTag, not only the prefix.
			// The ID therefore depends on the Tag stored by the last right-click.
			string cardholderID = TreeTag.Replace("Cardholder/", "");
			if (MessageBox.Show("Are you sure you want to delete " + TreeText.TrimEnd() + " ?", "Verify Delete", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) == DialogResult.Yes)
			{
				serverDataAccess.DeleteCardholderByID(cardholderID, TreeText, Global.AdminID);
				s.SendCommandToServer("138", "", "", "", "HIGH", "", "", "", "");
			}
		}
		catch (Exception ex)
		{
			// Any exception from the delete or the command send is reported with its message, and
			// the tree is not refreshed.
			MessageBox.Show("The cardholder could not be deleted: " + ex.Message, "Delete Cardholder", MessageBoxButtons.OK, MessageBoxIcon.Error);
		}
	}

	private void MenuItem114_Click(object sender, EventArgs e)
	{
		ServerDataAccess serverDataAccess = new ServerDataAccess();
		// Deletion is allowed only while more than one administrator exists. For example, a count
		// of 2 allows a confirmed delete that leaves 1, and a count of 1 shows the refusal
		// message.
		if (serverDataAccess.NumberOfAdmins() > 1)
		{
			string adminID = TreeTag.Replace("Administrator/", "");
			if (MessageBox.Show("Are you sure you want to delete " + TreeText.TrimEnd() + " ?", "Verify Delete", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) == DialogResult.Yes)
			{
				serverDataAccess.DeleteAdminByID(adminID, TreeText, Global.AdminID);
				s.SendCommandToServer("138", "", "", "", "HIGH", "", "", "", "");
			}
		}
		else
		{
			Interaction.MsgBox("There must be at least one Administrator with each system to ensure that someone can log in.  Please do not delete all of the Administrators.");
		}
	}

	private void MenuItem111_Click(object sender, EventArgs e)
	{
		AddAccessLevel addAccessLevel = new AddAccessLevel();
		addAccessLevel.ShowDialog(this);
		// Same as MenuItem81_Click, except the access-level tree is refreshed before command "138"
		// is sent, not after.
		if (Operators.CompareString(addAccessLevel.ButtonPressed, "OK", TextCompare: false) == 0)
		{
			ServerDataAccess serverDataAccess = new ServerDataAccess();
			if (Global.SyncableDevicesPresent())
			{
				serverDataAccess.SetClientStatus("System requires full synchronization.");
			}
			PopulateAccessLevelsTree();
			s.SendCommandToServer("138", "", "", "", "HIGH", "", "", "", "");
		}
	}

	private void MenuItem102_Click(object sender, EventArgs e)
	{
		AddSchedule addSchedule = new AddSchedule();
		addSchedule.ShowDialog();
		if (Operators.CompareString(addSchedule.ButtonPressed, "OK", TextCompare: false) == 0)
		{
			ServerDataAccess serverDataAccess = new ServerDataAccess();
			if (Global.SyncableDevicesPresent())
			{
				serverDataAccess.SetClientStatus("System requires full synchronization.");
			}
			s.SendCommandToServer("138", "", "", "", "HIGH", "", "", "", "");
			PopulateSchedulesTree();
			PopulateAccessLevelsTree();
		}
	}

	private void MenuItem105_Click(object sender, EventArgs e)
	{
		ServerDataAccess serverDataAccess = new ServerDataAccess();
		AddEventHoliday addEventHoliday = new AddEventHoliday();
		addEventHoliday.ShowDialog(this);
		if (Operators.CompareString(addEventHoliday.ButtonPressed, "OK", TextCompare: false) == 0)
		{
			if (Global.SyncableDevicesPresent())
			{
				serverDataAccess.SetClientStatus("System requires full synchronization.");
			}
			s.SendCommandToServer("138", "", "", "", "HIGH", "", "", "", "");
			PopulateEventHolidaysTree();
		}
	}

	private void MenuItem108_Click(object sender, EventArgs e)
	{
		ServerDataAccess serverDataAccess = new ServerDataAccess();
		AddRecurringHoliday addRecurringHoliday = new AddRecurringHoliday();
		addRecurringHoliday.ShowDialog(this);
		if (Operators.CompareString(addRecurringHoliday.ButtonPressed, "OK", TextCompare: false) == 0)
		{
			if (Global.SyncableDevicesPresent())
			{
				serverDataAccess.SetClientStatus("System requires full synchronization.");
			}
			s.SendCommandToServer("138", "", "", "", "HIGH", "", "", "", "");
			PopulateRecurringHolidaysTree();
		}
	}

	/// <summary>
	/// Shows the login dialog modally, prefilled with the last login name. Global.LoginValid
	/// decides the result after the dialog closes. On success the inactivity counter is reset to
	/// zero before controls unlock, so the timer does not log the operator out again straight away.
	/// </summary>
	private bool LogIn()
	{
		new LogIn
		{
			ExternalAdminName = Global.LastLogin
		}.ShowDialog();
		if (Global.LoginValid)
		{
			// Toolbar button 15 carries the Log In / Log Out caption, and LogOut sets it back.
			MainToolBar.Buttons[15].Text = "Log Out";
			OperatorLoggedIn = true;
			Global.InactivityTimer = 0.0;
			UnlockControls();
			ParameterHandler.LoadDefaultValues();
		}
		return false;
	}

	private void LogOut()
	{
		ServerDataAccess serverDataAccess = new ServerDataAccess();
		// The logout is logged with the machine name and the current admin name and ID before the
		// controls are locked.
		serverDataAccess.Log("Client logged out.", "MESSAGE", 2000, "", "", "", Environment.MachineName, "", "", Global.AdminName, "", Global.AdminName, Environment.MachineName, "", "", Global.AdminID);
		MainToolBar.Buttons[15].Text = "Log In";
		OperatorLoggedIn = false;
		LockControls();
	}

	/// <summary>
	/// Disables toolbar buttons 0–6 and 8–11, the main menus, the tree and the status view. Toolbar
	/// button 15 and MenuItemLog are left enabled, so logging in remains possible. UnlockControls
	/// must list the same controls for the two states to match.
	/// </summary>
	public void LockControls()
	{
		MainToolBar.Buttons[0].Enabled = false;
		MainToolBar.Buttons[1].Enabled = false;
		MainToolBar.Buttons[2].Enabled = false;
		MainToolBar.Buttons[3].Enabled = false;
		MainToolBar.Buttons[4].Enabled = false;
		MainToolBar.Buttons[5].Enabled = false;
		MainToolBar.Buttons[6].Enabled = false;
		MainToolBar.Buttons[11].Enabled = false;
		MainToolBar.Buttons[8].Enabled = false;
		MainToolBar.Buttons[9].Enabled = false;
		MainToolBar.Buttons[10].Enabled = false;
		ToolBarButton5.Enabled = false;
		DoorStatus.Enabled = false;
		Help.Enabled = false;
		MenuItem201.Enabled = false;
		MenuItemDatabase.Enabled = false;
		MenuItemSystem.Enabled = false;
		MenuItemHelp.Enabled = false;
		MenuItemReports.Enabled = false;
		MenuItemOptions.Enabled = false;
		MenuItemExit.Enabled = false;
		MenuItemTools.Enabled = false;
		ItemTree.Enabled = false;
		StatusView.Enabled = false;
		StatusCaption.Enabled = false;
		MenuItemLog.Text = "Log In";
		MenuItem204.Enabled = false;
	}

	public void UnlockControls()
	{
		MainToolBar.Buttons[0].Enabled = true;
		MainToolBar.Buttons[1].Enabled = true;
		MainToolBar.Buttons[2].Enabled = true;
		MainToolBar.Buttons[3].Enabled = true;
		MainToolBar.Buttons[4].Enabled = true;
		MainToolBar.Buttons[5].Enabled = true;
		MainToolBar.Buttons[6].Enabled = true;
		MainToolBar.Buttons[11].Enabled = true;
		MainToolBar.Buttons[8].Enabled = true;
		MainToolBar.Buttons[9].Enabled = true;
		MainToolBar.Buttons[10].Enabled = true;
		ToolBarButton5.Enabled = true;
		DoorStatus.Enabled = true;
		Help.Enabled = true;
		MenuItem201.Enabled = true;
		MenuItemDatabase.Enabled = true;
		MenuItemSystem.Enabled = true;
		MenuItemHelp.Enabled = true;
		MenuItemReports.Enabled = true;
		MenuItemOptions.Enabled = true;
		MenuItemExit.Enabled = true;
		MenuItemTools.Enabled = true;
		ItemTree.Enabled = true;
		StatusView.Enabled = true;
		StatusCaption.Enabled = true;
		MenuItemLog.Text = "Log Out";
		MenuItem204.Enabled = true;
	}

	private void MenuItem124_Click(object sender, EventArgs e)
	{
		DoorProperties doorProperties = new DoorProperties();
		doorProperties.SetDoorName(TreeText);
		// Substring(5) removes the "Door/" prefix from the Tag stored by the right-click. On OK
		// the hardware change stamp is updated, but no synchronization status is set.
		doorProperties.SetdoorID(TreeTag.Substring(5));
		doorProperties.ShowDialog(this);
		if (Operators.CompareString(doorProperties.ButtonPressed, "OK", TextCompare: false) == 0)
		{
			ServerDataAccess serverDataAccess = new ServerDataAccess();
			s.SendCommandToServer("138", "", "", "", "HIGH", "", "", "", "");
			serverDataAccess.HardwareLastChangeStamp();
		}
	}

	/// <summary>
	/// Each tick adds 1 to Global.InactivityTimer, and the timeout threshold is ClientTimeout times
	/// 60 ticks. For example, ClientTimeout 5 gives a threshold of 300. At that exact count, with
	/// timeout enabled and an operator logged in, the counter resets, every other open form is
	/// closed, and the client logs out.
	/// </summary>
	private void ClientInactivityTimer_Tick(object sender, EventArgs e)
	{
		Global.InactivityTimer += 1.0;
		if (Global.ClientTimeoutEnabled && Global.InactivityTimer == Global.ClientTimeout * 60.0 && OperatorLoggedIn)
		{
			Global.InactivityTimer = 0.0;
			// The loop walks the open forms from the last index down, so closing a form and
			// removing it from the collection does not shift the forms not yet visited. The main
			// form itself is skipped.
			for (int i = DalvaNix.My.MyProject.Application.OpenForms.Count - 1; i >= 0; i--)
			{
				if (DalvaNix.My.MyProject.Application.OpenForms[i] != this)
				{
					DalvaNix.My.MyProject.Application.OpenForms[i].Close();
				}
			}
			LogOut();
		}
		// With timeout disabled, the counter is reset whenever it reaches the threshold, so it
		// keeps cycling instead of growing without limit.
		if (!Global.ClientTimeoutEnabled & (Global.InactivityTimer == Global.ClientTimeout * 60.0))
		{
			Global.InactivityTimer = 0.0;
		}
	}

	/// <summary>
	/// This and the other MouseMove and menu Click handlers below count as activity and restart the
	/// inactivity countdown.
	/// </summary>
	private void ItemTree_MouseMove(object sender, MouseEventArgs e)
	{
		Global.InactivityTimer = 0.0;
	}

	private void ToolBar1_MouseMove(object sender, MouseEventArgs e)
	{
		Global.InactivityTimer = 0.0;
	}

	private void StatusBar1_MouseMove(object sender, MouseEventArgs e)
	{
		Global.InactivityTimer = 0.0;
	}

	/// <summary>
	/// A right-click opens the activity popup at the pointer. MultiSelect is switched off on every
	/// press, and any exception here is ignored.
	/// </summary>
	private void ActivityView_MouseDown(object sender, MouseEventArgs e)
	{
		try
		{
			if (e.Button == MouseButtons.Right)
			{
				ActivityViewPopup.Show(ActivityView, new Point(e.X, e.Y));
			}
			ActivityView.MultiSelect = false;
		}
		catch
		{
		}
	}

	private void ActivityView_MouseMove(object sender, MouseEventArgs e)
	{
		Global.InactivityTimer = 0.0;
	}

	private void StatusView_MouseMove(object sender, MouseEventArgs e)
	{
		Global.InactivityTimer = 0.0;
	}

	private void StatusCaption_MouseMove(object sender, MouseEventArgs e)
	{
		Global.InactivityTimer = 0.0;
	}

	private void ActivityCaption_MouseMove(object sender, MouseEventArgs e)
	{
		Global.InactivityTimer = 0.0;
	}

	private void Main_MouseMove(object sender, MouseEventArgs e)
	{
		Global.InactivityTimer = 0.0;
	}

	private void MenuItem1_Click(object sender, EventArgs e)
	{
		Global.InactivityTimer = 0.0;
	}

	private void MenuItemDatabase_Click(object sender, EventArgs e)
	{
		Global.InactivityTimer = 0.0;
	}

	private void MenuItemHelp_Click(object sender, EventArgs e)
	{
		Global.InactivityTimer = 0.0;
	}

	private void MenuItemReports_Click(object sender, EventArgs e)
	{
		Global.InactivityTimer = 0.0;
	}

	private void MenuItemSystem_Click(object sender, EventArgs e)
	{
		Global.InactivityTimer = 0.0;
	}

	private void MenuItem116_Click(object sender, EventArgs e)
	{
		ServerDataAccess serverDataAccess = new ServerDataAccess();
		// The card number is the node text up to the first space, so "12345 A" gives "12345". Text
		// with no space makes IndexOf return -1, and Substring then throws.
		int spaceIndex = TreeText.IndexOf(" ", StringComparison.Ordinal);
		string cardnumber = TreeText.Substring(0, spaceIndex);
		if (MessageBox.Show("Are you sure you want to delete card number " + cardnumber + " ?", "Verify Delete", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) == DialogResult.Yes)
		{
			serverDataAccess.DeleteCard(cardnumber);
			s.SendCommandToServer("138", "", "", "", "HIGH", "", "", "", "");
		}
	}

	private void MenuItem96_Click(object sender, EventArgs e)
	{
		ServerDataAccess serverDataAccess = new ServerDataAccess();
		// The Tag is trimmed, then 13 characters are cut, the length of "EventHoliday/". The
		// delete is logged with code 10 and the current admin.
		string holidayid = TreeTag.Trim().Substring(13);
		serverDataAccess.DeleteEventHoliday(holidayid);
		serverDataAccess.Log("Event Holiday Deleted: " + Strings.RTrim(TreeText), "MESSAGE", 10, "", "", "", "", "", "", "", "", Global.AdminName, "", "", "", Global.AdminID);
		if (Global.SyncableDevicesPresent())
		{
			serverDataAccess.SetClientStatus("System requires full synchronization.");
		}
		s.SendCommandToServer("138", "", "", "", "HIGH", "", "", "", "");
	}

	private void MenuItem95_Click(object sender, EventArgs e)
	{
		// 17 characters is the length of "RecurringHoliday/". The delete is logged with code 13.
		string holidayid = TreeTag.Trim().Substring(17);
		ServerDataAccess serverDataAccess = new ServerDataAccess();
		serverDataAccess.DeleteRecurringHoliday(holidayid);
		serverDataAccess.Log("Recurring Holiday Deleted: " + Strings.RTrim(TreeText), "MESSAGE", 13, "", "", "", "", "", "", "", "", Global.AdminName, "", "", "", Global.AdminID);
		if (Global.SyncableDevicesPresent())
		{
			serverDataAccess.SetClientStatus("System requires full synchronization.");
		}
		s.SendCommandToServer("138", "", "", "", "HIGH", "", "", "", "");
	}

	private void MenuItem14_Click_1(object sender, EventArgs e)
	{
		// 9 characters is the length of "Schedule/". The schedules branch is refreshed right after
		// the delete is logged with code 16.
		string scheduleid = TreeTag.Trim().Substring(9);
		ServerDataAccess serverDataAccess = new ServerDataAccess();
		serverDataAccess.DeleteSchedule(scheduleid);
		serverDataAccess.Log("Schedule Deleted: " + Strings.RTrim(TreeText), "MESSAGE", 16, "", "", "", "", "", "", "", "", Global.AdminName, "", "", "", Global.AdminID);
		PopulateSchedulesTree();
		if (Global.SyncableDevicesPresent())
		{
			serverDataAccess.SetClientStatus("System requires full synchronization.");
		}
		s.SendCommandToServer("138", "", "", "", "HIGH", "", "", "", "");
	}

	/// <summary>
	/// Refreshes schedules and access levels and sends command "138" whatever button closed the
	/// edit dialog.
	/// </summary>
	private void MenuItem19_Click(object sender, EventArgs e)
	{
		string toedit = TreeTag.Trim().Substring(9);
		EditSchedule editSchedule = new EditSchedule();
		editSchedule.SetScheduleToEdit(toedit);
		editSchedule.ShowDialog();
		PopulateSchedulesTree();
		PopulateAccessLevelsTree();
		s.SendCommandToServer("138", "", "", "", "HIGH", "", "", "", "");
	}

	private void DeleteAccessLevel_click(object sender, EventArgs e)
	{
		ServerDataAccess serverDataAccess = new ServerDataAccess();
		// 18 characters is the length of "AccessLevelMatrix/". The node text is passed along with
		// the admin ID and machine name. Schedules are refreshed before access levels.
		string accesslevelid = TreeTag.Trim().Substring(18);
		string no = TreeText;
		serverDataAccess.DeleteAccessLevel(accesslevelid, no, Global.AdminID, Environment.MachineName);
		PopulateSchedulesTree();
		PopulateAccessLevelsTree();
		if (Global.SyncableDevicesPresent())
		{
			serverDataAccess.SetClientStatus("System requires full synchronization.");
		}
		s.SendCommandToServer("138", "", "", "", "HIGH", "", "", "", "");
	}

	private void EditAccessLevel_Click(object sender, EventArgs e)
	{
		EditAccessLevelNew editAccessLevelNew = new EditAccessLevelNew();
		editAccessLevelNew.SetAccessLevelID(TreeTag.Trim().Substring(18));
		editAccessLevelNew.ShowDialog();
		// Only an OK result sets the sync status and sends command "138". The access-level tree is
		// not repopulated here.
		if (Operators.CompareString(editAccessLevelNew.ButtonPressed, "OK", TextCompare: false) == 0)
		{
			ServerDataAccess serverDataAccess = new ServerDataAccess();
			if (Global.SyncableDevicesPresent())
			{
				serverDataAccess.SetClientStatus("System requires full synchronization.");
			}
			s.SendCommandToServer("138", "", "", "", "HIGH", "", "", "", "");
		}
	}

	private void MenuItem77_Click(object sender, EventArgs e)
	{
		// This and the next two handlers only show fixed help text in an information box, and
		// change no state.
		Interaction.MsgBox("An Administrator is any person that can log into the TORRELIO software.  Logging in to the software allows the Administrator to make changes to the system.  Administrators can also be assigned cards.  To create an Administrator, click on the Cards button to open the card holder window.  In the card holder window, click on the Admin tab and supply a login name and login password.", MsgBoxStyle.Information, "What is an Administrator?");
	}

	private void MenuItem66_Click(object sender, EventArgs e)
	{
		Interaction.MsgBox("A User is any person that holds an access card or has a fingerprint enrolled.  To add a User, click on the Users button to open the Users window.  In the Users window, select Edit or New and complete the users's record information.  Once the information is complete, you may also use the Users window to manage cards and fingerprints that are assigned to users.", MsgBoxStyle.Information, "What is a Card Holder?");
	}

	private void MenuItem122_Click(object sender, EventArgs e)
	{
		Interaction.MsgBox("A Network is any connection between the computer running the TORRELIO Software and an access control device.  The network connection is used to both update the information in the access control device and to retrieve the event history on the device.  The history information provided by the access control device is recorded in the TORRELIO database and is used to generate history reports.", MsgBoxStyle.Information, "What is a Network?");
	}
}
