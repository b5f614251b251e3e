/*
 * Holds two independent capped result lists, one for report searches and one for voice searches,
 * each limited to three unless its MaxResults changes.
 */
namespace IxneLia.SharedCodeCS.Entity.SearchResults
{
	/// <summary>
	/// Summary description for SearchResultManager.
	/// </summary>
	public class SearchResultManager : Manager
	{
		private SearchResults reportSearchResults = new SearchResults();
		public SearchResults ReportSearchResults
		{
			get {return reportSearchResults;}
		}

		private SearchResults voiceSearchResults = new SearchResults();
		public SearchResults VoiceSearchResults
		{
			get {return voiceSearchResults;}
		}
		
	}
}
