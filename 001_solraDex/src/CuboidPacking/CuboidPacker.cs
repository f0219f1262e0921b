/*
 * Reads box sizes from a text file, builds every axis order of each box, and searches for groups
 * of two to four boxes whose summed length, height or depth, less joint allowances and two walls,
 * reaches a given item's size within a tolerance. Loading fills allCuboids with the boxes as read
 * and allOrientations with six axis orders of each box. The packing methods read these lists and
 * write their results into keyed dictionaries held on the instance. PackCuboid copies the instance
 * margins into static fields of Cuboid, records exact single-box matches, and then reruns the
 * orientation search while raising the static tolerances one step at a time. Comparison mode,
 * tolerances and spacing are static on Cuboid, so every packer shares them. LoadCuboidsFromFile
 * has to run before packing, or every search matches nothing.
 */
using App.Layout;
using CuboidModels;
using Layouts;
using Placements;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Windows;

namespace CuboidPacking
{
    /// <summary>
    /// Holds the loaded boxes and the result dictionaries for one packer. All search settings pass
    /// through Cuboid's static fields, so two packers used in turn overwrite each other's spacing
    /// and tolerances.
    /// </summary>
    class CuboidPacker
    {
        /// <summary>
        /// The three axis margins are not applied directly. ScanAllPlacements hands them to
        /// ScanTolerances as the upper limits of the X, Y and Z tolerances.
        /// </summary>
        private float marginX;
        private float marginY;
        private float marginZ;
        /// <summary>
        /// CollectCombinations subtracts this value twice from every summed size, once for each
        /// side of the group.
        /// </summary>
        private float wallThickness;
        /// <summary>
        /// ScanAllPlacements copies this into Cuboid.spacingMargin. ComputeSharedDimension and
        /// MergeMatchingPairs then charge it once per joint between boxes.
        /// </summary>
        private float marginW;
        /// <summary>
        /// The packing methods reach each dictionary through its getter, so a dictionary passed to
        /// a setter receives every later addition, and the old one receives none.
        /// </summary>
        internal Dictionary<CombinationKey, List<Cuboid>> GetSingleItemPacks()
        {
            return singleItemPacks;
        }

        internal void SetSingleItemPacks(Dictionary<CombinationKey, List<Cuboid>> value)
        {
            singleItemPacks = value;
        }

        internal List<Cuboid> GetAllCuboids()
        {
            return allCuboids;
        }

        internal void SetAllCuboids(List<Cuboid> value)
        {
            allCuboids = value;
        }

        /// <summary>
        /// Holds only the boxes as read, one per non-empty height. RegisterSingleItem searches this
        /// list.
        /// </summary>
        private List<Cuboid> allCuboids = new List<Cuboid>();
        /// <summary>
        /// Holds each read box plus five axis-swapped copies, so it grows six entries per box.
        /// EnumeratePackings searches this list.
        /// </summary>
        private List<Cuboid> allOrientations = new List<Cuboid>();
        private Dictionary<CombinationKey, List<Cuboid>> pairBins = new Dictionary<CombinationKey, List<Cuboid>>();
        internal Dictionary<CombinationKey, List<Cuboid>> GetPairBins()
        {
            return pairBins;
        }

        internal void SetPairBins(Dictionary<CombinationKey, List<Cuboid>> value)
        {
            pairBins = value;
        }

        /// <summary>
        /// MergeMatchingPairs fills this with two-by-two layouts, keyed by the item's sizes.
        /// </summary>
        private Dictionary<CombinationKey, List<PlacementList>> groupedCombinations = new Dictionary<CombinationKey, List<PlacementList>>();
        internal Dictionary<CombinationKey, List<PlacementList>> GetGroupedCombinations()
        {
            return groupedCombinations;
        }

        internal void SetGroupedCombinations(Dictionary<CombinationKey, List<PlacementList>> value)
        {
            groupedCombinations = value;
        }

        /// <summary>
        /// RegisterSingleItem fills this, one entry per distinct item key, with the read boxes that
        /// match the item.
        /// </summary>
        private Dictionary<CombinationKey, List<Cuboid>> singleItemPacks = new Dictionary<CombinationKey, List<Cuboid>>();
        /// <summary>
        /// Collects the two-, three- and four-box groups from CollectCombinations across all modes
        /// and tolerance steps. Nothing in this class clears it, so its size caps also apply across
        /// calls.
        /// </summary>
        private Dictionary<CombinationKey, List<Cuboid>> candidateCombinations = new Dictionary<CombinationKey, List<Cuboid>>();
        internal Dictionary<CombinationKey, List<Cuboid>> GetCandidateCombinations()
        {
            return candidateCombinations;
        }

        internal void SetCandidateCombinations(Dictionary<CombinationKey, List<Cuboid>> value)
        {
            candidateCombinations = value;
        }

        public float GetMarginW()
        {
            return marginW;
        }

        public void SetMarginW(float value)
        {
            marginW = value;
        }

        public float MarginX
        {
            get
            {
                return marginX;
            }
            set
            {
                marginX = value;
            }
        }

        public float MarginY
        {
            get
            {
                return marginY;
            }
            set
            {
                marginY = value;
            }
        }

        public float MarginZ
        {
            get
            {
                return marginZ;
            }
            set
            {
                marginZ = value;
            }
        }

        /// <summary>
        /// Extra allowance charged per joint by ComputeSharedDimension when the first box's
        /// orientation flag does not match the summed axis.
        /// </summary>
        private float flapOffset = 6f;
        /// <summary>
        /// Leaves thickness, spacing and all three margins at zero. PackCuboid then searches with
        /// zero spacing and only the exact-fit tolerance.
        /// </summary>
        public CuboidPacker()
        {
        }
        /// <summary>
        /// The spacing argument becomes marginW. The three margins become tolerance maxima, not
        /// fixed tolerances.
        /// </summary>
        public CuboidPacker(float thickness, float xMargin, float yMargin, float zMargin, float spacing)
        {
            marginX = xMargin;
            marginY = yMargin;
            marginZ = zMargin;
            marginW = spacing;
            wallThickness = thickness;
        }
        /// <summary>
        /// Appends to the lists without clearing them, so each call adds another full set of boxes
        /// with new IDs. Each non-empty line must hold at least two 'x' separators. After the
        /// split, the first part gives XLength, the second ZDepth, and the third one or more
        /// heights.
        /// </summary>
        public void LoadCuboidsFromFile(string filePath = "")
        {
            // An empty path falls back to a file under the application's base directory, named by
            // a string-table entry.
            if (filePath == "")
            {
                filePath = AppDomain.CurrentDomain.BaseDirectory + StringTable.StringTable.GetString(23932);
            }
            using (System.IO.StreamReader reader = new System.IO.StreamReader(filePath))
            {
                // Counts the multi-height lines over the whole file, so the first such line gets 1
                // and the next gets 2. Every box from one line shares that number.
                int multiDepthIndex = 0;
                string line;
                while ((line = reader.ReadLine()) != null)
                {
                    // Blank and whitespace-only lines are skipped before splitting, so they create
                    // no boxes.
                    if (line.Trim() == "")
                    {
                        continue;
                    }
                    char[] dimensionSeparators = { 'x' };
                    char[] heightSeparators = { '(', ',', ')' };
                    string[] dimensions = line.Split(dimensionSeparators);
                    // Example: "40x30x(10,20)" splits into "40", "30" and "(10,20)". Splitting the
                    // third part on the brackets and comma gives "", "10", "20" and "". A plain
                    // "40x30x10" gives just "10".
                    string[] heights = dimensions[2].Split(heightSeparators);
                    if (heights.Length == 0)
                    {
                        heights[0] = dimensions[2];
                    }
                    // More than one part means the line carried a bracketed height list. Even
                    // "(10)" splits into three parts, so it counts as multi-height.
                    if (heights.Length > 1)
                    {
                        multiDepthIndex = multiDepthIndex + 1;
                    }
                    // Reset for each line. It holds the first non-empty height of a multi-height
                    // line so every box from that line gets the same value.
                    float multiLength = 0f;
                    for (int i = 0; i < heights.Length; i = i + 1)
                    {
                        Cuboid cuboid = new Cuboid();
                        // Empty parts come from the brackets and adjacent separators. They are
                        // skipped, so "(10,20)" yields exactly two boxes.
                        if (heights[i] != "")
                        {
                            cuboid.XLength = float.Parse(dimensions[0]);
                            cuboid.YHeight = float.Parse(heights[i].TrimEnd(heightSeparators));
                            cuboid.ZDepth = float.Parse(dimensions[1]);
                            // The flap is half the smaller of length and depth. Example: X 40 and
                            // Z 30 give a flap of 15. With equal sides, either branch gives the
                            // same value.
                            if (cuboid.ZDepth < cuboid.XLength)
                            {
                                cuboid.FlapSize = cuboid.ZDepth / 2f;
                            }
                            else
                            {
                                cuboid.FlapSize = cuboid.XLength / 2f;
                            }
                            if (heights.Length > 1)
                            {
                                cuboid.MultiDepthBox = multiDepthIndex;
                                cuboid.IsMultiDepth = true;
                                // Only the first non-empty height is kept. For "(10,20)" both
                                // boxes get a multi length of 10.
                                if (multiLength == 0f)
                                {
                                    multiLength = cuboid.YHeight;
                                }
                            }
                            else
                            {
                                // A single-height line clears the value, so SetMultiLength is not
                                // called for its box.
                                multiLength = 0f;
                            }
                            if (multiLength > 0f)
                            {
                                cuboid.SetMultiLength(multiLength);
                            }
                            cuboid.isStackable = true;
                            // The ID joins the current clock time with the number of boxes read so
                            // far, so boxes read in the same second still differ in
                            // BuildCombinationId.
                            cuboid.CuboidID = DateTime.Now.ToLongTimeString() + allCuboids.Count.ToString();
                            cuboid.Color = StringTable.StringTable.GetString(23952);
                            // Only the as-read box goes into allCuboids. The five copies below go
                            // only into allOrientations.
                            allCuboids.Add(cuboid);
                            // The original axis order, X Y Z. Its stackable flag is what
                            // ComputeSharedDimension checks when the height-axis string is passed.
                            allOrientations.Add(cuboid);
                            // Swaps length and height, giving Y X Z. The rotatable flag ties this
                            // copy to the length-axis allowance in ComputeSharedDimension.
                            Cuboid rotatedXY = new Cuboid(cuboid, cuboid);
                            rotatedXY.XLength = cuboid.YHeight;
                            rotatedXY.YHeight = cuboid.XLength;
                            rotatedXY.isRotatable = true;
                            rotatedXY.Color = StringTable.StringTable.GetString(23966);
                            allOrientations.Add(rotatedXY);
                            // Swaps height and depth, giving X Z Y. The flipped flag ties this
                            // copy to the depth-axis allowance.
                            Cuboid flippedYZ = new Cuboid(cuboid, cuboid);
                            flippedYZ.YHeight = cuboid.ZDepth;
                            flippedYZ.ZDepth = cuboid.YHeight;
                            flippedYZ.isFlipped = true;
                            flippedYZ.Color = StringTable.StringTable.GetString(23984);
                            allOrientations.Add(flippedYZ);
                            // Swaps length and depth, giving Z Y X. Its height is unchanged, and
                            // it is marked stackable like the original.
                            Cuboid turnedXZ = new Cuboid(cuboid, cuboid);
                            turnedXZ.XLength = cuboid.ZDepth;
                            turnedXZ.ZDepth = cuboid.XLength;
                            turnedXZ.isStackable = true;
                            turnedXZ.Color = StringTable.StringTable.GetString(24000);
                            allOrientations.Add(turnedXZ);
                            // A cyclic order, Z X Y. With the two cyclic copies, all six axis
                            // orders of the box are present once.
                            Cuboid orientationZXY = new Cuboid(cuboid, cuboid);
                            orientationZXY.XLength = cuboid.ZDepth;
                            orientationZXY.YHeight = cuboid.XLength;
                            orientationZXY.ZDepth = cuboid.YHeight;
                            orientationZXY.isRotatable = true;
                            orientationZXY.Color = StringTable.StringTable.GetString(24010);
                            allOrientations.Add(orientationZXY);
                            // The other cyclic order, Y Z X, marked flipped.
                            Cuboid orientationYZX = new Cuboid(cuboid, cuboid);
                            orientationYZX.XLength = cuboid.YHeight;
                            orientationYZX.YHeight = cuboid.ZDepth;
                            orientationYZX.ZDepth = cuboid.XLength;
                            orientationYZX.isFlipped = true;
                            orientationYZX.Color = StringTable.StringTable.GetString(24022);
                            allOrientations.Add(orientationYZX);
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Finds read boxes equal to the item under comparison mode 1, sorts them under mode 0, and
        /// stores them keyed by the item's sizes. When nothing matches, nothing is stored.
        /// </summary>
        public void RegisterSingleItem(Cuboid item)
        {
            // The mode is static and Equals is called after it is set, so this value governs every
            // comparison in the FindAll below.
            Cuboid.comparisonMode = 1;
            List<Cuboid> matches = allCuboids.FindAll(delegate (Cuboid candidate)
            {
                return candidate.Equals(item);
            });
            if (matches.Count > 0)
            {
                try
                {
                    // Switched to 0 before sorting. Because the mode is shared, it stays 0 after
                    // this method returns.
                    Cuboid.comparisonMode = 0;
                    matches.Sort();
                    // Each item's entry is keyed by its sizes. Packing the same sizes again throws
                    // ArgumentException, which is ignored, so the first matching set is kept.
                    GetSingleItemPacks().Add(new CombinationKey(0, 0f, item.ToString()), new List<Cuboid>(matches));
                }
                catch (ArgumentException)
                {
                }
            }
        }
        /// <summary>
        /// Runs six passes. The mode is set to 1 and raised before each search, so the passes use
        /// modes 2 through 7. Each pass searches every orientation for boxes equal to the item
        /// under that mode. Any matches go to CollectCombinations with the same mode. The mode is
        /// left at 7 afterwards.
        /// </summary>
        public void EnumeratePackings(Cuboid item)
        {
            Cuboid.comparisonMode = 1;
            List<Cuboid> matches = new List<Cuboid>();
            do
            {
                matches.Clear();
                Cuboid.comparisonMode = Cuboid.comparisonMode + 1;
                matches = allOrientations.FindAll(delegate (Cuboid candidate)
                {
                    return candidate.Equals(item);
                });
                // A pass with no matching orientation adds nothing. The other passes still run.
                if (matches.Count > 0)
                {
                    CollectCombinations(Cuboid.comparisonMode, item, matches);
                }
            } while (Cuboid.comparisonMode < 7);
        }
        /// <summary>
        /// Tries every ordered choice of indices, repeats allowed, from the matched bins. It keeps
        /// the pairs, triples and quads whose summed size on one axis, less the joint allowance and
        /// two walls, exceeds the item's size on that axis by no more than the axis tolerance.
        /// Modes 2 and 3 sum depth, 4 and 5 height, and 6 and 7 length. Other modes add nothing.
        /// </summary>
        public void CollectCombinations(int mode, Cuboid item, List<Cuboid> matchedbins)
        {
            // Reused for the pair, triple and quad tests in turn. Each test must see a slack from
            // zero up to the tolerance, inclusive.
            float slack = 0f;
            float twoShared = 0f;
            float threeShared = 0f;
            float fourShared = 0f;
            switch (mode)
            {
                case 4:
                case 5:
                    // All four indices start at zero, so a group can use the same bin more than
                    // once. Groups that differ only in order get different IDs from
                    // BuildCombinationId.
                    for (int i = 0; i < matchedbins.Count(); i = i + 1)
                    {
                        for (int j = 0; j < matchedbins.Count(); j = j + 1)
                        {
                            // The pair allowance depends only on the first bin's flags and the
                            // axis, so it is computed once per i and j.
                            twoShared = this.ComputeSharedDimension(StringTable.StringTable.GetString(4026), matchedbins[i], matchedbins[j], null, null);
                            for (int k = 0; k < matchedbins.Count(); k = k + 1)
                            {
                                threeShared = this.ComputeSharedDimension(StringTable.StringTable.GetString(4026), matchedbins[i], matchedbins[j], matchedbins[k], null);
                                for (int l = 0; l < matchedbins.Count(); l = l + 1)
                                {
                                    // Example: bin heights 40 and 30, a pair allowance of 8, wall
                                    // thickness 2 and item height 56 give 70 - 8 - 4 - 56 = 2. The
                                    // pair is kept only if yTolerance is at least 2. The pair and
                                    // triple tests sit in the innermost loop, so the same group is
                                    // tested again for every k and l.
                                    slack = matchedbins[i].YHeight + matchedbins[j].YHeight - twoShared - (2f * wallThickness) - item.YHeight;
                                    if (slack >= 0f && slack <= Cuboid.yTolerance)
                                    {
                                        List<Cuboid> pair = new List<Cuboid>();
                                        pair.Add(matchedbins[i]);
                                        pair.Add(matchedbins[j]);
                                        CombinationKey pairKey = new CombinationKey(2, twoShared, BuildCombinationId(pair));
                                        // The ContainsKey check stops a repeated group from
                                        // throwing on Add.
                                        if (!GetCandidateCombinations().ContainsKey(pairKey))
                                        {
                                            GetCandidateCombinations().Add(pairKey, pair);
                                        }
                                    }
                                    slack = matchedbins[i].YHeight + matchedbins[j].YHeight + matchedbins[k].YHeight - threeShared - (2f * wallThickness) - item.YHeight;
                                    if (slack >= 0f && slack <= Cuboid.yTolerance)
                                    {
                                        List<Cuboid> triple = new List<Cuboid>();
                                        triple.Add(matchedbins[i]);
                                        triple.Add(matchedbins[j]);
                                        triple.Add(matchedbins[k]);
                                        // The allowance is divided by the two joints of a triple,
                                        // so the key carries the allowance per joint. For a pair
                                        // the full allowance already is per joint.
                                        CombinationKey tripleKey = new CombinationKey(3, threeShared / 2f, BuildCombinationId(triple));
                                        if (!GetCandidateCombinations().ContainsKey(tripleKey))
                                        {
                                            GetCandidateCombinations().Add(tripleKey, triple);
                                        }
                                    }
                                    // The quad allowance needs all four bins passed.
                                    // ComputeSharedDimension still reads only the first bin's
                                    // flags.
                                    fourShared = this.ComputeSharedDimension(StringTable.StringTable.GetString(4026), matchedbins[i], matchedbins[j], matchedbins[k], matchedbins[l]);
                                    slack = matchedbins[i].YHeight + matchedbins[j].YHeight + matchedbins[k].YHeight + matchedbins[l].YHeight - fourShared - (2f * wallThickness) - item.YHeight;
                                    if (slack >= 0f && slack <= Cuboid.yTolerance)
                                    {
                                        List<Cuboid> quad = new List<Cuboid>();
                                        quad.Add(matchedbins[i]);
                                        quad.Add(matchedbins[j]);
                                        quad.Add(matchedbins[k]);
                                        quad.Add(matchedbins[l]);
                                        // The allowance is divided by the three joints of a quad.
                                        CombinationKey quadKey = new CombinationKey(4, fourShared / 3f, BuildCombinationId(quad));
                                        if (!GetCandidateCombinations().ContainsKey(quadKey))
                                        {
                                            GetCandidateCombinations().Add(quadKey, quad);
                                        }
                                    }
                                    // Checked after each innermost step. Once the shared
                                    // dictionary holds more than 40 groups, the method returns. If
                                    // it was already over the cap, a later call adds at most the
                                    // groups from one step.
                                    if (GetCandidateCombinations().Count > 40)
                                    {
                                        return;
                                    }
                                }
                            }
                        }
                    }
                    return;
                // The depth branch has the same structure as the height branch, but uses depth
                // sizes, the depth-axis string and zTolerance.
                case 2:
                case 3:
                    for (int i = 0; i < matchedbins.Count(); i = i + 1)
                    {
                        for (int j = 0; j < matchedbins.Count(); j = j + 1)
                        {
                            // This axis string is the one ComputeSharedDimension pairs with the
                            // flipped flag.
                            twoShared = this.ComputeSharedDimension(StringTable.StringTable.GetString(4020), matchedbins[i], matchedbins[j], null, null);
                            for (int k = 0; k < matchedbins.Count(); k = k + 1)
                            {
                                threeShared = this.ComputeSharedDimension(StringTable.StringTable.GetString(4020), matchedbins[i], matchedbins[j], matchedbins[k], null);
                                for (int l = 0; l < matchedbins.Count(); l = l + 1)
                                {
                                    // Example: depths 30 and 25, a pair allowance of 8, walls of 2
                                    // each and an item depth of 43 give 55 - 8 - 4 - 43 = 0, an
                                    // exact fit accepted at any tolerance.
                                    slack = matchedbins[i].ZDepth + matchedbins[j].ZDepth - twoShared - (2f * wallThickness) - item.ZDepth;
                                    if (slack >= 0f && slack <= Cuboid.zTolerance)
                                    {
                                        List<Cuboid> pair = new List<Cuboid>();
                                        pair.Add(matchedbins[i]);
                                        pair.Add(matchedbins[j]);
                                        CombinationKey pairKey = new CombinationKey(2, twoShared, BuildCombinationId(pair));
                                        if (!GetCandidateCombinations().ContainsKey(pairKey))
                                        {
                                            GetCandidateCombinations().Add(pairKey, pair);
                                        }
                                    }
                                    slack = matchedbins[i].ZDepth + matchedbins[j].ZDepth + matchedbins[k].ZDepth - threeShared - (2f * wallThickness) - item.ZDepth;
                                    if (slack >= 0f && slack <= Cuboid.zTolerance)
                                    {
                                        List<Cuboid> triple = new List<Cuboid>();
                                        triple.Add(matchedbins[i]);
                                        triple.Add(matchedbins[j]);
                                        triple.Add(matchedbins[k]);
                                        CombinationKey tripleKey = new CombinationKey(3, threeShared / 2f, BuildCombinationId(triple));
                                        if (!GetCandidateCombinations().ContainsKey(tripleKey))
                                        {
                                            GetCandidateCombinations().Add(tripleKey, triple);
                                        }
                                    }
                                    fourShared = this.ComputeSharedDimension(StringTable.StringTable.GetString(4020), matchedbins[i], matchedbins[j], matchedbins[k], matchedbins[l]);
                                    slack = matchedbins[i].ZDepth + matchedbins[j].ZDepth + matchedbins[k].ZDepth + matchedbins[l].ZDepth - fourShared - (2f * wallThickness) - item.ZDepth;
                                    if (slack >= 0f && slack <= Cuboid.zTolerance)
                                    {
                                        List<Cuboid> quad = new List<Cuboid>();
                                        quad.Add(matchedbins[i]);
                                        quad.Add(matchedbins[j]);
                                        quad.Add(matchedbins[k]);
                                        quad.Add(matchedbins[l]);
                                        CombinationKey quadKey = new CombinationKey(4, fourShared / 3f, BuildCombinationId(quad));
                                        if (!GetCandidateCombinations().ContainsKey(quadKey))
                                        {
                                            GetCandidateCombinations().Add(quadKey, quad);
                                        }
                                    }
                                    // The depth modes stop at a lower cap, 20 groups, than the
                                    // height modes.
                                    if (GetCandidateCombinations().Count > 20)
                                    {
                                        return;
                                    }
                                }
                            }
                        }
                    }
                    return;
                // The length branch uses length sizes, the length-axis string and xTolerance, and
                // stops at the highest cap, 60 groups.
                case 6:
                case 7:
                    for (int i = 0; i < matchedbins.Count(); i = i + 1)
                    {
                        for (int j = 0; j < matchedbins.Count(); j = j + 1)
                        {
                            // This axis string is the one ComputeSharedDimension pairs with the
                            // rotatable flag.
                            twoShared = this.ComputeSharedDimension(StringTable.StringTable.GetString(4014), matchedbins[i], matchedbins[j], null, null);
                            for (int k = 0; k < matchedbins.Count(); k = k + 1)
                            {
                                threeShared = this.ComputeSharedDimension(StringTable.StringTable.GetString(4014), matchedbins[i], matchedbins[j], matchedbins[k], null);
                                for (int l = 0; l < matchedbins.Count(); l = l + 1)
                                {
                                    // Example: lengths 35 and 35, a pair allowance of 2, walls of
                                    // 1 each and an item length of 64 give 70 - 2 - 2 - 64 = 2.
                                    slack = matchedbins[i].XLength + matchedbins[j].XLength - twoShared - (2f * wallThickness) - item.XLength;
                                    if (slack >= 0f && slack <= Cuboid.xTolerance)
                                    {
                                        List<Cuboid> pair = new List<Cuboid>();
                                        pair.Add(matchedbins[i]);
                                        pair.Add(matchedbins[j]);
                                        CombinationKey pairKey = new CombinationKey(2, twoShared, BuildCombinationId(pair));
                                        if (!GetCandidateCombinations().ContainsKey(pairKey))
                                        {
                                            GetCandidateCombinations().Add(pairKey, pair);
                                        }
                                    }
                                    slack = matchedbins[i].XLength + matchedbins[j].XLength + matchedbins[k].XLength - threeShared - (2f * wallThickness) - item.XLength;
                                    if (slack >= 0f && slack <= Cuboid.xTolerance)
                                    {
                                        List<Cuboid> triple = new List<Cuboid>();
                                        triple.Add(matchedbins[i]);
                                        triple.Add(matchedbins[j]);
                                        triple.Add(matchedbins[k]);
                                        CombinationKey tripleKey = new CombinationKey(3, threeShared / 2f, BuildCombinationId(triple));
                                        if (!GetCandidateCombinations().ContainsKey(tripleKey))
                                        {
                                            GetCandidateCombinations().Add(tripleKey, triple);
                                        }
                                    }
                                    fourShared = this.ComputeSharedDimension(StringTable.StringTable.GetString(4014), matchedbins[i], matchedbins[j], matchedbins[k], matchedbins[l]);
                                    slack = matchedbins[i].XLength + matchedbins[j].XLength + matchedbins[k].XLength + matchedbins[l].XLength - fourShared - (2f * wallThickness) - item.XLength;
                                    if (slack >= 0f && slack <= Cuboid.xTolerance)
                                    {
                                        List<Cuboid> quad = new List<Cuboid>();
                                        quad.Add(matchedbins[i]);
                                        quad.Add(matchedbins[j]);
                                        quad.Add(matchedbins[k]);
                                        quad.Add(matchedbins[l]);
                                        CombinationKey quadKey = new CombinationKey(4, fourShared / 3f, BuildCombinationId(quad));
                                        if (!GetCandidateCombinations().ContainsKey(quadKey))
                                        {
                                            GetCandidateCombinations().Add(quadKey, quad);
                                        }
                                    }
                                    if (GetCandidateCombinations().Count > 60)
                                    {
                                        return;
                                    }
                                }
                            }
                        }
                    }
                    return;
            }
        }
        /// <summary>
        /// Gives the amount subtracted for the joints of a group: one joint for a pair, two for a
        /// triple, three for a quad. Each joint costs the spacing margin. When the first box's flag
        /// does not match the axis, each joint also costs flapOffset. Only the first box's flags
        /// are read.
        /// </summary>
        public float ComputeSharedDimension(string axis, Cuboid first, Cuboid second, Cuboid third = null, Cuboid fourth = null)
        {
            // A fourth box means three joints. Example: spacing 2 and flapOffset 6 give 6 for a
            // matching flag and 24 otherwise.
            if (fourth != null)
            {
                if ((first.isStackable && axis == StringTable.StringTable.GetString(4026)) || (first.isRotatable && axis == StringTable.StringTable.GetString(4014)) || (first.isFlipped && axis == StringTable.StringTable.GetString(4020)))
                {
                    return 3f * Cuboid.spacingMargin;
                }
                else
                {
                    return 3f * this.flapOffset + 3f * Cuboid.spacingMargin;
                }
            }
            else
            {
                // With no third box this is a pair. Example: spacing 2 gives 2 for a matching
                // flag, or 8 when the flap is added.
                if ((third == null) && (fourth == null))
                {
                    if ((first.isStackable && axis == StringTable.StringTable.GetString(4026)) || (first.isRotatable && axis == StringTable.StringTable.GetString(4014)) || (first.isFlipped && axis == StringTable.StringTable.GetString(4020)))
                    {
                        return Cuboid.spacingMargin;
                    }
                    else
                    {
                        return this.flapOffset + Cuboid.spacingMargin;
                    }
                }
                else
                {
                    // A third box without a fourth means two joints. Example: spacing 2 gives 4,
                    // or 16 with the flap.
                    if ((first.isStackable && axis == StringTable.StringTable.GetString(4026)) || (first.isRotatable && axis == StringTable.StringTable.GetString(4014)) || (first.isFlipped && axis == StringTable.StringTable.GetString(4020)))
                    {
                        return 2f * Cuboid.spacingMargin;
                    }
                    else
                    {
                        return 2f * this.flapOffset + 2f * Cuboid.spacingMargin;
                    }
                }
            }
        }
        /// <summary>
        /// For modes 8, 9 and 10, pairs bins side by side on one axis, then pairs those pairs on a
        /// second axis to form two-by-two layouts. A second pass does the same with the two axes
        /// swapped. It stores the layouts only when more than one is found. It removes the used
        /// bins from the caller's list and sets flags on the bins it pairs. All size tests use
        /// exact float equality, with no tolerance.
        /// </summary>
        public void MergeMatchingPairs(int mode, Cuboid item, List<Cuboid> matchedbins)
        {
            // Holds the bin pairs of one pass only. It is cleared between the two passes of a
            // mode.
            List<CuboidPlacement> placements = new List<CuboidPlacement>();
            // Collects the layouts from both passes of the mode.
            List<PlacementList> layouts = new List<PlacementList>();
            switch (mode)
            {
                case 8:
                    for (int i = 0; i < matchedbins.Count(); i = i + 1)
                    {
                        for (int j = i + 1; j < matchedbins.Count(); j = j + 1)
                        {
                            // Example: spacing 2 and item depth 50 pair bins of depth 30 and 22,
                            // since 52 - 2 = 50, provided both heights are equal.
                            if (item.ZDepth == ((matchedbins[i].ZDepth + matchedbins[j].ZDepth) - Cuboid.spacingMargin) && matchedbins[i].YHeight == matchedbins[j].YHeight)
                            {
                                Cuboid first = matchedbins[i];
                                Cuboid second = matchedbins[j];
                                // Cuboid is compared with null elsewhere, so it is a reference
                                // type, and these flags change the bins the caller holds.
                                second.isFlipped = true;
                                first.isFlipped = true;
                                CuboidPlacement placement = new CuboidPlacement();
                                // The shared height of the pair is recorded as the placement's Y
                                // position, and the second step pairs placements on this value.
                                placement.SetPositionY(matchedbins[i].YHeight);
                                placement.SetCuboid(matchedbins[i]);
                                placement.SetSecondaryCuboid(matchedbins[j]);
                                placements.Add(placement);
                                // j > i, so removing item i and then item j-1 removes both bins;
                                // the bin that moves into place i is then paired afresh.
                                matchedbins.RemoveAt(i);
                                matchedbins.RemoveAt(j - 1);
                                j = i;
                            }
                        }
                    }
                    for (int i = 0; i < placements.Count(); i = i + 1)
                    {
                        for (int j = i + 1; j < placements.Count(); j = j + 1)
                        {
                            // Two different placements are paired, once each, when their recorded
                            // heights add up to the item height plus one spacing. This forms a
                            // two-by-two layout.
                            if (item.YHeight == ((placements[i].GetPositionY() + placements[j].GetPositionY()) - Cuboid.spacingMargin))
                            {
                                PlacementList layout = new PlacementList();
                                layout.GetPlacements().Add(placements[i]);
                                layout.GetPlacements().Add(placements[j]);
                                layouts.Add(layout);
                            }
                        }
                    }
                    // Bins paired in the first pass were already removed, so the second pass pairs
                    // only what is left.
                    placements.Clear();
                    for (int i = 0; i < matchedbins.Count(); i = i + 1)
                    {
                        for (int j = i + 1; j < matchedbins.Count(); j = j + 1)
                        {
                            // The second pass swaps the axes: heights are summed against the item
                            // height, and equal depths are required.
                            if (item.YHeight == ((matchedbins[i].YHeight + matchedbins[j].YHeight) - Cuboid.spacingMargin) && matchedbins[i].ZDepth == matchedbins[j].ZDepth)
                            {
                                Cuboid first = matchedbins[i];
                                Cuboid second = matchedbins[j];
                                second.isStackable = true;
                                first.isStackable = true;
                                CuboidPlacement placement = new CuboidPlacement();
                                // The shared depth is recorded as the Z position for the depth
                                // test below.
                                placement.SetPositionZ(matchedbins[i].ZDepth);
                                placement.SetCuboid(matchedbins[i]);
                                placement.SetSecondaryCuboid(matchedbins[j]);
                                placements.Add(placement);
                                matchedbins.RemoveAt(i);
                                matchedbins.RemoveAt(j - 1);
                                j = i;
                            }
                        }
                    }
                    for (int i = 0; i < placements.Count(); i = i + 1)
                    {
                        for (int j = i + 1; j < placements.Count(); j = j + 1)
                        {
                            // Example: spacing 2, recorded depths 24 and 28, and item depth 50
                            // give 52 - 2 = 50, so the two placements form a layout.
                            if (item.ZDepth == ((placements[i].GetPositionZ() + placements[j].GetPositionZ()) - Cuboid.spacingMargin))
                            {
                                PlacementList layout = new PlacementList();
                                layout.GetPlacements().Add(placements[i]);
                                layout.GetPlacements().Add(placements[j]);
                                layouts.Add(layout);
                            }
                        }
                    }
                    break;
                // Mode 9 first pairs on length with equal depth and combines on depth. It then
                // pairs on depth with equal length and combines on length.
                case 9:
                    for (int i = 0; i < matchedbins.Count(); i = i + 1)
                    {
                        for (int j = i + 1; j < matchedbins.Count(); j = j + 1)
                        {
                            // Bins paired here are marked rotatable, matching the length-axis flag
                            // used in ComputeSharedDimension.
                            if (item.XLength == ((matchedbins[i].XLength + matchedbins[j].XLength) - Cuboid.spacingMargin) && matchedbins[i].ZDepth == matchedbins[j].ZDepth)
                            {
                                Cuboid first = matchedbins[i];
                                Cuboid second = matchedbins[j];
                                second.isRotatable = true;
                                first.isRotatable = true;
                                CuboidPlacement placement = new CuboidPlacement();
                                placement.SetPositionZ(matchedbins[i].ZDepth);
                                placement.SetCuboid(matchedbins[i]);
                                placement.SetSecondaryCuboid(matchedbins[j]);
                                placements.Add(placement);
                                matchedbins.RemoveAt(i);
                                matchedbins.RemoveAt(j - 1);
                                j = i;
                            }
                        }
                    }
                    for (int i = 0; i < placements.Count(); i = i + 1)
                    {
                        for (int j = i + 1; j < placements.Count(); j = j + 1)
                        {
                            if (item.ZDepth == ((placements[i].GetPositionZ() + placements[j].GetPositionZ()) - Cuboid.spacingMargin))
                            {
                                PlacementList layout = new PlacementList();
                                layout.GetPlacements().Add(placements[i]);
                                layout.GetPlacements().Add(placements[j]);
                                layouts.Add(layout);
                            }
                        }
                    }
                    placements.Clear();
                    for (int i = 0; i < matchedbins.Count(); i = i + 1)
                    {
                        for (int j = i + 1; j < matchedbins.Count(); j = j + 1)
                        {
                            // The depth pairing marks bins flipped and records their shared length
                            // as the X position.
                            if (item.ZDepth == ((matchedbins[i].ZDepth + matchedbins[j].ZDepth) - Cuboid.spacingMargin) && matchedbins[i].XLength == matchedbins[j].XLength)
                            {
                                Cuboid first = matchedbins[i];
                                Cuboid second = matchedbins[j];
                                second.isFlipped = true;
                                first.isFlipped = true;
                                CuboidPlacement placement = new CuboidPlacement();
                                placement.SetPositionX(matchedbins[i].XLength);
                                placement.SetCuboid(matchedbins[i]);
                                placement.SetSecondaryCuboid(matchedbins[j]);
                                placements.Add(placement);
                                matchedbins.RemoveAt(i);
                                matchedbins.RemoveAt(j - 1);
                                j = i;
                            }
                        }
                    }
                    for (int i = 0; i < placements.Count(); i = i + 1)
                    {
                        for (int j = i + 1; j < placements.Count(); j = j + 1)
                        {
                            if (item.XLength == ((placements[i].GetPositionX() + placements[j].GetPositionX()) - Cuboid.spacingMargin))
                            {
                                PlacementList layout = new PlacementList();
                                layout.GetPlacements().Add(placements[i]);
                                layout.GetPlacements().Add(placements[j]);
                                layouts.Add(layout);
                            }
                        }
                    }
                    break;
                // Mode 10 first pairs on length with equal height and combines on height. It then
                // pairs on height with equal length and combines on length.
                case 10:
                    for (int i = 0; i < matchedbins.Count(); i = i + 1)
                    {
                        for (int j = i + 1; j < matchedbins.Count(); j = j + 1)
                        {
                            // Example: spacing 2 and item length 60 pair lengths 31 and 31 when
                            // both heights are equal.
                            if (item.XLength == ((matchedbins[i].XLength + matchedbins[j].XLength) - Cuboid.spacingMargin) && matchedbins[i].YHeight == matchedbins[j].YHeight)
                            {
                                Cuboid first = matchedbins[i];
                                Cuboid second = matchedbins[j];
                                second.isRotatable = true;
                                first.isRotatable = true;
                                CuboidPlacement placement = new CuboidPlacement();
                                placement.SetPositionY(matchedbins[i].YHeight);
                                placement.SetCuboid(matchedbins[i]);
                                placement.SetSecondaryCuboid(matchedbins[j]);
                                placements.Add(placement);
                                matchedbins.RemoveAt(i);
                                matchedbins.RemoveAt(j - 1);
                                j = i;
                            }
                        }
                    }
                    for (int i = 0; i < placements.Count(); i = i + 1)
                    {
                        for (int j = i + 1; j < placements.Count(); j = j + 1)
                        {
                            if (item.YHeight == ((placements[i].GetPositionY() + placements[j].GetPositionY()) - Cuboid.spacingMargin))
                            {
                                PlacementList layout = new PlacementList();
                                layout.GetPlacements().Add(placements[i]);
                                layout.GetPlacements().Add(placements[j]);
                                layouts.Add(layout);
                            }
                        }
                    }
                    placements.Clear();
                    for (int i = 0; i < matchedbins.Count(); i = i + 1)
                    {
                        for (int j = i + 1; j < matchedbins.Count(); j = j + 1)
                        {
                            // Bins paired on height are marked stackable. Their shared length
                            // becomes the X position.
                            if (item.YHeight == ((matchedbins[i].YHeight + matchedbins[j].YHeight) - Cuboid.spacingMargin) && matchedbins[i].XLength == matchedbins[j].XLength)
                            {
                                Cuboid first = matchedbins[i];
                                Cuboid second = matchedbins[j];
                                second.isStackable = true;
                                first.isStackable = true;
                                CuboidPlacement placement = new CuboidPlacement();
                                placement.SetPositionX(matchedbins[i].XLength);
                                placement.SetCuboid(matchedbins[i]);
                                placement.SetSecondaryCuboid(matchedbins[j]);
                                placements.Add(placement);
                                matchedbins.RemoveAt(i);
                                matchedbins.RemoveAt(j - 1);
                                j = i;
                            }
                        }
                    }
                    for (int i = 0; i < placements.Count(); i = i + 1)
                    {
                        for (int j = i + 1; j < placements.Count(); j = j + 1)
                        {
                            if (item.XLength == ((placements[i].GetPositionX() + placements[j].GetPositionX()) - Cuboid.spacingMargin))
                            {
                                PlacementList layout = new PlacementList();
                                layout.GetPlacements().Add(placements[i]);
                                layout.GetPlacements().Add(placements[j]);
                                layouts.Add(layout);
                            }
                        }
                    }
                    break;
            }
            // A single layout is discarded. Two or more are stored under the item's key.
            if (layouts.Count > 1)
            {
                try
                {
                    // Like the single-item packs, grouped layouts are keyed by the item's sizes, so
                    // a second set for the same sizes is caught and dropped.
                    GetGroupedCombinations().Add(new CombinationKey(0, 0f, item.ToString()), layouts);
                }
                catch (ArgumentException)
                {
                }
            }
        }
        /// <summary>
        /// Spacing must be copied to Cuboid before any search, because ComputeSharedDimension reads
        /// the static value.
        /// </summary>
        public void ScanAllPlacements(Cuboid item)
        {
            // These static settings stay in place after the call and apply to any later packing by
            // any packer.
            Cuboid.spacingMargin = marginW;
            Cuboid.wallThickness = wallThickness;
            Cuboid.xTolerance = marginX;
            Cuboid.yTolerance = marginY;
            Cuboid.zTolerance = marginZ;
            // Single-box matches are recorded before the multi-box search and do not depend on the
            // tolerances.
            RegisterSingleItem(item);
            // The tolerances just copied are reset to zero by ScanTolerances. The margins serve
            // there only as upper limits.
            ScanTolerances(item, marginX, marginY, marginZ);
        }

        /// <summary>
        /// All three tolerances start at zero and rise by 1 per step up to their maxima. Each step
        /// reruns EnumeratePackings, so candidates are gathered from the tightest fit outward.
        /// Example: maxima 2,1,1 lead to about five enumerations.
        /// </summary>
        private void ScanTolerances(Cuboid item, float maxX, float maxY, float maxZ)
        {
            // Every tolerance is raised from zero, not from the value set by the caller.
            float start = 0f;
            Cuboid.zTolerance = start;
            Cuboid.yTolerance = start;
            Cuboid.xTolerance = start;
            if (maxX == 0f && maxY == 0f && maxZ == 0f)
            {
                // With no maxima the steps below never run, so the exact fit is searched here.
                EnumeratePackings(item);
            }
            // Each search runs before its tolerance is raised, so a maximum is never itself
            // searched. Example: maxX 1.5 searches at X tolerance 0 and 1, then stops at 2.
            do
            {
                // Each X step searches once at the current X tolerance, with Y and Z at 0 from the
                // previous pass or the reset above.
                if (Cuboid.xTolerance < maxX)
                {
                    EnumeratePackings(item);
                    Cuboid.xTolerance = Cuboid.xTolerance + 1f;
                }
                do
                {
                    if (Cuboid.yTolerance < maxY)
                    {
                        EnumeratePackings(item);
                        Cuboid.yTolerance = Cuboid.yTolerance + 1f;
                    }
                    do
                    {
                        if (Cuboid.zTolerance < maxZ)
                        {
                            EnumeratePackings(item);
                            Cuboid.zTolerance = Cuboid.zTolerance + 1f;
                        }
                    } while (Cuboid.zTolerance < maxZ);
                    // Resetting Z here lets the Z steps run again for the next Y value.
                    Cuboid.zTolerance = 0f;
                } while (Cuboid.yTolerance < maxY);
                // Resetting Y here lets the Y and Z steps run again for the next X value. After
                // the scan, X stays at or above its maximum, and Y and Z are zero.
                Cuboid.yTolerance = 0f;
            } while (Cuboid.xTolerance < maxX);
        }
        /// <summary>
        /// Adds to the result dictionaries without clearing them, so results from earlier items
        /// stay and count toward the group caps.
        /// </summary>
        public void PackCuboid(Cuboid item)
        {
            ScanAllPlacements(item);
        }
        /// <summary>
        /// Joins the box IDs in list order, so the groups A,B and B,A get different IDs, "AB" and
        /// "BA".
        /// </summary>
        private string BuildCombinationId(List<Cuboid> listCuboids)
        {
            string id = "";
            for (int i = 0; i < listCuboids.Count; i = i + 1)
            {
                id = id + listCuboids[i].CuboidID;
            }
            return id;
        }
        /// <summary>
        /// Runs the packer on a fixed set of sample items. A packer made with the default
        /// constructor has zero spacing, walls and margins. All tolerance maxima are therefore
        /// zero, and each PackCuboid runs a single exact-fit search.
        /// </summary>
        public static void RunSamples()
        {
            Cuboid item = new Cuboid();
            CuboidPacker packing = new CuboidPacker();
            // Each load appends the same file again. Five loads put every box five times into
            // allCuboids and thirty times into allOrientations, each time under a new ID.
            packing.LoadCuboidsFromFile();
            packing.LoadCuboidsFromFile();
            packing.LoadCuboidsFromFile();
            packing.LoadCuboidsFromFile();
            packing.LoadCuboidsFromFile();
            // The same Cuboid object is changed and passed each time. The first three items use
            // the same three sizes in different axis orders.
            item.XLength = 59f;
            item.YHeight = 59f;
            item.ZDepth = 63f;
            packing.PackCuboid(item);
            item.XLength = 59f;
            item.YHeight = 63f;
            item.ZDepth = 59f;
            packing.PackCuboid(item);
            item.XLength = 63f;
            item.YHeight = 59f;
            item.ZDepth = 59f;
            packing.PackCuboid(item);
            // A smaller, flatter item, packed into the same dictionaries after the three cube-like
            // ones.
            item.XLength = 33f;
            item.YHeight = 59f;
            item.ZDepth = 15f;
            packing.PackCuboid(item);
        }
    }
}
