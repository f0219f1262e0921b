/// <summary>
/// Where the packing configuration (margins and rules) is kept, beside the program.
/// </summary>
internal static class frmSettings
{
    public static string ConfigFile
    {
        get { return LicenseConfig.BesideProgram("ConfigFile"); }
    }
}
