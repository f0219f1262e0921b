/*
 * Settings form with two tab pages: one saves a folder path to row CPId=3 of the ControlPanel
 * table and passes it to AppShell.AppStartup2.SetBackupFolder, the other saves a backup password
 * to ControlPanel. On Load, LoadSettings fills both text boxes from the database, and each Save
 * button writes its value and then reads it back, so the box shows what was stored. The "Default"
 * button checks that the folder exists, creates and removes a ROOT_FOLDER subfolder, and writes,
 * reads back and deletes a test file to check write access. Closing the form clears
 * AppConfig.SessionHolder.ControlPanelForm. Most methods catch their own exceptions and show the
 * message in a box titled "IRRPOS".
 */
using System;
using Microsoft.VisualBasic;
using System.Data;
using Microsoft.VisualBasic.CompilerServices;
using Infragistics.Win.UltraWinTabControl;
using System.IO;
using Infragistics.Win.UltraWinTabs;

using System.Drawing;
using Infragistics.Win.Misc;
using Infragistics.Win;
using System.Windows.Forms;

[DesignerGenerated]
public class frmControlPanel : Form
{
	private System.ComponentModel.IContainer components;
	private Infragistics.Win.Misc.UltraGroupBox BaseStandardButtonPanel;
	private System.Windows.Forms.Label txtTabName;
	private System.Windows.Forms.Label lblTabDesc;
	private System.Windows.Forms.Button btnNext;
	private System.Windows.Forms.Label lblTabHeader;
	private System.Windows.Forms.ToolStrip BaseToolStrip;
	private System.Windows.Forms.ToolStripButton btnClose;
	private Infragistics.Win.UltraWinTabControl.UltraTabControl Page5LeftTab;
	private Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage UltraTabSharedControlsPage1;
	private Infragistics.Win.UltraWinTabControl.UltraTabControl UltraTabControl1;
	private Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage UltraTabSharedControlsPage3;
	private Infragistics.Win.UltraWinTabControl.UltraTabPageControl pageOptions;
	private System.Windows.Forms.PictureBox lblCaptionImage;
	private System.Windows.Forms.Label Label39;
	private System.Windows.Forms.Button btnClear;
	private System.Windows.Forms.Button btnBrowse;
	private System.Windows.Forms.TextBox txtFolderPath;
	private System.Windows.Forms.Button btnSave;
	private System.Windows.Forms.ToolTip ToolTip1;
	private Infragistics.Win.UltraWinTabControl.UltraTabPageControl UltraTabPageControl1;
	private Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage UltraTabSharedControlsPage4;
	private Infragistics.Win.UltraWinTabControl.UltraTabPageControl pgLanguage;
	private System.Windows.Forms.ComboBox cmbLanguage;
	private System.Windows.Forms.Button btnApply;
	private System.Windows.Forms.Label Label2;
	private Infragistics.Win.UltraWinTabControl.UltraTabPageControl pgPurchase;
	private System.Windows.Forms.Button btnAdd;
	private System.Windows.Forms.Button btnPurchaseClear;
	private System.Windows.Forms.Button btnPurchaseBrowse;
	private System.Windows.Forms.TextBox txtPurchaseFolderPath;
	private System.Windows.Forms.Label lblPurchaseFolderPath;
	private Infragistics.Win.UltraWinTabControl.UltraTabPageControl pgHelp;
	private System.Windows.Forms.Button btnFB;
	private System.Windows.Forms.Button btnYT;
	private System.Windows.Forms.PictureBox PictureBox1;
	private Infragistics.Win.UltraWinTabControl.UltraTabPageControl pageOffLine;
	private System.Windows.Forms.TextBox txtBackupPassword;
	private System.Windows.Forms.Button btnSavePassword;
	private System.Windows.Forms.Label lblPassword;
	private ClsDMSFile objDMSFile;

	public frmControlPanel()
	{
		FormClosing += frmControlPanel_FormClosing;
		Load += frmControlPanel_Load;
		objDMSFile = new ClsDMSFile();
		InitializeComponent();
	}
	/// <summary>
	/// Disposes the designer container, which owns ToolTip1, and calls the base in finally so the
	/// form itself is released even if that step throws.
	/// </summary>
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
	/// <summary>
	/// Builds the layout while layout is suspended. UltraTabControl1 holds two tabs: pageOptions
	/// for the folder path and pageOffLine for the password, whose box masks input with
	/// UseSystemPasswordChar.
	/// </summary>
	[System.Diagnostics.DebuggerStepThrough()]
	private void InitializeComponent()
	{
		components = new System.ComponentModel.Container();
		Infragistics.Win.Appearance appearance = new Infragistics.Win.Appearance();
		Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
		System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmControlPanel));
		Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
		Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
		Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
		Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
		Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
		Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
		Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
		Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
		Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
		Infragistics.Win.Appearance appearance12 = new Infragistics.Win.Appearance();
		Infragistics.Win.UltraWinTabControl.UltraTab ultraTab = new Infragistics.Win.UltraWinTabControl.UltraTab();
		Infragistics.Win.Appearance appearance13 = new Infragistics.Win.Appearance();
		Infragistics.Win.Appearance appearance14 = new Infragistics.Win.Appearance();
		Infragistics.Win.Appearance appearance15 = new Infragistics.Win.Appearance();
		Infragistics.Win.UltraWinTabControl.UltraTab ultraTab2 = new Infragistics.Win.UltraWinTabControl.UltraTab();
		Infragistics.Win.Appearance appearance16 = new Infragistics.Win.Appearance();
		Infragistics.Win.Appearance appearance17 = new Infragistics.Win.Appearance();
		Infragistics.Win.Appearance appearance18 = new Infragistics.Win.Appearance();
		pageOptions = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
		btnSave = new System.Windows.Forms.Button();
		btnClear = new System.Windows.Forms.Button();
		btnBrowse = new System.Windows.Forms.Button();
		txtFolderPath = new System.Windows.Forms.TextBox();
		Label39 = new System.Windows.Forms.Label();
		pageOffLine = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
		lblPassword = new System.Windows.Forms.Label();
		btnSavePassword = new System.Windows.Forms.Button();
		txtBackupPassword = new System.Windows.Forms.TextBox();
		BaseStandardButtonPanel = new Infragistics.Win.Misc.UltraGroupBox();
		lblCaptionImage = new System.Windows.Forms.PictureBox();
		txtTabName = new System.Windows.Forms.Label();
		lblTabDesc = new System.Windows.Forms.Label();
		btnNext = new System.Windows.Forms.Button();
		lblTabHeader = new System.Windows.Forms.Label();
		BaseToolStrip = new System.Windows.Forms.ToolStrip();
		btnClose = new System.Windows.Forms.ToolStripButton();
		Page5LeftTab = new Infragistics.Win.UltraWinTabControl.UltraTabControl();
		UltraTabSharedControlsPage1 = new Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage();
		UltraTabControl1 = new Infragistics.Win.UltraWinTabControl.UltraTabControl();
		UltraTabSharedControlsPage3 = new Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage();
		ToolTip1 = new System.Windows.Forms.ToolTip(components);
		btnApply = new System.Windows.Forms.Button();
		btnAdd = new System.Windows.Forms.Button();
		btnPurchaseClear = new System.Windows.Forms.Button();
		btnPurchaseBrowse = new System.Windows.Forms.Button();
		txtPurchaseFolderPath = new System.Windows.Forms.TextBox();
		UltraTabPageControl1 = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
		UltraTabSharedControlsPage4 = new Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage();
		pgLanguage = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
		cmbLanguage = new System.Windows.Forms.ComboBox();
		Label2 = new System.Windows.Forms.Label();
		pgPurchase = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
		lblPurchaseFolderPath = new System.Windows.Forms.Label();
		pgHelp = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
		btnFB = new System.Windows.Forms.Button();
		btnYT = new System.Windows.Forms.Button();
		PictureBox1 = new System.Windows.Forms.PictureBox();
		pageOptions.SuspendLayout();
		pageOffLine.SuspendLayout();
		((System.ComponentModel.ISupportInitialize)BaseStandardButtonPanel).BeginInit();
		BaseStandardButtonPanel.SuspendLayout();
		((System.ComponentModel.ISupportInitialize)lblCaptionImage).BeginInit();
		BaseToolStrip.SuspendLayout();
		((System.ComponentModel.ISupportInitialize)Page5LeftTab).BeginInit();
		((System.ComponentModel.ISupportInitialize)UltraTabControl1).BeginInit();
		pgLanguage.SuspendLayout();
		pgPurchase.SuspendLayout();
		pgHelp.SuspendLayout();
		((System.ComponentModel.ISupportInitialize)PictureBox1).BeginInit();
		SuspendLayout();
		// 
		// pageOptions
		// 
		pageOptions.Controls.Add(btnSave);
		pageOptions.Controls.Add(btnClear);
		pageOptions.Controls.Add(btnBrowse);
		pageOptions.Controls.Add(txtFolderPath);
		pageOptions.Controls.Add(Label39);
		pageOptions.Location = new System.Drawing.Point(71, 1);
		pageOptions.Name = "Page5 Options";
		pageOptions.Size = new System.Drawing.Size(1132, 481);
		// 
		// btnSave
		// 
		btnSave.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb((byte)230, (byte)230, (byte)230);
		btnSave.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb((byte)245, (byte)234, (byte)251);
		btnSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
		btnSave.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (System.Byte)0);
		btnSave.Location = new System.Drawing.Point(314, 111);
		btnSave.Name = "btnSave";
		btnSave.Size = new System.Drawing.Size(73, 26);
		btnSave.TabIndex = 702;
		btnSave.Text = "Save";
		ToolTip1.SetToolTip(btnSave, "Save Folder");
		btnSave.UseVisualStyleBackColor = true;
		btnSave.Click += btnSave_Click;
		// 
		// btnClear
		// 
		btnClear.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb((byte)230, (byte)230, (byte)230);
		btnClear.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb((byte)245, (byte)234, (byte)251);
		btnClear.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
		btnClear.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (System.Byte)0);
		btnClear.Location = new System.Drawing.Point(234, 111);
		btnClear.Name = "btnClear";
		btnClear.Size = new System.Drawing.Size(73, 26);
		btnClear.TabIndex = 4;
		btnClear.Text = "Default";
		ToolTip1.SetToolTip(btnClear, "Set to default");
		btnClear.UseVisualStyleBackColor = true;
		btnClear.Click += btnClear_Click;
		// 
		// btnBrowse
		// 
		btnBrowse.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb((byte)230, (byte)230, (byte)230);
		btnBrowse.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb((byte)245, (byte)234, (byte)251);
		btnBrowse.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
		btnBrowse.Location = new System.Drawing.Point(557, 66);
		btnBrowse.Name = "btnBrowse";
		btnBrowse.Size = new System.Drawing.Size(41, 23);
		btnBrowse.TabIndex = 2;
		btnBrowse.Text = "...";
		ToolTip1.SetToolTip(btnBrowse, "Browse");
		btnBrowse.UseVisualStyleBackColor = true;
		btnBrowse.Click += btnBrowse_Click;
		// 
		// txtFolderPath
		// 
		txtFolderPath.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (System.Byte)0);
		txtFolderPath.Location = new System.Drawing.Point(233, 66);
		txtFolderPath.Name = "txtFolderPath";
		txtFolderPath.Size = new System.Drawing.Size(320, 24);
		txtFolderPath.TabIndex = 1;
		ToolTip1.SetToolTip(txtFolderPath, "Input Box");
		// 
		// Label39
		// 
		Label39.AutoSize = true;
		Label39.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (System.Byte)0);
		Label39.Location = new System.Drawing.Point(137, 69);
		Label39.Name = "Label39";
		Label39.Size = new System.Drawing.Size(95, 17);
		Label39.TabIndex = 0;
		Label39.Text = "Folder Path :";
		// 
		// pageOffLine
		// 
		pageOffLine.Controls.Add(lblPassword);
		pageOffLine.Controls.Add(btnSavePassword);
		pageOffLine.Controls.Add(txtBackupPassword);
		pageOffLine.Location = new System.Drawing.Point(-10000, -10000);
		pageOffLine.Name = "pageOffLine";
		pageOffLine.Size = new System.Drawing.Size(1132, 481);
		// 
		// lblPassword
		// 
		lblPassword.AutoSize = true;
		lblPassword.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (System.Byte)0);
		lblPassword.Location = new System.Drawing.Point(157, 78);
		lblPassword.Name = "Label3";
		lblPassword.Size = new System.Drawing.Size(75, 17);
		lblPassword.TabIndex = 704;
		lblPassword.Text = "Password :";
		// 
		// btnSavePassword
		// 
		btnSavePassword.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb((byte)230, (byte)230, (byte)230);
		btnSavePassword.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb((byte)245, (byte)234, (byte)251);
		btnSavePassword.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
		btnSavePassword.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (System.Byte)0);
		btnSavePassword.Location = new System.Drawing.Point(230, 107);
		btnSavePassword.Name = "btnPackCreation";
		btnSavePassword.Size = new System.Drawing.Size(73, 26);
		btnSavePassword.TabIndex = 703;
		btnSavePassword.Text = "Save";
		ToolTip1.SetToolTip(btnSavePassword, "Save Folder");
		btnSavePassword.UseVisualStyleBackColor = true;
		btnSavePassword.Click += btnSavePassword_Click;
		// 
		// txtBackupPassword
		// 
		txtBackupPassword.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (System.Byte)0);
		txtBackupPassword.Location = new System.Drawing.Point(230, 78);
		txtBackupPassword.Name = "txtBackupPath";
		txtBackupPassword.Size = new System.Drawing.Size(236, 24);
		txtBackupPassword.TabIndex = 2;
		ToolTip1.SetToolTip(txtBackupPassword, "Input Box");
		txtBackupPassword.UseSystemPasswordChar = true;
		// 
		// BaseStandardButtonPanel
		// 
		appearance.BackColor = System.Drawing.Color.FromArgb((byte)89, (byte)89, (byte)89);
		appearance.BackColor2 = System.Drawing.Color.FromArgb((byte)89, (byte)89, (byte)89);
		BaseStandardButtonPanel.Appearance = appearance;
		BaseStandardButtonPanel.BorderStyle = Infragistics.Win.Misc.GroupBoxBorderStyle.RectangularSolid;
		BaseStandardButtonPanel.Controls.Add(lblCaptionImage);
		BaseStandardButtonPanel.Controls.Add(txtTabName);
		BaseStandardButtonPanel.Controls.Add(lblTabDesc);
		BaseStandardButtonPanel.Controls.Add(btnNext);
		BaseStandardButtonPanel.Controls.Add(lblTabHeader);
		BaseStandardButtonPanel.Dock = System.Windows.Forms.DockStyle.Top;
		appearance2.BackColor = System.Drawing.Color.FromArgb((byte)89, (byte)89, (byte)89);
		appearance2.BackColor2 = System.Drawing.Color.White;
		BaseStandardButtonPanel.HeaderAppearance = appearance2;
		BaseStandardButtonPanel.HeaderBorderStyle = Infragistics.Win.UIElementBorderStyle.None;
		BaseStandardButtonPanel.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.LeftOutsideBorder;
		BaseStandardButtonPanel.Location = new System.Drawing.Point(0, 47);
		BaseStandardButtonPanel.Name = "BaseStandardButtonPanel";
		BaseStandardButtonPanel.Size = new System.Drawing.Size(1204, 58);
		BaseStandardButtonPanel.TabIndex = 724;
		// 
		// lblCaptionImage
		// 
		lblCaptionImage.BackColor = System.Drawing.Color.Transparent;
		lblCaptionImage.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None;
		lblCaptionImage.Image = (System.Drawing.Image)resources.GetObject("lblCaptionImage.Image");
		lblCaptionImage.Location = new System.Drawing.Point(33, 11);
		lblCaptionImage.Name = "lblCaptionImage";
		lblCaptionImage.Size = new System.Drawing.Size(35, 35);
		lblCaptionImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage;
		lblCaptionImage.TabIndex = 677;
		lblCaptionImage.TabStop = false;
		// 
		// txtTabName
		// 
		txtTabName.AutoEllipsis = true;
		txtTabName.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (System.Byte)0);
		txtTabName.ForeColor = System.Drawing.Color.White;
		txtTabName.Location = new System.Drawing.Point(674, 11);
		txtTabName.Name = "txtTabName";
		txtTabName.Size = new System.Drawing.Size(342, 35);
		txtTabName.TabIndex = 671;
		txtTabName.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
		// 
		// lblTabDesc
		// 
		lblTabDesc.AutoSize = true;
		lblTabDesc.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (System.Byte)0);
		lblTabDesc.ForeColor = System.Drawing.Color.FromArgb((byte)244, (byte)128, (byte)0);
		lblTabDesc.Location = new System.Drawing.Point(281, 11);
		lblTabDesc.Name = "lblTabDesc";
		lblTabDesc.Size = new System.Drawing.Size(0, 17);
		lblTabDesc.TabIndex = 669;
		// 
		// btnNext
		// 
		btnNext.BackColor = System.Drawing.Color.Transparent;
		btnNext.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom;
		btnNext.FlatAppearance.BorderColor = System.Drawing.Color.DimGray;
		btnNext.FlatAppearance.BorderSize = 0;
		btnNext.FlatAppearance.CheckedBackColor = System.Drawing.Color.Gray;
		btnNext.FlatAppearance.MouseDownBackColor = System.Drawing.Color.DimGray;
		btnNext.FlatAppearance.MouseOverBackColor = System.Drawing.Color.DimGray;
		btnNext.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
		btnNext.Location = new System.Drawing.Point(950, 20);
		btnNext.Name = "Button1";
		btnNext.Size = new System.Drawing.Size(30, 26);
		btnNext.TabIndex = 657;
		btnNext.UseVisualStyleBackColor = false;
		btnNext.Visible = false;
		// 
		// lblTabHeader
		// 
		lblTabHeader.AutoSize = true;
		lblTabHeader.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (System.Byte)0);
		lblTabHeader.ForeColor = System.Drawing.Color.White;
		lblTabHeader.Location = new System.Drawing.Point(76, 11);
		lblTabHeader.Name = "lblTabHeader";
		lblTabHeader.Size = new System.Drawing.Size(101, 17);
		lblTabHeader.TabIndex = 664;
		lblTabHeader.Text = "Parent Folder";
		// 
		// BaseToolStrip
		// 
		BaseToolStrip.BackColor = System.Drawing.Color.White;
		BaseToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
		BaseToolStrip.ImageScalingSize = new System.Drawing.Size(20, 20);
		BaseToolStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
															btnClose
														});
		BaseToolStrip.Location = new System.Drawing.Point(0, 0);
		BaseToolStrip.Name = "BaseToolStrip";
		BaseToolStrip.Size = new System.Drawing.Size(1204, 47);
		BaseToolStrip.TabIndex = 723;
		BaseToolStrip.Text = "ToolStrip1";
		// 
		// btnClose
		// 
		btnClose.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
		btnClose.Image = (System.Drawing.Image)resources.GetObject("btnClose.Image");
		btnClose.ImageTransparentColor = System.Drawing.Color.Magenta;
		btnClose.Name = "btnClose";
		btnClose.Size = new System.Drawing.Size(49, 44);
		btnClose.Text = "Close";
		btnClose.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText;
		btnClose.Click += btnClose_Click;
		// 
		// appearance3
		// 
		appearance3.BackColor = System.Drawing.Color.FromArgb((byte)139, (byte)17, (byte)89);
		appearance3.BackColor2 = System.Drawing.Color.FromArgb((byte)95, (byte)0, (byte)56);
		appearance3.BackGradientStyle = Infragistics.Win.GradientStyle.GlassTop37;
		appearance3.BorderColor = System.Drawing.Color.White;
		appearance3.FontData.BoldAsString = "True";
		appearance3.ForeColor = System.Drawing.Color.White;
		Page5LeftTab.ActiveTabAppearance = appearance3;
		// 
		// appearance4
		// 
		appearance4.BackColor = System.Drawing.Color.FromArgb((byte)71, (byte)71, (byte)71);
		appearance4.BackColor2 = System.Drawing.Color.FromArgb((byte)113, (byte)113, (byte)113);
		appearance4.FontData.BoldAsString = "True";
		appearance4.FontData.SizeInPoints = 8F;
		appearance4.ForeColor = System.Drawing.Color.White;
		Page5LeftTab.Appearance = appearance4;
		// 
		// appearance5
		// 
		appearance5.BackColor = System.Drawing.Color.White;
		Page5LeftTab.ClientAreaAppearance = appearance5;
		Page5LeftTab.Location = new System.Drawing.Point(0, 0);
		Page5LeftTab.Name = "Page5LeftTab";
		Page5LeftTab.SharedControlsPage = UltraTabSharedControlsPage1;
		Page5LeftTab.TabIndex = 0;
		// 
		// UltraTabSharedControlsPage1
		// 
		UltraTabSharedControlsPage1.Location = new System.Drawing.Point(1, 20);
		UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1";
		UltraTabSharedControlsPage1.Size = new System.Drawing.Size(196, 77);
		// 
		// appearance6
		// 
		appearance6.BackColor = System.Drawing.Color.Transparent;
		appearance6.BackColor2 = System.Drawing.Color.Transparent;
		appearance6.BackGradientStyle = Infragistics.Win.GradientStyle.None;
		appearance6.BackHatchStyle = Infragistics.Win.BackHatchStyle.None;
		appearance6.BorderColor = System.Drawing.Color.Silver;
		appearance6.FontData.BoldAsString = "True";
		UltraTabControl1.ActiveTabAppearance = appearance6;
		// 
		// appearance7
		// 
		appearance7.BackColor = System.Drawing.Color.Transparent;
		appearance7.BackColor2 = System.Drawing.Color.Transparent;
		appearance7.BackGradientStyle = Infragistics.Win.GradientStyle.None;
		appearance7.BorderColor = System.Drawing.Color.White;
		appearance7.BorderColor2 = System.Drawing.Color.White;
		appearance7.ForeColor = System.Drawing.Color.FromArgb((byte)64, (byte)64, (byte)64);
		appearance7.TextHAlignAsString = "Left";
		UltraTabControl1.Appearance = appearance7;
		// 
		// appearance8
		// 
		appearance8.BackColor = System.Drawing.Color.White;
		appearance8.BackColor2 = System.Drawing.Color.White;
		appearance8.BorderColor = System.Drawing.Color.White;
		UltraTabControl1.ClientAreaAppearance = appearance8;
		UltraTabControl1.Controls.Add(UltraTabSharedControlsPage3);
		UltraTabControl1.Controls.Add(pageOptions);
		UltraTabControl1.Controls.Add(pageOffLine);
		UltraTabControl1.Dock = System.Windows.Forms.DockStyle.Top;
		UltraTabControl1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (System.Byte)0);
		// 
		// appearance9
		// 
		appearance9.BackColor = System.Drawing.Color.Transparent;
		appearance9.BackColor2 = System.Drawing.Color.Transparent;
		appearance9.BackGradientStyle = Infragistics.Win.GradientStyle.None;
		appearance9.BorderColor = System.Drawing.Color.Transparent;
		appearance9.BorderColor2 = System.Drawing.Color.Transparent;
		UltraTabControl1.HotTrackAppearance = appearance9;
		// 
		// appearance10
		// 
		appearance10.BackColor = System.Drawing.Color.Transparent;
		appearance10.BackColor2 = System.Drawing.Color.Transparent;
		appearance10.BackGradientStyle = Infragistics.Win.GradientStyle.None;
		UltraTabControl1.HotTrackCloseButtonAppearance = appearance10;
		UltraTabControl1.Location = new System.Drawing.Point(0, 105);
		UltraTabControl1.Name = "UltraTabControl1";
		// 
		// appearance11
		// 
		appearance11.BackColor = System.Drawing.Color.Transparent;
		appearance11.BackColor2 = System.Drawing.Color.Transparent;
		appearance11.BorderColor = System.Drawing.Color.Silver;
		UltraTabControl1.SelectedTabAppearance = appearance11;
		UltraTabControl1.SharedControlsPage = UltraTabSharedControlsPage3;
		UltraTabControl1.Size = new System.Drawing.Size(1204, 483);
		UltraTabControl1.SpaceAfterTabs = new Infragistics.Win.DefaultableInteger(0);
		UltraTabControl1.SpaceBeforeTabs = new Infragistics.Win.DefaultableInteger(0);
		// 
		// appearance12
		// 
		appearance12.BackColor = System.Drawing.Color.White;
		appearance12.BackColor2 = System.Drawing.Color.White;
		UltraTabControl1.TabHeaderAreaAppearance = appearance12;
		UltraTabControl1.TabIndex = 725;
		UltraTabControl1.TabOrientation = Infragistics.Win.UltraWinTabs.TabOrientation.LeftTop;
		// 
		// appearance13
		// 
		appearance13.BackColor = System.Drawing.Color.White;
		ultraTab.ActiveAppearance = appearance13;
		// 
		// appearance14
		// 
		appearance14.BackColor = System.Drawing.Color.White;
		appearance14.BackColor2 = System.Drawing.Color.White;
		ultraTab.Appearance = appearance14;
		// 
		// appearance15
		// 
		appearance15.BorderColor = System.Drawing.Color.Silver;
		ultraTab.ClientAreaAppearance = appearance15;
		ultraTab.TabPage = pageOptions;
		ultraTab.Text = "Page5 Options";
		// 
		// appearance16
		// 
		appearance16.BackColor = System.Drawing.Color.White;
		ultraTab2.ActiveAppearance = appearance16;
		// 
		// appearance17
		// 
		appearance17.BackColor = System.Drawing.Color.White;
		appearance17.BackColor2 = System.Drawing.Color.White;
		ultraTab2.Appearance = appearance17;
		// 
		// appearance18
		// 
		appearance18.BorderColor = System.Drawing.Color.Silver;
		ultraTab2.ClientAreaAppearance = appearance18;
		ultraTab2.TabPage = pageOffLine;
		ultraTab2.Text = "pageOffLine";
		// 
		// UltraTabControl1
		// 
		UltraTabControl1.Tabs.AddRange(new Infragistics.Win.UltraWinTabControl.UltraTab[] {
																	ultraTab,
																	ultraTab2
																	});
		UltraTabControl1.TextOrientation = Infragistics.Win.UltraWinTabs.TextOrientation.Horizontal;
		UltraTabControl1.ViewStyle = Infragistics.Win.UltraWinTabControl.ViewStyle.Office2007;
		// 
		// UltraTabSharedControlsPage3
		// 
		UltraTabSharedControlsPage3.Location = new System.Drawing.Point(-10000, -10000);
		UltraTabSharedControlsPage3.Name = "UltraTabSharedControlsPage3";
		UltraTabSharedControlsPage3.Size = new System.Drawing.Size(1132, 481);
		// 
		// ToolTip1
		// 
		ToolTip1.ForeColor = System.Drawing.Color.Black;
		// 
		// btnApply
		// 
		btnApply.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb((byte)230, (byte)230, (byte)230);
		btnApply.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb((byte)245, (byte)234, (byte)251);
		btnApply.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
		btnApply.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (System.Byte)0);
		btnApply.Location = new System.Drawing.Point(204, 78);
		btnApply.Name = "btnApply";
		btnApply.Size = new System.Drawing.Size(77, 30);
		btnApply.TabIndex = 706;
		btnApply.Text = "Save";
		ToolTip1.SetToolTip(btnApply, "Save Language");
		btnApply.UseVisualStyleBackColor = true;
		// 
		// btnAdd
		// 
		btnAdd.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb((byte)230, (byte)230, (byte)230);
		btnAdd.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb((byte)245, (byte)234, (byte)251);
		btnAdd.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
		btnAdd.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (System.Byte)0);
		btnAdd.Location = new System.Drawing.Point(314, 111);
		btnAdd.Name = "btnAdd";
		btnAdd.Size = new System.Drawing.Size(73, 26);
		btnAdd.TabIndex = 702;
		btnAdd.Text = "Save";
		ToolTip1.SetToolTip(btnAdd, "Save Folder");
		btnAdd.UseVisualStyleBackColor = true;
		// 
		// btnPurchaseClear
		// 
		btnPurchaseClear.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb((byte)230, (byte)230, (byte)230);
		btnPurchaseClear.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb((byte)245, (byte)234, (byte)251);
		btnPurchaseClear.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
		btnPurchaseClear.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (System.Byte)0);
		btnPurchaseClear.Location = new System.Drawing.Point(234, 111);
		btnPurchaseClear.Name = "btnClear";
		btnPurchaseClear.Size = new System.Drawing.Size(73, 26);
		btnPurchaseClear.TabIndex = 4;
		btnPurchaseClear.Text = "Default";
		ToolTip1.SetToolTip(btnPurchaseClear, "Set to default");
		btnPurchaseClear.UseVisualStyleBackColor = true;
		// 
		// btnPurchaseBrowse
		// 
		btnPurchaseBrowse.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb((byte)230, (byte)230, (byte)230);
		btnPurchaseBrowse.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb((byte)245, (byte)234, (byte)251);
		btnPurchaseBrowse.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
		btnPurchaseBrowse.Location = new System.Drawing.Point(557, 66);
		btnPurchaseBrowse.Name = "btnBrowse";
		btnPurchaseBrowse.Size = new System.Drawing.Size(41, 23);
		btnPurchaseBrowse.TabIndex = 2;
		btnPurchaseBrowse.Text = "...";
		ToolTip1.SetToolTip(btnPurchaseBrowse, "Browse");
		btnPurchaseBrowse.UseVisualStyleBackColor = true;
		// 
		// txtPurchaseFolderPath
		// 
		txtPurchaseFolderPath.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (System.Byte)0);
		txtPurchaseFolderPath.Location = new System.Drawing.Point(233, 66);
		txtPurchaseFolderPath.Name = "txtFolderPath";
		txtPurchaseFolderPath.Size = new System.Drawing.Size(320, 24);
		txtPurchaseFolderPath.TabIndex = 1;
		ToolTip1.SetToolTip(txtPurchaseFolderPath, "Input Box");
		// 
		// UltraTabPageControl1
		// 
		UltraTabPageControl1.Location = new System.Drawing.Point(-10000, -10000);
		UltraTabPageControl1.Name = "UltraTabPageControl1";
		UltraTabPageControl1.Size = new System.Drawing.Size(1088, 481);
		// 
		// UltraTabSharedControlsPage4
		// 
		UltraTabSharedControlsPage4.Location = new System.Drawing.Point(81, 1);
		UltraTabSharedControlsPage4.Name = "UltraTabSharedControlsPage4";
		UltraTabSharedControlsPage4.Size = new System.Drawing.Size(1088, 481);
		// 
		// pgLanguage
		// 
		pgLanguage.Controls.Add(cmbLanguage);
		pgLanguage.Controls.Add(btnApply);
		pgLanguage.Controls.Add(Label2);
		pgLanguage.Location = new System.Drawing.Point(81, 1);
		pgLanguage.Name = "pgLanguage";
		pgLanguage.Size = new System.Drawing.Size(1088, 481);
		// 
		// cmbLanguage
		// 
		cmbLanguage.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (System.Byte)0);
		cmbLanguage.FormattingEnabled = true;
		cmbLanguage.Location = new System.Drawing.Point(203, 45);
		cmbLanguage.Name = "cmbLanguage";
		cmbLanguage.Size = new System.Drawing.Size(241, 25);
		cmbLanguage.TabIndex = 707;
		// 
		// Label2
		// 
		Label2.AutoSize = true;
		Label2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (System.Byte)0);
		Label2.Location = new System.Drawing.Point(126, 49);
		Label2.Name = "Label2";
		Label2.Size = new System.Drawing.Size(71, 17);
		Label2.TabIndex = 703;
		Label2.Text = "Language";
		// 
		// pgPurchase
		// 
		pgPurchase.Controls.Add(btnAdd);
		pgPurchase.Controls.Add(btnPurchaseClear);
		pgPurchase.Controls.Add(btnPurchaseBrowse);
		pgPurchase.Controls.Add(txtPurchaseFolderPath);
		pgPurchase.Controls.Add(lblPurchaseFolderPath);
		pgPurchase.Location = new System.Drawing.Point(81, 1);
		pgPurchase.Name = "pgPurchase";
		pgPurchase.Size = new System.Drawing.Size(1088, 481);
		// 
		// lblPurchaseFolderPath
		// 
		lblPurchaseFolderPath.AutoSize = true;
		lblPurchaseFolderPath.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (System.Byte)0);
		lblPurchaseFolderPath.Location = new System.Drawing.Point(137, 69);
		lblPurchaseFolderPath.Name = "Label3";
		lblPurchaseFolderPath.Size = new System.Drawing.Size(95, 17);
		lblPurchaseFolderPath.TabIndex = 0;
		lblPurchaseFolderPath.Text = "Folder Path :";
		// 
		// pgHelp
		// 
		pgHelp.Controls.Add(btnFB);
		pgHelp.Controls.Add(btnYT);
		pgHelp.Controls.Add(PictureBox1);
		pgHelp.Location = new System.Drawing.Point(-10000, -10000);
		pgHelp.Name = "pgHelp";
		pgHelp.Size = new System.Drawing.Size(1088, 481);
		// 
		// btnFB
		// 
		btnFB.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb((byte)230, (byte)230, (byte)230);
		btnFB.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb((byte)245, (byte)234, (byte)251);
		btnFB.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
		btnFB.Location = new System.Drawing.Point(383, 96);
		btnFB.Name = "btnFB";
		btnFB.Size = new System.Drawing.Size(36, 26);
		btnFB.TabIndex = 703;
		btnFB.Text = "FB";
		btnFB.UseVisualStyleBackColor = true;
		// 
		// btnYT
		// 
		btnYT.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb((byte)230, (byte)230, (byte)230);
		btnYT.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb((byte)245, (byte)234, (byte)251);
		btnYT.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
		btnYT.Location = new System.Drawing.Point(383, 65);
		btnYT.Name = "btnYT";
		btnYT.Size = new System.Drawing.Size(36, 26);
		btnYT.TabIndex = 702;
		btnYT.Text = "YT";
		btnYT.UseVisualStyleBackColor = true;
		// 
		// PictureBox1
		// 
		PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
		PictureBox1.Image = (System.Drawing.Image)solraDex.Properties.Resources.PictureBox1_Image;
		PictureBox1.ImageLocation = "";
		PictureBox1.Location = new System.Drawing.Point(157, 65);
		PictureBox1.Name = "PictureBox1";
		PictureBox1.Size = new System.Drawing.Size(220, 220);
		PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage;
		PictureBox1.TabIndex = 700;
		PictureBox1.TabStop = false;
		// 
		// frmControlPanel
		// 
		AutoScaleMode = System.Windows.Forms.AutoScaleMode.None;
		AutoScroll = true;
		BackColor = System.Drawing.Color.White;
		ClientSize = new System.Drawing.Size(1225, 578);
		Controls.Add(UltraTabControl1);
		Controls.Add(BaseStandardButtonPanel);
		Controls.Add(BaseToolStrip);
		Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (System.Byte)0);
		ForeColor = System.Drawing.Color.Black;
		Icon = (System.Drawing.Icon)resources.GetObject("$this.Icon");
		Name = "frmControlPanel";
		Text = "Parent Folder";
		WindowState = System.Windows.Forms.FormWindowState.Maximized;
		Load += frmControlPanel_Load;
		pageOptions.ResumeLayout(false);
		pageOptions.PerformLayout();
		pageOffLine.ResumeLayout(false);
		pageOffLine.PerformLayout();
		((System.ComponentModel.ISupportInitialize)BaseStandardButtonPanel).EndInit();
		BaseStandardButtonPanel.ResumeLayout(false);
		BaseStandardButtonPanel.PerformLayout();
		((System.ComponentModel.ISupportInitialize)lblCaptionImage).EndInit();
		BaseToolStrip.ResumeLayout(false);
		BaseToolStrip.PerformLayout();
		((System.ComponentModel.ISupportInitialize)Page5LeftTab).EndInit();
		((System.ComponentModel.ISupportInitialize)UltraTabControl1).EndInit();
		pgLanguage.ResumeLayout(false);
		pgLanguage.PerformLayout();
		pgPurchase.ResumeLayout(false);
		pgPurchase.PerformLayout();
		pgHelp.ResumeLayout(false);
		((System.ComponentModel.ISupportInitialize)PictureBox1).EndInit();
		ResumeLayout(false);
		PerformLayout();
	}

	/// <summary>
	/// Closing the form raises FormClosing, which is where the shared form reference is cleared.
	/// </summary>
	private void btnClose_Click(System.Object sender, System.EventArgs e)
	{
		try
		{
			Close();
		}
		catch (Exception ex)
		{
			ProjectData.SetProjectError(ex);
			Interaction.MsgBox(ex.Message, Microsoft.VisualBasic.MsgBoxStyle.Critical, "IRRPOS");
			ProjectData.ClearProjectError();
		}
	}
	/// <summary>
	/// Nulls the shared reference to this form on every close, so it no longer points at a closed
	/// window.
	/// </summary>
	private void frmControlPanel_FormClosing(System.Object sender, System.Windows.Forms.FormClosingEventArgs e)
	{
		try
		{
			AppConfig.SessionHolder.ControlPanelForm = null;
		}
		catch (Exception ex)
		{
			ProjectData.SetProjectError(ex);
			Interaction.MsgBox(ex.Message, Microsoft.VisualBasic.MsgBoxStyle.Critical, "IRRPOS");
			ProjectData.ClearProjectError();
		}
	}

	private void frmControlPanel_Load(System.Object sender, System.EventArgs e)
	{
		try
		{
			LoadSettings();
		}
		catch (Exception ex)
		{
			ProjectData.SetProjectError(ex);
			Interaction.MsgBox(ex.Message, Microsoft.VisualBasic.MsgBoxStyle.Critical, "IRRPOS");
			ProjectData.ClearProjectError();
		}
	}
	/// <summary>
	/// Single quotes are doubled before the text is put into the SQL literal, so C:\it's becomes
	/// 'C:\it''s'. Only row CPId=3 is updated, and SetBackupFolder receives the raw text. The
	/// success message shows only if both calls finish without throwing.
	/// </summary>
	private void SaveParentFolder()
	{
		try
		{
			string strParentFolderSaveLocation = txtFolderPath.Text;
			clsDataStore.Access.UpdateStatement("UPDATE ControlPanel SET ParentFolder = '" + strParentFolderSaveLocation.Replace("'", "''") + "' WHERE CPId=3");
			AppShell.AppStartup2.SetBackupFolder(strParentFolderSaveLocation);
			Interaction.MsgBox("Data Saved successfully.", Microsoft.VisualBasic.MsgBoxStyle.Information, "IRRPOS");
		}
		catch (Exception ex)
		{
			ProjectData.SetProjectError(ex);
			Interaction.MsgBox(ex.Message, Microsoft.VisualBasic.MsgBoxStyle.Critical, "IRRPOS");
			ProjectData.ClearProjectError();
		}
	}
	/// <summary>
	/// Quotes are doubled as in SaveParentFolder. The UPDATE has no WHERE clause, so the password
	/// is written to every row of ControlPanel.
	/// </summary>
	private void SaveBackupPassword()
	{
		try
		{
			string strBackupPassword = txtBackupPassword.Text;
			clsDataStore.Access.UpdateStatement("UPDATE ControlPanel SET BackupPassword = '" + strBackupPassword.Replace("'", "''") + "'");
			Interaction.MsgBox("Data Saved successfully.", Microsoft.VisualBasic.MsgBoxStyle.Information, "IRRPOS");
		}
		catch (Exception ex)
		{
			ProjectData.SetProjectError(ex);
			Interaction.MsgBox(ex.Message, Microsoft.VisualBasic.MsgBoxStyle.Critical, "IRRPOS");
			ProjectData.ClearProjectError();
		}
	}

	/// <summary>
	/// Loads the folder first, then the password. Each loader catches its own errors, so a failure
	/// in the first still lets the second run.
	/// </summary>
	private void LoadSettings()
	{
		try
		{
			LoadParentFolder();
			LoadBackupPassword();
		}
		catch (Exception ex)
		{
			ProjectData.SetProjectError(ex);
			Interaction.MsgBox(ex.Message, Microsoft.VisualBasic.MsgBoxStyle.Critical, "IRRPOS");
			ProjectData.ClearProjectError();
		}
	}
	/// <summary>
	/// Reads BackupPassword from ControlPanel with no row filter and puts it in the masked text
	/// box.
	/// </summary>
	private void LoadBackupPassword()
	{
		try
		{
			string strPassword = Conversions.ToString(clsDataStore.Access.GetSingleValue("SELECT BackupPassword FROM ControlPanel"));
			txtBackupPassword.Text = Conversions.ToString(Interaction.IIf(Information.IsDBNull(strPassword), "", strPassword));
		}
		catch (Exception ex)
		{
			ProjectData.SetProjectError(ex);
			Interaction.MsgBox(ex.Message, Microsoft.VisualBasic.MsgBoxStyle.Critical, "IRRPOS");
			ProjectData.ClearProjectError();
		}
	}
	/// <summary>
	/// Reads ParentFolder from row CPId=3, the same row that SaveParentFolder writes.
	/// </summary>
	private void LoadParentFolder()
	{
		try
		{
			string strParentFolder = Conversions.ToString(clsDataStore.Access.GetSingleValue("SELECT " + ClsFieldParser.FieldIsNull("ParentFolder", "") + " AS ParentFolder FROM ControlPanel WHERE CPId=3"));
			txtFolderPath.Text = Conversions.ToString(Interaction.IIf(Information.IsDBNull(strParentFolder), "", strParentFolder));
		}
		catch (Exception ex)
		{
			ProjectData.SetProjectError(ex);
			Interaction.MsgBox(ex.Message, Microsoft.VisualBasic.MsgBoxStyle.Critical, "IRRPOS");
			ProjectData.ClearProjectError();
		}
	}
	/// <summary>
	/// Runs the three checks only when the typed folder exists. The helpers catch their own
	/// exceptions, so blnSuccess is true whenever the folder exists, and any helper failure appears
	/// as its own message box before the success message.
	/// </summary>
	private void btnClear_Click(System.Object sender, System.EventArgs e)
	{
		try
		{
			bool blnSuccess;
			string strMsg;
			if (System.IO.Directory.Exists(txtFolderPath.Text))
			{
				CreateRootFolder(txtFolderPath.Text);
				TestFolderWrite();
				DeleteRootFolder(txtFolderPath.Text);
				blnSuccess = true;
				strMsg = "Folder Structure Has Been Created Successfully.<br>You Can Restart The App To See The Changes.";
			}
			else
			{
				blnSuccess = false;
				strMsg = "No such Folder exists.<br>Please Set Parent Folder Settings, To Default Path After That Only Click On Default Button To Work.";
			}
			if (blnSuccess)
			{
				Interaction.MsgBox(strMsg, MsgBoxStyle.Information, "IRRPOS");
			}
			else
			{
				Interaction.MsgBox(strMsg, MsgBoxStyle.Critical, "IRRPOS");
			}
		}
		catch (Exception ex)
		{
			ProjectData.SetProjectError(ex);
			Interaction.MsgBox(ex.Message, MsgBoxStyle.Critical, "IRRPOS");
			ProjectData.ClearProjectError();
		}
	}
	/// <summary>
	/// Appends "\ROOT_FOLDER" to the given path, so "D:\Data" becomes "D:\Data\ROOT_FOLDER". The
	/// folder is created only if it is absent.
	/// </summary>
	private void CreateRootFolder(string p_strFolderPath)
	{
		try
		{
			p_strFolderPath = p_strFolderPath + "\\ROOT_FOLDER";
			if (!System.IO.Directory.Exists(p_strFolderPath))
			{
				System.IO.Directory.CreateDirectory(p_strFolderPath);
			}
		}
		catch (Exception ex)
		{
			ProjectData.SetProjectError(ex);
			Interaction.MsgBox(ex.Message, MsgBoxStyle.Critical, "IRRPOS");
			ProjectData.ClearProjectError();
		}
	}
	/// <summary>
	/// Builds the same ROOT_FOLDER path as CreateRootFolder. Directory.Delete without the recursive
	/// flag throws if the folder holds anything, and that error is shown here rather than raised.
	/// </summary>
	private void DeleteRootFolder(string p_strFolderPath)
	{
		try
		{
			p_strFolderPath = p_strFolderPath + "\\ROOT_FOLDER";
			if (System.IO.Directory.Exists(p_strFolderPath))
			{
				System.IO.Directory.Delete(p_strFolderPath);
			}
		}
		catch (Exception ex)
		{
			ProjectData.SetProjectError(ex);
			Interaction.MsgBox(ex.Message, MsgBoxStyle.Critical, "IRRPOS");
			ProjectData.ClearProjectError();
		}
	}
	/// <summary>
	/// The test file goes in the chosen folder itself, not in ROOT_FOLDER. It is written, read back
	/// by VerifyFolderWrite, then deleted, so a successful run leaves no file behind.
	/// </summary>
	private void TestFolderWrite()
	{
		try
		{
			string strFileName = txtFolderPath.Text + "\\IRRSPOS.txt";
			if (Operators.CompareString(strFileName, "", false) != 0)
			{
				// The true argument opens the file in append mode. If an earlier run left the file
				// behind, the new line goes after the old ones, while VerifyFolderWrite checks
				// only the first line.
				var writer = new System.IO.StreamWriter(strFileName, true);
				writer.WriteLine("Folder Write Test Successfull.");
				writer.Close();
				VerifyFolderWrite();
				System.IO.File.Delete(strFileName);
			}
		}
		catch (Exception ex)
		{
			ProjectData.SetProjectError(ex);
			Interaction.MsgBox(ex.Message, MsgBoxStyle.Critical, "IRRPOS");
			ProjectData.ClearProjectError();
		}
	}
	/// <summary>
	/// Reopens the file written by TestFolderWrite and compares its first line with the exact text
	/// written there. The false argument makes this a case-sensitive binary comparison.
	/// </summary>
	private void VerifyFolderWrite()
	{
		try
		{
			System.IO.StreamReader objTextReader;
			objTextReader = System.IO.File.OpenText(txtFolderPath.Text + "\\IRRSPOS.txt");
			if (Operators.CompareString(objTextReader.ReadLine(), "Folder Write Test Successfull.", false) == 0)
			{
				objTextReader.Dispose();
			}
			else
			{
				objTextReader.Dispose();
				Interaction.MsgBox("You Do Not Have Write Access to this Folder.<br>Folder Write Access Is Required To Update The Software.<br>Please Ask Your Service Provider To Assign you Write Access to this Folder.", MsgBoxStyle.Critical, "IRRPOS");
			}
		}
		catch (Exception ex)
		{
			ProjectData.SetProjectError(ex);
			Interaction.MsgBox(ex.Message, MsgBoxStyle.Critical, "IRRPOS");
			ProjectData.ClearProjectError();
		}
	}
	/// <summary>
	/// Reloads right after saving so the text box shows the stored value.
	/// </summary>
	private void btnSave_Click(System.Object sender, System.EventArgs e)
	{
		try
		{
			SaveParentFolder();
			LoadParentFolder();
		}
		catch (Exception ex)
		{
			ProjectData.SetProjectError(ex);
			Interaction.MsgBox(ex.Message, MsgBoxStyle.Critical, "IRRPOS");
			ProjectData.ClearProjectError();
		}
	}

	/// <summary>
	/// A new dialog starts with an empty SelectedPath, so cancelling without choosing a folder
	/// leaves the text box unchanged. This handler has no try block, so any error from the dialog
	/// is not caught here.
	/// </summary>
	private void btnBrowse_Click(System.Object sender, System.EventArgs e)
	{
		var fd = new System.Windows.Forms.FolderBrowserDialog();
		fd.ShowDialog();
		if (Operators.CompareString(fd.SelectedPath, "", false) != 0)
		{
			txtFolderPath.Text = fd.SelectedPath;
		}
	}

	/// <summary>
	/// Saves and then reloads, so the box shows the password as stored.
	/// </summary>
	private void btnSavePassword_Click(System.Object sender, System.EventArgs e)
	{
		try
		{
			SaveBackupPassword();
			LoadBackupPassword();
		}
		catch (Exception ex)
		{
			ProjectData.SetProjectError(ex);
			Interaction.MsgBox(ex.Message, MsgBoxStyle.Critical, "IRRPOS");
			ProjectData.ClearProjectError();
		}
	}
	private void UltraTabControl1_SelectedTabChanged(System.Object sender, Infragistics.Win.UltraWinTabControl.SelectedTabChangedEventArgs e)
	{
	}
	private void BaseToolStrip_ItemClicked(System.Object sender, System.Windows.Forms.ToolStripItemClickedEventArgs e)
	{
	}
}
