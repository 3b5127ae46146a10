/*
 * Dialog that creates an access level from a grid of every door on the server, each paired with a
 * schedule choice. The form's Load event fills the grid with one row per door and adds a schedule
 * drop-down column. The two bulk buttons and the copy-from-another-level path rewrite only that
 * drop-down column. On OK, the name is validated, the level is created, and one matrix row per
 * door is written from grid columns 0, 1 and 2. Global.InactivityTimer is zeroed on load and on
 * mouse movement, and ButtonPressed tells the caller how the dialog ended.
 */
using System;
using System.Data;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic;

namespace DalvaNix;

/// <summary>
/// Dialog that creates an access level: its name and the schedule of each door, optionally copied
/// from another level.
/// </summary>
public class AddAccessLevel : Form
{
	private DataGridViewTextBoxColumn Door;

	/// <summary>
	/// After load, this column object sits at index 1, renamed DoorID and hidden; the visible
	/// schedule drop-down is a separate column built in PopulateAccessLevelDataGrid.
	/// </summary>
	private DataGridViewComboBoxColumn Schedule;

	private DataGridView dataGridView1;

	private readonly System.ComponentModel.IContainer components;

	/// <summary>
	/// Backing fields for the control properties below. The designer assigns through those
	/// properties, so event wiring happens in their setters.
	/// </summary>
	private Button _OKButton;

	private GroupBox GroupBox42;

	private Label DescriptionLabel;

	private TextBox _AccessLevelName;

	private Button _Button1;

	private Button _Button2;

	private Button _CopySettingsButton;

	private Button _Cancel;

	/// <summary>
	/// Holds "OK" or "CANCEL" after closing, and stays empty if neither button was pressed.
	/// </summary>
	public string ButtonPressed = "";

	/// <summary>
	/// Assigning a control moves its event handler from the old instance to the new one.
	/// </summary>
	internal Button OKButton
	{
		// Synchronized makes each accessor take a lock on this form instance while it runs.
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
		get
		{
			return _OKButton;
		}
		[MethodImpl(MethodImplOptions.Synchronized)]
		set
		{
			// The old control is unhooked first, so a replaced button no longer raises
			// OKButton_Click.
			if (_OKButton != null)
			{
				_OKButton.Click -= OKButton_Click;
			}
			_OKButton = value;
			if (_OKButton != null)
			{
				_OKButton.Click += OKButton_Click;
			}
		}
	}

	/// <summary>
	/// Assigning a text box attaches AccessLevelName_KeyPress, which filters the characters typed
	/// into the level name.
	/// </summary>
	internal TextBox AccessLevelName
	{
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
		get
		{
			return _AccessLevelName;
		}
		[MethodImpl(MethodImplOptions.Synchronized)]
		set
		{
			if (_AccessLevelName != null)
			{
				_AccessLevelName.KeyPress -= AccessLevelName_KeyPress;
			}
			_AccessLevelName = value;
			if (_AccessLevelName != null)
			{
				_AccessLevelName.KeyPress += AccessLevelName_KeyPress;
			}
		}
	}

	/// <summary>
	/// Its click handler sets every door's schedule to "Always".
	/// </summary>
	internal Button Button1
	{
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
		get
		{
			return _Button1;
		}
		[MethodImpl(MethodImplOptions.Synchronized)]
		set
		{
			if (_Button1 != null)
			{
				_Button1.Click -= Button1_Click;
			}
			_Button1 = value;
			if (_Button1 != null)
			{
				_Button1.Click += Button1_Click;
			}
		}
	}

	/// <summary>
	/// Its click handler sets every door's schedule to "Never".
	/// </summary>
	internal Button Button2
	{
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
		get
		{
			return _Button2;
		}
		[MethodImpl(MethodImplOptions.Synchronized)]
		set
		{
			if (_Button2 != null)
			{
				_Button2.Click -= Button2_Click;
			}
			_Button2 = value;
			if (_Button2 != null)
			{
				_Button2.Click += Button2_Click;
			}
		}
	}

	/// <summary>
	/// Its click handler opens CopyAccessLevel and applies the chosen level's schedules to the
	/// grid.
	/// </summary>
	internal Button CopySettingsButton
	{
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
		get
		{
			return _CopySettingsButton;
		}
		[MethodImpl(MethodImplOptions.Synchronized)]
		set
		{
			if (_CopySettingsButton != null)
			{
				_CopySettingsButton.Click -= CopySettingsButton_Click;
			}
			_CopySettingsButton = value;
			if (_CopySettingsButton != null)
			{
				_CopySettingsButton.Click += CopySettingsButton_Click;
			}
		}
	}

	/// <summary>
	/// Its click handler records "CANCEL" and closes without writing anything to the server.
	/// </summary>
	internal Button Cancel
	{
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
		get
		{
			return _Cancel;
		}
		[MethodImpl(MethodImplOptions.Synchronized)]
		set
		{
			if (_Cancel != null)
			{
				_Cancel.Click -= CancelButton_Click;
			}
			_Cancel = value;
			if (_Cancel != null)
			{
				_Cancel.Click += CancelButton_Click;
			}
		}
	}

	/// <summary>
	/// Load is subscribed here but only fires when the form is shown, after InitializeComponent has
	/// created the designer columns that PopulateAccessLevelDataGrid reuses.
	/// </summary>
	public AddAccessLevel()
	{
		base.Load += AddAccessLevel_Load;
		base.MouseMove += AddAccessLevel_MouseMove;
		InitializeComponent();
	}

	protected override void Dispose(bool disposing)
	{
		if (disposing && components != null)
		{
			components.Dispose();
		}
		base.Dispose(disposing);
	}

	[System.Diagnostics.DebuggerStepThrough]
	private void InitializeComponent()
	{
		System.ComponentModel.ComponentResourceManager componentResourceManager = new System.ComponentModel.ComponentResourceManager(typeof(AddAccessLevel));
		OKButton = new System.Windows.Forms.Button();
		GroupBox42 = new System.Windows.Forms.GroupBox();
		DescriptionLabel = new System.Windows.Forms.Label();
		AccessLevelName = new System.Windows.Forms.TextBox();
		Cancel = new System.Windows.Forms.Button();
		Button1 = new System.Windows.Forms.Button();
		Button2 = new System.Windows.Forms.Button();
		CopySettingsButton = new System.Windows.Forms.Button();
		dataGridView1 = new System.Windows.Forms.DataGridView();
		Door = new System.Windows.Forms.DataGridViewTextBoxColumn();
		Schedule = new System.Windows.Forms.DataGridViewComboBoxColumn();
		GroupBox42.SuspendLayout();
		((System.ComponentModel.ISupportInitialize)dataGridView1).BeginInit();
		SuspendLayout();
		OKButton.Location = new System.Drawing.Point(472, 360);
		OKButton.Name = "_OKButton";
		OKButton.Size = new System.Drawing.Size(80, 24);
		OKButton.TabIndex = 11;
		OKButton.Text = "OK";
		GroupBox42.Controls.Add(DescriptionLabel);
		GroupBox42.Controls.Add(AccessLevelName);
		GroupBox42.Location = new System.Drawing.Point(8, 8);
		GroupBox42.Name = "GroupBox42";
		GroupBox42.Size = new System.Drawing.Size(544, 48);
		GroupBox42.TabIndex = 226;
		GroupBox42.TabStop = false;
		DescriptionLabel.ImageAlign = System.Drawing.ContentAlignment.TopLeft;
		DescriptionLabel.Location = new System.Drawing.Point(6, 13);
		DescriptionLabel.Name = "DescriptionLabel";
		DescriptionLabel.Size = new System.Drawing.Size(128, 24);
		DescriptionLabel.TabIndex = 226;
		DescriptionLabel.Text = "Name of Access Level:";
		DescriptionLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
		AccessLevelName.Location = new System.Drawing.Point(136, 16);
		AccessLevelName.MaxLength = 35;
		AccessLevelName.Name = "_AccessLevelName";
		AccessLevelName.Size = new System.Drawing.Size(402, 20);
		AccessLevelName.TabIndex = 226;
		AccessLevelName.Text = "New Access Level";
		Cancel.Location = new System.Drawing.Point(384, 360);
		Cancel.Name = "_Cancel";
		Cancel.Size = new System.Drawing.Size(80, 24);
		Cancel.TabIndex = 228;
		Cancel.Text = "Cancel";
		Button1.Location = new System.Drawing.Point(8, 360);
		Button1.Name = "_Button1";
		Button1.Size = new System.Drawing.Size(85, 24);
		Button1.TabIndex = 229;
		Button1.Text = "All To 'Always'";
		Button2.Location = new System.Drawing.Point(99, 360);
		Button2.Name = "_Button2";
		Button2.Size = new System.Drawing.Size(85, 24);
		Button2.TabIndex = 230;
		Button2.Text = "All To 'Never'";
		CopySettingsButton.Location = new System.Drawing.Point(190, 360);
		CopySettingsButton.Name = "_CopySettingsButton";
		CopySettingsButton.Size = new System.Drawing.Size(85, 24);
		CopySettingsButton.TabIndex = 243;
		CopySettingsButton.Text = "Copy Settings";
		dataGridView1.AllowUserToAddRows = false;
		dataGridView1.AllowUserToDeleteRows = false;
		dataGridView1.AllowUserToResizeRows = false;
		dataGridView1.BackgroundColor = System.Drawing.SystemColors.Control;
		dataGridView1.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.Disable;
		dataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
		dataGridView1.Columns.AddRange(Door, (System.Windows.Forms.DataGridViewColumn)Schedule);
		dataGridView1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter;
		dataGridView1.GridColor = System.Drawing.SystemColors.Control;
		dataGridView1.Location = new System.Drawing.Point(8, 62);
		dataGridView1.MultiSelect = false;
		dataGridView1.Name = "dataGridView1";
		dataGridView1.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.Single;
		dataGridView1.RowHeadersVisible = false;
		dataGridView1.ShowCellErrors = false;
		dataGridView1.ShowCellToolTips = false;
		dataGridView1.ShowEditingIcon = false;
		dataGridView1.ShowRowErrors = false;
		dataGridView1.Size = new System.Drawing.Size(544, 292);
		dataGridView1.TabIndex = 244;
		dataGridView1.DataError += DataGridView1_DataError;
		Door.HeaderText = "Door";
		Door.Name = "Door";
		Door.ReadOnly = true;
		Door.Resizable = System.Windows.Forms.DataGridViewTriState.True;
		Door.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
		Door.Width = 250;
		Schedule.AutoComplete = false;
		Schedule.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
		Schedule.HeaderText = "Schedule";
		Schedule.MaxDropDownItems = 10;
		Schedule.Name = "Schedule";
		Schedule.ReadOnly = true;
		AcceptButton = OKButton;
		AutoScaleBaseSize = new System.Drawing.Size(5, 13);
		ClientSize = new System.Drawing.Size(562, 391);
		ControlBox = false;
		Controls.Add(dataGridView1);
		Controls.Add(CopySettingsButton);
		Controls.Add(Button2);
		Controls.Add(Button1);
		Controls.Add(Cancel);
		Controls.Add(GroupBox42);
		Controls.Add(OKButton);
		base.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
		base.Icon = (System.Drawing.Icon)componentResourceManager.GetObject("$this.Icon");
		base.Name = "AddAccessLevel";
		base.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
		Text = "Add Access Level";
		GroupBox42.ResumeLayout(performLayout: false);
		GroupBox42.PerformLayout();
		((System.ComponentModel.ISupportInitialize)dataGridView1).EndInit();
		ResumeLayout(performLayout: false);
	}

	/// <summary>
	/// The grid is rebuilt from the server each time the form loads, so it reflects the current
	/// doors and schedules.
	/// </summary>
	private void AddAccessLevel_Load(object sender, EventArgs e)
	{
		Global.InactivityTimer = 0;
		PopulateAccessLevelDataGrid();
	}

	/// <summary>
	/// Runs two queries, one for doors and one for schedules. Doors fill columns 0 and 1, and
	/// schedules become the items of a new column 2 in which every cell starts at "Never".
	/// </summary>
	private void PopulateAccessLevelDataGrid()
	{
		ServerDataAccess serverDataAccess = new ServerDataAccess();
		DataSet doors = serverDataAccess.RetrieveCustomDataset("SELECT DoorID,DoorName FROM DOORS", "Doors");
		DataSet schedules = serverDataAccess.RetrieveCustomDataset("SELECT ScheduleName, ScheduleID FROM Schedules", "Schedules");
		// "Always" and "Never" go in as the first two choices with only column 0 set, so their
		// ScheduleID is empty. The loop below lists them by name alone.
		DataRow dataRow = schedules.Tables[0].NewRow();
		dataRow[0] = "Always";
		schedules.Tables[0].Rows.InsertAt(dataRow, 0);
		dataRow = schedules.Tables[0].NewRow();
		dataRow[0] = "Never";
		schedules.Tables[0].Rows.InsertAt(dataRow, 1);
		// Setting ColumnCount to 2 keeps the two designer columns. Column 1 is renamed DoorID and
		// holds each door's ID, hidden below. The schedule combo added later becomes column 2,
		// which every other method here indexes.
		dataGridView1.ColumnCount = 2;
		dataGridView1.Columns[0].Name = "Door";
		dataGridView1.Columns[1].Name = "DoorID";
		for (int i = 0; i < doors.Tables[0].Rows.Count; i++)
		{
			// The query returns DoorID, DoorName, so index 1 (name) goes into column 0 and index 0
			// (ID) into column 1.
			string[] values = new string[2]
			{
				doors.Tables[0].Rows[i][1].ToString(),
				doors.Tables[0].Rows[i][0].ToString()
			};
			dataGridView1.Rows.Add(values);
		}
		// The hidden column still holds each door's ID, which OKButton_Click and
		// UpdateDoorsWithAnotherAccessLevel read through Cells[1].
		dataGridView1.Columns["DoorID"].Visible = false;
		DataGridViewComboBoxColumn dataGridViewComboBoxColumn = new DataGridViewComboBoxColumn
		{
			HeaderText = "Schedule",
			Name = "Schedules",
			MaxDropDownItems = 10,
			ValueType = typeof(string)
		};
		// Items end up in this order: "Always", "Never", then named schedules in query order.
		for (int j = 0; j < schedules.Tables[0].Rows.Count; j++)
		{
			if (schedules.Tables[0].Rows[j][0].ToString().Trim() == "Always" || schedules.Tables[0].Rows[j][0].ToString().Trim() == "Never")
			{
				dataGridViewComboBoxColumn.Items.Add(schedules.Tables[0].Rows[j][0].ToString());
			}
			else
			{
				// Named schedules appear as "ID - Name", e.g. "12 - Night". ReturnDoorStatus
				// builds the same form and OKButton_Click parses it back, so all three must change
				// together.
				dataGridViewComboBoxColumn.Items.Add(schedules.Tables[0].Rows[j][1].ToString() + " - " + schedules.Tables[0].Rows[j][0]);
			}
		}
		dataGridView1.Columns.Add(dataGridViewComboBoxColumn);
		// Index 2 is the new drop-down, because it was added after the two existing columns.
		dataGridView1.Columns[2].AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
		// A new level starts with no access on any door.
		for (int k = 0; k < dataGridView1.Rows.Count; k++)
		{
			dataGridView1.Rows[k].Cells[2].Value = "Never";
		}
	}

	/// <summary>
	/// A name that is empty or only spaces is refused before any server call. Otherwise the trimmed
	/// name is saved, each door row is written, the change stamp is updated, a log entry is made,
	/// and the form closes with "OK".
	/// </summary>
	private void OKButton_Click(object sender, EventArgs e)
	{
		if (AccessLevelName.Text.Trim() == "")
		{
			MessageBox.Show("Please provide a name for this access level.");
			return;
		}
		ServerDataAccess serverDataAccess = new ServerDataAccess();
		// The level is created first; its new ID then keys one matrix row per door.
		string NewAccessLevelID = serverDataAccess.AddAccessLevelToDatabase(AccessLevelName.Text.Trim()).ToString();
		// When no doors exist, the loop does nothing and the level is created with no matrix rows.
		for (int i = 0; i < dataGridView1.Rows.Count; i++)
		{
			string doorID = dataGridView1.Rows[i].Cells[1].Value.ToString();
			string doorName = dataGridView1.Rows[i].Cells[0].Value.ToString();
			string scheduleID = dataGridView1.Rows[i].Cells[2].Value.ToString();
			// Both variables start as the full cell text, e.g. "12 - Night"; only named schedules
			// are split below.
			string scheduleName = dataGridView1.Rows[i].Cells[2].Value.ToString();
			// For "Always" or "Never", the same word is passed as both schedule ID and schedule
			// name.
			if (scheduleID == "Never" || scheduleID == "Always")
			{
				serverDataAccess.AddAccessLevelRowToMatrix(NewAccessLevelID, doorID, doorName, scheduleID, scheduleName);
				continue;
			}
			// The ID runs up to the first space, and the name starts 3 characters past it,
			// skipping " - ". For "12 - Night", spaceIndex is 2, giving ID "12" and name "Night".
			int spaceIndex = scheduleID.IndexOf(" ", StringComparison.Ordinal);
			scheduleID = scheduleID.Substring(0, spaceIndex).Trim();
			scheduleName = dataGridView1.Rows[i].Cells[2].Value.ToString();
			scheduleName = scheduleName.Substring(spaceIndex + 3).Trim();
			serverDataAccess.AddAccessLevelRowToMatrix(NewAccessLevelID, doorID, doorName, scheduleID, scheduleName);
		}
		// The change stamp is updated only after every door row has been added.
		serverDataAccess.DatabaseLastChangeStamp();
		serverDataAccess.Log("Card access level added: " + AccessLevelName.Text.TrimEnd(Array.Empty<char>()), "MESSAGE", 20, "", "", "", "", "", "", "", Environment.MachineName, "", Environment.MachineName, "", "", Global.AdminID);
		// ButtonPressed is set before Close, so a caller reading it after the dialog closes sees
		// "OK".
		ButtonPressed = "OK";
		Close();
	}

	private void AddAccessLevel_MouseMove(object sender, MouseEventArgs e)
	{
		Global.InactivityTimer = 0;
	}

	/// <summary>
	/// Handled set to true discards the keystroke, so the character never reaches the box. Every
	/// other key, including backspace, passes through.
	/// </summary>
	private void AccessLevelName_KeyPress(object sender, KeyPressEventArgs e)
	{
		// Code points 91 and 93 are '[' and ']'. Typing them into the name is blocked.
		if (Strings.AscW(e.KeyChar) == 91 | Strings.AscW(e.KeyChar) == 93)
		{
			e.Handled = true;
		}
		else
		{
			e.Handled = false;
		}
	}

	/// <summary>
	/// ButtonPressed becomes "CANCEL", and nothing is sent to the server.
	/// </summary>
	private void CancelButton_Click(object sender, EventArgs e)
	{
		ButtonPressed = "CANCEL";
		Close();
	}

	/// <summary>
	/// Overwrites every row, including ones the user already changed, with the "Always" item.
	/// </summary>
	private void Button1_Click(object sender, EventArgs e)
	{
		for (int i = 0; i < dataGridView1.Rows.Count; i++)
		{
			dataGridView1.Rows[i].Cells[2].Value = "Always";
		}
	}

	private void Button2_Click(object sender, EventArgs e)
	{
		for (int i = 0; i < dataGridView1.Rows.Count; i++)
		{
			dataGridView1.Rows[i].Cells[2].Value = "Never";
		}
	}

	/// <summary>
	/// The copy dialog is modal. The grid changes only when ActionState returns true, and the
	/// selected value is then used as the AccessLevelID to read.
	/// </summary>
	private void CopySettingsButton_Click(object sender, EventArgs e)
	{
		CopyAccessLevel copyAccessLevel = new CopyAccessLevel();
		copyAccessLevel.ShowDialog();
		if (copyAccessLevel.ActionState())
		{
			UpdateDoorsWithAnotherAccessLevel(copyAccessLevel.ReturnSelectedValue());
		}
	}

	/// <summary>
	/// Goes row by row using the hidden door ID, so one matrix query runs per door.
	/// </summary>
	private void UpdateDoorsWithAnotherAccessLevel(string accessLevel)
	{
		for (int i = 0; i < dataGridView1.Rows.Count; i++)
		{
			string doorID = dataGridView1.Rows[i].Cells[1].Value.ToString();
			// The match is on trimmed text. When the source level has no entry for a door, the
			// result is "", nothing matches, and the cell keeps its current value.
			string doorStatus = ReturnDoorStatus(accessLevel, doorID);
			DataGridViewComboBoxCell dataGridViewComboBoxCell = dataGridView1.Rows[i].Cells[2] as DataGridViewComboBoxCell;
			// The loop does not stop at a match. If two items share the same trimmed text, the
			// last one is assigned. For example, doorStatus "12 - Night" selects the item "12 -
			// Night".
			for (int j = 0; j < dataGridViewComboBoxCell.Items.Count; j++)
			{
				if (dataGridViewComboBoxCell.Items[j].ToString().Trim() == doorStatus.Trim())
				{
					dataGridView1.Rows[i].Cells[2].Value = dataGridViewComboBoxCell.Items[j].ToString();
				}
			}
		}
	}

	/// <summary>
	/// Returns text in the same shape as the drop-down items, either "Always", "Never" or "ID -
	/// Name". The first matrix row whose DoorID matches wins, and "" is returned when none matches.
	/// </summary>
	private string ReturnDoorStatus(string accessLevel, string DoorID)
	{
		ServerDataAccess serverDataAccess = new ServerDataAccess();
		// Single quotes are doubled so the ID stays inside the literal, and a null ID becomes an
		// empty one. The whole matrix for the level is read again on every call, once per door.
		DataSet dataSet = serverDataAccess.RetrieveCustomDataset("SELECT * FROM AccessLevelMatrix WHERE AccessLevelID='" + (accessLevel ?? "").Replace("'", "''") + "';", "AccessLevelMatrix");
		for (int i = 0; i < dataSet.Tables[0].Rows.Count; i++)
		{
			// IDs are compared as trimmed strings, so "7" and "07" do not match.
			if (DoorID.Trim() == dataSet.Tables[0].Rows[i]["DoorID"].ToString().Trim())
			{
				// The matrix stores the words "Always" or "Never" in ScheduleID in place of an ID,
				// so those are returned bare.
				if (dataSet.Tables[0].Rows[i]["ScheduleID"].ToString().Trim() == "Never" || dataSet.Tables[0].Rows[i]["ScheduleID"].ToString().Trim() == "Always")
				{
					return dataSet.Tables[0].Rows[i]["ScheduleID"].ToString().Trim();
				}
				return dataSet.Tables[0].Rows[i]["ScheduleID"].ToString().Trim() + " - " + dataSet.Tables[0].Rows[i]["ScheduleName"].ToString().Trim();
			}
		}
		return "";
	}

	/// <summary>
	/// Every data error shows a message box naming its context. Only a ConstraintException also
	/// sets error text on the row and cell, and the designer turns off the display of row and cell
	/// errors.
	/// </summary>
	private void DataGridView1_DataError(object sender, DataGridViewDataErrorEventArgs e)
	{
		MessageBox.Show("Error happened " + e.Context.ToString());
		if (e.Exception is ConstraintException)
		{
			DataGridView obj = (DataGridView)sender;
			obj.Rows[e.RowIndex].ErrorText = "An error.";
			obj.Rows[e.RowIndex].Cells[e.ColumnIndex].ErrorText = "An error.";
			e.ThrowException = false;
		}
	}
}
