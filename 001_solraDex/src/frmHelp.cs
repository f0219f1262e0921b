/// <summary>
/// The help file that Help > Support opens through the shell; it ships beside the program.
/// </summary>
internal static class frmHelp
{
    public static string HelpFilePath
    {
        get { return LicenseConfig.BesideProgram("HelpFile"); }
    }
}
