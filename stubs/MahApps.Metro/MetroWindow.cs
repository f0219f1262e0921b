// Stand-in for MahApps.Metro's MetroWindow (not served here): a plain WPF window, which is all that
// boxeswindow uses of it, reachable from XAML under the MahApps controls namespace.
using System.Windows;
using System.Windows.Markup;

[assembly: XmlnsDefinition("http://metro.mahapps.com/winfx/xaml/controls", "MahApps.Metro.Controls")]

namespace MahApps.Metro.Controls
{
    public class MetroWindow : Window
    {
    }
}
