using System;
using System.Collections;
using System.Globalization;

namespace IxneLia.SharedCodeCS.Util {
	/// <summary>
	/// Summary description for DateUtil.
	/// </summary>
	public class DateUtil {
    public static DateTime ParseOracleDateOnly(string date) {
      if (date == null || date.Length == 0) {
        throw new ApplicationException("The method requires that the date field not be null or empty");
      }

      // Parsing, formatting as a short date and parsing again drops the time of day. "3/5/2004
      // 14:30" becomes 3/5/2004 at midnight. Both steps use the current culture.
      date = DateTime.Parse(date).ToShortDateString();
      DateTime dt = DateTime.Parse(date);
      return dt;
    }    

    public static DateTime ParseOracleDate(string date) {
      if (date == null || date.Length == 0) {
        throw new ApplicationException("The method requires that the date field not be null or empty");
      }

      // Uses the current culture. A malformed string throws FormatException.
      return DateTime.Parse(date);
    }

    public static string MakeShortOracleDateString(DateTime dt) {
      // Invariant "d" gives MM/dd/yyyy, for example "03/05/2004", on every machine.
      return dt.ToString("d", DateTimeFormatInfo.InvariantInfo);
    }

    public static string MakeOracleDateString(DateTime dt) {
      // Invariant "G" gives "03/05/2004 14:30:00".
      return dt.ToString("G", DateTimeFormatInfo.InvariantInfo);
    }
    
    /// <summary>
    /// Gets the most recent DateTime object from a collection of DateTime objects.
    /// </summary>
    /// <param name="datetimes">Collection of DateTimes in ArrayList format.</param>
    /// <returns>The most recent (latest) DateTime in the datetimes parameter.</returns>
    public static DateTime MostRecent(ArrayList datetimes) {
      if(datetimes == null)
        throw new ApplicationException("List of DateTimes must not be null.");
      if(datetimes.Count == 0)
        throw new ApplicationException("List of DateTimes must have a length of at least 1.");
      
      // DateTime.MinValue marks "no value yet", so the first element always becomes the starting
      // point.
      DateTime latestDate = DateTime.MinValue;
      // Each element is cast to DateTime. Anything else in the list throws InvalidCastException.
      foreach(DateTime dt in datetimes) {
        if(latestDate.Equals(DateTime.MinValue)) {
          latestDate = dt;
        } else {
          if(dt.CompareTo(latestDate) > 0)
            latestDate = dt;
        }
      }

      return latestDate;
    }

    /// <summary>
    /// Gets the least recent DateTime object from a collection of DateTime objects.
    /// </summary>
    /// <param name="datetimes">Collection of DateTimes in ArrayList format.</param>
    /// <returns>The least recent (most old) DateTime in the datetimes parameter.</returns>
    public static DateTime LeastRecent(ArrayList datetimes) {
      if(datetimes == null)
        throw new ApplicationException("List of DateTimes must not be null.");
      if(datetimes.Count == 0)
        throw new ApplicationException("List of DateTimes must have a length of at least 1.");
      
      // Same MinValue marker as in MostRecent.
      DateTime earliestDate = DateTime.MinValue;
      foreach(DateTime dt in datetimes) {
        if(earliestDate.Equals(DateTime.MinValue)) {
          earliestDate = dt;
        } else {
          if(dt.CompareTo(earliestDate) < 0)
            earliestDate = dt;
        }
      }

      return earliestDate;
    }
  }
}
