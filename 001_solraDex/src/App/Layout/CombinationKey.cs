/*
 * Defines a key whose identity is a box index, an order and a note, and which carries padding,
 * margins and overlap as extra data that does not affect identity. Keys can be built from explicit
 * values or from Cuboid's current static comparison settings. They sort by order, so collections
 * of them can be ranked.
 */
using System;
using CuboidModels;

namespace App.Layout
{
    class CombinationKey : IEquatable<CombinationKey>, IComparable<CombinationKey>
    {
        int index;
        float padding;
        float marginx;
        float marginy;
        float marginz;
        string note = "";
        float overlap;
        int order;
        public int GetIndex() { return index; }
        public void SetIndex(int value) { index = value; }
        public float Padding { get => padding; set => padding = value; }
        public float MarginX { get => marginx; set => marginx = value; }
        public float MarginY { get => marginy; set => marginy = value; }
        public float MarginZ { get => marginz; set => marginz = value; }
        public float OverLap { get => overlap; set => overlap = value; }
        public int GetOrder() { return order; }
        public void SetOrder(int value) { order = value; }

        /// <summary>
        /// Leaves order at 0 and note empty, so all keys built here with the same boxIndex are
        /// equal whatever their margins or overlap.
        /// </summary>
        public CombinationKey(int boxIndex, float pad, float mx, float my, float mz, float overlapValue)
        {
            index = boxIndex;
            padding = pad;
            marginx = mx;
            marginy = my;
            marginz = mz;
           
            overlap = overlapValue;
        }

        /// <summary>
        /// Takes index and the three margins from Cuboid's static settings at construction time;
        /// later changes to those settings do not reach this key. Padding stays 0.
        /// </summary>
        public CombinationKey(int order = 0, float overlapValue = 0, string noteText = "")
        {
            index = Cuboid.comparisonMode;
            marginx = Cuboid.xTolerance;
            marginy = Cuboid.yTolerance;
            marginz = Cuboid.zTolerance;
            overlap = overlapValue;
            this.order = order; note = noteText;
        }

        public override bool Equals(object otherInstance)
        {
            // The as cast yields null for any other type, so such objects compare unequal.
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
                // Identity is index, order and note only, so keys differing just in padding, margins
                // or overlap count as equal.
                return ((this.index == otherInstance.index) && (this.order == otherInstance.order) && (this.note== otherInstance.note));
            }
        }
        // Provide a method for hashing.
        public override int GetHashCode()
        {
            // Must use the same three fields as Equals. With index 1 and order 2 this gives 9018 *
            // 23 = 207414 plus the note's hash. Overflow wraps in an unchecked context.
            int hash = 17;
            hash = hash * 23 + this.index.GetHashCode();
            hash = hash * 23 + this.order.GetHashCode();
            hash = hash * 23 + this.note.GetHashCode();
            return hash;

        }

        public int CompareTo(CombinationKey other)
        {
            // Order alone decides sorting: two keys with order 3 and different notes compare as 0
            // even though Equals calls them different.
            return this.order.CompareTo(other.order);
        }
    }



}
