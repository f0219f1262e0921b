// Stand-in for KellermanSoftware's SharpZipWrapper ZipHelper (commercial), with the two calls
// frmMain makes. The zip work is handed on to the framework's System.IO.Compression: adding to an
// archive that exists keeps what it holds, and extraction recreates the folders.
using System.IO;
using System.IO.Compression;

namespace KellermanSoftware.SharpZipWrapper
{
    public class ZipHelper
    {
        /// <summary>
        /// Adds the files of the folder (and, when recurse is set, of its sub-folders) to the
        /// archive under their paths relative to that folder. Password protection is not offered.
        /// </summary>
        public void AddFilesToZip(string zipFileName, string folder, string fileMask, bool recurse, string password)
        {
            zipFileName = zipFileName.Replace('\\', '/');
            folder = folder.Replace('\\', '/').TrimEnd('/');
            string pattern = string.IsNullOrEmpty(fileMask) ? "*" : fileMask;
            bool exists = File.Exists(zipFileName);
            using (ZipArchive zip = ZipFile.Open(zipFileName, exists ? ZipArchiveMode.Update : ZipArchiveMode.Create))
            {
                foreach (string file in Directory.GetFiles(folder, pattern, recurse ? SearchOption.AllDirectories : SearchOption.TopDirectoryOnly))
                {
                    string name = file.Substring(folder.Length + 1).Replace('\\', '/');
                    if (exists) zip.GetEntry(name)?.Delete();
                    zip.CreateEntryFromFile(file, name);
                }
            }
        }

        /// <summary>
        /// Extracts every entry under the target folder, recreating its folders and overwriting
        /// files that exist.
        /// </summary>
        public void ExtractFilesFromZip(string zipFileName, string targetFolder, string password)
        {
            targetFolder = targetFolder.Replace('\\', '/');
            using (ZipArchive zip = ZipFile.OpenRead(zipFileName.Replace('\\', '/')))
            {
                foreach (ZipArchiveEntry entry in zip.Entries)
                {
                    string path = Path.Combine(targetFolder, entry.FullName);
                    Directory.CreateDirectory(Path.GetDirectoryName(path));
                    if (entry.Name.Length > 0) entry.ExtractToFile(path, true);
                }
            }
        }
    }
}
