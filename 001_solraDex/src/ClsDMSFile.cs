/// <summary>
/// The control panel's document-file helper; the form only creates it.
/// </summary>
public class ClsDMSFile
{
}
