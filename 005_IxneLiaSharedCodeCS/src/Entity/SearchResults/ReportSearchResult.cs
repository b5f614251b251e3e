/*
 * Pairs a report search's criteria with the Form that shows its results, so SearchResults.Remove
 * can find it by that window.
 */
using System.Windows.Forms;

namespace IxneLia.SharedCodeCS.Entity.SearchResults
{
	/// <summary>
	/// Summary description for ReportSearchResult.
	/// </summary>
	public class ReportSearchResult : SearchResult
	{
		private ReportSearchCriteria searchCriteria;
		
		public ReportSearchResult(ReportSearchCriteria searchCriteria, Form form)
		{
			this.searchCriteria = searchCriteria;
			this.form = form;
		}
	}
}
