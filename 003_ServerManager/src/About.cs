/*
 * A fixed-size About dialog showing the product name and the application's version; OK, or Enter
 * through AcceptButton, closes it.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Server_Manager
{
	public class About : Form
	{
		private System.ComponentModel.IContainer components;
		internal Label ProductLabel;
		internal Label VersionLabel;
		internal Button OKButton;

		/// <summary>
		/// VersionLabel exists only after InitializeComponent has run, so its text is set after
		/// that call.
		/// </summary>
		public About()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

			//
			// Add the app version
			//
			VersionLabel.Text = "Version " + Application.ProductVersion;
		}

		private void OKButton_Click(object sender, EventArgs e)
		{
			Close();
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			// The base form is disposed on every call, while components is released only when
			// disposing is true.
			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			ProductLabel = new Label();
			VersionLabel = new Label();
			OKButton = new Button();
			SuspendLayout();
			// 
			// ProductLabel
			// 
			ProductLabel.Location = new Point(16, 16);
			ProductLabel.Name = "ProductLabel";
			ProductLabel.Size = new Size(260, 16);
			ProductLabel.TabIndex = 0;
			ProductLabel.Text = "TORRELIO Server Manager";
			// 
			// VersionLabel
			// 
			VersionLabel.Location = new Point(16, 40);
			VersionLabel.Name = "VersionLabel";
			VersionLabel.Size = new Size(260, 16);
			VersionLabel.TabIndex = 1;
			// 
			// OKButton
			// 
			OKButton.Location = new Point(196, 70);
			OKButton.Name = "OKButton";
			OKButton.Size = new Size(80, 26);
			OKButton.TabIndex = 2;
			OKButton.Text = "OK";
			OKButton.UseVisualStyleBackColor = true;
			OKButton.Click += OKButton_Click;
			// 
			// About
			// 
			AcceptButton = OKButton;
			AutoScaleDimensions = new SizeF(6F, 13F);
			AutoScaleMode = AutoScaleMode.Font;
			ClientSize = new Size(292, 108);
			Controls.Add(ProductLabel);
			Controls.Add(VersionLabel);
			Controls.Add(OKButton);
			FormBorderStyle = FormBorderStyle.FixedDialog;
			MaximizeBox = false;
			MinimizeBox = false;
			Name = "About";
			StartPosition = FormStartPosition.CenterScreen;
			Text = "About";
			ResumeLayout(false);
			PerformLayout();
		}
		#endregion
	}
}
