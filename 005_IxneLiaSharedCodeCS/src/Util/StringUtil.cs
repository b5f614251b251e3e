using System;
using System.Globalization;

namespace IxneLia.SharedCodeCS.Util
{
    public class StringUtil
    {
        /// <summary>
        ///     Strips default port off a url
        /// </summary>
        /// <param name="url">url to be processed</param>
        /// <returns>the processed url</returns>
        private static string StripDefaultPort(string url)
        {
            var output = url;

            int indexOf = url.IndexOf(":80");

            if (url.StartsWith("http:") && indexOf != -1 && !IsDigitAt(url, indexOf + 3))
            {
                output = url.Substring(0, indexOf) + url.Substring(indexOf + 3);
            }

            // Searches the original url, not output, because at most one scheme can match.
            indexOf = url.IndexOf(":443");

            if (url.StartsWith("https:") && indexOf != -1 && !IsDigitAt(url, indexOf + 4))
            {
                output = url.Substring(0, indexOf) + url.Substring(indexOf + 4);
            }

            return output;
        }

        private static bool IsDigitAt(string url, int index)
        {
            return index < url.Length && Char.IsDigit(url[index]);
        }

        /// <summary>
        ///     Checks to see if two URL's are equivalent, accounts for
        ///     default port
        /// </summary>
        /// <param name="url1">string url containing the first URL</param>
        /// <param name="url2">string url containing the second URL</param>
        /// <returns>true if equivalent</returns>
        public static bool AreUrlsEquivalent(string url1, string url2)
        {
            url1 = url1 == null ? "" : url1;
            url2 = url2 == null ? "" : url2;

            // Null counts as "". The comparison is ordinal and case-sensitive.
            return StripDefaultPort(url1).Equals(StripDefaultPort(url2));
        }

        public static bool IsNumeric(object Expression)
        {
            double result;
            // Invariant culture with NumberStyles.Any, so "1,000.5" counts as numeric. Null
            // becomes "" and gives false.
            return Double.TryParse(Convert.ToString(Expression), NumberStyles.Any, NumberFormatInfo.InvariantInfo, out result);
        }    
    }
}
