/*
 * Shows the license held in the shared AppStartup2.LicenseInfo object and lets the user register,
 * apply an update, surrender or restore the key, or check server connections. On load the product
 * fields are filled, then DisplayCurrentLicense either fills the form and switches to update mode
 * through localDBLoad and UpdateMode, or leaves it in register mode. Registering runs
 * CheckEntriesForUserCompletion, then CheckRegisterOnlineControl, which stores its verification
 * result in rotpResult for Register to consume, so verification must come first. State is shared
 * through static AppStartup2 and ReportHelpers members, and AppConfig.SessionHolder.RegisterForm
 * is cleared when the form closes.
 */
using System; 
using System.Collections; 
using System.Collections.Generic; 
using Microsoft.VisualBasic; 
using System.Windows.Forms; 
using System.Drawing; 
#pragma warning disable 108
#pragma warning disable 114
#pragma warning disable 162 
#pragma warning disable 219 
#pragma warning disable 414 
using static Microsoft.VisualBasic.Conversion;
using static Microsoft.VisualBasic.DateAndTime;
using static Microsoft.VisualBasic.Interaction;
using static Microsoft.VisualBasic.Financial;
using static Microsoft.VisualBasic.FileSystem;
using static Microsoft.VisualBasic.Information;
using static Microsoft.VisualBasic.Strings;
using Microsoft.VisualBasic.CompilerServices;
using AppShell;
using ReportDates;
namespace solraDex
{
	
	/// <summary>
	/// Controls are built in InitializeComponent, and most event handlers are wired there; the
	/// constructor adds the closing and load handlers.
	/// </summary>
	[global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
	public class frmRegister : Form
	{
		
		public frmRegister()
		{
			FormClosing += new FormClosingEventHandler(this.frmRegister_FormClosing);
			Load += new EventHandler(this.frmRegister_Load);
			// Stays 0 until CheckRegisterOnlineControl stores a verification result in it.
			rotpResult = 0L;
			InitializeComponent();
		}
		
		/// <summary>
		/// Designer dispose pattern: components owns errProvider and ToolTip1, which were created
		/// with it as their container.
		/// </summary>
		[global::System.Diagnostics.DebuggerNonUserCode()]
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
				// Runs in finally, so the form is disposed even if disposing the container throws.
				base.Dispose(disposing);
			}
		}
		
		// Notice: The procedure is modified by IDE.
		// Warning: Do not modify the procedure manually, or else the content will be lost.
		[global::System.Diagnostics.DebuggerStepThrough()]
		private void InitializeComponent()
		{
			this.components = new global::System.ComponentModel.Container();
			var resources = new global::System.ComponentModel.ComponentResourceManager(typeof(frmRegister));
			var groupBox1Appearance = new Infragistics.Win.Appearance();
			var ultraGroupBox1Appearance = new Infragistics.Win.Appearance();
			this.Label1 = new Label();
			this.t_productname = new TextBox();
			this.t_productedition = new TextBox();
			this.Label2 = new Label();
			this.t_version = new TextBox();
			this.Label3 = new Label();
			this.Label4 = new Label();
			this.ComboBox1 = new ComboBox();
			this.Label5 = new Label();
			this.t_users = new TextBox();
			this.Label6 = new Label();
			this.t_expiry = new TextBox();
			this.t_notes = new TextBox();
			this.Label7 = new Label();
			this.t_website = new TextBox();
			this.Label8 = new Label();
			this.t_email = new TextBox();
			this.Label9 = new Label();
			this.t_mobile = new TextBox();
			this.Label10 = new Label();
			this.t_phone = new TextBox();
			this.Label11 = new Label();
			this.t_address = new TextBox();
			this.Label12 = new Label();
			this.t_customer = new TextBox();
			this.Label13 = new Label();
			this.t_cusid = new TextBox();
			this.Label14 = new Label();
			this.rr_User = new RadioButton();
			this.rr_Master = new RadioButton();
			this.Label15 = new Label();
			this.t_oldproduct = new TextBox();
			this.Label16 = new Label();
			this.CommandButton2 = new Button();
			this.CommandButton3 = new Button();
			this.t_contact = new TextBox();
			this.Label17 = new Label();
			this.Label19 = new Label();
			this.Label20 = new Label();
			this.t_status = new TextBox();
			this.cmdUpdateIt = new Button();
			this.Label21 = new Label();
			this.errProvider = new ErrorProvider(components);
			this.t_custkey = new TextBox();
			this.ToolTip1 = new ToolTip(components);
			this.ToolStrip1 = new ToolStrip();
			this.btnNew = new ToolStripButton();
			this.ToolStripSeparator1 = new ToolStripSeparator();
			this.btnSave = new ToolStripButton();
			this.tsbtnSeparator1 = new ToolStripSeparator();
			this.btnImportExport = new ToolStripDropDownButton();
			this.tMenuSurrenderProc = new ToolStripMenuItem();
			this.tMenuChooseFileKey = new ToolStripMenuItem();
			this.btnDropDownReport = new ToolStripDropDownButton();
			this.btnLinkLabel = new ToolStripLabel();
			this.btnExit = new ToolStripButton();
			this.ugHeader = new Infragistics.Win.Misc.UltraGroupBox();
			this.pictureBox1 = new PictureBox();
			this.Label23 = new Label();
			this.btnNext = new Button();
			this.Label24 = new Label();
			this.Label22 = new Label();
			this.Label18 = new Label();
			this.t_CustomCliKey = new TextBox();
			this.Label25 = new Label();
			this.canuse = new CheckBox();
			((System.ComponentModel.ISupportInitialize)this.errProvider).BeginInit();
			this.ToolStrip1.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)this.ugHeader).BeginInit();
			this.ugHeader.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)this.pictureBox1).BeginInit();
			this.SuspendLayout();
			this.Label1.AutoSize = true;
			this.Label1.Location = new Point(454, 172);
			this.Label1.Name = "g6wh3py6amMWfzYl3Jx/Nw==";
			this.Label1.Size = new Size(92, 16);
			this.Label1.TabIndex = 0;
			this.Label1.Text = "uqkqZC9BZQAU1ArgShYnaFCtBkk0hSxR3n7a/6UNcas=";
			this.t_productname.BackColor = Color.White;
			this.t_productname.ForeColor = Color.Black;
			this.t_productname.Location = new Point(558, 169);
			this.t_productname.Name = "hS1mCZpNlhk15lj/Wv7apg==";
			this.t_productname.ReadOnly = true;
			this.t_productname.Size = new Size(224, 23);
			this.t_productname.TabIndex = 11;
			this.t_productname.Text = "";
			this.t_productedition.BackColor = Color.White;
			this.t_productedition.ForeColor = Color.Black;
			this.t_productedition.Location = new Point(558, 197);
			this.t_productedition.Name = "8wHNX35w2EqeoAnntPEKZA==";
			this.t_productedition.ReadOnly = true;
			this.t_productedition.Size = new Size(224, 23);
			this.t_productedition.TabIndex = 12;
			this.t_productedition.Text = "S7vt/LTt2gsWLeFVeePK9w==";
			this.Label2.AutoSize = true;
			this.Label2.Location = new Point(454, 200);
			this.Label2.Name = "OwO8LUGJFrMxOs4hH0a7mA==";
			this.Label2.Size = new Size(50, 16);
			this.Label2.TabIndex = 2;
			this.Label2.Text = "oc0Rdh16XCogx/zcu7bP6w==";
			this.t_version.BackColor = Color.White;
			this.t_version.ForeColor = Color.Black;
			this.t_version.Location = new Point(558, 225);
			this.t_version.Name = "ECuLwxPlT3Z8d67Bv7FQ6w==";
			this.t_version.ReadOnly = true;
			this.t_version.Size = new Size(224, 23);
			this.t_version.TabIndex = 13;
			this.Label3.AutoSize = true;
			this.Label3.Location = new Point(454, 228);
			this.Label3.Name = "7xjsnpJPEFfIsKwVo8szoA==";
			this.Label3.Size = new Size(55, 16);
			this.Label3.TabIndex = 4;
			this.Label3.Text = "3jgTpjXtgz0XAeOeBIamdg==";
			this.Label4.AutoSize = true;
			this.Label4.Location = new Point(454, 259);
			this.Label4.Name = "ZAbsl9VkctguQ1cWprs4sg==";
			this.Label4.Size = new Size(82, 16);
			this.Label4.TabIndex = 6;
			this.Label4.Text = "7APVfNEWmFIwwGxmbUlhNw==";
			this.ComboBox1.BackColor = Color.White;
			this.ComboBox1.DropDownStyle = ComboBoxStyle.DropDownList;
			this.ComboBox1.ForeColor = Color.Black;
			this.ComboBox1.FormattingEnabled = true;
			this.ComboBox1.Items.AddRange(new object[] {"L3qKHtnnot4DqyM0bQEA6Q==","o2fPapOuZuhNm8LYgCpHYQ==","fYqUu5eQCH7HBbwP713uOQ=="});
			this.ComboBox1.Location = new Point(558, 255);
			this.ComboBox1.Name = "/lV3egif4r6ulfAwxIoGAQ==";
			this.ComboBox1.Size = new Size(224, 24);
			this.ComboBox1.TabIndex = 14;
			this.Label5.AutoSize = true;
			this.Label5.Location = new Point(454, 290);
			this.Label5.Name = "njGRV4J1flSbT00oiioGoQ==";
			this.Label5.Size = new Size(98, 16);
			this.Label5.TabIndex = 8;
			this.Label5.Text = "qbaIU3eeD8F7nM5eEj2fBC0BBIs7f7Z9QYrw6PsdHRg=";
			this.t_users.BackColor = Color.White;
			this.t_users.ForeColor = Color.Black;
			this.t_users.Location = new Point(558, 287);
			this.t_users.MaxLength = 5;
			this.t_users.Name = "MIQjHY6yhOyyy/njVWLzdw==";
			this.t_users.Size = new Size(224, 23);
			this.t_users.TabIndex = 15;
			this.t_users.Text = "Ew==";
			this.Label6.AutoSize = true;
			this.Label6.Location = new Point(454, 320);
			this.Label6.Name = "HJcmKkU/VHsXhjhp+sqR7Q==";
			this.Label6.Size = new Size(72, 16);
			this.Label6.TabIndex = 10;
			this.Label6.Text = "bLVE5AKySpnAsvUwXovfiA==";
			this.t_expiry.BackColor = Color.White;
			this.t_expiry.ForeColor = Color.Black;
			this.t_expiry.Location = new Point(558, 317);
			this.t_expiry.Name = "LcxM6vCtGLMFqzU8OIE9Rg==";
			this.t_expiry.ReadOnly = true;
			this.t_expiry.Size = new Size(224, 23);
			this.t_expiry.TabIndex = 16;
			this.t_notes.BackColor = Color.White;
			this.t_notes.Font = new Font("tTbwU7vC94ZnNbmEM7uBzw==", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
			this.t_notes.ForeColor = Color.Black;
			this.t_notes.Location = new Point(156, 484);
			this.t_notes.MaxLength = 255;
			this.t_notes.Multiline = true;
			this.t_notes.Name = "PATC7/ibQz88wDcj+KzwUg==";
			this.t_notes.ScrollBars = ScrollBars.Both;
			this.t_notes.Size = new Size(226, 78);
			this.t_notes.TabIndex = 10;
			this.Label7.AutoSize = true;
			this.Label7.Font = new Font("tTbwU7vC94ZnNbmEM7uBzw==", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
			this.Label7.Location = new Point(42, 487);
			this.Label7.Name = "IAxQzPSph3pH6kiqqNn+WQ==";
			this.Label7.Size = new Size(40, 16);
			this.Label7.TabIndex = 24;
			this.Label7.Text = "R4w03b4p8bfxe8i6JONZiQ==";
			this.t_website.BackColor = Color.White;
			this.t_website.Font = new Font("tTbwU7vC94ZnNbmEM7uBzw==", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
			this.t_website.ForeColor = Color.Black;
			this.t_website.Location = new Point(156, 403);
			this.t_website.MaxLength = 255;
			this.t_website.Name = "SBxiXD8vQmcn4WnRYCK2tA==";
			this.t_website.Size = new Size(224, 23);
			this.t_website.TabIndex = 6;
			this.Label8.AutoSize = true;
			this.Label8.Font = new Font("tTbwU7vC94ZnNbmEM7uBzw==", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
			this.Label8.Location = new Point(42, 406);
			this.Label8.Name = "V+OKMn1ral9nbLIqbzkJfA==";
			this.Label8.Size = new Size(54, 16);
			this.Label8.TabIndex = 36;
			this.Label8.Text = "RlrtmLRka1/BNkuujINjRQ==";
			this.t_email.BackColor = Color.White;
			this.t_email.Font = new Font("tTbwU7vC94ZnNbmEM7uBzw==", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
			this.t_email.ForeColor = Color.Black;
			this.t_email.Location = new Point(156, 373);
			this.t_email.MaxLength = 255;
			this.t_email.Name = "V7eMuEjJgWCAAPChP/YDzA==";
			this.t_email.Size = new Size(224, 23);
			this.t_email.TabIndex = 5;
			this.Label9.AutoSize = true;
			this.Label9.Font = new Font("tTbwU7vC94ZnNbmEM7uBzw==", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
			this.Label9.Location = new Point(42, 376);
			this.Label9.Name = "gIrPdhvOQIdv4WJaIfGUdg==";
			this.Label9.Size = new Size(51, 16);
			this.Label9.TabIndex = 34;
			this.Label9.Text = "uLlKuPuXA4RAs0idRfu2bw==";
			this.t_mobile.BackColor = Color.White;
			this.t_mobile.Font = new Font("tTbwU7vC94ZnNbmEM7uBzw==", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
			this.t_mobile.ForeColor = Color.Black;
			this.t_mobile.Location = new Point(156, 343);
			this.t_mobile.MaxLength = 255;
			this.t_mobile.Name = "zDquen0rpHNTNXN90NTNLA==";
			this.t_mobile.Size = new Size(224, 23);
			this.t_mobile.TabIndex = 4;
			this.Label10.AutoSize = true;
			this.Label10.Font = new Font("tTbwU7vC94ZnNbmEM7uBzw==", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
			this.Label10.Location = new Point(42, 346);
			this.Label10.Name = "cPKF+Hi26aRLqdF/6AQkPg==";
			this.Label10.Size = new Size(45, 16);
			this.Label10.TabIndex = 32;
			this.Label10.Text = "GCt+Q08udsCdJ21MDKwKRQ==";
			this.t_phone.BackColor = Color.White;
			this.t_phone.Font = new Font("tTbwU7vC94ZnNbmEM7uBzw==", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
			this.t_phone.ForeColor = Color.Black;
			this.t_phone.Location = new Point(156, 313);
			this.t_phone.MaxLength = 255;
			this.t_phone.Name = "pPiCiHSrPGqIrQLUR/Ek0g==";
			this.t_phone.Size = new Size(224, 23);
			this.t_phone.TabIndex = 3;
			this.Label11.AutoSize = true;
			this.Label11.Font = new Font("tTbwU7vC94ZnNbmEM7uBzw==", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
			this.Label11.Location = new Point(42, 316);
			this.Label11.Name = "dqEcItRa+siYYd5OlqjD2g==";
			this.Label11.Size = new Size(80, 16);
			this.Label11.TabIndex = 30;
			this.Label11.Text = "C8GlGkXaJuxMqmchSAHDcwBwOmKSEHTNzhRmBVDBvz4=";
			this.t_address.BackColor = Color.White;
			this.t_address.Font = new Font("tTbwU7vC94ZnNbmEM7uBzw==", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
			this.t_address.ForeColor = Color.Black;
			this.t_address.Location = new Point(156, 226);
			this.t_address.MaxLength = 255;
			this.t_address.Multiline = true;
			this.t_address.Name = "ZcYVIKEumK2i4p/4Xom5sQ==";
			this.t_address.ScrollBars = ScrollBars.Both;
			this.t_address.Size = new Size(224, 78);
			this.t_address.TabIndex = 2;
			this.Label12.AutoSize = true;
			this.Label12.Font = new Font("tTbwU7vC94ZnNbmEM7uBzw==", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
			this.Label12.Location = new Point(42, 229);
			this.Label12.Name = "9A1+lKxCwEXUpjReX6BEKw==";
			this.Label12.Size = new Size(66, 16);
			this.Label12.TabIndex = 28;
			this.Label12.Text = "ljgnJ3qmMQvYzj6PiaBCCA==";
			this.t_customer.BackColor = Color.White;
			this.t_customer.Font = new Font("tTbwU7vC94ZnNbmEM7uBzw==", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
			this.t_customer.ForeColor = Color.Black;
			this.t_customer.Location = new Point(156, 166);
			this.t_customer.MaxLength = 255;
			this.t_customer.Name = "a29o5gPd24RKTj9y55SQcQ==";
			this.t_customer.Size = new Size(224, 23);
			this.t_customer.TabIndex = 0;
			this.Label13.AutoSize = true;
			this.Label13.Font = new Font("tTbwU7vC94ZnNbmEM7uBzw==", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
			this.Label13.Location = new Point(42, 169);
			this.Label13.Name = "5Fxv7EAZD2WM7WBCK2qPmg==";
			this.Label13.Size = new Size(110, 16);
			this.Label13.TabIndex = 26;
			this.Label13.Text = "jslD2mS94FlLwssaO/aN4A==";
			this.t_cusid.BackColor = Color.White;
			this.t_cusid.BorderStyle = BorderStyle.None;
			this.t_cusid.Font = new Font("tTbwU7vC94ZnNbmEM7uBzw==", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
			this.t_cusid.ForeColor = Color.DarkSlateBlue;
			this.t_cusid.Location = new Point(156, 132);
			this.t_cusid.Name = "tE2WgclIFS/dSkH6UMZkvA==";
			this.t_cusid.ReadOnly = true;
			this.t_cusid.Size = new Size(224, 20);
			this.t_cusid.TabIndex = 20;
			this.Label14.AutoSize = true;
			this.Label14.Font = new Font("tTbwU7vC94ZnNbmEM7uBzw==", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
			this.Label14.Location = new Point(42, 133);
			this.Label14.Name = "9N/wEIHflo6XsPZAlftzHw==";
			this.Label14.Size = new Size(104, 19);
			this.Label14.TabIndex = 38;
			this.Label14.Text = "HFrdKi2H/EmlueyqwavV9A==";
			this.rr_User.AutoSize = true;
			this.rr_User.Checked = true;
			this.rr_User.Font = new Font("tTbwU7vC94ZnNbmEM7uBzw==", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
			this.rr_User.Location = new Point(157, 432);
			this.rr_User.Name = "Du/13Hl8MrmOAkj8Fdb2KA==";
			this.rr_User.Size = new Size(46, 20);
			this.rr_User.TabIndex = 7;
			this.rr_User.TabStop = true;
			this.rr_User.Text = "jiAvBA0PspG1O8kQu9ZaBw==";
			this.rr_User.UseVisualStyleBackColor = true;
			this.rr_User.Click += new EventHandler(this.rr_User_Click);
			this.rr_Master.AutoSize = true;
			this.rr_Master.Font = new Font("tTbwU7vC94ZnNbmEM7uBzw==", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
			this.rr_Master.Location = new Point(204, 432);
			this.rr_Master.Name = "wxdqJ+jOx1/x7aqon44pUQ==";
			this.rr_Master.Size = new Size(41, 20);
			this.rr_Master.TabIndex = 8;
			this.rr_Master.Text = "55g4GysvGh9e0gX6N3KUAA==";
			this.rr_Master.UseVisualStyleBackColor = true;
			this.rr_Master.Click += new EventHandler(this.rr_Master_Click);
			this.Label15.AutoSize = true;
			this.Label15.Font = new Font("tTbwU7vC94ZnNbmEM7uBzw==", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
			this.Label15.Location = new Point(42, 436);
			this.Label15.Name = "YaevLnCPCsMgUnvJZ5aOZA==";
			this.Label15.Size = new Size(57, 16);
			this.Label15.TabIndex = 42;
			this.Label15.Text = "yJGJU3pmjZDf4IyJk1IIZw==";
			this.t_oldproduct.Enabled = false;
			this.t_oldproduct.Font = new Font("tTbwU7vC94ZnNbmEM7uBzw==", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
			this.t_oldproduct.Location = new Point(278, 453);
			this.t_oldproduct.MaxLength = 255;
			this.t_oldproduct.Name = "8hLX+tMP1A9pHlg6xz1cJg==";
			this.t_oldproduct.Size = new Size(98, 23);
			this.t_oldproduct.TabIndex = 9;
			this.Label16.AutoSize = true;
			this.Label16.Font = new Font("tTbwU7vC94ZnNbmEM7uBzw==", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
			this.Label16.Location = new Point(156, 458);
			this.Label16.Name = "FPTAeP1v9MBnQOY2ays0ug==";
			this.Label16.Size = new Size(121, 13);
			this.Label16.TabIndex = 43;
			this.Label16.Text = "bnoeFKqBQubuYtIC/8AggSmZEnshpgJudVRfv4+CZq0=";
			this.CommandButton2.Enabled = false;
			this.CommandButton2.Location = new Point(524, 658);
			this.CommandButton2.Name = "qP2jIQ6V/eExEwGvsPdadg==";
			this.CommandButton2.Size = new Size(75, 23);
			this.CommandButton2.TabIndex = 19;
			this.CommandButton2.Text = "zea5zLrd7iW+DDgwSRh62g==";
			this.CommandButton2.UseVisualStyleBackColor = true;
			this.CommandButton2.Visible = false;
			this.CommandButton2.Click += new EventHandler(this.CommandButton2_Click);
			this.CommandButton3.Enabled = false;
			this.CommandButton3.Location = new Point(606, 657);
			this.CommandButton3.Name = "iIj0e2VI9okEPxS02GsLEA==";
			this.CommandButton3.Size = new Size(75, 23);
			this.CommandButton3.TabIndex = 20;
			this.CommandButton3.Text = "2p0/m6Bu8XwuCpHPF2ZhYg==";
			this.CommandButton3.UseVisualStyleBackColor = true;
			this.CommandButton3.Visible = false;
			this.CommandButton3.Click += new EventHandler(this.CommandButton3_Click);
			this.t_contact.BackColor = Color.White;
			this.t_contact.Font = new Font("tTbwU7vC94ZnNbmEM7uBzw==", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
			this.t_contact.ForeColor = Color.Black;
			this.t_contact.Location = new Point(156, 196);
			this.t_contact.MaxLength = 255;
			this.t_contact.Name = "TO5anHt7P6bEiUvU9cMBQg==";
			this.t_contact.Size = new Size(224, 23);
			this.t_contact.TabIndex = 1;
			this.Label17.AutoSize = true;
			this.Label17.Font = new Font("tTbwU7vC94ZnNbmEM7uBzw==", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
			this.Label17.Location = new Point(42, 199);
			this.Label17.Name = "2GuDOLIMBYa0SIV4/f7HNw==";
			this.Label17.Size = new Size(106, 16);
			this.Label17.TabIndex = 47;
			this.Label17.Text = "p2h2IhiHPksBxEUobqQc2w==";
			this.Label19.BackColor = Color.Transparent;
			this.Label19.Font = new Font("tTbwU7vC94ZnNbmEM7uBzw==", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
			this.Label19.ForeColor = Color.DarkOrange;
			this.Label19.Location = new Point(329, 1);
			this.Label19.Name = "OQk7vAl3Tejbh/Yt+B0jJA==";
			this.Label19.Size = new Size(453, 54);
			this.Label19.TabIndex = 49;
			this.Label19.Text = "2p0/m6Bu8XwuCpHPF2ZhYg==";
			this.Label19.TextAlign = ContentAlignment.MiddleRight;
			this.Label19.Visible = false;
			this.Label20.AutoSize = true;
			this.Label20.Location = new Point(454, 351);
			this.Label20.Name = "2rWOtMiZua/wT7hpM98rcg==";
			this.Label20.Size = new Size(44, 16);
			this.Label20.TabIndex = 53;
			this.Label20.Text = "/zIdrxcgV29aggpv/W80JA==";
			this.t_status.BackColor = Color.White;
			this.t_status.ForeColor = Color.Black;
			this.t_status.Location = new Point(558, 348);
			this.t_status.Name = "LmPLt1R5xRjH4Itslo8YVA==";
			this.t_status.ReadOnly = true;
			this.t_status.Size = new Size(224, 23);
			this.t_status.TabIndex = 17;
			this.cmdUpdateIt.BackgroundImage = ((Image)(resources.GetObject("ZUBIwnvQh+zoyN49TpOrzOJWNYaL0irzmw4v9e/Aq7WiY85tpsJmvxIojT7ZhccPu+wn9O51owk3DfTyAm13vg==")));
			this.cmdUpdateIt.BackgroundImageLayout = ImageLayout.Center;
			this.cmdUpdateIt.FlatAppearance.BorderSize = 0;
			this.cmdUpdateIt.FlatAppearance.MouseDownBackColor = Color.Transparent;
			this.cmdUpdateIt.FlatAppearance.MouseOverBackColor = Color.Transparent;
			this.cmdUpdateIt.FlatStyle = FlatStyle.Flat;
			this.cmdUpdateIt.Location = new Point(715, 654);
			this.cmdUpdateIt.Name = "v4CzIfMP35KzE14GlI7cYQ==";
			this.cmdUpdateIt.Size = new Size(35, 30);
			this.cmdUpdateIt.TabIndex = 21;
			this.cmdUpdateIt.TextAlign = ContentAlignment.BottomRight;
			this.ToolTip1.SetToolTip(this.cmdUpdateIt, "dPjCntZD3GhXgu9EDBosisRvw8kc1wYvJFOt0ICEErHWFxUUJB5834Qor7CxcjO46WyZNt/iwNJVzamCe5mKaA==");
			this.cmdUpdateIt.UseVisualStyleBackColor = true;
			this.cmdUpdateIt.Visible = false;
			this.Label21.AutoSize = true;
			this.Label21.ForeColor = Color.Maroon;
			this.Label21.Location = new Point(788, 288);
			this.Label21.Name = "uYG8PYk1WYFfjCdAfJxdow==";
			this.Label21.Size = new Size(80, 16);
			this.Label21.TabIndex = 667;
			this.Label21.Text = "nadoZDxMSu59nZL5dlgzWg==";
			this.Label21.Visible = false;
			this.errProvider.ContainerControl = this;
			this.t_custkey.BackColor = Color.White;
			this.t_custkey.ForeColor = Color.Black;
			this.t_custkey.Location = new Point(788, 256);
			this.t_custkey.Name = "AvA/oTW3tCQFeS4vOnFh9g==";
			this.t_custkey.ReadOnly = true;
			this.t_custkey.Size = new Size(224, 23);
			this.t_custkey.TabIndex = 668;
			this.t_custkey.Visible = false;
			this.ToolStrip1.BackColor = Color.White;
			this.ToolStrip1.GripStyle = ToolStripGripStyle.Hidden;
			this.ToolStrip1.ImageScalingSize = new Size(20, 20);
			this.ToolStrip1.Items.AddRange(new ToolStripItem[] {this.btnNew,this.ToolStripSeparator1,this.btnSave,this.tsbtnSeparator1,this.btnImportExport,this.btnDropDownReport,this.btnLinkLabel,this.btnExit});
			this.ToolStrip1.Location = new Point(0, 0);
			this.ToolStrip1.Name = "SSXgK0ZzYLGOzV6+F55XAQ==";
			this.ToolStrip1.Size = new Size(1012, 42);
			this.ToolStrip1.TabIndex = 21;
			this.ToolStrip1.Text = "ToolStrip1";
			this.btnNew.Image = ((Image)(resources.GetObject("jklT2PkECHrMoxTluc8O3GXuGyLIudhf5fTtFt5N5h+4SVbA5cppEVH4rgJvLULc")));
			this.btnNew.ImageTransparentColor = Color.Black;
			this.btnNew.Name = "glCYlabnrvkE2oXGIgZ+Dw==";
			this.btnNew.Size = new Size(53, 39);
			this.btnNew.Text = "zea5zLrd7iW+DDgwSRh62g==";
			this.btnNew.TextImageRelation = TextImageRelation.ImageAboveText;
			this.btnNew.Click += new EventHandler(this.CommandButton2_Click);
			this.ToolStripSeparator1.Name = "26Y2B+u7CnCW8addk04rbQ==";
			this.ToolStripSeparator1.Size = new Size(6, 42);
			this.btnSave.Enabled = false;
			this.btnSave.Font = new Font("tTbwU7vC94ZnNbmEM7uBzw==", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
			this.btnSave.Image = ((Image)(resources.GetObject("9EZ7/T9FHTK+vozHOYbvJtmqrmDttZa5uIyveSiuZgk0Tpi8oBfP+4JlFvx6/Kqp")));
			this.btnSave.ImageTransparentColor = Color.Black;
			this.btnSave.Name = "0viNKF96vQY/4bl1sOFUYw==";
			this.btnSave.Size = new Size(49, 39);
			this.btnSave.Text = "2p0/m6Bu8XwuCpHPF2ZhYg==";
			this.btnSave.TextImageRelation = TextImageRelation.ImageAboveText;
			this.btnSave.Click += new EventHandler(this.CommandButton3_Click);
			this.tsbtnSeparator1.Name = "7Dl5cFhFJUV0jO7U3lLDnQ==";
			this.tsbtnSeparator1.Size = new Size(6, 42);
			this.btnImportExport.DropDownItems.AddRange(new ToolStripItem[] {this.tMenuSurrenderProc,this.tMenuChooseFileKey});
			this.btnImportExport.Enabled = false;
			this.btnImportExport.Image = ((Image)(resources.GetObject("CkG5V4x76JI0a5+Mh2TkpLL3Ha1AgMPaIls8hTDD+/08v1XqLCdavfZaa2+xAXmD9iLEcMF5sGkskr0k%2GO>%")));
			this.btnImportExport.ImageTransparentColor = Color.Magenta;
			this.btnImportExport.Name = "2v/XSSe2jVpQFa4KbLvb0g==";
			this.btnImportExport.Size = new Size(62, 39);
			this.btnImportExport.Text = "rilDDwFqXVmWC32Jdy5xOg==";
			this.btnImportExport.TextImageRelation = TextImageRelation.ImageAboveText;
			this.tMenuSurrenderProc.BackColor = Color.White;
			this.tMenuSurrenderProc.Name = "5UlttcU0dHv1C4gbZz1bJA==";
			this.tMenuSurrenderProc.Size = new Size(197, 22);
			this.tMenuSurrenderProc.Text = "gcCcHCb0F6W0+rgJ9y0DbtDO+9C8lqwD6ZSKj/ATfaw5O/8UDVoG0yfTDw8G0Dm3";
			this.tMenuSurrenderProc.Click += new EventHandler(this.tMenuSurrenderProc_Click);
			this.tMenuChooseFileKey.BackColor = Color.White;
			this.tMenuChooseFileKey.Name = "rHFHYGnsNKnnlIAE7s8osA0ilXPoXlM2bQSzw+753BRgjPQaML4uCGEne0I8vpcF";
			this.tMenuChooseFileKey.Size = new Size(197, 22);
			this.tMenuChooseFileKey.Text = "53cdD35HkSFrLQ9SE/7zQCyjVkZNrkg6sOMRGSlCHX35AO3ZQAe3OBcUO4gBr9KY";
			this.tMenuChooseFileKey.Click += new EventHandler(this.tMenuChooseFileKey_Click);
			this.btnDropDownReport.Image = ((Image)(resources.GetObject("gx+PNSL0yRIgO8d225o3L2dG1KPgXAtiK53ErdKqa2CGx136KwffO/S3tXiY1LJe")));
			this.btnDropDownReport.ImageTransparentColor = Color.Magenta;
			this.btnDropDownReport.Name = "hsGOCnPPty5dCFhsnnO4KQ==";
			this.btnDropDownReport.Size = new Size(49, 39);
			this.btnDropDownReport.Text = "gULlOxzwMmmD7H+NZh9DFA==";
			this.btnDropDownReport.TextImageRelation = TextImageRelation.ImageAboveText;
			this.btnDropDownReport.Click += new EventHandler(this.btnDropDownReport_Click);
			this.btnLinkLabel.Name = "sTGO9ZrX6w94wb3tnNf9kw==";
			this.btnLinkLabel.Size = new Size(19, 39);
			this.btnLinkLabel.Text = "44ipNbhdcq4MPUAd3yuazw==";
			this.btnExit.Alignment = ToolStripItemAlignment.Right;
			this.btnExit.Image = ((Image)(resources.GetObject("RuMFX5Dx23FDOokObuQdE8hYjpJ/nlGUKaPeRzgoAZs=")));
			this.btnExit.ImageTransparentColor = Color.Magenta;
			this.btnExit.Name = "r6/mrXmyKfiQIduXGsElCA==";
			this.btnExit.Size = new Size(40, 39);
			this.btnExit.Text = "CODaJA/0f7iUmiadCSWTOw==";
			this.btnExit.TextImageRelation = TextImageRelation.ImageAboveText;
			this.btnExit.Click += new EventHandler(this.btnExit_Click);
			groupBox1Appearance.BackColor = Color.LightBlue;
			this.ugHeader.Appearance = groupBox1Appearance;
			this.ugHeader.BorderStyle = Infragistics.Win.Misc.GroupBoxBorderStyle.RectangularSolid;
			this.ugHeader.Controls.Add(this.Label19);
			this.ugHeader.Controls.Add(this.pictureBox1);
			this.ugHeader.Controls.Add(this.Label23);
			this.ugHeader.Controls.Add(this.btnNext);
			this.ugHeader.Controls.Add(this.Label24);
			this.ugHeader.Dock = DockStyle.Top;
			ultraGroupBox1Appearance.BackColor = Color.FromArgb(89, 89, 89);
			this.ugHeader.HeaderAppearance = ultraGroupBox1Appearance;
			this.ugHeader.HeaderBorderStyle = Infragistics.Win.UIElementBorderStyle.None;
			this.ugHeader.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.LeftOutsideBorder;
			this.ugHeader.Location = new Point(0, 42);
			this.ugHeader.Name = "8hIVS4BbhcuMdJ8BBOMLxA==";
			this.ugHeader.Size = new Size(1012, 58);
			this.ugHeader.TabIndex = 674;
			this.pictureBox1.BackColor = Color.Transparent;
			this.pictureBox1.BackgroundImageLayout = ImageLayout.None;
			this.pictureBox1.Image = ((Image)(resources.GetObject("7qpb4DW6gYOpGN/CVqP5Icm40Jey3HKc+coXvxo8UT4=")));
			this.pictureBox1.Location = new Point(36, 9);
			this.pictureBox1.Name = "aPui5fW9CNJpUDrL9ts+kA==";
			this.pictureBox1.Size = new Size(35, 35);
			this.pictureBox1.SizeMode = PictureBoxSizeMode.StretchImage;
			this.pictureBox1.TabIndex = 676;
			this.pictureBox1.TabStop = false;
			this.Label23.AutoSize = true;
			this.Label23.Font = new Font("tTbwU7vC94ZnNbmEM7uBzw==", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
			this.Label23.ForeColor = Color.FromArgb(244, 128, 0);
			this.Label23.Location = new Point(281, 11);
			this.Label23.Name = "Fl/IgV1N5ycKMmHfsv3qxg==";
			this.Label23.Size = new Size(0, 32);
			this.Label23.TabIndex = 669;
			this.btnNext.BackColor = Color.Transparent;
			this.btnNext.BackgroundImageLayout = ImageLayout.Zoom;
			this.btnNext.FlatAppearance.BorderColor = Color.DimGray;
			this.btnNext.FlatAppearance.BorderSize = 0;
			this.btnNext.FlatAppearance.CheckedBackColor = Color.Gray;
			this.btnNext.FlatAppearance.MouseDownBackColor = Color.DimGray;
			this.btnNext.FlatAppearance.MouseOverBackColor = Color.DimGray;
			this.btnNext.FlatStyle = FlatStyle.Flat;
			this.btnNext.Location = new Point(950, 20);
			this.btnNext.Name = "KEQ6BpUB46qlfv066rTbsA==";
			this.btnNext.Size = new Size(30, 26);
			this.btnNext.TabIndex = 657;
			this.btnNext.UseVisualStyleBackColor = false;
			this.btnNext.Visible = false;
			this.Label24.AutoSize = true;
			this.Label24.Font = new Font("tTbwU7vC94ZnNbmEM7uBzw==", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
			this.Label24.ForeColor = Color.White;
			this.Label24.Location = new Point(77, 9);
			this.Label24.Name = "vihh9gDIzlqXNQDNTjsgDukEIatmDXcQKeYktp/63S0=";
			this.Label24.Size = new Size(235, 32);
			this.Label24.TabIndex = 664;
			this.Label24.Text = "KFT71m9jNXEXvv22wBQto51W5wzzUjk3XusWLrlKXNc=";
			this.Label22.AutoEllipsis = true;
			this.Label22.Font = new Font("tTbwU7vC94ZnNbmEM7uBzw==", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
			this.Label22.ForeColor = Color.Maroon;
			this.Label22.Location = new Point(12, 663);
			this.Label22.Name = "puioVSl3vHnxHZIye471/nEBYxkbd6jpKukLEMwDrLo=";
			this.Label22.Size = new Size(342, 18);
			this.Label22.TabIndex = 672;
			this.Label22.TextAlign = ContentAlignment.MiddleRight;
			this.Label22.Visible = false;
			this.Label18.AutoEllipsis = true;
			this.Label18.Font = new Font("tTbwU7vC94ZnNbmEM7uBzw==", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
			this.Label18.ForeColor = Color.White;
			this.Label18.Location = new Point(52, 658);
			this.Label18.Name = "C0QZclBN+www6TppF4lC8g==";
			this.Label18.Size = new Size(342, 18);
			this.Label18.TabIndex = 671;
			this.Label18.TextAlign = ContentAlignment.MiddleRight;
			this.Label18.Visible = false;
			this.t_CustomCliKey.BackColor = Color.White;
			this.t_CustomCliKey.Enabled = false;
			this.t_CustomCliKey.Location = new Point(558, 422);
			this.t_CustomCliKey.MaxLength = 255;
			this.t_CustomCliKey.Name = "CRv25oGPx1LFIrRm9hr1rw==";
			this.t_CustomCliKey.Size = new Size(224, 23);
			this.t_CustomCliKey.TabIndex = 19;
			this.Label25.AutoSize = true;
			this.Label25.Font = new Font("tTbwU7vC94ZnNbmEM7uBzw==", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
			this.Label25.Location = new Point(454, 422);
			this.Label25.Name = "DZAamDmE6xf1WUhStCSezw==";
			this.Label25.Size = new Size(44, 16);
			this.Label25.TabIndex = 676;
			this.Label25.Text = "maCYsFTAP6awO9NRMyFXy+Mta/iTL/522s40EyVTbnk=";
			this.canuse.AutoSize = true;
			this.canuse.Font = new Font("tTbwU7vC94ZnNbmEM7uBzw==", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
			this.canuse.Location = new Point(457, 395);
			this.canuse.Name = "PxTBPkS97Gj8OgjHfEqywg==";
			this.canuse.Size = new Size(421, 20);
			this.canuse.TabIndex = 18;
			this.canuse.Text = "rMxXKwFe/rRmPYHEo4KKtu+QpGBtje2011PfLsGatx/M0rPXd0+e3TYXz9Kt+8xw";
			this.canuse.UseVisualStyleBackColor = true;
			this.canuse.CheckedChanged += new EventHandler(this.canuse_CheckedChanged);
			this.canuse.Click += new EventHandler(this.canUse_Click);
			this.AutoScaleMode = AutoScaleMode.None;
			this.AutoScroll = true;
			this.BackColor = Color.White;
			this.ClientSize = new Size(919, 745);
			this.Controls.Add(this.t_CustomCliKey);
			this.Controls.Add(this.canuse);
			this.Controls.Add(this.Label25);
			this.Controls.Add(this.ugHeader);
			this.Controls.Add(this.ToolStrip1);
			this.Controls.Add(this.Label18);
			this.Controls.Add(this.t_custkey);
			this.Controls.Add(this.Label21);
			this.Controls.Add(this.t_contact);
			this.Controls.Add(this.t_status);
			this.Controls.Add(this.Label22);
			this.Controls.Add(this.Label20);
			this.Controls.Add(this.CommandButton3);
			this.Controls.Add(this.Label17);
			this.Controls.Add(this.CommandButton2);
			this.Controls.Add(this.t_oldproduct);
			this.Controls.Add(this.Label16);
			this.Controls.Add(this.rr_Master);
			this.Controls.Add(this.Label15);
			this.Controls.Add(this.rr_User);
			this.Controls.Add(this.t_address);
			this.Controls.Add(this.cmdUpdateIt);
			this.Controls.Add(this.t_cusid);
			this.Controls.Add(this.t_website);
			this.Controls.Add(this.t_email);
			this.Controls.Add(this.t_mobile);
			this.Controls.Add(this.t_phone);
			this.Controls.Add(this.Label14);
			this.Controls.Add(this.Label8);
			this.Controls.Add(this.Label9);
			this.Controls.Add(this.t_notes);
			this.Controls.Add(this.t_customer);
			this.Controls.Add(this.Label10);
			this.Controls.Add(this.Label11);
			this.Controls.Add(this.Label7);
			this.Controls.Add(this.t_productname);
			this.Controls.Add(this.Label12);
			this.Controls.Add(this.Label1);
			this.Controls.Add(this.Label13);
			this.Controls.Add(this.t_expiry);
			this.Controls.Add(this.t_users);
			this.Controls.Add(this.Label6);
			this.Controls.Add(this.ComboBox1);
			this.Controls.Add(this.Label5);
			this.Controls.Add(this.t_version);
			this.Controls.Add(this.Label4);
			this.Controls.Add(this.t_productedition);
			this.Controls.Add(this.Label3);
			this.Controls.Add(this.Label2);
			this.Font = new Font("tTbwU7vC94ZnNbmEM7uBzw==", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
			this.ForeColor = Color.Black;
			this.Icon = ((Icon)(resources.GetObject("zxyl8eWs4FgXuGgKKuT3qg==")));
			this.Name = "frmRegister";
			this.Text = "KFT71m9jNXEXvv22wBQto51W5wzzUjk3XusWLrlKXNc=";
			this.WindowState = FormWindowState.Maximized;
			this.Load += new EventHandler(this.frmRegister_Load);
			((System.ComponentModel.ISupportInitialize)this.errProvider).EndInit();
			this.ToolStrip1.ResumeLayout(false);
			this.ToolStrip1.PerformLayout();
			((System.ComponentModel.ISupportInitialize)this.ugHeader).EndInit();
			this.ugHeader.ResumeLayout(false);
			this.ugHeader.PerformLayout();
			((System.ComponentModel.ISupportInitialize)this.pictureBox1).EndInit();
			this.ResumeLayout(false);
			this.PerformLayout();
		}
		
		/// <summary>
		/// Container that owns errProvider and ToolTip1; it is disposed in Dispose.
		/// </summary>
		private System.ComponentModel.IContainer components;
		private Label Label1;
		private TextBox t_productname;
		private TextBox t_productedition;
		private Label Label2;
		private TextBox t_version;
		private Label Label3;
		private Label Label4;
		private ComboBox ComboBox1;
		private Label Label5;
		private TextBox t_users;
		private Label Label6;
		private TextBox t_expiry;
		private TextBox t_notes;
		private Label Label7;
		private TextBox t_website;
		private Label Label8;
		private TextBox t_email;
		private Label Label9;
		private TextBox t_mobile;
		private Label Label10;
		private TextBox t_phone;
		private Label Label11;
		private TextBox t_address;
		private Label Label12;
		private TextBox t_customer;
		private Label Label13;
		private TextBox t_cusid;
		private Label Label14;
		private RadioButton rr_User;
		private RadioButton rr_Master;
		private Label Label15;
		private TextBox t_oldproduct;
		private Label Label16;
		private Button CommandButton2;
		private Button CommandButton3;
		private TextBox t_contact;
		private Label Label17;
		private Label Label19;
		private Label Label20;
		private TextBox t_status;
		private Button cmdUpdateIt;
		private Label Label21;
		private ErrorProvider errProvider;
		private TextBox t_custkey;
		private ToolTip ToolTip1;
		private ToolStrip ToolStrip1;
		private ToolStripButton btnNew;
		private ToolStripSeparator ToolStripSeparator1;
		private ToolStripButton btnSave;
		private ToolStripLabel btnLinkLabel;
		private ToolStripButton btnExit;
		private Infragistics.Win.Misc.UltraGroupBox ugHeader;
		private Label Label22;
		private PictureBox pictureBox1;
		private Label Label18;
		private Label Label23;
		private Button btnNext;
		private Label Label24;
		private ToolStripSeparator tsbtnSeparator1;
		private CheckBox canuse;
		private TextBox t_CustomCliKey;
		private Label Label25;
		private ToolStripDropDownButton btnImportExport;
		/// <summary>
		/// Holds the value returned by VerifyROTP and is passed unchanged to Register in
		/// CommandButton2_Click.
		/// </summary>
		private long rotpResult;
		private ToolStripMenuItem tMenuSurrenderProc;
		private ToolStripMenuItem tMenuChooseFileKey;
		private ToolStripDropDownButton btnDropDownReport;
		/// <summary>
		/// Counts every call of CheckRegisterOnlineControl for the life of the form, successful or
		/// not, and is never reset; the fourth call ends the program.
		/// </summary>
		private long registerAttempts;
		
		private void frmRegister_FormClosing(object sender, FormClosingEventArgs e)
		{
			// Drops the shared session reference to this form once it begins closing.
			AppConfig.SessionHolder.RegisterForm = null;
		}

        private void frmRegister_Load(object sender, EventArgs e)
        {
            // The wait cursor is restored after the catch block, which is always reached because
            // the catch absorbs every exception.
            this.Cursor = Cursors.WaitCursor;
            try
            {
                this.Icon = Properties.Resources.program;
                // Each box is filled from a different AppStartup2 getter; the pairing of box and
                // getter is as written and is not by matching names.
                this.t_productname.Text = AppStartup2.GetLicenseKey();
                this.t_version.Text = AppStartup2.GetLicenseOwner();
                this.t_productedition.Text = AppStartup2.GetLicenseProduct();
                // Register mode defaults to one user and the first license type; localDBLoad
                // overwrites both for a registered license.
                t_users.Text = Conversions.ToString(1);
                ComboBox1.SelectedIndex = 0;
                // DisplayCurrentLicense dereferences LicenseInfo, so it is called only after this
                // null check.
                if (AppStartup2.LicenseInfo != null)
                {
                    DisplayCurrentLicense();
                    t_status.Text = AppStartup2.LicenseInfo.Status;

                }
                // A non-empty status moves the notes label and box up into the places of Label15
                // and rr_User, the same relocation that UpdateMode performs.
                if (AppStartup2.LicenseInfo != null && Operators.CompareString(AppStartup2.LicenseInfo.Status, "", false) != 0)
                {
                    {
                        var withBlock = Label7;
                        Point tempLoc_1 = Label15.Location;
                        withBlock.Location = new Point(tempLoc_1.X, tempLoc_1.Y);
                    }
                    {
                        var withBlock1 = t_notes;
                        Point tempLoc_2 = rr_User.Location;
                        withBlock1.Location = new Point(tempLoc_2.X, tempLoc_2.Y);
                    }
                }
            }

            catch (Exception ex)
            {
                // The VB project error is set and cleared around the message, so a load failure is
                // reported and the form still opens.
                ProjectData.SetProjectError(ex);
                MsgBox(ex.Message, MsgBoxStyle.Critical, "BArtwiIFa80CIaXBgoJL5A==");
                ProjectData.ClearProjectError();
            }
            this.Cursor = Cursors.Arrow;
        }
   
        /// <summary>
        /// Precondition: LicenseInfo is not null. A registered license loads its data and locks the
        /// form; otherwise the form is left for entry.
        /// </summary>
        private void DisplayCurrentLicense()
		{
			if (AppStartup2.LicenseInfo.IsRegistered())
			{
				// DropDown style lets localDBLoad put a license type into Text even when it is not
				// one of the fixed Items.
				this.ComboBox1.DropDownStyle = ComboBoxStyle.DropDown;
				this.localDBLoad();
				this.UpdateMode();
			}
			else
			{
				// go to register mode
				t_cusid.Text = "dGOAOWdS/Rxc0p2aTMC9UKt0sCSe2ok1FIXiLnAkW40=";
				// CommandButton2 stays hidden, but btnNew shares its click handler, so enabling it
				// marks register mode.
				CommandButton2.Enabled = true;
				CommandButton3.Enabled = false;
				tMenuSurrenderProc.Enabled = false;
				tMenuChooseFileKey.Enabled = false;
				// Register mode starts with customer name, the first field in tab order.
				t_customer.Focus();
			}
		}
		
		/// <summary>
		/// Re-derives every toolbar and banner state from the current LicenseInfo, so it is called
		/// again after each update, surrender or restore to refresh the form.
		/// </summary>
		private void UpdateMode()
		{
			try
			{
				// update mode
				btnNew.Enabled = false;
				btnSave.Enabled = true;
				btnImportExport.Enabled = true;
				this.ComboBox1.Visible = false;
				// t_custkey takes the place of the hidden ComboBox1 and shows the license type as
				// read-only text.
				var withBlock = this.t_custkey;
				{
					var withBlock1 = this.ComboBox1;
					Point tempLoc_1 = withBlock1.Location;
					withBlock.Location = new Point(tempLoc_1.X, tempLoc_1.Y);
				}
				this.t_custkey.Visible = true;
				// check if there is an update or surrender, if yes display it
				if (AppStartup2.LicenseInfo.IsSurrendered())
				{
					btnSave.Enabled = false;
					tMenuSurrenderProc.Enabled = false;
					tMenuChooseFileKey.Enabled = true;
					this.Label19.Text = "YhP0pqWtw1tVowHGg/mkUFtPkDBufovMF467jIE4NJ4=";
					this.Label19.Visible = true;
				}
				else
				{
					tMenuChooseFileKey.Enabled = false;
					btnSave.Enabled = true;
					tMenuSurrenderProc.Enabled = true;
					// The two branches cover both results of NeedsUpdate, so Label19 is always
					// shown with one of the two texts.
					if (AppStartup2.LicenseInfo.NeedsUpdate())
					{
						Label19.Text = "oZkZrSK3Y41nLE8qqF4sL/1L1q2Swqj4+OQlQBxPff2VZqYCG2lTHAfxJOq054Hrh32RYc24dYahW2qdHIJ25/lsFgYA+JX+eb46pRtYRoA=";
						Label19.Visible = true;
					}
					else if (!AppStartup2.LicenseInfo.NeedsUpdate())
					{
						Label19.Text = "nR7lSmoz3Zi5+z9jX7V8gjnKCbUdwmmUd6wyyy8Ylx0LkBVI1xyPJkGIB+1gEuKWJJ4QYTN293KpW7eK3kEIN7l4UWVuq0b2ui5qw0wz6Mk=";
						Label19.Visible = true;
					}
				}
				// read only the controls
				Control obj;
				// Walks only the form's direct children, so every top-level TextBox, the
				// registration key box included, becomes read-only.
				System.Collections.IEnumerator enumerator = default(System.Collections.IEnumerator);
				try
				{
					enumerator = this.Controls.GetEnumerator();
					while (enumerator.MoveNext())
					{
						obj = (Control) (enumerator.Current);
						if (obj is TextBox)
						{
							((TextBox) (obj)).ReadOnly = true;
						}
					}
				}
				finally
				{
					// The enumerator is disposed only if it implements IDisposable, matching the
					// VB For Each pattern.
					if (enumerator is IDisposable)
					{
						(enumerator as IDisposable).Dispose();
					}
				}
				// Hides the controls that apply only when registering: license type choice, old
				// product code, and custom key entry.
				ComboBox1.Enabled = false;
				rr_User.Visible = false;
				rr_Master.Visible = false;
				Label15.Visible = false;
				t_oldproduct.Visible = false;
				Label16.Visible = false;
				canuse.Visible = false;
				Label25.Visible = false;
				t_CustomCliKey.Visible = false;
				{
					// Moves the notes label and box into the space freed by the hidden user/master
					// row.
					var withBlock2 = Label7;
					Point tempLoc_2 = Label15.Location;
					withBlock2.Location = new Point(tempLoc_2.X, tempLoc_2.Y);
				}
				{
					var withBlock3 = t_notes;
					Point tempLoc_3 = rr_User.Location;
					withBlock3.Location = new Point(tempLoc_3.X, tempLoc_3.Y);
				}
				// These later checks only disable items, so they must stay after the surrender
				// branch to override what it enabled.
				if (AppStartup2.LicenseInfo.IsBlocked())
				{
					tMenuSurrenderProc.Enabled = false;
					tMenuChooseFileKey.Enabled = false;
				}
				// check validity of current license
				if (!AppStartup2.LicenseInfo.IsValid())
				{
					MsgBox("kFVHE0CKm3rUEwkmQIl9oChwXDQ8fJuO86PlFIhpNNJDW5Ay/0IVa5+xAE8KpXP3qsAo7uTkiMm0XIndEhgX/A==", MsgBoxStyle.Critical);
				}
				// Non-short-circuit | on two bools; elapsedTicks equal to 3 or 1 turns off
				// surrender.
				if (ReportHelpers.elapsedTicks == 3 | ReportHelpers.elapsedTicks == 1)
				{
					tMenuSurrenderProc.Enabled = false;
				}
				// An expired license cannot be surrendered; the 12-point banner is shown unless
				// elapsedTicks is 4.
				if (AppStartup2.LicenseInfo.IsExpired())
				{
					// license expired
					tMenuSurrenderProc.Enabled = false;
					if (ReportHelpers.elapsedTicks != 4)
					{ var withBlock4 = Label19;
						withBlock4.Text = "QyJlldm3CvkgqcDeYcrZcTt2ODVnU/6KGmqO1P5/SW5UjV5AGgq3fai9dnsgcv0Wg9a6DPllcVZncqJMw49VkawIMycqdX6Y6wAHBtrPKhBitSlPkZ/7Uw==";
						withBlock4.Font = new Font("tTbwU7vC94ZnNbmEM7uBzw==", 12F);
						withBlock4.Visible = true; 
                    }
				}
				// When elapsedTicks is 4 the expiry is shown through Label21 instead of the
				// banner.
				if (ReportHelpers.elapsedTicks == 4)
				{
					if (AppStartup2.LicenseInfo.IsExpired())
					{
						this.Label21.Visible = true;
					}
					else
					{
						Label21.Visible = false;
					}
				}
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				MsgBox(ex.Message, MsgBoxStyle.Critical, "xsGQA1ii45YKZwfpZW0kU8JTvIM8HaOuMbZqJ5XUF9L9tmGhSQLX8Q/XJrJxXkZ4");
				ProjectData.ClearProjectError();
			}
		}
		
		/// <summary>
		/// Copies every stored license field into the form; t_cusid joins CusID and ProID with a
		/// fixed separator between them.
		/// </summary>
		private void localDBLoad()
		{
			t_cusid.Text = AppStartup2.LicenseInfo.CusID + "MXU/B4bmKr1Ht5fDB3tWKA==" + AppStartup2.LicenseInfo.ProID;
			t_customer.Text = AppStartup2.LicenseInfo.Customername;
			t_contact.Text = AppStartup2.LicenseInfo.ContactPerson;
			t_address.Text = AppStartup2.LicenseInfo.Address;
			t_phone.Text = AppStartup2.LicenseInfo.Telephone;
			t_mobile.Text = AppStartup2.LicenseInfo.Mobile;
			t_email.Text = AppStartup2.LicenseInfo.Email;
			t_website.Text = AppStartup2.LicenseInfo.Website;
			t_productname.Text = AppStartup2.LicenseInfo.Productname;
			t_productedition.Text = AppStartup2.LicenseInfo.ProductEdition;
			t_version.Text = AppStartup2.LicenseInfo.ProductVersion;
			ComboBox1.Text = AppStartup2.LicenseInfo.LicenseType;
			t_users.Text = Conversions.ToString(AppStartup2.LicenseInfo.NoOfUsers);
            // The license type goes into both ComboBox1 and t_custkey, because UpdateMode hides
            // the combo and shows t_custkey in its place.
            t_custkey.Text = AppStartup2.LicenseInfo.LicenseType;
			// Only a value that VB can read as a date is formatted; otherwise t_expiry keeps its
			// previous text.
			if (Information.IsDate(AppStartup2.LicenseInfo.ExpiryDate))
			{
				t_expiry.Text = Strings.Format(Conversions.ToDate(AppStartup2.LicenseInfo.ExpiryDate), "GQ+lDacOZOwBuqdJBea4Hw==");
			}
			t_notes.Text = AppStartup2.LicenseInfo.Notes;
			t_status.Text = AppStartup2.LicenseInfo.Status;
			// Label18 mirrors the customer name.
			Label18.Text = t_customer.Text;
		}
		
		/// <summary>
		/// Handles both the hidden CommandButton3 and btnSave. When an update is pending it saves
		/// it locally, shows the new data, applies it and ends the program; otherwise it only
		/// reports that nothing needs updating.
		/// </summary>
		private void CommandButton3_Click(object sender, EventArgs e)
		{
			this.Cursor = Cursors.WaitCursor;
			try
			{
				if (AppStartup2.LicenseInfo.NeedsUpdate())
				{
					// The local store is updated before the fields are re-read, so the form shows
					// the updated values.
					AppStartup2.LicenseInfo.UpdateLocalDB();
					// re-display data
					t_cusid.Text = AppStartup2.LicenseInfo.CusID + "MXU/B4bmKr1Ht5fDB3tWKA==" + AppStartup2.LicenseInfo.ProID;
					t_customer.Text = AppStartup2.LicenseInfo.Customername;
					t_contact.Text = AppStartup2.LicenseInfo.ContactPerson;
					t_address.Text = AppStartup2.LicenseInfo.Address;
					t_phone.Text = AppStartup2.LicenseInfo.Telephone;
					t_mobile.Text = AppStartup2.LicenseInfo.Mobile;
					t_email.Text = AppStartup2.LicenseInfo.Email;
					t_website.Text = AppStartup2.LicenseInfo.Website;
					t_productname.Text = AppStartup2.LicenseInfo.Productname;
					t_productedition.Text = AppStartup2.LicenseInfo.ProductEdition;
					t_version.Text = AppStartup2.LicenseInfo.ProductVersion;
					ComboBox1.Text = AppStartup2.LicenseInfo.LicenseType;
					t_users.Text = Conversions.ToString(AppStartup2.LicenseInfo.NoOfUsers);
					if (Information.IsDate(AppStartup2.LicenseInfo.ExpiryDate))
					{
						t_expiry.Text = Strings.Format(Conversions.ToDate(AppStartup2.LicenseInfo.ExpiryDate), "GQ+lDacOZOwBuqdJBea4Hw==");
					}
					t_notes.Text = AppStartup2.LicenseInfo.Notes;
					t_status.Text = AppStartup2.LicenseInfo.Status;
					t_custkey.Text = AppStartup2.LicenseInfo.LicenseType;
					// Refreshes the locked state before the program exits.
					this.UpdateMode();
					// The server setting is cleared before ReportHelpers.ApplyUpdate runs.
					AppStartup2.LicenseServer = "";
					ReportHelpers.ApplyUpdate();
					MsgBox("KKCUwJ6u4R8KNvlAjBc8ukxBpnA2+VXTPuAvYxcukUmkTMtrTRf3uNy+YzZLWiY7", MsgBoxStyle.Information);
					// The whole application ends after a successful update, not just this form.
					Application.Exit();
				}
				else
				{
					// no need to update
					MsgBox("1GE2uwTBRV1ko0kkyHPjFj5IuvK4pv04LlsSyTg7L9wmGcFB9/y/25HFDOyZZw7H", MsgBoxStyle.OkOnly);
				}
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				MsgBox(ex.Message, MsgBoxStyle.Critical, "");
				ProjectData.ClearProjectError();
			}
            this.Cursor = Cursors.Arrow;
		}
		
		/// <summary>
		/// The old product code is entered only in master mode; CheckEntriesForUserCompletion
		/// requires it only when rr_Master is checked.
		/// </summary>
		private void rr_User_Click(object sender, EventArgs e)
		{
			this.t_oldproduct.Enabled = false;
		}
		        
		private void rr_Master_Click(object sender, EventArgs e)
		{
			this.t_oldproduct.Enabled = true;
		}
		
		/// <summary>
		/// Shared by btnNew and CommandButton2. With &amp;&amp; the online check, which uses up an
		/// attempt, runs only when every required field is filled.
		/// </summary>
		private void CommandButton2_Click(object sender, EventArgs e)
		{
			this.Cursor = Cursors.WaitCursor;
			try
			{
				if (this.CheckEntriesForUserCompletion() && this.CheckRegisterOnlineControl())
				{
					// Each text field has one fixed token replaced by another and is then trimmed
					// before being stored in LicenseInfo.
					AppStartup2.LicenseInfo.Customername = Strings.Trim(t_customer.Text.Replace("VSor2mXP+KU95MqyB9wd1Q==", "7lwRjTuPeU2cCs1TlV4b1w=="));
					AppStartup2.LicenseInfo.ContactPerson = Strings.Trim(t_contact.Text.Replace("VSor2mXP+KU95MqyB9wd1Q==", "7lwRjTuPeU2cCs1TlV4b1w=="));
					AppStartup2.LicenseInfo.Address = Strings.Trim(t_address.Text.Replace("VSor2mXP+KU95MqyB9wd1Q==", "7lwRjTuPeU2cCs1TlV4b1w=="));
					AppStartup2.LicenseInfo.Telephone = Strings.Trim(t_phone.Text.Replace("VSor2mXP+KU95MqyB9wd1Q==", "7lwRjTuPeU2cCs1TlV4b1w=="));
					AppStartup2.LicenseInfo.Mobile = Strings.Trim(t_mobile.Text.Replace("VSor2mXP+KU95MqyB9wd1Q==", "7lwRjTuPeU2cCs1TlV4b1w=="));
					AppStartup2.LicenseInfo.Email = Strings.Trim(t_email.Text.Replace("VSor2mXP+KU95MqyB9wd1Q==", "7lwRjTuPeU2cCs1TlV4b1w=="));
					AppStartup2.LicenseInfo.Website = Strings.Trim(t_website.Text.Replace("VSor2mXP+KU95MqyB9wd1Q==", "7lwRjTuPeU2cCs1TlV4b1w=="));
					AppStartup2.LicenseInfo.Productname = Strings.Trim(t_productname.Text.Replace("VSor2mXP+KU95MqyB9wd1Q==", "7lwRjTuPeU2cCs1TlV4b1w=="));
					AppStartup2.LicenseInfo.ProductEdition = Strings.Trim(t_productedition.Text.Replace("VSor2mXP+KU95MqyB9wd1Q==", "7lwRjTuPeU2cCs1TlV4b1w=="));
					AppStartup2.LicenseInfo.ProductVersion = Strings.Trim(t_version.Text.Replace("VSor2mXP+KU95MqyB9wd1Q==", "7lwRjTuPeU2cCs1TlV4b1w=="));
					AppStartup2.LicenseInfo.LicenseType = ComboBox1.Text;
					// The entry check has already confirmed this text is numeric and above zero.
					AppStartup2.LicenseInfo.NoOfUsers = Conversions.ToLong(t_users.Text);
					AppStartup2.LicenseInfo.OldProductCode = Strings.Trim(t_oldproduct.Text.Replace("VSor2mXP+KU95MqyB9wd1Q==", "7lwRjTuPeU2cCs1TlV4b1w=="));
					AppStartup2.LicenseInfo.Notes = Strings.Trim(t_notes.Text.Replace("VSor2mXP+KU95MqyB9wd1Q==", "7lwRjTuPeU2cCs1TlV4b1w=="));
					// Uses the rotpResult that CheckRegisterOnlineControl stored a moment earlier
					// in the same condition.
					AppStartup2.LicenseInfo.Register(rotpResult);
					// Redisplays the data so that t_cusid holds the newly assigned IDs before they
					// are shown and copied.
					this.DisplayCurrentLicense();
					AppStartup2.LicenseServer = "";
					ReportHelpers.ApplyUpdate();
					MsgBox("u0P+XfHLC6seUkwt1bnj2qEoEm8gCtQls++4NfS9f3jZszQPmBqPOvCZrNIBYRuLt2d0zQMKjM7NtUKkahQCiV2mw6jyU7BSStpJOjntCJFqRpomcahW8BIJLD/ahH86" + t_cusid.Text, MsgBoxStyle.Information);
					// The ID string goes to the clipboard after the message is closed, and then
					// the application exits.
					Clipboard.SetText(t_cusid.Text);
					Application.Exit();
				}
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				MsgBox(ex.Message, MsgBoxStyle.Critical, "aGJcYvjgO4zACZizCka9Ve+OUolLTNepedtwvfmjAYA=");
				ProjectData.ClearProjectError();
			}
            this.Cursor = Cursors.Arrow;
		}

		/// <summary>
		/// Runs every check without stopping early, so all missing fields are flagged at once.
		/// Focus ends on the last failing control; for example, with customer and e-mail both
		/// empty, both get errors and focus lands on e-mail.
		/// </summary>
		private bool CheckEntriesForUserCompletion()
		{
			bool isComplete = false;
			try
			{
				// Starts true, and each failed check only clears it.
				isComplete = true;
				if (Operators.CompareString(Strings.Trim(t_customer.Text), "", false) == 0)
				{
					isComplete = false;
					errProvider.SetError(t_customer, "Enter the customer name.");
					t_customer.Focus();
				}
				else
				{
					errProvider.SetError(t_customer, "");
				}
				if (Operators.CompareString(Strings.Trim(t_contact.Text), "", false) == 0)
				{
					isComplete = false;
					errProvider.SetError(t_contact, "Enter the contact person.");
					t_contact.Focus();
				}
				else
				{
					errProvider.SetError(t_contact, "");
				}
				if (Operators.CompareString(Strings.Trim(t_address.Text), "", false) == 0)
				{
					isComplete = false;
					errProvider.SetError(t_address, "Enter the address.");
					t_address.Focus();
				}
				else
				{
					errProvider.SetError(t_address, "");
				}
				if (Operators.CompareString(Strings.Trim(t_phone.Text), "", false) == 0)
				{
					isComplete = false;
					errProvider.SetError(t_phone, "Enter the telephone number.");
					t_phone.Focus();
				}
				else
				{
					errProvider.SetError(t_phone, "");
				}
				if (Operators.CompareString(Strings.Trim(t_email.Text), "", false) == 0)
				{
					isComplete = false;
					errProvider.SetError(t_email, "Enter the e-mail address.");
					t_email.Focus();
				}
				else
				{
					errProvider.SetError(t_email, "");
				}
				// Two steps: "abc" fails the numeric test, "0" passes it but fails the
				// greater-than-zero test, and "3" passes both.
				if (!Versioned.IsNumeric(t_users.Text))
				{
					isComplete = false;
					errProvider.SetError(t_users, "Enter a number of users.");
					t_users.Focus();
				}
				else
				{
					errProvider.SetError(t_users, "");
					if (Conversions.ToDouble(t_users.Text) <= 0d)
					{
						isComplete = false;
						errProvider.SetError(t_users, "The number of users must be greater than zero.");
						t_users.Focus();
					}
					else
					{
						errProvider.SetError(t_users, "");
					}
				}
				// The old product code is required only in master mode; in user mode any earlier
				// error on it is cleared.
				if (rr_Master.Checked)
				{
					if (Operators.CompareString(Strings.Trim(t_oldproduct.Text), "", false) == 0)
					{
						isComplete = false;
						errProvider.SetError(t_oldproduct, "Enter the old product code.");
						t_oldproduct.Focus();
					}
					else
					{
						errProvider.SetError(t_oldproduct, "");
					}
				}
				else
				{
					errProvider.SetError(t_oldproduct, "");
				}
				// The checkbox must be ticked and the key box non-empty; the key is not trimmed,
				// so only a truly empty box fails.
				if (canuse.Checked)
				{
					errProvider.SetError(canuse, "");
					if (Operators.CompareString(t_CustomCliKey.Text, "", false) != 0)
					{
						errProvider.SetError(t_CustomCliKey, "");
					}
					else
					{
						isComplete = false;
						errProvider.SetError(t_CustomCliKey, "Enter the registration key.");
						t_CustomCliKey.Focus();
					}
				}
				else
				{
					isComplete = false;
					errProvider.SetError(canuse, "Tick this box to enter the registration key.");
					canuse.Focus();
				}
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				MsgBox(ex.Message, MsgBoxStyle.Critical, "");
				ProjectData.ClearProjectError();
			}
			return isComplete;
		}

		/// <summary>
		/// Returns true only when VerifyROTP reports no error message; the number it returns is
		/// kept in rotpResult either way.
		/// </summary>
		private bool CheckRegisterOnlineControl()
		{
			string customKey = "";
			string productName = "";
			string productEdition = "";
			long noOfUsers = 0L;
			string licenseType = "";
			string errorMessage = "";
			bool isVerified = false;
			try
			{
				isVerified = true;
				// Checked addition, so an overflow throws and is caught, which returns false.
				registerAttempts = checked(registerAttempts + 1L);
				// The fourth call (count 4 > 3) turns off btnNew and asks the application to exit;
				// isVerified stays false because later steps only clear it.
				if (registerAttempts > 3L)
				{
					isVerified = false;
					btnNew.Enabled = false;
					MsgBox("Too many failed attempts. The program will close.", MsgBoxStyle.Critical, "Registration");
					Application.Exit();
				}
				customKey = t_CustomCliKey.Text;
				productName = t_productname.Text;
				productEdition = t_productedition.Text;
				// Safe after CheckEntriesForUserCompletion, which && runs first.
				noOfUsers = Conversions.ToLong(t_users.Text);
				licenseType = ComboBox1.Text;
				rotpResult = AppStartup2.LicenseInfo.VerifyROTP(customKey, productName, productEdition, licenseType, noOfUsers, ref errorMessage);
				// Success depends only on an empty errorMessage filled through the ref argument.
				if (Operators.CompareString(errorMessage, "", false) != 0)
				{
					isVerified = false;
					MsgBox(errorMessage, MsgBoxStyle.Critical, "Registration");
				}
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				isVerified = false;
				MsgBox(ex.Message, MsgBoxStyle.Critical, "");
				ProjectData.ClearProjectError();
			}
			return isVerified;
		}

        private void btnExit_Click(object sender, EventArgs e)
        {
            try
            {
                // Closing raises FormClosing, which clears the session reference.
                Close();
            }

            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                MsgBox(ex.Message, MsgBoxStyle.Critical, "");
                ProjectData.ClearProjectError();
            }
        }
        
        private void canuse_CheckedChanged(object sender, EventArgs e)
        {
            
        }
        /// <summary>
        /// Unticking the box also empties the key, so a key typed earlier cannot reach validation
        /// or VerifyROTP.
        /// </summary>
        private void canUse_Click(object sender, EventArgs e)
        {
            try
            {
                if (canuse.Checked == true)
                {
                    t_CustomCliKey.Enabled = true;
                }
                else
                {
                    t_CustomCliKey.Text = "";
                    t_CustomCliKey.Enabled = false;
                }
            }

            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                MsgBox(ex.Message, MsgBoxStyle.Critical, "");
                ProjectData.ClearProjectError();
            }
        }
		/// <summary>
		/// Only an active license can be surrendered, and only after a Yes answer. The returned key
		/// is shown, placed on the clipboard, and the form is refreshed.
		/// </summary>
		private void tMenuSurrenderProc_Click(object sender, EventArgs e)
		{
            try
            {
                string reKey = "";
                if (!(AppStartup2.LicenseInfo.IsActive()))
                {
                    // The current status is placed between two fixed message parts.
                    MsgBox(("qycOcl5JynGzj+8ijgU4Iltk9YIo/kFG5/JnBz591kk=" + AppStartup2.LicenseInfo.Status) + "NkS9eUF+OudVA/4zSum6CkYUF6QZhPBULA0a9YMdRiLmihBypwahaJm2RQ0a1aCG", MsgBoxStyle.Critical, "");
                }
                else if ((MsgBox("Gc6Fn6VwgocXZud82WjX0vd+/s3zYa8zd2lMdD6h9eNC5KYCbBunn6Y5AJuv8IpP", MsgBoxStyle.YesNo | MsgBoxStyle.Information, "kSaN3pnwOBTLZVqU0iOPdg==") == MsgBoxResult.Yes))
                {
                    reKey = AppStartup2.LicenseInfo.SurrenderKeyNow();
                    // An empty key means the surrender produced nothing; the form is left
                    // unchanged and no message is shown.
                    if (Operators.CompareString(reKey, "", false) != 0)
                    {
                        t_status.Text = AppStartup2.LicenseInfo.Status;
                        // copy reKey to clipboard
                        Clipboard.Clear();
                        MsgBox("yd9Vbam3IbmcmebyjVQ5XE3pDc7tEiHuYADdVbFq6a7dgDf9mNf6+Rl4aGZYwW5R3Dv8UpneeBTy5yS5xQM/VVxzOXc/TI2aK6r8+YUd/x84Z4hRrjmQxF8WR6iUuSOq" + reKey, MsgBoxStyle.Information, "kSaN3pnwOBTLZVqU0iOPdg==");
                        Clipboard.SetText(reKey);
                        // Re-evaluates the toolbar from the new status.
                        this.UpdateMode();
                    }
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                MsgBox(ex.Message, MsgBoxStyle.Critical, "bmLvQls5W7F1mA4PU3nGg3fEWuytbzwwLafZbBk4WOQHvK0rCsWgsJw/aWHvs/pF");
                ProjectData.ClearProjectError();
            }
		}
		
		/// <summary>
		/// Asks for a key; an empty reply, which Cancel also gives, does nothing. A valid key
		/// refreshes the status and controls, and an invalid one shows an error.
		/// </summary>
		private void tMenuChooseFileKey_Click(object sender, EventArgs e)
		{
			try
			{
                string theP = Interaction.InputBox("KRMgZGSp/OsIg0DLOHaU1LnKCbUdwmmUd6wyyy8YlxzwVrEKaSWOkZLMtLwjWWZdEGwR9u5NyqdDEILfxeMFkA==", "kSaN3pnwOBTLZVqU0iOPdg==", "", -1, -1);
				if (Operators.CompareString(theP, "", false) != 0)
				{
					if (AppStartup2.LicenseInfo.RevokeSurrenderKey(theP))
					{
						t_status.Text = AppStartup2.LicenseInfo.Status;
						MsgBox("AK+6RGprZ9dyZyV3RUowU/Pvi6qJMqbgjrZV49jJ8BDEdtb+HZUePedQW0c18/9jrt36y987GXkM+5C968zXvks9e6VTB4/NtWt3p0cFtGMgsDob7OLi5PMleJfR7TZh", MsgBoxStyle.Information, null);
						// reset controls
						this.UpdateMode();
					}
					else
					{
						MsgBox("sbsERn+PL4DDNXesJSuW6TxLKbjfZ9bOQvbTxIfjyBceQqIx7tGd8ZA6vLN86nUzBztV0xYRxSIPJ1yJtPUe4xUZeSPPzJ2vPG8hcP528h0s3yi9oqIo5ph4", MsgBoxStyle.Critical, null);
					}
				}
			}
			
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				MsgBox(ex.Message, MsgBoxStyle.Critical, "IY7RxWdeyzONcwBowYxPJSuO9iILnHSAWvqUVommdVLKO7IhziG1AE2XB6MY9Zoi");
				ProjectData.ClearProjectError();
			}
		}
		
		/// <summary>
		/// Checks three connections through ref flags and shows one message built from three parts
		/// joined by a fixed separator.
		/// </summary>
		private void btnDropDownReport_Click(object sender, EventArgs e)
		{
			try
			{
				this.Cursor = Cursors.WaitCursor;
				bool bServerInternet = false;
				bool bServerLicense = false;
				bool bServerAccess = false;
                // All three flags start false, so any flag the call leaves unset reports a
                // failure.
                AppStartup2.LicenseInfo.CheckAllConnection(ref bServerInternet, ref bServerLicense, ref bServerAccess);
				string strInternetMSG = (bServerInternet ? "jSlgGC+d5qNNHUyEzAW8ipYPHn23AeyMSid8WriTUiI=" : "YXO3diQGnNczLh0PCXvdF50DBsbV/I96mIwc+m/b2aA=");
				strInternetMSG += "4QydZGi6yWmTb96901lUPA==";
				strInternetMSG += (bServerLicense ? "MCmaVBmzckmmShdOLXrwc6LOkYdo3dYMe4GbSQbSn1E=" : "11enFOC6hdMqXxmL6Danzg==");
				strInternetMSG += "4QydZGi6yWmTb96901lUPA==";
				strInternetMSG += (bServerAccess ? "MCmaVBmzckmmShdOLXrwc6LOkYdo3dYMe4GbSQbSn1E=" : "11enFOC6hdMqXxmL6Danzg==");
				// The arrow cursor is restored before the message box opens, so the dialog does
				// not show a wait cursor.
				this.Cursor = Cursors.Arrow;
				MsgBox(strInternetMSG, MsgBoxStyle.Information, "tTbwU7vC94ZnNbmEM7uBzw==");
			}
			
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				MsgBox(ex.Message, MsgBoxStyle.Critical, "A/bF6LCi2tn/ACpeUOCUMxCW0TfDiglOJjKRWQ5V+58ICe0ueXU+JvkCRGPSO8C4");
				ProjectData.ClearProjectError();
			}
			finally
			{
				{
					// Also resets the cursor when the check throws before the earlier reset.
					this.Cursor = Cursors.Arrow;
				}
			}
		}
	} 
	

	
}
