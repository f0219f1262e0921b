/*
 * Shows a borderless, draggable login window that displays licence and product details, checks the
 * entered credentials, and sends a login on to the main window or to registration and expiry
 * prompts. Load fills the labels from AppStartup2 according to ReportHelpers.elapsedTicks and
 * processedCount. The Login button leads to PB_Login, which limits attempts and then calls
 * pb_Login. pb_Login validates the input with wf_Isvalid, looks the user up with wp_Retrieve, and
 * branches on the ReportHelpers.TimeOffset and Productnamex values that wp_Retrieve leaves behind.
 * Most methods catch exceptions and show them in a message box instead of passing them on.
 */
using System;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using AppShell;
using ReportDates;

[DesignerGenerated()]
public class frmLogin : Form
{

	/// <summary>
	/// The three form events are hooked before InitializeComponent builds the controls. _attempt
	/// starts at zero, so the three-try limit in PB_Login counts from a fresh form.
	/// </summary>
	public frmLogin()
	{
		Closing += frmLogin_Closing;
		Activated += frmLogin_Activated;
		Load += frmLogin_Load;
		_attempt = 0;
		InitializeComponent();
	}

	//Form overrides dispose to clean up the component list.
	[DebuggerNonUserCode()]
	protected override void Dispose(bool disposing)
	{
		if (disposing && components != null)
		{
			components.Dispose();
		}
		base.Dispose(disposing);
	}
	//Required by the Windows Form Designer
	private System.ComponentModel.IContainer components;
	private ErrorProvider ErrProvider;
	private ToolTip ToolTip1;
	private Button cmdExit;
	private Label lblProductCopyrightHeading;
	private Label lblRegMessage;
	private Label lblCopyrightTitle;
	/// <summary>
	/// Hidden until Load or IsLoginUpdateExpression detects terminal services.
	/// </summary>
	private PictureBox PicThinClient;
	private Label Label5;
	/// <summary>
	/// The user name box is masked with the system password character and sits beside the "Password
	/// :" label. txtPassword is first in tab order, shows its text and sits beside the "Login"
	/// label.
	/// </summary>
	private TextBox txtUserName;
	private Label Label21;
	private Label Label3;
	private TextBox txtPassword;
	private LinkLabel lnkregister;
	private Label lblLoginTo;
	private Label lblLoginType;
	private Button _CmdOpts_2;
	/// <summary>
	/// Counts login presses once the database file exists. wf_Isvalid adds one on a rejected entry
	/// and pb_Login adds one after a validated entry, so each press adds exactly one.
	/// </summary>
	private int _attempt;
	/// <summary>
	/// Holds the role column of the matched employee row, with DBNull read as empty. It is not
	/// reset when a later lookup finds no row, so a value from an earlier try carries over.
	/// </summary>
	private string Productnamex;
	//NOTE: The following procedure is required by the Windows Form Designer
	//It can be modified using the Windows Form Designer.
	//Do not modify it using the code editor.
	[DebuggerStepThrough()]
	private void InitializeComponent()
	{
		components = new System.ComponentModel.Container();
		ErrProvider = new ErrorProvider(components);
		ToolTip1 = new ToolTip(components);
		PicThinClient = new PictureBox();
		txtUserName = new TextBox();
		txtPassword = new TextBox();
		cmdExit = new Button();
		Label5 = new Label();
		lblProductCopyrightHeading = new Label();
		lblRegMessage = new Label();
		lblCopyrightTitle = new Label();
		lblLoginTo = new Label();
		Label21 = new Label();
		lblLoginType = new Label();
		Label3 = new Label();
		_CmdOpts_2 = new Button();
		lnkregister = new LinkLabel();
		((System.ComponentModel.ISupportInitialize)ErrProvider).BeginInit();
		((System.ComponentModel.ISupportInitialize)PicThinClient).BeginInit();
		SuspendLayout();
		//
		//ErrProvider
		//
		ErrProvider.ContainerControl = this;
		//
		//PicThinClient
		//
		PicThinClient.BackColor = Color.Transparent;
		PicThinClient.Image = solraDex.Properties.Resources.ThinClient;
		PicThinClient.Location = new Point(9, 195);
		PicThinClient.Name = "PicThinClient";
		PicThinClient.Size = new Size(18, 18);
		PicThinClient.TabIndex = 24;
		PicThinClient.TabStop = false;
		ToolTip1.SetToolTip(PicThinClient, "Citrix or Terminal Services is Active On Your PC");
		PicThinClient.Visible = false;
		//
		//txtUserName
		//
		txtUserName.Font = new Font("Segoe UI", 8.25f, FontStyle.Regular, GraphicsUnit.Point, 0);
		txtUserName.ForeColor = Color.Black;
		txtUserName.Location = new Point(362, 123);
		txtUserName.MaxLength = 15;
		txtUserName.Name = "txtUserName";
		txtUserName.Size = new Size(123, 24);
		txtUserName.TabIndex = 1;
		ToolTip1.SetToolTip(txtUserName, "Enter Your UserName");
		txtUserName.UseSystemPasswordChar = true;
		//
		//txtPassword
		//
		txtPassword.Font = new Font("Segoe UI", 8.25f, FontStyle.Regular, GraphicsUnit.Point, 0);
		txtPassword.ForeColor = Color.Black;
		txtPassword.Location = new Point(362, 93);
		txtPassword.MaxLength = 25;
		txtPassword.Name = "txtPassword";
		txtPassword.Size = new Size(123, 24);
		txtPassword.TabIndex = 0;
		ToolTip1.SetToolTip(txtPassword, "Enter Your Password");
		//
		//cmdExit
		//
		cmdExit.BackColor = SystemColors.ActiveBorder;
		cmdExit.FlatAppearance.BorderColor = Color.DarkSlateBlue;
		cmdExit.FlatAppearance.MouseDownBackColor = Color.DarkSlateBlue;
		cmdExit.FlatAppearance.MouseOverBackColor = Color.DarkSlateBlue;
		cmdExit.FlatStyle = FlatStyle.Flat;
		cmdExit.Font = new Font("Segoe UI", 8.25f, FontStyle.Regular, GraphicsUnit.Point, 0);
		cmdExit.ForeColor = Color.White;
		cmdExit.Location = new Point(408, 156);
		cmdExit.Name = "cmdExit";
		cmdExit.Size = new Size(77, 30);
		cmdExit.TabIndex = 2;
		cmdExit.Text = "Login";
		cmdExit.UseVisualStyleBackColor = false;
		cmdExit.Click += new EventHandler(cmdOpts_Click);
		//
		//Label5
		//
		Label5.AutoSize = true;
		Label5.BackColor = Color.Transparent;
		Label5.Font = new Font("Segoe UI", 8.25f, FontStyle.Regular, GraphicsUnit.Point, 0);
		Label5.ForeColor = Color.WhiteSmoke;
		Label5.Location = new Point(12, 225);
		Label5.Name = "Label5";
		Label5.Size = new Size(60, 17);
		Label5.TabIndex = 4;
		Label5.Text = "Copyright";
		//
		//lblProductCopyrightHeading
		//
		lblProductCopyrightHeading.AutoSize = true;
		lblProductCopyrightHeading.BackColor = Color.Transparent;
		lblProductCopyrightHeading.Font = new Font("Segoe UI", 8.25f, FontStyle.Regular, GraphicsUnit.Point, 0);
		lblProductCopyrightHeading.ForeColor = Color.WhiteSmoke;
		lblProductCopyrightHeading.Location = new Point(12, 241);
		lblProductCopyrightHeading.Name = "lblProductCopyrightHeading";
		lblProductCopyrightHeading.Size = new Size(56, 17);
		lblProductCopyrightHeading.TabIndex = 5;
		lblProductCopyrightHeading.Text = "Product ";
		//
		//lblRegMessage
		//
		lblRegMessage.AutoSize = true;
		lblRegMessage.BackColor = Color.Transparent;
		lblRegMessage.Font = new Font("Segoe UI", 8.25f, FontStyle.Regular, GraphicsUnit.Point, 0);
		lblRegMessage.ForeColor = Color.WhiteSmoke;
		lblRegMessage.Location = new Point(12, 256);
		lblRegMessage.Name = "lblRegMessage";
		lblRegMessage.Size = new Size(66, 17);
		lblRegMessage.TabIndex = 6;
		lblRegMessage.Text = "Reg Message";
		//
		//lblCopyrightTitle
		//
		lblCopyrightTitle.AutoSize = true;
		lblCopyrightTitle.Font = new Font("Segoe UI", 8.25f, FontStyle.Regular, GraphicsUnit.Point, 0);
		lblCopyrightTitle.ForeColor = Color.FromArgb(64, 64, 64);
		lblCopyrightTitle.Location = new Point(5, 6);
		lblCopyrightTitle.Name = "lblCopyrightTitle";
		lblCopyrightTitle.Size = new Size(130, 17);
		lblCopyrightTitle.TabIndex = 55;
		lblCopyrightTitle.Text = "Copyright Information";
		lblCopyrightTitle.Click += new EventHandler(lblHelpSupport_Click);
		//
		//lblLoginTo
		//
		lblLoginTo.AutoSize = true;
		lblLoginTo.BackColor = Color.Transparent;
		lblLoginTo.Font = new Font("Segoe UI", 8.25f, FontStyle.Regular, GraphicsUnit.Point, 0);
		lblLoginTo.ForeColor = Color.FromArgb(64, 64, 64);
		lblLoginTo.Location = new Point(279, 95);
		lblLoginTo.Name = "lblLoginTo";
		lblLoginTo.Size = new Size(46, 17);
		lblLoginTo.TabIndex = 56;
		lblLoginTo.Text = "Login";
		//
		//Label21
		//
		Label21.AutoSize = true;
		Label21.BackColor = Color.Transparent;
		Label21.Font = new Font("Segoe UI", 8.25f, FontStyle.Regular, GraphicsUnit.Point, 0);
		Label21.ForeColor = Color.FromArgb(64, 64, 64);
		Label21.Location = new Point(279, 125);
		Label21.Name = "Label21";
		Label21.Size = new Size(75, 17);
		Label21.TabIndex = 58;
		Label21.Text = "Password :";
		//
		//lblLoginType
		//
		lblLoginType.BackColor = Color.Transparent;
		lblLoginType.Font = new Font("Segoe UI", 8.25f, FontStyle.Bold, GraphicsUnit.Point, 0);
		lblLoginType.ForeColor = Color.WhiteSmoke;
		lblLoginType.Location = new Point(358, 227);
		lblLoginType.Name = "lblLoginType";
		lblLoginType.Size = new Size(131, 26);
		lblLoginType.TabIndex = 59;
		lblLoginType.Text = "Trial";
		lblLoginType.TextAlign = ContentAlignment.MiddleRight;
		//
		//Label3
		//
		Label3.Anchor = AnchorStyles.Right;
		Label3.BackColor = Color.Transparent;
		Label3.Font = new Font("Segoe UI", 8.25f, FontStyle.Regular, GraphicsUnit.Point, 0);
		Label3.ForeColor = Color.WhiteSmoke;
		Label3.Location = new Point(294, 243);
		Label3.Name = "Label3";
		Label3.Size = new Size(195, 28);
		Label3.TabIndex = 60;
		Label3.Text = "Label3";
		Label3.TextAlign = ContentAlignment.MiddleRight;
		//
		//_CmdOpts_2
		//
		_CmdOpts_2.AutoSize = true;
		_CmdOpts_2.BackColor = Color.Transparent;
		_CmdOpts_2.FlatAppearance.BorderColor = Color.White;
		_CmdOpts_2.FlatAppearance.MouseOverBackColor = Color.Gainsboro;
		_CmdOpts_2.FlatStyle = FlatStyle.Flat;
		_CmdOpts_2.Font = new Font("Segoe UI", 8.25f, FontStyle.Bold, GraphicsUnit.Point, 0);
		_CmdOpts_2.ForeColor = Color.FromArgb(64, 64, 64);
		_CmdOpts_2.Location = new Point(482, -2);
		_CmdOpts_2.Name = "_CmdOpts_2";
		_CmdOpts_2.Size = new Size(31, 32);
		_CmdOpts_2.TabIndex = 3;
		_CmdOpts_2.Text = "X";
		_CmdOpts_2.UseVisualStyleBackColor = false;
		_CmdOpts_2.Click += new EventHandler(_CmdOpts_2_Click);
		//
		//lnkregister
		//
		lnkregister.AutoSize = true;
		lnkregister.BackColor = Color.Transparent;
		lnkregister.Font = new Font("Segoe UI", 8.25f, FontStyle.Bold, GraphicsUnit.Point, 0);
		lnkregister.ForeColor = Color.Black;
		lnkregister.LinkBehavior = LinkBehavior.HoverUnderline;
		lnkregister.LinkColor = Color.IndianRed;
		lnkregister.Location = new Point(275, 225);
		lnkregister.Name = "lnkregister";
		lnkregister.Size = new Size(106, 17);
		lnkregister.TabIndex = 61;
		lnkregister.TabStop = true;
		lnkregister.Text = "Click here to register";
		lnkregister.Visible = false;
		//
		//frmLogin
		//
		AcceptButton = cmdExit;
		AutoScaleDimensions = new SizeF(9.0f, 17.0f);
		AutoScaleMode = AutoScaleMode.Font;
		BackColor = Color.White;
		BackgroundImage = solraDex.Properties.Resources.login_1;
		BackgroundImageLayout = ImageLayout.None;
		ClientSize = new Size(514, 275);
		ControlBox = false;
		Controls.Add(lblLoginType);
		Controls.Add(lnkregister);
		Controls.Add(Label3);
		Controls.Add(txtUserName);
		Controls.Add(lblLoginTo);
		Controls.Add(Label21);
		Controls.Add(txtPassword);
		Controls.Add(lblCopyrightTitle);
		Controls.Add(_CmdOpts_2);
		Controls.Add(PicThinClient);
		Controls.Add(lblRegMessage);
		Controls.Add(lblProductCopyrightHeading);
		Controls.Add(Label5);
		Controls.Add(cmdExit);
		DoubleBuffered = true;
		Font = new Font("Segoe UI", 8.25f, FontStyle.Regular, GraphicsUnit.Point, 0);
		FormBorderStyle = FormBorderStyle.None;
		MaximizeBox = false;
		MinimizeBox = false;
		Name = "frmLogin";
		StartPosition = FormStartPosition.CenterScreen;
		Text = "Login";
		TransparencyKey = Color.OliveDrab;
		((System.ComponentModel.ISupportInitialize)ErrProvider).EndInit();
		((System.ComponentModel.ISupportInitialize)PicThinClient).EndInit();
		ResumeLayout(false);
		PerformLayout();
	}

	/// <summary>
	/// The "X" button, which leaves through ExitApplication.
	/// </summary>
	private void _CmdOpts_2_Click(object sender, EventArgs e)
	{
		ExitApplication();
	}

	private void frmLogin_Closing(object eventSender, System.ComponentModel.CancelEventArgs eventArgs)
	{
		try {
			// The close is never cancelled here; only the shared LoginForm reference is reset.
			AppConfig.SessionHolder.LoginForm = null;
		} catch (Exception ex) {
			ProjectData.SetProjectError(ex);
			Interaction.MsgBox(ex.Message, Constants.vbCritical, "Error...");
			ProjectData.ClearProjectError();
		}
	}

	private void frmLogin_Activated(object eventSender, EventArgs eventArgs)
	{
		// Runs on every activation, not only the first.
		ApplicationRoot.WindowRegistry.WindowSet.frmWelcomeSplash.Close();
	}

	private void frmLogin_Load(object eventSender, EventArgs eventArgs)
	{
		try {
			// The form stays hidden while labels and licence data are prepared and is shown again
			// at the end of the try block. An exception before then skips that Show call.
			this.Hide();
			lblLoginType.Text = "";
			Label3.Text = "";
			txtPassword.Focus();
			// A processedCount of 1 or 2 selects a product variant; any other value leaves the
			// licence product unchanged.
			switch (ReportHelpers.processedCount) {
				case 1:
					AppStartup2.SetLicenseProduct("<product_variant_1>");
					break;
				case 2:
					AppStartup2.SetLicenseProduct("<product_variant_2>");
					break;
			}
			// With elapsedTicks at zero, the password box is prefilled with "pass" and the user
			// box with "Pass". wf_Isvalid accepts "pass" in the password box.
			if (ReportHelpers.elapsedTicks == 0L) {
				AppStartup2.SetLicenseExpiry("template.rpg");
				txtPassword.Text = "pass";
				txtUserName.Text = "Pass";
			}
			AppStartup2.SetLicenseStatus("Error...");
			AppStartup2.SetLicenseOwner(AppStartup2.UserName + ",OS=" + AppStartup2.ServerName + ", HD=" + AppStartup2.DatabaseName);
			// elapsedTicks chooses the .rpg file passed to SetLicenseExpiry and whether an expiry
			// date is shown. Values 4 and unlisted values change nothing. Cases 1 and 5 never hide
			// lblRegMessage, so with an empty date it keeps its designer visibility. For example,
			// with 2 and an empty ExpiryDate the label ends hidden with its old text.
			switch (ReportHelpers.elapsedTicks) {
				case 0:
					lblRegMessage.Visible = false;
					AppStartup2.SetLicenseExpiry("template.rpg");
					break;
				case 1:
					AppStartup2.SetLicenseExpiry("ProTrial.rpg");
					if (Strings.Len(AppStartup2.LicenseInfo.ExpiryDate) == 0)
						break;
					lblRegMessage.Visible = true;
					// Conversions.ToDate throws on text it cannot read as a date, which sends
					// control to the catch before Show runs.
					lblRegMessage.Text = "Trial Version Expiry Date :" + Strings.Format(Conversions.ToDate(AppStartup2.LicenseInfo.ExpiryDate), "Short Date");
					break;
				case 2:
					AppStartup2.SetLicenseExpiry("Trial.rpg");
					lblRegMessage.Visible = false;
					if (Strings.Len(AppStartup2.LicenseInfo.ExpiryDate) == 0)
						break;
					lblRegMessage.Visible = true;
					lblRegMessage.Text = "Expiry Date :" + Strings.Format(Conversions.ToDate(AppStartup2.LicenseInfo.ExpiryDate), "Short Date");
					break;
				case 3:
					AppStartup2.SetLicenseExpiry("Pro.rpg");
					lblRegMessage.Visible = false;
					if (Strings.Len(AppStartup2.LicenseInfo.ExpiryDate) == 0)
						break;
					lblRegMessage.Visible = true;
					lblRegMessage.Text = "Expiry Date :" + Strings.Format(Conversions.ToDate(AppStartup2.LicenseInfo.ExpiryDate), "Short Date");
					break;
				case 4:
					break;
				case 5:
					AppStartup2.SetLicenseExpiry("Reseller.rpg");
					if (Strings.Len(AppStartup2.LicenseInfo.ExpiryDate) == 0)
						break;
					lblRegMessage.Visible = true;
					lblRegMessage.Text = "Expiry Date :" + Strings.Format(Conversions.ToDate(AppStartup2.LicenseInfo.ExpiryDate), "Short Date");
					break;
			}
			// Customer details appear only when ProID is non-empty; otherwise both labels stay
			// blank from the start of Load.
			if (Strings.Len(AppStartup2.LicenseInfo.ProID) != 0) {
				lblLoginType.Text = AppStartup2.LicenseInfo.CusID + ", HD=" + AppStartup2.LicenseInfo.ProID;
				Label3.Text = AppStartup2.LicenseInfo.Customername;
			}
			Text = AppStartup2.GetLicenseKey() + " - Version " + AppStartup2.GetLicenseProduct() + " Help";
			Label5.Text = AppStartup2.GetLicenseKey() + " - Powered By fenledor" + AppStartup2.GetLicenseOwner();
			lblProductCopyrightHeading.Text = AppStartup2.GetLicenseProduct() + "    " + AppStartup2.GetLicenseExpiry() + " Help";
			// Under terminal services the Login button is disabled. It is also the form's
			// AcceptButton, so neither a click nor Enter starts a login.
			if (ClsTerminalServices.IsTerminalServices()) {
				PicThinClient.Visible = true;
				cmdExit.Enabled = false;
				Interaction.MsgBox("You are using Citrix or RDP environment.Please switch off the Terminal Services or Citrix here and run the software locally.Try again!!", Constants.vbExclamation, "Error...");
			}
			AppStartup2.ProductKey = "Support Mail from ValdeRia " + AppStartup2.GetLicenseKey() + " " + AppStartup2.GetLicenseProduct() + " User";
			Show();
		} catch (Exception ex) {
			ProjectData.SetProjectError(ex);
			Interaction.MsgBox(ex.Message, Constants.vbCritical, "Error...");
			ProjectData.ClearProjectError();
		}
	}

	/// <summary>
	/// Shows a wait cursor while the page is launched through the shell, then exits the
	/// application.
	/// </summary>
	private void cmdExit_Click(object eventSender, EventArgs eventArgs)
	{
		try {
			Cursor = Cursors.WaitCursor;
			StartInternetExpression("https://www.valderia.example/login/read/index344.html");
			Cursor = Cursors.Arrow;
			Application.Exit();
		} catch (Exception ex) {
			ProjectData.SetProjectError(ex);
			Interaction.MsgBox(ex.Message, Constants.vbCritical, "Error...");
			ProjectData.ClearProjectError();
		}
	}

	private void lblCopyrightTitle_LinkClicked(object eventSender, LinkLabelLinkClickedEventArgs eventArgs)
	{
		Cursor = Cursors.WaitCursor;
		StartInternetExpression("https://www.valderia.example/login/read/index344.html");
		Cursor = Cursors.Arrow;
	}

	private void Label23_Click(object eventSender, EventArgs eventArgs)
	{
	}

	private void lblCopyrightTitle_Click(object eventSender, EventArgs eventArgs)
	{
		StartInternetExpression("https://www.valderia.example/login/read/index344.html");
	}
	/// <summary>
	/// The result is true only when both boxes are non-blank after trimming and the trimmed,
	/// lower-cased password equals "pass" or the lower-cased AdminPassword setting. The user name's
	/// content is not compared here. For example, "  PASS " passes with any non-blank user name.
	/// </summary>
	public bool wf_Isvalid()
	{
		bool functionReturnValue = false;
		try {
			functionReturnValue = true;
			if (Strings.Trim(txtUserName.Text) == "")
				functionReturnValue = false;
			if (Strings.Trim(txtPassword.Text) == "")
				functionReturnValue = false;
			// The non-short-circuit & evaluates both comparisons every time.
			if (Strings.Trim(Strings.LCase(txtPassword.Text)) != "pass" & Strings.Trim(Strings.LCase(txtPassword.Text)) != Strings.LCase(LicenseConfig.Setting("AdminPassword"))) {
				functionReturnValue = false;
			}
			if (functionReturnValue) {
				functionReturnValue = true;
				return functionReturnValue;
			}
			Interaction.MsgBox("Identification Failure. Please Check Your User Name and Password !", Constants.vbCritical, "Login Error");
			txtPassword.Focus();
			// An empty LicenseServer makes PB_Login generate a new token after pb_Login returns.
			AppStartup2.LicenseServer = "";
			_attempt = _attempt + 1;
			functionReturnValue = false;
			return functionReturnValue;
		} catch (Exception ex) {
			ProjectData.SetProjectError(ex);
			Interaction.MsgBox(ex.Message, Constants.vbCritical, "Error...");
			ProjectData.ClearProjectError();
		}
		return functionReturnValue;
	}
	/// <summary>
	/// Only returns focus to the password box; no text is cleared.
	/// </summary>
	public void wp_Clear()
	{
		try {
			txtPassword.Focus();
		} catch (Exception ex) {
			ProjectData.SetProjectError(ex);
			Interaction.MsgBox(ex.Message, Constants.vbCritical, "Error...");
			ProjectData.ClearProjectError();
		}
	}
	/// <summary>
	/// UseShellExecute lets the operating system open the link with its default handler.
	/// Process.Start can return null when no new process is started, hence the null-conditional
	/// Dispose.
	/// </summary>
	private void StartInternetExpression(string Link)
	{
		try {
			ProcessStartInfo PS = new ProcessStartInfo();
			PS.FileName = Link;
			PS.UseShellExecute = true;
			PS.WindowStyle = ProcessWindowStyle.Maximized;
			Process.Start(PS)?.Dispose();
		} catch (Exception ex) {
			ProjectData.SetProjectError(ex);
			Interaction.MsgBox(ex.Message, Constants.vbCritical, "Error...");
			ProjectData.ClearProjectError();
		}
	}
	/// <summary>
	/// Reads only the first row of no_Company_NE. The result is true only when CFCNoS compares
	/// equal to 1 under Visual Basic object comparison. An empty table returns false.
	/// </summary>
	private bool IsRegistrationUpdated()
	{
		DataTable rs = new DataTable();
		bool functionReturnValue = false;
		try {
			clsDataStore.Access.FillStatement("Select * from no_Company_NE", ref rs);
			if (rs.Rows.Count <= 0)
				return functionReturnValue;
			if (!Operators.ConditionalCompareObjectEqual(1, rs.Rows[0]["CFCNoS"], false)) {
				functionReturnValue = false;
				return functionReturnValue;
			}
			functionReturnValue = true;
			return functionReturnValue;
		} catch (Exception ex) {
			ProjectData.SetProjectError(ex);
			Interaction.MsgBox(ex.Message, Constants.vbCritical, "Error...");
			ProjectData.ClearProjectError();
		} finally {
			// Only drops the local reference; the table is not disposed.
			rs = null;
		}
		return functionReturnValue;
	}

	/// <summary>
	/// Nothing runs without Reportaxe.rmd in DataPath. After validation, wp_Retrieve sets
	/// TimeOffset to -1 for the built-in administrator, which opens the main window directly. A
	/// positive TimeOffset with an empty Productnamex goes through IsLoginUpdateExpression.
	/// Everything else is refused. For example, a TimeOffset of 5 with Productnamex "x" reaches the
	/// last branch, shows no message and only refocuses.
	/// </summary>
	private void pb_Login()
	{
		try {
			if (!File.Exists(LicenseConfig.InstallPaths.DataPath + "\\Reportaxe.rmd"))
				Interaction.MsgBox("Database file is not found.Please re-install the software...!", Constants.vbCritical, "Error...");
			else if (wf_Isvalid()) {
				wp_Retrieve();
				if (ReportHelpers.TimeOffset > 0L & Strings.Len(Productnamex) == 0) {
					IsLoginUpdateExpression();
				} else if (ReportHelpers.TimeOffset == -1L) {
					AppStartup2.ShowMainFormFor(AppStartup2.StartupMode.LoginSuccessforAdministration);
					pzw_TransactionMenu();
					AppStartup2.LoadBackupFolder();
					AppStartup2.LoadCurrency();
				} else {
					if (Strings.Len(Productnamex) == 0) {
						Interaction.MsgBox("This Copy is already in Use..Cannot login!!", Constants.vbCritical, "Error...");
					}
					wp_Clear();
				}
				// Counts validated presses as well, including ones that succeed.
				_attempt = _attempt + 1;
			}
		} catch (Exception ex) {
			ProjectData.SetProjectError(ex);
			Interaction.MsgBox(ex.Message, Constants.vbCritical, "Error...");
			ProjectData.ClearProjectError();
		}
	}

	/// <summary>
	/// The password is copied into ReportHelpers.StatusText before the attempt limit is checked.
	/// Because each press raises _attempt by one, presses one to three run pb_Login and the fourth
	/// ends the process through EndApp.
	/// </summary>
	private void PB_Login()
	{
		try {
			ReportHelpers.StatusText = txtPassword.Text;
			if (_attempt < 3) {
				pb_Login();
				// Runs after successful non-administrator logins too, whenever LicenseServer is
				// empty, creating a token and applying the update.
				if (Strings.Len(AppStartup2.LicenseServer) == 0 & !(ReportHelpers.TimeOffset == -1L)) {
					AppStartup2.LicenseServer = ReportHelpers.CreateRandomToken();
					ReportHelpers.ApplyUpdate();
				}
			} else {
				Interaction.MsgBox("You have exceeded the maximum number of login attempts.", Constants.vbCritical, "Error...");
				cmdExit.Enabled = false;
				ProjectData.EndApp();
			}
		} catch (Exception ex) {
			ProjectData.SetProjectError(ex);
			Interaction.MsgBox(ex.Message, Constants.vbCritical, "Error...");
			ProjectData.ClearProjectError();
		}
	}
	/// <summary>
	/// Either marks the administrator with a TimeOffset of -1 or loads the employee row into
	/// session state. That state must be set before pb_Login tests TimeOffset and Productnamex.
	/// </summary>
	public void wp_Retrieve()
	{
		DataTable rs = new DataTable();
		try {
			// The built-in administrator's name and password are the program's settings.
			if (txtPassword.Text == LicenseConfig.Setting("AdminPassword") & txtUserName.Text == LicenseConfig.Setting("AdminUser")) {
				ReportHelpers.TimeOffset = -1;
			} else {
				// Single quotes are doubled so a quote typed in either box stays inside the SQL
				// string literal. The password box is matched against the name column and the user
				// box against the code column.
				string NeTmpID = Strings.Trim(txtPassword.Text.Replace("'", "''"));
				string StrUserName = Strings.Trim(txtUserName.Text.Replace("'", "''"));
				clsDataStore.Access.FillStatement("select code,name,xtz,role from emp_EMP_NE where name='" + NeTmpID + "' and code='" + StrUserName + "'", ref rs);
				if (rs.Rows.Count > 0) {
					// xtz feeds both TimeOffset and the session's UserLevel.
					ReportHelpers.TimeOffset = Conversions.ToLong(rs.Rows[0]["xtz"]);
					AppConfig.SessionHolder.UserLevel = Conversions.ToLong(rs.Rows[0]["xtz"]);
					AppConfig.SessionHolder.UserCode = Conversions.ToString(rs.Rows[0]["code"]);
					Productnamex = Conversions.ToString(Interaction.IIf(Information.IsDBNull(rs.Rows[0]["role"]), "", rs.Rows[0]["role"]));
				} else {
					// No matching row leaves TimeOffset at 0, which pb_Login refuses.
					ReportHelpers.TimeOffset = 0;
				}
				// Answering Yes resets the stored value and ends the process. Answering No
				// returns, and pb_Login then refuses silently because Productnamex is non-empty.
				if (Strings.Len(Productnamex) != 0) {
					if (Interaction.MsgBox("This User ID already in use in another computer.Wait till the user lock is expired (3 mins)...!If your colleague does not working means we will clear the user to use this computer as a current user...Is that ok??", Constants.vbYesNo | Constants.vbCritical, "Error...") == Constants.vbYes) {
						ReportHelpers.UpdateStoredValue();
						Interaction.MsgBox("Now This user can use updated data immediately in another computer...Updated...Status...!!!", Constants.vbInformation, "Error...");
						ProjectData.EndApp();
					}
				}
			}
			return;
		} catch (Exception ex) {
			ProjectData.SetProjectError(ex);
			Interaction.MsgBox(ex.Message, Constants.vbCritical, "Error...");
			ProjectData.ClearProjectError();
		} finally {
			rs = null;
		}
	}
	/// <summary>
	/// The checks run in order and the first match wins. Application.Exit returns to this method,
	/// so the checks after a registration failure still run.
	/// </summary>
	private void IsLoginUpdateExpression()
	{
		try {
			if (!IsRegistrationUpdated()) {
				Interaction.MsgBox("Incorrect Company Registration Information...please re-enter the registration information...Try Again!!!!", Constants.vbCritical, "Error...");
				Application.Exit();
			}
			if (ClsTerminalServices.IsTerminalServices()) {
				PicThinClient.Visible = true;
			} else {
				PicThinClient.Visible = false;
			}
			// Only an unregistered copy with elapsedTicks 3 gets the expiry prompt here. Other
			// unregistered values fall through to the next checks.
			if (!AppStartup2.LicenseInfo.IsRegistered() & ReportHelpers.elapsedTicks == 3L) {
				if (Interaction.MsgBox("Your Trial version has expired...!!!Please purchase from LorsaRix or their Sub-Dealers to use these software...\r\nAre you upgraded new to Pro version in this computer?", Constants.vbYesNo | Constants.vbCritical, "Error...") == Constants.vbYes) {
					ApplicationRoot.WindowRegistry.WindowSet.frmRegister.Show();
				}
			} else if (ReportHelpers.elapsedTicks == 0) {
				// With elapsedTicks 0, a processedCount of 4 gets the expiry prompt and any other
				// value opens the main window.
				if (ReportHelpers.processedCount == 4) {
					if (Interaction.MsgBox("Your Trial version has expired...!!!Please purchase from LorsaRix or their Sub-Dealers to use these software...\r\nAre you upgraded new to Pro version in this computer?", Constants.vbYesNo | Constants.vbCritical, "Error...") == Constants.vbYes) {
						ApplicationRoot.WindowRegistry.WindowSet.frmRegister.Show();
					}
				} else {
					ApplicationRoot.WindowRegistry.WindowSet.frmMain.Show();
					this.Hide();
				}
			} else if ((AppStartup2.LicenseInfo.Productname ?? "") != (AppStartup2.GetLicenseKey() ?? "")) {
				// The second question is asked only after Yes to the first, and registration opens
				// only after Yes to both.
				if (Interaction.MsgBox("Sorry... this Registration key should be entered for a " + AppStartup2.GetLicenseKey() + "  product but this software is Registered for  \r\n" + "as a " + AppStartup2.LicenseInfo.Productname + "  product so you cannot use this key for this software...", Constants.vbYesNo | Constants.vbCritical, "Error...") == Constants.vbYes && Interaction.MsgBox("Do you want to Register this product?", Constants.vbYesNo | Constants.vbCritical, "Error...") == Constants.vbYes) {
					ApplicationRoot.WindowRegistry.WindowSet.frmRegister.Show();
					Interaction.MsgBox("Register this product with a licence regiustation keys that meant for this product. Go to Help and Contact our Distributor to obtain correct license key.", Constants.vbCritical, "Error...");
				}
			} else if ((AppStartup2.LicenseInfo.ProductVersion ?? "") != (AppStartup2.GetLicenseOwner() ?? "")) {
				if (Interaction.MsgBox("Sorry... this Registration key should be entered for a " + AppStartup2.GetLicenseOwner() + "  Product Version  but this software is Registered for Version \r\n" + AppStartup2.LicenseInfo.ProductVersion + "  product so you cannot use this key for this software...", Constants.vbYesNo | Constants.vbCritical, "Error...") == Constants.vbYes && Interaction.MsgBox("Do you want to Register this product?", Constants.vbYesNo | Constants.vbCritical, "Error...") == Constants.vbYes) {
					ApplicationRoot.WindowRegistry.WindowSet.frmRegister.Show();
				}
			} else if ((AppStartup2.LicenseInfo.ProductEdition ?? "") != (AppStartup2.GetLicenseProduct() ?? "")) {
				if (Interaction.MsgBox("Sorry... this Registration key should be entered for a " + AppStartup2.GetLicenseProduct() + " Edition but this software is Registered for Edition " + AppStartup2.LicenseInfo.ProductEdition + "  product so you cannot use this key for this software...", Constants.vbYesNo | Constants.vbCritical, "Error...") == Constants.vbYes && Interaction.MsgBox("Do you want to Register this product?", Constants.vbYesNo | Constants.vbCritical, "Error...") == Constants.vbYes) {
					ApplicationRoot.WindowRegistry.WindowSet.frmRegister.Show();
				}
			} else if (!AppStartup2.LicenseInfo.IsActive()) {
				if (Interaction.MsgBox("The software is " + AppStartup2.LicenseInfo.Status + " Do you want to Register this product?", Constants.vbYesNo | Constants.vbCritical, "Error...") == Constants.vbYes) {
					ApplicationRoot.WindowRegistry.WindowSet.frmRegister.Show();
				}
			} else if (AppStartup2.LicenseInfo.GetExpiryDays() <= 7L) {
				ApplicationRoot.WindowRegistry.WindowSet.frmAMCExpired.Show();
				this.Hide();
			} else {
				AppStartup2.ShowMainFormFor(AppStartup2.StartupMode.LoginSuccessforAdministration);
				pzw_TransactionMenu();
				AppStartup2.LoadBackupFolder();
				AppStartup2.LoadCurrency();
			}
		} catch (Exception ex) {
			ProjectData.SetProjectError(ex);
			Interaction.MsgBox(ex.Message, Constants.vbCritical, "Error...");
			ProjectData.ClearProjectError();
		}
	}

	/// <summary>
	/// Used by both successful login paths to open the main window.
	/// </summary>
	private void pzw_TransactionMenu()
	{
		try {
			ApplicationRoot.WindowRegistry.WindowSet.frmMain.Show();
		} catch (Exception ex) {
			ProjectData.SetProjectError(ex);
			Interaction.MsgBox(ex.Message, Constants.vbCritical, "Error...");
			ProjectData.ClearProjectError();
		}
	}

	/// <summary>
	/// Screen position of the last mouse sample and whether the left edge of a drag is in progress;
	/// these let the borderless window be moved.
	/// </summary>
	private Point mousepos;
	private bool drag;

	protected override void OnMouseDown(MouseEventArgs e)
	{
		base.OnMouseDown(e);
		mousepos = Control.MousePosition;
		drag = true;
	}

	protected override void OnMouseMove(MouseEventArgs e)
	{
		base.OnMouseMove(e);
		if (drag) {
			// The window moves by the change since the last sample, and mousepos is updated so
			// each step is incremental. For example, pressing at (100,100) and moving to (110,95)
			// moves the form 10 pixels right and 5 up. These overrides fire only over the form's
			// own surface, not over child controls.
			int deltax = Control.MousePosition.X - mousepos.X;
			int deltay = Control.MousePosition.Y - mousepos.Y;
			Left = Left + deltax;
			Top = Top + deltay;
			mousepos = Control.MousePosition;
		}
	}

	protected override void OnMouseUp(MouseEventArgs e)
	{
		base.OnMouseUp(e);
		drag = false;
	}

	private void Label6_Click(object eventSender, EventArgs eventArgs)
	{
		this.Cursor = Cursors.WaitCursor;
		StartInternetExpression("https://www.valderia.example/login/read/index344.html");
		this.Cursor = Cursors.Arrow;
	}

	/// <summary>
	/// The Login button's Click event is wired here, and Enter reaches it through AcceptButton.
	/// </summary>
	private void cmdOpts_Click(object eventSender, EventArgs eventArgs)
	{
		try {
			PB_Login();
		} catch (Exception ex) {
			ProjectData.SetProjectError(ex);
			Interaction.MsgBox(ex.Message, Constants.vbCritical, "Error...");
			ProjectData.ClearProjectError();
		}
	}

	private void _CmdOpts_1_Click(object eventSender, EventArgs eventArgs)
	{
		try {
			ExitApplication();
		} catch (Exception ex) {
			ProjectData.SetProjectError(ex);
			Interaction.MsgBox(ex.Message, Constants.vbCritical, "Error...");
			ProjectData.ClearProjectError();
		}
	}

	/// <summary>
	/// Application.Exit returns to this method, so the shell launch below still runs for
	/// elapsedTicks 0 or 1. The | operator evaluates both comparisons.
	/// </summary>
	private void ExitApplication()
	{
		try {
			Application.Exit();
			if (ReportHelpers.elapsedTicks == 0 | ReportHelpers.elapsedTicks == 1) {
				StartInternetExpression("https://www.valderia.example/login/read/index344.html");
			}
		} catch (Exception ex) {
			ProjectData.SetProjectError(ex);
			Interaction.MsgBox(ex.Message, Constants.vbCritical, "Error...");
			ProjectData.ClearProjectError();
		}
	}

	private void lblHelpSupport_Click(object eventSender, EventArgs eventArgs)
	{
		StartInternetExpression("https://www.valderia.example/login/read/index344.html");
	}
}
