/*
 * Exercises CuboidPacker and Cuboid. LoadBoxes writes box lines to a temporary file, loads them
 * into a new packer and deletes the file; the tests then pack items and read the single-item
 * packs, candidate combinations and grouped layouts the packer records. Other tests pin Cuboid's
 * equality, fit and match checks, CombinationKey comparison, and the shared dimension added when
 * boxes are joined. Settings assigned to Cuboid's static fields stay in force for whichever test
 * runs next.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using App.Layout;
using CuboidModels;
using CuboidPacking;
using Layouts;
using Xunit;

/// <summary>
/// Box packing: boxes read from a file the test writes, items packed into them, and the rules the
/// packer rests on. Cuboid's comparison mode and tolerances are static, so each test sets them.
/// </summary>
public class PackingTests
{
    /// <summary>
    /// Stack and Turn are the kind strings passed to ComputeSharedDimension; their text comes from
    /// the string table.
    /// </summary>
    private static readonly string Stack = StringTable.StringTable.GetString(4026);
    private static readonly string Turn = StringTable.StringTable.GetString(4014);

    private static CuboidPacker LoadBoxes(params string[] lines)
    {
        // A fresh GUID name keeps repeated runs from sharing a file; the file is deleted right
        // after loading.
        string file = Path.Combine(Path.GetTempPath(), "boxes-" + Guid.NewGuid().ToString("N") + ".txt");
        File.WriteAllLines(file, lines);
        CuboidPacker packer = new CuboidPacker(0f, 5f, 5f, 5f, 1f);
        packer.LoadCuboidsFromFile(file);
        File.Delete(file);
        return packer;
    }

    private static Cuboid Box(float x, float y, float z)
    {
        return new Cuboid { XLength = x, YHeight = y, ZDepth = z };
    }

    [Fact]
    public void BoxesFileGivesBaseBoxesGroupsAndFlaps()
    {
        // A line reads X x Z x Y, and parenthesised heights expand it: 40x30x(20,15,10) gives
        // three boxes of heights 20, 15 and 10 in group 1, 50x40x30 one box in group 0, and
        // 60x80x(9,8) two boxes in group 2, each with its own ID.
        CuboidPacker packer = LoadBoxes("40x30x(20,15,10)", "50x40x30", "60x80x(9,8)");
        List<Cuboid> boxes = packer.GetAllCuboids();
        Assert.Equal(6, boxes.Select(b => b.CuboidID).Distinct().Count());
        Assert.Equal(new[] { 20f, 15f, 10f, 30f, 9f, 8f }, boxes.Select(b => b.YHeight));
        Assert.Equal(new[] { 1, 1, 1, 0, 2, 2 }, boxes.Select(b => b.MultiDepthBox));
        Assert.True(boxes[0].IsMultiDepth);
        Assert.False(boxes[3].IsMultiDepth);
        // FlapSize is 15 for the group 1 boxes, 20 for the single box and 30 for group 2;
        // GetMultiLength gives 20 and 9, the largest height in each group, and 0 for the ungrouped
        // box.
        Assert.Equal(new[] { 15f, 15f, 15f, 20f, 30f, 30f }, boxes.Select(b => b.FlapSize));
        Assert.Equal(new[] { 20f, 20f, 20f, 0f, 9f, 9f }, boxes.Select(b => b.GetMultiLength()));
        Assert.Equal(40f, boxes[0].XLength);
        Assert.Equal(30f, boxes[0].ZDepth);
    }

    [Fact]
    public void PackingAnItemFindsTheBoxItFitsAndStackedPairs()
    {
        CuboidPacker packer = LoadBoxes("50x40x30", "90x90x90");
        // The 46x26x36 item fits inside the 50x40x30 box, and only that box is recorded for it,
        // not the larger 90 box as well.
        packer.PackCuboid(Box(46f, 26f, 36f));
        Assert.Equal(new[] { 50f }, packer.GetSingleItemPacks().Single().Value.Select(b => b.XLength));
        packer.PackCuboid(Box(86f, 86f, 86f));
        Assert.Equal(new[] { 50f, 90f }, packer.GetSingleItemPacks().Select(p => p.Value.Single().XLength));

        packer = LoadBoxes("50x40x30", "90x90x90");
        // At 57 high the item is too tall for a 30-high box, so no single-item pack is recorded.
        packer.PackCuboid(Box(46f, 57f, 36f));
        Assert.Empty(packer.GetSingleItemPacks());
        // Two 30-high boxes stacked along Y (search modes 4 and 5), sharing one spacing.
        Assert.Equal(new[] { 4, 5 }, packer.GetCandidateCombinations().Keys.Select(k => k.GetIndex()).OrderBy(m => m));
        Assert.All(packer.GetCandidateCombinations(), c =>
        {
            Assert.Equal(2, c.Key.GetOrder());
            Assert.Equal(1f, c.Key.OverLap);
            Assert.Equal(new[] { 30f, 30f }, c.Value.Select(b => b.YHeight));
        });

        // With no margins the exact fit is still searched.
        Cuboid.margin = 0f;
        packer = LoadBoxes("50x40x30");
        packer.MarginX = packer.MarginY = packer.MarginZ = 0f;
        // Two 30-high boxes less the shared 1 give exactly 59, so the pair is found with all
        // margins at zero.
        packer.PackCuboid(Box(50f, 59f, 40f));
        Assert.Contains(packer.GetCandidateCombinations(), c => c.Value.Select(b => b.YHeight).SequenceEqual(new[] { 30f, 30f }));
    }

    [Fact]
    public void MatchingPairsAlongAnAxisMakeGroupedLayouts()
    {
        Cuboid.spacingMargin = 1f;
        CuboidPacker packer = new CuboidPacker();
        Cuboid item = Box(10f, 29f, 39f);
        // The first bin would pair only with itself; three pairs of 15 and 25 deep bins remain.
        List<Cuboid> bins = new List<Cuboid> { Box(10f, 15f, 20f), Box(10f, 15f, 15f), Box(10f, 15f, 25f), Box(10f, 16f, 100f), Box(10f, 15f, 15f), Box(10f, 15f, 25f), Box(10f, 15f, 15f), Box(10f, 15f, 25f) };
        // With spacing margin 1, a 15-deep and a 25-deep bin join to 15 + 25 - 1 = 39, the item's
        // depth, and two 15-high bins give 29. The three layouts each pair two distinct bins, both
        // flipped, and the paired bins are removed from the list in place, leaving the 20 and 100
        // deep ones.
        packer.MergeMatchingPairs(8, item, bins);
        List<PlacementList> layouts = packer.GetGroupedCombinations().Single().Value;
        Assert.Equal(3, layouts.Count);
        Assert.All(layouts, l => Assert.NotSame(l.GetPlacements()[0], l.GetPlacements()[1]));
        Assert.All(layouts.SelectMany(l => l.GetPlacements()), p => Assert.True(p.GetCuboid().isFlipped && p.GetSecondaryCuboid().isFlipped));
        Assert.Equal(new[] { 20f, 100f }, bins.Select(b => b.ZDepth));
        // A second item keeps its own layouts.
        packer.MergeMatchingPairs(8, Box(10f, 29f, 40f), new List<Cuboid> { Box(10f, 15f, 16f), Box(10f, 15f, 25f), Box(10f, 15f, 16f), Box(10f, 15f, 25f), Box(10f, 15f, 16f), Box(10f, 15f, 25f) });
        Assert.Equal(2, packer.GetGroupedCombinations().Count);
    }

    [Fact]
    public void EqualityFollowsTheComparisonMode()
    {
        Cuboid.margin = 0f;
        Cuboid.xTolerance = Cuboid.yTolerance = Cuboid.zTolerance = 2f;
        Cuboid box = Box(20f, 30f, 40f);
        // Mode 0 needs exact sides: 19 against 20 fails even with a tolerance of 2.
        Cuboid.comparisonMode = 0;
        Assert.True(box.Equals(Box(20f, 30f, 40f)));
        Assert.False(box.Equals(Box(19f, 30f, 40f)));
        Assert.False(box.Equals((object)"box"));
        // Equal sides with a different CuboidID still make one set entry, so the ID is ignored by
        // equality and hashing here.
        Assert.Single(new HashSet<Cuboid> { box, new Cuboid { CuboidID = "other", XLength = 20f, YHeight = 30f, ZDepth = 40f } });
        // Mode 1 ignores orientation: sorted, 19, 28, 39 against 20, 30, 40 are each within 2,
        // while 17 is 3 short and fails.
        Cuboid.comparisonMode = 1;
        Assert.True(box.Equals(Box(39f, 28f, 19f)));
        Assert.False(box.Equals(Box(17f, 28f, 38f)));
        // Modes 2, 3, 4 and 7 each compare one pair of sides, X and Y, Y and X, X and Z, then Z
        // and Y, and leave the zeroed side out; mode 8 checks only X, accepting 18 and rejecting
        // 17.
        Cuboid.comparisonMode = 2;
        Assert.True(box.Equals(Box(18f, 28f, 0f)));
        Cuboid.comparisonMode = 3;
        Assert.True(box.Equals(Box(28f, 18f, 0f)));
        Cuboid.comparisonMode = 4;
        Assert.True(box.Equals(Box(18f, 0f, 38f)));
        Cuboid.comparisonMode = 7;
        Assert.True(box.Equals(Box(0f, 38f, 28f)));
        Cuboid.comparisonMode = 8;
        Assert.True(box.Equals(Box(18f, 0f, 0f)));
        Assert.False(box.Equals(Box(17f, 0f, 0f)));
        // CompareTo gives 0 for boxes with the same sides in another order.
        Assert.Equal(0, Box(1f, 2f, 3f).CompareTo(Box(3f, 2f, 1f)));
    }

    [Fact]
    public void FitsAndMatchesAtTheEdgesOfTheTolerance()
    {
        // With margin 1 and tolerance 2, Fits accepts 18 on X against 20 but rejects 18.5 and
        // 15.5; MatchesXY accepts 16.5 and rejects both 17 and 15.5.
        Cuboid.margin = 1f;
        Cuboid.xTolerance = Cuboid.yTolerance = Cuboid.zTolerance = 2f;
        Cuboid box = Box(20f, 20f, 20f);
        Assert.True(box.Fits(18f, 16f, 17f));
        Assert.False(box.Fits(18.5f, 16f, 17f));
        Assert.False(box.Fits(15.5f, 16f, 17f));
        Assert.True(box.MatchesXY(16.5f, 16f));
        Assert.False(box.MatchesXY(17f, 16f));
        Assert.False(box.MatchesXY(15.5f, 16f));
        // Resets the static margin so later tests start from 0.
        Cuboid.margin = 0f;
    }

    [Fact]
    public void CombinationKeysCompareByKindOrderAndNote()
    {
        // Under mode 3, keys with the same kind and note are equal whatever their overlap, with
        // equal hashes. Under mode 4 even an identical key compares unequal, so key equality
        // depends on the static comparison mode.
        Cuboid.comparisonMode = 3;
        CombinationKey a = new CombinationKey(2, 1f, "ab");
        Assert.Equal(a, new CombinationKey(2, 5f, "ab"));
        Assert.Equal(a.GetHashCode(), new CombinationKey(2, 5f, "ab").GetHashCode());
        Assert.NotEqual(a, new CombinationKey(2, 1f, "ba"));
        Assert.NotEqual(a, new CombinationKey(3, 1f, "ab"));
        Cuboid.comparisonMode = 4;
        Assert.NotEqual(a, new CombinationKey(2, 1f, "ab"));
        Assert.False(a.Equals(null));
        Assert.True(new CombinationKey(1).CompareTo(new CombinationKey(2)) < 0);
        // The six-value forms compare as 0 even though every value differs.
        Assert.Equal(0, new CombinationKey(0, 0f, 0f, 0f, 0f, 0f).CompareTo(new CombinationKey(1, 1f, 1f, 1f, 1f, 1f)));
    }

    [Fact]
    public void SharedAmountGrowsWithTheJointsAndTheFlap()
    {
        // With spacing margin 1, Stack over two cuboids gives 1 and Turn gives 7. Each further
        // cuboid adds the same step: 2 and 3 for Stack, 21 for Turn with four. With a plain first
        // cuboid and stackable ones after it, Stack gives 14.
        Cuboid.spacingMargin = 1f;
        CuboidPacker packer = new CuboidPacker();
        Cuboid stacked = new Cuboid { isStackable = true };
        Cuboid plain = new Cuboid();
        Assert.Equal(1f, packer.ComputeSharedDimension(Stack, stacked, plain));
        Assert.Equal(7f, packer.ComputeSharedDimension(Turn, stacked, plain));
        Assert.Equal(2f, packer.ComputeSharedDimension(Stack, stacked, plain, plain));
        Assert.Equal(14f, packer.ComputeSharedDimension(Stack, plain, stacked, stacked));
        Assert.Equal(3f, packer.ComputeSharedDimension(Stack, stacked, plain, plain, plain));
        Assert.Equal(21f, packer.ComputeSharedDimension(Turn, stacked, plain, plain, plain));
    }
}
