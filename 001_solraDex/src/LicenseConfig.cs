using System;
using System.Configuration;
using System.IO;

/// <summary>
/// The install's paths and run model, read from the program's settings (appSettings). A relative
/// path is taken from the program's own folder.
/// </summary>
internal static class LicenseConfig
{
    internal static string Setting(string name)
    {
        return ConfigurationManager.AppSettings[name] ?? "";
    }

    internal static string BesideProgram(string name)
    {
        return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Setting(name));
    }

    internal static class clsrunmodel
    {
        public static string original { get { return Setting("RunModel"); } }
    }

    internal static class InstallPaths
    {
        public static string DataPath { get { return BesideProgram("DataPath"); } }
    }

    internal static class Default
    {
        public static string PrintPath { get { return BesideProgram("PrintPath"); } }
    }
}
