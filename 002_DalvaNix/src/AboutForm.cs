/*
 * Shows a fixed about dialog whose version label is filled from the application's product version.
 * Activating the form or moving the mouse over it resets the shared Global.InactivityTimer. The
 * close button handler closes the form.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Diagnostics;
using System.Windows.Forms;

namespace DalvaNix
{
    public partial class AboutForm : Form
    {

        public AboutForm()
        {
            InitializeComponent();
            // Activated, not Load, is wired to this handler, so the timer reset and the version
            // text run every time the form regains focus, not just once.
            this.Activated += AboutForm_Load;
            this.MouseMove += AboutForm_MouseMove;
        }

        private void AboutForm_Load(object sender, EventArgs e)
        {
            Global.InactivityTimer = 0;
            VersionLabel.Text = "Version " + Application.ProductVersion.TrimEnd();
        }

        private void Button1_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void AboutForm_MouseMove(object sender, MouseEventArgs e)
        {
            Global.InactivityTimer = 0;
        }

        private void CloseButton_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void MelvezaLink_LinkClicked_2(object sender, LinkLabelLinkClickedEventArgs e)
        {
            Process.Start("http://www.melveza.example");
        }
    }
}
