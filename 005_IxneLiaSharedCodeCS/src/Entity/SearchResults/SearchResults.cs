/*
 * Keeps search results in insertion order under a cap, evicting the oldest on overflow, and
 * removes a result by the window it belongs to.
 */
using System.Windows.Forms;
using System.Collections;

namespace IxneLia.SharedCodeCS.Entity.SearchResults
{
	/// <summary>
	/// Summary description for SearchResults.
	/// </summary>
	public class SearchResults
	{
		internal ArrayList searchResults = new ArrayList();
		private int maxResults = 3;
	    public int MaxResults
		{
			get {return maxResults;} 
			set {maxResults = value;} 
		}
	
		public SearchResult Add(SearchResult searchResult)
		{
			SearchResult removedResult = null;

			// With the cap at 3 and entries A, B, C, adding D evicts and returns A. Only one entry
			// goes per call, so lowering MaxResults below the current count does not shrink the
			// list at once.
			if (searchResults.Count >= MaxResults)
			{
				removedResult = (SearchResult) searchResults[0];
				searchResults.RemoveAt(0);
			}
             
			searchResults.Add(searchResult);

			return removedResult;
		}

		public SearchResult Remove(Form form)
		{
			SearchResult foundResult = null;
            
			// Matches the Form by reference and removes only the first match; returns null if none
			// matches.
			foreach (SearchResult searchResult in searchResults)
			{
				if (searchResult.form == form)
				{
					foundResult = searchResult;
					break;
				}
			}

			if (foundResult != null) searchResults.Remove(foundResult);
            
			return foundResult;
		}
	}
}
