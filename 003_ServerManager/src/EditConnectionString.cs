/*
 * Lets the user view and replace the ConnectionString value under
 * HKEY_LOCAL_MACHINE\SOFTWARE\HMSSERVER. The constructor loads it into the multiline box, and Save
 * writes back the trimmed text, creating the key if absent.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.Win32;

namespace Server_Manager
{
	public class EditConnectionString : Form
	{
		private System.ComponentModel.IContainer components;
		internal TextBox ConnectionString;
		internal Label Label1;
		internal Button SaveButton;
		internal Button CloseButton;

		public EditConnectionString()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

			//
			// Show the connection string kept in the registry
			//
			RegistryKey regKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(@"SOFTWARE\HMSSERVER");
			// A missing key leaves the box empty, and a missing value reads as empty through the
			// default argument.
			if (regKey != null)
			{
				ConnectionString.Text = regKey.GetValue("ConnectionString", "").ToString().Trim();
				regKey.Close();
			}
		}

		private void SaveButton_Click(object sender, EventArgs e)
		{
			try
			{
				// CreateSubKey opens the key for writing or creates it; a failure here, such as
				// denied access, goes to the catch.
				RegistryKey regKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(@"SOFTWARE\HMSSERVER");
				regKey.SetValue("ConnectionString", ConnectionString.Text.Trim(), RegistryValueKind.String);
				regKey.Close();
				MessageBox.Show("The connection string has been saved to the registry.","Action Completed");
				Close();
			}
			catch (Exception ex)
			{
				// The full exception text is shown and the dialog stays open, so the string can be
				// corrected and saved again.
				MessageBox.Show(ex.ToString(),"Error");
			}
		}

		private void CloseButton_Click(object sender, EventArgs e)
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
			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			Label1 = new Label();
			ConnectionString = new TextBox();
			SaveButton = new Button();
			CloseButton = new Button();
			SuspendLayout();
			// 
			// Label1
			// 
			Label1.Location = new Point(16, 12);
			Label1.Name = "Label1";
			Label1.Size = new Size(341, 16);
			Label1.TabIndex = 0;
			Label1.Text = "Connection String";
			// 
			// ConnectionString
			// 
			ConnectionString.Location = new Point(16, 31);
			ConnectionString.Multiline = true;
			ConnectionString.Name = "ConnectionString";
			ConnectionString.Size = new Size(458, 76);
			ConnectionString.TabIndex = 1;
			// 
			// SaveButton
			// 
			SaveButton.Location = new Point(287, 120);
			SaveButton.Name = "SaveButton";
			SaveButton.Size = new Size(90, 30);
			SaveButton.TabIndex = 2;
			SaveButton.Text = "Save";
			SaveButton.UseVisualStyleBackColor = true;
			SaveButton.Click += SaveButton_Click;
			// 
			// CloseButton
			// 
			CloseButton.Location = new Point(384, 120);
			CloseButton.Name = "CloseButton";
			CloseButton.Size = new Size(90, 30);
			CloseButton.TabIndex = 3;
			CloseButton.Text = "Close";
			CloseButton.UseVisualStyleBackColor = true;
			CloseButton.Click += CloseButton_Click;
			// 
			// EditConnectionString
			// 
			AutoScaleDimensions = new SizeF(6F, 13F);
			AutoScaleMode = AutoScaleMode.Font;
			ClientSize = new Size(490, 162);
			Controls.Add(Label1);
			Controls.Add(ConnectionString);
			Controls.Add(SaveButton);
			Controls.Add(CloseButton);
			FormBorderStyle = FormBorderStyle.FixedDialog;
			MaximizeBox = false;
			MinimizeBox = false;
			Name = "EditConnectionString";
			StartPosition = FormStartPosition.CenterScreen;
			Text = "Edit Connection String";
			ResumeLayout(false);
			PerformLayout();
		}
		#endregion
	}
}
