/*
 * Builds a SQL WHERE clause from a list of field conditions. The constructor creates an in-memory
 * DataTable, and Add checks each condition and stores it there as one row. GetQuery walks the rows
 * in insertion order and has BuildCondition turn each one into a string-table operator fragment
 * plus a formatted value. It joins the fragments with AND and attaches them to BaseQuery. Values
 * are shaped by DataType through EscapeQuotes, FormatNumber, GetBooleanValue and GetDateDelimiter;
 * the last two change their output when shared ReportHelpers counters hold particular values.
 * GetQuery disposes the table on every exit.
 */
using System;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Data;
using System.Globalization;
using System.Text;

public class ClsConditionBuilder
{
	#region Comparison Operator Enum
	/// <summary>
	/// Operators are stored as typed values in the Comparator column and cast back through their
	/// integer value in GetQuery; BuildCondition has a case for each of these fourteen values, and
	/// any other value produces no fragment and raises an error.
	/// </summary>
	public enum ComparisionOperator
	{
        Equals = 1,
        NotEquals = 2,
        GreaterThan = 3,
        LesserThan = 4,
        Between = 5,
        Contains = 6,
        BeginsWith = 7,
        EndsWith = 8,
        GreaterThanEquals = 9,
        LesserThanEquals = 10,
        DoesNotContains = 11,
        DoesNotBeginWith = 12,
        DoesNotEndWith = 13,
        NotBetween = 14

    }
	#endregion
	#region Data Type Enum
	/// <summary>
	/// Data Type of the Comparison Value given, will decide how the comparison has to be made.
	/// </summary>
	public enum DataType
	{
		/// <summary>
		/// StringType is accepted only by the equality and text-matching operators; range and
		/// ordering operators have no string case, so they raise in BuildCondition.
		/// </summary>
		StringType = 1,
		NumericType = 2,
		DateType = 3,
		BooleanType = 4,
		TimeType = 5
	}

	#endregion

	#region Public Properties

	/// <summary>
	/// Leading query text; GetQuery searches it for "where" to decide whether to add WHERE or
	/// continue with AND.
	/// </summary>
	private string mBaseQuery;
	public string BaseQuery {
		get { return mBaseQuery; }
		set { mBaseQuery = value; }
	}

	#endregion
	/// <summary>
	/// One row per condition added through Add, in the column layout defined by
	/// ClsFilterConditionBuilder_Constructor.
	/// </summary>
	private DataTable mFilterDataTable;

	/// <summary>
	/// Every SQL fragment and delimiter comes from the external string table by numeric id, so this
	/// class never holds the operator text itself.
	/// </summary>
	private static string Text(int id)
	{
		return StringTable.StringTable.GetString(id);
	}

	/// <summary>
	/// Doubles single quotes only in string values, e.g. O'Brien becomes O''Brien; numbers, dates
	/// and null are returned unchanged.
	/// </summary>
	private static object EscapeQuotes(object value)
	{
		string text = value as string;
		if (text == null) {
			return value;
		}
		return text.Replace("'", "''");
	}

	/// <summary>
	/// Non-string numerics are written with the invariant culture, so 1.5 becomes "1.5" whatever
	/// the locale. Strings are parsed to decimal first, so "12.50" becomes "12.50", and a
	/// non-numeric string throws from ToDecimal.
	/// </summary>
	private static string FormatNumber(object value)
	{
		if (!(value is string) && Information.IsNumeric(value)) {
			return Convert.ToString(value, CultureInfo.InvariantCulture);
		}
		return Conversions.ToDecimal(value).ToString(CultureInfo.InvariantCulture);
	}

	private string GetDateDelimiter(object withHash = null)
	{
		// When either shared counter holds its listed value, entry 738 is used no matter what
		// withHash says.
		if (ReportDates.ReportHelpers.elapsedTicks == 3L | ReportDates.ReportHelpers.processedCount == 4L) {
			return Text(738);
		}
		// Otherwise the caller's flag picks entry 792 when true and entry 738 when false.
		if (Conversions.ToBoolean(withHash)) {
			return Text(792);
		}
		return Text(738);
	}

	private object GetBooleanValue(object value)
	{
		// Under the same counter test used by GetDateDelimiter, true becomes 1 and anything else
		// 0; otherwise true or false is returned. Any value not equal to true, including null,
		// takes the false or 0 branch.
		if (ReportDates.ReportHelpers.elapsedTicks == 3L | ReportDates.ReportHelpers.processedCount == 4L) {
			if (Operators.ConditionalCompareObjectEqual(value, true, false)) {
				return 1;
			}
			return 0;
		}
		if (Operators.ConditionalCompareObjectEqual(value, true, false)) {
			return true;
		}
		return false;
	}

	#region Add Condition
	/// <summary>
	/// Method to Add Condition
	/// </summary>
	/// <param name="FieldName">Field Name in the Table</param>
	/// <param name="comparisionoperator">Comparison Operator</param>
	/// <param name="ConditonDatatype">Data Type of the Condition Value</param>
	/// <param name="condition1">Condition Value</param>
	/// <param name="condition2">Second Condition Value</param>
	/// <remarks></remarks>
	public void Add(string FieldName, ComparisionOperator comparisionoperator, DataType ConditonDatatype, object condition1, object condition2 = null, bool DateWithHash = true)
	{
		try {
			// A second value is allowed only for Between and NotBetween, and those two need both
			// values. Err().Raise throws, so a bad combination stops before any row is added.
			if ((comparisionoperator != ComparisionOperator.Between & comparisionoperator != ComparisionOperator.NotBetween) & condition2 != null) {
				Information.Err().Raise(-1, "ClsConditionBuilder", "Invalid Comparision Operator : " + comparisionoperator + ". The Condition Operator should be Between Or Not Between");
			} else if ((comparisionoperator == ComparisionOperator.Between | comparisionoperator == ComparisionOperator.NotBetween) & (condition1 == null | condition2 == null)) {
				Information.Err().Raise(-1, "ClsConditionBuilder", "Invalid Comparision Operator : " + comparisionoperator + ". The Condition Operator should not be Between Or Not Between");
			}

		} catch (Exception ex) {
			throw ex;
		}

		DataRow filterRow = mFilterDataTable.NewRow();
		try {
			filterRow["FieldName"] = FieldName;
			filterRow["Comparator"] = comparisionoperator;
			filterRow["ConditionDatatype"] = ConditonDatatype;
			filterRow["Condition1"] = condition1;
			// A missing second value is stored as DBNull so the row can be added; BuildCondition
			// reads value2 only for the Between forms.
			filterRow["Condition2"] = condition2 ?? DBNull.Value;
			filterRow["DateWithHash"] = DateWithHash;

			// SerialID is filled in automatically here; the row's position in Rows decides where
			// its condition appears in the clause.
			mFilterDataTable.Rows.Add(filterRow);
		} catch (Exception ex) {
			throw ex;
		}
	}
	#endregion

	#region Constructor
	public ClsConditionBuilder()
	{
		ClsFilterConditionBuilder_Constructor();
	}
    #endregion

	#region DataTable
	private void ClsFilterConditionBuilder_Constructor()
	{
		try {
			//default Constructer

			mFilterDataTable = new DataTable();

			// SerialID is an auto-incrementing primary key starting at 1, so every added row gets
			// a unique id without the caller supplying one.
			mFilterDataTable.Columns.Add().ColumnName = "SerialID";
			mFilterDataTable.Columns["SerialID"].DataType = typeof(int);
			mFilterDataTable.PrimaryKey = new DataColumn[] { mFilterDataTable.Columns["SerialID"] };
			mFilterDataTable.Columns["SerialID"].AutoIncrement = true;
			mFilterDataTable.Columns["SerialID"].AutoIncrementSeed = 1;

			mFilterDataTable.Columns.Add().ColumnName = "FieldName";
			mFilterDataTable.Columns["FieldName"].DataType = typeof(string);
			mFilterDataTable.Columns["FieldName"].DefaultValue = "";

			mFilterDataTable.Columns.Add().ColumnName = "Comparator";
			mFilterDataTable.Columns["Comparator"].DataType = typeof(ComparisionOperator);

			mFilterDataTable.Columns.Add().ColumnName = "ConditionDatatype";
			mFilterDataTable.Columns["ConditionDatatype"].DataType = typeof(DataType);

			mFilterDataTable.Columns.Add().ColumnName = "Condition1";
			// Condition values are typed object so strings, numbers, dates and booleans can share
			// the column; BuildCondition converts them according to ConditionDatatype.
			mFilterDataTable.Columns["Condition1"].DataType = typeof(object);
			mFilterDataTable.Columns["Condition1"].DefaultValue = "";

			mFilterDataTable.Columns.Add().ColumnName = "Condition2";
			mFilterDataTable.Columns["Condition2"].DataType = typeof(object);
			mFilterDataTable.Columns["Condition2"].DefaultValue = "";

			mFilterDataTable.Columns.Add().ColumnName = "DateWithHash";
			// Add always stores a bool here, and GetQuery converts it back with ToBoolean before
			// passing it on as dateWithHash.
			mFilterDataTable.Columns["DateWithHash"].DataType = typeof(object);
			mFilterDataTable.Columns["DateWithHash"].DefaultValue = "";
		} catch (Exception ex) {
			throw ex;
		}
	}
	#endregion

	#region Get Query
	/// <summary>
	/// Gets the Query String based on the conditions chosen for this Condition Builder
	/// </summary>
	/// <returns>WHERE Clause of the Query</returns>
	public string GetQuery()
	{
		StringBuilder queryString = new StringBuilder();
		try {
			//loop through all the Condition datarow and frame the query string.
			foreach (DataRow condition in mFilterDataTable.Rows) {
				// Each condition is prefixed with " AND " so the fragments can be joined by plain
				// appending; the branches below strip or keep the first AND.
				queryString.Append(" AND " + condition["FieldName"] + BuildCondition((ComparisionOperator)Conversions.ToInteger(condition["Comparator"]), (DataType)Conversions.ToInteger(condition["ConditionDatatype"]), condition["Condition1"], condition["Condition2"], Conversions.ToBoolean(condition["DateWithHash"])));
			}

			if (queryString.ToString() != "") {
				if (!string.IsNullOrEmpty(BaseQuery)) {
					// InStr with Text comparison matches "where" anywhere in BaseQuery, ignoring
					// case; when found, the trimmed fragments keep their leading AND and extend
					// the existing clause.
					if (Strings.InStr(BaseQuery, "where", CompareMethod.Text) > 0) {
						return BaseQuery + " " + Strings.Trim(queryString.ToString());
					} else {
						// Trimming turns " AND Name..." into "AND Name...", and Mid from position
						// 4 drops "AND" but keeps the space, giving "BaseQuery WHERE  Name...".
						return BaseQuery + " WHERE " + Strings.Mid(Strings.Trim(queryString.ToString()), 4);
					}


				} else {
					// With no BaseQuery, only the bare condition list is returned, without any
					// WHERE keyword.
					return BaseQuery + Strings.Mid(Strings.Trim(queryString.ToString()), 4);
				}
			} else {
				// With no conditions, BaseQuery is returned unchanged, which may be null if it was
				// never set.
				return BaseQuery;
			}
		} catch (Exception ex) {
			throw ex;
		} finally {
			// Runs on every exit, so the table is disposed after each call to GetQuery, including
			// when an exception is thrown.
			mFilterDataTable.Dispose();
		}
	}

	#endregion

	/// <summary>
	/// Builds the fragment that follows the field name. The delimiter is worked out once for every
	/// case, and then only the matching operator and data-type pair assigns SQLString.
	/// </summary>
	private object BuildCondition(ComparisionOperator comparator, DataType dataType, object value1, object value2 = null, bool dateWithHash = true)
	{
		try {
			string SQLString = "";

			//Take in To Consideration the True and False flag w.r.t to Date fields
			string dtchar = GetDateDelimiter(dateWithHash);

			switch (comparator) {
				case ComparisionOperator.Equals:
					switch (dataType) {
						case DataType.StringType:
							SQLString = Text(2136) + EscapeQuotes(value1) + Text(738);
							break;
						case DataType.NumericType:
							SQLString = Text(2148) + FormatNumber(value1);
							break;
						case DataType.DateType:
							// Dates are always written month first, and the same delimiter
							// surrounds both ends of the value.
							SQLString = Text(2148) + dtchar + Strings.Format(Conversions.ToDate(value1), "MM-dd-yyyy") + dtchar + Text(780);
							break;
						case DataType.BooleanType:
							SQLString = Text(2148) + GetBooleanValue(value1);
							break;
						case DataType.TimeType:
							// Times use a 24-hour clock, e.g. 2:05 PM becomes 14:05:00.
							SQLString = Text(2148) + dtchar + Strings.Format(Conversions.ToDate(value1), "HH:mm:ss") + dtchar + Text(780);
							break;
					}
					break;
				case ComparisionOperator.NotEquals:
					switch (dataType) {
						case DataType.StringType:
							SQLString = Text(2202) + EscapeQuotes(value1) + Text(738);
							break;
						case DataType.NumericType:
							SQLString = Text(2216) + FormatNumber(value1);
							break;
						case DataType.DateType:
							SQLString = Text(2216) + dtchar + Strings.Format(Conversions.ToDate(value1), "MM-dd-yyyy") + dtchar + Text(780);
							break;
						case DataType.BooleanType:
							SQLString = Text(2216) + GetBooleanValue(value1);
							break;
						case DataType.TimeType:
							SQLString = Text(2216) + dtchar + Strings.Format(Conversions.ToDate(value1), "HH:mm:ss") + dtchar + Text(780);
							break;
					}
					break;
				case ComparisionOperator.GreaterThan:
					switch (dataType) {
						case DataType.NumericType:
							SQLString = Text(2310) + FormatNumber(value1);
							break;
						case DataType.DateType:
							SQLString = Text(2310) + dtchar + Strings.Format(Conversions.ToDate(value1), "MM-dd-yyyy") + dtchar;
							break;
						case DataType.BooleanType:
							// Boolean ordering comparisons assign nothing, so they fall through to
							// the empty-string error below.
							break;
						case DataType.TimeType:
							SQLString = Text(2310) + dtchar + Strings.Format(Conversions.ToDate(value1), "HH:mm:ss") + dtchar;
							break;
					}
					break;
				case ComparisionOperator.LesserThan:
					switch (dataType) {
						case DataType.NumericType:
							SQLString = Text(2320) + FormatNumber(value1);
							break;
						case DataType.DateType:
							SQLString = Text(2320) + dtchar + Strings.Format(Conversions.ToDate(value1), "MM-dd-yyyy") + dtchar;
							break;
						case DataType.BooleanType:
							break;
						case DataType.TimeType:
							SQLString = Text(2320) + dtchar + Strings.Format(Conversions.ToDate(value1), "HH:mm:ss") + dtchar;
							break;
					}
					break;
				case ComparisionOperator.Between:
					switch (dataType) {
						case DataType.NumericType:
							// For numbers the two bounds are joined by a literal " AND ", e.g. 5
							// and 10 become "5 AND 10" after entry 2228; date and time bounds use
							// entry 2250 instead.
							SQLString = Text(2228) + FormatNumber(value1) + " AND " + FormatNumber(value2);
							break;
						case DataType.DateType:
							SQLString = Text(2228) + dtchar + Strings.Format(Conversions.ToDate(value1), "MM-dd-yyyy") + dtchar + Text(2250) + dtchar + Strings.Format(Conversions.ToDate(value2), "MM-dd-yyyy") + dtchar + Text(780);
							break;
						case DataType.BooleanType:
							break;
						case DataType.TimeType:
							SQLString = Text(2228) + dtchar + Strings.Format(Conversions.ToDate(value1), "HH:mm:ss") + dtchar + Text(2250) + dtchar + Strings.Format(Conversions.ToDate(value2), "HH:mm:ss") + dtchar + Text(780);
							break;
					}
					break;
				case ComparisionOperator.Contains:
					if (dataType == DataType.StringType) {
						// Escaped text is framed by entry 2264 and entry 2284. Contains and
						// EndsWith share the same opening entry and differ only in the closing
						// entry.
						SQLString = Text(2264) + EscapeQuotes(value1) + Text(2284);
					}
					break;
				case ComparisionOperator.BeginsWith:
					if (dataType == DataType.StringType) {
						SQLString = Text(2292) + EscapeQuotes(value1) + Text(2284);
					}
					break;
				case ComparisionOperator.EndsWith:
					if (dataType == DataType.StringType) {
						SQLString = Text(2264) + EscapeQuotes(value1) + Text(738);
					}
					break;
				case ComparisionOperator.GreaterThanEquals:
					switch (dataType) {
						case DataType.NumericType:
							SQLString = Text(2330) + FormatNumber(value1);
							break;
						case DataType.DateType:
							SQLString = Text(2330) + dtchar + Strings.Format(Conversions.ToDate(value1), "MM-dd-yyyy") + dtchar;
							break;
						case DataType.BooleanType:
							break;
						case DataType.TimeType:
							SQLString = Text(2330) + dtchar + Strings.Format(Conversions.ToDate(value1), "HH:mm:ss") + dtchar;
							break;
					}
					break;
				case ComparisionOperator.LesserThanEquals:
					switch (dataType) {
						case DataType.NumericType:
							SQLString = Text(2342) + FormatNumber(value1);
							break;
						case DataType.DateType:
							SQLString = Text(2342) + dtchar + Strings.Format(Conversions.ToDate(value1), "MM-dd-yyyy") + dtchar;
							break;
						case DataType.BooleanType:
							break;
						case DataType.TimeType:
							SQLString = Text(2342) + dtchar + Strings.Format(Conversions.ToDate(value1), "HH:mm:ss") + dtchar;
							break;
					}
					break;
				case ComparisionOperator.DoesNotContains:
					if (dataType == DataType.StringType) {
						SQLString = Text(2354) + EscapeQuotes(value1) + Text(2284);
					}
					break;
				case ComparisionOperator.DoesNotBeginWith:
					if (dataType == DataType.StringType) {
						SQLString = Text(2382) + EscapeQuotes(value1) + Text(2284);
					}
					break;
				case ComparisionOperator.DoesNotEndWith:
					if (dataType == DataType.StringType) {
						// Mirrors EndsWith: it shares its opening entry with DoesNotContains and
						// closes with entry 738.
						SQLString = Text(2354) + EscapeQuotes(value1) + Text(738);
					}
					break;
				case ComparisionOperator.NotBetween:
					switch (dataType) {
						case DataType.NumericType:
							SQLString = Text(2408) + FormatNumber(value1) + " AND " + FormatNumber(value2);
							break;
						case DataType.DateType:
							SQLString = Text(2408) + dtchar + Strings.Format(Conversions.ToDate(value1), "MM-dd-yyyy") + dtchar + Text(2250) + dtchar + Strings.Format(Conversions.ToDate(value2), "MM-dd-yyyy") + dtchar + Text(780);
							break;
						case DataType.BooleanType:
							break;
						case DataType.TimeType:
							SQLString = Text(2408) + dtchar + Strings.Format(Conversions.ToDate(value1), "HH:mm:ss") + dtchar + Text(2250) + dtchar + Strings.Format(Conversions.ToDate(value2), "HH:mm:ss") + dtchar + Text(780);
							break;
					}
					break;
			}


			// An empty fragment means no case matched this operator and data-type pair, for
			// example GreaterThan with StringType, and that is raised as an invalid operator.
			if (SQLString == "") {
				Information.Err().Raise(-1, "ClsConditionBuilder", "Invalid Comparision Operator");
			}

			return SQLString;
		} catch (Exception ex) {
			throw ex;
		}

	}

}
