/*
 * Reports whether the application is running inside a Remote Desktop (Terminal Services) client
 * session.
 */
using System;
using System.Windows.Forms;

public class ClsTerminalServices
{

	public static bool IsTerminalServices()
	{
		try
		{
			return SystemInformation.TerminalServerSession;
		}
		catch (Exception ex)
		{
			throw ex;
		}
	}
}
