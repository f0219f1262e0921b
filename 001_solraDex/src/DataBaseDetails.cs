/// <summary>
/// Connection strings for clsDataStore, read from the program's settings. Each suits the provider
/// that clsDataStore picks at that moment: SQL Server for a licence of type Individual
/// (elapsedTicks 3) or processedCount 4, otherwise OLE DB on the Access file in DataPath.
/// </summary>
internal static class DataBaseDetails
{
    private static bool UsesSqlServer
    {
        get { return ReportDates.ReportHelpers.elapsedTicks == 3L | ReportDates.ReportHelpers.processedCount == 4L; }
    }

    private static string Build(string database)
    {
        if (UsesSqlServer)
        {
            return "Data Source=" + LicenseConfig.Setting("SqlServer") + ";Initial Catalog=" + LicenseConfig.Setting(database)
                + ";User ID=" + LicenseConfig.Setting("SqlLogin") + ";Password=" + LicenseConfig.Setting("SqlPassword") + ";Pooling=false";
        }
        return "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + LicenseConfig.InstallPaths.DataPath + "\\Reportaxe.rmd";
    }

    public static string connstr { get { return Build("SqlDatabase"); } }

    public static string tempconnstr { get { return Build("SqlTempDatabase"); } }
}
