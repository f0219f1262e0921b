using System;
using System.ComponentModel;
using System.Drawing.Design;
using System.Linq;
using System.Text.RegularExpressions;
using AppShell;
using ReportDates;
using Xunit;
using Cond = ClsConditionBuilder.ComparisionOperator;
using Kind = ClsConditionBuilder.DataType;

/// <summary>
/// The library parts offered as calls: product key, e-mail checks, condition builder, SQL
/// dialect helpers, date ranges, keyword checks and folder editor.
/// </summary>
public class LibraryTests
{
    [Fact]
    public void ProductKeyIsMadeFromTheSerialAndReadBack()
    {
        clsPKey keys = new clsPKey();
        string key = (string)keys.getPKey("defghijklmnop");
        Assert.Equal("21031-09110-10610-100-71081-04105-10110", key);
        Assert.Equal("defghijklmn", keys.GetHDDNo(key));
        Assert.Equal("WD-WCC4N123", keys.GetHDDNo((string)keys.getPKey("WD-WCC4N1234567")));
        Assert.Throws<ArgumentOutOfRangeException>(() => keys.getPKey("ABCDEFGHIJ"));
    }

    [Fact]
    public void EmailChecksNeedAnAtAndADottedDomainAndADotPerExtraAddress()
    {
        Assert.True(ClsValidation.IsValidEmail("someone@example.com"));
        Assert.True(ClsValidation.IsValidEmail("ayse.yilmaz@firma.com.tr"));
        Assert.False(ClsValidation.IsValidEmail("someone.example.com"));
        Assert.False(ClsValidation.IsValidEmail("someone@example"));
        Assert.False(ClsValidation.IsValidEmail(""));
        Assert.Equal(true, ClsValidation.IsVaildEmailSeperator("a@b.com;c@d.com"));
        Assert.Equal(false, ClsValidation.IsVaildEmailSeperator("x@y@z"));
        Assert.Equal(true, ClsValidation.IsVaildEmailSeperator("plain"));
    }

    private static string Fragment(Cond op, Kind kind, object a, object b = null)
    {
        ClsConditionBuilder builder = new ClsConditionBuilder();
        builder.Add("f", op, kind, a, b);
        return builder.GetQuery();
    }

    [Fact]
    public void ConditionBuilderJoinsConditionsOntoTheBaseQuery()
    {
        ReportHelpers.elapsedTicks = 3;
        ClsConditionBuilder builder = new ClsConditionBuilder { BaseQuery = "select * from t" };
        builder.Add("a", Cond.Equals, Kind.NumericType, 5);
        builder.Add("b", Cond.Between, Kind.NumericType, 1.5, 2);
        string query = builder.GetQuery();
        Assert.StartsWith("select * from t WHERE ", query);
        Assert.Matches(new Regex(@"WHERE +a.*5 AND b.*1\.5 AND 2$"), query);

        foreach (string baseQuery in new[] { "select * from t where id > 0", "SELECT * FROM t WHERE id > 0" })
        {
            builder = new ClsConditionBuilder { BaseQuery = baseQuery };
            builder.Add("a", Cond.Equals, Kind.StringType, "it's");
            Assert.Matches(new Regex(@"^" + Regex.Escape(baseQuery) + " AND a[^W]*it''s"), builder.GetQuery());
        }
        Assert.Equal("q", new ClsConditionBuilder { BaseQuery = "q" }.GetQuery());
    }

    [Fact]
    public void ConditionBuilderFormatsEachTypeAndRefusesWrongUse()
    {
        DateTime day = new DateTime(2024, 2, 29, 13, 5, 7);
        foreach (Cond op in new[] { Cond.Equals, Cond.NotEquals, Cond.GreaterThan, Cond.LesserThan, Cond.GreaterThanEquals, Cond.LesserThanEquals })
        {
            Assert.Contains("42.5", Fragment(op, Kind.NumericType, 42.5));
            Assert.Contains("02-29-2024", Fragment(op, Kind.DateType, day));
            Assert.Contains("13:05:07", Fragment(op, Kind.TimeType, "13:05:07"));
        }
        foreach (Cond op in new[] { Cond.Between, Cond.NotBetween })
        {
            Assert.Matches(new Regex("02-29-2024.*03-01-2024"), Fragment(op, Kind.DateType, day, day.AddDays(1)));
            Assert.Matches(new Regex("13:05:07.*13:05:08"), Fragment(op, Kind.TimeType, day, day.AddSeconds(1)));
            Assert.Throws<Exception>(() => Fragment(op, Kind.NumericType, 1));
            Assert.Throws<Exception>(() => Fragment(op, Kind.StringType, "a", "b"));
        }
        foreach (Cond op in new[] { Cond.Equals, Cond.NotEquals, Cond.Contains, Cond.BeginsWith, Cond.EndsWith, Cond.DoesNotContains, Cond.DoesNotBeginWith, Cond.DoesNotEndWith })
        {
            Assert.Contains("o''k", Fragment(op, Kind.StringType, "o'k"));
        }
        Assert.Throws<Exception>(() => Fragment(Cond.Contains, Kind.NumericType, 1));
        Assert.Throws<Exception>(() => Fragment(Cond.GreaterThan, Kind.BooleanType, true));
        Assert.Throws<Exception>(() => Fragment(Cond.Equals, Kind.NumericType, 1, 2));
        ReportHelpers.elapsedTicks = 3;
        Assert.EndsWith("1", Fragment(Cond.Equals, Kind.BooleanType, true));
        Assert.EndsWith("0", Fragment(Cond.NotEquals, Kind.BooleanType, false));
        ReportHelpers.elapsedTicks = 0;
        Assert.EndsWith("True", Fragment(Cond.Equals, Kind.BooleanType, true));
    }

    [Fact]
    public void SqlHelpersFollowTheDialect()
    {
        ReportHelpers.elapsedTicks = 3;
        Assert.Equal("isnull(f,'')", ClsFieldParser.FieldIsNull("f", ""));
        Assert.Equal("isnull(f,0)", ClsFieldParser.FieldIsNull("f", 0));
        Assert.Equal(1, ClsValueParser.BooleanValue(true));
        Assert.Equal(0, ClsValueParser.BooleanValue(DBNull.Value));
        Assert.Equal("GETDATE()", ClsValueParser.GetdbDate());
        Assert.Equal("replace(convert(nvarchar, f, 103), '/', '-')", ClsFieldParser.FormatDateField("f", ClsFieldParser.dateformat.DayMonthYearFull, "-"));
        Assert.Equal("replace(convert(nvarchar, f, 111), '/', '.')", ClsFieldParser.FormatDateField("f", ClsFieldParser.dateformat.YearMonthDayFull, "."));
        Assert.Equal("replace(convert(nvarchar, f, 6), ' ', '-')", ClsFieldParser.FormatDateField("f", ClsFieldParser.dateformat.DayMonthNameYear2, "-"));
        Assert.Equal("replace(convert(nvarchar, f, 108), ':', '.')", ClsFieldParser.FormatTimeField("f", ClsFieldParser.TimeFormat.HourMinuteSecond, "."));
        Assert.Equal("replace(convert(nvarchar(5), f, 108), ':', '.')", ClsFieldParser.FormatTimeField("f", ClsFieldParser.TimeFormat.HourMinute, "."));
        Assert.Equal("cast(f as VARCHAR(MAX))", ClsFieldParser.ConvertToString("f"));
        Assert.Equal("datepart(wk, f)", ClsFieldParser.DbDatePart(ClsFieldParser.DateInterval.Week, "f"));
        Assert.Equal("dateadd(ss, 5,f)", ClsFieldParser.DbDateAdd(ClsFieldParser.DateInterval.seconds, 5, "f"));
        Assert.Equal("datediff(second,a,b)", ClsFieldParser.datediffformat(ClsFieldParser.DateInterval.seconds, "a", "b"));
        ReportHelpers.elapsedTicks = 0;
        ReportHelpers.processedCount = 4;
        Assert.Equal("isnull(f,'x')", ClsFieldParser.FieldIsNull("f", "'x'"));
        ReportHelpers.processedCount = 0;
        Assert.Equal("nvl(f,'')", ClsFieldParser.FieldIsNull("f", ""));
        Assert.Equal("nvl(f,True)", ClsFieldParser.FieldIsNull("f", true));
        Assert.Equal("DATE_FORMAT(f, '%d-%m-%Y')", ClsFieldParser.FormatDateField("f", ClsFieldParser.dateformat.DayMonthYearFull, "-"));
        Assert.Equal("DATE_FORMAT(f, '%H:%i')", ClsFieldParser.FormatTimeField("f", ClsFieldParser.TimeFormat.HourMinute, ":"));
        Assert.Equal("timestampdiff(year,a,b)", ClsFieldParser.datediffformat(ClsFieldParser.DateInterval.year, "a", "b"));
        Assert.Equal("timestampdiff(month,a,b)", ClsFieldParser.datediffformat(ClsFieldParser.DateInterval.month, "a", "b"));
        Assert.Equal("timestampdiff(week,a,b)", ClsFieldParser.datediffformat(ClsFieldParser.DateInterval.Week, "a", "b"));
        Assert.Equal("datename(m,f)", ClsFieldParser.GetMonthname("f"));
        Assert.Equal("left(datename(m,f),3)", ClsFieldParser.GetMonthname("f", true));
        Assert.Equal(true, ClsValueParser.BooleanValue(1));
        Assert.Equal(false, ClsValueParser.BooleanValue(DBNull.Value));
        Assert.Equal("SYSDATE", ClsValueParser.GetdbDate());
    }

    [Fact]
    public void DateRangesCoverWholeWeeksMonthsAndYears()
    {
        DateTime start = DateTime.MinValue, end = DateTime.MinValue;
        DateTime today = DateTime.Today;
        ReportHelpers.GetCurrentWeekRange(ref start, ref end);
        Assert.Equal(DayOfWeek.Sunday, start.DayOfWeek);
        Assert.InRange(today, start, end);
        Assert.Equal(6, (end - start).Days);
        ReportHelpers.GetPreviousWeekRange(ref start, ref end);
        Assert.Equal(DayOfWeek.Saturday, end.DayOfWeek);
        Assert.InRange((today - end).Days, 1, 7);
        ReportHelpers.GetCurrentMonthRange(ref start, ref end);
        Assert.Equal(new DateTime(today.Year, today.Month, 1), start);
        Assert.Equal(new DateTime(today.Year, today.Month, DateTime.DaysInMonth(today.Year, today.Month)), end);
        ReportHelpers.GetPreviousMonthRange(ref start, ref end);
        Assert.Equal(start.AddMonths(1), new DateTime(today.Year, today.Month, 1));
        Assert.Equal(start.AddMonths(1).AddDays(-1), end);
        ReportHelpers.GetCurrentYearRange(ref start, ref end);
        Assert.Equal(new DateTime(today.Year, 12, 31), end);
        ReportHelpers.GetPreviousYearRange(ref start, ref end);
        Assert.Equal(new DateTime(today.Year - 1, 1, 1), start);
        ReportHelpers.GetLastThreeMonthsRange(ref start, ref end);
        Assert.Equal(new DateTime(today.AddMonths(-3).Year, today.AddMonths(-3).Month, 1), start);
        Assert.Equal(today, end);
        ReportHelpers.GetLastSixMonthsRange(ref start, ref end);
        Assert.Equal(new DateTime(today.AddMonths(-6).Year, today.AddMonths(-6).Month, 1), start);
        Assert.Matches("^[0-9A-Z]{10}$", ReportHelpers.CreateRandomToken());
        Assert.NotEqual(ReportHelpers.CreateRandomToken(), ReportHelpers.CreateRandomToken());
    }

    [Fact]
    public void KeywordChecksAreCaseSensitiveAndTheFlagSkipsTheLastThree()
    {
        Assert.True(AppStartup2.ContainsBlockedText("Çekmece seti"));
        Assert.False(AppStartup2.ContainsBlockedText("masa"));
        Assert.False(AppStartup2.ContainsBlockedText(""));
        Assert.True(AppStartup2.HasEnabledKeyword("Yemek Masası", true));
        Assert.False(AppStartup2.HasEnabledKeyword("koltuk", false));
        Assert.True(AppStartup2.HasEnabledKeyword("Pencere", false));
        Assert.False(AppStartup2.HasEnabledKeyword("Pencere", true));
        Assert.False(AppStartup2.HasEnabledKeyword("Top Sürme", true));
        Assert.Equal("Yemek " + StringTable.StringTable.e6FBeOXFMA(780) + "sı", AppStartup2.ReadObjectText("Yemek Masası"));
    }

    [Fact]
    public void FolderEditorPicksOnlyInTheTwoAndThreeDModes()
    {
        foreach (Type settings in new[] { typeof(DmsSettings), typeof(Customer), typeof(clsBakup) })
        {
            PropertyDescriptor path = TypeDescriptor.GetProperties(settings).Cast<PropertyDescriptor>().Single(p => p.Name.EndsWith("_Path"));
            Assert.IsType<Editors.FolderPathEditor>(path.GetEditor(typeof(UITypeEditor)));
        }
        Editors.FolderPathEditor editor = new Editors.FolderPathEditor();
        Assert.Equal(UITypeEditorEditStyle.Modal, editor.GetEditStyle(null));
        AppConfig.SessionHolder.ViewMode = "";
        Assert.Equal("old", editor.EditValue(null, null, "old"));
        using (Dialogs dialogs = new Dialogs())
        {
            AppConfig.SessionHolder.ViewMode = "3D";
            dialogs.Pick("/tmp");
            Assert.Equal("/tmp", editor.EditValue(null, null, "old"));
            dialogs.Pick("/tmp");
            Assert.Equal("/tmp", editor.EditValue(null, null, null));
            AppConfig.SessionHolder.ViewMode = "2D";
            dialogs.Pick(null);
            Assert.Equal("old", editor.EditValue(null, null, "old"));
        }
        AppConfig.SessionHolder.ViewMode = null;
    }
}
