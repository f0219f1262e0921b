// Stand-in for the program's hidden string table (StringTable.StringTable). It decodes nothing and
// holds no text of the program: each string call returns a marker made from its id ("s" + id), so
// different ids stay different; the boolean call returns the value under which its caller does its
// work (both callers, frmItemToPack.btnOK_Click and InitializeComponent, go on when it is true).
namespace StringTable
{
    internal static class StringTable
    {
        public static string e6FBeOXFMA(int id)
        {
            return "s" + id;
        }

        public static string GetString(int id)
        {
            return "s" + id;
        }

        public static bool wodBlGYEIs(int id)
        {
            return true;
        }
    }
}
