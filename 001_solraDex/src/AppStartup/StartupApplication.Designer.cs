using System;
using System.CodeDom.Compiler;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Windows.Forms;
using Microsoft.VisualBasic.ApplicationServices;

namespace AppStartup
{
	[EditorBrowsable(EditorBrowsableState.Never)]
	[GeneratedCode("MyTemplate", "8.0.0.0")]
	internal class StartupApplication : WindowsFormsApplicationBase
	{
		private static List<WeakReference> weakReferences;

		[EditorBrowsable(EditorBrowsableState.Advanced)]
		[DebuggerHidden]
		[STAThread]
		internal static void RunApplication(string[] Args)
		{
			Application.SetCompatibleTextRenderingDefault(UseCompatibleTextRendering);
			ApplicationRoot.WindowRegistry.Application.Run(Args);
		}

		[DebuggerStepThrough]
		public StartupApplication()
			: base(AuthenticationMode.Windows)
		{
			IsSingleInstance = true;
			EnableVisualStyles = true;
			SaveMySettingsOnExit = true;
			ShutdownStyle = ShutdownMode.AfterAllFormsClose;
		}

		[DebuggerStepThrough]
		protected override void OnCreateMainForm()
		{
			MainForm = ApplicationRoot.WindowRegistry.WindowSet.frmWelcomeSplash;
		}

		static StartupApplication()
		{
			weakReferences = new List<WeakReference>();
		}
	}
}
