/*
 * Starts the WPF application from a relative start-up URI and creates the main window at startup,
 * hidden until Continue shows it or Stop closes it.
 */
using System;
using System.Windows;

namespace solraDex
{
    /// <summary>
    /// Interaction logic for App.xaml
    /// </summary>
    public partial class App : Application
    {
        window1 winApp;
        splashscreen splash;

        public App()
        {
            StartupUri = new Uri(StringTable.StringTable.e6FBeOXFMA(24204), UriKind.Relative);
        }

        private void Application_Startup(object sender, StartupEventArgs e)
        {
            winApp = new window1();
        }
        public async void ClosingSplash()
        {
        }
        public void Continue()
        {
            // Dispatcher.Invoke runs the call on the UI thread, so other threads may call it.
            Dispatcher.Invoke(() => { winApp.Show(); });
        }

        public void Stop()
        {
            Dispatcher.Invoke(() => { winApp.Close(); });
        }
    }
}
