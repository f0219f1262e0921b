/*
 * Hands out single shared instances of the application object and four forms. Each form is made by
 * its factory when first asked for, and made again whenever the stored one has been disposed, so a
 * form that was closed comes back as a fresh instance on the next read. The application object is
 * made on first read and kept from then on.
 */
using System.Windows.Forms;

namespace ApplicationRoot
{
    /// <summary>
    /// The program's counterpart of VB's My: the one application object and the default form
    /// instances, each made on first use and made again once disposed.
    /// </summary>
    internal static class WindowRegistry
    {
        private static AppStartup.StartupApplication _application;

        public static AppStartup.StartupApplication Application
        {
            get { return _application ?? (_application = new AppStartup.StartupApplication()); }
        }

        internal static class WindowSet
        {
            private static frmWelcomeSplash _frmWelcomeSplash;
            private static solraDex.frmMain _frmMain;
            private static solraDex.frmRegister _frmRegister;
            private static frmAMCExpired _frmAMCExpired;

            /// <summary>
            /// The field is passed by ref so that a newly made form is stored back into the
            /// caller's own field. The factory runs only when a form is needed, so reading
            /// WindowSet builds no form until one of its properties is read.
            /// </summary>
            private static T Get<T>(ref T form, System.Func<T> create) where T : Form
            {
                if (form == null || form.IsDisposed)
                {
                    form = create();
                }
                return form;
            }

            public static frmWelcomeSplash frmWelcomeSplash { get { return Get(ref _frmWelcomeSplash, () => new frmWelcomeSplash()); } }
            public static solraDex.frmMain frmMain { get { return Get(ref _frmMain, () => new solraDex.frmMain()); } }
            public static solraDex.frmRegister frmRegister { get { return Get(ref _frmRegister, () => new solraDex.frmRegister()); } }
            public static frmAMCExpired frmAMCExpired { get { return Get(ref _frmAMCExpired, () => new frmAMCExpired()); } }
        }
    }
}
