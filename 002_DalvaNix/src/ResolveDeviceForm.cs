/*
 * A modal dialog that collects a new IPv4 address in four octet boxes and a device password, while
 * showing the device's current MAC and IP in read-only boxes. Callers pass in the manufacturer,
 * MAC and current IP through the setters, show the form, then read the result with ReturnDevIP and
 * ReturnDevPassword once it closes. Keystroke filters allow only digits and backspace in the octet
 * boxes. Text-change handlers move focus to the next box as each one fills to three digits.
 */
using System;
using Microsoft.CSharp;
using Microsoft.VisualBasic.CompilerServices;
using Microsoft.VisualBasic;
using System.Windows.Forms;
namespace DalvaNix
{
    public partial class ResolveDeviceForm : System.Windows.Forms.Form
    {
        /// <summary>
        /// Stays empty until OK passes validation, or until Cancel sets it to the literal "Cancel";
        /// callers tell the outcomes apart through ReturnDevIP.
        /// </summary>
        private string DevIP = string.Empty;
        private string DevPassword = string.Empty;
        /// <summary>
        /// Read only once, in the Load handler, so SetDeviceManufacturer must be called before the
        /// form is shown.
        /// </summary>
        private string Manufacturer;

        #region  Windows Form Designer generated code 

        public ResolveDeviceForm() : base()
        {
            // Load and MouseMove both reset the shared Global.InactivityTimer, so activity in this
            // dialog counts as user activity.
            Load += AddNetwork_Load;
            MouseMove += AddNetworkForm_MouseMove;
            Activated += AddNetworkForm_Activated;
            // This call is required by the Windows Form Designer.
            InitializeComponent();

        }

        #endregion

        public void SetDeviceManufacturer(string Manuf)
        {
            Manufacturer = Manuf;
        }

        private void AddNetwork_Load(object sender, System.EventArgs e)
        {
            // Only the exact string "Lantronix" hides the password row; the hidden box keeps its
            // designer default text, so OK still fills DevPassword from it.
            if (Manufacturer == "Lantronix")
            {
                DevicePassword.Visible = false;
                DevicePass.Visible = false;
            }
            Global.InactivityTimer = 0;
        }

        public string ReturnDevIP()
        {
            return DevIP;
        }

        public string ReturnDevPassword()
        {
            return DevPassword;
        }

        private void OKButton_Click(object sender, System.EventArgs e)
        {
            // All four octet boxes must be non-empty; otherwise a message is shown, focus returns
            // to IP1 and the form stays open with DevIP unchanged.
            if ((!string.IsNullOrEmpty(IP1.Text)) & (!string.IsNullOrEmpty(IP2.Text)) & (!string.IsNullOrEmpty(IP3.Text)) & (!string.IsNullOrEmpty(IP4.Text)))
            {
                if (Conversions.ToInteger(IP1.Text) > 256 | Conversions.ToInteger(IP2.Text) > 256 | Conversions.ToInteger(IP3.Text) > 256 | Conversions.ToInteger(IP4.Text) > 256)
                {
                    Interaction.MsgBox("All IP address fields must be less than '256' in value.  Please re-enter a proper IP address.", MsgBoxStyle.OkOnly);
                    IP1.Focus();
                    return;
                }
            }
            else
            {
                Interaction.MsgBox("The each field of the IP Address must be complete.  Please complete the IP Address in order to add the Device.", MsgBoxStyle.OkOnly);
                IP1.Focus();
                return;
            }

            DevIP = IP1.Text.Trim() + "." + IP2.Text.Trim() + "." + IP3.Text.Trim() + "." + IP4.Text.Trim();
            DevPassword = DevicePass.Text.Trim();
            Close();
        }

        private void Button1_Click(object sender, System.EventArgs e)
        {
            // A sentinel in place of an address, so the caller can detect cancellation from the
            // same getter.
            DevIP = "Cancel";
            Close();
        }

        private void AddNetworkForm_MouseMove(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            Global.InactivityTimer = 0;
        }

        private void AddNetworkForm_Activated(object sender, System.EventArgs e)
        {
            // Runs on every activation, not just the first, so focus returns to the first octet
            // whenever the dialog regains focus.
            IP1.Focus();
        }

        private void IP1_TextChanged(object sender, System.EventArgs e)
        {
            // Acts only when the third digit arrives (MaxLength is 3). A value above 255 clears
            // the box and keeps focus there, e.g. "300" becomes ""; otherwise focus jumps ahead,
            // so typing 192168 fills IP1 with 192 and IP2 with 168.
            if (IP1.Text.Length == 3)
            {
                if (Conversions.ToInteger(IP1.Text.TrimEnd()) > 255)
                {
                    IP1.Text = "";
                    IP1.Focus();
                    return;
                }
                IP2.Focus();
            }
        }

        private void IP2_TextChanged(object sender, System.EventArgs e)
        {
            if (IP2.Text.Length == 3)
            {
                if (Conversions.ToInteger(IP2.Text.TrimEnd()) > 255)
                {
                    IP2.Text = "";
                    IP2.Focus();
                    return;
                }
                IP3.Focus();
            }
        }

        private void IP3_TextChanged(object sender, System.EventArgs e)
        {
            if (IP3.Text.Length == 3)
            {
                if (Conversions.ToInteger(IP3.Text.TrimEnd()) > 255)
                {
                    IP3.Text = "";
                    IP3.Focus();
                    return;
                }
                IP4.Focus();
            }
        }

        private void IP4_TextChanged(object sender, System.EventArgs e)
        {
            if (IP4.Text.Length == 3)
            {
                if (Conversions.ToInteger(IP4.Text.TrimEnd()) > 255)
                {
                    IP4.Text = "";
                    IP4.Focus();
                    return;
                }
                // The last octet advances to the password box rather than to another octet.
                DevicePass.Focus();
            }
        }

        private void IP1_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
        {

            // A dot moves focus to the next box. The filter below still marks it handled because
            // 46 is outside the digit range, so the dot itself is never inserted.
            if (Strings.AscW(e.KeyChar) == Strings.AscW("."))
            {
                e.Handled = false;
                IP2.Focus();
            }

            // Codes 48 through 57 are '0' to '9' and 8 is backspace; every other key is swallowed
            // by setting Handled.
            if ((Strings.AscW(e.KeyChar) > 47 & Strings.AscW(e.KeyChar) < 58) | Strings.AscW(e.KeyChar) == 8)
            {
                e.Handled = false;
            }
            else
            {
                e.Handled = true;
            }
        }

        private void IP2_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
        {

            if (Strings.AscW(e.KeyChar) == Strings.AscW("."))
            {
                e.Handled = false;
                IP3.Focus();
            }


            if ((Strings.AscW(e.KeyChar) > 47 & Strings.AscW(e.KeyChar) < 58) | Strings.AscW(e.KeyChar) == 8)
            {
                e.Handled = false;
            }
            else
            {
                e.Handled = true;
            }
        }

        private void IP3_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
        {

            if (Strings.AscW(e.KeyChar) == Strings.AscW("."))
            {
                e.Handled = false;
                IP4.Focus();
            }


            if ((Strings.AscW(e.KeyChar) > 47 & Strings.AscW(e.KeyChar) < 58) | Strings.AscW(e.KeyChar) == 8)
            {
                e.Handled = false;
            }
            else
            {
                e.Handled = true;
            }
        }

        private void IP4_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
        {

            if (Strings.AscW(e.KeyChar) == Strings.AscW("."))
            {
                e.Handled = false;
            }


            if ((Strings.AscW(e.KeyChar) > 47 & Strings.AscW(e.KeyChar) < 58) | Strings.AscW(e.KeyChar) == 8)
            {
                e.Handled = false;
            }
            else
            {
                e.Handled = true;
            }
        }

        /// <summary>
        /// Both setters only fill read-only display boxes, and nothing in this form reads their
        /// values back.
        /// </summary>
        public void SetCurrentMACAddress(string MAC)
        {
            MACAdd.Text = MAC;
        }

        public void SetCurrentIP(string IP)
        {
            CurrentIPAddress.Text = IP;
        }
    }
}
