namespace AppConfig
{
    /// <summary>
    /// What the running session holds: its open single-instance forms and the logged-in user.
    /// </summary>
    internal static class SessionHolder
    {
        public static frmLogin LoginForm;
        public static frmControlPanel ControlPanelForm;
        public static solraDex.frmRegister RegisterForm;
        public static long UserLevel;
        public static string UserCode;
        public static long ValidUserStatus;
        public static long CompanyId;
        public static string ViewMode;
    }
}
