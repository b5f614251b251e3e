/*
 * Checks capped adding and remove-by-form in SearchResults, with SetUp giving each test a fresh
 * instance.
 */
using System;
using System.Windows.Forms;
using NUnit.Framework;

namespace IxneLia.SharedCodeCS.Entity.SearchResults.Tests
{
	[TestFixture]
	public class SearchResultsTest
	{
		private SearchResults searchResults;
		
		[Test]
		public void searchResultsAdd()
		{
			VoiceSearchResult voiceSearchResult = new VoiceSearchResult(new VoiceSearchCriteria(), new Form());
			SearchResult removedResult = searchResults.Add(voiceSearchResult);
			Assert.IsNull(removedResult);
			Assert.AreEqual(1, searchResults.searchResults.Count);
			
			removedResult = searchResults.Add(voiceSearchResult);
			Assert.IsNull(removedResult);
			Assert.AreEqual(2, searchResults.searchResults.Count);

			removedResult = searchResults.Add(voiceSearchResult);
			Assert.IsNull(removedResult);
			Assert.AreEqual(3, searchResults.searchResults.Count);

			// The fourth add exceeds the default cap of 3, so the oldest entry is returned and the
			// count stays at 3. The same object is added every time, which the list accepts.
			removedResult = searchResults.Add(voiceSearchResult);
			Assert.IsNotNull(removedResult);
			Assert.AreEqual(3, searchResults.searchResults.Count);
		}
		
		[Test]
		public void searchResultsRemove()
		{
			Form form = new Form();
			VoiceSearchResult voiceSearchResult = new VoiceSearchResult(new VoiceSearchCriteria(), form);
			
			SearchResult removedEntry = searchResults.Add(voiceSearchResult);
			Assert.IsNull(removedEntry);
			Assert.AreEqual(1, searchResults.searchResults.Count);
			
			// The entry is found through the Form passed to its constructor, not through the
			// result object.
			SearchResult removedResult = searchResults.Remove(form);
			Assert.IsNotNull(removedResult);
			Assert.AreEqual(0, searchResults.searchResults.Count);
		}
		
		[SetUp]
		public void SetUp() 
		{
			searchResults = new SearchResults();
		}
	}
}
