/*
 * Holds one path setting whose property-grid editor is a folder-path UITypeEditor; the value is
 * stored unchanged.
 */
using System.ComponentModel;
using System.Drawing.Design;

public class DmsSettings
{
    private string _strtkFilePath;

    [Editor(typeof(Editors.FolderPathEditor), typeof(UITypeEditor))]
    public string DMS_Path
    {
        get
        {
            return _strtkFilePath;
        }
        set
        {
            _strtkFilePath = value;
        }
    }
}
