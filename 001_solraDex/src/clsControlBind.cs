/// <summary>
/// Plain holder for a user ID, password and URL, each a property over its own private field with no
/// checks on get or set.
/// </summary>
public class clsControlBind
{
    private string uid;
    public string UserID
    {
        get
        {
            return uid;
        }
        set
        {
            uid = value;
        }
    }
    private string pwd;

    /// <summary>
    /// These attributes make a PropertyGrid mask the password text and list it under a Security
    /// category.
    /// </summary>
    [System.ComponentModel.Description("Demonstrates PasswordPropertyTextAttribute"), System.ComponentModel.PasswordPropertyText(true), System.ComponentModel.Category("Security")]
    public string Password
    {
        get
        {
            return pwd;
        }
        set
        {
            pwd = value;
        }
    }

    private string server;
    public string URL
    {
        get
        {
            return server;
        }
        set
        {
            server = value;
        }
    }
}
