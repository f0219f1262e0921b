using System.Windows;

namespace solraDex
{
    /// <summary>
    /// The window App holds while it starts.
    /// </summary>
    public partial class splashscreen : Window
    {
        public splashscreen()
        {
            InitializeComponent();
        }
    }
}
