namespace IxneLia.SharedCodeCS.Util {
	/// <summary>
	/// Summary description for BooleanUtil.
	/// </summary>
	public class BooleanUtil {
		public BooleanUtil() {
		}

		/// <summary>
		/// Always returns English text, whatever the current culture.
		/// </summary>
		public static string ToYesNo(bool boolean) {
			if (boolean) {
				return "Yes";
			} else {
				return "No";
			}
		}
	}
}
