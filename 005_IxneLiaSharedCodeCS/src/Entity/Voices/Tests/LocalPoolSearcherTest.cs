/*
 * Exercises LocalPoolSearcher.SearchVoices against an in-memory pool of SuperVoice entries keyed
 * by voice id. It checks both which criteria combinations are rejected and which voices each
 * accepted search returns. Each test fills the VoiceSearchCriteria and LocalPoolSearcher that
 * SetUp rebuilds, assigns VoicePool, then calls SearchVoices once or more. Rejections are expected
 * as ApplicationException through the ExpectedException attribute, so any earlier exception of
 * that type would also let a test pass. Positive tests add their own voices and assert both
 * membership and exact count, so the count shows which voices the filters drop.
 */
using System;

using IxneLia.SharedCodeCS.Entity.Downloads.Tests;
using IxneLia.SharedCodeCS.Util;

using NUnit.Framework;

namespace IxneLia.SharedCodeCS.Entity.Voices.Tests
{
	/// <summary>
	/// Inherits the mock download batch fixture, whose PrimaryMockDownloadBatch.ModifiedVoices
	/// serves as the default pool in most tests.
	/// </summary>
	[TestFixture]
	public class LocalPoolSearcherTest : MockDownloadBatchTest
	{
		/// <summary>
		/// Criteria under test; recreated in SetUp so settings from one test never carry into the
		/// next.
		/// </summary>
		private VoiceSearchCriteria vsc;	
		/// <summary>
		/// Searcher under test, also rebuilt for each test with no pool assigned.
		/// </summary>
		private LocalPoolSearcher lps; 		
	
		/// <summary>
		/// No VoicePool is assigned, so the search must fail before the still-empty criteria
		/// matter.
		/// </summary>
		[Test(),ExpectedException(typeof(ApplicationException))]
		public void voicePoolNotSet()
		{
			KeyedList results = lps.SearchVoices(vsc);
		}

		/// <summary>
		/// A pool is present but the criteria are left at their defaults, which must be rejected.
		/// </summary>
		[Test(),ExpectedException(typeof(ApplicationException))]
		public void noValidCriteriaSet()
		{
			lps.VoicePool = PrimaryMockDownloadBatch.ModifiedVoices;
			KeyedList results = lps.SearchVoices(vsc);
		}

		/// <summary>
		/// Asking for completed voices is rejected even with a pool set.
		/// </summary>
		[Test(),ExpectedException(typeof(ApplicationException))]
		public void completedSearch()
		{
			lps.VoicePool = PrimaryMockDownloadBatch.ModifiedVoices;
			vsc.searchCompleted = true;
			KeyedList results = lps.SearchVoices(vsc);
		}

		/// <summary>
		/// Only the start of the received-date range is given; a range without an end must be
		/// rejected.
		/// </summary>
		[Test(),ExpectedException(typeof(ApplicationException))]
		public void receivedDateMissing()
		{
			lps.VoicePool = PrimaryMockDownloadBatch.ModifiedVoices;			
			vsc.receivedDateFrom = DateUtil.MakeOracleDateString(new DateTime(2001,1,1));
			KeyedList results = lps.SearchVoices(vsc);
		}

		/// <summary>
		/// Voice id and external voice id together are an invalid mix, as is either of them
		/// combined with received dates in the next two tests.
		/// </summary>
		[Test(),ExpectedException(typeof(ApplicationException))]
		public void invalidSearch_voiceIdSearch_ExtVoiceId()
		{
			lps.VoicePool = PrimaryMockDownloadBatch.ModifiedVoices;
			
			vsc.voiceId = "123321";
			vsc.externalVoiceId = "11111";

			KeyedList results = lps.SearchVoices(vsc);
		}
		
		/// <summary>
		/// A direct voice id lookup cannot be combined with a received-date window.
		/// </summary>
		[Test(),ExpectedException(typeof(ApplicationException))]
		public void invalidSearch_voiceIdSearch_ReceivedDates()
		{
			lps.VoicePool = PrimaryMockDownloadBatch.ModifiedVoices;
			
			vsc.voiceId = "123321";
			vsc.receivedDateFrom = DateUtil.MakeOracleDateString(new DateTime(2001,1,1));
			vsc.receivedDateTo = DateUtil.MakeOracleDateString(new DateTime(2006,1,1));

			KeyedList results = lps.SearchVoices(vsc);
		}

		[Test(),ExpectedException(typeof(ApplicationException))]
		public void invalidSearch_extVoiceIdSearch_ReceivedDates()
		{
			lps.VoicePool = PrimaryMockDownloadBatch.ModifiedVoices;
			
			vsc.externalVoiceId = "11111";
			vsc.receivedDateFrom = DateUtil.MakeOracleDateString(new DateTime(2001,1,1));
			vsc.receivedDateTo = DateUtil.MakeOracleDateString(new DateTime(2006,1,1));

			KeyedList results = lps.SearchVoices(vsc);
		}

		/// <summary>
		/// Adds one voice with a distinct id; the exact count of 1 shows the voice id lookup
		/// returns only that voice and none of the mock batch voices.
		/// </summary>
		[Test()]
		public void voiceIdSearch()
		{					
			Voice voice1 = new Voice();

			voice1.voiceId = "123321";

			SuperVoice sv1 = new SuperVoice(voice1);

			lps.VoicePool = PrimaryMockDownloadBatch.ModifiedVoices;
			lps.VoicePool.Add(sv1.VoiceId,sv1);

			vsc.voiceId = voice1.voiceId;

			KeyedList results = lps.SearchVoices(vsc);

			Assert.IsTrue(results.Contains(sv1.VoiceId));
			Assert.AreEqual(1,results.Count);
		}

		/// <summary>
		/// The external id criterion is compared with each voice's extJobId: both voices sharing it
		/// are returned, and the count of 2 shows no mock voice carries that value.
		/// </summary>
		[Test()]
		public void extVoiceIdSearch()
		{					
			lps.VoicePool = PrimaryMockDownloadBatch.ModifiedVoices;

			Voice voice1 = new Voice();
			Voice voice2 = new Voice();

			voice1.voiceId = "123321";
			voice1.extJobId = "55555";
			voice2.voiceId = "123322";
			voice2.extJobId = "55555";

			SuperVoice sv1 = new SuperVoice(voice1);
			SuperVoice sv2 = new SuperVoice(voice2);

			lps.VoicePool.Add(sv1.VoiceId,sv1);
			lps.VoicePool.Add(sv2.VoiceId,sv2);

			vsc.externalVoiceId = "55555";

			KeyedList results = lps.SearchVoices(vsc);

			Assert.IsTrue(results.Contains("123321"));	
			Assert.IsTrue(results.Contains("123322"));
			Assert.AreEqual(2,results.Count);				
		}

		/// <summary>
		/// A received-date range spanning several years is expected to be rejected, as the test
		/// name says, for exceeding 30 days.
		/// </summary>
		[Test(),ExpectedException(typeof(ApplicationException))]
		public void receivedDateSearch_30PlusDaySpan()
		{
			lps.VoicePool = PrimaryMockDownloadBatch.ModifiedVoices;

			vsc.receivedDateFrom = DateUtil.MakeOracleDateString(new DateTime(2001,1,1));
			vsc.receivedDateTo = DateUtil.MakeOracleDateString(new DateTime(2006,1,1));

			KeyedList results = lps.SearchVoices(vsc);
		}

		/// <summary>
		/// With a valid received-date range, giving only the start of the external creation range
		/// must fail, mirroring receivedDateMissing.
		/// </summary>
		[Test(),ExpectedException(typeof(ApplicationException))]
		public void receivedDateSearch_ExtCreationDateMissing()
		{
			lps.VoicePool = PrimaryMockDownloadBatch.ModifiedVoices;

			vsc.receivedDateFrom = DateUtil.MakeOracleDateString(new DateTime(2005,6,1));
			vsc.receivedDateTo = DateUtil.MakeOracleDateString(new DateTime(2005,6,30));		
			vsc.externalCreationDateFrom = vsc.receivedDateFrom;

			KeyedList results = lps.SearchVoices(vsc);
		}

		/// <summary>
		/// Dates alone are not enough: without any status flag such as searchAvailable the search
		/// is rejected.
		/// </summary>
		[Test(),ExpectedException(typeof(ApplicationException))]
		public void receivedDateSearch_StatusMissing()
		{
			lps.VoicePool = PrimaryMockDownloadBatch.ModifiedVoices;
			vsc.receivedDateFrom = DateUtil.MakeOracleDateString(new DateTime(2005,6,1));
			vsc.receivedDateTo = DateUtil.MakeOracleDateString(new DateTime(2005,6,30));
			
			KeyedList results = lps.SearchVoices(vsc);
		}

		/// <summary>
		/// A status flag with no priority flag is still rejected, so a date search needs both a
		/// status and a priority flag.
		/// </summary>
		[Test(),ExpectedException(typeof(ApplicationException))]
		public void receivedDateSearch_PriorityMissing()
		{
			lps.VoicePool = PrimaryMockDownloadBatch.ModifiedVoices;
			vsc.receivedDateFrom = DateUtil.MakeOracleDateString(new DateTime(2005,6,1));
			vsc.receivedDateTo = DateUtil.MakeOracleDateString(new DateTime(2005,6,30));
			vsc.searchAvailable = true;
			
			KeyedList results = lps.SearchVoices(vsc);
		}

		/// <summary>
		/// Builds a fresh pool and narrows one reused criteria object step by step; every filter
		/// set earlier stays in force for later searches, so each stage's count of 1 shows the
		/// earlier matches dropping out.
		/// </summary>
		[Test()]
		public void receivedDateSearch_DatesOnly()
		{
			// A new empty pool keeps the mock batch voices out of the date-window results.
			lps.VoicePool = new KeyedList();
					
			Voice voice1 = new Voice();

			voice1.voiceId = "123321";
			voice1.creationDate = DateUtil.MakeOracleDateString(new DateTime(2005,7,15));
			voice1.priority = "0";
			voice1.status = 1;

			SuperVoice sv1 = new SuperVoice(voice1);

			
			Voice voice2 = new Voice();

			voice2.voiceId = "123322";
			voice2.creationDate = DateUtil.MakeOracleDateString(new DateTime(2005,6,15));
			voice2.priority = "0";
			voice2.status = 1;

			SuperVoice sv2 = new SuperVoice(voice2);
			
			Voice voice3 = new Voice();

			voice3.voiceId = "123323";
			voice3.creationDate = DateUtil.MakeOracleDateString(new DateTime(2005,5,15));
			voice3.priority = "0";
			voice3.status = 1;

			SuperVoice sv3 = new SuperVoice(voice3);

			lps.VoicePool.Add(sv1.VoiceId,sv1);
			lps.VoicePool.Add(sv2.VoiceId,sv2);
			lps.VoicePool.Add(sv3.VoiceId,sv3);

			// The window covers one month; of the three voices created mid-month in the month
			// before, that month and the month after, only the middle one (123322) should match.
			vsc.receivedDateFrom = DateUtil.MakeOracleDateString(new DateTime(2005,6,1));
			vsc.receivedDateTo = DateUtil.MakeOracleDateString(new DateTime(2005,6,30));
			// Status 1 voices pass with searchAvailable, and priority "0" passes with the high and
			// normal priority flags both set.
			vsc.searchAvailable = true;
			vsc.searchHighPriority = true;
			vsc.searchNormalPriority = true;
			
			KeyedList results = lps.SearchVoices(vsc);

			Assert.IsTrue(results.Contains("123322"));
			Assert.AreEqual(1,results.Count);

			// Voice 2 with external creation date
			Voice voice4 = new Voice();

			voice4.voiceId = "123324";
			voice4.creationDate = DateUtil.MakeOracleDateString(new DateTime(2005,6,15));
			voice4.priority = "0";
			voice4.status = 1;
			voice4.extCreationDate = voice4.creationDate;

			SuperVoice sv4 = new SuperVoice(voice4);
			lps.VoicePool.Add(sv4.VoiceId,sv4);
			// Setting the external creation range excludes 123322, which has no extCreationDate,
			// leaving only 123324.
			vsc.externalCreationDateFrom = vsc.receivedDateFrom;
			vsc.externalCreationDateTo = vsc.receivedDateTo;

			results = lps.SearchVoices(vsc);

			Assert.IsTrue(results.Contains("123324"));
			Assert.AreEqual(1,results.Count);

			// Voice 3 with MRN
			Voice voice5 = new Voice();

			voice5.voiceId = "123325";
			voice5.creationDate = DateUtil.MakeOracleDateString(new DateTime(2005,6,15));
			voice5.priority = "0";
			voice5.status = 5;
			voice5.mrn = "1111";
			voice5.extCreationDate = voice5.creationDate;

			SuperVoice sv5 = new SuperVoice(voice5);
			lps.VoicePool.Add(sv5.VoiceId,sv5);
			vsc.externalCreationDateFrom = vsc.receivedDateFrom;
			vsc.externalCreationDateTo = vsc.receivedDateTo;
			// The status 5 voice is caught by searchInProgress; the mrn criterion "11" matches mrn
			// "1111", so mrn matching is partial, and 123324, which has no mrn, drops out.
			vsc.searchInProgress = true;
			vsc.mrn = "11";

			results = lps.SearchVoices(vsc);

			Assert.IsTrue(results.Contains("123325"));
			Assert.AreEqual(1,results.Count);

			// Voice 4 with physican search
			Voice voice6 = new Voice();

			voice6.voiceId = "123326";
			voice6.creationDate = DateUtil.MakeOracleDateString(new DateTime(2005,6,15));
			voice6.priority = "0";
			voice6.status = 5;
			voice6.mrn = "1111";
			voice6.dictatingPhysician = new Physician();
			voice6.dictatingPhysician.lastName = "Garcia";
			voice6.extCreationDate = voice6.creationDate;

			SuperVoice sv6 = new SuperVoice(voice6);
			lps.VoicePool.Add(sv6.VoiceId,sv6);
			
			// A partial physician last name matches 123326, while 123325 has no dictating
			// physician and drops out.
			vsc.physicianLastName = "Gar";

			results = lps.SearchVoices(vsc);

			Assert.IsTrue(results.Contains("123326"));
			Assert.AreEqual(1,results.Count);

			// Voice 5 with transaccount search
			Voice voice7 = new Voice();

			voice7.voiceId = "123327";
			voice7.creationDate = DateUtil.MakeOracleDateString(new DateTime(2005,6,15));
			voice7.priority = "0";
			voice7.status = 5;
			voice7.mrn = "1111";
			voice7.dictatingPhysician = new Physician();
			voice7.dictatingPhysician.lastName = "Garcia";
			voice7.extCreationDate = voice7.creationDate;
			voice7.transAccount = "aamt";
			voice7.transcriptionist = new Transcriptionist();
			voice7.transcriptionist.lastName = "Kellerby";
			voice7.worktype = new VoiceWorktype();
			voice7.worktype.id = "77";
			voice7.noteCount = 2;

			SuperVoice sv7 = new SuperVoice(voice7);
			lps.VoicePool.Add(sv7.VoiceId,sv7);
			
			// Requiring notes and a trans account leaves only 123327, the one voice given both.
			vsc.findJobsWithNotes = true;
			vsc.transAccount = "aamt";

			results = lps.SearchVoices(vsc);

			Assert.IsTrue(results.Contains("123327"));
			Assert.AreEqual(1,results.Count);

			// A partial transcriptionist name and then a worktype id are added; the same single
			// voice must still match after each.
			vsc.transcriptionistLastName = "Kel";

			results = lps.SearchVoices(vsc);

			Assert.IsTrue(results.Contains("123327"));
			Assert.AreEqual(1,results.Count);

			vsc.voiceWorktype = "77";

			results = lps.SearchVoices(vsc);

			Assert.IsTrue(results.Contains("123327"));
			Assert.AreEqual(1,results.Count);
		}

		/// <summary>
		/// Calls the base setup first so the mock download batch exists before tests read
		/// PrimaryMockDownloadBatch, then gives each test a new criteria object and searcher.
		/// </summary>
		[SetUp]
		public override void SetUp()
		{
			base.SetUp();
			vsc = new VoiceSearchCriteria();
			lps = new LocalPoolSearcher();
		}	}
}
