namespace solraDex
{
    // NOTE: The following procedure is required by the Windows Form Designer
    // It can be modified using the Windows Form Designer.
    // Do not modify it using the code editor.
    partial class frmMain
    {
        [System.Diagnostics.DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (disposing && components != null)
                {
                    components.Dispose();
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        // Required by the Windows Form Designer
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmMain));
            this.MenuStrip1 = new System.Windows.Forms.MenuStrip();
            this.mnuMaster = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuTransactions = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuControlPanel = new System.Windows.Forms.ToolStripMenuItem();
            this.BackUpToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.BackupMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.RegisterMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.BackupDatabaseMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.RestoreMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.HlpMnu = new System.Windows.Forms.ToolStripMenuItem();
            this.AboutParentMnuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.AboutMnu = new System.Windows.Forms.ToolStripMenuItem();
            this.UserLicenceDetailsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuReports = new System.Windows.Forms.ToolStripMenuItem();
            this.BroadGuage = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuExit = new System.Windows.Forms.ToolStripMenuItem();
            this.UserListing = new System.Windows.Forms.ToolStripMenuItem();
            this.Timer1 = new System.Windows.Forms.Timer(this.components);
            this.MenuStrip1.SuspendLayout();
            this.SuspendLayout();
            // 
            // MenuStrip1
            // 
            this.MenuStrip1.BackColor = System.Drawing.SystemColors.InactiveCaption;
            this.MenuStrip1.Font = new System.Drawing.Font("Calibri", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.MenuStrip1.GripMargin = new System.Windows.Forms.Padding(0, 2, 0, 2);
            this.MenuStrip1.ImageScalingSize = new System.Drawing.Size(20, 20);
            this.MenuStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuMaster,
            this.mnuTransactions,
            this.HlpMnu,
            this.mnuReports,
            this.mnuExit,
            this.UserListing});
            this.MenuStrip1.Location = new System.Drawing.Point(0, 0);
            this.MenuStrip1.Name = "MenuStrip1";
            this.MenuStrip1.Padding = new System.Windows.Forms.Padding(0, 2, 0, 2);
            this.MenuStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional;
            this.MenuStrip1.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.MenuStrip1.Size = new System.Drawing.Size(804, 32);
            this.MenuStrip1.TabIndex = 3;
            this.MenuStrip1.Text = "MenuStrip1";
            // 
            // mnuMaster
            // 
            this.mnuMaster.BackColor = System.Drawing.SystemColors.InactiveCaption;
            this.mnuMaster.ForeColor = System.Drawing.Color.Black;
            this.mnuMaster.Image = solraDex.Properties.Resources.Master_icon24_1;
            this.mnuMaster.Name = "mnuMaster";
            this.mnuMaster.Size = new System.Drawing.Size(67, 28);
            this.mnuMaster.Text = "Orders";
            this.mnuMaster.Click += new System.EventHandler(this.mnuMaster_Click);
            // 
            // mnuTransactions
            // 
            this.mnuTransactions.BackColor = System.Drawing.SystemColors.InactiveCaption;
            this.mnuTransactions.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuControlPanel,
            this.BackUpToolStripMenuItem});
            this.mnuTransactions.ForeColor = System.Drawing.Color.Black;
            this.mnuTransactions.Image = solraDex.Properties.Resources.admin_icon24_3;
            this.mnuTransactions.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.mnuTransactions.Name = "mnuTransactions";
            this.mnuTransactions.Size = new System.Drawing.Size(79, 28);
            this.mnuTransactions.Text = "Settings";
            // 
            // mnuControlPanel
            // 
            this.mnuControlPanel.BackColor = System.Drawing.Color.Black;
            this.mnuControlPanel.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.BackupMenuItem,
            this.RegisterMenuItem});
            this.mnuControlPanel.ForeColor = System.Drawing.Color.Black;
            this.mnuControlPanel.Name = "mnuControlPanel";
            this.mnuControlPanel.Size = new System.Drawing.Size(120, 22);
            this.mnuControlPanel.Text = "Control Panel";
            this.mnuControlPanel.Click += new System.EventHandler(this.mnuControlPanel_Click);
            // 
            // BackupMenuItem
            // 
            this.BackupMenuItem.Name = "BackupMenuItem";
            this.BackupMenuItem.Size = new System.Drawing.Size(152, 22);
            this.BackupMenuItem.Text = "Backup";
            this.BackupMenuItem.Click += new System.EventHandler(this.BackupMenuItem_Click);
            this.BackupMenuItem.MouseLeave += new System.EventHandler(this.BackupMenuItem_MouseLeave);
            // 
            // RegisterMenuItem
            // 
            this.RegisterMenuItem.Name = "RegisterMenuItem";
            this.RegisterMenuItem.Size = new System.Drawing.Size(152, 22);
            this.RegisterMenuItem.Text = "Restore";
            this.RegisterMenuItem.Click += new System.EventHandler(this.RegisterMenuItem_Click);
            // 
            // BackUpToolStripMenuItem
            // 
            this.BackUpToolStripMenuItem.BackColor = System.Drawing.Color.Black;
            this.BackUpToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.BackupDatabaseMenuItem,
            this.RestoreMenuItem});
            this.BackUpToolStripMenuItem.ForeColor = System.Drawing.Color.Black;
            this.BackUpToolStripMenuItem.Name = "BackUpToolStripMenuItem";
            this.BackUpToolStripMenuItem.Size = new System.Drawing.Size(120, 22);
            this.BackUpToolStripMenuItem.Text = "Backup/Restore";
            this.BackUpToolStripMenuItem.Click += new System.EventHandler(this.BackUpToolStripMenuItem_Click);
            this.BackUpToolStripMenuItem.MouseEnter += new System.EventHandler(this.BackUpToolStripMenuItem_MouseEnter);
            this.BackUpToolStripMenuItem.MouseLeave += new System.EventHandler(this.BackUpToolStripMenuItem_MouseLeave);
            // 
            // BackupDatabaseMenuItem
            // 
            this.BackupDatabaseMenuItem.Name = "BackupDatabaseMenuItem";
            this.BackupDatabaseMenuItem.Size = new System.Drawing.Size(118, 22);
            this.BackupDatabaseMenuItem.Text = "Backup";
            this.BackupDatabaseMenuItem.Click += new System.EventHandler(this.BackupDatabaseMenuItem_Click);
            this.BackupDatabaseMenuItem.MouseEnter += new System.EventHandler(this.BackupDatabaseMenuItem_MouseEnter);
            this.BackupDatabaseMenuItem.MouseLeave += new System.EventHandler(this.BackupDatabaseMenuItem_MouseLeave);
            // 
            // RestoreMenuItem
            // 
            this.RestoreMenuItem.Name = "RestoreMenuItem";
            this.RestoreMenuItem.Size = new System.Drawing.Size(118, 22);
            this.RestoreMenuItem.Text = "Restore";
            this.RestoreMenuItem.Click += new System.EventHandler(this.RestoreMenuItem_Click);
            this.RestoreMenuItem.MouseEnter += new System.EventHandler(this.RestoreMenuItem_MouseEnter);
            this.RestoreMenuItem.MouseLeave += new System.EventHandler(this.RestoreMenuItem_MouseLeave);
            // 
            // HlpMnu
            // 
            this.HlpMnu.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.AboutParentMnuItem,
            this.AboutMnu,
            this.UserLicenceDetailsToolStripMenuItem});
            this.HlpMnu.ForeColor = System.Drawing.Color.Black;
            this.HlpMnu.Image = solraDex.Properties.Resources.Help_icon24_1;
            this.HlpMnu.Name = "HlpMnu";
            this.HlpMnu.Size = new System.Drawing.Size(64, 28);
            this.HlpMnu.Text = "Help";
            this.HlpMnu.Click += new System.EventHandler(this.HlpMnu_Click);
            // 
            // AboutParentMnuItem
            // 
            this.AboutParentMnuItem.BackColor = System.Drawing.Color.Black;
            this.AboutParentMnuItem.ForeColor = System.Drawing.Color.Black;
            this.AboutParentMnuItem.Name = "AboutParentMnuItem";
            this.AboutParentMnuItem.Size = new System.Drawing.Size(125, 22);
            this.AboutParentMnuItem.Text = "Help Content";
            this.AboutParentMnuItem.Visible = false;
            // 
            // AboutMnu
            // 
            this.AboutMnu.BackColor = System.Drawing.Color.Black;
            this.AboutMnu.ForeColor = System.Drawing.Color.Black;
            this.AboutMnu.Name = "AboutMnu";
            this.AboutMnu.Size = new System.Drawing.Size(125, 22);
            this.AboutMnu.Text = "Help";
            // 
            // UserLicenceDetailsToolStripMenuItem
            // 
            this.UserLicenceDetailsToolStripMenuItem.BackColor = System.Drawing.Color.WhiteSmoke;
            this.UserLicenceDetailsToolStripMenuItem.ForeColor = System.Drawing.Color.Black;
            this.UserLicenceDetailsToolStripMenuItem.Name = "UserLicenceDetailsToolStripMenuItem";
            this.UserLicenceDetailsToolStripMenuItem.Size = new System.Drawing.Size(125, 22);
            this.UserLicenceDetailsToolStripMenuItem.Text = "Support";
            this.UserLicenceDetailsToolStripMenuItem.Click += new System.EventHandler(this.UserLicenceDetailsToolStripMenuItem_Click);
            this.UserLicenceDetailsToolStripMenuItem.MouseEnter += new System.EventHandler(this.BackupDatabaseMenuItem_MouseEnter);
            this.UserLicenceDetailsToolStripMenuItem.MouseLeave += new System.EventHandler(this.UserLicenceDetailsToolStripMenuItem_MouseLeave);
            // 
            // mnuReports
            // 
            this.mnuReports.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.mnuReports.ForeColor = System.Drawing.Color.Black;
            this.mnuReports.Name = "mnuReports";
            this.mnuReports.Size = new System.Drawing.Size(132, 28);
            this.mnuReports.Text = "Generate Reports";
            this.mnuReports.Visible = false;
            // 
            // BroadGuage
            // 
            this.BroadGuage.Name = "BroadGuage";
            this.BroadGuage.Size = new System.Drawing.Size(141, 22);
            this.BroadGuage.Text = "Broad Gauge Report";
            // 
            // mnuExit
            // 
            this.mnuExit.ForeColor = System.Drawing.Color.Black;
            this.mnuExit.Image = solraDex.Properties.Resources.Exit_icon24;
            this.mnuExit.Name = "mnuExit";
            this.mnuExit.Size = new System.Drawing.Size(60, 28);
            this.mnuExit.Text = "Exit";
            this.mnuExit.Click += new System.EventHandler(this.mnuExit_Click);
            // 
            // UserListing
            // 
            this.UserListing.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
            this.UserListing.Checked = true;
            this.UserListing.CheckOnClick = true;
            this.UserListing.CheckState = System.Windows.Forms.CheckState.Checked;
            this.UserListing.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.UserListing.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.BroadGuage});
            this.UserListing.ForeColor = System.Drawing.Color.Black;
            this.UserListing.Name = "UserListing";
            this.UserListing.RightToLeft = System.Windows.Forms.RightToLeft.Yes;
            this.UserListing.Size = new System.Drawing.Size(63, 28);
            this.UserListing.Text = "Guages";
            this.UserListing.Visible = false;
            // 
            // Timer1
            // 
            this.Timer1.Interval = 300000;
            this.Timer1.Tick += new System.EventHandler(this.Timer1_Tick);
            // 
            // frmMain
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(7F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.White;
            this.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("$this.BackgroundImage")));
            this.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
            this.ClientSize = new System.Drawing.Size(804, 578);
            this.Controls.Add(this.MenuStrip1);
            this.DoubleBuffered = true;
            this.Font = new System.Drawing.Font("Calibri", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ForeColor = System.Drawing.Color.Black;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.IsMdiContainer = true;
            this.MainMenuStrip = this.MenuStrip1;
            this.Name = "frmMain";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "OBRARA";
            this.WindowState = System.Windows.Forms.FormWindowState.Maximized;
            this.MenuStrip1.ResumeLayout(false);
            this.MenuStrip1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
        #region Custom Code
        private class MenuItemRenderer : System.Windows.Forms.ToolStripProfessionalRenderer
        {

            [System.Diagnostics.DebuggerNonUserCode()]
            public MenuItemRenderer()
            {

            }
            protected override void OnRenderMenuItemBackground(System.Windows.Forms.ToolStripItemRenderEventArgs e)
            {
                System.Drawing.Rectangle r = new System.Drawing.Rectangle(System.Drawing.Point.Empty, e.Item.Size);
                System.Drawing.Color c;
                c = System.Drawing.Color.FromArgb(0, 114, 211);
                object selectedcolor = (e.Item.Selected != false ? c : System.Drawing.Color.Empty);
                System.Drawing.SolidBrush brush = new System.Drawing.SolidBrush((System.Drawing.Color)selectedcolor);
                try
                {
                    e.Graphics.FillRectangle(brush, r);
                }
                finally
                {
                    if (brush != null)
                        brush.Dispose();
                }
            }
        }
        #endregion
        private System.ComponentModel.IContainer components;
        internal System.Windows.Forms.MenuStrip MenuStrip1;
        internal System.Windows.Forms.ToolStripMenuItem mnuMaster;
        internal System.Windows.Forms.ToolStripMenuItem mnuTransactions;
        internal System.Windows.Forms.ToolStripMenuItem mnuControlPanel;
        internal System.Windows.Forms.ToolStripMenuItem HlpMnu;
        internal System.Windows.Forms.ToolStripMenuItem AboutParentMnuItem;
        internal System.Windows.Forms.ToolStripMenuItem mnuReports;
        internal System.Windows.Forms.ToolStripMenuItem AboutMnu;
        internal System.Windows.Forms.ToolStripMenuItem mnuExit;
        internal System.Windows.Forms.ToolStripMenuItem UserLicenceDetailsToolStripMenuItem;
        internal System.Windows.Forms.Timer Timer1;
        internal System.Windows.Forms.ToolStripMenuItem BackUpToolStripMenuItem;
        internal System.Windows.Forms.ToolStripMenuItem BackupDatabaseMenuItem;
        internal System.Windows.Forms.ToolStripMenuItem RestoreMenuItem;
        internal System.Windows.Forms.ToolStripMenuItem BackupMenuItem;
        internal System.Windows.Forms.ToolStripMenuItem RegisterMenuItem;
        internal System.Windows.Forms.ToolStripMenuItem BroadGuage;
        private bool flgRestored;
        internal System.Windows.Forms.ToolStripMenuItem UserListing;
    }
}
