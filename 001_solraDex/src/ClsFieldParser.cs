/*
 * Builds SQL expression fragments as plain strings for report queries, in one of two dialects.
 * Every method reads the same two static values on ReportHelpers at call time and emits either the
 * isnull/convert/cast form or the nvl/DATE_FORMAT/to_char form. Field names and other arguments
 * are joined into the output text unchanged. The enums pick a date format, time format, interval
 * or comparison. DbDateAdd and DbDatePart take their interval token from ParseDateInterval, while
 * datediffformat writes interval names itself. No state is kept in the class, so output depends
 * only on the arguments and those two ReportHelpers values.
 */
using System;
using Microsoft.VisualBasic.CompilerServices;
using ReportDates;

/// <summary>
/// All members are static, so the class is used only through its type name and holds no instance
/// data.
/// </summary>
public class ClsFieldParser
{
    /// <summary>
    /// Only FieldIsBoolean reads this, and it tests only for Equals, so NotEquals and any other
    /// value, including a default of 0, produce the != form.
    /// </summary>
    public enum ComparisionOperator
    {
        Equals = 1,
        NotEquals = 2,
    }

    /// <summary>
    /// TrueCond is inserted as raw SQL text, not quoted, so a string default must already carry its
    /// quotes: ("Name", "'n/a'") gives nvl(Name,'n/a').
    /// </summary>
    public static string FieldIsNull(string Fieldname, string TrueCond)
    {
        // A null or empty default becomes two single quotes, so the call never ends up with a
        // missing second argument such as "isnull(Name,)".
        if (string.IsNullOrEmpty(TrueCond))
        {
            TrueCond = "''";
        }

        // This test on ReportHelpers.elapsedTicks and processedCount picks the SQL dialect, and
        // every method in this class repeats it, so a change to the selection rule has to be made
        // in all of them. When either value matches, the isnull form is built; otherwise the
        // two-argument nvl form, e.g. ("Qty", "0") gives "isnull(Qty,0)" or "nvl(Qty,0)".
        if (ReportHelpers.elapsedTicks == 3L || ReportHelpers.processedCount == 4L)
        {
            return "isnull(" + Fieldname + "," + TrueCond + ")";
        }
        else
        {
            return "nvl(" + Fieldname + "," + TrueCond + ")";
        }
    }

    /// <summary>
    /// Conversions.ToString writes the integer in decimal, so ("Qty", -1) gives isnull(Qty,-1) or
    /// nvl(Qty,-1); this overload has no empty-default case.
    /// </summary>
    public static string FieldIsNull(string Fieldname, int TrueCond)
    {
        if (ReportHelpers.elapsedTicks == 3L || ReportHelpers.processedCount == 4L)
        {
            return "isnull(" + Fieldname + "," + Conversions.ToString(TrueCond) + ")";
        }
        else
        {
            return "nvl(" + Fieldname + "," + Conversions.ToString(TrueCond) + ")";
        }
    }

    /// <summary>
    /// Conversions.ToString turns the flag into the word True or False, so ("Paid", true) gives
    /// isnull(Paid,True). FieldIsBoolean differs: its isnull branch writes 1 or 0.
    /// </summary>
    public static string FieldIsNull(string Fieldname, bool TrueCond)
    {
        if (ReportHelpers.elapsedTicks == 3L || ReportHelpers.processedCount == 4L)
        {
            return "isnull(" + Fieldname + "," + Conversions.ToString(TrueCond) + ")";
        }
        else
        {
            return "nvl(" + Fieldname + "," + Conversions.ToString(TrueCond) + ")";
        }
    }
    /// <summary>
    /// Members without explicit values continue from the previous one, so the values run 1 to 6 in
    /// the order listed.
    /// </summary>
    public enum dateformat
    {
        DayMonthYearFull = 1,
        DayMonthYear2,
        YearMonthDayFull = 3,
        YearMonthDay2,
        DayMonthNameYear2,
        DayMonthNameYearFull,

    }

    /// <summary>
    /// seperator goes between the day, month and year parts in both dialects. Any value outside the
    /// six members matches no case, and null is returned.
    /// </summary>
    public static string FormatDateField(string Fieldname, dateformat dateformat, string seperator)
    {
        string result = null;
        // The test is negated, so this first branch is the nvl dialect, the reverse of
        // FieldIsNull. For example, ("OrderDate", DayMonthYearFull, "-") gives
        // DATE_FORMAT(OrderDate, '%d-%m-%Y').
        if (!(ReportHelpers.elapsedTicks == 3L || ReportHelpers.processedCount == 4L))
        {
            switch (dateformat)
            {
                case dateformat.DayMonthYearFull:
                    result = "DATE_FORMAT(" + Fieldname + ", '%d" + seperator + "%m" + seperator + "%Y')";
                    break;
                case dateformat.DayMonthYear2:
                    result = "DATE_FORMAT(" + Fieldname + ", '%d" + seperator + "%m" + seperator + "%y')";
                    break;
                case dateformat.YearMonthDayFull:
                    result = "DATE_FORMAT(" + Fieldname + ", '%Y" + seperator + "%m" + seperator + "%d')";
                    break;
                case dateformat.YearMonthDay2:
                    result = "DATE_FORMAT(" + Fieldname + ", '%y" + seperator + "%m" + seperator + "%d')";
                    break;
                case dateformat.DayMonthNameYear2:
                    result = "DATE_FORMAT(" + Fieldname + ", '%d" + seperator + "%M" + seperator + "%y')";
                    break;
                case dateformat.DayMonthNameYearFull:
                    result = "DATE_FORMAT(" + Fieldname + ", '%d" + seperator + "%M" + seperator + "%Y')";
                    break;
                default:
                    break;
            }
        }
        else
        {
            // Each case renders a fixed convert style, then replace swaps the character between
            // parts for seperator. The first four cases replace '/', and the two month-name cases
            // replace a space. For example, YearMonthDayFull with "." gives
            // replace(convert(nvarchar, OrderDate, 111), '/', '.').
            switch (dateformat)
            {
                case dateformat.DayMonthYearFull:
                    result = "replace(convert(nvarchar, " + Fieldname + ", 103), '/', '" + seperator + "')";
                    break;
                case dateformat.DayMonthYear2:
                    result = "replace(convert(nvarchar, " + Fieldname + ", 3), '/', '" + seperator + "')";
                    break;
                case dateformat.YearMonthDayFull:
                    result = "replace(convert(nvarchar, " + Fieldname + ", 111), '/', '" + seperator + "')";
                    break;
                case dateformat.YearMonthDay2:
                    result = "replace(convert(nvarchar, " + Fieldname + ", 11), '/', '" + seperator + "')";
                    break;
                case dateformat.DayMonthNameYear2:
                    result = "replace(convert(nvarchar, " + Fieldname + ", 6), ' ', '" + seperator + "')";
                    break;
                case dateformat.DayMonthNameYearFull:
                    result = "replace(convert(nvarchar, " + Fieldname + ", 106), ' ', '" + seperator + "')";
                    break;
                default:
                    break;
            }
        }

        return result;
    }

    /// <summary>
    /// Takes no length, so the isnull form casts to VARCHAR(MAX). The other dialect gives
    /// to_char(Fieldname), the same as the sized overload below.
    /// </summary>
    public static string ConvertToString(string Fieldname)
    {
        if (ReportHelpers.elapsedTicks == 3L || ReportHelpers.processedCount == 4L)
        {
            return "cast(" + Fieldname + " as VARCHAR(MAX))";
        }
        else
        {
            return "to_char(" + Fieldname + ")";
        }
    }

    /// <summary>
    /// HourMinute is implicitly 2; only FormatTimeField reads this enum.
    /// </summary>
    public enum TimeFormat
    {
        HourMinuteSecond = 1,
        HourMinute,
    }

    /// <summary>
    /// As in FormatDateField, the negated test makes the first branch the nvl dialect. A value
    /// other than the two members leaves the result null.
    /// </summary>
    public static string FormatTimeField(string Fieldname, TimeFormat timeformat, string seperator)
    {
        string result = null;
        if (!(ReportHelpers.elapsedTicks == 3L || ReportHelpers.processedCount == 4L))
        {
            if (timeformat == TimeFormat.HourMinuteSecond)
            {
                // For example, ("StartTime", HourMinuteSecond, ".") gives DATE_FORMAT(StartTime,
                // '%H.%i.%s').
                result = "DATE_FORMAT(" + Fieldname + ", '%H" + seperator + "%i" + seperator + "%s')";
            }
            else
            {
                if (timeformat == TimeFormat.HourMinute)
                {
                    result = "DATE_FORMAT(" + Fieldname + ", '%H" + seperator + "%i')";
                }
            }
        }
        else
        {
            if (timeformat == TimeFormat.HourMinuteSecond)
            {
                result = "replace(convert(nvarchar, " + Fieldname + ", 108), ':', '" + seperator + "')";
            }
            else
            {
                if (timeformat == TimeFormat.HourMinute)
                {
                    // Uses the same style as the seconds case, but converting into nvarchar(5)
                    // keeps only the first five characters of that text before ':' is replaced.
                    result = "replace(convert(nvarchar(5), " + Fieldname + ", 108), ':', '" + seperator + "')";
                }
            }
        }

        return result;
    }

    /// <summary>
    /// A default value of 0 matches no member, so ParseDateInterval returns an empty token for it
    /// and datediffformat returns null.
    /// </summary>
    public enum DateInterval
    {
        year = 1,
        month = 2,
        day = 3,
        Week = 4,
        hour = 5,
        minute = 6,
        seconds = 7,

    }

    /// <summary>
    /// Builds a date-add expression from the token that ParseDateInterval returns. With month, 3
    /// and "OrderDate" the isnull dialect gives "dateadd(mm, 3,OrderDate)" and the other
    /// "date_add(mm,3,OrderDate)".
    /// </summary>
    public static string DbDateAdd(DateInterval dateinterval, double number, string value)
    {
        string result;
        // The negated test makes the first branch the nvl dialect. Both branches use the same
        // token; they differ only in the function name and a space after the first comma.
        if (!(ReportHelpers.elapsedTicks == 3L || ReportHelpers.processedCount == 4L))
        {
            result = "date_add(" + ParseDateInterval(dateinterval) + "," + Conversions.ToString(number) + "," + value + ")";
        }
        else
        {
            result = "dateadd(" + ParseDateInterval(dateinterval) + ", " + Conversions.ToString(number) + "," + value + ")";
        }

        return result;
    }

    /// <summary>
    /// Uses the same token source as DbDateAdd: year with "OrderDate" gives extract(yy,OrderDate)
    /// in the first branch and datepart(yy, OrderDate) in the isnull one.
    /// </summary>
    public static string DbDatePart(DateInterval dateinterval, string value)
    {
        string result;
        if (!(ReportHelpers.elapsedTicks == 3L || ReportHelpers.processedCount == 4L))
        {
            result = "extract(" + ParseDateInterval(dateinterval) + "," + value + ")";
        }
        else
        {
            result = "datepart(" + ParseDateInterval(dateinterval) + ", " + value + ")";
        }

        return result;
    }

    /// <summary>
    /// Each interval maps to its datepart token, e.g. Week gives "wk" and seconds gives "ss".
    /// </summary>
    public static string ParseDateInterval(DateInterval dateinterval)
    {
        // The switch has no default, so any value outside the seven members returns this empty
        // string. Callers then build an expression with no interval token, such as datepart(,
        // OrderDate).
        string result = "";
        switch (dateinterval)
        {
            case DateInterval.year:
                result = "yy";
                break;
            case DateInterval.month:
                result = "mm";
                break;
            case DateInterval.day:
                result = "dd";
                break;
            case DateInterval.Week:
                result = "wk";
                break;
            case DateInterval.hour:
                result = "hh";
                break;
            case DateInterval.minute:
                result = "mi";
                break;
            case DateInterval.seconds:
                result = "ss";
                break;
        }
        return result;
    }

    /// <summary>
    /// Shortname only changes the second branch, where it keeps the first three letters of the
    /// name. The first branch always yields the full datename form.
    /// </summary>
    public static object GetMonthname(string Fieldname, bool Shortname = false)
    {
        object result;
        // The declared return type is object, though both branches store a string.
        if (ReportHelpers.elapsedTicks == 3L || ReportHelpers.processedCount == 4L)
        {
            result = "datename(mm, " + Fieldname + ")";
        }
        else
        {
            // For example, ("OrderDate", true) gives left(datename(m,OrderDate),3), and
            // ("OrderDate", false) gives datename(m,OrderDate).
            result = Shortname ? "left(datename(m," + Fieldname + "),3)" : "datename(m," + Fieldname + ")";
        }

        return result;
    }

    /// <summary>
    /// Builds a comparison, not a value. The isnull dialect compares against 1 or 0, and the other
    /// against the word True or False from Conversions.ToString.
    /// </summary>
    public static string FieldIsBoolean(string Fieldname, bool Condition, ComparisionOperator comparisionoperator)
    {
        string result;
        if (ReportHelpers.elapsedTicks == 3L || ReportHelpers.processedCount == 4L)
        {
            // Only Equals takes this path, so ("Active", true, Equals) gives "Active = 1", and any
            // other operator value falls to the != branch.
            if (comparisionoperator == ComparisionOperator.Equals)
            {
                if (Condition)
                {
                    result = Fieldname + " = 1";
                }
                else
                {
                    result = Fieldname + " = 0";
                }
            }
            else
            {
                if (Condition)
                {
                    result = Fieldname + " != 1";
                }
                else
                {
                    result = Fieldname + " != 0";
                }
            }
        }
        else
        {
            // For example, ("Active", false, NotEquals) gives "Active != False" here, where the
            // isnull branch gives "Active != 0".
            if (comparisionoperator == ComparisionOperator.Equals)
            {
                result = Fieldname + " = " + Conversions.ToString(Condition);
            }
            else
            {
                result = Fieldname + " != " + Conversions.ToString(Condition);
            }
        }

        return result;
    }

    /// <summary>
    /// convertsize is used only in the isnull branch: ("Code", 20) gives cast(Code as VARCHAR(20)).
    /// The other dialect ignores the size and emits to_char(Code).
    /// </summary>
    public static string ConvertToString(string Fieldname, long convertsize)
    {
        string result;
        if (ReportHelpers.elapsedTicks == 3L || ReportHelpers.processedCount == 4L)
        {
            result = "cast(" + Fieldname + " as VARCHAR(" + Conversions.ToString(convertsize) + "))";
        }
        else
        {
            result = "to_char(" + Fieldname + ")";
        }

        return result;
    }

    /// <summary>
    /// For example, "Qty" gives cast(Qty as int) in the isnull dialect and to_number(Qty) in the
    /// other.
    /// </summary>
    public static string ConvertToInteger(string Fieldname)
    {
        string result;
        if (ReportHelpers.elapsedTicks == 3L || ReportHelpers.processedCount == 4L)
        {
            result = "cast(" + Fieldname + " as int)";
        }
        else
        {
            result = "to_number(" + Fieldname + ")";
        }

        return result;
    }

    /// <summary>
    /// Precision and scale reach only the isnull branch: ("Amt", 10, 2) gives cast(Amt as
    /// numeric(10,2)), while the other branch emits to_number(Amt) with neither.
    /// </summary>
    public static string ConvertToNumber(string Fieldname, int fldPrecision, int fldScale)
    {
        string result;
        if (ReportHelpers.elapsedTicks == 3L || ReportHelpers.processedCount == 4L)
        {
            result = "cast(" + Fieldname + " as numeric(" + Conversions.ToString(fldPrecision) + "," + Conversions.ToString(fldScale) + "))";
        }
        else
        {
            result = "to_number(" + Fieldname + ")";
        }

        return result;
    }

    /// <summary>
    /// Both branches pass the interval name as the first argument, timestampdiff in the first and
    /// datediff in the second, and count from dateField1 to dateField2. Values outside the enum
    /// leave the result null.
    /// </summary>
    public static string datediffformat(DateInterval interval, string dateField1, string dateField2)
    {
        string result = null;
        // Negated, so this first branch is the nvl dialect. For example, (day, "StartDate",
        // "EndDate") gives timestampdiff(day,StartDate,EndDate) here and
        // datediff(day,StartDate,EndDate) below. Unlike DbDateAdd, the interval names are written
        // out rather than taken from ParseDateInterval.
        if (!(ReportHelpers.elapsedTicks == 3L || ReportHelpers.processedCount == 4L))
        {
            switch (interval)
            {
                case DateInterval.year:
                    result = "timestampdiff(year," + dateField1 + "," + dateField2 + ")";
                    break;
                case DateInterval.month:
                    result = "timestampdiff(month," + dateField1 + "," + dateField2 + ")";
                    break;
                case DateInterval.Week:
                    result = "timestampdiff(week," + dateField1 + "," + dateField2 + ")";
                    break;
                case DateInterval.day:
                    result = "timestampdiff(day," + dateField1 + "," + dateField2 + ")";
                    break;
                case DateInterval.hour:
                    result = "timestampdiff(hour," + dateField1 + "," + dateField2 + ")";
                    break;
                case DateInterval.minute:
                    result = "timestampdiff(minute," + dateField1 + "," + dateField2 + ")";
                    break;
                case DateInterval.seconds:
                    result = "timestampdiff(second," + dateField1 + "," + dateField2 + ")";
                    break;
            }
        }
        else
        {
            switch (interval)
            {
                case DateInterval.year:
                    result = "datediff(year, " + dateField1 + "," + dateField2 + ")";
                    break;
                case DateInterval.month:
                    result = "datediff(month," + dateField1 + "," + dateField2 + ")";
                    break;
                case DateInterval.Week:
                    result = "datediff(week," + dateField1 + "," + dateField2 + ")";
                    break;
                case DateInterval.day:
                    result = "datediff(day," + dateField1 + "," + dateField2 + ")";
                    break;
                case DateInterval.hour:
                    result = "datediff(hour," + dateField1 + "," + dateField2 + ")";
                    break;
                case DateInterval.minute:
                    result = "datediff(minute," + dateField1 + "," + dateField2 + ")";
                    break;
                case DateInterval.seconds:
                    result = "datediff(second," + dateField1 + "," + dateField2 + ")";
                    break;
            }
        }

        return result;
    }
}
