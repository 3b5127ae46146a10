using System.Drawing;
using System.Windows.Forms;

namespace DalvaNix
{
	/// <summary>
	/// Properties window of the fingerprint enrollment reader. Only My.Forms lists it, and its
	/// menu entry (Fingerprint Enrollment Reader Setup) is hidden and does nothing, so it holds no
	/// settings.
	/// </summary>
	public class EnrollmentReaderProperties : Form
	{
		public EnrollmentReaderProperties()
		{
			this.InitializeComponent();
		}

		private void InitializeComponent()
		{
			base.SuspendLayout();
			base.AutoScaleBaseSize = new Size(5, 13);
			base.ClientSize = new Size(292, 160);
			base.FormBorderStyle = FormBorderStyle.FixedDialog;
			base.Name = "EnrollmentReaderProperties";
			base.StartPosition = FormStartPosition.CenterScreen;
			this.Text = "Enrollment Reader Properties";
			base.ResumeLayout(false);
		}
	}
}
