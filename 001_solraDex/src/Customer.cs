/*
 * Holds one folder path; the Editor attribute makes property grids edit DMS_Path through
 * FolderPathEditor's dialog.
 */
using System.Drawing.Design;
using System.Windows.Forms;

using Layouts;
using CuboidModels;
using Placements;
using System.ComponentModel;

public class Customer
{
    private string _dmsPath;

    [Editor(typeof(Editors.FolderPathEditor), typeof(UITypeEditor))]

    public string DMS_Path
    {
        get
        {
            return _dmsPath;
        }
        set
        {
            _dmsPath = value;
        }
    }
}
