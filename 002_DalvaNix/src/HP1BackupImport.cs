/*
 * Reads a pipe-delimited backup file into a grid of checkable rows and lets the user pick one
 * access level from a combo filled from the database. On OK, it adds a cardholder and a card
 * through ServerDataAccess for each checked row. SetFilename must be called before the form is
 * shown, because the Load handler parses Hp1BackupFile. The access-level combo is filled earlier,
 * in the constructor. The OK handler first checks every checked card ID against the database and
 * imports nothing if any already exist.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.Data;
using System.Management;
using Microsoft.VisualBasic.FileIO;

namespace DalvaNix
{
    public partial class HP1BackupImport : Form
    {
        /// <summary>
        /// Path of the file to parse, set through SetFilename and read once when Load fires.
        /// </summary>
        private string Hp1BackupFile;

        public HP1BackupImport()
        {
            InitializeComponent();
            Load += Hp1BackupImport_Load;
            PopulateAccessLevelsCombo();
        }

        private void Hp1BackupImport_Load(object sender, EventArgs e)
        {
            Global.InactivityTimer = 0;
            buildHp1BackupDataset(Hp1BackupFile);
        }

        /// <summary>
        /// Each record is split on '|'. Field 0 is the name, field 1 the card ID and field 3 the
        /// expiry; field 2 and any fields after 3 are not used. Every parsed row starts checked. A
        /// record with fewer than four fields, or an expiry shorter than four characters, throws
        /// inside the try and is skipped.
        /// </summary>
        private void buildHp1BackupDataset(string filename)
        {
            using (TextFieldParser parser = new TextFieldParser(filename))
            {
                parser.TextFieldType = FieldType.Delimited;
                parser.SetDelimiters("|");

                while (!parser.EndOfData)
                {
                    //Processing row
                    try
                    {
                        string[] fields = parser.ReadFields();
                        // A blank name becomes 'Unknown ' plus the card ID, so an empty name with
                        // ID 1234 shows as 'Unknown 1234'.
                        if (string.IsNullOrEmpty(fields[0]))
                        {
                            fields[0] = "Unknown " + fields[1];
                        }

                        // '00000000' means no expiry and is shown as 'N/A'. The OK handler later
                        // turns 'N/A' into today's date with an active status.
                        if (fields[3] != "00000000")
                        {
                            //HP1 format MMDDYYYY will convert to MM/DD/YYYY
                            var month = fields[3].Substring(0, 2);
                            var day = fields[3].Substring(2, 2);
                            var year = fields[3].Substring(4);
                            // Characters ABCDEFGH become AB/CD/EFGH. The digits are only
                            // rearranged, never checked as a date.
                            var exDate = month + "/" + day + "/" + year;
                            dataGridView1.Rows.Add(true, fields[0], fields[1], exDate);

                        }
                        else
                        {
                            dataGridView1.Rows.Add(true, fields[0], fields[1], "N/A");
                        }
                    }
                    catch (MalformedLineException)
                    {
                        // ReadFields raises MalformedLineException for a line it cannot parse. The
                        // general catch below also swallows index and substring errors, so bad
                        // rows are dropped with no message.
                        continue;
                    }
                    catch (Exception)
                    {
                        continue;
                    }
                }
            }
        }
        public void SetFilename(string filename)
        {
            Hp1BackupFile = filename;
        }
        /// <summary>
        /// Index 0 is always 'No Access' and starts selected. It is followed by one 'ID - name'
        /// entry per AccessLevels row, ordered by name. If the query or loop fails, the entries
        /// added so far stay and no message is shown.
        /// </summary>
        private void PopulateAccessLevelsCombo()
        {
            try
            {
                var strConnection = "SELECT * FROM AccessLevels ORDER BY AccessLevelName";

                var objDataAccess = new ServerDataAccess();
                DataSet objDataset;
                objDataset = objDataAccess.RetrieveCustomDataset(strConnection, "AccessLevels");

                AccessLevelsCombo.Items.Clear();
                AccessLevelsCombo.Items.Add("No Access");
                AccessLevelsCombo.SelectedIndex = 0;

                for (int intCounter = 0, loopTo = objDataset.Tables["AccessLevels"].Rows.Count - 1; intCounter <= loopTo; intCounter++)
                {
                    var accessString = Convert.ToString(objDataset.Tables["AccessLevels"].Rows[intCounter]["AccessLevelName"]).TrimEnd();
                    // ID 3 with name 'Front Door   ' gives '3 - Front Door'. The OK handler later
                    // keeps only the text before the first space, '3'.
                    accessString = Convert.ToString(objDataset.Tables["AccessLevels"].Rows[intCounter]["ID"]) + " - " + accessString;

                    AccessLevelsCombo.Items.Add(accessString);
                }
            }
            catch (Exception ex)
            {

            }
        }

        private void _Cancel_Click(object sender, EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// Column 0 is the check-box column; setting it true on every row selects them all for
        /// import.
        /// </summary>
        private void addAll_Click(object sender, EventArgs e)
        {
            for (int intCounter = 0; intCounter < dataGridView1.Rows.Count; intCounter++)
            {
                dataGridView1[0, intCounter].Value = true;
            }
        }

        private void clearSelectedUsers_Click(object sender, EventArgs e)
        {
            for (int intCounter = 0; intCounter < dataGridView1.Rows.Count; intCounter++)
            {
                dataGridView1[0, intCounter].Value = false;
            }
        }
        /// <summary>
        /// Runs in two passes. The first asks the database whether each checked card ID already
        /// exists. If any do, it offers to uncheck them and returns. The second pass, reached only
        /// when no checked ID exists, adds a cardholder and a card per checked row. Any exception
        /// shows a generic message and leaves the form open; rows already added before the failure
        /// are not undone here.
        /// </summary>
        private void _OKButton_Click(object sender, EventArgs e)
        {
            try
            {
                var objDataAccess = new ServerDataAccess();
                List<string> duplicates = new List<string>();
                for (int intCounter = 0; intCounter < dataGridView1.Rows.Count; intCounter++)
                {
                    var cardID = dataGridView1[2, intCounter].Value.ToString();

                    //check for duplicates
                    if ((bool)dataGridView1[0, intCounter].Value && objDataAccess.CheckForCardID(cardID))
                    {
                        duplicates.Add(cardID);
                    }
                }

                if(duplicates.Count != 0)
                {
                    //found some duplicates, do not allow import
                    if (MessageBox.Show("Duplicates were found, would you like to have duplicates unchecked?", "Duplicate Card ID's", MessageBoxButtons.YesNo) == DialogResult.Yes)
                    {
                        for(int intCounter = 0; intCounter < dataGridView1.Rows.Count; intCounter++)
                        {
                            // The list was filled in grid order, so scanning the grid again and
                            // comparing only with its head works through the duplicates in order.
                            // For duplicates [A, B], the row with A is unchecked, then the row
                            // with B.
                            if(duplicates.Count != 0 && dataGridView1[2,intCounter].Value.ToString() == duplicates[0])
                            {
                                dataGridView1[0,intCounter].Value = false;
                                duplicates.RemoveAt(0);
                            }
                        }
                    }
                    // Returns after either answer, so the user must press OK again to import.
                    return;
                }
                // Every profile field except the two names is passed empty for each cardholder;
                // the names are reassigned per row.
                var CHFirstName = "";
                var CHLastName = "";
                var PHAddress = "";
                var PHAddress2 = "";
                var PHCity = "";
                var PHState = "";
                var PHZip = "";
                var PHPhoneMobile = "";
                var PHPhoneHome = "";
                var PHPhoneWork = "";
                var PHEmail = "";
                var Emp1Employer = "";
                var Emp1Job = "";
                var Emp1Sup = "";
                var Emp1Address = "";
                var Emp1City = "";
                var Emp1State = "";
                var Emp1Zip = "";
                var Emp1Phone = "";
                var Emp1Fax = "";
                var Emp2Employer = "";
                var Emp2Job = "";
                var Emp2Sup = "";
                var Emp2Address = "";
                var Emp2City = "";
                var Emp2State = "";
                var Emp2Zip = "";
                var Emp2Phone = "";
                var Emp2Fax = "";
                var UserField1 = "";
                var UserField2 = "";
                var UserField3 = "";
                var UserField4 = "";

                for (int intCounter = 0; intCounter < dataGridView1.Rows.Count; intCounter++)
                {
                    // Only a check cell whose value prints as 'True' is imported; false or any
                    // other value skips the row.
                    if(dataGridView1[0,intCounter].Value.ToString() != "True")
                    {
                        //do not add user
                        continue;
                    }

                    var temp = new string[2];

                    var rowUsername = dataGridView1[1, intCounter].Value.ToString();
                    // Split() with no arguments splits on whitespace. The first word becomes the
                    // last name, the second the first name, and any further words are dropped.
                    // 'Alpha Beta' gives last Alpha and first Beta, while a lone 'Beta' gives
                    // first Beta and last Unknown. Two spaces in a row yield an empty second word.
                    temp = rowUsername.Split();
                    if(temp.Count() == 1)
                    {
                        //no last name
                        CHLastName = "Unknown";
                        CHFirstName = temp[0];
                    }
                    else
                    {

                        CHLastName = temp[0];
                        CHFirstName = temp[1];
                    }

                    var rowCardID = dataGridView1[2, intCounter].Value.ToString();

                    // One access level applies to every row. 'No Access' becomes 'NA'; any other
                    // entry keeps the text before its first space, so '3 - Front Door' gives '3'.
                    var rowAccessLevelsCombo = AccessLevelsCombo.Text;
                    if(rowAccessLevelsCombo == "No Access")
                    {
                        //no access append "NA" to access level string
                        rowAccessLevelsCombo = "NA";
                    }
                    else
                    {
                        var index = rowAccessLevelsCombo.IndexOf(" ", StringComparison.Ordinal);
                        rowAccessLevelsCombo = index < 0 ? rowAccessLevelsCombo.TrimEnd() : rowAccessLevelsCombo.Substring(0, index).TrimEnd();
                    }
                        
                    var rowExp = dataGridView1[3, intCounter].Value.ToString();
                    var cardStatus = 1;
                    // Rows with no expiry get today's date in the current culture's short date
                    // format and status 0. Dated rows keep their MM/DD/YYYY text and status 1.
                    if (rowExp == "N/A")
                    {
                        //no exp date set, default to today
                        rowExp = DateTime.Today.ToString("d");
                        cardStatus = 0; //Function calls expect Active = 0 InActive = 1
                    }

                    // Returns the new cardholder's ID, which the next call uses to attach the
                    // card.
                    var cardholderID = objDataAccess.AddCardholderToDatabase(CHFirstName, CHLastName, PHAddress, PHAddress2, PHCity, PHState, PHZip, PHPhoneMobile, PHPhoneHome, PHPhoneWork, PHEmail, Emp1Employer, Emp1Job, Emp1Sup, Emp1Address, Emp1City, Emp1State, Emp1Zip, Emp1Phone, Emp1Fax, Emp2Employer, Emp2Job, Emp2Sup, Emp2Address, Emp2City, Emp2State, Emp2Zip, Emp2Phone, Emp2Fax, UserField1, UserField2, UserField3, UserField4, false, "", new byte[0]);

                    objDataAccess.AddCardWithExpiration(rowCardID, cardholderID.ToString(), rowAccessLevelsCombo, "Active", rowExp, cardStatus);
                }
                // Reached only after every checked row was added, so closing here ends the form
                // only on success.
                MessageBox.Show("Import successful");
                Close();
            }
            catch (Exception ex)
            {
                MessageBox.Show("Error occured during import");
            }
        }
    }
}
