/*
 * Checks how Configuration picks margins from its rule list, how its Compare helper reads operator
 * strings, which side getLargestSide names, and that Serialize and Deserialize round-trip a
 * configuration through an XML file that MarginRuleViewModel then loads. WithRules builds the two
 * rules used by the calculation and file tests: over 10 and up to 50 gives margin 3, over 50 gives
 * 5.
 */
using System.IO;
using System.Linq;
using MarginSettings;
using Xunit;

/// <summary>
/// Margins from the configuration's rules, and the configuration saved and read back.
/// </summary>
public class MarginTests
{
    private static Configuration WithRules()
    {
        Configuration config = new Configuration { MarginX = 9f, MinFragilePadding = 2f };
        config.MarginRules.Add(new MarginRule { Criteria = ">", Dimension = 10f, Andcriteria = "<=", Dimension2 = 50f, Margin = 3f });
        config.MarginRules.Add(new MarginRule { Criteria = ">", Dimension = 50f, Margin = 5f });
        return config;
    }

    [Fact]
    public void LargestSideChoosesTheRuleAndTheLastMatchWins()
    {
        Configuration config = WithRules();
        // The largest side is 40, which falls in the first rule's range only, so all three margins
        // become 3.
        config.CalculateMargins(40f, 20f, 30f);
        Assert.Equal(new[] { 3f, 3f, 3f }, new[] { config.MarginX, config.MarginY, config.MarginZ });
        // The largest side is 80, which matches only the second rule, giving 5 on every axis.
        config.CalculateMargins(10f, 20f, 80f);
        Assert.Equal(new[] { 5f, 5f, 5f }, new[] { config.MarginX, config.MarginY, config.MarginZ });
        // The largest side is 8, which matches neither rule, so MarginX keeps the 5 left by the
        // previous call.
        config.CalculateMargins(5f, 8f, 2f);
        Assert.Equal(5f, config.MarginX);
    }

    [Fact]
    public void CompareKnowsSixOperatorsAndPassesOthers()
    {
        Assert.True(Configuration.Compare("=", 2f, 2f));
        Assert.True(Configuration.Compare("<>", 2f, 3f));
        Assert.True(Configuration.Compare(">=", 3f, 3f));
        Assert.False(Configuration.Compare(">", 3f, 3f));
        Assert.True(Configuration.Compare("<", 2f, 3f));
        Assert.False(Configuration.Compare("<=", 4f, 3f));
        // Empty, reversed (=>) and null operators are outside the six known ones and compare as
        // true.
        Assert.True(Configuration.Compare("", 4f, 3f));
        Assert.True(Configuration.Compare("=>", 1f, 3f));
        Assert.True(Configuration.Compare(null, 1f, 3f));
    }

    [Fact]
    public void LargestSideTiesFallBackToLength()
    {
        Configuration config = new Configuration();
        // The second argument being largest gives Width and the third gives Height; a tie for
        // largest, between the first two or the last two, gives Length.
        Assert.Equal("Width", config.getLargestSide(1f, 3f, 2f));
        Assert.Equal("Height", config.getLargestSide(1f, 2f, 3f));
        Assert.Equal("Length", config.getLargestSide(5f, 5f, 1f));
        Assert.Equal("Length", config.getLargestSide(1f, 5f, 5f));
    }

    [Fact]
    public void ConfigurationIsSavedAndReadBackAndTheViewModelCopiesIt()
    {
        string file = Path.Combine(Path.GetTempPath(), "config-" + System.Guid.NewGuid().ToString("N") + ".xml");
        // A path with no file yet deserializes to a configuration with an empty rule list rather
        // than failing.
        Assert.Empty(Configuration.Deserialize(file).MarginRules);
        Configuration.Serialize(file, WithRules());
        Configuration back = Configuration.Deserialize(file);
        Assert.Equal(9f, back.MarginX);
        Assert.Equal(2f, back.MinFragilePadding);
        Assert.Equal(new[] { ">", ">" }, back.MarginRules.Select(r => r.Criteria));
        // The second rule had no Andcriteria set and reads back as an empty string.
        Assert.Equal("", back.MarginRules[1].Andcriteria);

        // ConfigurationText is static and set before the model is built; the model then lists the
        // saved rules' margins 3 and 5.
        MarginRuleViewModel.ConfigurationText = file;
        MarginRuleViewModel model = new MarginRuleViewModel();
        Assert.Equal(new[] { 3f, 5f }, model.MarginRules.Select(r => r.Margin));
        File.Delete(file);
    }
}
