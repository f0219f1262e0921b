using System.Collections.Generic;
using System.Linq;
using System.Windows;
using CuboidModels;
using CuboidPacking;

namespace solraDex
{
    /// <summary>
    /// The packing window: it opens the item dialog and the boxes window, packs the item the
    /// dialog hands over on the boxes the program keeps, and lists what the packer found. It is the
    /// WPF application's main window, which the item dialog reaches.
    /// </summary>
    public partial class window1 : Window
    {
        public window1()
        {
            InitializeComponent();
            if (Application.Current == null)
            {
                new App();
            }
            Application.Current.MainWindow = this;
        }

        private void BtnItem_Click(object sender, RoutedEventArgs e)
        {
            new frmItemToPack().ShowDialog();
        }

        private void BtnBoxes_Click(object sender, RoutedEventArgs e)
        {
            new boxeswindow().ShowDialog();
        }

        /// <summary>
        /// Packs an item of the given sizes, grown by the fragile padding on every side, with the
        /// margins, the minimum overlap as spacing and the wall thickness.
        /// </summary>
        public void doPacking(float length, float width, float height, float fragilePadding, float marginX, float marginY, float marginZ, float minOverlap, float wallThickness)
        {
            CuboidPacker packer = new CuboidPacker(wallThickness, marginX, marginY, marginZ, minOverlap);
            packer.LoadCuboidsFromFile();
            Cuboid item = new Cuboid();
            item.XLength = length + 2 * fragilePadding;
            item.ZDepth = width + 2 * fragilePadding;
            item.YHeight = height + 2 * fragilePadding;
            packer.PackCuboid(item);
            Results.Items.Clear();
            // Each box of a single-item pack is an alternative of its own; a combination is one line.
            foreach (var box in packer.GetSingleItemPacks().SelectMany(p => p.Value))
            {
                Results.Items.Add(box.ToSizeString());
            }
            foreach (var pack in packer.GetCandidateCombinations())
            {
                Results.Items.Add(string.Join(" + ", pack.Value.Select(c => c.ToSizeString())));
            }
        }
    }
}
