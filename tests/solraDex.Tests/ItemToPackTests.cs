using System.Windows.Forms;
using Xunit;

/// <summary>
/// The item dialog. Its texts come from the hidden string table and stay hidden: the message it
/// shows is the table's entry 7806.
/// </summary>
public class ItemToPackTests
{
    [Fact]
    public void DialogLoadsValuesRefusesTextAndCancelCloses()
    {
        using (Dialogs dialogs = new Dialogs())
        {
            frmItemToPack dialog = new frmItemToPack();
            dialog.LoadValues(12.5f, 8f, 4f, true);
            dialog.Show();
            Assert.Equal(12.5f.ToString(), Ui.Get<TextBox>(dialog, "txtLength").Text);
            Assert.True(Ui.Get<CheckBox>(dialog, "chkFragile").Checked);
            Ui.Get<TextBox>(dialog, "txtWidth").Text = "wide";
            Ui.Click(dialog, "btnOK_Click");
            Assert.Equal(new[] { StringTable.StringTable.e6FBeOXFMA(7806) }, dialogs.Texts);
            Assert.True(dialog.Visible);
            Ui.Click(dialog, "btnCancel_Click");
            Assert.False(dialog.Visible);
        }
    }
}
