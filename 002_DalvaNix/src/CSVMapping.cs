/*
 * Shows a dialog that loads a comma-delimited file, lists each of its columns beside a dropdown of
 * database fields, and imports every data row as a cardholder with up to ten cards. The caller
 * must call SetFilename before the form loads, because the Load handler parses the file named in
 * CSVFilename and keeps the result in CSVDataSetClass for the OK handler. OK runs ImportData,
 * which checks the mapping and then writes through ServerDataAccess. When ImportData returns true,
 * OK stamps the cardholder change time and closes the form. Mouse movement over the form resets
 * Global.InactivityTimer.
 */
using System;
using System.Data;
using System.Diagnostics;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.FileIO;
using Microsoft.VisualBasic.CompilerServices;
using System.Runtime.CompilerServices;

namespace DalvaNix
{

	/// <summary>
	/// The grid row order matches the CSV column order, so grid row i always describes CSV column
	/// i. ImportData relies on this to turn a mapping row into a column index.
	/// </summary>
	public class CSVMapping : System.Windows.Forms.Form
	{

		#region " Windows Form Designer generated code "

		[DebuggerNonUserCode()]
		public CSVMapping()
		{
			// These handlers are attached before InitializeComponent, but they only run once the
			// form is shown, after every control exists.
			Load += CSVImport_Load;
			MouseMove += CSVImport_MouseMove;
			// This call is required by the Windows Form Designer.
			InitializeComponent();
		}

		//Form overrides dispose to clean up the component list.
		[DebuggerNonUserCode()]
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		private System.Windows.Forms.DataGridView dataGridView1;
		private DataGridViewTextBoxColumn C1;
		private DataGridViewComboBoxColumn C2;
		private System.Windows.Forms.Button _OKButton;

		/// <summary>
		/// The setter moves the Click handler from the old button to the new one.
		/// InitializeComponent assigns the _OKButton field directly and adds the handler itself, so
		/// the setter is not involved at construction.
		/// </summary>
		internal System.Windows.Forms.Button OKButton
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _OKButton;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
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

		private System.Windows.Forms.ComboBox AccessLevelsCombo;
		private System.Windows.Forms.Label Label1;
		private System.Windows.Forms.Button _Cancel;

		/// <summary>
		/// This works the same way as OKButton: assigning the property moves CancelButton_Click to
		/// the new button instance.
		/// </summary>
		internal System.Windows.Forms.Button Cancel
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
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
		//Required by the Windows Form Designer
		private readonly System.ComponentModel.IContainer components;

		// NOTE: The following procedure is required by the Windows Form Designer
		// It can be modified using the Windows Form Designer.  
		// Do not modify it using the code editor.
		[System.Diagnostics.DebuggerStepThrough()]
		private void InitializeComponent()
		{
			System.Windows.Forms.DataGridViewCellStyle DataGridViewCellStyle9 = new System.Windows.Forms.DataGridViewCellStyle();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CSVMapping));
			this._OKButton = new System.Windows.Forms.Button();
			this._Cancel = new System.Windows.Forms.Button();
			this.AccessLevelsCombo = new System.Windows.Forms.ComboBox();
			this.Label1 = new System.Windows.Forms.Label();
			this.dataGridView1 = new System.Windows.Forms.DataGridView();
			this.C1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.C2 = new System.Windows.Forms.DataGridViewComboBoxColumn();
			((System.ComponentModel.ISupportInitialize)this.dataGridView1).BeginInit();
			this.SuspendLayout();
			// 
			// OKButton
			// 
			this._OKButton.Location = new System.Drawing.Point(486, 432);
			this._OKButton.Name = "_OKButton";
			this._OKButton.Size = new System.Drawing.Size(80, 24);
			this._OKButton.TabIndex = 11;
			this._OKButton.Text = "OK";
			this._OKButton.Click += OKButton_Click;
			// 
			// Cancel
			// 
			this._Cancel.Location = new System.Drawing.Point(400, 432);
			this._Cancel.Name = "_Cancel";
			this._Cancel.Size = new System.Drawing.Size(80, 24);
			this._Cancel.TabIndex = 233;
			this._Cancel.Text = "Cancel";
			this._Cancel.Click += CancelButton_Click;
			// 
			// AccessLevelsCombo
			// 
			this.AccessLevelsCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.AccessLevelsCombo.Location = new System.Drawing.Point(156, 405);
			this.AccessLevelsCombo.MaxDropDownItems = 20;
			this.AccessLevelsCombo.Name = "AccessLevelsCombo";
			this.AccessLevelsCombo.Size = new System.Drawing.Size(410, 21);
			this.AccessLevelsCombo.TabIndex = 236;
			// 
			// Label1
			// 
			this.Label1.ImageAlign = System.Drawing.ContentAlignment.TopLeft;
			this.Label1.Location = new System.Drawing.Point(12, 402);
			this.Label1.Name = "Label1";
			this.Label1.Size = new System.Drawing.Size(138, 24);
			this.Label1.TabIndex = 237;
			this.Label1.Text = "Add Cards to Access Level:";
			this.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// dataGridView1
			// 
			this.dataGridView1.AllowUserToAddRows = false;
			this.dataGridView1.AllowUserToDeleteRows = false;
			this.dataGridView1.AllowUserToResizeRows = false;
			this.dataGridView1.BackgroundColor = System.Drawing.SystemColors.Control;
			this.dataGridView1.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.Disable;
			this.dataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			this.dataGridView1.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] { this.C1, this.C2 });
			this.dataGridView1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter;
			this.dataGridView1.GridColor = System.Drawing.SystemColors.Control;
			this.dataGridView1.Location = new System.Drawing.Point(12, 12);
			this.dataGridView1.MultiSelect = false;
			this.dataGridView1.Name = "dataGridView1";
			this.dataGridView1.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.Single;
			this.dataGridView1.RowHeadersVisible = false;
			this.dataGridView1.ShowEditingIcon = false;
			this.dataGridView1.Size = new System.Drawing.Size(554, 387);
			this.dataGridView1.TabIndex = 238;
			// 
			// C1
			// 
			this.C1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None;
			this.C1.HeaderText = "CSV Import Data";
			this.C1.Name = "C1";
			this.C1.ReadOnly = true;
			this.C1.Width = 250;
			// 
			// C2
			// 
			this.C2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
			DataGridViewCellStyle9.NullValue = "[Not Imported]";
			this.C2.DefaultCellStyle = DataGridViewCellStyle9;
			this.C2.HeaderText = "Database Field";
			this.C2.Items.AddRange(new object[] { "[Not Imported]", "First Name", "Last Name", "Initial", "ID 1", "ID 2", "ID 3", "ID 4", "ID 5", "ID 6", "ID 7", "ID 8", "ID 9", "ID 10", "Address 1", "Address 2", "City", "State", "Country", "Zip", "Phone 1", "Phone 2", "Phone Cell", "Company", "Position", "Department", "Fax", "Email", "Web", "Data 1", "Data 2", "Data 3", "Data 4", "Data 5", "Data 6", "Data 7", "Data 8", "Data 9", "Data 10", "Data 11", "Data 12", "Data 13", "Data 14", "Notes" });
			this.C2.MaxDropDownItems = 25;
			this.C2.Name = "C2";
			this.C2.Resizable = System.Windows.Forms.DataGridViewTriState.True;
			this.C2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
			// 
			// CSVImport
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(578, 466);
			this.ControlBox = false;
			this.Controls.Add(this.dataGridView1);
			this.Controls.Add(this.Label1);
			this.Controls.Add(this.AccessLevelsCombo);
			this.Controls.Add(this._Cancel);
			this.Controls.Add(this._OKButton);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.Name = "CSVMapping";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "Import Data Mapping";
			((System.ComponentModel.ISupportInitialize)this.dataGridView1).EndInit();
			this.ResumeLayout(false);

		}

		#endregion
		/// <summary>
		/// SetFilename sets this field, and CSVImport_Load reads it, so it has to be set before the
		/// form is shown.
		/// </summary>
		private string CSVFilename;
		/// <summary>
		/// This is the parsed CSV table. It is filled once in Load and reused by OKButton_Click, so
		/// repeated OK presses import the same table.
		/// </summary>
		private DataTable CSVDataSetClass;

		public void SetFilename(string filename)
		{
			CSVFilename = filename;
		}

		/// <summary>
		/// The access-level combo is filled before the file is parsed. A table with no columns
		/// means no line ever parsed, so there is nothing to map and the form closes at once.
		/// </summary>
		private void CSVImport_Load(object sender, System.EventArgs e)
		{
			Global.InactivityTimer = 0;
			PopulateAccessLevelsCombo();
			CSVDataSetClass = BuildCSVDataset(CSVFilename);

			if (CSVDataSetClass.Columns.Count != 0)
			{
				PopulateMappingTable(CSVDataSetClass);
			}
			else
			{
				Close();
			}
		}

		/// <summary>
		/// The import runs on the UI thread, so the controls are disabled to block a second click
		/// or a level change while it works. They are re-enabled whatever the result. Only a true
		/// return stamps the change and closes the form.
		/// </summary>
		private void OKButton_Click(object sender, System.EventArgs e)
		{
			OKButton.Enabled = false;
			Cancel.Enabled = false;
			AccessLevelsCombo.Enabled = false;
			bool rtn = ImportData(CSVDataSetClass);
			OKButton.Enabled = true;
			Cancel.Enabled = true;
			AccessLevelsCombo.Enabled = true;
			if (rtn)
			{
				// This records that the cardholder data changed, and it is reached only after
				// ImportData returns true.
				var serverData = new ServerDataAccess();
				serverData.CardholdersLastChangeStamp();
				Close();
			}
		}

		private void CSVImport_MouseMove(object sender, MouseEventArgs e)
		{
			Global.InactivityTimer = 0;
		}

		private void CancelButton_Click(object sender, System.EventArgs e)
		{
			Close();
		}

		/// <summary>
		/// Entry 0 is "No Access" and is selected by default. Every other entry is formatted as "ID
		/// - Name", and ImportData later takes the text before the first space as the level ID. Any
		/// exception is swallowed. If the query throws before Clear runs, the combo keeps whatever
		/// it already held.
		/// </summary>
		private void PopulateAccessLevelsCombo()
		{
			const string SQLQuery = "SELECT * FROM AccessLevels ORDER BY AccessLevelName";

			try
			{
				var serverData = new ServerDataAccess();
				DataSet dbDataSet = serverData.RetrieveCustomDataset(SQLQuery, "AccessLevels");

				AccessLevelsCombo.Items.Clear();
				AccessLevelsCombo.Items.Add("No Access");
				AccessLevelsCombo.SelectedIndex = 0;

				for (var x = 0; x <= dbDataSet.Tables["AccessLevels"].Rows.Count - 1; x++)
				{
					// TrimEnd with an empty array trims trailing white space, so a padded name
					// like "Lobby   " becomes "Lobby" before the ID is prefixed, giving "7 -
					// Lobby".
					string str1 = Convert.ToString(dbDataSet.Tables["AccessLevels"].Rows[x]["AccessLevelName"]).TrimEnd(Array.Empty<char>());
					str1 = Convert.ToString(dbDataSet.Tables["AccessLevels"].Rows[x]["ID"]) + " - " + str1;
					AccessLevelsCombo.Items.Add(str1);
				}
			}
			catch (Exception)
			{
			}
		}

		/// <summary>
		/// This adds one row per CSV column, holding that column's header text. A second pass sets
		/// every dropdown to "[Not Imported]", so an untouched row counts as unmapped in
		/// ImportData.
		/// </summary>
		private void PopulateMappingTable(DataTable CSVDataTable)
		{
			try
			{
				// Populate the CSV column names
				for (int col = 0; col < CSVDataTable.Columns.Count; col++)
				{
					dataGridView1.Rows.Add(new object[] { CSVDataTable.Columns[col].ColumnName });
				}

				// Populate default combobox fields
				for (int r = 0; r < dataGridView1.Rows.Count; r++)
				{
					dataGridView1.Rows[r].Cells[1].Value = "[Not Imported]";
				}
			}
			catch
			{
			}
		}

		/// <summary>
		/// The first line that parses gives the column names, and its field count becomes ncols.
		/// Each later line is cut or padded to ncols fields before it is loaded. A line that raises
		/// MalformedLineException is skipped. If the header line itself is malformed, the next good
		/// line becomes the header. A duplicate header name makes Columns.Add throw, and that
		/// exception is not caught here.
		/// </summary>
		private DataTable BuildCSVDataset(string filename)
		{
			var fileData = new DataTable("Data");
			using (var csvUtil = new TextFieldParser(filename))
			{
				int ncols = 0;
				bool firstrow = false;

				csvUtil.TextFieldType = FieldType.Delimited;
				csvUtil.SetDelimiters(new string[] { "," });

				while (!csvUtil.EndOfData)
				{
					try
					{
						var data = csvUtil.ReadFields();
						if (!firstrow)
						{
							ncols = data.Length;

							// Create the columns according to the first row
							for (int i = 0; i < data.Length; i++)
								fileData.Columns.Add(data[i]);

							firstrow = true;
						}
						else
						{
							// Adjust columns of row if necessary

							// Move to smaller size?
							if (data.Length > ncols)
							{
								// Extra fields are dropped. For example, with ncols = 3 the line
								// "a,b,c,d" is stored as a, b, c.
								string[] t = new string[ncols];
								for (int i = 0; i < ncols; i++)
									t[i] = (string)data[i];

								data = new string[ncols];
								t.CopyTo(data, 0);
							}

							// Move to larger size?
							if (data.Length < ncols)
							{
								// A short line is padded at the end. For example, with ncols = 3
								// the line "a" becomes a, null, null, and the missing trailing
								// fields stay null.
								string[] t = new string[ncols];
								for (int i = 0; i < data.Length; i++)
									t[i] = (string)data[i];

								data = new string[ncols];
								t.CopyTo(data, 0);
							}

							// Add the new array to the table
							fileData.LoadDataRow(data, true);
						}
					}
					catch (Microsoft.VisualBasic.FileIO.MalformedLineException)
					{
					}
				}

				return fileData;
			}
		}

		/// <summary>
		/// This checks the grid mapping, then inserts one cardholder per CSV row and adds a card
		/// for each mapped ID column that is not blank. A false return keeps the dialog open so the
		/// mapping can be corrected. A true return, which also follows the empty-data message, the
		/// blank-last-name message and the exception handler, lets OKButton_Click stamp the change
		/// and close.
		/// </summary>
		private bool ImportData(DataTable CSVDataTable)
		{
			var serverData = new ServerDataAccess();
			try
			{
				int numrows = CSVDataTable.Rows.Count;
				int numcols = CSVDataTable.Columns.Count;

				// The non-short-circuit | evaluates both comparisons. Either count being zero ends
				// the import before any write.
				if (numrows == 0 | numcols == 0)
				{
					Interaction.MsgBox("There is no data in this spreadsheet.  Please select the sheet with the data to be imported.", MsgBoxStyle.OkOnly);
					return true;
				}

				// First ensure no duplicate values are assigned
				for (int i = 0; i < (dataGridView1.Rows.Count - 1); i++)
				{
					string a = "[Not Imported]";
					if (dataGridView1.Rows[i].Cells[1].Value != null)
						a = dataGridView1.Rows[i].Cells[1].Value.ToString().Trim();
					for (int y = i + 1; y < dataGridView1.Rows.Count; y++)
					{
						string b = "[Not Imported]";
						if (dataGridView1.Rows[y].Cells[1].Value != null)
							b = dataGridView1.Rows[y].Cells[1].Value.ToString().Trim();
						if (b != "[Not Imported]")
						{
							if (b == a)
							{
								Interaction.MsgBox("There are duplicate fields selected.  Please check your field mapping and make sure that they are unique.", MsgBoxStyle.Critical);
								return false;
							}
						}
					}
				}

				// Determine if there is at least one mapped field
				bool blnNoImport = true;
				// At least one row must map to something other than "[Not Imported]", or the
				// method returns false.
				for (int i = 0; i < dataGridView1.Rows.Count; i++)
				{
					string v = "[Not Imported]";
					if (dataGridView1.Rows[i].Cells[1].Value != null)
						v = dataGridView1.Rows[i].Cells[1].Value.ToString().Trim();
					if (v != "[Not Imported]")
					{
						blnNoImport = false;
					}
				}
				if (blnNoImport)
				{
					MessageBox.Show("There were no fields selected for importation. Please select fields for import mapping.");
					return false;
				}

				// Determine if there is the required last name mapped field
				blnNoImport = true;
				// "Last Name" is the only required mapping. Because duplicates were already
				// rejected, at most one row can carry it.
				for (int i = 0; i < dataGridView1.Rows.Count; i++)
				{
					string c = "[Not Imported]";
					if (dataGridView1.Rows[i].Cells[1].Value != null)
						c = dataGridView1.Rows[i].Cells[1].Value.ToString().Trim();
					if (c == "Last Name")
					{
						blnNoImport = false;
					}
				}
				if (blnNoImport)
				{
					MessageBox.Show("At least one field must be a Last Name field. A last name is the only field that is required.");
					return false;
				}

				// Get mapped fields
				// Default indexes
				int[] IDIndex = new int[10];
				// Only mapped fields are read from the data.
				bool[] IDMapped = new bool[10];
				for (int i = 0; i < 10; i++)
				{
					IDIndex[i] = 0;
					IDMapped[i] = false;
				}

				bool LNMapped = false;
				int LNIndex = 0;
				bool FNMapped = false;
				int FNIndex = 0;
				bool InitMapped = false;
				int InitIndex = 0;
				bool AD1Mapped = false;
				int AD1Index = 0;
				bool AD2Mapped = false;
				int AD2Index = 0;
				bool CityMapped = false;
				int CityIndex = 0;
				bool StateMapped = false;
				int StateIndex = 0;
				bool CtryMapped = false;
				int CtryIndex = 0;
				bool ZipMapped = false;
				int ZipIndex = 0;
				bool P1Mapped = false;
				int P1Index = 0;
				bool P2Mapped = false;
				int P2Index = 0;
				bool P3Mapped = false;
				int P3Index = 0;
				bool CmpMapped = false;
				int CmpIndex = 0;
				bool PosMapped = false;
				int PosIndex = 0;
				bool DeptMapped = false;
				int DeptIndex = 0;
				bool FaxMapped = false;
				int FaxIndex = 0;
				bool EmMapped = false;
				int EmIndex = 0;
				bool WebMapped = false;
				int WebIndex = 0;
				bool Data1Mapped = false;
				int Data1Index = 0;
				bool Data2Mapped = false;
				int Data2Index = 0;
				bool Data3Mapped = false;
				int Data3Index = 0;
				bool Data4Mapped = false;
				int Data4Index = 0;
				bool Data5Mapped = false;
				int Data5Index = 0;
				bool Data6Mapped = false;
				int Data6Index = 0;
				bool Data7Mapped = false;
				int Data7Index = 0;
				bool Data8Mapped = false;
				int Data8Index = 0;
				bool Data9Mapped = false;
				int Data9Index = 0;
				bool Data10Mapped = false;
				int Data10Index = 0;
				bool Data11Mapped = false;
				int Data11Index = 0;
				bool Data12Mapped = false;
				int Data12Index = 0;
				bool Data13Mapped = false;
				int Data13Index = 0;
				bool Data14Mapped = false;
				int Data14Index = 0;
				bool NotesMapped = false;
				int NotesIndex = 0;

				// Each grid row index is also its CSV column index. "[Not Imported]" matches no
				// case, so unmapped columns are skipped and their index and flag keep their
				// defaults.
				for (int i = 0; i < dataGridView1.Rows.Count; i++)
				{
					string x = "[Not Imported]";
					if (dataGridView1.Rows[i].Cells[1].Value != null)
						x = dataGridView1.Rows[i].Cells[1].Value.ToString().Trim();
					switch (x ?? "")
					{
						case "Last Name":
							{
								LNIndex = i;
								LNMapped = true;
								break;
							}

						case "ID 1":
							{
								IDIndex[0] = i;
								IDMapped[0] = true;
								break;
							}

						case "ID 2":
							{
								IDIndex[1] = i;
								IDMapped[1] = true;
								break;
							}

						case "ID 3":
							{
								IDIndex[2] = i;
								IDMapped[2] = true;
								break;
							}

						case "ID 4":
							{
								IDIndex[3] = i;
								IDMapped[3] = true;
								break;
							}

						case "ID 5":
							{
								IDIndex[4] = i;
								IDMapped[4] = true;
								break;
							}

						case "ID 6":
							{
								IDIndex[5] = i;
								IDMapped[5] = true;
								break;
							}

						case "ID 7":
							{
								IDIndex[6] = i;
								IDMapped[6] = true;
								break;
							}

						case "ID 8":
							{
								IDIndex[7] = i;
								IDMapped[7] = true;
								break;
							}

						case "ID 9":
							{
								IDIndex[8] = i;
								IDMapped[8] = true;
								break;
							}

						case "ID 10":
							{
								IDIndex[9] = i;
								IDMapped[9] = true;
								break;
							}

						case "First Name":
							{
								FNIndex = i;
								FNMapped = true;
								break;
							}

						case "Initial":
							{
								InitIndex = i;
								InitMapped = true;
								break;
							}

						case "Address 1":
							{
								AD1Index = i;
								AD1Mapped = true;
								break;
							}

						case "Address 2":
							{
								AD2Index = i;
								AD2Mapped = true;
								break;
							}

						case "City":
							{
								CityIndex = i;
								CityMapped = true;
								break;
							}

						case "State":
							{
								StateIndex = i;
								StateMapped = true;
								break;
							}

						case "Country":
							{
								CtryIndex = i;
								CtryMapped = true;
								break;
							}

						case "Zip":
							{
								ZipIndex = i;
								ZipMapped = true;
								break;
							}

						case "Phone 1":
							{
								P1Index = i;
								P1Mapped = true;
								break;
							}

						case "Phone 2":
							{
								P2Index = i;
								P2Mapped = true;
								break;
							}

						case "Phone Cell":
							{
								P3Index = i;
								P3Mapped = true;
								break;
							}

						case "Company":
							{
								CmpIndex = i;
								CmpMapped = true;
								break;
							}

						case "Position":
							{
								PosIndex = i;
								PosMapped = true;
								break;
							}

						case "Department":
							{
								DeptIndex = i;
								DeptMapped = true;
								break;
							}

						case "Fax":
							{
								FaxIndex = i;
								FaxMapped = true;
								break;
							}

						case "Email":
							{
								EmIndex = i;
								EmMapped = true;
								break;
							}

						case "Web":
							{
								WebIndex = i;
								WebMapped = true;
								break;
							}

						case "Data 1":
							{
								Data1Index = i;
								Data1Mapped = true;
								break;
							}

						case "Data 2":
							{
								Data2Index = i;
								Data2Mapped = true;
								break;
							}

						case "Data 3":
							{
								Data3Index = i;
								Data3Mapped = true;
								break;
							}

						case "Data 4":
							{
								Data4Index = i;
								Data4Mapped = true;
								break;
							}

						case "Data 5":
							{
								Data5Index = i;
								Data5Mapped = true;
								break;
							}

						case "Data 6":
							{
								Data6Index = i;
								Data6Mapped = true;
								break;
							}

						case "Data 7":
							{
								Data7Index = i;
								Data7Mapped = true;
								break;
							}

						case "Data 8":
							{
								Data8Index = i;
								Data8Mapped = true;
								break;
							}

						case "Data 9":
							{
								Data9Index = i;
								Data9Mapped = true;
								break;
							}

						case "Data 10":
							{
								Data10Index = i;
								Data10Mapped = true;
								break;
							}

						case "Data 11":
							{
								Data11Index = i;
								Data11Mapped = true;
								break;
							}

						case "Data 12":
							{
								Data12Index = i;
								Data12Mapped = true;
								break;
							}

						case "Data 13":
							{
								Data13Index = i;
								Data13Mapped = true;
								break;
							}

						case "Data 14":
							{
								Data14Index = i;
								Data14Mapped = true;
								break;
							}

						case "Notes":
							{
								NotesIndex = i;
								NotesMapped = true;
								break;
							}
					}
				}

				// Get cell data - Initialize to blank
				string LN = "";
				string FN = "";
				string Init = "";
				string AD1 = "";
				string AD2 = "";
				string City = "";
				string State = "";
				string Ctry = "";
				string Zip = "";
				string P1 = "";
				string P2 = "";
				string P3 = "";
				string Cmp = "";
				string Pos = "";
				string Dprt = "";
				string Fax = "";
				string Em = "";
				string Web = "";
				string Data1 = "";
				string Data2 = "";
				string Data3 = "";
				string Data4 = "";
				string Data5 = "";
				string Data6 = "";
				string Data7 = "";
				string Data8 = "";
				string Data9 = "";
				string Data10 = "";
				string Data11 = "";
				string Data12 = "";
				string Data13 = "";
				string Data14 = "";
				string Notes = "";

				// Ensure there are no blank LN entries
				for (var y = 0; y <= numrows - 1; y++)
				{
					if (string.IsNullOrEmpty(CSVDataTable.Rows[y][LNIndex].ToString().Trim()))
					{
						Interaction.MsgBox("There are some entries for Last Name in the data that are blank.  Please complete this blank data in the spreadsheet before importing.", MsgBoxStyle.Critical);
						return true;
					}
				}

				// The duplicate prompt appears at most once per import. Answering Yes sets
				// UpdateCard for the retry and for every later AddCard call. Answering No leaves
				// it false, so later duplicates are not written and no further prompt appears.
				var FirstDuplicate = true;
				bool UpdateCard = false;
				// This array is reused across rows, and only the mapped slots are filled. Unmapped
				// slots stay null, but the IDMapped test at the card loop short-circuits before
				// Trim is reached.
				string[] IDCards = new string[10];
				for (var r = 0; r < numrows; r++)
				{
					if (LNMapped)
						LN = CSVDataTable.Rows[r][LNIndex].ToString();
					if (FNMapped)
						FN = CSVDataTable.Rows[r][FNIndex].ToString();
					if (InitMapped)
						Init = CSVDataTable.Rows[r][InitIndex].ToString();
					if (AD1Mapped)
						AD1 = CSVDataTable.Rows[r][AD1Index].ToString();
					if (AD2Mapped)
						AD2 = CSVDataTable.Rows[r][AD2Index].ToString();
					if (CityMapped)
						City = CSVDataTable.Rows[r][CityIndex].ToString();
					if (StateMapped)
						State = CSVDataTable.Rows[r][StateIndex].ToString();
					if (CtryMapped)
						Ctry = CSVDataTable.Rows[r][CtryIndex].ToString();
					if (ZipMapped)
						Zip = CSVDataTable.Rows[r][ZipIndex].ToString();
					if (P1Mapped)
						P1 = CSVDataTable.Rows[r][P1Index].ToString();
					if (P2Mapped)
						P2 = CSVDataTable.Rows[r][P2Index].ToString();
					if (P3Mapped)
						P3 = CSVDataTable.Rows[r][P3Index].ToString();
					if (CmpMapped)
						Cmp = CSVDataTable.Rows[r][CmpIndex].ToString();
					if (PosMapped)
						Pos = CSVDataTable.Rows[r][PosIndex].ToString();
					if (DeptMapped)
						Dprt = CSVDataTable.Rows[r][DeptIndex].ToString();
					if (FaxMapped)
						Fax = CSVDataTable.Rows[r][FaxIndex].ToString();
					if (EmMapped)
						Em = CSVDataTable.Rows[r][EmIndex].ToString();
					if (WebMapped)
						Web = CSVDataTable.Rows[r][WebIndex].ToString();
					if (Data1Mapped)
						Data1 = CSVDataTable.Rows[r][Data1Index].ToString();
					if (Data2Mapped)
						Data2 = CSVDataTable.Rows[r][Data2Index].ToString();
					if (Data3Mapped)
						Data3 = CSVDataTable.Rows[r][Data3Index].ToString();
					if (Data4Mapped)
						Data4 = CSVDataTable.Rows[r][Data4Index].ToString();
					if (Data5Mapped)
						Data5 = CSVDataTable.Rows[r][Data5Index].ToString();
					if (Data6Mapped)
						Data6 = CSVDataTable.Rows[r][Data6Index].ToString();
					if (Data7Mapped)
						Data7 = CSVDataTable.Rows[r][Data7Index].ToString();
					if (Data8Mapped)
						Data8 = CSVDataTable.Rows[r][Data8Index].ToString();
					if (Data9Mapped)
						Data9 = CSVDataTable.Rows[r][Data9Index].ToString();
					if (Data10Mapped)
						Data10 = CSVDataTable.Rows[r][Data10Index].ToString();
					if (Data11Mapped)
						Data11 = CSVDataTable.Rows[r][Data11Index].ToString();
					if (Data12Mapped)
						Data12 = CSVDataTable.Rows[r][Data12Index].ToString();
					if (Data13Mapped)
						Data13 = CSVDataTable.Rows[r][Data13Index].ToString();
					if (Data14Mapped)
						Data14 = CSVDataTable.Rows[r][Data14Index].ToString();
					if (NotesMapped)
						Notes = CSVDataTable.Rows[r][NotesIndex].ToString();

					// Add the record.  This routine returns a long which is used to build the new card records
					long CardholderRecNum = serverData.AddCardholderToDatabase(FN, LN, Init, AD1, AD2, City, State, Ctry, 
						Zip, P1, P2, P3, Cmp, Pos, Dprt, Fax, Em, Web, Data1, Data2, Data3, Data4, Data5, Data6, 
						Data7, Data8, Data9, Data10, Data11, Data12, Data13, Data14, Notes, false, "", new byte[] { });

					// Now add any corresponding card records
					for (int i = 0; i < 10; i++)
					{
						if (IDMapped[i])
							IDCards[i] = CSVDataTable.Rows[r][IDIndex[i]].ToString();
					}

					// Determine Access Level
					for (var IDCnt = 0; IDCnt <= 9; IDCnt++)
					{
						// A mapped ID column with a blank cell adds no card for this row.
						if (IDMapped[IDCnt] && IDCards[IDCnt].Trim() != "")
						{
							// The selected combo text becomes the level ID. "No Access" maps to
							// "NA". Any other entry keeps the text before its first space, so "7 -
							// Lobby" yields "7".
							string AccessLevelID = AccessLevelsCombo.Text;
							if (AccessLevelID == "No Access")
							{
								AccessLevelID = "NA";
							}
							else
							{
								int SpaceDashLocator = AccessLevelID.IndexOf(" ", StringComparison.Ordinal);
								AccessLevelID = AccessLevelID.Substring(0, SpaceDashLocator).TrimEnd(Array.Empty<char>());
							}

							// A false result from AddCard is treated as a duplicate card. On the
							// first one, the user chooses whether to retry with UpdateCard set to
							// true.
							if (serverData.AddCard(IDCards[IDCnt].Trim(), CardholderRecNum.ToString(), AccessLevelID, "Active", UpdateCard) == false)
							{
								if (FirstDuplicate == true)
								{
									var DialogResult = Interaction.MsgBox("One or more cards has been found as a duplicate.  Would you like to overwrite current entries with these new ones?", MsgBoxStyle.YesNo, "Duplicate found in Excel entry!");
									if (DialogResult == MsgBoxResult.Yes)
									{
										UpdateCard = true;
										serverData.AddCard(IDCards[IDCnt], CardholderRecNum.ToString(), AccessLevelID, "Active", UpdateCard);
									}
									FirstDuplicate = false;
								}
							}
						}
					}

				}

				// This is reached only after every row has been processed, and the caller then
				// closes the form.
				Interaction.MsgBox("Data Import Complete.", MsgBoxStyle.Information);
				return true;
			}
			catch (Exception ex)
			{
				// Rows inserted before the exception stay in the database. After both messages the
				// method returns true, so the form closes as it does after a full import.
				Interaction.MsgBox("There was a problem parsing the spreadsheet.  Please review your spreadsheet data.", MsgBoxStyle.OkOnly);
				Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly);
				return true;
			}
		}

		/// <summary>
		/// This resets the shared inactivity counter, as the form's MouseMove handler does.
		/// </summary>
		private void DataGrid1_MouseMove(object sender, MouseEventArgs e)
		{
			Global.InactivityTimer = 0;

		}

	}

}
