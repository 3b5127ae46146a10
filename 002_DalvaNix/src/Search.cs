/*
 * A search dialog that lets the user pick one cardholder by matching a chosen field against
 * cardholder or card records, and hands back that cardholder's ID. Loading the form fills the
 * field list, and each change of the selected field reconfigures the input controls. The Search
 * button then fetches rows through ServerDataAccess, filters them in memory and lists each match
 * as "ID - Lastname, Firstname". Double-clicking a result or pressing Select copies the text
 * before the first space into IDFound and closes the form. The field list order and the two index
 * switches must stay aligned, because every branch is chosen by index alone.
 */
namespace DalvaNix
{
	using Microsoft.VisualBasic;
	using Microsoft.VisualBasic.CompilerServices;
	using System;
	using System.ComponentModel;
	using System.Data;
	using System.Diagnostics;
	using System.Drawing;
	using System.Runtime.CompilerServices;
	using System.Windows.Forms;

	/// <summary>
	/// Form subclass whose behaviour is driven entirely by its event handlers. Its only outward
	/// result is the public IDFound field, which is set just before the form closes on a selection.
	/// </summary>
	[DesignerGenerated()]
	public class Search
		: Form
	{
		/// <summary>
		/// Holds the cardholder ID the user picked, taken from the text before the first space of
		/// the chosen result line. Within this class only OKButton_Click and Results_DoubleClick
		/// assign it, each just before Close. Cancel leaves it untouched, so on a fresh instance it
		/// stays null when the dialog is dismissed without a pick.
		/// </summary>
		public string IDFound;
		/// <summary>
		/// SearchCombo_SelectedIndexChanged sets this to true only for the PIN field (index 39) and
		/// to false for every other field. SearchSpec_KeyPress reads it to decide whether to reject
		/// keys that are not digits.
		/// </summary>
		private bool NumbersOnly;

		/// <summary>
		/// Subscribes to Load before the controls are built. The Load handler does not run until
		/// the form is first shown, and by then InitializeComponent has created SearchCombo and
		/// every other control the handler touches.
		/// </summary>
		public Search()
		{
			// Search_Load depends on the controls created by the next call, which is safe because
			// Load is raised only at first display, never during construction.
			Load += new EventHandler(Search_Load);
			InitializeComponent();
		}

		// Form overrides dispose to clean up the component list.
		protected override void Dispose(bool disposing)
		{
			// components is the designer container, and the null test skips disposing it when no
			// container was created. When disposing is false the call comes from finalization, and
			// managed objects must not be touched then.
			if (disposing && components != null)
			{
				components.Dispose();
			}
			// The base Form disposal releases the child controls added to Controls, including the
			// buttons, list and inputs held in the fields of this class.
			base.Dispose(disposing);
		}

		/// <summary>
		/// Backing field for OKButton. InitializeComponent assigns it directly and hooks Click
		/// itself, bypassing the property setter, so the handler is attached exactly once at
		/// construction.
		/// </summary>
		private Button _OKButton;

		/// <summary>
		/// Every wrapped control follows this pattern. The setter detaches the handler from the old
		/// control and attaches it to the new one, so swapping the control never leaves a handler
		/// on a stale instance or attaches it twice. Synchronized makes both accessors lock on this
		/// form instance.
		/// </summary>
		internal Button OKButton
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _OKButton;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				// Detaching first stops the outgoing button from raising OKButton_Click on this
				// form after it has been replaced.
				if (_OKButton != null)
				{
					_OKButton.Click -= OKButton_Click;
				}

				_OKButton = value;
				// Assigning null leaves the property empty with no handler attached, because both
				// the detach and attach steps are guarded.
				if (_OKButton != null)
				{
					_OKButton.Click += OKButton_Click;
				}
			}
		}

		private Label Label1;
		private Label Label2;
		/// <summary>
		/// Backing field for the button that runs SearchButton_Click. The form's AcceptButton
		/// refers to this instance, so pressing Enter in the form's inputs triggers the search.
		/// </summary>
		private Button _SearchButton;

		/// <summary>
		/// Assigning through this setter moves the SearchButton_Click subscription from the
		/// previous button to the new one.
		/// </summary>
		internal Button SearchButton
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _SearchButton;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_SearchButton != null)
				{
					_SearchButton.Click -= SearchButton_Click;
				}

				_SearchButton = value;
				if (_SearchButton != null)
				{
					_SearchButton.Click += SearchButton_Click;
				}
			}
		}

		/// <summary>
		/// Drop-down list of searchable fields. Its SelectedIndex, not its text, chooses both the
		/// input layout in SearchCombo_SelectedIndexChanged and the query branch in
		/// SearchButton_Click.
		/// </summary>
		private ComboBox _SearchCombo;

		/// <summary>
		/// SelectedIndexChanged is the only event wired here. It also fires when code sets
		/// SelectedIndex, as PopulateSearchCombo does at the end of loading.
		/// </summary>
		internal ComboBox SearchCombo
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _SearchCombo;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_SearchCombo != null)
				{
					_SearchCombo.SelectedIndexChanged -= SearchCombo_SelectedIndexChanged;
				}

				_SearchCombo = value;
				if (_SearchCombo != null)
				{
					_SearchCombo.SelectedIndexChanged += SearchCombo_SelectedIndexChanged;
				}
			}
		}

		/// <summary>
		/// List of match lines in the form "ID - Lastname, Firstname". The leading ID token is what
		/// both selection handlers and the duplicate checks in SearchButton_Click parse back out,
		/// so the line format must keep the ID first, followed by a space.
		/// </summary>
		private ListBox _Results;

		/// <summary>
		/// DoubleClick on the list is routed through this setter to Results_DoubleClick, which
		/// selects and closes just as the Select button does.
		/// </summary>
		internal ListBox Results
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _Results;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_Results != null)
				{
					_Results.DoubleClick -= Results_DoubleClick;
				}

				_Results = value;
				if (_Results != null)
				{
					_Results.DoubleClick += Results_DoubleClick;
				}
			}
		}

		/// <summary>
		/// SearchButton_Click reads this to choose between whole-value comparison and substring
		/// comparison. The field handler resets its checked, enabled and visible state every time a
		/// field is selected.
		/// </summary>
		private CheckBox ExactMatch;
		/// <summary>
		/// Free-text input for most fields. Its Visible state also decides whether an empty entry
		/// blocks the search.
		/// </summary>
		private TextBox _SearchSpec;

		/// <summary>
		/// KeyPress is routed through this property to SearchSpec_KeyPress, the digit filter that
		/// acts only while NumbersOnly is set.
		/// </summary>
		internal TextBox SearchSpec
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return _SearchSpec;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (_SearchSpec != null)
				{
					_SearchSpec.KeyPress -= SearchSpec_KeyPress;
				}

				_SearchSpec = value;
				if (_SearchSpec != null)
				{
					_SearchSpec.KeyPress += SearchSpec_KeyPress;
				}
			}
		}

		/// <summary>
		/// Alternate input shown in place of SearchSpec for the Access Level and Status fields. It
		/// shares SearchSpec's location and width, and its item list is rebuilt each time one of
		/// those fields is chosen.
		/// </summary>
		private ComboBox SearchSpecCombo;
		/// <summary>
		/// Date input for the ActivationDate field, placed at the same position as SearchSpec. Only
		/// the ActivationDate branch reads it, and only its Value.
		/// </summary>
		private DateTimePicker SearchDateTime;
		/// <summary>
		/// Backing field for the button wired to CancelButton_Click. The form's ControlBox is off,
		/// so this button and Select are the form's own ways to close the dialog.
		/// </summary>
		private Button _Cancel;

		/// <summary>
		/// The setter keeps CancelButton_Click attached to exactly one button instance, following
		/// the same detach-then-attach pattern as the other wrapped controls.
		/// </summary>
		internal Button Cancel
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

		// Required by the Windows Form Designer
		private System.ComponentModel.IContainer components;

		// NOTE: The following procedure is required by the Windows Form Designer
		// It can be modified using the Windows Form Designer.  
		// Do not modify it using the code editor.
		[DebuggerStepThrough()]
		private void InitializeComponent()
		{
			_OKButton = new Button();
			_OKButton.Click += OKButton_Click;
			_Cancel = new Button();
			_Cancel.Click += CancelButton_Click;
			Label1 = new Label();
			_SearchCombo = new ComboBox();
			_SearchCombo.SelectedIndexChanged += SearchCombo_SelectedIndexChanged;
			Label2 = new Label();
			_SearchSpec = new TextBox();
			_SearchSpec.KeyPress += SearchSpec_KeyPress;
			_Results = new ListBox();
			_Results.DoubleClick += Results_DoubleClick;
			_SearchButton = new Button();
			_SearchButton.Click += SearchButton_Click;
			ExactMatch = new CheckBox();
			SearchSpecCombo = new ComboBox();
			SearchDateTime = new DateTimePicker();
			SuspendLayout();
			//
			//OKButton
			//
			_OKButton.Enabled = false;
			_OKButton.Location = new Point(472, 360);
			_OKButton.Name = "_OKButton";
			_OKButton.Size = new Size(80, 24);
			_OKButton.TabIndex = 5;
			_OKButton.Text = "Select";
			//
			//Cancel
			//
			_Cancel.Location = new Point(384, 360);
			_Cancel.Name = "_Cancel";
			_Cancel.Size = new Size(80, 24);
			_Cancel.TabIndex = 6;
			_Cancel.Text = "Cancel";
			//
			//Label1
			//
			Label1.Location = new Point(16, 16);
			Label1.Name = "Label1";
			Label1.Size = new Size(50, 24);
			Label1.TabIndex = 246;
			Label1.Text = "Field:";
			Label1.TextAlign = ContentAlignment.MiddleRight;
			//
			//SearchCombo
			//
			_SearchCombo.AutoCompleteMode = AutoCompleteMode.SuggestAppend;
			_SearchCombo.AutoCompleteSource = AutoCompleteSource.ListItems;
			_SearchCombo.DropDownStyle = ComboBoxStyle.DropDownList;
			_SearchCombo.ItemHeight = 13;
			_SearchCombo.Location = new Point(72, 16);
			_SearchCombo.MaxDropDownItems = 25;
			_SearchCombo.Name = "_SearchCombo";
			_SearchCombo.Size = new Size(272, 21);
			_SearchCombo.TabIndex = 8;
			//
			//Label2
			//
			Label2.Location = new Point(8, 56);
			Label2.Name = "Label2";
			Label2.Size = new Size(58, 20);
			Label2.TabIndex = 248;
			Label2.Text = "Look for:";
			Label2.TextAlign = ContentAlignment.MiddleRight;
			//
			//SearchSpec
			//
			_SearchSpec.Location = new Point(72, 56);
			_SearchSpec.Name = "_SearchSpec";
			_SearchSpec.Size = new Size(384, 20);
			_SearchSpec.TabIndex = 249;
			//
			//Results
			//
			_Results.Location = new Point(8, 96);
			_Results.Name = "_Results";
			_Results.Size = new Size(544, 251);
			_Results.TabIndex = 4;
			//
			//SearchButton
			//
			_SearchButton.Location = new Point(472, 56);
			_SearchButton.Name = "_SearchButton";
			_SearchButton.Size = new Size(80, 24);
			_SearchButton.TabIndex = 3;
			_SearchButton.Text = "Search";
			//
			//ExactMatch
			//
			ExactMatch.Checked = true;
			ExactMatch.CheckState = CheckState.Checked;
			ExactMatch.Location = new Point(352, 16);
			ExactMatch.Name = "ExactMatch";
			ExactMatch.Size = new Size(88, 24);
			ExactMatch.TabIndex = 1;
			ExactMatch.Text = "Exact Match";
			//
			//SearchSpecCombo
			//
			SearchSpecCombo.Location = new Point(72, 56);
			SearchSpecCombo.Name = "SearchSpecCombo";
			SearchSpecCombo.Size = new Size(384, 21);
			SearchSpecCombo.TabIndex = 254;
			SearchSpecCombo.Text = "ComboBox1";
			SearchSpecCombo.Visible = false;
			//
			//SearchDateTime
			//
			SearchDateTime.Location = new Point(72, 56);
			SearchDateTime.Name = "SearchDateTime";
			SearchDateTime.Size = new Size(384, 20);
			SearchDateTime.TabIndex = 2;
			//
			//Search
			//
			AcceptButton = _SearchButton;
			AutoScaleBaseSize = new Size(5, 13);
			ClientSize = new Size(560, 394);
			ControlBox = false;
			Controls.Add(ExactMatch);
			Controls.Add(_SearchSpec);
			Controls.Add(_SearchButton);
			Controls.Add(_Results);
			Controls.Add(Label2);
			Controls.Add(_SearchCombo);
			Controls.Add(Label1);
			Controls.Add(_Cancel);
			Controls.Add(_OKButton);
			Controls.Add(SearchDateTime);
			Controls.Add(SearchSpecCombo);
			FormBorderStyle = FormBorderStyle.FixedDialog;
			Name = "Search";
			StartPosition = FormStartPosition.CenterParent;
			Text = "Search";
			ResumeLayout(false);
			PerformLayout();
		}

		/// <summary>
		/// Runs when the form is first shown. It zeroes the shared inactivity counter and builds
		/// the field list, and the list's initial selection then configures the inputs.
		/// </summary>
		private void Search_Load(object sender, EventArgs e)
		{
			// Global.InactivityTimer lives outside this form. It is reset here before the
			// FieldName lookups that PopulateSearchCombo performs.
			Global.InactivityTimer = 0;
			// This call must come after InitializeComponent, because it fills SearchCombo and ends
			// by setting SelectedIndex. That raises SearchCombo_SelectedIndexChanged, which shows
			// the Card ID inputs.
			PopulateSearchCombo();
		}


		/// <summary>
		/// Takes the ID token from the selected result line and closes the form. The button starts
		/// disabled, and SearchButton_Click enables it only when the list has at least one entry,
		/// after setting SelectedIndex to 0.
		/// </summary>
		private void OKButton_Click(object sender, EventArgs e)
		{
			// IndexOf is zero-based. For "42 - Smith, Ann" the first space is at 2, so
			// Substring(0, 2) yields "42" with no trailing space. Results_DoubleClick repeats this
			// same parsing.
			int i = Convert.ToString(Results.SelectedItem).IndexOf(" ", StringComparison.Ordinal);
			IDFound = Convert.ToString(Results.SelectedItem).Substring(0, i);
			// IDFound is already assigned at this point, so its value is available once the form
			// has closed.
			Close();
		}

		/// <summary>
		/// Closes without touching IDFound, so it keeps whatever value it had, which is null on a
		/// form that never had a selection.
		/// </summary>
		private void CancelButton_Click(object sender, EventArgs e)
		{
			Close();
		}

		/// <summary>
		/// Fills SearchCombo with 40 entries at indexes 0 to 39. The position of each entry is the
		/// contract: SearchButton_Click and SearchCombo_SelectedIndexChanged both switch on the
		/// index, so inserting, removing or reordering an entry here moves every later field onto
		/// the wrong query and input layout. Entries are appended without clearing, so the list is
		/// expected to be empty when this runs.
		/// </summary>
		public void PopulateSearchCombo()
		{
			// Used here only to look up the display names for the Data1 to Data14 columns.
			var SQLPerform = new ServerDataAccess();
			// Index 0. The fixed labels continue through index 23, "Web", matching cases 0 to 23
			// in both switch statements.
			this.SearchCombo.Items.Add("Card ID");
			this.SearchCombo.Items.Add("First Name");
			this.SearchCombo.Items.Add("Last Name");
			this.SearchCombo.Items.Add("Initials");
			this.SearchCombo.Items.Add("Admin Login");
			this.SearchCombo.Items.Add("Admin Password");
			this.SearchCombo.Items.Add("Access Level");
			this.SearchCombo.Items.Add("ActivationDate");
			this.SearchCombo.Items.Add("Status");
			this.SearchCombo.Items.Add("Address 1");
			this.SearchCombo.Items.Add("Address 2");
			this.SearchCombo.Items.Add("City");
			this.SearchCombo.Items.Add("State/Province");
			this.SearchCombo.Items.Add("Country");
			this.SearchCombo.Items.Add("Postal Code");
			this.SearchCombo.Items.Add("Phone 1");
			this.SearchCombo.Items.Add("Phone 2");
			this.SearchCombo.Items.Add("Cell");
			this.SearchCombo.Items.Add("Fax");
			this.SearchCombo.Items.Add("Company");
			this.SearchCombo.Items.Add("Position");
			this.SearchCombo.Items.Add("Department");
			this.SearchCombo.Items.Add("Email");
			this.SearchCombo.Items.Add("Web");
			// Indexes 24 to 37 take their labels from FieldName for the columns Data1 to Data14,
			// trimmed of spaces. The query branches always use the fixed column names, so renaming
			// a label changes only what the user sees. FieldName's result must not be null for
			// ToString to succeed.
			this.SearchCombo.Items.Add(SQLPerform.FieldName("Data1").ToString().Trim());
			this.SearchCombo.Items.Add(SQLPerform.FieldName("Data2").ToString().Trim());
			this.SearchCombo.Items.Add(SQLPerform.FieldName("Data3").ToString().Trim());
			this.SearchCombo.Items.Add(SQLPerform.FieldName("Data4").ToString().Trim());
			this.SearchCombo.Items.Add(SQLPerform.FieldName("Data5").ToString().Trim());
			this.SearchCombo.Items.Add(SQLPerform.FieldName("Data6").ToString().Trim());
			this.SearchCombo.Items.Add(SQLPerform.FieldName("Data7").ToString().Trim());
			this.SearchCombo.Items.Add(SQLPerform.FieldName("Data8").ToString().Trim());
			this.SearchCombo.Items.Add(SQLPerform.FieldName("Data9").ToString().Trim());
			this.SearchCombo.Items.Add(SQLPerform.FieldName("Data10").ToString().Trim());
			this.SearchCombo.Items.Add(SQLPerform.FieldName("Data11").ToString().Trim());
			this.SearchCombo.Items.Add(SQLPerform.FieldName("Data12").ToString().Trim());
			this.SearchCombo.Items.Add(SQLPerform.FieldName("Data13").ToString().Trim());
			this.SearchCombo.Items.Add(SQLPerform.FieldName("Data14").ToString().Trim());
			// Notes is index 38 and PIN is index 39, the two fields with special input rules in
			// SearchCombo_SelectedIndexChanged.
			this.SearchCombo.Items.Add("Notes");
			this.SearchCombo.Items.Add("PIN");
			// Selecting index 0 raises SelectedIndexChanged, so the Card ID layout (exact match
			// on, 16-character limit) is applied as soon as the list is built.
			this.SearchCombo.SelectedIndex = 0;
		}

		/// <summary>
		/// Runs a search for the selected field and fills Results. Each branch fetches rows through
		/// ServerDataAccess and filters them in memory. Free-text fields use an exact comparison or
		/// a substring test depending on ExactMatch, while Access Level, ActivationDate and Status
		/// compare against the combo or the date picker. Matching cardholders are listed as "ID -
		/// Lastname, Firstname", and the Select button is enabled only when at least one line was
		/// produced.
		/// </summary>
		private void SearchButton_Click(object sender, EventArgs e)
		{
			DataSet DSearch;
			DataSet DCardholders;
			int I;
			// A new data-access object is created on each click, and every query below goes
			// through it.
			var SQLPerform = new ServerDataAccess();
			// Clearing first means each search starts from an empty list. The duplicate checks
			// rely on this, because they look only at lines added during the current run.
			this.Results.Items.Clear();
			// An empty or blank SearchSpec skips the whole search only while the text box is the
			// visible input. When the combo or the date picker is shown instead, SearchSpec is
			// hidden and the search runs whatever its text. TrimEnd makes a spec made only of
			// spaces count as empty. When the search is skipped, no message is shown.
			if (!((this.SearchSpec.Visible) && this.SearchSpec.Text.TrimEnd() == ""))
			{
				// Each case number is a SearchCombo index set by PopulateSearchCombo. An index
				// with no case leaves Results empty and falls through to the no-records message.
				switch (this.SearchCombo.SelectedIndex)
				{
					// Card ID: searches the Cards table, then looks up each matching card's
					// CardholderID in the full cardholder set to build the display line.
					case 0:
						{
							// Card ID
							DSearch = SQLPerform.RetrieveCustomDataset("SELECT * FROM Cards;", "Cards");
							// The Cardholders table from this call must expose ID, Lastname and
							// Firstname, which the name lookups below read.
							DCardholders = SQLPerform.RetrieveEntireCardholdersDataset();
							// The exact branch compares the raw CardID with the spec after
							// trimming trailing spaces only. There is no upper-casing, so letter
							// case matters here, unlike the name fields.
							if (ExactMatch.Checked == true)
							{
								var loopTo = DSearch.Tables["Cards"].Rows.Count - 1;
								for (I = 0; I <= loopTo; I++)
								{
									// Convert.DBNull is the single DBNull.Value instance, so this
									// reference comparison skips cards whose CardID is null in the
									// database.
									if (DSearch.Tables["Cards"].Rows[I]["CardID"] != System.Convert.DBNull)
									{
										// TrimEnd never returns null, so the ?? fallbacks never
										// apply. The test is plain ordinal equality, so "123" does
										// not match "0123"; leading characters count.
										if ((Convert.ToString(DSearch.Tables["Cards"].Rows[I]["CardID"]).TrimEnd() ?? "") == (this.SearchSpec.Text.TrimEnd() ?? ""))
										{
											string RecordFound;
											// The ID comes from the card row, so the ID shown and
											// handed back by Select is the card owner's cardholder
											// ID.
											string IDField = Convert.ToString(DSearch.Tables["Cards"].Rows[I]["CardholderID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											// Linear scan of all cardholders for the owner's last
											// name. It stops at the first row whose trimmed ID
											// equals IDField.
											int loopTo1 = DCardholders.Tables["Cardholders"].Rows.Count - 1;
											for (int J = 0; J <= loopTo1; J++)
											{
												if ((Convert.ToString(DCardholders.Tables["Cardholders"].Rows[J]["ID"]).TrimEnd() ?? "") == (IDField ?? ""))
												{
													RecordFound = RecordFound + Convert.ToString(DCardholders.Tables["Cardholders"].Rows[J]["Lastname"]).TrimEnd();
													break;
												}
											}
											// The separator is appended even when no cardholder
											// row matched, which gives a line such as "42 - , ".
											RecordFound = RecordFound + ", ";
											// A second full scan with the same match rule, this
											// time for the first name. Both scans reuse loopTo1 as
											// their upper bound.
											for (int J = 0; J <= loopTo1; J++)
											{
												if ((Convert.ToString(DCardholders.Tables["Cardholders"].Rows[J]["ID"]).TrimEnd() ?? "") == (IDField ?? ""))
												{
													RecordFound = RecordFound + Convert.ToString(DCardholders.Tables["Cardholders"].Rows[J]["Firstname"]).TrimEnd();
													break;
												}
											}

											// The exact branch adds one line per matching card,
											// without the duplicate check used by the substring
											// branch.
											this.Results.Items.Add(RecordFound);
											// Keeping index 0 selected lets the Select button act
											// at once on the first line.
											this.Results.SelectedIndex = 0;
										}

									}
								}
							}

							// The two branches test ExactMatch separately. The flag cannot change
							// between the tests, so exactly one of them runs.
							if (ExactMatch.Checked == false)
							{
								var loopTo2 = DSearch.Tables["Cards"].Rows.Count - 1;
								for (I = 0; I <= loopTo2; I++)
								{
									if (DSearch.Tables["Cards"].Rows[I]["CardID"] != System.Convert.DBNull)
									{
										// InStr returns the 1-based position of the spec inside
										// the card ID, or 0 when it is absent. For CardID
										// "00123456" and spec "234" it returns 4, so the card
										// matches. Binary comparison with no upper-casing keeps
										// this test case-sensitive.
										if (Strings.InStr(Convert.ToString(DSearch.Tables["Cards"].Rows[I]["CardID"]).TrimEnd(), this.SearchSpec.Text.TrimEnd(), Microsoft.VisualBasic.CompareMethod.Binary) > 0)
										{
											string RecordFound;
											// Several Cards rows can name the same CardholderID.
											// GoodToGo becomes false when that cardholder already
											// has a line in Results.
											bool GoodToGo = true;
											string IDField = Convert.ToString(DSearch.Tables["Cards"].Rows[I]["CardholderID"]).TrimEnd();
											RecordFound = IDField;
											int loopTo3 = this.Results.Items.Count - 1;
											int K;
											for (K = 0; K <= loopTo3; K++)
											{
												// InStr gives the 1-based position of the first
												// space. In "42 - Smith, Ann" it is 3, so
												// Substring(0, 3) is "42 ", and the TrimEnd on the
												// next line reduces it to "42" for the comparison.
												int J = Strings.InStr(Convert.ToString(this.Results.Items[K]), " ", Microsoft.VisualBasic.CompareMethod.Binary);
												// A matching ID prefix means an earlier card in this
												// run already listed this cardholder, so the scan
												// stops.
												if ((Convert.ToString(this.Results.Items[K]).Substring(0, J).TrimEnd() ?? "") == (IDField.TrimEnd() ?? ""))
												{
													GoodToGo = false;
													break;
												}
											}
											// The name is assembled even when GoodToGo is false;
											// only the add below is skipped.
											RecordFound = RecordFound + " - ";
											int loopTo4 = DCardholders.Tables["Cardholders"].Rows.Count - 1;
											for (K = 0; K <= loopTo4; K++)
											{
												if ((Convert.ToString(DCardholders.Tables["Cardholders"].Rows[K]["ID"]).TrimEnd() ?? "") == (IDField ?? ""))
												{
													RecordFound = RecordFound + Convert.ToString(DCardholders.Tables["Cardholders"].Rows[K]["Lastname"]).TrimEnd();
													break;
												}
											}
											RecordFound = RecordFound + ", ";
											int loopTo5 = DCardholders.Tables["Cardholders"].Rows.Count - 1;
											for (K = 0; K <= loopTo5; K++)
											{
												if ((Convert.ToString(DCardholders.Tables["Cardholders"].Rows[K]["ID"]).TrimEnd() ?? "") == (IDField ?? ""))
												{
													RecordFound = RecordFound + Convert.ToString(DCardholders.Tables["Cardholders"].Rows[K]["Firstname"]).TrimEnd();
													break;
												}
											}
											// Duplicates are dropped here, so a cardholder with
											// three matching cards yields one line.
											if (GoodToGo)
											{
												this.Results.Items.Add(RecordFound);
											}

											// This runs even when the line was skipped. In that
											// case the list already holds the earlier line, so
											// index 0 exists.
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}
							break;
						}
					// First Name: queries only the three Cardholders columns this branch needs.
					// Each row is one cardholder, so no duplicate check is made.
					case 1:
						{
							// First Name
							DataSet DCardholdersOnly = SQLPerform.RetrieveCustomDataset("SELECT FirstName,ID,Lastname FROM Cardholders", "Cardholders");
							// The exact comparison upper-cases both sides with the current culture
							// and trims trailing spaces, so "anna " in the database matches a
							// typed "Anna".
							if (ExactMatch.Checked == true)
							{
								var loopTo6 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo6; I++)
								{
									// Rows with a null FirstName are skipped before any string
									// conversion.
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["FirstName"] != System.Convert.DBNull)
									{
										if ((Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["FirstName"]).ToUpper().TrimEnd() ?? "") == (this.SearchSpec.Text.ToUpper().TrimEnd() ?? ""))
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											// "Firstname" finds the "FirstName" column because
											// DataTable column lookup by name falls back to a
											// case-insensitive match.
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}

							// Substring branch. Both sides are upper-cased, so the Binary InStr
							// test is case-insensitive in effect.
							if (ExactMatch.Checked == false)
							{
								var loopTo7 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo7; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["FirstName"] != System.Convert.DBNull)
									{
										// Upper-casing happens before InStr. "Johanna" becomes
										// "JOHANNA" and the spec "han" becomes "HAN", so InStr
										// returns 3 and the row matches.
										if (Strings.InStr(Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["FirstName"]).ToUpper().TrimEnd(), this.SearchSpec.Text.ToUpper().TrimEnd(), Microsoft.VisualBasic.CompareMethod.Binary) > 0)
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}
							break;
						}
					// Last Name: the same flow as First Name, testing the LastName column and
					// listing the same "ID - Lastname, Firstname" line.
					case 2:
						{
							// Last Name
							DataSet DCardholdersOnly = SQLPerform.RetrieveCustomDataset("SELECT FirstName,ID,Lastname FROM Cardholders", "Cardholders");
							if (ExactMatch.Checked == true)
							{
								var loopTo8 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo8; I++)
								{
									// "LastName" here and "Lastname" in the display lines refer to
									// one column, through the case-insensitive column lookup.
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["LastName"] != System.Convert.DBNull)
									{
										if ((Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["LastName"]).ToUpper().TrimEnd() ?? "") == (this.SearchSpec.Text.ToUpper().TrimEnd() ?? ""))
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}

							if (ExactMatch.Checked == false)
							{
								var loopTo9 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo9; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["LastName"] != System.Convert.DBNull)
									{
										// A spec of "son" matches both "Johnson" and "Sonders"
										// after upper-casing, because InStr finds the text at any
										// position.
										if (Strings.InStr(Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["LastName"]).ToUpper().TrimEnd(), this.SearchSpec.Text.ToUpper().TrimEnd(), Microsoft.VisualBasic.CompareMethod.Binary) > 0)
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}
							break;
						}
					// Initials: reads the Initial column. The selection handler limits the typed
					// spec to 2 characters and leaves exact match off by default.
					case 3:
						{
							// Initials
							DataSet DCardholdersOnly = SQLPerform.RetrieveCustomDataset("SELECT FirstName,ID,Lastname,Initial FROM Cardholders", "Cardholders");
							if (ExactMatch.Checked == true)
							{
								var loopTo10 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo10; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["Initial"] != System.Convert.DBNull)
									{
										if ((Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Initial"]).ToUpper().TrimEnd() ?? "") == (this.SearchSpec.Text.ToUpper().TrimEnd() ?? ""))
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}

							if (ExactMatch.Checked == false)
							{
								var loopTo11 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo11; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["Initial"] != System.Convert.DBNull)
									{
										// With exact match off, a one-letter spec matches every
										// stored initial that contains that letter in either
										// position.
										if (Strings.InStr(Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Initial"]).ToUpper().TrimEnd(), this.SearchSpec.Text.ToUpper().TrimEnd(), Microsoft.VisualBasic.CompareMethod.Binary) > 0)
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}
							break;
						}
					// AdminLogin: the selection handler checks exact match by default for this
					// field and limits input to 20 characters.
					case 4:
						{
							// AdminLogin
							DataSet DCardholdersOnly = SQLPerform.RetrieveCustomDataset("SELECT FirstName,ID,Lastname,AdminLogin FROM Cardholders", "Cardholders");
							if (ExactMatch.Checked == true)
							{
								var loopTo12 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo12; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["AdminLogin"] != System.Convert.DBNull)
									{
										// Letter case is ignored, because both the stored login
										// and the spec are upper-cased before the comparison.
										if ((Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["AdminLogin"]).ToUpper().TrimEnd() ?? "") == (this.SearchSpec.Text.ToUpper().TrimEnd() ?? ""))
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}

							if (ExactMatch.Checked == false)
							{
								var loopTo13 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo13; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["AdminLogin"] != System.Convert.DBNull)
									{
										if (Strings.InStr(Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["AdminLogin"]).ToUpper().TrimEnd(), this.SearchSpec.Text.ToUpper().TrimEnd(), Microsoft.VisualBasic.CompareMethod.Binary) > 0)
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}
							break;
						}
					// AdminPassword: same structure as AdminLogin, comparing the AdminPassword
					// column after upper-casing both sides. Exact match defaults to on, with a
					// 20-character limit.
					case 5:
						{
							// Admin Password
							DataSet DCardholdersOnly = SQLPerform.RetrieveCustomDataset("SELECT FirstName,ID,Lastname,AdminPassword FROM Cardholders", "Cardholders");
							if (ExactMatch.Checked == true)
							{
								var loopTo14 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo14; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["AdminPassword"] != System.Convert.DBNull)
									{
										if ((Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["AdminPassword"]).ToUpper().TrimEnd() ?? "") == (this.SearchSpec.Text.ToUpper().TrimEnd() ?? ""))
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}

							if (ExactMatch.Checked == false)
							{
								var loopTo15 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo15; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["AdminPassword"] != System.Convert.DBNull)
									{
										if (Strings.InStr(Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["AdminPassword"]).ToUpper().TrimEnd(), this.SearchSpec.Text.ToUpper().TrimEnd(), Microsoft.VisualBasic.CompareMethod.Binary) > 0)
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}
							break;
						}
					// Access Level: the spec comes from SearchSpecCombo rather than SearchSpec and
					// is matched against each card's AccessLevel. Matching cards are mapped back
					// to their cardholders, with duplicates dropped.
					case 6:
						{
							// Access Level
							string SearchIn;
							// J first holds the position of the space in the combo text, then is
							// reused as the card row counter.
							int J;
							// "No Access" is the fixed first entry added by
							// PopulateAccessLevelsCombo, and it maps to the stored code "NA".
							if (this.SearchSpecCombo.Text == "No Access")
							{
								SearchIn = "NA";
							}
							else
							{
								// Other entries have the form "ID - Name". For "3 - Lobby", InStr
								// returns 2 and Substring(0, 2) gives "3 ", whose trailing space
								// is trimmed at the comparison below.
								J = Strings.InStr(this.SearchSpecCombo.Text.TrimEnd(), " ", Microsoft.VisualBasic.CompareMethod.Binary);
								SearchIn = this.SearchSpecCombo.Text.TrimEnd().Substring(0, J);
							}

							// All cards are loaded and filtered in memory. The AccessLevel
							// comparison is exact after trimming, and it is case-sensitive.
							DSearch = SQLPerform.RetrieveCustomDataset("SELECT * FROM Cards;", "Cards");
							DCardholders = SQLPerform.RetrieveEntireCardholdersDataset();
							this.Results.Items.Clear();
							var loopTo16 = DSearch.Tables["Cards"].Rows.Count - 1;
							for (J = 0; J <= loopTo16; J++)
							{
								// There is no null check here: Convert.ToString turns a DBNull
								// AccessLevel into an empty string, which differs from any
								// non-empty SearchIn.
								if ((Convert.ToString(DSearch.Tables["Cards"].Rows[J]["AccessLevel"]).TrimEnd() ?? "") == (SearchIn.TrimEnd() ?? ""))
								{
									// As in the Card ID substring branch, a cardholder who owns
									// several cards at this level is listed once.
									bool GoodToGo = true;
									string IDField = Convert.ToString(DSearch.Tables["Cards"].Rows[J]["CardholderID"]).TrimEnd();
									string RecordFound = IDField;
									int loopTo17 = this.Results.Items.Count - 1;
									for (I = 0; I <= loopTo17; I++)
									{
										// K is the 1-based space position, so Substring(0, K)
										// keeps the ID plus one space until TrimEnd removes it.
										int K = Strings.InStr(Convert.ToString(this.Results.Items[I]), " ", Microsoft.VisualBasic.CompareMethod.Binary);
										if ((Convert.ToString(this.Results.Items[I]).Substring(0, K).TrimEnd() ?? "") == (IDField.TrimEnd() ?? ""))
										{
											GoodToGo = false;
											break;
										}
									}
									RecordFound = RecordFound + " - ";
									int loopTo18 = DCardholders.Tables["Cardholders"].Rows.Count - 1;
									// The name lookups scan the full cardholder set. A
									// CardholderID with no cardholder row yields an empty name.
									for (I = 0; I <= loopTo18; I++)
									{
										if ((Convert.ToString(DCardholders.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd() ?? "") == (IDField ?? ""))
										{
											RecordFound = RecordFound + Convert.ToString(DCardholders.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											break;
										}
									}
									RecordFound = RecordFound + ", ";
									int loopTo19 = DCardholders.Tables["Cardholders"].Rows.Count - 1;
									for (I = 0; I <= loopTo19; I++)
									{
										if ((Convert.ToString(DCardholders.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd() ?? "") == (IDField ?? ""))
										{
											RecordFound = RecordFound + Convert.ToString(DCardholders.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											break;
										}
									}
									// Adding only when GoodToGo is true keeps one line per
									// cardholder.
									if (GoodToGo)
									{
										this.Results.Items.Add(RecordFound);
									}

									this.Results.SelectedIndex = 0;
								}
							}
							break;
						}
					// ActivationDate: compares the date part of each card's CreationDate with the
					// date picker's value, then maps matching cards to cardholders without
					// duplicates.
					case 7:
						{
							// ActivationDate
							DSearch = SQLPerform.RetrieveCustomDataset("SELECT * FROM Cards;", "Cards");
							// Loaded only for the name lookups; the filter itself reads the Cards
							// table.
							DCardholders = SQLPerform.RetrieveEntireCardholdersDataset();
							this.Results.Items.Clear();
							var loopTo20 = DSearch.Tables["Cards"].Rows.Count - 1;
							for (I = 0; I <= loopTo20; I++)
							{
								// The date part of the card's CreationDate is matched with the
								// picker's date, both as ToShortDateString under the current culture.
								if ((Convert.ToDateTime(DSearch.Tables["Cards"].Rows[I]["CreationDate"]).ToShortDateString().TrimEnd() ?? "") == (this.SearchDateTime.Value.ToShortDateString().TrimEnd() ?? ""))
								{
									string RecordFound;
									// GoodToGo prevents a cardholder from being listed twice when
									// several of their cards were created on the chosen day.
									bool GoodToGo = true;
									string IDField = Convert.ToString(DSearch.Tables["Cards"].Rows[I]["CardholderID"]).TrimEnd();
									RecordFound = IDField;
									int loopTo21 = this.Results.Items.Count - 1;
									int J;
									for (J = 0; J <= loopTo21; J++)
									{
										// The same 1-based space search as the other duplicate
										// checks; the extra space kept by Substring is removed by
										// TrimEnd.
										int K = Strings.InStr(Convert.ToString(this.Results.Items[J]), " ", Microsoft.VisualBasic.CompareMethod.Binary);
										if ((Convert.ToString(this.Results.Items[J]).Substring(0, K).TrimEnd() ?? "") == (IDField.TrimEnd() ?? ""))
										{
											GoodToGo = false;
											break;
										}
									}
									RecordFound = RecordFound + " - ";
									int loopTo22 = DCardholders.Tables["Cardholders"].Rows.Count - 1;
									for (J = 0; J <= loopTo22; J++)
									{
										if ((Convert.ToString(DCardholders.Tables["Cardholders"].Rows[J]["ID"]).TrimEnd() ?? "") == (IDField ?? ""))
										{
											RecordFound = RecordFound + Convert.ToString(DCardholders.Tables["Cardholders"].Rows[J]["Lastname"]).TrimEnd();
											break;
										}
									}
									RecordFound = RecordFound + ", ";
									int loopTo23 = DCardholders.Tables["Cardholders"].Rows.Count - 1;
									for (J = 0; J <= loopTo23; J++)
									{
										if ((Convert.ToString(DCardholders.Tables["Cardholders"].Rows[J]["ID"]).TrimEnd() ?? "") == (IDField ?? ""))
										{
											RecordFound = RecordFound + Convert.ToString(DCardholders.Tables["Cardholders"].Rows[J]["Firstname"]).TrimEnd();
											break;
										}
									}
									// The line is added only for the first card of each cardholder
									// found on that date.
									if (GoodToGo)
									{
										this.Results.Items.Add(RecordFound);
									}

									this.Results.SelectedIndex = 0;
								}
							}
							break;
						}
					// Status: compares each card's Status with the text shown in SearchSpecCombo,
					// which the selection handler loads with seven fixed values. Each owning
					// cardholder is listed once.
					case 8:
						{
							// Status
							DSearch = SQLPerform.RetrieveCustomDataset("SELECT * FROM Cards;", "Cards");
							DCardholders = SQLPerform.RetrieveEntireCardholdersDataset();
							this.Results.Items.Clear();
							var loopTo24 = DSearch.Tables["Cards"].Rows.Count - 1;
							for (I = 0; I <= loopTo24; I++)
							{
								// Exact, case-sensitive comparison after trimming trailing spaces
								// on both sides. A null Status becomes an empty string and so
								// equals none of the seven listed values.
								if ((Convert.ToString(DSearch.Tables["Cards"].Rows[I]["Status"]).TrimEnd() ?? "") == (this.SearchSpecCombo.Text.TrimEnd() ?? ""))
								{
									string RecordFound;
									bool GoodToGo = true;
									string IDField = Convert.ToString(DSearch.Tables["Cards"].Rows[I]["CardholderID"]).TrimEnd();
									RecordFound = IDField;
									int loopTo25 = this.Results.Items.Count - 1;
									int J;
									// Scans the lines already added in this run for the same owner
									// ID before the new line is built.
									for (J = 0; J <= loopTo25; J++)
									{
										int K = Strings.InStr(Convert.ToString(this.Results.Items[J]), " ", Microsoft.VisualBasic.CompareMethod.Binary);
										if ((Convert.ToString(this.Results.Items[J]).Substring(0, K).TrimEnd() ?? "") == (IDField.TrimEnd() ?? ""))
										{
											GoodToGo = false;
											break;
										}
									}
									RecordFound = RecordFound + " - ";
									int loopTo26 = DCardholders.Tables["Cardholders"].Rows.Count - 1;
									for (J = 0; J <= loopTo26; J++)
									{
										if ((Convert.ToString(DCardholders.Tables["Cardholders"].Rows[J]["ID"]).TrimEnd() ?? "") == (IDField ?? ""))
										{
											RecordFound = RecordFound + Convert.ToString(DCardholders.Tables["Cardholders"].Rows[J]["Lastname"]).TrimEnd();
											break;
										}
									}
									RecordFound = RecordFound + ", ";
									int loopTo27 = DCardholders.Tables["Cardholders"].Rows.Count - 1;
									for (J = 0; J <= loopTo27; J++)
									{
										if ((Convert.ToString(DCardholders.Tables["Cardholders"].Rows[J]["ID"]).TrimEnd() ?? "") == (IDField ?? ""))
										{
											RecordFound = RecordFound + Convert.ToString(DCardholders.Tables["Cardholders"].Rows[J]["Firstname"]).TrimEnd();
											break;
										}
									}
									// Only the first matching card per cardholder produces a line.
									if (GoodToGo)
									{
										this.Results.Items.Add(RecordFound);
									}

									this.Results.SelectedIndex = 0;
								}
							}
							break;
						}
					// Address 1: the Address1 column. The selection handler sets a 40-character
					// limit and exact match off by default.
					case 9:
						{
							// Address 1
							DataSet DCardholdersOnly = SQLPerform.RetrieveCustomDataset("SELECT FirstName,ID,Lastname,Address1 FROM Cardholders", "Cardholders");
							if (ExactMatch.Checked == true)
							{
								var loopTo28 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo28; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["Address1"] != System.Convert.DBNull)
									{
										if ((Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Address1"]).ToUpper().TrimEnd() ?? "") == (this.SearchSpec.Text.ToUpper().TrimEnd() ?? ""))
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}

							if (ExactMatch.Checked == false)
							{
								var loopTo29 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo29; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["Address1"] != System.Convert.DBNull)
									{
										// A substring test over the whole address line, so a house
										// number or a single street word is enough to match.
										if (Strings.InStr(Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Address1"]).ToUpper().TrimEnd(), this.SearchSpec.Text.ToUpper().TrimEnd(), Microsoft.VisualBasic.CompareMethod.Binary) > 0)
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}
							break;
						}
					// Address 2: the same flow on the Address2 column, also 40 characters with
					// exact match off by default.
					case 10:
						{
							// Address 2
							DataSet DCardholdersOnly = SQLPerform.RetrieveCustomDataset("SELECT FirstName,ID,Lastname,Address2 FROM Cardholders", "Cardholders");
							if (ExactMatch.Checked == true)
							{
								var loopTo30 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo30; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["Address2"] != System.Convert.DBNull)
									{
										if ((Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Address2"]).ToUpper().TrimEnd() ?? "") == (this.SearchSpec.Text.ToUpper().TrimEnd() ?? ""))
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}

							if (ExactMatch.Checked == false)
							{
								var loopTo31 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo31; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["Address2"] != System.Convert.DBNull)
									{
										if (Strings.InStr(Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Address2"]).ToUpper().TrimEnd(), this.SearchSpec.Text.ToUpper().TrimEnd(), Microsoft.VisualBasic.CompareMethod.Binary) > 0)
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}
							break;
						}
					// City: the City column, with input limited to 30 characters.
					case 11:
						{
							// City
							DataSet DCardholdersOnly = SQLPerform.RetrieveCustomDataset("SELECT FirstName,ID,Lastname,City FROM Cardholders", "Cardholders");
							if (ExactMatch.Checked == true)
							{
								var loopTo32 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo32; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["City"] != System.Convert.DBNull)
									{
										if ((Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["City"]).ToUpper().TrimEnd() ?? "") == (this.SearchSpec.Text.ToUpper().TrimEnd() ?? ""))
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}

							if (ExactMatch.Checked == false)
							{
								var loopTo33 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo33; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["City"] != System.Convert.DBNull)
									{
										// Partial city text such as "port" matches every city that
										// contains it, in any letter case.
										if (Strings.InStr(Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["City"]).ToUpper().TrimEnd(), this.SearchSpec.Text.ToUpper().TrimEnd(), Microsoft.VisualBasic.CompareMethod.Binary) > 0)
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}
							break;
						}
					// State/Province in the field list maps to the State column, with input
					// limited to 30 characters.
					case 12:
						{
							// State/Province
							DataSet DCardholdersOnly = SQLPerform.RetrieveCustomDataset("SELECT FirstName,ID,Lastname,State FROM Cardholders", "Cardholders");
							if (ExactMatch.Checked == true)
							{
								var loopTo34 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo34; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["State"] != System.Convert.DBNull)
									{
										if ((Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["State"]).ToUpper().TrimEnd() ?? "") == (this.SearchSpec.Text.ToUpper().TrimEnd() ?? ""))
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}

							if (ExactMatch.Checked == false)
							{
								var loopTo35 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo35; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["State"] != System.Convert.DBNull)
									{
										if (Strings.InStr(Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["State"]).ToUpper().TrimEnd(), this.SearchSpec.Text.ToUpper().TrimEnd(), Microsoft.VisualBasic.CompareMethod.Binary) > 0)
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}
							break;
						}
					// Country: the Country column, with a 50-character input limit.
					case 13:
						{
							// Country
							DataSet DCardholdersOnly = SQLPerform.RetrieveCustomDataset("SELECT FirstName,ID,Lastname,Country FROM Cardholders", "Cardholders");
							if (ExactMatch.Checked == true)
							{
								var loopTo36 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo36; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["Country"] != System.Convert.DBNull)
									{
										if ((Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Country"]).ToUpper().TrimEnd() ?? "") == (this.SearchSpec.Text.ToUpper().TrimEnd() ?? ""))
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}

							if (ExactMatch.Checked == false)
							{
								var loopTo37 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo37; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["Country"] != System.Convert.DBNull)
									{
										if (Strings.InStr(Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Country"]).ToUpper().TrimEnd(), this.SearchSpec.Text.ToUpper().TrimEnd(), Microsoft.VisualBasic.CompareMethod.Binary) > 0)
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}
							break;
						}
					// Postal Code in the field list maps to the Zip column, with input limited to
					// 20 characters.
					case 14:
						{
							// Zip
							DataSet DCardholdersOnly = SQLPerform.RetrieveCustomDataset("SELECT FirstName,ID,Lastname,Zip FROM Cardholders", "Cardholders");
							if (ExactMatch.Checked == true)
							{
								var loopTo38 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo38; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["Zip"] != System.Convert.DBNull)
									{
										// Upper-casing lets postal codes that contain letters
										// match regardless of case; spaces inside the code still
										// have to agree.
										if ((Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Zip"]).ToUpper().TrimEnd() ?? "") == (this.SearchSpec.Text.ToUpper().TrimEnd() ?? ""))
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}

							if (ExactMatch.Checked == false)
							{
								var loopTo39 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo39; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["Zip"] != System.Convert.DBNull)
									{
										if (Strings.InStr(Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Zip"]).ToUpper().TrimEnd(), this.SearchSpec.Text.ToUpper().TrimEnd(), Microsoft.VisualBasic.CompareMethod.Binary) > 0)
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}
							break;
						}
					// Phone 1: the Phone1 column, 20 characters. Matching uses the stored text as
					// written, so punctuation in a stored number must also appear in the spec:
					// "5551234" does not find "555-1234".
					case 15:
						{
							// Phone 1
							DataSet DCardholdersOnly = SQLPerform.RetrieveCustomDataset("SELECT FirstName,ID,Lastname,Phone1 FROM Cardholders", "Cardholders");
							if (ExactMatch.Checked == true)
							{
								var loopTo40 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo40; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["Phone1"] != System.Convert.DBNull)
									{
										if ((Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Phone1"]).ToUpper().TrimEnd() ?? "") == (this.SearchSpec.Text.ToUpper().TrimEnd() ?? ""))
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}

							if (ExactMatch.Checked == false)
							{
								var loopTo41 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo41; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["Phone1"] != System.Convert.DBNull)
									{
										if (Strings.InStr(Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Phone1"]).ToUpper().TrimEnd(), this.SearchSpec.Text.ToUpper().TrimEnd(), Microsoft.VisualBasic.CompareMethod.Binary) > 0)
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}
							break;
						}
					// Phone 2: the Phone2 column, with the same 20-character limit and the same
					// text-based matching.
					case 16:
						{
							// Phone 2
							DataSet DCardholdersOnly = SQLPerform.RetrieveCustomDataset("SELECT FirstName,ID,Lastname,Phone2 FROM Cardholders", "Cardholders");
							if (ExactMatch.Checked == true)
							{
								var loopTo42 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo42; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["Phone2"] != System.Convert.DBNull)
									{
										if ((Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Phone2"]).ToUpper().TrimEnd() ?? "") == (this.SearchSpec.Text.ToUpper().TrimEnd() ?? ""))
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}

							if (ExactMatch.Checked == false)
							{
								var loopTo43 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo43; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["Phone2"] != System.Convert.DBNull)
									{
										if (Strings.InStr(Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Phone2"]).ToUpper().TrimEnd(), this.SearchSpec.Text.ToUpper().TrimEnd(), Microsoft.VisualBasic.CompareMethod.Binary) > 0)
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}
							break;
						}
					// Cell in the field list maps to the PhoneCell column, with input limited to
					// 20 characters.
					case 17:
						{
							// Cell
							DataSet DCardholdersOnly = SQLPerform.RetrieveCustomDataset("SELECT FirstName,ID,Lastname,PhoneCell FROM Cardholders", "Cardholders");
							if (ExactMatch.Checked == true)
							{
								var loopTo44 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo44; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["PhoneCell"] != System.Convert.DBNull)
									{
										if ((Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["PhoneCell"]).ToUpper().TrimEnd() ?? "") == (this.SearchSpec.Text.ToUpper().TrimEnd() ?? ""))
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}

							if (ExactMatch.Checked == false)
							{
								var loopTo45 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo45; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["PhoneCell"] != System.Convert.DBNull)
									{
										if (Strings.InStr(Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["PhoneCell"]).ToUpper().TrimEnd(), this.SearchSpec.Text.ToUpper().TrimEnd(), Microsoft.VisualBasic.CompareMethod.Binary) > 0)
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}
							break;
						}
					// Fax: the Fax column, 20 characters, with exact match off by default.
					case 18:
						{
							// Fax
							DataSet DCardholdersOnly = SQLPerform.RetrieveCustomDataset("SELECT FirstName,ID,Lastname,Fax FROM Cardholders", "Cardholders");
							if (ExactMatch.Checked == true)
							{
								var loopTo46 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo46; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["Fax"] != System.Convert.DBNull)
									{
										if ((Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Fax"]).ToUpper().TrimEnd() ?? "") == (this.SearchSpec.Text.ToUpper().TrimEnd() ?? ""))
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}

							if (ExactMatch.Checked == false)
							{
								var loopTo47 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo47; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["Fax"] != System.Convert.DBNull)
									{
										if (Strings.InStr(Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Fax"]).ToUpper().TrimEnd(), this.SearchSpec.Text.ToUpper().TrimEnd(), Microsoft.VisualBasic.CompareMethod.Binary) > 0)
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}
							break;
						}
					// Company: the Company column. The selection handler allows up to 60
					// characters.
					case 19:
						{
							// Company
							DataSet DCardholdersOnly = SQLPerform.RetrieveCustomDataset("SELECT FirstName,ID,Lastname,Company FROM Cardholders", "Cardholders");
							if (ExactMatch.Checked == true)
							{
								var loopTo48 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo48; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["Company"] != System.Convert.DBNull)
									{
										if ((Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Company"]).ToUpper().TrimEnd() ?? "") == (this.SearchSpec.Text.ToUpper().TrimEnd() ?? ""))
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}

							if (ExactMatch.Checked == false)
							{
								var loopTo49 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo49; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["Company"] != System.Convert.DBNull)
									{
										if (Strings.InStr(Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Company"]).ToUpper().TrimEnd(), this.SearchSpec.Text.ToUpper().TrimEnd(), Microsoft.VisualBasic.CompareMethod.Binary) > 0)
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}
							break;
						}
					// Position: the Position column, 40 characters.
					case 20:
						{
							// Position
							DataSet DCardholdersOnly = SQLPerform.RetrieveCustomDataset("SELECT FirstName,ID,Lastname,Position FROM Cardholders", "Cardholders");
							if (ExactMatch.Checked == true)
							{
								var loopTo50 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo50; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["Position"] != System.Convert.DBNull)
									{
										if ((Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Position"]).ToUpper().TrimEnd() ?? "") == (this.SearchSpec.Text.ToUpper().TrimEnd() ?? ""))
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}

							if (ExactMatch.Checked == false)
							{
								var loopTo51 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo51; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["Position"] != System.Convert.DBNull)
									{
										if (Strings.InStr(Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Position"]).ToUpper().TrimEnd(), this.SearchSpec.Text.ToUpper().TrimEnd(), Microsoft.VisualBasic.CompareMethod.Binary) > 0)
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}
							break;
						}
					// Department: the Department column, 40 characters.
					case 21:
						{
							// Department
							DataSet DCardholdersOnly = SQLPerform.RetrieveCustomDataset("SELECT FirstName,ID,Lastname,Department FROM Cardholders", "Cardholders");
							if (ExactMatch.Checked == true)
							{
								var loopTo52 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo52; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["Department"] != System.Convert.DBNull)
									{
										if ((Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Department"]).ToUpper().TrimEnd() ?? "") == (this.SearchSpec.Text.ToUpper().TrimEnd() ?? ""))
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}

							if (ExactMatch.Checked == false)
							{
								var loopTo53 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo53; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["Department"] != System.Convert.DBNull)
									{
										if (Strings.InStr(Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Department"]).ToUpper().TrimEnd(), this.SearchSpec.Text.ToUpper().TrimEnd(), Microsoft.VisualBasic.CompareMethod.Binary) > 0)
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}
							break;
						}
					// Email: the Email column. It shares the 100-character limit with Web.
					case 22:
						{
							// Email
							DataSet DCardholdersOnly = SQLPerform.RetrieveCustomDataset("SELECT FirstName,ID,Lastname,Email FROM Cardholders", "Cardholders");
							if (ExactMatch.Checked == true)
							{
								var loopTo54 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo54; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["Email"] != System.Convert.DBNull)
									{
										if ((Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Email"]).ToUpper().TrimEnd() ?? "") == (this.SearchSpec.Text.ToUpper().TrimEnd() ?? ""))
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}

							if (ExactMatch.Checked == false)
							{
								var loopTo55 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo55; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["Email"] != System.Convert.DBNull)
									{
										if (Strings.InStr(Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Email"]).ToUpper().TrimEnd(), this.SearchSpec.Text.ToUpper().TrimEnd(), Microsoft.VisualBasic.CompareMethod.Binary) > 0)
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}
							break;
						}
					// Web in the field list maps to the Web column, with a 100-character limit.
					case 23:
						{
							// Website
							DataSet DCardholdersOnly = SQLPerform.RetrieveCustomDataset("SELECT FirstName,ID,Lastname,Web FROM Cardholders", "Cardholders");
							if (ExactMatch.Checked == true)
							{
								var loopTo56 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo56; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["Web"] != System.Convert.DBNull)
									{
										if ((Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Web"]).ToUpper().TrimEnd() ?? "") == (this.SearchSpec.Text.ToUpper().TrimEnd() ?? ""))
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}

							if (ExactMatch.Checked == false)
							{
								var loopTo57 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo57; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["Web"] != System.Convert.DBNull)
									{
										if (Strings.InStr(Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Web"]).ToUpper().TrimEnd(), this.SearchSpec.Text.ToUpper().TrimEnd(), Microsoft.VisualBasic.CompareMethod.Binary) > 0)
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}
							break;
						}
					// The user sees the label returned by FieldName("Data1"), but the query always
					// reads the Data1 column. For indexes 24 to 37 the column number is the index
					// minus 23, so 24 reads Data1.
					case 24:
						{
							// Data 1
							DataSet DCardholdersOnly = SQLPerform.RetrieveCustomDataset("SELECT FirstName,ID,Lastname,Data1 FROM Cardholders", "Cardholders");
							if (ExactMatch.Checked == true)
							{
								var loopTo58 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo58; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["Data1"] != System.Convert.DBNull)
									{
										if ((Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Data1"]).ToUpper().TrimEnd() ?? "") == (this.SearchSpec.Text.ToUpper().TrimEnd() ?? ""))
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}

							if (ExactMatch.Checked == false)
							{
								var loopTo59 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo59; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["Data1"] != System.Convert.DBNull)
									{
										if (Strings.InStr(Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Data1"]).ToUpper().TrimEnd(), this.SearchSpec.Text.ToUpper().TrimEnd(), Microsoft.VisualBasic.CompareMethod.Binary) > 0)
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}
							break;
						}
					// Index 25 minus 23 gives Data2, whatever label FieldName supplied for it.
					case 25:
						{
							// Data 2
							DataSet DCardholdersOnly = SQLPerform.RetrieveCustomDataset("SELECT FirstName,ID,Lastname,Data2 FROM Cardholders", "Cardholders");
							if (ExactMatch.Checked == true)
							{
								var loopTo60 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo60; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["Data2"] != System.Convert.DBNull)
									{
										if ((Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Data2"]).ToUpper().TrimEnd() ?? "") == (this.SearchSpec.Text.ToUpper().TrimEnd() ?? ""))
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}

							if (ExactMatch.Checked == false)
							{
								var loopTo61 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo61; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["Data2"] != System.Convert.DBNull)
									{
										if (Strings.InStr(Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Data2"]).ToUpper().TrimEnd(), this.SearchSpec.Text.ToUpper().TrimEnd(), Microsoft.VisualBasic.CompareMethod.Binary) > 0)
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}
							break;
						}
					// Index 26 reads Data3.
					case 26:
						{
							// Data 3
							DataSet DCardholdersOnly = SQLPerform.RetrieveCustomDataset("SELECT FirstName,ID,Lastname,Data3 FROM Cardholders", "Cardholders");
							if (ExactMatch.Checked == true)
							{
								var loopTo62 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo62; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["Data3"] != System.Convert.DBNull)
									{
										if ((Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Data3"]).ToUpper().TrimEnd() ?? "") == (this.SearchSpec.Text.ToUpper().TrimEnd() ?? ""))
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}

							if (ExactMatch.Checked == false)
							{
								var loopTo63 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo63; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["Data3"] != System.Convert.DBNull)
									{
										if (Strings.InStr(Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Data3"]).ToUpper().TrimEnd(), this.SearchSpec.Text.ToUpper().TrimEnd(), Microsoft.VisualBasic.CompareMethod.Binary) > 0)
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}
							break;
						}
					// Index 27 reads Data4.
					case 27:
						{
							// Data 4
							DataSet DCardholdersOnly = SQLPerform.RetrieveCustomDataset("SELECT FirstName,ID,Lastname,Data4 FROM Cardholders", "Cardholders");
							if (ExactMatch.Checked == true)
							{
								var loopTo64 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo64; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["Data4"] != System.Convert.DBNull)
									{
										if ((Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Data4"]).ToUpper().TrimEnd() ?? "") == (this.SearchSpec.Text.ToUpper().TrimEnd() ?? ""))
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}

							if (ExactMatch.Checked == false)
							{
								var loopTo65 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo65; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["Data4"] != System.Convert.DBNull)
									{
										if (Strings.InStr(Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Data4"]).ToUpper().TrimEnd(), this.SearchSpec.Text.ToUpper().TrimEnd(), Microsoft.VisualBasic.CompareMethod.Binary) > 0)
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}
							break;
						}
					// Index 28 reads Data5.
					case 28:
						{
							// Data 5
							DataSet DCardholdersOnly = SQLPerform.RetrieveCustomDataset("SELECT FirstName,ID,Lastname,Data5 FROM Cardholders", "Cardholders");
							if (ExactMatch.Checked == true)
							{
								var loopTo66 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo66; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["Data5"] != System.Convert.DBNull)
									{
										if ((Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Data5"]).ToUpper().TrimEnd() ?? "") == (this.SearchSpec.Text.ToUpper().TrimEnd() ?? ""))
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}

							if (ExactMatch.Checked == false)
							{
								var loopTo67 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo67; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["Data5"] != System.Convert.DBNull)
									{
										if (Strings.InStr(Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Data5"]).ToUpper().TrimEnd(), this.SearchSpec.Text.ToUpper().TrimEnd(), Microsoft.VisualBasic.CompareMethod.Binary) > 0)
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}
							break;
						}
					// Index 29 reads Data6.
					case 29:
						{
							// Data 6
							DataSet DCardholdersOnly = SQLPerform.RetrieveCustomDataset("SELECT FirstName,ID,Lastname,Data6 FROM Cardholders", "Cardholders");
							if (ExactMatch.Checked == true)
							{
								var loopTo68 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo68; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["Data6"] != System.Convert.DBNull)
									{
										if ((Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Data6"]).ToUpper().TrimEnd() ?? "") == (this.SearchSpec.Text.ToUpper().TrimEnd() ?? ""))
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}

							if (ExactMatch.Checked == false)
							{
								var loopTo69 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo69; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["Data6"] != System.Convert.DBNull)
									{
										if (Strings.InStr(Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Data6"]).ToUpper().TrimEnd(), this.SearchSpec.Text.ToUpper().TrimEnd(), Microsoft.VisualBasic.CompareMethod.Binary) > 0)
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}
							break;
						}
					// Index 30 reads Data7.
					case 30:
						{
							// Data 7
							DataSet DCardholdersOnly = SQLPerform.RetrieveCustomDataset("SELECT FirstName,ID,Lastname,Data7 FROM Cardholders", "Cardholders");
							if (ExactMatch.Checked == true)
							{
								var loopTo70 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo70; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["Data7"] != System.Convert.DBNull)
									{
										if ((Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Data7"]).ToUpper().TrimEnd() ?? "") == (this.SearchSpec.Text.ToUpper().TrimEnd() ?? ""))
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}

							if (ExactMatch.Checked == false)
							{
								var loopTo71 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo71; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["Data7"] != System.Convert.DBNull)
									{
										if (Strings.InStr(Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Data7"]).ToUpper().TrimEnd(), this.SearchSpec.Text.ToUpper().TrimEnd(), Microsoft.VisualBasic.CompareMethod.Binary) > 0)
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}
							break;
						}
					// Index 31 reads Data8.
					case 31:
						{
							// Data 8
							DataSet DCardholdersOnly = SQLPerform.RetrieveCustomDataset("SELECT FirstName,ID,Lastname,Data8 FROM Cardholders", "Cardholders");
							if (ExactMatch.Checked == true)
							{
								var loopTo72 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo72; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["Data8"] != System.Convert.DBNull)
									{
										if ((Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Data8"]).ToUpper().TrimEnd() ?? "") == (this.SearchSpec.Text.ToUpper().TrimEnd() ?? ""))
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}

							if (ExactMatch.Checked == false)
							{
								var loopTo73 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo73; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["Data8"] != System.Convert.DBNull)
									{
										if (Strings.InStr(Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Data8"]).ToUpper().TrimEnd(), this.SearchSpec.Text.ToUpper().TrimEnd(), Microsoft.VisualBasic.CompareMethod.Binary) > 0)
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}
							break;
						}
					// Index 32 reads Data9.
					case 32:
						{
							// Data 9
							DataSet DCardholdersOnly = SQLPerform.RetrieveCustomDataset("SELECT FirstName,ID,Lastname,Data9 FROM Cardholders", "Cardholders");
							if (ExactMatch.Checked == true)
							{
								var loopTo74 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo74; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["Data9"] != System.Convert.DBNull)
									{
										if ((Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Data9"]).ToUpper().TrimEnd() ?? "") == (this.SearchSpec.Text.ToUpper().TrimEnd() ?? ""))
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}

							if (ExactMatch.Checked == false)
							{
								var loopTo75 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo75; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["Data9"] != System.Convert.DBNull)
									{
										if (Strings.InStr(Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Data9"]).ToUpper().TrimEnd(), this.SearchSpec.Text.ToUpper().TrimEnd(), Microsoft.VisualBasic.CompareMethod.Binary) > 0)
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}
							break;
						}
					// Index 33 reads Data10.
					case 33:
						{
							// Data 10
							DataSet DCardholdersOnly = SQLPerform.RetrieveCustomDataset("SELECT FirstName,ID,Lastname,Data10 FROM Cardholders", "Cardholders");
							if (ExactMatch.Checked == true)
							{
								var loopTo76 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo76; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["Data10"] != System.Convert.DBNull)
									{
										if ((Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Data10"]).ToUpper().TrimEnd() ?? "") == (this.SearchSpec.Text.ToUpper().TrimEnd() ?? ""))
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}

							if (ExactMatch.Checked == false)
							{
								var loopTo77 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo77; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["Data10"] != System.Convert.DBNull)
									{
										if (Strings.InStr(Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Data10"]).ToUpper().TrimEnd(), this.SearchSpec.Text.ToUpper().TrimEnd(), Microsoft.VisualBasic.CompareMethod.Binary) > 0)
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}
							break;
						}
					// Index 34 reads Data11.
					case 34:
						{
							// Data 11
							DataSet DCardholdersOnly = SQLPerform.RetrieveCustomDataset("SELECT FirstName,ID,Lastname,Data11 FROM Cardholders", "Cardholders");
							if (ExactMatch.Checked == true)
							{
								var loopTo78 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo78; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["Data11"] != System.Convert.DBNull)
									{
										if ((Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Data11"]).ToUpper().TrimEnd() ?? "") == (this.SearchSpec.Text.ToUpper().TrimEnd() ?? ""))
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}

							if (ExactMatch.Checked == false)
							{
								var loopTo79 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo79; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["Data11"] != System.Convert.DBNull)
									{
										if (Strings.InStr(Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Data11"]).ToUpper().TrimEnd(), this.SearchSpec.Text.ToUpper().TrimEnd(), Microsoft.VisualBasic.CompareMethod.Binary) > 0)
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}
							break;
						}
					// Index 35 reads Data12.
					case 35:
						{
							// Data 12
							DataSet DCardholdersOnly = SQLPerform.RetrieveCustomDataset("SELECT FirstName,ID,Lastname,Data12 FROM Cardholders", "Cardholders");
							if (ExactMatch.Checked == true)
							{
								var loopTo80 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo80; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["Data12"] != System.Convert.DBNull)
									{
										if ((Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Data12"]).ToUpper().TrimEnd() ?? "") == (this.SearchSpec.Text.ToUpper().TrimEnd() ?? ""))
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}

							if (ExactMatch.Checked == false)
							{
								var loopTo81 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo81; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["Data12"] != System.Convert.DBNull)
									{
										if (Strings.InStr(Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Data12"]).ToUpper().TrimEnd(), this.SearchSpec.Text.ToUpper().TrimEnd(), Microsoft.VisualBasic.CompareMethod.Binary) > 0)
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}
							break;
						}
					// Index 36 reads Data13.
					case 36:
						{
							// Data 13
							DataSet DCardholdersOnly = SQLPerform.RetrieveCustomDataset("SELECT FirstName,ID,Lastname,Data13 FROM Cardholders", "Cardholders");
							if (ExactMatch.Checked == true)
							{
								var loopTo82 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo82; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["Data13"] != System.Convert.DBNull)
									{
										if ((Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Data13"]).ToUpper().TrimEnd() ?? "") == (this.SearchSpec.Text.ToUpper().TrimEnd() ?? ""))
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}

							if (ExactMatch.Checked == false)
							{
								var loopTo83 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo83; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["Data13"] != System.Convert.DBNull)
									{
										if (Strings.InStr(Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Data13"]).ToUpper().TrimEnd(), this.SearchSpec.Text.ToUpper().TrimEnd(), Microsoft.VisualBasic.CompareMethod.Binary) > 0)
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}
							break;
						}
					// Index 37 reads Data14, the last of the configurable columns.
					case 37:
						{
							// Data 14
							DataSet DCardholdersOnly = SQLPerform.RetrieveCustomDataset("SELECT FirstName,ID,Lastname,Data14 FROM Cardholders", "Cardholders");
							if (ExactMatch.Checked == true)
							{
								var loopTo84 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo84; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["Data14"] != System.Convert.DBNull)
									{
										if ((Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Data14"]).ToUpper().TrimEnd() ?? "") == (this.SearchSpec.Text.ToUpper().TrimEnd() ?? ""))
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}

							if (ExactMatch.Checked == false)
							{
								var loopTo85 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo85; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["Data14"] != System.Convert.DBNull)
									{
										if (Strings.InStr(Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Data14"]).ToUpper().TrimEnd(), this.SearchSpec.Text.ToUpper().TrimEnd(), Microsoft.VisualBasic.CompareMethod.Binary) > 0)
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}
							break;
						}
					// Notes: only a substring search is possible. The selection handler unchecks
					// and disables ExactMatch for this index, so once it has run the branch below
					// always executes.
					case 38:
						{
							// Notes
							DataSet DCardholdersOnly = SQLPerform.RetrieveCustomDataset("SELECT Notes,ID,Lastname,Firstname FROM Cardholders", "Cardholders");

							// We don't allow an exact match
							if (ExactMatch.Checked == false)
							{
								var loopTo86 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo86; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["Notes"] != System.Convert.DBNull)
									{
										// Notes can hold long text. The spec, up to 200
										// characters, is searched anywhere within it after both
										// sides are upper-cased.
										if (Strings.InStr(Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Notes"]).ToUpper().TrimEnd(), this.SearchSpec.Text.ToUpper().TrimEnd(), Microsoft.VisualBasic.CompareMethod.Binary) > 0)
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}
							break;
						}
					// PIN: the selection handler turns on NumbersOnly, limits input to 5
					// characters and checks exact match by default.
					case 39:
						{
							// PIN
							DataSet DCardholdersOnly = SQLPerform.RetrieveCustomDataset("SELECT FirstName,ID,Lastname,PIN FROM Cardholders", "Cardholders");
							if (ExactMatch.Checked == true)
							{
								var loopTo87 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo87; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["PIN"] != System.Convert.DBNull)
									{
										// ToUpper has no effect on digits, so this is a plain
										// exact comparison of the trimmed values.
										if ((Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["PIN"]).ToUpper().TrimEnd() ?? "") == (this.SearchSpec.Text.ToUpper().TrimEnd() ?? ""))
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}

							if (ExactMatch.Checked == false)
							{
								var loopTo88 = DCardholdersOnly.Tables["Cardholders"].Rows.Count - 1;
								for (I = 0; I <= loopTo88; I++)
								{
									if (DCardholdersOnly.Tables["Cardholders"].Rows[I]["PIN"] != System.Convert.DBNull)
									{
										// With exact match off, a partial PIN such as "12" matches
										// every stored PIN that contains those digits in sequence.
										if (Strings.InStr(Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["PIN"]).ToUpper().TrimEnd(), this.SearchSpec.Text.ToUpper().TrimEnd(), Microsoft.VisualBasic.CompareMethod.Binary) > 0)
										{
											string RecordFound;
											string IDField = Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["ID"]).TrimEnd();
											RecordFound = IDField;
											RecordFound = RecordFound + " - ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Lastname"]).TrimEnd();
											RecordFound = RecordFound + ", ";
											RecordFound = RecordFound + Convert.ToString(DCardholdersOnly.Tables["Cardholders"].Rows[I]["Firstname"]).TrimEnd();
											this.Results.Items.Add(RecordFound);
											this.Results.SelectedIndex = 0;
										}
									}
								}
							}
							break;
						}
				}
				// Reached after every branch. An empty list means no row passed the filters.
				if (Results.Items.Count == 0)
				{
					// An information box with no explicit title; its return value is ignored.
					Interaction.MsgBox("No records have been found matching your search criteria.", MsgBoxStyle.Information, null);
					// Select stays disabled while the list is empty, so this path never leaves
					// Select usable on an empty list.
					OKButton.Enabled = false;
					return;
				}

				// Every branch that added a line also set SelectedIndex to 0, so Select acts on
				// the first line until the user picks another.
				OKButton.Enabled = true;
			}
		}


		/// <summary>
		/// Reconfigures the inputs for the newly chosen field. It clears the typed spec, sets its
		/// length limit, sets the default and availability of ExactMatch, chooses which of
		/// SearchSpec, SearchSpecCombo and SearchDateTime is shown, and sets NumbersOnly. The case
		/// numbers must match PopulateSearchCombo's order and the branches in SearchButton_Click.
		/// </summary>
		private void SearchCombo_SelectedIndexChanged(object sender, EventArgs e)
		{
			// Clearing stops text typed for one field from being searched against another. A new
			// MaxLength does not shorten existing text, which is another reason to empty the box
			// first.
			this.SearchSpec.Text = "";
			switch (this.SearchCombo.SelectedIndex)
			{
				// Card ID: up to 16 characters, exact match on by default.
				case 0:
					{
						// Card ID
						this.SearchSpec.MaxLength = 16;
						this.ExactMatch.Checked = true;
						this.ExactMatch.Enabled = true;
						this.ExactMatch.Visible = true;
						this.SearchSpec.Visible = true;
						this.SearchSpecCombo.Visible = false;
						this.SearchDateTime.Visible = false;
						this.NumbersOnly = false;
						break;
					}
				// First Name: 50 characters, substring search by default.
				case 1:
					{
						// First Name
						this.SearchSpec.MaxLength = 50;
						this.ExactMatch.Checked = false;
						this.ExactMatch.Enabled = true;
						this.ExactMatch.Visible = true;
						this.SearchSpec.Visible = true;
						this.SearchSpecCombo.Visible = false;
						this.SearchDateTime.Visible = false;
						this.NumbersOnly = false;
						break;
					}
				// Last Name: the same settings as First Name.
				case 2:
					{
						// Last Name
						this.SearchSpec.MaxLength = 50;
						this.ExactMatch.Checked = false;
						this.ExactMatch.Enabled = true;
						this.ExactMatch.Visible = true;
						this.SearchSpec.Visible = true;
						this.SearchSpecCombo.Visible = false;
						this.SearchDateTime.Visible = false;
						this.NumbersOnly = false;
						break;
					}
				// Initials: at most 2 characters, substring search by default.
				case 3:
					{
						// Initials
						this.SearchSpec.MaxLength = 2;
						this.ExactMatch.Checked = false;
						this.ExactMatch.Enabled = true;
						this.ExactMatch.Visible = true;
						this.SearchSpec.Visible = true;
						this.SearchSpecCombo.Visible = false;
						this.SearchDateTime.Visible = false;
						this.NumbersOnly = false;
						break;
					}
				// AdminLogin: 20 characters, exact match on by default.
				case 4:
					{
						// AdminLogin
						this.SearchSpec.MaxLength = 20;
						this.ExactMatch.Checked = true;
						this.ExactMatch.Enabled = true;
						this.ExactMatch.Visible = true;
						this.SearchSpec.Visible = true;
						this.SearchSpecCombo.Visible = false;
						this.SearchDateTime.Visible = false;
						this.NumbersOnly = false;
						break;
					}
				// AdminPassword: 20 characters, exact match on by default.
				case 5:
					{
						// AdminPassword
						this.SearchSpec.MaxLength = 20;
						this.ExactMatch.Checked = true;
						this.ExactMatch.Enabled = true;
						this.ExactMatch.Visible = true;
						this.SearchSpec.Visible = true;
						this.SearchSpecCombo.Visible = false;
						this.SearchDateTime.Visible = false;
						this.NumbersOnly = false;
						break;
					}
				// Access Level: the text box and ExactMatch are hidden, and SearchSpecCombo is
				// shown with the access levels. The search compares against the combo's text, and
				// MaxLength has no effect while SearchSpec is hidden.
				case 6:
					{
						// Access Level
						this.SearchSpec.MaxLength = 40;
						this.ExactMatch.Checked = false;
						this.ExactMatch.Enabled = true;
						this.ExactMatch.Visible = false;
						this.SearchSpec.Visible = false;
						this.SearchSpecCombo.Visible = true;
						this.NumbersOnly = false;
						// Rebuilds the list, then index 0 selects "No Access".
						// PopulateAccessLevelsCombo always adds that entry first, so the index is
						// valid even when no access levels exist.
						this.PopulateAccessLevelsCombo();
						this.SearchSpecCombo.SelectedIndex = 0;
						this.SearchDateTime.Visible = false;
						break;
					}
				// ActivationDate: the date picker becomes visible. The search reads only its Value
				// and ignores ExactMatch, which is hidden here.
				case 7:
					{
						// ActivationDate
						this.SearchDateTime.Visible = true;
						this.SearchSpec.MaxLength = 40;
						this.ExactMatch.Checked = false;
						this.ExactMatch.Enabled = true;
						this.ExactMatch.Visible = false;
						this.SearchSpec.Visible = false;
						this.SearchSpecCombo.Visible = true;
						this.NumbersOnly = false;
						break;
					}
				// Status: SearchSpecCombo holds the seven status values that the Status branch
				// compares card rows with.
				case 8:
					{
						// Status
						this.SearchSpec.MaxLength = 40;
						this.ExactMatch.Checked = false;
						this.ExactMatch.Enabled = true;
						this.ExactMatch.Visible = false;
						this.SearchSpec.Visible = false;
						this.SearchSpecCombo.Visible = true;
						this.SearchDateTime.Visible = false;
						this.NumbersOnly = false;
						// The list is cleared before refilling, so switching between fields does
						// not duplicate entries.
						this.SearchSpecCombo.Items.Clear();
						this.SearchSpecCombo.Items.Add("Active");
						this.SearchSpecCombo.Items.Add("Inactive");
						this.SearchSpecCombo.Items.Add("Lost");
						this.SearchSpecCombo.Items.Add("Stolen");
						this.SearchSpecCombo.Items.Add("Destroyed");
						this.SearchSpecCombo.Items.Add("Expired");
						this.SearchSpecCombo.Items.Add("Suspended");
						// "Active" is the initial choice, so a search can run without the user
						// touching the combo.
						this.SearchSpecCombo.SelectedIndex = 0;
						break;
					}
				// Address 1: 40 characters, substring search by default, text box shown.
				case 9:
					{
						// Address 1
						this.SearchSpec.MaxLength = 40;
						this.ExactMatch.Checked = false;
						this.ExactMatch.Enabled = true;
						this.ExactMatch.Visible = true;
						this.SearchSpec.Visible = true;
						this.SearchSpecCombo.Visible = false;
						this.SearchDateTime.Visible = false;
						this.NumbersOnly = false;
						break;
					}
				// Address 2: the same settings as Address 1.
				case 10:
					{
						// Address 2
						this.SearchSpec.MaxLength = 40;
						this.ExactMatch.Checked = false;
						this.ExactMatch.Enabled = true;
						this.ExactMatch.Visible = true;
						this.SearchSpec.Visible = true;
						this.SearchSpecCombo.Visible = false;
						this.SearchDateTime.Visible = false;
						this.NumbersOnly = false;
						break;
					}
				// City: 30 characters.
				case 11:
					{
						// City
						this.SearchSpec.MaxLength = 30;
						this.ExactMatch.Checked = false;
						this.ExactMatch.Visible = true;
						this.ExactMatch.Enabled = true;
						this.SearchSpec.Visible = true;
						this.SearchSpecCombo.Visible = false;
						this.SearchDateTime.Visible = false;
						this.NumbersOnly = false;
						break;
					}
				// State/Province: 30 characters.
				case 12:
					{
						// State/Province
						this.SearchSpec.MaxLength = 30;
						this.ExactMatch.Checked = false;
						this.ExactMatch.Enabled = true;
						this.ExactMatch.Visible = true;
						this.SearchSpec.Visible = true;
						this.SearchSpecCombo.Visible = false;
						this.SearchDateTime.Visible = false;
						this.NumbersOnly = false;
						break;
					}
				// Country: 50 characters.
				case 13:
					{
						// Country
						this.SearchSpec.MaxLength = 50;
						this.ExactMatch.Checked = false;
						this.ExactMatch.Enabled = true;
						this.ExactMatch.Visible = true;
						this.SearchSpec.Visible = true;
						this.SearchSpecCombo.Visible = false;
						this.SearchDateTime.Visible = false;
						this.NumbersOnly = false;
						break;
					}
				// Postal Code: 20 characters.
				case 14:
					{
						// Zip
						this.SearchSpec.MaxLength = 20;
						this.ExactMatch.Checked = false;
						this.ExactMatch.Enabled = true;
						this.ExactMatch.Visible = true;
						this.SearchSpec.Visible = true;
						this.SearchSpecCombo.Visible = false;
						this.SearchDateTime.Visible = false;
						this.NumbersOnly = false;
						break;
					}
				// Phone 1: 20 characters.
				case 15:
					{
						// Phone 1
						this.SearchSpec.MaxLength = 20;
						this.ExactMatch.Checked = false;
						this.ExactMatch.Enabled = true;
						this.ExactMatch.Visible = true;
						this.SearchSpec.Visible = true;
						this.SearchSpecCombo.Visible = false;
						this.SearchDateTime.Visible = false;
						this.NumbersOnly = false;
						break;
					}
				// Phone 2: 20 characters.
				case 16:
					{
						// Phone 2
						this.SearchSpec.MaxLength = 20;
						this.ExactMatch.Checked = false;
						this.ExactMatch.Enabled = true;
						this.ExactMatch.Visible = true;
						this.SearchSpec.Visible = true;
						this.SearchSpecCombo.Visible = false;
						this.SearchDateTime.Visible = false;
						this.NumbersOnly = false;
						break;
					}
				// Cell: 20 characters.
				case 17:
					{
						// Cell
						this.SearchSpec.MaxLength = 20;
						this.ExactMatch.Checked = false;
						this.ExactMatch.Enabled = true;
						this.ExactMatch.Visible = true;
						this.SearchSpec.Visible = true;
						this.SearchSpecCombo.Visible = false;
						this.SearchDateTime.Visible = false;
						this.NumbersOnly = false;
						break;
					}
				// Fax: 20 characters.
				case 18:
					{
						// Fax
						this.SearchSpec.MaxLength = 20;
						this.ExactMatch.Checked = false;
						this.ExactMatch.Enabled = true;
						this.ExactMatch.Visible = true;
						this.SearchSpec.Visible = true;
						this.SearchSpecCombo.Visible = false;
						this.SearchDateTime.Visible = false;
						this.NumbersOnly = false;
						break;
					}
				// Company: 60 characters, the widest limit among the contact fields.
				case 19:
					{
						// Company
						this.SearchSpec.MaxLength = 60;
						this.ExactMatch.Checked = false;
						this.ExactMatch.Enabled = true;
						this.ExactMatch.Visible = true;
						this.SearchSpec.Visible = true;
						this.SearchSpecCombo.Visible = false;
						this.SearchDateTime.Visible = false;
						this.NumbersOnly = false;
						break;
					}
				// Position: 40 characters.
				case 20:
					{
						// Position
						this.SearchSpec.MaxLength = 40;
						this.ExactMatch.Checked = false;
						this.ExactMatch.Enabled = true;
						this.ExactMatch.Visible = true;
						this.SearchSpec.Visible = true;
						this.SearchSpecCombo.Visible = false;
						this.SearchDateTime.Visible = false;
						this.NumbersOnly = false;
						break;
					}
				// Department: 40 characters.
				case 21:
					{
						// Department
						this.SearchSpec.MaxLength = 40;
						this.ExactMatch.Checked = false;
						this.ExactMatch.Enabled = true;
						this.ExactMatch.Visible = true;
						this.SearchSpec.Visible = true;
						this.SearchSpecCombo.Visible = false;
						this.SearchDateTime.Visible = false;
						this.NumbersOnly = false;
						break;
					}
				// Email: 100 characters.
				case 22:
					{
						// Email
						this.SearchSpec.MaxLength = 100;
						this.ExactMatch.Checked = false;
						this.ExactMatch.Enabled = true;
						this.ExactMatch.Visible = true;
						this.SearchSpec.Visible = true;
						this.SearchSpecCombo.Visible = false;
						this.SearchDateTime.Visible = false;
						this.NumbersOnly = false;
						break;
					}
				// Web: 100 characters.
				case 23:
					{
						// Web
						this.SearchSpec.MaxLength = 100;
						this.ExactMatch.Checked = false;
						this.ExactMatch.Enabled = true;
						this.ExactMatch.Visible = true;
						this.SearchSpec.Visible = true;
						this.SearchSpecCombo.Visible = false;
						this.SearchDateTime.Visible = false;
						this.NumbersOnly = false;
						break;
					}
				// Data 1 through Data 14 (indexes 24 to 37) all use 40 characters, with substring
				// search by default.
				case 24:
					{
						// Data 1
						this.SearchSpec.MaxLength = 40;
						this.ExactMatch.Checked = false;
						this.ExactMatch.Enabled = true;
						this.ExactMatch.Visible = true;
						this.SearchSpec.Visible = true;
						this.SearchSpecCombo.Visible = false;
						this.SearchDateTime.Visible = false;
						this.NumbersOnly = false;
						break;
					}
				case 25:
					{
						// Data 2
						this.SearchSpec.MaxLength = 40;
						this.ExactMatch.Checked = false;
						this.ExactMatch.Enabled = true;
						this.ExactMatch.Visible = true;
						this.SearchSpec.Visible = true;
						this.SearchSpecCombo.Visible = false;
						this.SearchDateTime.Visible = false;
						this.NumbersOnly = false;
						break;
					}
				case 26:
					{
						// Data 3
						this.SearchSpec.MaxLength = 40;
						this.ExactMatch.Checked = false;
						this.ExactMatch.Enabled = true;
						this.ExactMatch.Visible = true;
						this.SearchSpec.Visible = true;
						this.SearchSpecCombo.Visible = false;
						this.SearchDateTime.Visible = false;
						this.NumbersOnly = false;
						break;
					}
				case 27:
					{
						// Data 4
						this.SearchSpec.MaxLength = 40;
						this.ExactMatch.Checked = false;
						this.ExactMatch.Enabled = true;
						this.ExactMatch.Visible = true;
						this.SearchSpec.Visible = true;
						this.SearchSpecCombo.Visible = false;
						this.SearchDateTime.Visible = false;
						this.NumbersOnly = false;
						break;
					}
				case 28:
					{
						// Data 5
						this.SearchSpec.MaxLength = 40;
						this.ExactMatch.Checked = false;
						this.ExactMatch.Enabled = true;
						this.ExactMatch.Visible = true;
						this.SearchSpec.Visible = true;
						this.SearchSpecCombo.Visible = false;
						this.SearchDateTime.Visible = false;
						this.NumbersOnly = false;
						break;
					}
				case 29:
					{
						// Data 6
						this.SearchSpec.MaxLength = 40;
						this.ExactMatch.Checked = false;
						this.ExactMatch.Enabled = true;
						this.ExactMatch.Visible = true;
						this.SearchSpec.Visible = true;
						this.SearchSpecCombo.Visible = false;
						this.SearchDateTime.Visible = false;
						this.NumbersOnly = false;
						break;
					}
				case 30:
					{
						// Data 7
						this.SearchSpec.MaxLength = 40;
						this.ExactMatch.Checked = false;
						this.ExactMatch.Enabled = true;
						this.ExactMatch.Visible = true;
						this.SearchSpec.Visible = true;
						this.SearchSpecCombo.Visible = false;
						this.SearchDateTime.Visible = false;
						this.NumbersOnly = false;
						break;
					}
				case 31:
					{
						// Data 8
						this.SearchSpec.MaxLength = 40;
						this.ExactMatch.Checked = false;
						this.ExactMatch.Enabled = true;
						this.ExactMatch.Visible = true;
						this.SearchSpec.Visible = true;
						this.SearchSpecCombo.Visible = false;
						this.SearchDateTime.Visible = false;
						this.NumbersOnly = false;
						break;
					}
				case 32:
					{
						// Data 9
						this.SearchSpec.MaxLength = 40;
						this.ExactMatch.Checked = false;
						this.ExactMatch.Enabled = true;
						this.ExactMatch.Visible = true;
						this.SearchSpec.Visible = true;
						this.SearchSpecCombo.Visible = false;
						this.SearchDateTime.Visible = false;
						this.NumbersOnly = false;
						break;
					}
				case 33:
					{
						// Data 10
						this.SearchSpec.MaxLength = 40;
						this.ExactMatch.Checked = false;
						this.ExactMatch.Enabled = true;
						this.ExactMatch.Visible = true;
						this.SearchSpec.Visible = true;
						this.SearchSpecCombo.Visible = false;
						this.SearchDateTime.Visible = false;
						this.NumbersOnly = false;
						break;
					}
				case 34:
					{
						// Data 11
						this.SearchSpec.MaxLength = 40;
						this.ExactMatch.Checked = false;
						this.ExactMatch.Enabled = true;
						this.ExactMatch.Visible = true;
						this.SearchSpec.Visible = true;
						this.SearchSpecCombo.Visible = false;
						this.SearchDateTime.Visible = false;
						this.NumbersOnly = false;
						break;
					}
				case 35:
					{
						// Data 12
						this.SearchSpec.MaxLength = 40;
						this.ExactMatch.Checked = false;
						this.ExactMatch.Enabled = true;
						this.ExactMatch.Visible = true;
						this.SearchSpec.Visible = true;
						this.SearchSpecCombo.Visible = false;
						this.SearchDateTime.Visible = false;
						this.NumbersOnly = false;
						break;
					}
				case 36:
					{
						// Data 13
						this.SearchSpec.MaxLength = 40;
						this.ExactMatch.Checked = false;
						this.ExactMatch.Enabled = true;
						this.ExactMatch.Visible = true;
						this.SearchSpec.Visible = true;
						this.SearchSpecCombo.Visible = false;
						this.SearchDateTime.Visible = false;
						this.NumbersOnly = false;
						break;
					}
				case 37:
					{
						// Data 14
						this.SearchSpec.MaxLength = 40;
						this.ExactMatch.Checked = false;
						this.ExactMatch.Visible = true;
						this.ExactMatch.Enabled = true;
						this.SearchSpec.Visible = true;
						this.SearchSpecCombo.Visible = false;
						this.SearchDateTime.Visible = false;
						this.NumbersOnly = false;
						break;
					}
				// Notes: 200 characters, the longest limit.
				case 38:
					{
						// Notes
						this.SearchSpec.MaxLength = 200;
						this.ExactMatch.Checked = false;
						this.ExactMatch.Visible = true;
						// Disabling the box while it is unchecked pins the Notes search to its
						// substring branch.
						this.ExactMatch.Enabled = false;
						this.SearchSpec.Visible = true;
						this.SearchSpecCombo.Visible = false;
						this.SearchDateTime.Visible = false;
						this.NumbersOnly = false;
						break;
					}
				// PIN: 5 characters, exact match on, and the only field that filters keystrokes.
				case 39:
					{
						// PIN
						this.SearchSpec.MaxLength = 5;
						this.ExactMatch.Checked = true;
						this.ExactMatch.Visible = true;
						this.ExactMatch.Enabled = true;
						this.SearchSpec.Visible = true;
						this.SearchSpecCombo.Visible = false;
						this.SearchDateTime.Visible = false;
						// This enables the digit filter in SearchSpec_KeyPress. Every other case
						// sets it back to false, so the filter applies to this field alone.
						this.NumbersOnly = true;
						break;
					}
			}
		}

		/// <summary>
		/// Gives the same result as the Select button: it takes the ID before the first space and
		/// closes. The Items.Count guard ignores double-clicks on an empty list.
		/// </summary>
		private void Results_DoubleClick(object sender, EventArgs e)
		{
			if (Results.Items.Count != 0)
			{
				// Zero-based IndexOf: for "7 - Lee, Kim" it returns 1, so the ID is "7".
				int i = Convert.ToString(Results.SelectedItem).IndexOf(" ", StringComparison.Ordinal);
				IDFound = Convert.ToString(Results.SelectedItem).Substring(0, i);
				Close();
			}
		}

		/// <summary>
		/// Fills SearchSpecCombo for the Access Level search: a fixed "No Access" entry followed by
		/// one "ID - Name" entry per AccessLevels row, sorted by name by the query. The Access
		/// Level branch in SearchButton_Click reads back the text before the first space, so the ID
		/// must come first and be followed by a space.
		/// </summary>
		private void PopulateAccessLevelsCombo()
		{
			string Source;
			DataSet ADSr;
			string KVal;
			int I;
			var SQLPerform = new ServerDataAccess();
			// The ORDER BY only affects display order; the search uses the ID taken from each
			// entry's text.
			Source = "SELECT * FROM AccessLevels ORDER BY AccessLevelName";
			ADSr = SQLPerform.RetrieveCustomDataset(Source, "AccessLevels");
			// Cleared so that reselecting Access Level does not stack duplicate entries.
			this.SearchSpecCombo.Items.Clear();
			this.SearchSpecCombo.Items.Add("No Access");
			var loopTo = ADSr.Tables["AccessLevels"].Rows.Count - 1;
			for (I = 0; I <= loopTo; I++)
			{
				// The name is trimmed of trailing spaces; the ID column is used as stored.
				KVal = Convert.ToString(ADSr.Tables["AccessLevels"].Rows[I]["AccessLevelName"]).TrimEnd();
				// A row with ID 3 and name "Lobby " becomes "3 - Lobby".
				KVal = Convert.ToString(ADSr.Tables["AccessLevels"].Rows[I]["ID"]) + " - " + KVal;
				this.SearchSpecCombo.Items.Add(KVal);
			}

		}

		/// <summary>
		/// While NumbersOnly is set, only digits and Backspace reach the PIN text box, and every
		/// other typed character is suppressed. When the flag is false, every key passes through
		/// unchanged.
		/// </summary>
		private void SearchSpec_KeyPress(object sender, KeyPressEventArgs e)
		{
			if (NumbersOnly)
			{
				// AscW gives the character's code: 48 to 57 are "0" to "9", and 8 is Backspace. In
				// C#, & binds tighter than |, so the test reads as (digit) or (Backspace). All
				// operands are evaluated, because these operators do not short-circuit.
				if (Strings.AscW(e.KeyChar) > 47 & Strings.AscW(e.KeyChar) < 58 | Strings.AscW(e.KeyChar) == 8)
				{
					// Handled set to false lets the key through to the text box.
					e.Handled = false;
				}
				else
				{
					// Handled set to true discards the character, so letters and punctuation never
					// appear in a PIN spec.
					e.Handled = true;
				}
			}
		}
	}
}
