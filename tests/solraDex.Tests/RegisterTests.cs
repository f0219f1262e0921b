/*
 * Opens the registration form inside a Dialogs scope and invokes its submit handler twice. The
 * first click, with every box empty, is expected to put messages on the ErrorProvider and show no
 * dialog. The second, after six boxes are filled and canuse is ticked, clears those errors and
 * shows exactly one dialog, leaving LicenseInfo null.
 */
using System.Windows.Forms;
using ReportDates;
using Xunit;

/// <summary>
/// The registration form as Settings > Control Panel > Restore opens it; the licence check stays
/// in force (the licence provider grants no licence here).
/// </summary>
public class RegisterTests
{
    [Fact]
    public void RegisterMarksEmptyFieldsAndTheLicenceCheckRefusesFilledOnes()
    {
        ReportHelpers.elapsedTicks = 3;
        using (Dialogs dialogs = new Dialogs())
        {
            solraDex.frmRegister register = new solraDex.frmRegister();
            register.Show();
            ErrorProvider errors = Ui.Get<ErrorProvider>(register, "errProvider");
            Ui.Click(register, "CommandButton2_Click");
            Assert.Equal("Enter the customer name.", errors.GetError(Ui.Get<TextBox>(register, "t_customer")));
            Assert.Equal("Enter the e-mail address.", errors.GetError(Ui.Get<TextBox>(register, "t_email")));
            // t_users gets no error when empty, so it is not among the required fields; it stays
            // empty on the second click.
            Assert.Equal("", errors.GetError(Ui.Get<TextBox>(register, "t_users")));
            Assert.Equal("Tick this box to enter the registration key.", errors.GetError(Ui.Get<CheckBox>(register, "canuse")));
            Assert.Empty(dialogs.Texts);

            foreach (string box in new[] { "t_customer", "t_contact", "t_address", "t_phone", "t_email", "t_CustomCliKey" })
            {
                Ui.Get<TextBox>(register, box).Text = "x";
            }
            Ui.Get<CheckBox>(register, "canuse").Checked = true;
            Ui.Click(register, "CommandButton2_Click");
            Assert.Equal("", errors.GetError(Ui.Get<TextBox>(register, "t_customer")));
            // The single dialog comes from the licence check, which refuses the filled form, so no
            // licence is stored.
            Assert.Single(dialogs.Texts);
            Assert.Null(AppShell.AppStartup2.LicenseInfo);
            register.Close();
        }
    }
}
