using System;
using System.Drawing;
using System.Windows.Forms;
using AppShell;

/// <summary>
/// The start-up splash and the application's main form: once shown it loads the licence status
/// and opens the login form, which closes the splash when it is activated.
/// </summary>
public class frmWelcomeSplash : Form
{
    public frmWelcomeSplash()
    {
        FormBorderStyle = FormBorderStyle.None;
        StartPosition = FormStartPosition.CenterScreen;
        ClientSize = new Size(400, 200);
        BackColor = Color.White;
        Controls.Add(new Label { Text = AppStartup2.ProductName, Dock = DockStyle.Fill, TextAlign = ContentAlignment.MiddleCenter, Font = new Font("Segoe UI", 20f) });
        Shown += frmWelcomeSplash_Shown;
    }

    private void frmWelcomeSplash_Shown(object sender, EventArgs e)
    {
        Refresh();
        AppStartup2.LoadLicenseStatus();
        if (AppConfig.SessionHolder.LoginForm == null)
        {
            AppConfig.SessionHolder.LoginForm = new frmLogin();
            AppConfig.SessionHolder.LoginForm.Show();
        }
    }
}
