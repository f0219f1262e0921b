// Tries the program as a user behind its licence check: it sets what the rest of the program sees
// after a licence of type Individual (ReportHelpers.elapsedTicks = 3) and then runs the program's
// own start. It makes no key; the program itself never sets this state here.
internal static class Program
{
    [System.STAThread]
    private static void Main(string[] args)
    {
        ReportDates.ReportHelpers.elapsedTicks = 3;
        AppStartup.StartupApplication.RunApplication(args);
    }
}
