using System;
using System.Windows.Forms;

namespace Archive_Importer
{
    partial class Form1
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Janus.Windows.Common.JanusColorScheme janusColorScheme1 = new Janus.Windows.Common.JanusColorScheme();
            this.UiGroupBox1 = new Janus.Windows.EditControls.UIGroupBox();
            this.chkSales = new Janus.Windows.EditControls.UICheckBox();
            this.VisualStyleManager1 = new Janus.Windows.Common.VisualStyleManager(this.components);
            this.lblVersion = new System.Windows.Forms.Label();
            this.groupArchives = new Janus.Windows.EditControls.UIGroupBox();
            this.butNone = new Janus.Windows.EditControls.UIButton();
            this.butAll = new Janus.Windows.EditControls.UIButton();
            this.label8 = new System.Windows.Forms.Label();
            this.listArchives = new System.Windows.Forms.CheckedListBox();
            this.chkAllSales = new Janus.Windows.EditControls.UICheckBox();
            this.editPath = new Janus.Windows.GridEX.EditControls.EditBox();
            this.butExit = new Janus.Windows.EditControls.UIButton();
            this.Label1 = new System.Windows.Forms.Label();
            this.butNext = new Janus.Windows.EditControls.UIButton();
            this.butBrowse = new Janus.Windows.EditControls.UIButton();
            this.FolderBrowserDialog1 = new System.Windows.Forms.FolderBrowserDialog();
            ((System.ComponentModel.ISupportInitialize)(this.UiGroupBox1)).BeginInit();
            this.UiGroupBox1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.groupArchives)).BeginInit();
            this.groupArchives.SuspendLayout();
            this.SuspendLayout();
            // 
            // UiGroupBox1
            // 
            this.UiGroupBox1.BackgroundStyle = Janus.Windows.EditControls.BackgroundStyle.Matte;
            this.UiGroupBox1.Controls.Add(this.chkSales);
            this.UiGroupBox1.Controls.Add(this.lblVersion);
            this.UiGroupBox1.Controls.Add(this.groupArchives);
            this.UiGroupBox1.Controls.Add(this.chkAllSales);
            this.UiGroupBox1.Controls.Add(this.editPath);
            this.UiGroupBox1.Controls.Add(this.butExit);
            this.UiGroupBox1.Controls.Add(this.Label1);
            this.UiGroupBox1.Controls.Add(this.butNext);
            this.UiGroupBox1.Controls.Add(this.butBrowse);
            this.UiGroupBox1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.UiGroupBox1.FrameStyle = Janus.Windows.EditControls.FrameStyle.None;
            this.UiGroupBox1.Location = new System.Drawing.Point(0, 0);
            this.UiGroupBox1.Name = "UiGroupBox1";
            this.UiGroupBox1.Size = new System.Drawing.Size(422, 381);
            this.UiGroupBox1.TabIndex = 0;
            this.UiGroupBox1.VisualStyleManager = this.VisualStyleManager1;
            // 
            // chkSales
            // 
            this.chkSales.AutoSize = true;
            this.chkSales.BackColor = System.Drawing.Color.Transparent;
            this.chkSales.Location = new System.Drawing.Point(264, 292);
            this.chkSales.Name = "chkSales";
            this.chkSales.Size = new System.Drawing.Size(144, 17);
            this.chkSales.TabIndex = 8;
            this.chkSales.Text = "Current Sales (since EOD)";
            this.chkSales.VisualStyle = Janus.Windows.UI.VisualStyle.Office2010;
            this.chkSales.VisualStyleManager = this.VisualStyleManager1;
            // 
            // VisualStyleManager1
            // 
            janusColorScheme1.HighlightTextColor = System.Drawing.SystemColors.HighlightText;
            janusColorScheme1.Name = "Scheme0";
            janusColorScheme1.Office2007CustomColor = System.Drawing.Color.Empty;
            janusColorScheme1.VisualStyle = Janus.Windows.Common.VisualStyle.Office2007;
            this.VisualStyleManager1.ColorSchemes.Add(janusColorScheme1);
            // 
            // lblVersion
            // 
            this.lblVersion.BackColor = System.Drawing.Color.Transparent;
            this.lblVersion.Location = new System.Drawing.Point(1, 360);
            this.lblVersion.Name = "lblVersion";
            this.lblVersion.Size = new System.Drawing.Size(419, 16);
            this.lblVersion.TabIndex = 7;
            this.lblVersion.TextAlign = System.Drawing.ContentAlignment.TopCenter;
            // 
            // groupArchives
            // 
            this.groupArchives.BackColor = System.Drawing.Color.Transparent;
            this.groupArchives.Controls.Add(this.butNone);
            this.groupArchives.Controls.Add(this.butAll);
            this.groupArchives.Controls.Add(this.label8);
            this.groupArchives.Controls.Add(this.listArchives);
            this.groupArchives.Location = new System.Drawing.Point(3, 52);
            this.groupArchives.Name = "groupArchives";
            this.groupArchives.Size = new System.Drawing.Size(416, 234);
            this.groupArchives.TabIndex = 4;
            this.groupArchives.Text = "Available Archives";
            this.groupArchives.VisualStyleManager = this.VisualStyleManager1;
            // 
            // butNone
            // 
            this.butNone.Location = new System.Drawing.Point(271, 205);
            this.butNone.Name = "butNone";
            this.butNone.Size = new System.Drawing.Size(134, 23);
            this.butNone.TabIndex = 3;
            this.butNone.Text = "CLEAR ALL";
            this.butNone.VisualStyleManager = this.VisualStyleManager1;
            this.butNone.Click += new System.EventHandler(this.butNone_Click);
            // 
            // butAll
            // 
            this.butAll.Location = new System.Drawing.Point(6, 205);
            this.butAll.Name = "butAll";
            this.butAll.Size = new System.Drawing.Size(134, 23);
            this.butAll.TabIndex = 2;
            this.butAll.Text = "SELECT ALL";
            this.butAll.VisualStyleManager = this.VisualStyleManager1;
            this.butAll.Click += new System.EventHandler(this.butAll_Click);
            // 
            // label8
            // 
            this.label8.AutoSize = true;
            this.label8.BackColor = System.Drawing.Color.Transparent;
            this.label8.Location = new System.Drawing.Point(9, 16);
            this.label8.Name = "label8";
            this.label8.Size = new System.Drawing.Size(66, 13);
            this.label8.TabIndex = 0;
            this.label8.Text = "Achive Date";
            // 
            // listArchives
            // 
            this.listArchives.CheckOnClick = true;
            this.listArchives.Font = new System.Drawing.Font("Courier New", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.listArchives.FormattingEnabled = true;
            this.listArchives.Location = new System.Drawing.Point(6, 32);
            this.listArchives.MultiColumn = true;
            this.listArchives.Name = "listArchives";
            this.listArchives.Size = new System.Drawing.Size(399, 169);
            this.listArchives.TabIndex = 1;
            // 
            // chkAllSales
            // 
            this.chkAllSales.AutoSize = true;
            this.chkAllSales.BackColor = System.Drawing.Color.Transparent;
            this.chkAllSales.Location = new System.Drawing.Point(9, 292);
            this.chkAllSales.Name = "chkAllSales";
            this.chkAllSales.Size = new System.Drawing.Size(129, 17);
            this.chkAllSales.TabIndex = 4;
            this.chkAllSales.Text = "All Sales (Un-Archived)";
            this.chkAllSales.VisualStyle = Janus.Windows.UI.VisualStyle.Office2010;
            this.chkAllSales.VisualStyleManager = this.VisualStyleManager1;
            // 
            // editPath
            // 
            this.editPath.Location = new System.Drawing.Point(3, 26);
            this.editPath.MaxLength = 500;
            this.editPath.Name = "editPath";
            this.editPath.Size = new System.Drawing.Size(414, 20);
            this.editPath.TabIndex = 2;
            this.editPath.VisualStyleManager = this.VisualStyleManager1;
            this.editPath.Validating += new System.ComponentModel.CancelEventHandler(this.editPath_Validating);
            // 
            // butExit
            // 
            this.butExit.ImageIndex = 2;
            this.butExit.ImageSize = new System.Drawing.Size(32, 32);
            this.butExit.Location = new System.Drawing.Point(319, 315);
            this.butExit.Name = "butExit";
            this.butExit.Size = new System.Drawing.Size(99, 42);
            this.butExit.TabIndex = 6;
            this.butExit.Text = "EXIT";
            this.butExit.VisualStyleManager = this.VisualStyleManager1;
            this.butExit.Click += new System.EventHandler(this.butExit_Click);
            // 
            // Label1
            // 
            this.Label1.AutoSize = true;
            this.Label1.BackColor = System.Drawing.Color.Transparent;
            this.Label1.Location = new System.Drawing.Point(0, 10);
            this.Label1.Name = "Label1";
            this.Label1.Size = new System.Drawing.Size(209, 13);
            this.Label1.TabIndex = 1;
            this.Label1.Text = "Source Folder (Usually C:\\Touch\\Archive) ";
            // 
            // butNext
            // 
            this.butNext.ImageHorizontalAlignment = Janus.Windows.EditControls.ImageHorizontalAlignment.Left;
            this.butNext.ImageIndex = 1;
            this.butNext.ImageSize = new System.Drawing.Size(32, 32);
            this.butNext.Location = new System.Drawing.Point(4, 315);
            this.butNext.Name = "butNext";
            this.butNext.Size = new System.Drawing.Size(99, 42);
            this.butNext.TabIndex = 5;
            this.butNext.Text = "IMPORT";
            this.butNext.VisualStyleManager = this.VisualStyleManager1;
            this.butNext.Click += new System.EventHandler(this.butNext_Click);
            // 
            // butBrowse
            // 
            this.butBrowse.Location = new System.Drawing.Point(353, 3);
            this.butBrowse.Name = "butBrowse";
            this.butBrowse.Size = new System.Drawing.Size(64, 23);
            this.butBrowse.TabIndex = 3;
            this.butBrowse.Text = "Browse";
            this.butBrowse.VisualStyleManager = this.VisualStyleManager1;
            this.butBrowse.Click += new System.EventHandler(this.butBrowse_Click);
            // 
            // FolderBrowserDialog1
            // 
            this.FolderBrowserDialog1.RootFolder = System.Environment.SpecialFolder.MyComputer;
            this.FolderBrowserDialog1.ShowNewFolderButton = false;
            // 
            // Form1
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(422, 381);
            this.Controls.Add(this.UiGroupBox1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "Form1";
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
            this.Text = "Form1";
            ((System.ComponentModel.ISupportInitialize)(this.UiGroupBox1)).EndInit();
            this.UiGroupBox1.ResumeLayout(false);
            this.UiGroupBox1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.groupArchives)).EndInit();
            this.groupArchives.ResumeLayout(false);
            this.groupArchives.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        internal Janus.Windows.EditControls.UIGroupBox UiGroupBox1;
        internal System.Windows.Forms.Label lblVersion;
        internal Janus.Windows.EditControls.UIGroupBox groupArchives;
        internal Janus.Windows.GridEX.EditControls.EditBox editPath;
        internal Janus.Windows.EditControls.UIButton butExit;
        internal System.Windows.Forms.Label Label1;
        internal Janus.Windows.EditControls.UIButton butNext;
        internal Janus.Windows.EditControls.UIButton butBrowse;
        internal Janus.Windows.EditControls.UICheckBox chkAllSales;
        internal Janus.Windows.Common.VisualStyleManager VisualStyleManager1;
        internal System.Windows.Forms.Label label8;
        private CheckedListBox listArchives;
        internal FolderBrowserDialog FolderBrowserDialog1;
        internal Janus.Windows.EditControls.UIButton butNone;
        internal Janus.Windows.EditControls.UIButton butAll;
        internal Janus.Windows.EditControls.UICheckBox chkSales;
    }
}
