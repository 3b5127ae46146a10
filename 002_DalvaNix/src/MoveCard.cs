/*
 * Lets the user reassign a card number to another cardholder and reports the choice back through
 * public fields. The caller passes the card number with SetCardNumberToMove before the form loads.
 * On Load the form reads every cardholder, sorted by last name, through ServerDataAccess, lists
 * them as "Last, First" and shows the card number read-only. Move looks up the ID of the selected
 * row and sets SelectedID and ButtonClicked to "Move"; Cancel sets ButtonClicked to "Cancel".
 */
using System;
using System.Data;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace DalvaNix
{
    public class MoveCard : Form
    {
        /// <summary>
        /// ButtonClicked holds "Move" or "Cancel" after the matching button and stays null if the
        /// form closes any other way; SelectedID is set only by Move.
        /// </summary>
        public string ButtonClicked;
        public string SelectedID;
        /// <summary>
        /// Copied into the read-only text box during Load, so SetCardNumberToMove must be called
        /// before the form is shown.
        /// </summary>
        private string CardNumberInUse;
        /// <summary>
        /// Starts empty and is replaced by LoadNamesDataset; its Cardholders rows line up
        /// one-to-one with the combo items, which OKButton_Click relies on.
        /// </summary>
        private DataSet Names = new DataSet();

        /// <summary>Required designer variable.</summary>
        private readonly System.ComponentModel.IContainer components;
        [AccessedThroughProperty("OKButton")]
        private Button _OKButton;
        private ComboBox CardholderName;
        private Label Label1;
        private Label Label2;
        private TextBox CardNumberToMove;
        [AccessedThroughProperty("Cancel")]
        private Button _Cancel;

        public MoveCard() : base()
        {
            Load += MoveCard_Load;

            // This call is required by the Windows Form Designer.
            InitializeComponent();
        }



        /// <summary>
    /// Clean up any resources being used.
    /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components is object)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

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
                if (_OKButton is object)
                {
                    _OKButton.Click -= OKButton_Click;
                }

                _OKButton = value;
                if (_OKButton is object)
                {
                    _OKButton.Click += OKButton_Click;
                }
            }
        }


        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            _OKButton = new Button() { Name = "_OKButton" };
            _OKButton.Click += OKButton_Click;
            CardholderName = new ComboBox();
            Label1 = new Label();
            Label2 = new Label();
            CardNumberToMove = new TextBox();
            _Cancel = new Button() { Name = "_Cancel" };
            _Cancel.Click += CancelButton_Click;
            SuspendLayout();
            // 
            // OKButton
            // 
            _OKButton.Location = new Point(472, 360);
            _OKButton.Name = "_OKButton";
            _OKButton.Size = new Size(80, 24);
            _OKButton.TabIndex = 13;
            _OKButton.Text = "Move Card";
            // 
            // CardholderName
            // 
            CardholderName.DropDownStyle = ComboBoxStyle.DropDownList;
            CardholderName.Location = new Point(16, 88);
            CardholderName.MaxDropDownItems = 18;
            CardholderName.Name = "CardholderName";
            CardholderName.Size = new Size(528, 21);
            CardholderName.TabIndex = 15;
            // 
            // Label1
            // 
            Label1.Location = new Point(16, 72);
            Label1.Name = "Label1";
            Label1.Size = new Size(384, 16);
            Label1.TabIndex = 16;
            Label1.Text = "Select New Card Holder";
            // 
            // Label2
            // 
            Label2.Location = new Point(16, 16);
            Label2.Name = "Label2";
            Label2.Size = new Size(384, 16);
            Label2.TabIndex = 17;
            Label2.Text = "Card Number To Move";
            // 
            // CardNumberToMove
            // 
            CardNumberToMove.Location = new Point(16, 32);
            CardNumberToMove.Name = "CardNumberToMove";
            CardNumberToMove.ReadOnly = true;
            CardNumberToMove.Size = new Size(224, 20);
            CardNumberToMove.TabIndex = 18;
            // 
            // Cancel
            // 
            _Cancel.Location = new Point(384, 360);
            _Cancel.Name = "_Cancel";
            _Cancel.Size = new Size(80, 24);
            _Cancel.TabIndex = 244;
            _Cancel.Text = "Cancel";
            // 
            // MoveCard
            // 
            AcceptButton = _OKButton;
            AutoScaleBaseSize = new Size(5, 13);
            ClientSize = new Size(560, 391);
            ControlBox = false;
            Controls.Add(_Cancel);
            Controls.Add(CardNumberToMove);
            Controls.Add(Label2);
            Controls.Add(Label1);
            Controls.Add(CardholderName);
            Controls.Add(_OKButton);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            Name = "MoveCard";
            StartPosition = FormStartPosition.CenterScreen;
            Text = "Move Card to New Card Holder";
            ResumeLayout(false);
            PerformLayout();
        }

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
                if (_Cancel is object)
                {
                    _Cancel.Click -= CancelButton_Click;
                }

                _Cancel = value;
                if (_Cancel is object)
                {
                    _Cancel.Click += CancelButton_Click;
                }
            }
        }


        public void SetCardNumberToMove(string CardNumber)
        {
            CardNumberInUse = CardNumber;
        }

        /// <summary>
        /// Order matters: the dataset must be loaded before the combo is filled from it.
        /// </summary>
        private void MoveCard_Load(object sender, EventArgs e)
        {
            Global.InactivityTimer = 0;
            LoadNamesDataset();
            PopulateNameComboBox();
            CardNumberToMove.Text = CardNumberInUse;
        }

        private void OKButton_Click(object sender, EventArgs e)
        {
            // With DropDownList style the index is -1 only when nothing is selected, such as when
            // there are no cardholders; the click is then ignored and the form stays open.
            int NameIndex = CardholderName.SelectedIndex;
            if (NameIndex < 0)
            {
                return;
            }
            // Combo index equals row index, so choosing the third item reads the ID of row 2;
            // trimming drops padding around the value.
            SelectedID = Names.Tables["Cardholders"].Rows[NameIndex]["ID"].ToString().Trim();
            ButtonClicked = "Move";
            Close();
        }

        public void LoadNamesDataset()
        {
            var DataAccess = new ServerDataAccess();
            // The table name "Cardholders" and the column names here must match those read by
            // PopulateNameComboBox and OKButton_Click.
            Names = DataAccess.RetrieveCustomDataset("SELECT LastName,FirstName,ID FROM Cardholders ORDER BY LastName", "Cardholders");
        }

        public void PopulateNameComboBox()
        {
            int Index;
            string Last;
            var loopTo = Names.Tables["Cardholders"].Rows.Count - 1;
            // Each row becomes last name, comma, first name with trailing spaces removed; LastName
            // "A  " and FirstName "B " give "A, B".
            for (Index = 0; Index <= loopTo; Index++)
            {
                Last = Convert.ToString(Names.Tables["Cardholders"].Rows[Index]["LastName"]).TrimEnd();
                Last = Last + ", " + Convert.ToString(Names.Tables["Cardholders"].Rows[Index]["FirstName"]).TrimEnd();
                CardholderName.Items.Add(Last);
            }
            // Preselects the first entry when any exist, so Move works without an explicit choice;
            // with no rows the index stays -1.
            if (CardholderName.Items.Count > 0)
            {
                CardholderName.SelectedIndex = 0;
            }
        }

        private void CancelButton_Click(object sender, EventArgs e)
        {
            // Cancel leaves SelectedID untouched, so callers should check ButtonClicked first.
            ButtonClicked = "Cancel";
            Close();
        }
    }
}
