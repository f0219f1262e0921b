using System;
using Microsoft.VisualBasic;
using System.Management;
/// <summary>
/// Product key from a disk serial and back. Each character becomes exactly three digits, so a
/// serial of at least 11 characters is needed for every slice in getPKey to be in range.
/// </summary>
public class clsPKey
{
    public object getPKey(string hddNo)
    {
        string PKey = null;
        string tmp = null;
        PKey = "";
        tmp = "";
        long i = 0;
        for (i = 0; i <= hddNo.Length - 1; i++)
        {
            tmp = "";
            // Character codes of one or two digits are prefixed with "10" or "1" to make three
            // digits; three-digit codes stay as they are. "A" (65) becomes "165".
            tmp = Microsoft.VisualBasic.CompilerServices.Conversions.ToString(Microsoft.VisualBasic.Strings.Asc(hddNo.Substring(Convert.ToInt32(i), 1)));
            switch (tmp.Length)
            {
                case 1:
                    tmp = "10" + tmp;
                    break;
                case 2:
                    tmp = "1" + tmp;
                    break;
            }

            PKey = PKey + tmp;
        }

        // Seven groups of 3 or 5 digits from fixed offsets, joined by dashes. Only digits 0 to 32
        // are used, so characters after the eleventh do not affect the key.
        return PKey.Substring(8, 5) + "-" + PKey.Substring(28, 5) + "-" + PKey.Substring(18, 5) + "-" +  PKey.Substring(0, 3) + "-" + PKey.Substring(23, 5) + "-" +  PKey.Substring(13, 5) + "-" + PKey.Substring(3, 5);
    }
    public object GetHDDNo(string PKey)
    {
        string tmp = null;

        object Serial = null;
        // The offsets here count the dashes in the key. Reading them in this order puts the groups
        // back in digit order 0 to 32.
        tmp = PKey.Substring(18, 3) + PKey.Substring(34, 5) + PKey.Substring(0, 5) + PKey.Substring(28, 5) + PKey.Substring(12, 5) + PKey.Substring(22, 5) + PKey.Substring(6, 5);
        Serial = "";
        long i = 0;
        // Reads three digits at a time and turns each back into a character. getPKey widened the
        // printable codes 32 to 99 to 132..199, and codes from 100 ("d") stay as they are, so a
        // group above 127 loses its leading 1: "165" goes back as 65 ("A").
        for (i = 0; i <= tmp.Length - 1; i += 3)
        {
            int code = Microsoft.VisualBasic.CompilerServices.Conversions.ToInteger(tmp.Substring(Convert.ToInt32(i), 3));
            Serial = ((string)Serial + Strings.Chr(code > 127 ? code - 100 : code));
        }
        return Serial;
    }
}
