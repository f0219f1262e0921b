/*
 * Keeps string settings in an XML file under the user's local application data folder. Load reads
 * the file or starts an empty document and ensures a root element. GetValue and SetValue find an
 * element by a fixed path prefix plus the parameter name, and SetValue creates a missing one. Save
 * writes the document back. Load must run first, since the other methods use the document it
 * creates.
 */
using System;
using System.IO;
using System.Xml;

namespace XmlStorage
{
    class XmlSettingsStore
    {
        private XmlDocument document;
        private string filePath;

        public XmlSettingsStore()
        {
            filePath = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) + StringTable.StringTable.e6FBeOXFMA(24056);
        }

        public void Load()
        {
            try
            {
                // The document is created before loading, so a missing or unreadable file leaves
                // an empty document rather than null, and the error is swallowed.
                document = new XmlDocument();
                document.Load(filePath);
            }
            catch (Exception)
            {
            }

            if (document.SelectSingleNode(StringTable.StringTable.e6FBeOXFMA(24158)) == null)
            {
                document.AppendChild(document.CreateElement(StringTable.StringTable.e6FBeOXFMA(12858), null));
            }
        }

        public void Save()
        {
            try
            {
                string pathname = Path.GetDirectoryName(filePath);
                if (!Directory.Exists(pathname))
                {
                    Directory.CreateDirectory(pathname);
                }
                // Errors are swallowed, so a failed write gives the caller no sign.
                document.Save(filePath);
            }
            catch (Exception)
            {
            }
        }

        public string GetValue(string parameter)
        {
            XmlNode node = document.SelectSingleNode(StringTable.StringTable.e6FBeOXFMA(24180) + parameter);
            return node == null ? null : node.InnerText;
        }

        public void SetValue(string parameter, string value)
        {
            XmlNode node = document.SelectSingleNode(StringTable.StringTable.e6FBeOXFMA(24180) + parameter);
            if (node != null)
            {
                node.InnerText = value;
            }
            else
            {
                node = document.CreateNode(XmlNodeType.Element, parameter, null);
                node.InnerText = value;
                document.DocumentElement.SelectSingleNode(StringTable.StringTable.e6FBeOXFMA(24158)).AppendChild(node);
            }
        }
    }
}
