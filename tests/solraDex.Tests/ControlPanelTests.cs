using System.IO;
using System.Windows.Forms;
using ReportDates;
using Xunit;

/// <summary>
/// The control panel's settings, stored in ControlPanel row 3 through the SQL Server stand-in.
/// </summary>
public class ControlPanelTests
{
    public ControlPanelTests()
    {
        ReportHelpers.elapsedTicks = 3;
    }

    [Fact]
    public void ParentFolderAndBackupPasswordAreSavedAndLoaded()
    {
        string folder = Path.Combine(Path.GetTempPath(), "cp-" + System.Guid.NewGuid().ToString("N"));
        using (Dialogs dialogs = new Dialogs())
        {
            frmControlPanel panel = new frmControlPanel();
            panel.Show();
            Ui.Get<TextBox>(panel, "txtFolderPath").Text = folder;
            Ui.Click(panel, "btnSave_Click");
            Ui.Get<TextBox>(panel, "txtBackupPassword").Text = "it's";
            Ui.Click(panel, "btnSavePassword_Click");
            Assert.Equal(new[] { "Data Saved successfully.", "Data Saved successfully." }, dialogs.Texts);
            panel.Close();

            frmControlPanel again = new frmControlPanel();
            again.Show();
            Assert.Equal(folder, Ui.Get<TextBox>(again, "txtFolderPath").Text);
            Assert.Equal("it's", Ui.Get<TextBox>(again, "txtBackupPassword").Text);
            Assert.Equal(folder, AppShell.AppStartup2.GetBackupFolder());
            again.Close();
        }
    }

    [Fact]
    public void MenusOpenOneControlPanelAndTheRegistrationForm()
    {
        using (Dialogs dialogs = new Dialogs())
        {
            dialogs.AbsorbExit();
            solraDex.frmMain main = new solraDex.frmMain();
            main.Show();
            Ui.Click(main, "BackupMenuItem_Click");
            frmControlPanel panel = AppConfig.SessionHolder.ControlPanelForm;
            Assert.Same(main, panel.MdiParent);
            Ui.Click(main, "BackupMenuItem_Click");
            Assert.Same(panel, AppConfig.SessionHolder.ControlPanelForm);
            panel.Close();
            Assert.Null(AppConfig.SessionHolder.ControlPanelForm);
            Ui.Click(main, "RegisterMenuItem_Click");
            Assert.True(ApplicationRoot.WindowRegistry.WindowSet.frmRegister.Visible);
            ApplicationRoot.WindowRegistry.WindowSet.frmRegister.Close();
            main.Dispose();
        }
    }

    [Fact]
    public void DefaultTestsWritingInAnExistingFolderOnly()
    {
        string folder = Path.Combine(Path.GetTempPath(), "cp-" + System.Guid.NewGuid().ToString("N"));
        using (Dialogs dialogs = new Dialogs())
        {
            frmControlPanel panel = new frmControlPanel();
            Ui.Get<TextBox>(panel, "txtFolderPath").Text = folder;
            Ui.Click(panel, "btnClear_Click");
            Directory.CreateDirectory(folder);
            Ui.Click(panel, "btnClear_Click");
            Assert.StartsWith("No such Folder exists.", dialogs.Texts[0]);
            Assert.StartsWith("Folder Structure Has Been Created Successfully.", dialogs.Texts[1]);
            Assert.Empty(Directory.GetFileSystemEntries(folder));
            Directory.Delete(folder);
        }
    }
}
