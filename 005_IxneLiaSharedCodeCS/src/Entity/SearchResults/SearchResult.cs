using System.Windows.Forms;

namespace IxneLia.SharedCodeCS.Entity.SearchResults
{
	/// <summary>
	/// Summary description for SearchResult.
	/// </summary>
	public class SearchResult
	{
		/// <summary>
		/// This form is the key that SearchResults.Remove matches on, by reference.
		/// </summary>
		public Form form;
	}
}
