using IxneLia.SharedCodeCS.Util;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
	/// <summary>
	/// Caches the rejected reports so their fields can be accessed again.
	/// </summary>
	public class RejectedReports
	{
		/// <summary>
		/// Returns the same cached list each time, so callers' changes persist.
		/// </summary>
		public KeyedList Reports
		{
			get { return reports; }
		}
		
		private KeyedList reports = new KeyedList();
	} // class RejectedReports
}
