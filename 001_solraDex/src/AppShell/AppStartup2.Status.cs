/*
 * Declares the start-up modes and keeps one licence status string, which each call to
 * SetLicenseStatus overwrites.
 */
namespace AppShell
{
    internal sealed partial class AppStartup2
    {
        public enum StartupMode
        {
            Standard,
            Alternate,
            LoginSuccessforAdministration
        }

        private static string _licenseStatus;

        public static void SetLicenseStatus(string value)
        {
            _licenseStatus = value;
        }
    }
}
