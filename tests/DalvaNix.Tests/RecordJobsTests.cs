/*
 * Drives the client's record-keeping windows by calling their own event handlers, with a fresh
 * database and an in-process command server behind them, and then reads the rows those handlers
 * wrote. The constructor builds the database in a set order: stored procedures scraped from the
 * installer source, the parameter rows, the service's integrity check, and then the default
 * administrator. After that it points the static Global settings at the local server. Each test
 * seeds rows through the Holder, Level and Card helpers, works the forms through Click, Tool and
 * TreeMenu, and checks the results with Value, Table and Matrix. The service's recorded requests
 * are counted by their "138|" prefix. Because Global and the culture are process-wide, the class
 * shares the Desktop collection.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using TORRELIOServer;
using Xunit;
using static DalvaNix.Tests.Desktop;

namespace DalvaNix.Tests
{
    // The client's record-keeping jobs (cardholders, cards, search, deletes, imports, access levels, schedules,
    // holidays) through the forms' own handlers, answered by the service's command handler from a database made
    // as the installer makes it and checked as the service checks it at start.
    [Collection("Desktop")]
    public class RecordJobsTests : IClassFixture<ReportDatabase>, IDisposable
    {
        /// <summary>
        /// A new server per test instance, since xUnit builds the class afresh for each test. It
        /// answers with the service's real command handler, its Port becomes Global.CommandPort,
        /// and its Requests list is what the sync-count assertions read.
        /// </summary>
        readonly WireServer service = new WireServer(AsynchronousSocketListener.AnswerCommand);
        /// <summary>
        /// Connection string of the database made for this instance. Every helper below opens its
        /// own connection with it.
        /// </summary>
        readonly string cs;

        public RecordJobsTests(Desktop desktop, ReportDatabase database)
        {
            cs = database.Create();
            // The installer's source text is only mined here: each CREATE PROCEDURE passed as a
            // literal to ExecuteNonQuery is run as written. The character class stops each match
            // at the first double quote.
            string install = ReportDatabase.InstallerSource();
            foreach (Match m in Regex.Matches(install, "ExecuteNonQuery\\(\"(CREATE PROCEDURE [^\"]+)\"\\)"))
                ReportTests.Execute(cs, m.Groups[1].Value);
            // One row for each "...LastChange" parameter the installer seeds, stamped a day before
            // now. The last-change stamps read later in the tree-delete test start from this
            // value.
            foreach (Match m in Regex.Matches(install, "VALUES\\('(\\w+LastChange)','"))
                ReportTests.Execute(cs, "INSERT INTO DatabaseParameters (Parameter, Timestamp) VALUES (@p0, @p1)", m.Groups[1].Value, DateTime.Now.AddDays(-1));
            ReportTests.Execute(cs, "INSERT INTO DatabaseParameters (Parameter, Value) VALUES ('Version', '7.0')");
            // The checker is reached by name through reflection. Passing true to CreateInstance
            // allows a non-public constructor, and Invoke with null arguments needs a
            // parameterless DatabaseIntegrityCheck. It runs after the procedures and parameter
            // rows are in place.
            Type checker = typeof(AsynchronousSocketListener).Assembly.GetType("TORRELIOServer.DatabaseChecker");
            checker.GetMethod("DatabaseIntegrityCheck").Invoke(Activator.CreateInstance(checker, true), null);
            ReportTests.Execute(cs, "INSERT INTO Cardholders (FirstName, LastName, AdminBoolean, AdminLogin, AdminPassword) VALUES ('Default', 'Admin', 1, 'admin', @p0)", new Cryptography().CreateDBPassword("password"));
            // These statics outlive the instance, so every test overwrites them here before any
            // form is opened.
            Global.ServerLocation = "127.0.0.1";
            Global.CommandPort = service.Port;
            Global.AdminID = Value("SELECT ID FROM Cardholders");
            // Uses the "LastName, FirstName" form that the name combo shows.
            Global.AdminName = "Admin, Default";
        }

        public void Dispose()
        {
            service.Dispose();
            // Removes the client settings file under the application directory so the next test's
            // forms don't start from it.
            File.Delete(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Settings", "ClientParameters.txt"));
        }

        string Value(string sql, params object[] values)
        {
            // Returns the first column of the first row as trimmed text, which removes the padding
            // of fixed-width char columns. It returns null when no row comes back, and the
            // deletion asserts rely on that. A NULL column becomes "" through Convert.ToString.
            // Example: SELECT COUNT(*) with one admin gives "1".
            return Table(sql, values).Rows.Cast<DataRow>().Select(r => Convert.ToString(r[0]).Trim()).FirstOrDefault();
        }

        DataTable Table(string sql, params object[] values)
        {
            DataTable table = new DataTable();
            using (SqlDataAdapter adapter = new SqlDataAdapter(sql, cs))
            {
                for (int i = 0; i < values.Length; i++)
                    adapter.SelectCommand.Parameters.AddWithValue("@p" + i, values[i]);
                // Fill opens and closes the connection itself, so no explicit Open is needed.
                adapter.Fill(table);
            }
            return table;
        }

        /// <summary>
        /// Presses a button of the Cardholders toolbar by index through the form's own click
        /// handler. In these tests 0 starts an edit, 1 a new record, 4 saves, 6 deletes and 10
        /// opens search. The answer and fill arguments go on to Click, and its message list is
        /// returned.
        /// </summary>
        static List<string> Tool(CardholdersForm form, int button, DialogResult answer = DialogResult.OK, Action<Form> fill = null)
        {
            ToolBar bar = Field<ToolBar>(form, "_ToolBar1");
            return Click(form, "ToolBar1_ButtonClick", answer, new ToolBarButtonClickEventArgs(bar.Buttons[button]), fill);
        }

        static void Text(Form form, string field, string text)
        {
            Field<Control>(form, field).Text = text;
        }

        /// <summary>
        /// Looks up public or non-public instance methods, for example Main's InitiateTree, which
        /// builds the tree that the Tree helper reads. A name with no match makes GetMethod return
        /// null and the call throw.
        /// </summary>
        static void Call(object target, string method, params object[] args)
        {
            target.GetType().GetMethod(method, BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.Instance).Invoke(target, args);
        }

        /// <summary>
        /// The ID is found again by last name, so a test must not seed two cardholders sharing one.
        /// </summary>
        string Holder(string first, string last)
        {
            ReportTests.Execute(cs, "INSERT INTO Cardholders (FirstName, LastName, AdminBoolean) VALUES (@p0, @p1, 0)", first, last);
            return Value("SELECT ID FROM Cardholders WHERE LastName = @p0", last);
        }

        /// <summary>
        /// Found again by name, like Holder. The returned ID string is what the combos show before
        /// " - Name".
        /// </summary>
        string Level(string name)
        {
            ReportTests.Execute(cs, "INSERT INTO AccessLevels (AccessLevelName) VALUES (@p0)", name);
            return Value("SELECT ID FROM AccessLevels WHERE AccessLevelName = @p0", name);
        }

        void Card(string cardID, string holder, string level)
        {
            // Every seeded card is Active, created now, with no expiry and both panic flags off.
            // The level is stored as given, so tests can pass "NA" instead of a real level ID.
            ReportTests.Execute(cs, "INSERT INTO Cards (CardID, CardholderID, AccessLevel, CreationDate, Status, CardExpires, PanicModeSetCard, PanicModeResetCard) VALUES (@p0, @p1, @p2, @p3, 'Active', 0, 0, 0)", cardID, holder, level, DateTime.Now);
        }

        // The Cardholders window opened on the given cardholder and put in edit mode.
        static CardholdersForm Edit(string last)
        {
            CardholdersForm form = new CardholdersForm();
            Click(form, "CardholdersForm_Load");
            ComboBox names = Field<ComboBox>(form, "_LastNameBox");
            // FindIndex gives -1 for a missing name, which leaves the combo with no selection.
            names.SelectedIndex = names.Items.Cast<DataRowView>().ToList().FindIndex(v => v["LastName"].ToString().Trim() == last);
            // Setting SelectedIndex from code doesn't raise SelectionChangeCommitted, so the
            // handler that loads the chosen cardholder is called directly.
            Click(form, "LastNameBox_SelectionChangeCommitted");
            Tool(form, 0);
            return form;
        }

        /// <summary>
        /// Fills the Add Card dialog and presses OK. For example, "42" with padding on and 6 digits
        /// is stored as "000042", as the card assertions further on show.
        /// </summary>
        static void AddCard(Form dialog, string cardID, bool pad, string digits)
        {
            ((AddCard)dialog).UniformIDLength.Checked = pad;
            ((AddCard)dialog).DigitLength.Text = digits;
            ((AddCard)dialog).CardID.Text = cardID;
            Click(dialog, "AddCardOK_Click");
        }

        [Fact]
        public void CardholderIsAddedEditedBrowsedMadeAdminRenamedAndDeleted()
        {
            // System > Edit User Records opens the window modally; closing it tells the devices to sync.
            using (Main main = new Main())
                Click(main, "MenuItem2_Click", fill: d => Cardholders((CardholdersForm)d));
            // Closing the window after the edits must leave at least one "138|" request on the
            // service.
            Assert.Contains(service.Requests, r => r.StartsWith("138|"));
        }

        void Cardholders(CardholdersForm form)
        {
            // Button 1 starts a blank record, which the save at button 4 inserts.
            Tool(form, 1);
            Text(form, "FirstName", "Ray");
            Text(form, "LastNameTextBox", "Ortiz");
            // The pipe and percent characters here and in the notes at 147 must come back
            // unchanged from the database.
            Text(form, "Address1Text", "1 Main St | Unit 4");
            Text(form, "Phone1Text", "555-0100");
            Text(form, "CompanyText", "Acme");
            Text(form, "Data1Text", "Blue");
            // An empty message list means the save went through without any prompt or error box.
            Assert.Empty(Tool(form, 4));
            DataRow ray = Table("SELECT * FROM Cardholders WHERE LastName = 'Ortiz'").Rows[0];
            Assert.Equal(new[] { "Ray", "1 Main St | Unit 4", "555-0100", "Acme", "Blue" }, new[] { "FirstName", "Address1", "Phone1", "Company", "Data1" }.Select(c => ray[c].ToString().Trim()));
            // After saving, the name combo shows the new record as "LastName, FirstName".
            Assert.Equal("Ortiz, Ray", Field<ComboBox>(form, "_LastNameBox").Text);

            // Edit: an administrator with a login and password, who can then log in.
            Tool(form, 0);
            Text(form, "CityText", "Springfield");
            Text(form, "NotesText", "Keys 3|4, 100%");
            Field<CheckBox>(form, "_AdminCheck").Checked = true;
            Text(form, "AdminLogin", "ray");
            Text(form, "_AdminPassword", "secret1");
            Text(form, "AdminPasswordVerification", "secret1");
            Field<PictureBox>(form, "PictureBox1").Image = new System.Drawing.Bitmap(4, 4);
            Assert.Empty(Tool(form, 4));
            Assert.Equal("Springfield", Value("SELECT City FROM Cardholders WHERE LastName = 'Ortiz'"));
            Assert.Equal("Keys 3|4, 100%", Value("SELECT Notes FROM Cardholders WHERE LastName = 'Ortiz'"));
            Assert.Equal("True", new ServerDataAccess().LookupEncryptedLogin("ray", "secret1"));

            // Browse back and forth, refresh.
            Tool(form, 12);
            Assert.Equal("Admin, Default", Field<ComboBox>(form, "_LastNameBox").Text);
            // An administrator edited without retyping the password is saved, and Ray's photo stays with Ray.
            Tool(form, 0);
            Text(form, "CityText", "Shelbyville");
            Assert.Empty(Tool(form, 4));
            Assert.Equal("Shelbyville", Value("SELECT City FROM Cardholders WHERE LastName = 'Admin'"));
            // The photo was set while the Ortiz record was shown, so the administrator must still
            // have none and the Ortiz record must keep its own.
            Assert.Empty(new ServerDataAccess().LoadCardholderImage(Global.AdminID));
            Assert.NotEmpty(new ServerDataAccess().LoadCardholderImage(Value("SELECT ID FROM Cardholders WHERE LastName = 'Ortiz'")));
            Tool(form, 13);
            Assert.Equal("Ortiz, Ray", Field<ComboBox>(form, "_LastNameBox").Text);
            // Changed behind the form's back, so only the refresh at button 17 can show the new
            // first name. The record is expected as the combo's last entry.
            ReportTests.Execute(cs, "UPDATE Cardholders SET FirstName = 'Raymond' WHERE LastName = 'Ortiz'");
            Tool(form, 17);
            Assert.Contains("Raymond", Field<ComboBox>(form, "_LastNameBox").Items.Cast<DataRowView>().Select(v => v["FullName"].ToString()).Last());

            // The Data1 field renamed, its label shown again.
            Click(form, "Data1Label_Click", fill: d => { Field<TextBox>(d, "_NewFieldName").Text = "Badge colour"; Click(d, "AddCardOK_Click"); });
            Assert.Equal("Badge colour", Field<Label>(form, "_Data1Label").Text);

            // Delete, confirmed.
            Tool(form, 13);
            // Single proves that the confirmation is the only message and that answering Yes
            // completes the delete.
            Assert.Equal("Are you sure you want to delete this user?", Tool(form, 6, DialogResult.Yes).Single());
            Assert.Null(Value("SELECT ID FROM Cardholders WHERE LastName = 'Ortiz'"));
            Tool(form, 15);
        }

        [Fact]
        public void CardsAreAddedSetRemovedMovedAndBulkAddedAndShownInTheTree()
        {
            // Card 555 belongs to the other cardholder so that an add of 555 can hit the duplicate
            // check.
            string ray = Holder("Ray", "Ortiz"), ada = Holder("Ada", "Lane"), staff = Level("Staff");
            Card("555", ada, staff);
            using (CardholdersForm form = Edit("Ortiz"))
            {
                Assert.Single(Click(form, "AddButton_Click", fill: d => AddCard(d, "42", true, "6")));
                // Padding 555 to 3 digits leaves "555", which is already on the other cardholder's
                // card, so the refusal is the last message.
                Assert.Contains("already assigned to another Cardholder", Click(form, "AddButton_Click", fill: d => AddCard(d, "555", true, "3")).Last());
                Field<ComboBox>(form, "_AccessLevelsCombo").SelectedItem = staff + " - Staff";
                Field<ComboBox>(form, "_StatusCombo").SelectedItem = "Lost";
                Field<CheckBox>(form, "_CardExpires").Checked = true;
                Field<DateTimePicker>(form, "_ExpirationDatePicker").Value = new DateTime(2030, 5, 6);
                Field<CheckBox>(form, "PanicSetCardChkBox").Checked = true;
                Click(form, "AddButton_Click", fill: d =>
                {
                    Assert.True(((AddCard)d).UniformIDLength.Checked);
                    Assert.Equal("3", ((AddCard)d).DigitLength.Text);
                    AddCard(d, "7", false, "6");
                });
                // Removes the just-added card 7, which is why it is missing from the list checked
                // at 216.
                Click(form, "RemoveButton_Click");
                Click(form, "BulkEnrollButton_Click", fill: d =>
                {
                    // The range is inclusive: 100 to 102 enrolls three cards, all unpadded.
                    Text(d, "_StartingCardID", "100");
                    Text(d, "_EndingCardID", "102");
                    Click(d, "OKButton_Click");
                });
                Assert.Empty(Tool(form, 4));
            }
            DataRow card = Table("SELECT * FROM Cards WHERE CardID = '000042'").Rows[0];
            // Expiry date and flags are compared as raw database values, and the rest as trimmed
            // text.
            Assert.Equal(new object[] { ray, staff, "Lost", true, new DateTime(2030, 5, 6), true }, new[] { "CardholderID", "AccessLevel", "Status", "CardExpires", "ExpirationDate", "PanicModeSetCard" }.Select(c => c == "CardExpires" || c == "PanicModeSetCard" || c == "ExpirationDate" ? card[c] : card[c].ToString().Trim()));
            Assert.Equal(new[] { "000042", "100", "101", "102" }, Table("SELECT CardID FROM Cards WHERE CardholderID = @p0 ORDER BY CardID", ray).Rows.Cast<DataRow>().Select(r => r[0].ToString().Trim()));

            using (CardholdersForm form = Edit("Ortiz"))
            {
                ListBox cards = Field<ListBox>(form, "_CardListBox");
                cards.SelectedIndex = cards.Items.Cast<object>().ToList().FindIndex(c => c.ToString().Trim() == "101");
                Click(form, "MoveButton_Click", fill: d =>
                {
                    ComboBox names = Field<ComboBox>(d, "CardholderName");
                    names.SelectedIndex = names.Items.IndexOf("Lane, Ada");
                    Click(d, "OKButton_Click");
                });
                // The move is only pending until the save at button 4, so the card still belongs
                // to the first cardholder here.
                Assert.Equal(ray, Value("SELECT CardholderID FROM Cards WHERE CardID = '101'"));
                cards.SelectedIndex = cards.Items.Cast<object>().ToList().FindIndex(c => c.ToString().Trim() == "102");
                Click(form, "RemoveButton_Click");
                Assert.Empty(Tool(form, 4));
                Assert.Equal(ada, Value("SELECT CardholderID FROM Cards WHERE CardID = '101'"));
                // The Remove at 230 is also applied at the save, which deletes card 102 outright.
                Assert.Null(Value("SELECT CardID FROM Cards WHERE CardID = '102'"));
            }

            using (Main main = new Main())
            {
                Call(main, "InitiateTree");
                // This static is left false for any later test in the process.
                Global.ShowCardsInCardholderTree = false;
                Click(main, "CardholderShowCardDetail_Click");
                // Root node 1 holds the cardholders, and each node's Tag is "Cardholder/" plus the
                // ID.
                TreeNode node = main.ItemTree.Nodes[1].Nodes.Cast<TreeNode>().Single(n => n.Text == "Ortiz, Ray");
                Assert.Equal("Cardholder/" + ray, node.Tag);
                // Card nodes read "CardID - Status - Expires: date", with the date in the current
                // culture's short form.
                Assert.Contains("000042 - Lost - Expires: " + new DateTime(2030, 5, 6).ToShortDateString(), node.Nodes.Cast<TreeNode>().Select(n => n.Text));
            }
        }
    
        /// <summary>
        /// Picks the search field by its position in the search combo, lets spec fill in the
        /// criteria, runs the search, and returns the result lines as "ID - LastName, FirstName".
        /// Reordering the combo's items would change what each case below searches.
        /// </summary>
        static string[] Find(Form search, int field, Action<Form> spec)
        {
            Field<ComboBox>(search, "_SearchCombo").SelectedIndex = field;
            spec(search);
            Click(search, "SearchButton_Click");
            return Field<ListBox>(search, "_Results").Items.Cast<string>().ToArray();
        }

        [Fact]
        public void SearchFindsCardholdersByEachKindOfFieldAndSelectsOne()
        {
            string ray = Holder("Ray", "Ortiz"), ada = Holder("Ada", "Lane"), staff = Level("Staff");
            // Data1 and PIN are set directly so that the searches on positions 24 and 39 have
            // values to match.
            ReportTests.Execute(cs, "UPDATE Cardholders SET Data1 = 'Blue', PIN = '4321' WHERE ID = @p0", ray);
            Card("100", ray, staff);
            // The second card uses the unchecked "NA" level and is marked Lost, so the level
            // search finds only the first cardholder and the status search only the second.
            Card("200", ada, "NA");
            ReportTests.Execute(cs, "UPDATE Cards SET Status = 'Lost' WHERE CardID = '200'");
            string[] both = { ray + " - Ortiz, Ray", ada + " - Lane, Ada" };
            using (CardholdersForm form = new CardholdersForm())
            {
                Click(form, "CardholdersForm_Load");
                Tool(form, 10, fill: d =>
                {
                    Assert.Equal(both.Take(1), Find(d, 1, f => Text(f, "_SearchSpec", "ra")));
                    // Position 0 searches by card ID: "200" is the second cardholder's card.
                    Assert.Equal(both.Skip(1), Find(d, 0, f => Text(f, "_SearchSpec", "200")));
                    Assert.Equal(both.Take(1), Find(d, 6, f => Field<ComboBox>(f, "SearchSpecCombo").SelectedItem = staff + " - Staff"));
                    // Both cards were created today by Card, so today's date matches both
                    // cardholders.
                    Assert.Equal(both, Find(d, 7, f => Field<DateTimePicker>(f, "SearchDateTime").Value = DateTime.Today));
                    Assert.Equal(both.Skip(1), Find(d, 8, f => Field<ComboBox>(f, "SearchSpecCombo").SelectedItem = "Lost"));
                    Assert.Equal(both.Take(1), Find(d, 24, f => Text(f, "_SearchSpec", "Blue")));
                    Assert.Equal(both.Take(1), Find(d, 39, f => Text(f, "_SearchSpec", "4321")));
                    Field<ListBox>(d, "_Results").SelectedIndex = 0;
                    Click(d, "OKButton_Click");
                });
                Assert.Equal("Ortiz, Ray", Field<ComboBox>(form, "_LastNameBox").Text);
            }
        }
    
        static List<string> TreeMenu(Main main, string handler, string tag, string text, DialogResult answer = DialogResult.Yes, Action<Form> fill = null)
        {
            // The menu handlers act on these private fields. Tags use the same "Kind/ID" form as
            // the tree nodes' Tag, and the text is the node's label. The answer defaults to Yes
            // for confirmations.
            main.GetType().GetField("TreeTag", BindingFlags.NonPublic | BindingFlags.Instance).SetValue(main, tag);
            main.GetType().GetField("TreeText", BindingFlags.NonPublic | BindingFlags.Instance).SetValue(main, text);
            return Click(main, handler, answer, null, fill);
        }

        [Fact]
        public void CardholderAdministratorAndCardAreDeletedFromTheTreeButNotTheLastAdministrator()
        {
            string ray = Holder("Ray", "Ortiz"), ada = Holder("Ada", "Lane"), admin = Global.AdminID;
            // A second administrator makes the first admin delete allowed. Once it is gone, the
            // default admin is the only one left and cannot be deleted.
            ReportTests.Execute(cs, "UPDATE Cardholders SET AdminBoolean = 1 WHERE ID = @p0", ada);
            Card("100", ray, "NA");
            Card("555", admin, "NA");
            using (Main main = new Main())
            {
                Assert.Contains("Ortiz, Ray", TreeMenu(main, "MenuItem117_Click", "Cardholder/" + ray, "Ortiz, Ray").Single());
                Assert.Contains("Lane, Ada", TreeMenu(main, "MenuItem114_Click", "Administrator/" + ada, "Lane, Ada").Single());
                Assert.Contains("at least one Administrator", TreeMenu(main, "MenuItem114_Click", "Administrator/" + admin, "Admin, Default").Single());
                string stamp = new ServerDataAccess().LookupCardholdersLastChange();
                Assert.Contains("555", TreeMenu(main, "MenuItem116_Click", "Card", "555 - Active").Single());
                Assert.NotEqual(stamp, new ServerDataAccess().LookupCardholdersLastChange()); // the trees are rebuilt
            }
            // Only the default administrator survives, which shows the refused delete at 301
            // changed nothing.
            Assert.Equal(new[] { admin }, Table("SELECT ID FROM Cardholders").Rows.Cast<DataRow>().Select(r => r[0].ToString()));
            // Card 100 has gone as well, although only card 555 was deleted directly, so it left
            // together with its cardholder.
            Assert.Empty(Table("SELECT CardID FROM Cards").Rows);
            // Three deletes succeeded (two cardholders and one card), and each sent one sync. The
            // refused delete sent none.
            Assert.Equal(3, service.Requests.Count(r => r.StartsWith("138|")));
        }

        [Fact]
        public void CsvImportAddsCardholdersAndCardsAndOverwritesDuplicatesWhenAsked()
        {
            string ada = Holder("Ada", "Lane"), staff = Level("Staff");
            Card("555", ada, "NA");
            string file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + ".csv");
            // Card 555 in the second row is already the other cardholder's card, which produces
            // the overwrite question.
            File.WriteAllText(file, "Surname,Given,Badge,Colour\nOrtiz,Ray,100,Blue\nKim,Bo,555,Red\n");
            try
            {
                using (CSVMapping form = new CSVMapping())
                {
                    form.SetFilename(file);
                    Click(form, "CSVImport_Load");
                    DataGridView grid = Field<DataGridView>(form, "dataGridView1");
                    string[] map = { "Last Name", "First Name", "ID 1", "Data 1" };
                    for (int i = 0; i < map.Length; i++)
                        grid.Rows[i].Cells[1].Value = map[i];
                    Field<ComboBox>(form, "AccessLevelsCombo").SelectedItem = staff + " - Staff";
                    // Answering Yes to the duplicate question is what moves card 555 to the new
                    // cardholder at 340.
                    Assert.Equal(new[] { "One or more cards has been found as a duplicate.  Would you like to overwrite current entries with these new ones?", "Data Import Complete." }, Click(form, "OKButton_Click", DialogResult.Yes));
                }
            }
            finally
            {
                File.Delete(file);
            }
            DataRow ray = Table("SELECT * FROM Cardholders WHERE LastName = 'Ortiz'").Rows[0];
            Assert.Equal("Blue", ray["Data1"].ToString().Trim());
            Assert.Equal(ray["ID"].ToString(), Value("SELECT CardholderID FROM Cards WHERE CardID = '100'"));
            Assert.Equal(staff, Value("SELECT AccessLevel FROM Cards WHERE CardID = '100'"));
            Assert.Equal(Value("SELECT ID FROM Cardholders WHERE LastName = 'Kim'"), Value("SELECT CardholderID FROM Cards WHERE CardID = '555'"));
        }

        [Fact]
        public void ControllerBackupImportAddsTheCheckedUsersWithTheirCardsAndExpiry()
        {
            string ada = Holder("Ada", "Lane");
            Card("555", ada, "NA");
            string file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + ".dat");
            File.WriteAllText(file, "Ortiz Ray|9001|0|12312030\n|9002|0|00000000\nLane Ada|555|0|00000000\n");
            try
            {
                using (HP1BackupImport form = new HP1BackupImport())
                {
                    form.SetFilename(file);
                    Click(form, "Hp1BackupImport_Load");
                    Assert.Contains("Duplicates were found", Click(form, "_OKButton_Click", DialogResult.Yes).Single());
                    Assert.Null(Value("SELECT CardID FROM Cards WHERE CardID = '9001'"));
                    Assert.Equal("Import successful", Click(form, "_OKButton_Click").Single());
                }
            }
            finally
            {
                File.Delete(file);
            }
            DataRow card = Table("SELECT c.*, h.FirstName, h.LastName FROM Cards c JOIN Cardholders h ON c.CardholderID = h.ID WHERE CardID = '9001'").Rows[0];
            Assert.Equal("Ray Ortiz", card["FirstName"].ToString().Trim() + " " + card["LastName"].ToString().Trim());
            Assert.Equal(new DateTime(2030, 12, 31), card["ExpirationDate"]);
            Assert.Equal(true, card["CardExpires"]);
            // A line with no name still imports its card, under a cardholder whose last name is
            // "Unknown".
            Assert.Equal("Unknown", Value("SELECT LastName FROM Cardholders h JOIN Cards c ON c.CardholderID = h.ID WHERE CardID = '9002'"));
            // The duplicate card 555 keeps its existing owner.
            Assert.Equal(ada, Value("SELECT CardholderID FROM Cards WHERE CardID = '555'"));
        }
    
        string Matrix(string level)
        {
            // Flattens a level's matrix to "Door,ScheduleID,ScheduleName" entries ordered by door
            // and joined by "; ", for example "Back,Always,Always; Front,7,Night". A level with no
            // rows gives "".
            return string.Join("; ", Table("SELECT DoorName, ScheduleID, ScheduleName FROM AccessLevelMatrix WHERE AccessLevelID = @p0 ORDER BY DoorName", level).Rows.Cast<DataRow>().Select(r => string.Join(",", r.ItemArray.Select(v => v.ToString().Trim()))));
        }

        static string[] Tree(Main main, int root)
        {
            // Root indexes used below: 3 event holidays, 4 recurring holidays, 5 schedules and 6
            // access levels.
            return main.ItemTree.Nodes[root].Nodes.Cast<TreeNode>().Select(n => n.Text).ToArray();
        }

        [Fact]
        public void AccessLevelIsAddedCopiedEditedAndDeleted()
        {
            ReportTests.Execute(cs, "INSERT INTO Doors (DoorName, DoorNumber, DeviceID) VALUES ('Back', '0', 1)");
            ReportTests.Execute(cs, "INSERT INTO Doors (DoorName, DoorNumber, DeviceID) VALUES ('Front', '1', 1)");
            ReportTests.Execute(cs, "INSERT INTO Schedules (ScheduleName, Interval1Start, Interval1End) VALUES ('Night', '1800', '2359')");
            string night = Value("SELECT ScheduleID FROM Schedules");
            using (Main main = new Main())
            {
                Call(main, "InitiateTree");
                Click(main, "MenuItem111_Click", fill: d =>
                {
                    Text(d, "_AccessLevelName", "Staff");
                    DataGridView grid = Field<DataGridView>(d, "dataGridView1");
                    // Grid rows follow door name order, so row 0 is Back and row 1 is Front. Cell
                    // 2 takes "Always", "Never" or "ID - Name", and "Always" is stored as both the
                    // ID and the name.
                    grid.Rows[0].Cells[2].Value = "Always";
                    grid.Rows[1].Cells[2].Value = night + " - Night";
                    Click(d, "OKButton_Click");
                });
                string staff = Value("SELECT ID FROM AccessLevels WHERE AccessLevelName = 'Staff'");
                Assert.Equal("Back,Always,Always; Front," + night + ",Night", Matrix(staff));
                Assert.Equal(new[] { "Staff" }, Tree(main, 6));
                // The level node has door children, and the Front door's child is its schedule.
                Assert.Equal("Night", main.ItemTree.Nodes[6].Nodes[0].Nodes[1].Nodes[0].Text);

                Click(main, "MenuItem111_Click", fill: d =>
                {
                    Text(d, "_AccessLevelName", "Guards");
                    // The copy dialog's selection button takes Staff, the only existing level, so
                    // both matrices must match.
                    Click(d, "CopySettingsButton_Click", fill: c => Click(c, "SelectionButton_Click"));
                    Click(d, "OKButton_Click");
                });
                string guards = Value("SELECT ID FROM AccessLevels WHERE AccessLevelName = 'Guards'");
                Assert.Equal(Matrix(staff), Matrix(guards));

                TreeMenu(main, "EditAccessLevel_Click", "AccessLevelMatrix/" + guards, "Guards", fill: d =>
                {
                    Assert.Equal("Guards", Field<TextBox>(d, "_AccessLevelName").Text);
                    Assert.Equal(night + " - Night", Field<DataGridView>(d, "dataGridView1").Rows[1].Cells[2].Value.ToString().Trim());
                    Text(d, "_AccessLevelName", "Night guards");
                    Field<DataGridView>(d, "dataGridView1").Rows[0].Cells[2].Value = "Never";
                    Click(d, "OKButton_Click");
                });
                Assert.Equal("Back,Never,Never; Front," + night + ",Night", Matrix(guards));
                Assert.Equal("Night guards", Value("SELECT AccessLevelName FROM AccessLevels WHERE ID = @p0", guards));

                // A door added since has no schedule in the level: OK asks for one and keeps the level's doors.
                ReportTests.Execute(cs, "INSERT INTO Doors (DoorName, DoorNumber, DeviceID) VALUES ('Side', '2', 1)");
                TreeMenu(main, "EditAccessLevel_Click", "AccessLevelMatrix/" + guards, "Night guards", fill: d =>
                {
                    // The Side door added behind the dialog has no schedule cell filled, so OK
                    // refuses. Setting DialogResult then closes the modal dialog without saving.
                    Assert.Equal("Please choose a schedule for every door.", Click(d, "OKButton_Click").Single());
                    d.DialogResult = DialogResult.Cancel;
                });
                Assert.Equal("Back,Never,Never; Front," + night + ",Night", Matrix(guards));

                TreeMenu(main, "DeleteAccessLevel_click", "AccessLevelMatrix/" + staff, "Staff");
                Assert.Equal("", Matrix(staff));
                Assert.Equal(new[] { "Night guards" }, Tree(main, 6));
                // Four syncs: adding Staff, adding Guards, the edit, and the delete. The refused
                // edit sent none.
                Assert.Equal(4, service.Requests.Count(r => r.StartsWith("138|")));
            }
        }

        /// <summary>
        /// Control names are built from the interval number, for example "_Start1", "_End1",
        /// "_Mon1" or "_Hol8".
        /// </summary>
        static void Interval(Form schedule, int n, string start, string end, params string[] days)
        {
            Text(schedule, "_Start" + n, start);
            Text(schedule, "_End" + n, end);
            foreach (string day in days)
                Field<CheckBox>(schedule, "_" + day + n).Checked = true;
        }

        [Fact]
        public void ScheduleIsAddedEditedWithItsNameFollowedInTheMatrixAndDeleted()
        {
            using (Main main = new Main())
            {
                Call(main, "InitiateTree");
                Click(main, "MenuItem53_Click", fill: d =>
                {
                    Text(d, "_ScheduleName", "Day");
                    Interval(d, 1, "0800", "1700", "Mon", "Fri");
                    Interval(d, 8, "2000", "2359", "Hol");
                    Click(d, "OKButton_Click");
                });
                DataRow day = Table("SELECT * FROM Schedules").Rows[0];
                string id = day["ScheduleID"].ToString();
                // Unticked days are stored as false, for example Tue1 and Sun8. Text columns are
                // trimmed before comparing.
                Assert.Equal(new object[] { "Day", "0800", "1700", true, false, true, "2000", "2359", true, false }, new[] { "ScheduleName", "Interval1Start", "Interval1End", "Mon1", "Tue1", "Fri1", "Interval8Start", "Interval8End", "Hol8", "Sun8" }.Select(c => day[c] is string ? ((string)day[c]).Trim() : day[c]));
                Assert.Equal(new[] { "Day" }, Tree(main, 5));

                ReportTests.Execute(cs, "INSERT INTO AccessLevelMatrix (AccessLevelID, DoorID, DoorName, ScheduleID, ScheduleName) VALUES ('1', '1', 'Front', @p0, 'Day')", id);
                TreeMenu(main, "MenuItem19_Click", "Schedule/" + id, "Day", fill: d =>
                {
                    Assert.Equal("1700", Field<TextBox>(d, "_End1").Text);
                    Assert.True(Field<CheckBox>(d, "_Hol8").Checked);
                    Text(d, "_ScheduleName", "Office");
                    Text(d, "_End1", "1800");
                    Field<CheckBox>(d, "_Hol8").Checked = false;
                    Click(d, "OKButton_Click");
                });
                Assert.Equal(new object[] { "Office", "1800", false }, new[] { "ScheduleName", "Interval1End", "Hol8" }.Select(c => Table("SELECT * FROM Schedules").Rows[0][c] is string v ? v.Trim() : Table("SELECT * FROM Schedules").Rows[0][c]));
                Assert.Equal("Office", Value("SELECT ScheduleName FROM AccessLevelMatrix"));
                Assert.Equal(new[] { "Office" }, Tree(main, 5));

                TreeMenu(main, "MenuItem14_Click_1", "Schedule/" + id, "Office");
                Assert.Empty(Table("SELECT * FROM Schedules").Rows);
                Assert.Empty(Tree(main, 5));
                // Add, edit and delete each sent one sync.
                Assert.Equal(3, service.Requests.Count(r => r.StartsWith("138|")));
            }
        }

        [Fact]
        public void HolidaysAreAddedShownAndDeletedFromTheTree()
        {
            DateTime day = DateTime.Today.AddDays(3);
            using (Main main = new Main())
            {
                Call(main, "InitiateTree");
                CultureInfo culture = CultureInfo.CurrentCulture;
                // The holiday dialog must read "0930" and German-format dates. CurrentCulture is
                // restored in finally so the change cannot reach later tests.
                CultureInfo.CurrentCulture = new CultureInfo("de-DE"); // no AM/PM, dots in dates
                try
                {
                    Click(main, "MenuItem58_Click", fill: d =>
                    {
                        Text(d, "HolidayName", "Fair");
                        Field<DateTimePicker>(d, "DateTimePicker1").Value = day;
                        Field<DateTimePicker>(d, "DateTimePicker2").Value = day.AddDays(1);
                        ((AddEventHoliday)d).StartTime.Text = "0930";
                        ((AddEventHoliday)d).EndTime.Text = "1715";
                        Click(d, "OKButton_Click");
                    });
                }
                finally
                {
                    CultureInfo.CurrentCulture = culture;
                }
                DataRow fair = Table("SELECT * FROM EventHolidays").Rows[0];
                // day is midnight three days ahead, so the start is that day at 9:30 (9.5 hours)
                // and the end the next day at 17:15 (17.25 hours).
                Assert.Equal(new object[] { "Fair", day.AddHours(9.5), day.AddDays(1).AddHours(17.25) }, new[] { fair["Name"].ToString().Trim(), fair["StartDate"], fair["EndDate"] });
                Assert.Equal(new[] { "Fair" }, Tree(main, 3));

                Click(main, "MenuItem59_Click", fill: d =>
                {
                    Text(d, "HolidayName", "Patrick");
                    Field<ComboBox>(d, "_MonthCombo").SelectedItem = "March";
                    Field<ComboBox>(d, "DateCombo").SelectedItem = 17;
                    Field<ComboBox>(d, "_EndMonthCombo").SelectedItem = "March";
                    Field<ComboBox>(d, "EndDateCombo").SelectedItem = 18;
                    Text(d, "_StartTime", "0000");
                    Text(d, "_EndTime", "2359");
                    Click(d, "OKButton_Click");
                });
                // Month names are stored as numbers: March gives 3. Times stay as the four-digit
                // text entered.
                Assert.Equal("Patrick,3,17,0000,3,18,2359", string.Join(",", Table("SELECT Name, StartMonth, StartDate, StartTime, EndMonth, EndDate, EndTime FROM RecurringHolidays").Rows[0].ItemArray.Select(v => v.ToString().Trim())));
                Assert.Equal(new[] { "Patrick" }, Tree(main, 4));

                TreeMenu(main, "MenuItem96_Click", "EventHoliday/" + fair["HolidayID"], "Fair");
                TreeMenu(main, "MenuItem95_Click", "RecurringHoliday/" + Value("SELECT HolidayID FROM RecurringHolidays"), "Patrick");
                Assert.Empty(Table("SELECT * FROM EventHolidays").Rows);
                Assert.Empty(Table("SELECT * FROM RecurringHolidays").Rows);
                // Two adds and two deletes, one sync each.
                Assert.Equal(4, service.Requests.Count(r => r.StartsWith("138|")));
            }
        }

        [Fact]
        public void ScheduleWithABadTimeOrAStartAfterItsEndIsRefused()
        {
            using (Main main = new Main())
            {
                Call(main, "InitiateTree");
                Click(main, "MenuItem53_Click", fill: d =>
                {
                    // "0860" has 60 minutes, so the start time is refused before any interval
                    // comparison.
                    Interval(d, 1, "0860", "1700");
                    Assert.Contains("first start time is invalid", Click(d, "OKButton_Click").Single());
                    // Both times are valid, but a start after the end is refused as an interval
                    // error.
                    Interval(d, 1, "1800", "0800");
                    Assert.Contains("error in the first interval", Click(d, "OKButton_Click").Single());
                    Click(d, "CancelButton_Click");
                });
            }
            // Neither refusal wrote a schedule, and Cancel closed the dialog.
            Assert.Empty(Table("SELECT * FROM Schedules").Rows);
        }

        [Fact]
        public void EventHolidayEndingBeforeItStartsIsRefused()
        {
            using (AddEventHoliday form = new AddEventHoliday())
            {
                Field<DateTimePicker>(form, "DateTimePicker1").Value = DateTime.Today.AddDays(2);
                Field<DateTimePicker>(form, "DateTimePicker2").Value = DateTime.Today.AddDays(1);
                form.StartTime.Text = "0900";
                form.EndTime.Text = "1000";
                // Dates are checked first: an end date before the start date is refused whatever
                // the times are.
                Assert.Contains("starting date must be on or before your ending date", Click(form, "OKButton_Click").Single());
                Field<DateTimePicker>(form, "DateTimePicker2").Value = DateTime.Today.AddDays(2);
                form.EndTime.Text = "0800";
                // With equal dates, an end time earlier than the start time is refused.
                Assert.Contains("end time must occur after your start time", Click(form, "OKButton_Click").Single());
                form.EndTime.Text = "2400";
                // "2400" is out of range and refused.
                Assert.Contains("end time is invalid", Click(form, "OKButton_Click").Single());
            }
            Assert.Empty(Table("SELECT * FROM EventHolidays").Rows);
        }

        [Fact]
        public void TheLastAdministratorCanNeitherBeDeletedNorUnticked()
        {
            using (CardholdersForm form = new CardholdersForm())
            {
                Click(form, "CardholdersForm_Load");
                // The default administrator is the only cardholder, so the delete is refused even
                // after Yes confirms it.
                Assert.Contains("at least one administrator", Tool(form, 6, DialogResult.Yes).Last());
                Tool(form, 0);
                Field<CheckBox>(form, "_AdminCheck").Checked = false;
                Assert.Contains("at least one administrator", Tool(form, 4).Single());
                Assert.True(Field<CheckBox>(form, "_AdminCheck").Checked);
            }
            Assert.Equal("1", Value("SELECT COUNT(*) FROM Cardholders WHERE AdminBoolean = 1"));
        }
    }
}
