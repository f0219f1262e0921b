using System;
using System.Text.RegularExpressions;
using System.Windows;
using Microsoft.VisualBasic;

public class ClsValidation
{

	/// <summary>
	/// The address is split once at its first "@"; it needs a "." and a domain with a dot after
	/// the "@". An empty string returns false.
	/// </summary>
	public static bool IsValidEmail(string email)
	{
		try
		{
			  bool blnRetVal = false;
			// lets first check if there is an "@" and "."?
			// lets split the string into two using "@" as the split point
			if (email != "")
			{
				string[] split = Regex.Split(email, "@");
				Int32 i;
				for (i = 0; i <= split.Length - 1; i++)
				{
						if (Regex.Matches(split[i], "@").Count > 1)
						{
							blnRetVal = false;
							break;
						}
						// Empty pieces, as from a leading, trailing or doubled "@", are skipped,
						// not rejected.
						if (Regex.Matches(split[i], "@").Count == 0 & split[i] != "")
						{
							string[] strsplitString = email.Split("@".ToCharArray(), 2);
							if (!(strsplitString.Length == 2 & ( Strings.InStr(Strings.Trim(email), ".", 0) > 0)))
							{
								blnRetVal = false;
								break;
							}

							// lets now split the domain to get its parts - there must be , through TYPE.PT { .COM,.NET, .PT, .CO.UK, etc }
							string[] splitDomain = strsplitString[1].Split(".".ToCharArray(), 2);
							if (splitDomain.Length == 2)
							{
								blnRetVal = true;
							}
						}
				}
			}
			return blnRetVal;
		}
		catch (Exception ex)
		{
			throw ex;
		}
	}
	/// <summary>
	/// With n "@" signs it needs at least n-1 dots.
	/// </summary>
	public static object IsVaildEmailSeperator(string email)
	{
		// check white space /separator  multiple email
		bool blnRetVal = true;
		try
		{
			int intWS = Regex.Matches(email, "@").Count;
			if (intWS >= 2)
			{
				int intPoint = intWS - 1;

				if (Regex.Matches(email, "\\.").Count < intPoint)
				{
					blnRetVal = false;
				}

			}

			return blnRetVal;
		}
		catch (Exception ex)
		{
			throw ex;
		}
	}
}
