/*
 * Runs the MDI main window: its menu opens an orders dialog, a single control panel child, a
 * registration child, the help file, and database backup and restore. Backup zips the
 * RestoreDatabase and BackupDatabase folders under LicenseConfig.Default.PrintPath into a dated
 * subfolder of the backup folder; when that folder is missing it asks for one and stores it in the
 * Filelocation table. Restore extracts a chosen zip, copies FrmSoftware.md back, empties
 * BackupDatabase, writes a CompanyDetails row and exits. Load starts Timer1, whose ticks compare a
 * fetched value with the licence server string and close the application on a mismatch. Closing
 * this form ends the application unless ReopenMainForm_Click first detaches that handler.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.Data;
using System.Timers;
using System.IO;
using Infragistics.Win;
using System.Resources;
using KellermanSoftware.SharpZipWrapper;
using AppShell;
using ReportDates;

namespace solraDex
{
    public partial class frmMain : System.Windows.Forms.Form
    {

        public frmMain()
        {
            // Both handlers are attached before InitializeComponent. The closed handler makes
            // closing this form end the application, and ReopenMainForm_Click removes exactly this
            // subscription.
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.frmMain_Closed);
            this.Load += new System.EventHandler(this.frmMain_Load);
            // flgRestored becomes true only in RestoreDatabase, just before the application exits.
            flgRestored = false;
            InitializeComponent();
            // This must follow InitializeComponent, which creates MenuStrip1. The custom renderer
            // replaces the designer's Professional render mode and fills the background of a
            // selected item with RGB(0, 114, 211).
            MenuStrip1.Renderer = new MenuItemRenderer();
        }

        private void mnuMaster_Click(System.Object sender, System.EventArgs e)
        {
            // window1 is shown modally and is not an MDI child, so the main menu is blocked until
            // it closes.
            window1 dialog = new window1();
            dialog.ShowDialog();
        }

        private void mnuControlPanel_Click(System.Object sender, System.EventArgs e)
        {
        }

        private void mnuControlPanel_MouseEnter(object sender, System.EventArgs e)
        {
            // The enter and leave handlers all set black, so the text colour stays fixed whatever
            // the hover state. The hover highlight comes from MenuItemRenderer.
            mnuControlPanel.ForeColor = System.Drawing.Color.Black;
        }

        private void mnuControlPanel_MouseLeave(object sender, System.EventArgs e)
        {
            mnuControlPanel.ForeColor = System.Drawing.Color.Black;
        }

        private void BackUpToolStripMenuItem_Click(object sender, System.EventArgs e)
        {
        }

        private void BackUpToolStripMenuItem_MouseEnter(object sender, System.EventArgs e)
        {
            BackUpToolStripMenuItem.ForeColor = System.Drawing.Color.Black;
        }

        private void BackUpToolStripMenuItem_MouseLeave(object sender, System.EventArgs e)
        {
            BackUpToolStripMenuItem.ForeColor = System.Drawing.Color.Black;
        }

        private void BackupMenuItem_MouseEnter(object sender, System.EventArgs e)
        {
            BackupMenuItem.ForeColor = System.Drawing.Color.Black;
        }

        private void BackupMenuItem_MouseLeave(object sender, System.EventArgs e)
        {
            BackupMenuItem.ForeColor = System.Drawing.Color.Black;
        }

        private void BackupMenuItem_MouseDown(object sender, MouseEventArgs e)
        {
        }

        private void RegisterMenuItem_MouseEnter(object sender, System.EventArgs e)
        {
            RegisterMenuItem.ForeColor = System.Drawing.Color.Black;
        }

        private void RegisterMenuItem_MouseLeave(object sender, System.EventArgs e)
        {
            RegisterMenuItem.ForeColor = System.Drawing.Color.Black;
        }

        private void BackupDatabaseMenuItem_MouseEnter(object sender, System.EventArgs e)
        {
            BackupDatabaseMenuItem.ForeColor = System.Drawing.Color.Black;
        }

        private void BackupDatabaseMenuItem_MouseLeave(object sender, System.EventArgs e)
        {
            BackupDatabaseMenuItem.ForeColor = System.Drawing.Color.Black;
        }

        private void RestoreMenuItem_MouseEnter(object sender, System.EventArgs e)
        {
            RestoreMenuItem.ForeColor = System.Drawing.Color.Black;
        }

        private void RestoreMenuItem_MouseLeave(object sender, System.EventArgs e)
        {
            RestoreMenuItem.ForeColor = System.Drawing.Color.Black;
        }

        private void AboutMnu_MouseEnter(object sender, System.EventArgs e)
        {
            AboutMnu.ForeColor = System.Drawing.Color.Black;
        }

        private void AboutMnu_MouseLeave(object sender, System.EventArgs e)
        {
            AboutMnu.ForeColor = System.Drawing.Color.Black;
        }

        private void UserLicenceDetailsToolStripMenuItem_MouseEnter(object sender, System.EventArgs e)
        {
            UserLicenceDetailsToolStripMenuItem.ForeColor = System.Drawing.Color.Black;
        }

        private void UserLicenceDetailsToolStripMenuItem_MouseLeave(object sender, System.EventArgs e)
        {
            UserLicenceDetailsToolStripMenuItem.ForeColor = System.Drawing.Color.Black;
        }

        private void HlpMnu_Click(object sender, System.EventArgs e)
        {
        }

        private void UserLicenceDetailsToolStripMenuItem_Click(System.Object sender, System.EventArgs e)
        {
            // ShellExecute catches its own errors, so the cursor is always restored, even when the
            // help file cannot be opened.
            this.Cursor = Cursors.WaitCursor;
            ShellExecute(frmHelp.HelpFilePath);
            this.Cursor = Cursors.Arrow;
        }

        private void UltraDockManager1_BeforeDockChange(System.Object sender, Infragistics.Win.UltraWinDock.BeforeDockChangeEventArgs e)
        {
        }
        private void BackupDatabase(string bkpath)
        {
            try
            {
                string DateValue;
                string timevalue;

                DateValue = DateTime.Now.ToShortDateString();
                timevalue = DateTime.Now.ToLongTimeString();
                string Newfoldername;
                string bakfoldername;
                Newfoldername = LicenseConfig.Default.PrintPath + "\\RestoreDatabase";
                bakfoldername = LicenseConfig.Default.PrintPath + "\\BackupDatabase";
                ZipHelper MyZip = new ZipHelper();
                // Backups are grouped by day. A folder named in the dd-MMM-yyyy pattern is created
                // under bkpath, and all backups made on the same day share it.
                bkpath = bkpath + "\\" + Strings.Format(DateTime.Today, "dd-MMM-yyyy").Replace("/", "-");
                if (!FolderExists(bkpath))
                {
                    CreateDir(bkpath);
                }

                // The short date and long time come from the current culture. Replacing / and :
                // keeps them valid in a file name; for example, a long time of 14:05:09 becomes
                // 14_05_09. Any other separator a culture uses is left as it is.
                DateValue = DateValue.Replace(@"/", "_");
                timevalue = timevalue.Replace(":", "_");
                string strFilesString;
                strFilesString = bkpath + "\\" + "jcsdbhostal_" + DateValue + "_" + timevalue + ".zip";
                fnReplaceSlahes(strFilesString, ref strFilesString);

                // The same zip path is passed to both calls, so the contents of both PrintPath
                // folders are aimed at one archive.
                MyZip.AddFilesToZip(strFilesString, Newfoldername, "", true, "");
                MyZip.AddFilesToZip(strFilesString, bakfoldername, "", true, "");
                // The message gives the full zip file path, not just the folder.
                Interaction.MsgBox("Database Backed Up Successfully in the Folder:- " + strFilesString, MsgBoxStyle.Information, "Backup/Restore");

                DateValue = null;
                timevalue = null;
                strFilesString = null;
                bkpath = null;
                MyZip = null;
            }
            catch (Exception ex)
            {
                // Any failure, including one from the zip step, is shown here and not rethrown.
                // Callers such as CreateBackup therefore cannot tell success from failure.
                Interaction.MsgBox(ex.Message, MsgBoxStyle.Critical, "Error");
            }
        }

        /// <summary>
        /// Returns the result of Directory.Exists. On any exception it shows the message and
        /// returns false.
        /// </summary>
        private bool FolderExists(string foldername)
        {
            bool FolderExists = false;
            try
            {
                if (Directory.Exists(foldername))
                {
                    FolderExists = true;
                    return FolderExists;
                }
                FolderExists = false;
                return FolderExists;
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(ex.Message, MsgBoxStyle.Critical, "Error");
                return FolderExists;
            }
        }

        /// <summary>
        /// Errors are shown and swallowed. The caller carries on and meets the missing folder at
        /// its next step.
        /// </summary>
        private void CreateDir(string foldername)
        {
            try
            {
                if (!Directory.Exists(foldername))
                {
                    Directory.CreateDirectory(foldername);
                }
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(ex.Message, MsgBoxStyle.Critical, "Error");
            }
        }

        /// <summary>
        /// With UseShellExecute the file opens in whatever program Windows associates with its
        /// type, so WhatFile can be a document rather than an executable. The process that
        /// Process.Start returns is disposed at once.
        /// </summary>
        private void ShellExecute(string WhatFile)
        {
            try
            {
                System.Diagnostics.ProcessStartInfo StartIt = new System.Diagnostics.ProcessStartInfo();

                StartIt.FileName = WhatFile;
                // Let windows open this file
                StartIt.UseShellExecute = true;
                StartIt.WindowStyle = System.Diagnostics.ProcessWindowStyle.Maximized;

                // With UseShellExecute, Process.Start can return null when no new process is
                // started, hence the null-conditional Dispose.
                System.Diagnostics.Process.Start(StartIt)?.Dispose();
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(ex.Message, MsgBoxStyle.Critical, "Error");
            }
        }

        /// <summary>
        /// The DialogResult is ignored and SelectedPath is returned either way. A cancelled fresh
        /// dialog gives an empty string, which CreateBackup treats as cancellation.
        /// </summary>
        private string fnGetFolderName()
        {
            System.Windows.Forms.FolderBrowserDialog dialog = new System.Windows.Forms.FolderBrowserDialog();
            dialog.ShowDialog();
            return dialog.SelectedPath;
        }

        /// <summary>
        /// The result is handed back through SlashesFileName. The return value is the empty
        /// retFileName on both the success and the error paths.
        /// </summary>
        private string fnReplaceSlahes(string FileName, ref string SlashesFileName)
        {
            string retFileName = "";
            try
            {
                FileName.Replace(@"/", @"\");
                FileName.Replace(@"/", @"\");
                FileName.Replace(@"/", @"\");
                FileName.Replace(@"/", @"\");
                FileName.Replace(@"/", @"\");
                FileName.Replace(@"/", @"\");
                FileName.Replace(@"/", @"\");
                FileName.Replace(@"/", @"\");
                SlashesFileName = FileName;
                return retFileName;
            }

            catch (Exception ex)
            {
                Interaction.MsgBox(ex.Message, MsgBoxStyle.Critical, "Error");
                return retFileName;
            }
        }

        private void RestoreDatabase()
        {
            try
            {
                OpenFileDialog FileBrowserPath = new OpenFileDialog();
                FileBrowserPath.RestoreDirectory = true;
                // Browsing starts in the stored backup folder. RestoreDirectory puts the process
                // working directory back after the dialog closes.
                FileBrowserPath.InitialDirectory =
                    AppStartup2.GetBackupFolder();
                FileBrowserPath.Filter = "zip (*.zip)|*.zip|All files (*.*)|*.*";
                FileBrowserPath.ShowDialog();

                // A cancelled dialog leaves FileName empty, so nothing on disk or in the database
                // is changed.
                if (FileBrowserPath.FileName != "")
                {
                    ZipHelper MyZip = new ZipHelper();
                    string SelectedPath = FileBrowserPath.FileName;
                    // Extraction goes to a temporary Restore ZIP folder under PrintPath, which is
                    // deleted once the needed file has been copied out. CreateDir swallows its own
                    // errors, so a failure there shows up at the extract step.
                    CreateDir(LicenseConfig.Default.PrintPath + "\\Restore ZIP");
                    MyZip.ExtractFilesFromZip(SelectedPath, LicenseConfig.Default.PrintPath + "\\Restore ZIP", "");
                    // This overwrites PrintPath\FrmSoftware.md with the archive's copy. If the
                    // extracted archive has no FrmSoftware.md at its root, File.Copy throws and
                    // the catch shows the error. Restore ZIP is then left in place and
                    // BackupDatabase is untouched.
                    System.IO.File.Copy(LicenseConfig.Default.PrintPath + "\\Restore ZIP\\FrmSoftware.md", LicenseConfig.Default.PrintPath + "\\FrmSoftware.md", true);
                    // BackupDatabase is emptied by deleting and recreating it. Directory.Delete
                    // throws if the folder is absent, which stops the restore after the copy and
                    // leaves Restore ZIP behind.
                    System.IO.Directory.Delete(LicenseConfig.Default.PrintPath + "\\BackupDatabase", true);
                    Directory.CreateDirectory(LicenseConfig.Default.PrintPath + "\\BackupDatabase");
                    Directory.Delete(LicenseConfig.Default.PrintPath + "\\Restore ZIP", true);
                    // The ADMIN = 2 row is written only after all the file steps succeed, and
                    // before the application exits.
                    clsDataStore.Access.UpdateStatement("Insert into CompanyDetails(ADMIN) values(2)");
                    flgRestored = true;
                    Interaction.MsgBox("Database Restored Successfully...Reopen the After 5/10 Seconds.", MsgBoxStyle.Information, "Restore Successfull");
                    // The program exits straight after the message, so the restored files are read
                    // only on the next start.
                    Application.Exit();
                }

                FileBrowserPath = null;
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(ex.Message, MsgBoxStyle.Critical, "Error");
            }
        }

        private bool CreateBackup()
        {
            bool tmpCreateBackup = false;
            string BackupPath;
            try
            {
                BackupPath = AppStartup2.GetBackupFolder();
                // When the stored folder exists, the backup runs at once. This is the only branch
                // that returns true, and true means only that BackupDatabase was called, since
                // that method reports its own failures.
                if (Directory.Exists(BackupPath))
                {
                    BackupDatabase(BackupPath);
                    tmpCreateBackup = true;
                    return tmpCreateBackup;
                }

                // The question defaults to Yes (Button1); answering No skips to the final return.
                if (MessageBox.Show("Backup foder not exists. Do you want to specify the backpup path!", "Backup", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) == DialogResult.Yes)
                {
                    BackupPath = fnGetFolderName();
                    if (BackupPath == "")
                    {
                        Interaction.MsgBox("Backup Cancelled...", MsgBoxStyle.Exclamation, "Backup");
                        tmpCreateBackup = false;
                        return tmpCreateBackup;
                    }

                    // The flag and the path go into the Filelocation row with ID 3, the same row
                    // Autobackup reads. Single quotes are doubled for the SQL literal: D:\Team's
                    // Backups is sent as 'D:\Team''s Backups'.
                    string isValid = ClsValueParser.BooleanValue(true) + "";
                    clsDataStore.Access.UpdateStatement("Update Filelocation set ISVALID = "
                     + isValid + " where ID = 3");

                    clsDataStore.Access.UpdateStatement("Update Filelocation set Val = '" + BackupPath.Replace("'", "''")
                     + "' where ID = 3");
                    // Both stores are updated before the backup runs, so the chosen folder is kept
                    // even if BackupDatabase then fails.
                    AppStartup2.SetBackupFolder(BackupPath);
                    BackupDatabase(BackupPath);
                }

                BackupPath = null;
                // This path returns false, whether No was chosen or a backup ran on a newly chosen
                // folder. Both callers in this form ignore the result.
                return tmpCreateBackup;
            }

            catch (Exception ex)
            {
                Interaction.MsgBox(ex.Message, MsgBoxStyle.Critical, "Error");
                return tmpCreateBackup;
            }
        }

        private bool Autobackup()
        {
            DataTable tmpdt = new DataTable();
            bool retAutoBackup = false;
            try
            {
                // Reads the flag that CreateBackup writes for row ID 3.
                clsDataStore.Access.FillStatement_Temp("select isvalid from filelocation where ID = 3", ref tmpdt);
                if (tmpdt.Rows.Count > 0)
                {
                    // Only the first row counts. The method returns true only when its isvalid
                    // compares equal to 1 under VB late-bound comparison. It returns false for any
                    // other value, when no row exists, or on an error.
                    if (!Operators.ConditionalCompareObjectEqual(1, tmpdt.Rows[0]["isvalid"], false))
                    {
                        retAutoBackup = false;
                        return retAutoBackup;
                    }

                    retAutoBackup = true;
                    return retAutoBackup;
                }

                return retAutoBackup;
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(ex.Message, MsgBoxStyle.Critical, "Error");
                return retAutoBackup;
            }
            finally
            {
                tmpdt = null;
            }
        }

        private void CloseApplication()
        {
            try
            {
                this.Cursor = Cursors.WaitCursor;
                // The backup question is asked only when ReportHelpers.processedCount is 1 or 2,
                // and it defaults to No (Button2). The outcome of the backup does not stop the
                // remaining close steps.
                if ((ReportHelpers.processedCount == 2 || ReportHelpers.processedCount == 1)
                    && MessageBox.Show("Do you want to back up the database before closing?", "Backup", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) == DialogResult.Yes)
                {
                    CreateBackup();
                }

                // The temp folder removal has its own try, so a failure there does not skip the
                // timer and help steps below.
                try
                {
                    if (Directory.Exists("C:\\BoxOptimization\\Temp"))
                    {
                        Directory.Delete("C:\\BoxOptimization\\Temp", true);
                    }
                }
                catch (Exception ex)
                {
                    // SetProjectError fills Information.Err() so its Number can be tested. Error
                    // number 57 is ignored silently and any other is shown. ClearProjectError then
                    // resets the Err state.
                    ProjectData.SetProjectError(ex);
                    if (Information.Err().Number != 57)
                    {
                        Interaction.MsgBox(ex.Message, MsgBoxStyle.Critical, "Error");
                    }
                    ProjectData.ClearProjectError();
                }

                // UpdateStoredValue runs only while the licence timer is still enabled. The timer
                // is off after a failed or throwing check, and for a ValidUserStatus of -1.
                if (Timer1.Enabled)
                {
                    ReportHelpers.UpdateStoredValue();
                }

                // The help file is opened on close only when ReportHelpers.elapsedTicks is 0 or 1.
                if (ReportHelpers.elapsedTicks == 0 || ReportHelpers.elapsedTicks == 1)
                {
                    ShellExecute(frmHelp.HelpFilePath);
                }
                this.Cursor = Cursors.Arrow;
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(ex.Message, MsgBoxStyle.Critical, "Error");
            }
        }

        /// <summary>
        /// Fires every 300000 ms (five minutes) once frmMain_Load enables Timer1.
        /// </summary>
        private void Timer1_Tick(object sender, EventArgs e)
        {
            try
            {
                // The fetched value is converted to a string and compared case-sensitively
                // (textCompare false) with LicenseServer. Any difference closes the application.
                if (Operators.CompareString(Conversions.ToString(ReportHelpers.FetchSingleValue()), AppStartup2.LicenseServer, false) != 0)
                {
                    // The timer is stopped before the modal message, so no further tick runs while
                    // the message is open.
                    Timer1.Enabled = false;
                    Interaction.MsgBox("The licence could not be verified. The application will now close.", MsgBoxStyle.Critical, "Error");
                    Application.Exit();
                }
            }
            catch (Exception ex)
            {
                // An exception also stops the timer, so after one failed check no later check runs
                // in this session.
                Timer1.Enabled = false;
                Interaction.MsgBox(ex.Message, MsgBoxStyle.Critical, "Error");
            }
        }

        private void frmMain_Closed(object eventSender, System.Windows.Forms.FormClosedEventArgs eventArgs)
        {
            try
            {
                // Closing the main form ends the application, and its MDI children close with it.
                System.Windows.Forms.Application.Exit();
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(ex.Message, MsgBoxStyle.Critical, "Error");
            }
        }

        private void frmMain_Load(object eventSender, System.EventArgs eventArgs)
        {
            try
            {
                // Sizes the window to the primary screen's full bounds; the designer also starts
                // it maximized.
                this.Height = Screen.PrimaryScreen.Bounds.Height;
                this.Width = Screen.PrimaryScreen.Bounds.Width;
                // An MDI container shows its client area through an MdiClient control, not through
                // the form's BackColor. The first MdiClient found is therefore set to white.
                System.Collections.IEnumerator controls = this.Controls.GetEnumerator();
                while (controls.MoveNext())
                {
                    System.Windows.Forms.Control control = (System.Windows.Forms.Control)controls.Current;
                    if (control is System.Windows.Forms.MdiClient)
                    {
                        control.BackColor = System.Drawing.Color.White;
                        break;
                    }
                }
                // The timer is enabled before the title is built. If reading the licence product
                // or owner throws, the catch leaves the timer running.
                this.Timer1.Enabled = true;
                this.Text = "HEAD OFFICE BILLING AND ACCOUNTING SOFTWARE - VERSION : " 
                + AppStartup2.GetLicenseProduct() 
                + "-" + AppStartup2.GetLicenseOwner();

                // A ValidUserStatus of -1 turns the licence timer off again, so no periodic check
                // runs in that session.
                if (AppConfig.SessionHolder.ValidUserStatus == -1)
                {
                    Timer1.Enabled = false;
                }
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(ex.Message, MsgBoxStyle.Critical, "Error");
            }
        }

        private void mnuExit_Click(System.Object sender, System.EventArgs e)
        {
            try
            {
                // Exit closes all forms, which raises frmMain_Closed. CloseApplication's backup
                // prompt is not run on this path.
                System.Windows.Forms.Application.Exit();
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(ex.Message, MsgBoxStyle.Critical, "Error");
            }
        }

        private void mnuReports_Click(System.Object sender, System.EventArgs e)
        {
        }

        private void BackupMenuItem_Click(System.Object sender, System.EventArgs e)
        {
            try
            {
                // frmControlPanel is kept as one instance in SessionHolder. The first time, it is
                // created as an MDI child of this form; after that it is focused and maximized.
                if (Information.IsNothing(AppConfig.SessionHolder.ControlPanelForm))
                {
                    AppConfig.SessionHolder.ControlPanelForm = new frmControlPanel();
                    AppConfig.SessionHolder.ControlPanelForm.MdiParent = this;
                    AppConfig.SessionHolder.ControlPanelForm.Show();
                }
                else
                {
                    AppConfig.SessionHolder.ControlPanelForm.Focus();
                    AppConfig.SessionHolder.ControlPanelForm.WindowState = FormWindowState.Maximized;
                }
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(ex.Message, MsgBoxStyle.Critical, "Error");
            }
        }

        private void RegisterMenuItem_Click(System.Object sender, System.EventArgs e)
        {
            try
            {
                // The register form is parented to AppStartup2.MainForm, which need not be this
                // instance, and is shown non-modally.
                ApplicationRoot.WindowRegistry.WindowSet.frmRegister.MdiParent = AppStartup2.MainForm;
                ApplicationRoot.WindowRegistry.WindowSet.frmRegister.Show();
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(ex.Message, MsgBoxStyle.Critical, "Error");
            }
        }

        private void BackupDatabaseMenuItem_Click(object sender, EventArgs e)
        {
            try
            {
                // CreateBackup catches its own errors, so this catch sees only failures outside
                // it.
                CreateBackup();
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(ex.Message, MsgBoxStyle.Critical, "Error");
            }
        }

        private void RestoreDatabase_Click(object sender, EventArgs e)
        {
            try
            {
                // Behaves the same as RestoreMenuItem_Click.
                RestoreDatabase();
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(ex.Message, MsgBoxStyle.Critical, "Error");
            }
        }

        /// <summary>
        /// This form closes first without the Application.Exit of frmMain_Closed, so that the main
        /// form shown next is a new one and stays open.
        /// </summary>
        private void ReopenMainForm_Click(object sender, EventArgs e)
        {
            try
            {
                // A new delegate for the same method and target equals the one added in the
                // constructor, so this removes it. Without this step, Close would call
                // Application.Exit.
                this.FormClosed -= new System.Windows.Forms.FormClosedEventHandler(this.frmMain_Closed);
                Close();
                // The new main form is prepared and its currency is loaded before it is shown.
                AppStartup2.ShowMainFormFor(AppStartup2.StartupMode.Standard);
                AppStartup2.LoadCurrency();
                AppStartup2.MainForm.Show();
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(ex.Message, MsgBoxStyle.Critical, "Error");
            }
        }

        private void RestoreMenuItem_Click(object sender, EventArgs e)
        {
            try
            {
                RestoreDatabase();
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(ex.Message, MsgBoxStyle.Critical, "Error");
            }
        }

        private void ControlpanelMnu_Click(object sender, EventArgs e)
        {
            // Same as the Support item: it opens the help file under a wait cursor, and the cursor
            // is always reset because ShellExecute swallows errors.
            this.Cursor = System.Windows.Forms.Cursors.WaitCursor;
            ShellExecute(frmHelp.HelpFilePath);
            this.Cursor = System.Windows.Forms.Cursors.Arrow;
        }

        private void HOBASoftToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Identical behaviour to ControlpanelMnu_Click.
            this.Cursor = System.Windows.Forms.Cursors.WaitCursor;
            ShellExecute(frmHelp.HelpFilePath);
            this.Cursor = System.Windows.Forms.Cursors.Arrow;
        }

        private void UserLicenceDetailsToolStripMenuItem_Click_1(object sender, EventArgs e)
        {
            // Identical behaviour to UserLicenceDetailsToolStripMenuItem_Click.
            this.Cursor = System.Windows.Forms.Cursors.WaitCursor;
            ShellExecute(frmHelp.HelpFilePath);
            this.Cursor = System.Windows.Forms.Cursors.Arrow;
        }
    }
}
