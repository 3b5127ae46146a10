using Microsoft.VisualBasic.CompilerServices;
using DalvaNix.My;
using System;
using System.Data;
using System.Windows.Forms;
using Microsoft.Reporting.WinForms;

namespace DalvaNix
{
    public partial class ReportForm_CHwCards
    {
        private DataSet DS;

        public ReportForm_CHwCards()
        {
            InitializeComponent();
        }

        private void ActivityReportForm_Load(object sender, EventArgs e)
        {
            // The users (not administrators), each followed by its cards.
            DS = WithCards(false);
            CardholdersBindingSource.DataSource = DS;
            ReportViewer1.RefreshReport();
        }

        // The users or the administrators, sorted by last name as in the tree, each with a "Cards" column
        // listing its cards; the administrators' report (ReportForm_AwCards) uses it too.
        internal static DataSet WithCards(bool administrators)
        {
            var ServerData = new ServerDataAccess();
            DataSet DS = ServerData.RetrieveCustomDataset("SELECT FirstName,LastName,Initial,ID FROM Cardholders WHERE AdminBoolean = " + (administrators ? "1" : "0") + " ORDER BY Lastname", "Cardholders");
            DataSet CardsDS = ServerData.RetrieveCustomDataset("SELECT CardID,CardholderID,Status,AccessLevel FROM Cards ORDER BY CardID", "Cards");
            DS.Tables["Cardholders"].Columns.Add("Cards");
            for (int i = 0, loopTo = DS.Tables["Cardholders"].Rows.Count - 1; i <= loopTo; i++)
            {
                string CardholderID = DS.Tables["Cardholders"].Rows[i]["ID"].ToString().Trim();
                string CardList = "";
                foreach (DataRow Card in CardsDS.Tables["Cards"].Rows)
                {
                    if (Card["CardholderID"].ToString().Trim() != CardholderID)
                        continue;
                    // Each card reads as in the tree: "CardID - Status", plus the access level
                    // name when the card is active.
                    string CardText = Card["CardID"].ToString().Trim() + " - " + Card["Status"].ToString().Trim();
                    if (Card["Status"].ToString().Trim() == "Active")
                        CardText = CardText + " - " + ServerData.RetrieveAccessLevelName(Card["AccessLevel"].ToString().Trim()).Trim();
                    CardList = CardList.Length == 0 ? CardText : CardList + ", " + CardText;
                }
                DS.Tables["Cardholders"].Rows[i]["Cards"] = CardList;
            }
            return DS;
        }
    }
}
