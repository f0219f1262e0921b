using System;
using CuboidModels;

namespace App.Layout
{
    class CombinationKey : IEquatable<CombinationKey>, IComparable<CombinationKey>
    {
        int box;
        float padding;
        float marginx;
        float marginy;
        float marginz;
        string note = "";
        float overlap;
        int bindno;
        public int GetIndex() { return box; }
        public void SetIndex(int value) { box = value; }
        public float Padding { get => padding; set => padding = value; }
        public float MarginX { get => marginx; set => marginx = value; }
        public float MarginY { get => marginy; set => marginy = value; }
        public float MarginZ { get => marginz; set => marginz = value; }
        public float OverLap { get => overlap; set => overlap = value; }
        public int GetOrder() { return bindno; }
        public void SetOrder(int value) { bindno = value; }

        public CombinationKey(int boxIndex, float pad, float mx, float my, float mz, float overlapValue)
        {
            box = boxIndex;
            padding = pad;
            marginx = mx;
            marginy = my;
            marginz = mz;
           
            overlap = overlapValue;
        }

        /// <summary>
        /// The index and margins come from Cuboid's static state at construction time. A null
        /// noteText makes GetHashCode throw.
        /// </summary>
        public CombinationKey(int order = 0, float overlapValue = 0, string noteText = "")
        {
            box = Cuboid.comparisonMode;
            marginx = Cuboid.xTolerance;
            marginy = Cuboid.yTolerance;
            marginz = Cuboid.zTolerance;
            overlap = overlapValue;
            bindno = order; note = noteText;
        }

        public override bool Equals(object otherInstance)
        {
            return this.Equals(otherInstance as CombinationKey);
        }
        // Test for equality.
        public bool Equals(CombinationKey otherInstance)
        {
            if (otherInstance == null)
            {
                return false;
            }
            else
            {
                // Identity is box, order and note only, so keys differing just in padding, margins
                // or overlap count as equal.
                return ((this.box == otherInstance.box) && (this.bindno == otherInstance.bindno) && (this.note== otherInstance.note));
            }
        }
        // Provide a method for hashing.
        public override int GetHashCode()
        {
            // Must use the same three fields as Equals. With box 1 and order 2 this gives 9018 *
            // 23 = 207414 plus the note's hash. Overflow wraps in an unchecked context.
            int hash = 17;
            hash = hash * 23 + this.box.GetHashCode();
            hash =      hash * 23 + this.bindno.GetHashCode();
            hash = hash * 23 + this.note.GetHashCode();
            return hash;

        }

        public int CompareTo(CombinationKey other)
        {
            // Sorts by order alone, so a zero result need not mean Equals is true. A null argument
            // throws.
            return this.bindno.CompareTo(other.bindno);
        }
    }



}
