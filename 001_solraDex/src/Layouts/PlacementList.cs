/*
 * Holds cuboid placements in a list that starts empty. SetPlacements swaps in the caller's list,
 * and GetPlacements returns that same instance.
 */
using System.Collections.Generic;

namespace Layouts
{
    internal class PlacementList
    {
        internal List<Placements.CuboidPlacement> GetPlacements()
        {
            return this.placements;
        }

        internal void SetPlacements(List<Placements.CuboidPlacement> value)
        {
            this.placements = value;
        }

        private List<Placements.CuboidPlacement> placements = new List<Placements.CuboidPlacement>();
    }
}
