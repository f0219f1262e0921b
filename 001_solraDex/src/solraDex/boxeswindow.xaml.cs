/*
 * Keeps a list of boxes as text lines in boxes.txt. A grid lists them, a side panel adds new ones,
 * and selecting a row draws that box in 3D and fills the panel with its sizes. Each change goes to
 * the file first, then boxView.ClearAllBoxes is called. Save_Click appends one line, and
 * BtnDelete_Click rewrites the whole file from the grid through WriteToFile. Before a change,
 * boxes.txt is copied to boxes-previous.txt if that file is absent, and undo and redo swap it and
 * boxes-next.txt with boxes.txt through File.Replace, so one step is kept. Rows with MultiDepthBox
 * 0 are single boxes; a non-zero value is the group number of a stepped box.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Media.Imaging;
using System.Windows.Media.Media3D;
using CuboidModels;
using System.Windows.Navigation;
using MahApps.Metro.Controls;
using Boxes;

namespace solraDex
{
    /// <summary>
    /// Interaction logic for boxeswindow.xaml
    /// </summary>
    public partial class boxeswindow : MetroWindow
    {
        /// <summary>
        /// Feeds the grid and is the window's DataContext; the handlers call ClearAllBoxes on it
        /// after each write to boxes.txt, and the 3D view asks it for the members of a stepped
        /// group.
        /// </summary>
        private BoxCollectionView boxView;
        /// <summary>
        /// Undo and redo are enabled only when their snapshot file exists, so their state is read
        /// from disk each time the window is created.
        /// </summary>
        public boxeswindow()
        {
            InitializeComponent();

            if (File.Exists("boxes-previous.txt"))
            {
                BtnUndo.IsEnabled = true;
            }
            else
                BtnUndo.IsEnabled = false;

            if (File.Exists("boxes-next.txt"))
            {
                BtnRedo.IsEnabled = true;
            }
            else
                BtnRedo.IsEnabled = false;

            BoxesGrid.SelectionChanged += BoxesGrid_SelectionChanged;

            boxView = new BoxCollectionView();
            this.DataContext = boxView;
            BoxesGrid.ItemsSource = boxView.GetBoxView();
        }

        #region Helper Methods
        /// <summary>
        /// File.Replace moves boxes-previous.txt into boxes.txt and keeps the replaced boxes.txt as
        /// boxes-next.txt. The source file no longer exists afterwards, so only redo is possible
        /// next. File.Replace throws if the source file is missing, and the button state tracks
        /// whether it exists.
        /// </summary>
        private void UndoCutsFromFile()
        {
            File.Replace("boxes-previous.txt", "boxes.txt", "boxes-next.txt");
            BtnUndo.IsEnabled = false;
            BtnRedo.IsEnabled = true;
        }
        /// <summary>
        /// Mirror of UndoCutsFromFile: boxes-next.txt becomes boxes.txt, and the replaced content
        /// is kept as boxes-previous.txt.
        /// </summary>
        private void RedoCutsFromFile()
        {
            File.Replace("boxes-next.txt", "boxes.txt", "boxes-previous.txt");
            BtnUndo.IsEnabled = true;
            BtnRedo.IsEnabled = false;
        }
        /// <summary>
        /// Overwrites boxes.txt with boxesOrg.txt; the undo and redo files and buttons are left as
        /// they are.
        /// </summary>
        private void RestoreOriginalBoxes()
        {
            File.Copy("boxesOrg.txt", "boxes.txt", true);
        }
        #endregion

        private void Page_Loaded(object sender, RoutedEventArgs e)
        {
        }

        private void BoxesGrid_RowEditEnding(object sender, DataGridRowEditEndingEventArgs e)
        {
            if (e.EditAction == DataGridEditAction.Commit)
            {
                object t = e.Row.DataContext;
            }
        }

        private void BtnDelete_Click(object sender, RoutedEventArgs e)
        {
            // SelectedItem is null when no row is selected, and then nothing happens.
            Cuboid c = (Cuboid)BoxesGrid.SelectedItem;
            if (c == null)
            {
                return;
            }
            // Any answer other than No goes ahead, which with YesNo buttons means Yes.
            if (System.Windows.Forms.MessageBox.Show("Delete You Selected Box of Size: " + c.ToSizeString(), "Power Pack Optimization System", System.Windows.Forms.MessageBoxButtons.YesNo) != System.Windows.Forms.DialogResult.No)
            {
                if (boxView.TryRemoveBox(c))
                {
                    // A snapshot is made only when none exists, so an older boxes-previous.txt is
                    // kept and undo returns to that one.
                    if (!File.Exists("boxes-previous.txt"))
                    {
                        File.Copy("boxes.txt", "boxes-previous.txt");
                        BtnUndo.IsEnabled = true;
                    }

                    // The file is rewritten from BoxesGrid.Items as they stand at this call, after
                    // TryRemoveBox.
                    WriteToFile();

                    if (c.MultiDepthBox == 0)
                    {
                        System.Windows.MessageBox.Show("Successfully Deleted!!!");
                    }
                    else
                        System.Windows.MessageBox.Show("Successfully Deleted entire Group!!!");

                    boxView.ClearAllBoxes();
                }
            }
        }

        private void BtnLoadData_Click(object sender, RoutedEventArgs e)
        {
        }

        /// <summary>
        /// Groups the grid rows by their LengthWidth string. Rows in a group keep their grid order,
        /// which for a stepped group decides the order of the heights in the written line.
        /// File.CreateText truncates boxes.txt, so a row that is not in the grid at this moment is
        /// not written.
        /// </summary>
        private void WriteToFile()
        {
            Dictionary<string, List<Cuboid>> groups = new Dictionary<string, List<Cuboid>>();
            for (int i = 0; i < BoxesGrid.Items.Count; i++)
            {
                Cuboid box = (Cuboid)BoxesGrid.Items[i];
                string key = box.LengthWidth;
                List<Cuboid> list = null;
                // TryGetValue leaves list null for a key not seen yet, which takes the else branch
                // and starts a new group.
                groups.TryGetValue(key, out list);
                if (list != null)
                {
                    list.Add(box);
                    groups[key] = list;
                }
                else
                {
                    list = new List<Cuboid>();
                    list.Add(box);
                    groups.Add(key, list);
                }
            }

            StreamWriter bf = File.CreateText("boxes.txt");
            string line = "";
            foreach (KeyValuePair<string, List<Cuboid>> group in groups)
            {
                // Groups whose key contains "SINGLE" write one line per box as
                // "XLengthxZDepthxYHeight", in the same order Save_Click appends them.
                if (group.Key.Contains("SINGLE"))
                {
                    for (int i = 0; i < group.Value.Count; i++)
                    {
                        bf.WriteLine(group.Value[i].XLength + "x" + group.Value[i].ZDepth + "x" + group.Value[i].YHeight);
                    }
                    continue;
                }

                // For a stepped box the line is the length and depth of its first step followed
                // by all heights in parentheses, joined by commas, as LoadCuboidsFromFile reads
                // it. For example, 30 x 20 with heights 10, 8, 6 gives "30x20x(10,8,6)". This
                // assumes group.Value[0] holds the first height.
                line = group.Value[0].XLength + "x" + group.Value[0].ZDepth + "x(";
                line = line + group.Value[0].YHeight;
                line = line + ",";
                for (int i = 1; i < group.Value.Count; i++)
                {
                    line = line + group.Value[i].YHeight + ",";
                }
                // The loop leaves a trailing comma, which is trimmed before the closing
                // parenthesis. A group of one row still gets parentheses, e.g. 30x20x(10).
                line = line.TrimEnd(',');
                line = line + ")";
                bf.WriteLine(line);
            }
            bf.Flush();
            bf.Close();
        }

        private void BoxesGrid_LoadingRow(object sender, DataGridRowEventArgs e)
        {
        }

        /// <summary>
        /// i is the row count before the save. It is appended to the time string to form CuboidID,
        /// and for a stepped box i + 1 becomes its group number.
        /// </summary>
        private void Save_Click(object sender, RoutedEventArgs e)
        {
            int i = BoxesGrid.Items.Count;
            if (!(MultiDepthCheckBox.IsChecked ?? false))
            {
                // All three sizes are checked here because float.Parse below would throw on text
                // that is no number.
                if (!float.TryParse(TxtLength.Text, out float _) || !float.TryParse(TxtWidth.Text, out float _) || !float.TryParse(TxtHeight.Text, out float _))
                {
                    System.Windows.MessageBox.Show("Length, width and height should be numbers.");
                    return;
                }
                Cuboid c = new Cuboid { CuboidID = DateTime.Now.ToLongTimeString() + i.ToString(), XLength = float.Parse(TxtLength.Text), ZDepth = float.Parse(TxtWidth.Text), YHeight = float.Parse(TxtHeight.Text) };
                // comparisonMode is static, so this value holds for every later Cuboid comparison.
                // It is set before Contains looks for an equal row.
                Cuboid.comparisonMode = 0;
                if (BoxesGrid.Items.Contains(c))
                {
                    System.Windows.MessageBox.Show("Box Already Exists!!!");
                    return;
                }
                // The undo snapshot is taken before the append, and only if none exists yet.
                if (!File.Exists("boxes-previous.txt"))
                {
                    File.Copy("boxes.txt", "boxes-previous.txt");
                    BtnUndo.IsEnabled = true;
                }
                StreamWriter bf = File.AppendText("boxes.txt");
                // The parsed floats are written, so a typed 010 is saved as 10.
                bf.WriteLine(c.XLength.ToString() + "x" + c.ZDepth + "x" + c.YHeight);
                bf.Flush();
                bf.Close();
                System.Windows.MessageBox.Show("Saved Successfully!!!");
                // ClearAllBoxes follows each write to boxes.txt in this window.
                boxView.ClearAllBoxes();
            }
            else
            {
                float.TryParse(TxtHeight1.Text, out float h1v);
                float.TryParse(TxtHeight2.Text, out float h2v);
                float.TryParse(TxtHeight3.Text, out float h3v);
                float.TryParse(TxtHeight4.Text, out float h4v);
                float.TryParse(TxtHeight5.Text, out float h5v);
                float.TryParse(TxtHeight6.Text, out float h6v);
                // Heights must not increase from one field to the next. A blank or unparsable
                // field reads as 0, so later empty fields are skipped by the "> 0" guards, and a
                // later field with text that is no number is refused below. For
                // example, 10, 8, 5 passes and 10, 12 is rejected. Only h1 against h2 is compared
                // without a guard.
                if (h1v < h2v || (h3v > 0 && h2v < h3v
                    || (h4v > 0 && h3v < h4v
                    || (h5v > 0 && h4v < h5v)
                    || (h6v > 0 && h5v < h6v))))
                {
                    System.Windows.MessageBox.Show("The heights should be in proper multi-depth cuboid format!! \n i.e, Height1 > Height2 > ... > Height5");
                    return;
                }
                else if (h2v <= 0)
                {
                    System.Windows.MessageBox.Show("Atleast two heights should be entered.");
                    return;
                }
                // Heights 1 and 2 are not in this list because the checks above already refuse
                // them when blank or not numbers.
                foreach (TextBox box in new[] { TxtLength, TxtWidth, TxtHeight3, TxtHeight4, TxtHeight5, TxtHeight6 })
                {
                    // Length and width must be numbers, and so must any further height entered.
                    if ((box.Text != "" || box == TxtLength || box == TxtWidth) && !float.TryParse(box.Text, out float _))
                    {
                        System.Windows.MessageBox.Show("Length, width and heights should be numbers.");
                        return;
                    }
                }
                // The group number is i + 1, so it is never 0, the value that marks single boxes.
                // The ++i below only changes CuboidID values.
                Cuboid c = new Cuboid { MultiDepthBox = i + 1, CuboidID = DateTime.Now.ToLongTimeString() + i.ToString(), XLength = float.Parse(TxtLength.Text), ZDepth = float.Parse(TxtWidth.Text), YHeight = float.Parse(TxtHeight1.Text) };
                // Builds the same line format that WriteToFile writes for stepped boxes:
                // "LxWx(H1,H2,H3,...)".
                string cuboid = TxtLength.Text + "x" + TxtWidth.Text + "x(" + TxtHeight1.Text;
                // TxtHeight2 is never blank here because h2 > 0 was required. Each non-blank field
                // adds its raw text, so length 30, width 20 and heights 10, 8 give 30x20x(10,8). A
                // gap, such as a blank Height3 with Height4 = 5, was refused above, since h3 reads
                // 0 and 0 < 5.
                if (TxtHeight2.Text != "")
                {
                    Cuboid d = new Cuboid(c, null) { CuboidID = DateTime.Now.ToLongTimeString() + (++i).ToString(), YHeight = float.Parse(TxtHeight2.Text) };
                    cuboid = cuboid + "," + TxtHeight2.Text;
                }
                if (TxtHeight3.Text != "")
                {
                    Cuboid d = new Cuboid(c, null) { CuboidID = DateTime.Now.ToLongTimeString() + (++i).ToString(), YHeight = float.Parse(TxtHeight3.Text) };
                    cuboid = cuboid + "," + TxtHeight3.Text;
                }
                if (TxtHeight4.Text != "")
                {
                    Cuboid d = new Cuboid(c, null) { CuboidID = DateTime.Now.ToLongTimeString() + (++i).ToString(), YHeight = float.Parse(TxtHeight4.Text) };
                    cuboid = cuboid + "," + TxtHeight4.Text;
                }
                if (TxtHeight5.Text != "")
                {
                    Cuboid d = new Cuboid(c, null) { CuboidID = DateTime.Now.ToLongTimeString() + (++i).ToString(), YHeight = float.Parse(TxtHeight5.Text) };
                    cuboid = cuboid + "," + TxtHeight5.Text;
                }
                if (TxtHeight6.Text != "")
                {
                    Cuboid d = new Cuboid(c, null) { CuboidID = DateTime.Now.ToLongTimeString() + (++i).ToString(), YHeight = float.Parse(TxtHeight6.Text) };
                    cuboid = cuboid + "," + TxtHeight6.Text;
                }
                string cuboidText = cuboid + ")";
                // The undo snapshot is taken as in the single-box branch, before boxes.txt is
                // appended to.
                if (!File.Exists("boxes-previous.txt"))
                {
                    File.Copy("boxes.txt", "boxes-previous.txt");
                    BtnUndo.IsEnabled = true;
                }

                StreamWriter bf = File.AppendText("boxes.txt");
                bf.WriteLine(cuboidText);
                bf.Flush();
                bf.Close();

                System.Windows.MessageBox.Show("Saved Successfully!!!");
                boxView.ClearAllBoxes();
            }
        }

        private void BtnClear_Click(object sender, RoutedEventArgs e)
        {
            ClearRightPanel();
        }
        /// <summary>
        /// Empties all size fields and unchecks the stepped option. Passing false for clear3DBox
        /// keeps the current 3D model.
        /// </summary>
        public void ClearRightPanel(bool clear3DBox = true)
        {
            TxtLength.Clear();
            TxtWidth.Clear();
            TxtHeight.Clear();
            TxtHeight1.Clear();
            TxtHeight2.Clear();
            TxtHeight3.Clear();
            TxtHeight4.Clear();
            TxtHeight5.Clear();
            TxtHeight6.Clear();
            MultiDepthCheckBox.IsChecked = false;
            if (clear3DBox)
                ModelGroup.Children.Clear();
        }

        /// <summary>
        /// Switches the panel to six height fields and carries the single height into Height1 so
        /// typed text is kept. M_unChecked copies it back the other way.
        /// </summary>
        private void M_Checked(object sender, RoutedEventArgs e)
        {
            TxtHeight.Visibility = Visibility.Collapsed;
            TxtHeight1.Visibility = Visibility.Visible;
            TxtHeight2.Visibility = Visibility.Visible;
            TxtHeight3.Visibility = Visibility.Visible;
            TxtHeight4.Visibility = Visibility.Visible;
            TxtHeight5.Visibility = Visibility.Visible;
            TxtHeight6.Visibility = Visibility.Visible;
            TxtHeight1.Text = TxtHeight.Text;
        }

        private void M_unChecked(object sender, RoutedEventArgs e)
        {
            TxtHeight.Visibility = Visibility.Visible;
            TxtHeight1.Visibility = Visibility.Collapsed;
            TxtHeight2.Visibility = Visibility.Collapsed;
            TxtHeight3.Visibility = Visibility.Collapsed;
            TxtHeight4.Visibility = Visibility.Collapsed;
            TxtHeight5.Visibility = Visibility.Collapsed;
            TxtHeight6.Visibility = Visibility.Collapsed;
            TxtHeight.Text = TxtHeight1.Text;
        }



        /// <summary>
        /// Fills mesh m with a box whose lowest corner sits at (x, y, z). Positions 0–7 are the
        /// corners, and the bits of each index give the point: bit 0 set means at XLength, bit 1 at
        /// YHeight, bit 2 at ZDepth. For example, 5 is (XLength, 0, ZDepth).
        /// </summary>
        private void AddCuboidData(MeshGeometry3D m, Cuboid box, float x = 0, float y = 0, float z = 0)
        {
            Point3DCollection p3dc = new Point3DCollection();

            p3dc.Add(new Point3D(0 + x, 0 + y, 0 + z));//back bottom left corner
            p3dc.Add(new Point3D(box.XLength + x, 0 + y, 0 + z));//back bottom right corner
            p3dc.Add(new Point3D(0 + x, box.YHeight + y, 0 + z));//back upper left corner
            p3dc.Add(new Point3D(box.XLength + x, box.YHeight + y, 0 + z));//back upper right corner

            p3dc.Add(new Point3D(0 + x, 0 + y, box.ZDepth + z));//front bottom left corner
            p3dc.Add(new Point3D(box.XLength + x, 0 + y, box.ZDepth + z));//front bottom right corner
            p3dc.Add(new Point3D(0 + x, box.YHeight + y, box.ZDepth + z));//front upper left corner
            p3dc.Add(new Point3D(box.XLength + x, box.YHeight + y, box.ZDepth + z));//front upper right corner

            // midPoint is half of ZDepth + z, so with z = 0 and ZDepth 20 it is 10. Points 8–15
            // sit above the top face by midPoint·sin 30° (5 here) and outside it by midPoint·cos
            // 30° (about 8.66). Points 8 and 9 are behind the back edge, 10 and 11 in front of the
            // front edge, 12 and 13 beyond the X = x side, and 14 and 15 beyond the X = XLength
            // side.
            float midPoint = (box.ZDepth + z) / 2;
            p3dc.Add(
                new Point3D(0 + x, box.YHeight + y + midPoint * Math.Sin(ConvertToRadians(30)), z - midPoint * Math.Cos(ConvertToRadians(30)))
                );
            p3dc.Add(
                new Point3D(box.XLength + x, box.YHeight + y + midPoint * Math.Sin(ConvertToRadians(30)), z - midPoint * Math.Cos(ConvertToRadians(30)))
                );
            p3dc.Add(
                new Point3D(0 + x, box.YHeight + y + midPoint * Math.Sin(ConvertToRadians(30)), box.ZDepth + z + midPoint * Math.Cos(ConvertToRadians(30)))
                );
            p3dc.Add(
                new Point3D(box.XLength + x, box.YHeight + y + midPoint * Math.Sin(ConvertToRadians(30)), box.ZDepth + z + midPoint * Math.Cos(ConvertToRadians(30)))
                );
            p3dc.Add(
                new Point3D(x - midPoint * Math.Cos(ConvertToRadians(30)), box.YHeight + y + midPoint * Math.Sin(ConvertToRadians(30)), 0 + z)
                );
            p3dc.Add(
                new Point3D(x - midPoint * Math.Cos(ConvertToRadians(30)), box.YHeight + y + midPoint * Math.Sin(ConvertToRadians(30)), box.ZDepth + z)
                );
            p3dc.Add(
                new Point3D(box.XLength + x + midPoint * Math.Cos(ConvertToRadians(30)), box.YHeight + y + midPoint * Math.Sin(ConvertToRadians(30)), 0 + z)
                );
            p3dc.Add(
                new Point3D(box.XLength + x + midPoint * Math.Cos(ConvertToRadians(30)), box.YHeight + y + midPoint * Math.Sin(ConvertToRadians(30)), box.ZDepth + z)
                );


            m.Positions = p3dc;

            // The first ten triangles cover the X = XLength, front, X = 0, back and bottom faces,
            // two each. The top face has none of its own, and the last eight join its edges to
            // points 8–15 as four sloped flaps.
            int[] intArray = new int[] { 7, 1, 3,
                                         7, 5, 1,

                                         6, 5, 7,
                                         6, 4, 5,

                                         0, 2, 4,
                                         4, 2, 6,

                                         0, 1, 2,
                                         3, 2, 1,

                                         0, 5, 1,
                                         5, 0, 4,

                                         //virtual dimensions
                                         3, 8, 2,  // top back 
                                         3, 9, 8,
                                         6, 10, 7,  // top front
                                         7, 10, 11,
                                         2, 12, 6,   // top right
                                         6, 12, 13,
                                         3, 7, 14,    // top left 
                                         15, 14, 7
                                       };

            // MeshGeometry3D.TriangleIndices takes an Int32Collection, so the array is copied into
            // one.
            var triangleindices = new Int32Collection();
            foreach (int i in intArray)
            {
                triangleindices.Add(i);
            }


            m.TriangleIndices = triangleindices;
        }

        /// <summary>
        /// Adds three text labels to ModelGroup, placed 5 units off the box: length at mid X in
        /// front of the front face, width at mid Z beyond the X = length side, and height at mid Y
        /// in front of the X = 0 edge. Note that height comes before width in the parameters.
        /// </summary>
        private void DisplayMeasurements(float length, float height, float width)
        {
            GeometryModel3D lengthLabel = MeshExtensions.CreateTextLabel3D(length.ToString(), System.Windows.Media.Brushes.Black, true, 0.3,
                                new System.Windows.Media.Media3D.Point3D(length / 2, 0, width + 5),
                                new System.Windows.Media.Media3D.Vector3D(5, 0, 0), new System.Windows.Media.Media3D.Vector3D(0, 0, 10));
            ModelGroup.Children.Add(lengthLabel);
            GeometryModel3D widthLabel = MeshExtensions.CreateTextLabel3D(width.ToString(), System.Windows.Media.Brushes.Black, true, 0.3,
                                new System.Windows.Media.Media3D.Point3D(length + 5, 0, width / 2),
                                new System.Windows.Media.Media3D.Vector3D(5, 0, 0),
                                new System.Windows.Media.Media3D.Vector3D(0, 0, 10));
            ModelGroup.Children.Add(widthLabel);
            GeometryModel3D heightLabel = MeshExtensions.CreateTextLabel3D(height.ToString(), Brushes.Black, true, 0.3,
                                new Point3D(0, height / 2, width + 5),
                                new Vector3D(0, 5, 0),
                                new Vector3D(0, 0, 10));

            ModelGroup.Children.Add(heightLabel);
        }

        /// <summary>
        /// For example, 30 gives π/6, about 0.5236, so AddCuboidData gets sin 0.5 and cos about
        /// 0.866.
        /// </summary>
        public double ConvertToRadians(double angle)
        {
            return (Math.PI / 180) * angle;
        }


        /// <summary>
        /// Only acts when a row is added to the selection; losing the selection without a new row
        /// leaves the last model shown. The mesh is added to ModelGroup empty and filled through
        /// the same reference afterwards.
        /// </summary>
        private void BoxesGrid_SelectionChanged(object sender, EventArgs e)
        {
            if (((SelectionChangedEventArgs)e).AddedItems.Count > 0)
            {
                ModelGroup.Children.Clear();
                MeshGeometry3D mesh = new MeshGeometry3D();
                // The texture coordinates repeat the unit square's corners in groups of four and
                // are paired with positions by index.
                mesh.TextureCoordinates = PointCollection.Parse("0,1  1,1  0,0  1,0  0,1  1,1  0,0  1,0  0,1  1,1  0,0  1,0  0,1 1,1 0,0 1,0 0,1 1,1 0,0 1,0");
                // The image is resolved relative to this window's base URI and covers every face.
                var myMaterial = new DiffuseMaterial(new ImageBrush(new BitmapImage(new Uri(BaseUriHelper.GetBaseUri(this), "/Icons/pattern.jpg"))));
                GeometryModel3D m = new GeometryModel3D(mesh, myMaterial);
                ModelGroup.Children.Add(m);
                // The group number of the newly selected row decides the case: 0 draws that box
                // alone, and any other value draws the tallest member of its group.
                int n = ((Cuboid)((SelectionChangedEventArgs)e).AddedItems[0]).MultiDepthBox;
                Cuboid c;
                if (n == 0)
                {
                    c = new Cuboid((Cuboid)((SelectionChangedEventArgs)e).AddedItems[0], null);
                    ScaleMeasurements(c);
                    AddCuboidData(mesh, c, 0, 0, 0);
                    DisplayMeasurements(c.XLength, c.YHeight, c.ZDepth);
                    PopulateRightPanel(c, null);
                    return;
                }
                else
                {
                    // The tallest member gives the outline, and the full list fills the height
                    // fields.
                    List<Cuboid> childboxes = boxView.FindBoxesByDepth(n);
                    c = FindTallestBox(childboxes);
                    ScaleMeasurements(c);
                    AddCuboidData(mesh, c, 0, 0, 0);
                    DisplayMeasurements(c.XLength, c.YHeight, c.ZDepth);
                    PopulateRightPanel(c, childboxes);
                }
            }
        }

        /// <summary>
        /// Returns the member with the greatest YHeight and keeps the earlier one on ties. An empty
        /// list makes childboxes[0] throw.
        /// </summary>
        private Cuboid FindTallestBox(List<Cuboid> childboxes)
        {

            Cuboid c = childboxes[0];
            for (int i = 1; i < childboxes.Count; i++)
            {
                if (childboxes[i].YHeight > c.YHeight)
                {
                    c = childboxes[i];
                }
            }

            return c;
        }

        /// <summary>
        /// Picks a zoom from the sum of the three sizes: under 20 gives 0.15, under 50 gives 0.1,
        /// over 80 gives 0.05, and 50 through 80 gives 0.07. For 30 × 10 × 20 the sum is 60, so
        /// 0.07. Boxes taller than 30 move down by 1.6, and boxes lower than 6 move up by 0.7.
        /// </summary>
        private void ScaleMeasurements(Cuboid box)
        {
            if ((box.XLength + box.YHeight + box.ZDepth) < 20)
            {
                ScaleTransform.ScaleX = ScaleTransform.ScaleY = ScaleTransform.ScaleZ = 0.15;
            }
            else if ((box.XLength + box.YHeight + box.ZDepth) < 50)
            {
                ScaleTransform.ScaleX = ScaleTransform.ScaleY = ScaleTransform.ScaleZ = 0.1;
            }
            else if ((box.XLength + box.YHeight + box.ZDepth) > 80)
            {
                ScaleTransform.ScaleX = ScaleTransform.ScaleY = ScaleTransform.ScaleZ = 0.05;
            }
            else
            {
                ScaleTransform.ScaleX = ScaleTransform.ScaleY = ScaleTransform.ScaleZ = 0.07;
            }

            if (box.YHeight > 30)
            {
                TranslateTransform.OffsetY = -1.6;
            }
            else if (box.YHeight < 6)
            {
                TranslateTransform.OffsetY = 0.7;
            }
            else
                TranslateTransform.OffsetY = 0;

            // Long flat boxes are shifted left; any other box is drawn at no horizontal offset.
            if (box.XLength > 60 && box.YHeight < 20)
            {
                TranslateTransform.OffsetX = -1;
            }
            else
                TranslateTransform.OffsetX = 0;
        }

        /// <summary>
        /// Fills the side panel from a selected row. A null list means a single box with one height
        /// field.
        /// </summary>
        private void PopulateRightPanel(Cuboid box, List<Cuboid> childboxes = null)
        {
            // Passing false keeps the model that BoxesGrid_SelectionChanged has just built.
            ClearRightPanel(false);

            if (childboxes == null)
            {
                TxtLength.Text = box.XLength.ToString();
                TxtWidth.Text = box.ZDepth.ToString();
                MultiDepthCheckBox.IsChecked = false;
                TxtHeight.Text = box.YHeight.ToString();
                return;
            }

            TxtLength.Text = box.XLength.ToString();
            TxtWidth.Text = box.ZDepth.ToString();
            MultiDepthCheckBox.IsChecked = true;

            int ct = childboxes.Count;
            // The list is sorted in place with Cuboid's own ordering and read from its end, so the
            // last item goes into Height1. With three members, Height1 to Height3 take indices 2,
            // 1 and 0, and ct reaches 0 and stops. Beyond six members, the first ones after
            // sorting are not shown.
            childboxes.Sort();
            TxtHeight1.Text = (childboxes[--ct].YHeight).ToString();
            if (ct > 0)
                TxtHeight2.Text = (childboxes[--ct].YHeight).ToString();
            if (ct > 0)
                TxtHeight3.Text = (childboxes[--ct].YHeight).ToString();
            if (ct > 0)
                TxtHeight4.Text = (childboxes[--ct].YHeight).ToString();
            if (ct > 0)
                TxtHeight5.Text = (childboxes[--ct].YHeight).ToString();
            if (ct > 0)
                TxtHeight6.Text = (childboxes[--ct].YHeight).ToString();
        }

        #region Button Clicks
        /// <summary>
        /// Runs on a mouse event. ClearAllBoxes follows the copy, as after every write to
        /// boxes.txt, and the undo snapshot stays in place.
        /// </summary>
        private void BtnRestoreOriginal_Click(object sender, MouseButtonEventArgs e)
        {
            RestoreOriginalBoxes();
            boxView.ClearAllBoxes();
        }

        /// <summary>
        /// Runs on a mouse event; after the file swap, ClearAllBoxes is called as after any change
        /// to boxes.txt.
        /// </summary>
        private void BtnRedo_Click(object sender, MouseButtonEventArgs e)
        {
            RedoCutsFromFile();
            boxView.ClearAllBoxes();
        }

        /// <summary>
        /// Runs on a mouse event; after the file swap, ClearAllBoxes is called as after any change
        /// to boxes.txt.
        /// </summary>
        private void BtnUndo_Click(object sender, MouseButtonEventArgs e)
        {
            UndoCutsFromFile();
            boxView.ClearAllBoxes();
        }
        #endregion        
    }
}
