/*
 * Pairs a voice search's criteria with the Form showing its results, so SearchResults.Remove can
 * locate it by that window.
 */
using System.Windows.Forms;

namespace IxneLia.SharedCodeCS.Entity.SearchResults
{
	/// <summary>
	/// Summary description for VoiceSearchResult.
	/// </summary>
	public class VoiceSearchResult : SearchResult
	{
		private VoiceSearchCriteria searchCriteria;

		public VoiceSearchResult(VoiceSearchCriteria searchCriteria, Form form)
		{
			this.searchCriteria = searchCriteria;
			this.form = form;
		}
	}
}
