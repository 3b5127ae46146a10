using Microsoft.VisualBasic.CompilerServices;
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace DalvaNix
{
    public partial class AboutForm : Form
    {
        // Form overrides dispose to clean up the component list.
        [DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }

            base.Dispose(disposing);
        }

        // Required by the Windows Form Designer
        private readonly System.ComponentModel.IContainer components;

        // NOTE: The following procedure is required by the Windows Form Designer
        // It can be modified using the Windows Form Designer.  
        // Do not modify it using the code editor.
        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            var resources = new System.ComponentModel.ComponentResourceManager(typeof(AboutForm));
            PictureBox1 = new PictureBox();
            Label1 = new Label();
            PictureBox2 = new PictureBox();
            Label8 = new Label();
            _CloseButton = new Button();
            _CloseButton.Click += new EventHandler(CloseButton_Click);
            VersionLabel = new Label();
            Label11 = new Label();
            Label10 = new Label();
            Label7 = new Label();
            Label3 = new Label();
            Label9 = new Label();
            _MelvezaLink = new LinkLabel();
            _MelvezaLink.LinkClicked += new LinkLabelLinkClickedEventHandler(MelvezaLink_LinkClicked_2);
            ((ISupportInitialize)PictureBox1).BeginInit();
            ((ISupportInitialize)PictureBox2).BeginInit();
            SuspendLayout();
            // 
            // PictureBox1
            // 
            PictureBox1.Image = (Image)resources.GetObject("PictureBox1.Image");
            PictureBox1.Location = new Point(8, 8);
            PictureBox1.Name = "PictureBox1";
            PictureBox1.Size = new Size(384, 176);
            PictureBox1.TabIndex = 0;
            PictureBox1.TabStop = false;
            // 
            // Label1
            // 
            Label1.Font = new Font("Jot Medium - HMK", 12f, FontStyle.Regular, GraphicsUnit.Point, Conversions.ToByte(0));
            Label1.Location = new Point(12, 192);
            Label1.Name = "Label1";
            Label1.Size = new Size(195, 52);
            Label1.TabIndex = 1;
            Label1.Text = "TORRELIO Enterprise Client";
            Label1.TextAlign = ContentAlignment.MiddleCenter;
            // 
            // PictureBox2
            // 
            PictureBox2.Image = (Image)resources.GetObject("PictureBox2.Image");
            PictureBox2.Location = new Point(25, 269);
            PictureBox2.Name = "PictureBox2";
            PictureBox2.Size = new Size(160, 80);
            PictureBox2.SizeMode = PictureBoxSizeMode.CenterImage;
            PictureBox2.TabIndex = 10;
            PictureBox2.TabStop = false;
            // 
            // Label8
            // 
            Label8.Font = new Font("Microsoft Sans Serif", 9.75f, FontStyle.Regular, GraphicsUnit.Point, Conversions.ToByte(0));
            Label8.Location = new Point(22, 244);
            Label8.Name = "Label8";
            Label8.Size = new Size(352, 16);
            Label8.TabIndex = 19;
            Label8.Text = "Designed and Written By Alex Sample";
            Label8.TextAlign = ContentAlignment.MiddleCenter;
            // 
            // _CloseButton
            // 
            _CloseButton.Location = new Point(304, 372);
            _CloseButton.Name = "_CloseButton";
            _CloseButton.Size = new Size(80, 24);
            _CloseButton.TabIndex = 20;
            _CloseButton.Text = "Close";
            // 
            // VersionLabel
            // 
            VersionLabel.Font = new Font("Arial", 11.25f, FontStyle.Bold, GraphicsUnit.Point, Conversions.ToByte(0));
            VersionLabel.Location = new Point(196, 203);
            VersionLabel.Name = "VersionLabel";
            VersionLabel.Size = new Size(196, 27);
            VersionLabel.TabIndex = 21;
            VersionLabel.Text = "Version 1.0.0";
            VersionLabel.TextAlign = ContentAlignment.MiddleCenter;
            // 
            // Label11
            // 
            Label11.AutoSize = true;
            Label11.Location = new Point(193, 330);
            Label11.Name = "Label11";
            Label11.Size = new Size(96, 13);
            Label11.TabIndex = 252;
            Label11.Text = "Fax: 555-010-0100";
            // 
            // Label10
            // 
            Label10.AutoSize = true;
            Label10.Location = new Point(193, 317);
            Label10.Name = "Label10";
            Label10.Size = new Size(191, 13);
            Label10.TabIndex = 251;
            Label10.Text = "Phone: 555-010-0101 or 555-010-0102";
            // 
            // Label7
            // 
            Label7.Font = new Font("Microsoft Sans Serif", 8.25f, FontStyle.Regular, GraphicsUnit.Point, Conversions.ToByte(0));
            Label7.Location = new Point(193, 269);
            Label7.Name = "Label7";
            Label7.Size = new Size(184, 16);
            Label7.TabIndex = 248;
            Label7.Text = "Melveza Security Products, LLC";
            // 
            // Label3
            // 
            Label3.Font = new Font("Microsoft Sans Serif", 8.25f, FontStyle.Regular, GraphicsUnit.Point, Conversions.ToByte(0));
            Label3.Location = new Point(193, 285);
            Label3.Name = "Label3";
            Label3.Size = new Size(128, 16);
            Label3.TabIndex = 249;
            Label3.Text = "100 Main St, 4th Floor";
            // 
            // Label9
            // 
            Label9.Font = new Font("Microsoft Sans Serif", 8.25f, FontStyle.Regular, GraphicsUnit.Point, Conversions.ToByte(0));
            Label9.Location = new Point(193, 301);
            Label9.Name = "Label9";
            Label9.Size = new Size(144, 16);
            Label9.TabIndex = 250;
            Label9.Text = "Springfield, ST 00000 U.S.A.";
            // 
            // _MelvezaLink
            // 
            _MelvezaLink.Location = new Point(193, 343);
            _MelvezaLink.Name = "_MelvezaLink";
            _MelvezaLink.Size = new Size(160, 16);
            _MelvezaLink.TabIndex = 247;
            _MelvezaLink.TabStop = true;
            _MelvezaLink.Text = "www.melveza.example";
            // 
            // AboutForm
            // 
            AutoScaleBaseSize = new Size(5, 13);
            ClientSize = new Size(394, 403);
            ControlBox = false;
            Controls.Add(Label1);
            Controls.Add(Label11);
            Controls.Add(Label10);
            Controls.Add(Label7);
            Controls.Add(Label3);
            Controls.Add(Label9);
            Controls.Add(_MelvezaLink);
            Controls.Add(VersionLabel);
            Controls.Add(_CloseButton);
            Controls.Add(Label8);
            Controls.Add(PictureBox1);
            Controls.Add(PictureBox2);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            Icon = (Icon)resources.GetObject("$this.Icon");
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "AboutForm";
            StartPosition = FormStartPosition.CenterScreen;
            Text = "About Melveza Management System";
            ((ISupportInitialize)PictureBox1).EndInit();
            ((ISupportInitialize)PictureBox2).EndInit();
            ResumeLayout(false);
            PerformLayout();
        }

        private PictureBox PictureBox1;
        private Label Label1;
        private PictureBox PictureBox2;
        private Label Label8;
        private Button _CloseButton;
        private Label Label11;
        private Label Label10;
        private Label Label7;
        private Label Label3;
        private Label Label9;
        private LinkLabel _MelvezaLink;
        private Label VersionLabel;

        internal Button CloseButton
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _CloseButton;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_CloseButton != null)
                {
                    _CloseButton.Click -= CloseButton_Click;
                }

                _CloseButton = value;
                if (_CloseButton != null)
                {
                    _CloseButton.Click += CloseButton_Click;
                }
            }
        }

        internal LinkLabel MelvezaLink
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                return _MelvezaLink;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_MelvezaLink != null)
                {
                    _MelvezaLink.LinkClicked -= MelvezaLink_LinkClicked_2;
                }

                _MelvezaLink = value;
                if (_MelvezaLink != null)
                {
                    _MelvezaLink.LinkClicked += MelvezaLink_LinkClicked_2;
                }
            }
        }
    }
}
