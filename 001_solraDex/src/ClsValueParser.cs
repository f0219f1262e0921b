/*
 * Chooses between two database styles using the shared ReportHelpers counters: when elapsedTicks
 * is 3 or processedCount is 4, booleans become 1/0 and the current-date SQL text is GETDATE();
 * otherwise booleans stay true/false and the date text is SYSDATE.
 */
using System;

using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

public class ClsValueParser
{

	public static object BooleanValue(object Value)
	{
		try
		{
				if (ReportDates.ReportHelpers.elapsedTicks == 3L | ReportDates.ReportHelpers.processedCount == 4L)
				{
						if (Information.IsDBNull(Value))
						{
						Value = 0;
						}
						// A DBNull was already turned into 0 or false, so it yields the false
						// value; only true or 1 yield the true value.
						Value = Interaction.IIf(Conversions.ToBoolean(Operators.OrObject(Operators.CompareObjectEqual(Value, true, false), Operators.CompareObjectEqual(Value, 1, false))), 1, 0);
				}
				else
				{
						if (Information.IsDBNull(Value))
						{
						Value = false;
						}
						Value = Interaction.IIf(Conversions.ToBoolean(Operators.OrObject(Operators.CompareObjectEqual(Value, 1, false), Operators.CompareObjectEqual(Value, true, false))), true, false);
				}

			return Value;
		}
		catch (Exception ex)
		{
			throw ex;
		}
		finally
		{
			// This clears only the local parameter; the value to return was already taken.
			Value = null;
		}
	}

	public static string GetdbDate()
	{
		try
		{
			if (ReportDates.ReportHelpers.elapsedTicks == 3L | ReportDates.ReportHelpers.processedCount == 4L)
			{
				return "GETDATE()";
			}
			else
			{
				return "SYSDATE";
			}
		}
		catch (Exception ex)
		{
			throw ex;
		}
	}
}
