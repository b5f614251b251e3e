/*
 * Joins a collection into one delimited string, and splits a delimited string into an ArrayList of
 * tokens using StringTokenizer.
 */
using System;
using System.Collections;

namespace IxneLia.SharedCodeCS.Util {
  /// <summary>
  /// Summary description for CollectionUtil.
  /// </summary>
  public class CollectionUtil {

    public static string GetDelimitedString(ICollection c, string delimiter) {
      string returnStr = "";
      IEnumerator e = c.GetEnumerator();
      while (e.MoveNext()) {
        object o = e.Current;
        returnStr = returnStr + o.ToString() + delimiter;
      }
      // Each item gets a trailing delimiter, and the last one is cut off here. For example, {1, 2}
      // with ", " builds "1, 2, " and returns "1, 2". An empty collection returns "".
      if (returnStr.Length > 0) {
        returnStr = returnStr.Substring(0, returnStr.Length - delimiter.Length);
      }
      return returnStr;
    }

    public static ArrayList GetArrayListOfStrings(string delimitedString, string delimiter) {
      StringTokenizer st = new StringTokenizer(delimitedString, delimiter);
      ArrayList x = new ArrayList();
      String t = null;
      while ((t = st.NextToken()) != null) {
        x.Add(t);
      }
      return x;
    }
  }
}
