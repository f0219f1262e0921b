/*
 * Builds file locations from the folder of the running assembly; BuildPath appends a fixed XML
 * name with a backslash, and another method returns a fixed version-check address.
 */
using System.Windows.Forms;
using System.IO;

namespace App.Paths2
{
    static class PathResolver
    {
        public static string BaseDirectory = System.IO.Path.GetDirectoryName(
                System.Reflection.Assembly.GetExecutingAssembly().Location);
        public static string DefaultPath = @"\all";
        public static string BuildPath()
        {
            return BaseDirectory + @"\isimfile.xml";
        }
        public static string GetLatestVersionUrl()
        {
            return @"http://lorsarix.com/latestversion.html";
        }
    }
}
