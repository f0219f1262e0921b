/*
 * Builds a WPF 3D model that shows a string as a flat textured quad. The text is drawn by a
 * TextBlock painted onto the quad through a VisualBrush.
 */
using System.Windows.Controls;
using System.Windows.Media;
using System.Windows.Media.Media3D;

namespace solraDex
{
    internal static class MeshExtensions
    {
        /// <summary>
        /// A flat 3D text label: a rectangle of the given height centred at center, running along
        /// over and up, painted with the text. Double-sided labels can be read from behind too.
        /// </summary>
        public static GeometryModel3D CreateTextLabel3D(string text, Brush textColor, bool isDoubleSided, double height, Point3D center, Vector3D over, Vector3D up)
        {
            TextBlock block = new TextBlock(new System.Windows.Documents.Run(text));
            block.Foreground = textColor;
            DiffuseMaterial material = new DiffuseMaterial(new VisualBrush(block));
            // The width gives each character a square as tall as the label: "AB" at height 1 makes
            // a quad 2 wide and 1 high.
            double width = text.Length * height;
            // Normalising makes the width and height come out in world units, whatever the lengths
            // of the vectors passed in.
            over.Normalize();
            up.Normalize();
            // p0 is the bottom-left corner, half the width back along over and half the height
            // down along up. p1 is the top-left corner, p2 the bottom-right and p3 the top-right.
            Point3D p0 = center - width / 2 * over - height / 2 * up;
            Point3D p1 = p0 + up * height;
            Point3D p2 = p0 + over * width;
            Point3D p3 = p0 + up * height + over * width;
            MeshGeometry3D mesh = new MeshGeometry3D();
            mesh.Positions = new Point3DCollection { p0, p1, p2, p3 };
            // The triangles 0-3-1 and 0-2-3 run counter-clockwise when over points right and up
            // points up. WPF treats that winding as the front face, so only that side is drawn.
            mesh.TriangleIndices = new Int32Collection { 0, 3, 1, 0, 2, 3 };
            if (isDoubleSided)
            {
                mesh.Positions.Add(p0);
                mesh.Positions.Add(p1);
                mesh.Positions.Add(p2);
                mesh.Positions.Add(p3);
                // The copied corners 4 to 7 are wound the other way, 4-5-7 and 4-7-6, so the quad
                // is drawn from behind as well.
                foreach (int i in new[] { 4, 5, 7, 4, 7, 6 })
                {
                    mesh.TriangleIndices.Add(i);
                }
                // The back copies have their u coordinates mirrored, with the p0 copy at u 1 and
                // the p2 copy at u 0, so the text reads left to right from behind instead of
                // backwards.
                mesh.TextureCoordinates = new PointCollection { new System.Windows.Point(0, 1), new System.Windows.Point(0, 0), new System.Windows.Point(1, 1), new System.Windows.Point(1, 0), new System.Windows.Point(1, 1), new System.Windows.Point(1, 0), new System.Windows.Point(0, 1), new System.Windows.Point(0, 0) };
            }
            else
            {
                mesh.TextureCoordinates = new PointCollection { new System.Windows.Point(0, 1), new System.Windows.Point(0, 0), new System.Windows.Point(1, 1), new System.Windows.Point(1, 0) };
            }
            return new GeometryModel3D(mesh, material);
        }
    }
}
