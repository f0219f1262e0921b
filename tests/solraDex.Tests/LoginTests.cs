/*
 * Drives the login form by filling its two boxes and invoking its button handler, with scripted
 * dialog answers, then checks the captured dialog texts, the main window and shared static fields.
 * The constructor resets the static report timing values and the licence server name; xUnit builds
 * a new instance for each test, so these run before every test. Login hands its answers to a
 * Dialogs scope, clicks, and disposes the scope before returning it, so callers read the texts it
 * captured. The company test undoes its row change in a finally block.
 */
using System.Linq;
using System.Windows.Forms;
using ApplicationRoot;
using ReportDates;
using Xunit;

/// <summary>
/// The login form behind the licence check (licence type Individual) against the SQL Server
/// stand-in. The form's upper box is txtPassword (checked against "pass" and the user's name
/// column), the lower one txtUserName (the user's code).
/// </summary>
public class LoginTests
{
    /// <summary>
    /// xUnit creates a new instance for every test, so these static fields start from the same
    /// values each time.
    /// </summary>
    public LoginTests()
    {
        ReportHelpers.elapsedTicks = 3;
        ReportHelpers.TimeOffset = 0;
        AppShell.AppStartup2.LicenseServer = "";
    }

    /// <summary>
    /// The Dialogs object is returned already disposed; its Texts still hold the messages raised by
    /// the click, with the given answers supplied to the prompts.
    /// </summary>
    private static Dialogs Login(string password, string user, params DialogResult[] answers)
    {
        Dialogs dialogs = new Dialogs(answers);
        frmLogin login = new frmLogin();
        Ui.Get<TextBox>(login, "txtPassword").Text = password;
        Ui.Get<TextBox>(login, "txtUserName").Text = user;
        Ui.Click(login, "cmdOpts_Click");
        dialogs.Dispose();
        return dialogs;
    }

    [Fact]
    public void UserWithFullRightsOpensTheMainWindow()
    {
        Login("pass", "demo");
        solraDex.frmMain main = WindowRegistry.WindowSet.frmMain;
        Assert.True(main.Visible);
        Assert.True(main.IsMdiContainer);
        // A successful login is expected to move TimeOffset from the 0 set in the constructor to
        // -1.
        Assert.Equal(-1, ReportHelpers.TimeOffset);
        // Reopening replaces the main window with a new one that stays open.
        using (new Dialogs())
        {
            Ui.Click(main, "ReopenMainForm_Click");
        }
        Assert.True(main.IsDisposed);
        Assert.NotSame(main, AppShell.AppStartup2.MainForm);
        Assert.True(AppShell.AppStartup2.MainForm.Visible);
        // The new main window sits in static application state, so it is disposed and cleared here
        // to keep it out of later tests.
        AppShell.AppStartup2.MainForm.Dispose();
        AppShell.AppStartup2.MainForm = null;
    }

    [Fact]
    public void WrongPasswordEmptyFieldsAndUnknownUserAreRefused()
    {
        Assert.StartsWith("Identification Failure", Login("secret", "demo").Texts[0]);
        Assert.StartsWith("Identification Failure", Login("", "").Texts[0]);
        // A correct password with an unknown code gets a different message from a wrong password
        // or empty boxes.
        Assert.Equal("This Copy is already in Use..Cannot login!!", Login("pass", "nobody").Texts[0]);
    }

    [Fact]
    public void UserLockedElsewhereIsOfferedTheRelease()
    {
        // Adds a user busy whose name holds the expected password, with xtz 1 and role PC-2; the
        // login then reports the ID as in use on another computer, and the scripted No answers the
        // follow-up prompt.
        clsDataStore.Access.UpdateStatement("insert into emp_EMP_NE (code, name, xtz, role) values ('busy', 'pass', 1, 'PC-2')");
        Dialogs dialogs = Login("pass", "busy", DialogResult.No);
        Assert.StartsWith("This User ID already in use in another computer", dialogs.Texts[0]);
    }

    [Fact]
    public void CompanyCheckWantsTheRegisteredCompany()
    {
        frmLogin login = new frmLogin();
        Assert.True((bool)Ui.Call(login, "IsRegistrationUpdated"));
        clsDataStore.Access.UpdateStatement("update no_Company_NE set CFCNoS = 2");
        // The finally block puts CFCNoS back to 1 even if the assertion fails, so other tests see
        // the registered company.
        try
        {
            Assert.False((bool)Ui.Call(login, "IsRegistrationUpdated"));
        }
        finally
        {
            clsDataStore.Access.UpdateStatement("update no_Company_NE set CFCNoS = 1");
        }
    }
}
