using System.Linq;
using System.Windows.Forms;
using AppConfig;
using ApplicationRoot;
using ReportDates;
using Xunit;

public class StartTests
{
    [Fact]
    public void SplashLoadsTheRefusedLicenceAndOpensTheLogin()
    {
        ReportHelpers.elapsedTicks = 0;
        using (Dialogs dialogs = new Dialogs())
        {
            frmWelcomeSplash splash = WindowRegistry.WindowSet.frmWelcomeSplash;
            splash.Show();
            Dialogs.PumpUntil(() => SessionHolder.LoginForm != null && SessionHolder.LoginForm.Visible);
            frmLogin login = SessionHolder.LoginForm;
            Assert.NotNull(login);
            Assert.Contains(dialogs.Texts, t => t.Contains("License"));
            Assert.Null(AppShell.AppStartup2.LicenseInfo);
            // The login closes the splash when it is activated; reaching the splash again gives a
            // new, unshown one and starts no second login.
            splash.Close();
            Assert.NotSame(splash, WindowRegistry.WindowSet.frmWelcomeSplash);
            Assert.Same(login, SessionHolder.LoginForm);
            login.Close();
            Assert.Null(SessionHolder.LoginForm);
        }
    }
}
