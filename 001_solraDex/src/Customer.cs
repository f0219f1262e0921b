using System.Drawing.Design;
using System.Windows.Forms;

using Layouts;
using CuboidModels;
using Placements;
using System.ComponentModel;

/// <summary>
/// Settings object shown in a property grid.
/// </summary>
public class Customer
{
    private string PkeXilv9lQ;

    /// <summary>
    /// Opens a folder picker instead of plain text editing.
    /// </summary>
    [Editor(typeof(Editors.FolderPathEditor), typeof(UITypeEditor))]

    public string DMS_Path
    {
        get
        {
            return PkeXilv9lQ;
        }
        set
        {
            PkeXilv9lQ = value;
        }
    }
}
