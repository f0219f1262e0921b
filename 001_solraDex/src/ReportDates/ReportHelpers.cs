/*
 * Static module holding shared report state, plus helpers that run company-scoped SQL through
 * clsDataStore.Access, build a random token, and compute date ranges into ref parameters. Each SQL
 * string is built by concatenating AppConfig.SessionHolder.CompanyId. The date methods all start
 * from today's date at midnight. Every method except CreateRandomToken catches any exception,
 * shows its message in a critical message box, and returns normally. On failure the ref outputs
 * keep whatever the caller passed in.
 */
using System;
using System.Security.Cryptography;
using System.Text;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ReportDates
{
	[StandardModule]
	internal sealed class ReportHelpers
	{
		/// <summary>
		/// Title shown on every error message box raised by this module.
		/// </summary>
		private const string MessageCaption = "ObraRa";

		public static long recordCount;

		public static string lastReportName;

		public static long selectedId;

		public static object cachedResult;

		public static long processedCount;

		public static long elapsedTicks;

		public static bool isReportRunning;

		public static int PageSize = 50;

		public static int RetryCount = 5;

		public static bool ShowDialogs = true;

		public static bool isDebugMode;

		public static string defaultTitle;

		public static string defaultFormat;

		public static long TimeOffset = 0L;

		private static string statusText;

		/// <summary>
		/// Plain pass-through to statusText, with no validation or change notification.
		/// </summary>
		public static string StatusText
		{
			get
			{
				return statusText;
			}
			set
			{
				statusText = value;
			}
		}

		/// <summary>
		/// The UPDATE has no WHERE clause, so every row of the table named by
		/// AppShell.AppStartup2.LicenseServer gets Active set to the current company id.
		/// </summary>
		public static void ApplyUpdate()
		{
			try
			{
				clsDataStore.Access.UpdateStatement("update " + AppShell.AppStartup2.LicenseServer + " set Active = " + Conversions.ToString(AppConfig.SessionHolder.CompanyId));
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				Interaction.MsgBox(ex.Message, MsgBoxStyle.Critical, MessageCaption);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Unlike the other helpers, a failure here is rethrown to the caller rather than shown in
		/// a message box.
		/// </summary>
		public static string CreateRandomToken()
		{
			string RandomString = "";
			try
			{
				RandomString = _RandomString(10L);
				return RandomString;
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				throw ex;
			}
		}

		/// <summary>
		/// Appends an underscore and the row id to each box type prefix for the current company,
		/// treating a null prefix as empty. For example, a null prefix on id 7 becomes "_7", and
		/// "BX" becomes "BX_7".
		/// </summary>
		public static void UpdateStoredValue()
		{
			try
			{
				clsDataStore.Access.UpdateStatement("update tblIMS_BoxTypes set prefix = IsNull(prefix, '') + '_' + cast(id as varchar(100)) where CompanyId = " + Conversions.ToString(AppConfig.SessionHolder.CompanyId));
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				Interaction.MsgBox(ex.Message, MsgBoxStyle.Critical, MessageCaption);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Returns the largest id for the current company as a string. If the query fails, it
		/// returns the initial empty string.
		/// </summary>
		public static object FetchSingleValue()
		{
			string MaxValue = "";
			try
			{
				MaxValue = Conversions.ToString(clsDataStore.Access.GetSingleValue("SELECT  MAX(CAST( " + ClsFieldParser.FieldIsNull("id", "") + " AS DECIMAL(10, 0))) FROM tblIMS_BoxTypes WHERE CompanyId = " + Conversions.ToString(AppConfig.SessionHolder.CompanyId)));
				return MaxValue;
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				Interaction.MsgBox(ex.Message, MsgBoxStyle.Critical, MessageCaption);
				ProjectData.ClearProjectError();
				return MaxValue;
			}
		}

		/// <summary>
		/// Builds size characters, each chosen by a fair coin flip between a digit 0-9 and an
		/// uppercase letter A-Z. That makes any one digit (1 in 20) likelier than any one letter (1
		/// in 52). The loop runs from 0 to size-1 inclusive, so size 10 gives 10 characters.
		/// </summary>
		private static string _RandomString(long size)
		{
			checked
			{
				StringBuilder strbuilder = new StringBuilder();
				using (RandomNumberGenerator random = RandomNumberGenerator.Create())
				{
					int i = 0;
					long num = size - 1L;

					for (i = 0; i <= num; i++)
					{
						if (NextRandom(random, 2) == 0)
						{
							strbuilder.Append(NextRandom(random, 10));
						}
						else
						{
							strbuilder.Append(Strings.Chr(65 + NextRandom(random, 26)));
						}
					}
				}
				// Reseeds the VB Rnd generator; the returned string does not depend on it.
				VBMath.Randomize();
				return strbuilder.ToString();
			}
		}

		/// <summary>
		/// Reads four random bytes as an unsigned integer and reduces it modulo maxExclusive,
		/// giving a value from 0 to maxExclusive-1. maxExclusive must be positive.
		/// </summary>
		private static int NextRandom(RandomNumberGenerator random, int maxExclusive)
		{
			byte[] buffer = new byte[4];
			random.GetBytes(buffer);
			return (int)(BitConverter.ToUInt32(buffer, 0) % (uint)maxExclusive);
		}

		/// <summary>
		/// Weekday with Sunday as first day returns 1-7, so subtracting 1 gives days since Sunday.
		/// On a Wednesday that is 3, so the range runs from the previous Sunday to the following
		/// Saturday.
		/// </summary>
		public static void GetCurrentWeekRange(ref DateTime dtStartDate, ref DateTime dtEndDate)
		{
			try
			{
				long WeekDay = checked(Microsoft.VisualBasic.DateAndTime.Weekday(Microsoft.VisualBasic.DateAndTime.Today, FirstDayOfWeek.Sunday) - 1);
				dtStartDate = Microsoft.VisualBasic.DateAndTime.Today.AddDays(checked(0 - WeekDay));
				dtEndDate = dtStartDate.AddDays(6.0);
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				Interaction.MsgBox(ex.Message, MsgBoxStyle.Critical, MessageCaption);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Same Sunday-to-Saturday computation, shifted back seven days to the prior week.
		/// </summary>
		public static void GetPreviousWeekRange(ref DateTime dtStartDate, ref DateTime dtEndDate)
		{
			checked
			{
				try
				{
					long WeekDay = Microsoft.VisualBasic.DateAndTime.Weekday(Microsoft.VisualBasic.DateAndTime.Today, FirstDayOfWeek.Sunday) - 1;
					dtStartDate = Microsoft.VisualBasic.DateAndTime.Today.AddDays(0 - WeekDay).AddDays(-7.0);
					dtEndDate = dtStartDate.AddDays(6.0);
				}
				catch (Exception ex)
				{
					ProjectData.SetProjectError(ex);
					Interaction.MsgBox(ex.Message, MsgBoxStyle.Critical, MessageCaption);
					ProjectData.ClearProjectError();
				}
			}
		}

		/// <summary>
		/// The start and end are parsed from "year-month-day" strings. The last day comes from
		/// DaysInMonth, so February 2024 yields 2024-2-29.
		/// </summary>
		public static void GetCurrentMonthRange(ref DateTime dtStartDate, ref DateTime dtEndDate)
		{
			try
			{
				long Month = Microsoft.VisualBasic.DateAndTime.Today.Month;
				long Year = Microsoft.VisualBasic.DateAndTime.Today.Year;
				object m = Conversions.ToString(Year) + "-" + Conversions.ToString(Month) + "-1";
				dtStartDate = Conversions.ToDate(m);
				long DaysInMonth = checked(DateTime.DaysInMonth((int)Year, (int)Month));
				m = Conversions.ToString(Year) + "-" + Conversions.ToString(Month) + "-" + Conversions.ToString(DaysInMonth);
				dtEndDate = Conversions.ToDate(m);
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				Interaction.MsgBox(ex.Message, MsgBoxStyle.Critical, MessageCaption);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// AddMonths(-1) carries January back to December of the previous year before the month and
		/// year are read.
		/// </summary>
		public static void GetPreviousMonthRange(ref DateTime dtStartDate, ref DateTime dtEndDate)
		{
			try
			{
				DateTime preMonth = Microsoft.VisualBasic.DateAndTime.Today.AddMonths(-1);
				long Month = preMonth.Month;
				long Year = preMonth.Year;
				dtStartDate = Conversions.ToDate(Conversions.ToString(Year) + "-" + Conversions.ToString(Month) + "-1");
				long DaysInMonth = checked(DateTime.DaysInMonth((int)Year, (int)Month));
				dtEndDate = Conversions.ToDate(Conversions.ToString(Year) + "-" + Conversions.ToString(Month) + "-" + Conversions.ToString(DaysInMonth));
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				Interaction.MsgBox(ex.Message, MsgBoxStyle.Critical, MessageCaption);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Covers January 1 through December 31 of the current year.
		/// </summary>
		public static void GetCurrentYearRange(ref DateTime dtStartDate, ref DateTime dtEndDate)
		{
			try
			{
				long Year = Microsoft.VisualBasic.DateAndTime.Today.Year;
				dtStartDate = Conversions.ToDate(Conversions.ToString(Year) + "-1-1");
				dtEndDate = Conversions.ToDate(Conversions.ToString(Year) + "-12-31");
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				Interaction.MsgBox(ex.Message, MsgBoxStyle.Critical, MessageCaption);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// AddYears(-1) supplies the previous year, and the range covers its January 1 through
		/// December 31.
		/// </summary>
		public static void GetPreviousYearRange(ref DateTime dtStartDate, ref DateTime dtEndDate)
		{
			try
			{
				long Year = Microsoft.VisualBasic.DateAndTime.Today.AddYears(-1).Year;
				dtStartDate = Conversions.ToDate(Conversions.ToString(Year) + "-1-1");
				dtEndDate = Conversions.ToDate(Conversions.ToString(Year) + "-12-31");
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				Interaction.MsgBox(ex.Message, MsgBoxStyle.Critical, MessageCaption);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Starts on the first day of the month three months back and ends today. For example, if
		/// today is May 20, the range is February 1 to May 20.
		/// </summary>
		public static void GetLastThreeMonthsRange(ref DateTime dtStartDate, ref DateTime dtEndDate)
		{
			try
			{
				DateTime PreMonth3 = Microsoft.VisualBasic.DateAndTime.Today.AddMonths(-3);
				long Month = PreMonth3.Month;
				long Year = PreMonth3.Year;
				dtStartDate = Conversions.ToDate(Conversions.ToString(Year) + "-" + Conversions.ToString(Month) + "-1");
				dtEndDate = Microsoft.VisualBasic.DateAndTime.Today;
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				Interaction.MsgBox(ex.Message, MsgBoxStyle.Critical, MessageCaption);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Same as the three-month range but six months back, so May 20 gives November 1 of the
		/// previous year through May 20.
		/// </summary>
		public static void GetLastSixMonthsRange(ref DateTime dtStartDate, ref DateTime dtEndDate)
		{
			try
			{
				DateTime PreMonth6 = Microsoft.VisualBasic.DateAndTime.Today.AddMonths(-6);
				long Month = PreMonth6.Month;
				long Year = PreMonth6.Year;
				dtStartDate = Conversions.ToDate(Conversions.ToString(Year) + "-" + Conversions.ToString(Month) + "-1");
				dtEndDate = Microsoft.VisualBasic.DateAndTime.Today;
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				Interaction.MsgBox(ex.Message, MsgBoxStyle.Critical, MessageCaption);
				ProjectData.ClearProjectError();
			}
		}
	}
}
