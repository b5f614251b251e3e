/*
 * Enables the search result manager and initializes Managers. It then adds voice and report
 * searches, each with a new blank Form, to check how many each list keeps.
 */
using System.Windows.Forms;
using NUnit.Framework;
using IxneLia.SharedCodeCS.WebService.Tests;

namespace IxneLia.SharedCodeCS.Entity.SearchResults.Tests
{
	/// <summary>Search results kept by the SearchResultManager that Managers makes.</summary>
	[TestFixture]
	public class SearchResultManagerTest : StandInServerTest
	{
		[Test]
		public void KeepsThreeSearchesOfEachKind()
		{
			Managers.SearchResultManagerEnabled = true;
			Managers.Initialize();
			SearchResults voices = Managers.SearchResultManager.VoiceSearchResults;
			SearchResults reports = Managers.SearchResultManager.ReportSearchResults;
			SearchResult firstVoices = new VoiceSearchResult(new VoiceSearchCriteria(), new Form());
			SearchResult firstReports = new ReportSearchResult(new ReportSearchCriteria(), new Form());
			Assert.IsNull(voices.Add(firstVoices));
			Assert.IsNull(reports.Add(firstReports));
			// The first add and the two in the loop each return null, which fills three places.
			// Adding a fourth returns the first result: adding 1, 2 and 3 gives null, and adding 4
			// gives back 1.
			for (int i = 0; i < 2; i++)
			{
				Assert.IsNull(voices.Add(new VoiceSearchResult(new VoiceSearchCriteria(), new Form())));
				Assert.IsNull(reports.Add(new ReportSearchResult(new ReportSearchCriteria(), new Form())));
			}
			Assert.AreSame(firstVoices, voices.Add(new VoiceSearchResult(new VoiceSearchCriteria(), new Form())));
			Assert.AreSame(firstReports, reports.Add(new ReportSearchResult(new ReportSearchCriteria(), new Form())));
		}
	}
}
