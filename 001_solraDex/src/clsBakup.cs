/// <summary>
/// The editor attribute lets a property grid pick Backup_Path with a folder dialog. _BackupID is
/// never read or written here.
/// </summary>
public class clsBakup
{
    string _BackupID;
    string _Backup_Path;

    [System.ComponentModel.Editor(typeof(Editors.FolderPathEditor), typeof(System.Drawing.Design.UITypeEditor))]
    public string Backup_Path
    {
        get
        {
            return _Backup_Path;
        }
        set
        {
            _Backup_Path = value;
        }
    }
}
