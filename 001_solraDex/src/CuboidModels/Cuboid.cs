/*
 * Models a box by its length, height and depth, with display flags, padding, a multi-depth count
 * and a link to the box it was derived from. Equality depends on the static comparisonMode shared
 * by every instance. Mode 0, or any value outside 1 to 10, matches exact sizes. Modes 1 to 10 use
 * Fits and the Matches methods to accept boxes whose sizes, after padding, leave a gap set by the
 * static margin and per-axis tolerances. GetHashCode follows the same mode, so the mode and
 * tolerances should be set before boxes are hashed or compared. Setting the three sizes, the ID or
 * the multi-depth count raises PropertyChanged; the other setters and Add do not.
 */
using System;
using System.ComponentModel;

namespace CuboidModels
{
    internal class Cuboid : IEquatable<Cuboid>, INotifyPropertyChanged, IComparable<Cuboid>
    {
        public event PropertyChangedEventHandler PropertyChanged;

        public Cuboid()
        {
        }

        /// <summary>
        /// Takes over the box's ID, sizes and flags and records the box it was derived from.
        /// </summary>
        public Cuboid(Cuboid box, Cuboid original)
        {
            // Every stored value except color is taken from box, and the source's own original
            // link is replaced by the one passed in.
            cuboidId = box.cuboidId;
            xLength = box.xLength;
            yHeight = box.yHeight;
            zDepth = box.zDepth;
            flapSize = box.flapSize;
            multiLength = box.multiLength;
            padding = box.padding;
            multiDepthBox = box.multiDepthBox;
            isMultiDepth = box.isMultiDepth;
            isFragile = box.isFragile;
            isRotatable = box.isRotatable;
            isStackable = box.isStackable;
            isFlipped = box.isFlipped;
            // original may be null, and GetOriginal then treats this copy as its own original.
            this.original = original;
        }

        public float XLength
        {
            get
            {
                return this.xLength;
            }
            set
            {
                this.xLength = value;
                // Listeners are notified after the field is set, so a handler that reads XLength
                // sees the new value.
                this.OnPropertyChanged(StringTable.StringTable.e6FBeOXFMA(1594));
            }
        }

        public float YHeight
        {
            get
            {
                return this.yHeight;
            }
            set
            {
                this.yHeight = value;
                this.OnPropertyChanged(StringTable.StringTable.e6FBeOXFMA(1628));
            }
        }

        public float ZDepth
        {
            get
            {
                return this.zDepth;
            }
            set
            {
                this.zDepth = value;
                this.OnPropertyChanged(StringTable.StringTable.e6FBeOXFMA(1612));
            }
        }

        public string CuboidID
        {
            get
            {
                return this.cuboidId;
            }
            set
            {
                this.cuboidId = value;
                this.OnPropertyChanged(StringTable.StringTable.e6FBeOXFMA(4032));
            }
        }

        public string YHeigthWithMulti
        {
            get
            {
                // The negated test sends zero, negative and NaN lengths to the plain height.
                // Example: multiLength 2 and YHeight 30 join 2 and 30 with strings from the string
                // table.
                if (!(this.GetMultiLength() > 0f))
                {
                    return this.YHeight.ToString();
                }
                return this.GetMultiLength().ToString() + StringTable.StringTable.e6FBeOXFMA(828) + this.YHeight.ToString() + StringTable.StringTable.e6FBeOXFMA(834);
            }
        }

        public string LengthWidth
        {
            get
            {
                // A zero or negative count selects fixed text; a positive count adds the count,
                // the length and the depth.
                if (this.multiDepthBox <= 0)
                {
                    return StringTable.StringTable.e6FBeOXFMA(4052);
                }
                return StringTable.StringTable.e6FBeOXFMA(4078) + this.multiDepthBox.ToString() + StringTable.StringTable.e6FBeOXFMA(858) + this.xLength.ToString() + StringTable.StringTable.e6FBeOXFMA(4106) + this.zDepth.ToString();
            }
        }

        public string GroupDesc
        {
            get
            {
                // Unlike LengthWidth, the multi-depth form leaves out the count and shows only
                // length and depth.
                if (this.multiDepthBox <= 0)
                {
                    return StringTable.StringTable.e6FBeOXFMA(4116);
                }
                return StringTable.StringTable.e6FBeOXFMA(4146) + this.xLength.ToString() + StringTable.StringTable.e6FBeOXFMA(4106) + this.zDepth.ToString();
            }
        }

        public string Color
        {
            get
            {
                return this.color;
            }
            set
            {
                this.color = value;
            }
        }

        public bool IsFragile
        {
            get
            {
                return this.isFragile;
            }
            set
            {
                this.isFragile = value;
            }
        }

        public int MultiDepthBox
        {
            get
            {
                return this.multiDepthBox;
            }
            set
            {
                this.multiDepthBox = value;
                this.OnPropertyChanged(StringTable.StringTable.e6FBeOXFMA(4174));
            }
        }

        public float FlapSize
        {
            get
            {
                return this.flapSize;
            }
            set
            {
                this.flapSize = value;
            }
        }

        public bool IsMultiDepth
        {
            get
            {
                return this.isMultiDepth;
            }
            set
            {
                this.isMultiDepth = value;
            }
        }

        public float GetMultiLength()
        {
            return this.multiLength;
        }

        /// <summary>
        /// This plain method pair raises no notification; a positive value makes YHeigthWithMulti
        /// prefix the height with it.
        /// </summary>
        public void SetMultiLength(float value)
        {
            this.multiLength = value;
        }

        public Cuboid GetOriginal()
        {
            // A box with no recorded source is its own original, so this never returns null.
            if (this.original == null)
            {
                return this;
            }
            return this.original;
        }

        public void Add(Cuboid other)
        {
            // Sizes and padding are summed in place, and ID, flags, multiLength and multiDepthBox
            // are left as they were. No PropertyChanged is raised because the fields are set
            // directly. Example: 10x20x30 plus 5x5x5 becomes 15x25x35.
            this.xLength += other.xLength;
            this.yHeight += other.yHeight;
            this.zDepth += other.zDepth;
            this.padding += other.padding;
        }

        public override string ToString()
        {
            return "Length: " + this.xLength + ", Height: " + this.yHeight + ", Depth (Z): " + this.zDepth;
        }

        public string ToSizeString()
        {
            // Sizes appear in the order length, depth, height, unlike ToString's length, height,
            // depth.
            return this.xLength + " X " + this.zDepth + " X " + this.yHeight;
        }

        public bool Equals(Cuboid other)
        {
            bool result;
            if (other == null)
            {
                result = false;
            }
            else
            {
                // The shared mode is read at call time, so the same pair of boxes can be equal
                // under one mode and not under another.
                switch (Cuboid.comparisonMode)
                {
                    case 1:
                        // All six orderings of other's sizes are tried against this box's axes,
                        // stopping at the first that fits, so a box turned on its side still
                        // matches.
                        result = (this.Fits(other.xLength, other.yHeight, other.zDepth) || this.Fits(other.yHeight, other.xLength, other.zDepth) || this.Fits(other.zDepth, other.yHeight, other.xLength) || this.Fits(other.xLength, other.zDepth, other.yHeight) || this.Fits(other.zDepth, other.xLength, other.yHeight) || this.Fits(other.yHeight, other.zDepth, other.xLength));
                        break;
                    case 2:
                        // Modes 2 to 7 check only two axes, each pair in both orientations; the
                        // third axis is ignored.
                        result = this.MatchesXY(other.xLength, other.yHeight);
                        break;
                    case 3:
                        result = this.MatchesXY(other.yHeight, other.xLength);
                        break;
                    case 4:
                        result = this.MatchesXZ(other.xLength, other.zDepth);
                        break;
                    case 5:
                        result = this.MatchesXZ(other.zDepth, other.xLength);
                        break;
                    case 6:
                        result = this.MatchesYZ(other.yHeight, other.zDepth);
                        break;
                    case 7:
                        result = this.MatchesYZ(other.zDepth, other.yHeight);
                        break;
                    case 8:
                        // Modes 8 to 10 check one axis, and the rounded-up gap must equal margin
                        // plus tolerance rather than twice the margin. Example: margin 1,
                        // xTolerance 3, padding 0, xLength 20 and other 16.2 give a gap of 3.8,
                        // rounded up to 4, which matches.
                        result = (Math.Ceiling(this.xLength - (other.xLength + this.padding)) == Cuboid.margin + Cuboid.xTolerance);
                        break;
                    case 9:
                        result = (Math.Ceiling(this.yHeight - (other.yHeight + this.padding)) == Cuboid.margin + Cuboid.yTolerance);
                        break;
                    case 10:
                        result = (Math.Ceiling(this.zDepth - (other.zDepth + this.padding)) == Cuboid.margin + Cuboid.zTolerance);
                        break;
                    default:
                        // Floats are compared exactly, so sizes must be identical, not just close;
                        // color, padding and the flags are not compared.
                        result = (this.multiDepthBox == other.multiDepthBox && this.xLength == other.xLength && this.zDepth == other.zDepth && this.yHeight == other.yHeight);
                        break;
                }
            }
            return result;
        }

        public bool Fits(float length, float height, float depth)
        {
            // The gap on each axis must lie in [2*margin, 2*margin + tolerance]. Example: margin
            // 1, xTolerance 3, xLength 20, length 15, padding 0 gives gap 5, which passes since it
            // lies in [2, 5]; gap 6 would fail.
            float xGap = this.xLength - (length + this.padding);
            float yGap = this.yHeight - (height + this.padding);
            float zGap = this.zDepth - (depth + this.padding);
            // All three gaps must pass, and padding is taken off every axis, so a larger padding
            // needs a larger box.
            return (xGap >= 2f * Cuboid.margin && xGap <= 2f * Cuboid.margin + Cuboid.xTolerance) && (yGap >= 2f * Cuboid.margin && yGap <= 2f * Cuboid.margin + Cuboid.yTolerance && zGap >= 2f * Cuboid.margin && zGap <= 2f * Cuboid.margin + Cuboid.zTolerance);
        }

        public bool MatchesXY(float length, float height)
        {
            // The gap is rounded up before the exact test, so with margin 1 and xTolerance 3 any
            // gap above 4 and up to 5 passes. Example: length 15.5 against xLength 20 gives 4.5,
            // rounded up to 5, a match; 14.5 gives 5.5, rounded up to 6, no match.
            float xGap = this.xLength - (length + this.padding);
            float yGap = this.yHeight - (height + this.padding);
            return Math.Ceiling(xGap) == 2f * Cuboid.margin + Cuboid.xTolerance && Math.Ceiling(yGap) == 2f * Cuboid.margin + Cuboid.yTolerance;
        }

        public bool MatchesXZ(float length, float depth)
        {
            // The rule is the same as MatchesXY, applied to the length and depth axes.
            float xGap = this.xLength - (length + this.padding);
            float zGap = this.zDepth - (depth + this.padding);
            return Math.Ceiling(xGap) == 2f * Cuboid.margin + Cuboid.xTolerance && Math.Ceiling(zGap) == 2f * Cuboid.margin + Cuboid.zTolerance;
        }

        public bool MatchesYZ(float height, float depth)
        {
            // The rule is the same as MatchesXY, applied to the height and depth axes.
            float yGap = this.yHeight - (height + this.padding);
            float zGap = this.zDepth - (depth + this.padding);
            return Math.Ceiling(yGap) == 2f * Cuboid.margin + Cuboid.yTolerance && Math.Ceiling(zGap) == 2f * Cuboid.margin + Cuboid.zTolerance;
        }

        public override bool Equals(object obj)
        {
            bool result;
            if (obj == null)
            {
                result = false;
            }
            else
            {
                // Null and anything that is not a Cuboid are never equal; a Cuboid goes through
                // the mode-dependent Equals.
                Cuboid other = obj as Cuboid;
                if (other != null)
                {
                    result = this.Equals(other);
                }
                else
                {
                    result = false;
                }
            }
            return result;
        }

        /// <summary>
        /// Equal boxes must hash alike. The exact modes hash the sizes and the multi-depth count
        /// that Equals compares; modes 1 to 10 match other sizes within tolerances or in other
        /// orientations, so there every box hashes alike.
        /// </summary>
        public override int GetHashCode()
        {
            if (Cuboid.comparisonMode >= 1 && Cuboid.comparisonMode <= 10)
            {
                return 0;
            }
            // Multiplication binds tighter than XOR, so the height and depth hashes are scaled by
            // 31 and 961 before all four values are combined.
            return this.multiDepthBox ^ this.xLength.GetHashCode() ^ this.yHeight.GetHashCode() * 31 ^ this.zDepth.GetHashCode() * 961;
        }

        private void OnPropertyChanged(string propertyName)
        {
            if (this.PropertyChanged != null)
            {
                this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
            }
        }

        public int CompareTo(Cuboid other)
        {
            // Boxes are ordered only by the sum of their sizes, so 10x20x30 (sum 60) sorts before
            // 25x25x25 (sum 75), and different shapes with the same sum compare as 0. other must
            // not be null.
            return (this.xLength + this.zDepth + this.yHeight).CompareTo(other.xLength + other.zDepth + other.yHeight);
        }

        /// <summary>
        /// This is shared by all boxes. Changing it changes Equals and GetHashCode for every
        /// existing box, so hash-based collections filled under one mode do not suit another.
        /// </summary>
        public static int comparisonMode;

        /// <summary>
        /// Slack above twice the margin that Fits allows on this axis; the Matches methods and
        /// modes 8 to 10 use it as part of an exact target.
        /// </summary>
        public static float xTolerance;

        public static float yTolerance;

        public static float zTolerance;

        public static float spacingMargin;

        public static float wallThickness;

        /// <summary>
        /// Clearance used in every tolerance check: it counts twice per axis in Fits and the
        /// Matches methods, and once in modes 8 to 10.
        /// </summary>
        public static float margin;

        private float xLength;

        private float yHeight;

        private float zDepth;

        private float flapSize;

        private float multiLength;

        private bool isMultiDepth = false;

        private bool isFragile = false;

        /// <summary>
        /// Padding is subtracted along with the other box's size on each axis before a gap is
        /// tested; after construction only Add changes it.
        /// </summary>
        private float padding = 0f;

        /// <summary>
        /// Stays null unless set by the copying constructor.
        /// </summary>
        private Cuboid original;

        public bool isRotatable = false;

        public bool isStackable = false;

        public bool isFlipped = false;

        private string cuboidId = "";

        private string color = "F";

        /// <summary>
        /// Zero or less means no multi-depth group for LengthWidth and GroupDesc; exact-mode Equals
        /// and GetHashCode also use it.
        /// </summary>
        private int multiDepthBox = 0;
    }
}
