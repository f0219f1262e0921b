using System;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Windows.Forms;
using AppShell;
using ReportDates;
using Xunit;

/// <summary>
/// Backup and restore of the main window, on the PrintPath folders shipped with the program (an
/// empty FrmSoftware.md and BackupDatabase), with the folder kept in Filelocation row 3 and the
/// restore record written through the SQL Server stand-in.
/// </summary>
public class BackupRestoreTests
{
    private readonly string print = LicenseConfig.Default.PrintPath;

    public BackupRestoreTests()
    {
        ReportHelpers.elapsedTicks = 3;
        File.WriteAllText(Path.Combine(print, "BackupDatabase", "old.bak"), "bak");
    }

    private static string NewFolder()
    {
        string folder = Path.Combine(Path.GetTempPath(), "bk-" + Guid.NewGuid().ToString("N"));
        Directory.CreateDirectory(folder);
        return folder;
    }

    private static string Backup(string folder, Dialogs dialogs, out bool result)
    {
        result = (bool)Ui.Call(new solraDex.frmMain(), "CreateBackup");
        return Directory.GetFiles(folder, "*.zip", SearchOption.AllDirectories).SingleOrDefault();
    }

    [Fact]
    public void BackupIntoTheStoredFolderZipsBothFolders()
    {
        string folder = NewFolder();
        AppStartup2.SetBackupFolder(folder);
        using (Dialogs dialogs = new Dialogs())
        {
            bool result;
            string zip = Backup(folder, dialogs, out result);
            Assert.True(result);
            Assert.Equal(DateTime.Today.ToString("dd-MMM-yyyy"), Path.GetFileName(Path.GetDirectoryName(zip)));
            Assert.Equal("Database Backed Up Successfully in the Folder:- " + folder + "\\" + Path.GetFileName(Path.GetDirectoryName(zip)) + "\\" + Path.GetFileName(zip), dialogs.Texts.Single());
            using (ZipArchive archive = ZipFile.OpenRead(zip))
            {
                Assert.Equal(new[] { "FrmSoftware.md", "old.bak" }, archive.Entries.Select(e => e.FullName).OrderBy(n => n));
            }
        }
    }

    [Fact]
    public void MissingFolderIsChosenAndSavedBeforeTheBackup()
    {
        string folder = NewFolder();
        AppStartup2.SetBackupFolder(Path.Combine(folder, "gone"));
        using (Dialogs dialogs = new Dialogs(DialogResult.Yes))
        {
            dialogs.Pick(folder);
            bool result;
            Assert.NotNull(Backup(folder, dialogs, out result));
            Assert.False(result);
            Assert.Equal(folder, clsDataStore.Access.GetSingleValue("select Val from Filelocation where ID = 3"));
            Assert.Equal(1L, clsDataStore.Access.GetSingleValue("select ISVALID from Filelocation where ID = 3"));
            Assert.Equal(folder, AppStartup2.GetBackupFolder());
        }
    }

    [Fact]
    public void CancelledPickerMakesNoBackup()
    {
        string folder = NewFolder();
        AppStartup2.SetBackupFolder(Path.Combine(folder, "gone"));
        using (Dialogs dialogs = new Dialogs(DialogResult.Yes))
        {
            dialogs.Pick(null);
            bool result;
            Assert.Null(Backup(folder, dialogs, out result));
            Assert.Equal("Backup Cancelled...", dialogs.Texts.Last());
        }
    }

    [Fact]
    public void RestoreCopiesTheDatabaseEmptiesTheBackupsAndRecordsIt()
    {
        string folder = NewFolder();
        AppStartup2.SetBackupFolder(folder);
        string zip;
        using (Dialogs dialogs = new Dialogs())
        {
            bool result;
            zip = Backup(folder, dialogs, out result);
        }
        File.WriteAllText(Path.Combine(print, "FrmSoftware.md"), "live");
        long before = Convert.ToInt64(clsDataStore.Access.GetSingleValue("select count(*) from CompanyDetails where ADMIN = 2"));
        using (Dialogs dialogs = new Dialogs())
        {
            dialogs.AbsorbExit();
            dialogs.Pick(zip);
            Ui.Call(new solraDex.frmMain(), "RestoreDatabase");
            Assert.StartsWith("Database Restored Successfully", dialogs.Texts.Single());
        }
        Assert.Equal("", File.ReadAllText(Path.Combine(print, "FrmSoftware.md")));
        Assert.Empty(Directory.GetFileSystemEntries(Path.Combine(print, "BackupDatabase")));
        Assert.False(Directory.Exists(Path.Combine(print, "Restore ZIP")));
        Assert.Equal(before + 1, Convert.ToInt64(clsDataStore.Access.GetSingleValue("select count(*) from CompanyDetails where ADMIN = 2")));
    }

    [Fact]
    public void RestoreOfAnArchiveWithoutTheDatabaseStopsBeforeDeleting()
    {
        string zip = Path.Combine(NewFolder(), "other.zip");
        using (ZipArchive archive = ZipFile.Open(zip, ZipArchiveMode.Create))
        {
            archive.CreateEntry("readme.txt");
        }
        using (Dialogs dialogs = new Dialogs())
        {
            dialogs.Pick(zip);
            Ui.Call(new solraDex.frmMain(), "RestoreDatabase");
            Assert.Contains("FrmSoftware.md", dialogs.Texts.Single());
        }
        Assert.True(File.Exists(Path.Combine(print, "BackupDatabase", "old.bak")));
    }
}
