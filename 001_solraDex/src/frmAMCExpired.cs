using System.Windows.Forms;

/// <summary>
/// Shown by the login instead of the main window when the licence has at most 7 days left.
/// </summary>
public class frmAMCExpired : Form
{
    public frmAMCExpired()
    {
        Text = "AMC Expired";
        StartPosition = FormStartPosition.CenterScreen;
    }
}
