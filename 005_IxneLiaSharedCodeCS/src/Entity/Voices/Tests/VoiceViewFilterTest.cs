using System;
using System.Collections;
using IxneLia.SharedCodeCS.Entity.Physicians;
using IxneLia.SharedCodeCS.Entity.TransAccounts;
using IxneLia.SharedCodeCS.Entity.Transcriptionists;
using IxneLia.SharedCodeCS.Entity.Downloads.Tests;
using IxneLia.SharedCodeCS.Entity.Voices;
using IxneLia.SharedCodeCS.Entity.VoiceWorktypes;
using IxneLia.SharedCodeCS.Util;

namespace IxneLia.SharedCodeCS.Entity.Voices.Tests
{
	using NUnit.Framework;

	/// <summary>
	/// Fixture for VoiceViewFilter matching, cloning and CreateInstance. SetUp gives a new empty
	/// voice and filter to each test.
	/// </summary>
	[TestFixture]
	public class VoiceViewFilterTest : MockDownloadBatchTest
	{
		private Voice v = null;
		private SuperVoice sv = null;
		private VoiceViewFilter vvf = null;
		/// <summary>
		/// These status codes are assumed to line up with SuperVoice.Statuses.Available and with a
		/// status that is not Available. The status tests depend on that.
		/// </summary>
		private int statusAvailable = 1;
		private int statusInProgress = 5;
		private Hashtable voiceWorktypes = null;

		/*
		 * IsMatch
		 *
		 * The VoiceViewFilter.IsMatch method matches a SuperVoice to the filter
		 * criteria defined in VoiceViewFilter.  The test cases are:
		 *   1. Init the filter and call IsMatch, should respond with true
		 *   2. Set Voice status to filter status
		 *   3. Match on the Voice transcription account
		 *   4. Match on the Voice transcriptionist
		 *   5. Match on the Voice dictating physician
		 *   6. Match on the Voice worktype
		 *   7. Match on Voice status, transcription account,
		 *   8. Bad Match on Voice status
		 *   9. Bad Match on Voice transcription account
		 *  10. Bad Match on Voice transcriptionist
		 *  11. Bad Match on Voice dictating physician
		 *  12  Bad Match on Voice worktype
		 */
		[Test]
		public void IsMatch_EmptyFilter()
		{
			VoiceViewFilter vvf = new VoiceViewFilter();
			// A filter with no criteria must match any voice, even one whose fields are all unset.
			Assert.IsTrue(vvf.IsMatch(sv));
		}

		[Test]
		public void IsMatch_StatusFilter()
		{
			sv.Voice.status			= statusAvailable;
			// Each filter list is keyed by the value being matched, such as an id or account name.
			// The second argument is only a display label.
			vvf.StatusFilter.Add(SuperVoice.Statuses.Available, "Available");
			Assert.IsTrue(vvf.IsMatch(sv));
			sv.Voice.status			= statusInProgress;
			Assert.IsFalse(vvf.IsMatch(sv));
		}

		[Test]
		public void IsMatch_AccountFilter()
		{
			sv.Voice.transAccount	= "aamt";
			vvf.AccountFilter.Add("aamt", "aamt");
			Assert.IsTrue (vvf.IsMatch(sv));
			sv.Voice.transAccount	= "demo";
			Assert.IsFalse(vvf.IsMatch(sv));
		}

		[Test]
		public void IsMatch_MTFilter()
		{
			sv.Voice.transcriptionist    = new Transcriptionist();
			sv.Voice.transcriptionist.id = "2307";
			vvf.MTFilter.Add("2307", "TranscriptionistTest");
			Assert.IsTrue (vvf.IsMatch(sv));
			sv.Voice.transcriptionist.id = "2319";
			Assert.IsFalse(vvf.IsMatch(sv));
		}

		[Test]
		public void IsMatch_MDFilter()
		{
			sv.Voice.dictatingPhysician    = new Physician();
			sv.Voice.dictatingPhysician.id = "1";
			vvf.MDFilter.Add("1", "Ellery");
			Assert.IsTrue (vvf.IsMatch(sv));
			sv.Voice.dictatingPhysician.id = "2";
			Assert.IsFalse(vvf.IsMatch(sv));
		}

		[Test]
		public void IsMatch_WTFilter()
		{
			sv.Voice.worktype    = new VoiceWorktype();
			sv.Voice.worktype.id = "21";
			vvf.WTFilter.Add("21", "TestWorktype");
			Assert.IsTrue (vvf.IsMatch(sv));
			sv.Voice.worktype.id = "22";
			Assert.IsFalse(vvf.IsMatch(sv));
		}

		[Test]
		public void IsMatch_AllFilters()
		{
			sv.Voice.status						= statusAvailable;
			sv.Voice.transAccount				= "aamt";
			sv.Voice.transcriptionist			= new Transcriptionist();
			sv.Voice.transcriptionist.id		= "2307";
			sv.Voice.dictatingPhysician			= new Physician();
			sv.Voice.dictatingPhysician.id		= "1";
			sv.Voice.worktype					= new VoiceWorktype();
			sv.Voice.worktype.id				= "21";

			vvf.StatusFilter.Add(SuperVoice.Statuses.Available, "Available");
			vvf.AccountFilter.Add("aamt", "aamt");
			vvf.MTFilter.Add("2307", "TranscriptionistTest");
			vvf.MDFilter.Add("1", "Ellery");
			vvf.WTFilter.Add("21", "TestWorktype");

			// Criteria are combined with AND: the voice is reset to a matching state and then one
			// field at a time is changed, and each single mismatch has to fail the whole match.
			Assert.IsTrue (vvf.IsMatch(sv));
			sv.Voice.status						= statusInProgress;
			Assert.IsFalse(vvf.IsMatch(sv));
			sv.Voice.status						= statusAvailable;
			sv.Voice.transAccount				= "demo";
			Assert.IsFalse(vvf.IsMatch(sv));
			sv.Voice.transAccount				= "aamt";
			sv.Voice.transcriptionist.id		= "2319";
			Assert.IsFalse(vvf.IsMatch(sv));
			sv.Voice.transcriptionist.id		= "2307";
			sv.Voice.dictatingPhysician.id		= "2";
			Assert.IsFalse(vvf.IsMatch(sv));
			sv.Voice.dictatingPhysician.id		= "1";
			sv.Voice.worktype.id				= "22";
			Assert.IsFalse(vvf.IsMatch(sv));
		}

		/*
		 * CreateInstance
		 *
		 * The VoiceViewFilter CreateInstance method creates a 'new' VoiceViewFilter that will
		 * rule out (NOT match) voices that this user cannot transcribe or dictated for.  Matching
		 * voices must be (presumably) transcribed by this user or what my be transcribed by another
		 * user with a WorktypeAll rule, and dictated for by any physician.
		 *
		 * The CreateInstance method combines PreferredRule and VoiceWorktype information into a
		 * VoiceViewFilter that matches SuperVoice based on Preferred worktype, and dictated for
		 * physician.
		 *
		 * For instance, if this user transcribes 'PhysicalTherapy', 'Radiology', and 'Care Plan', but
		 * will transcribe any 'Telephone Message' worktype, 'Telephone Message' should be added to the
		 * WTFilter as well.
		 *
		 * Test Cases are:
		 * 1. Null rule given to CreateInstance, ApplicationException
		 * 2. Rule given prefers Physician="All" and Worktype="All"
		 */
		[Test]
		[ExpectedException(typeof(ApplicationException))]
		public void CreateInstance_NullRule()
		{
			VoiceViewFilter vvf = new VoiceViewFilter();
			PreferredRule rule = null;
			// A null rule must throw ApplicationException rather than return a filter.
			vvf = VoiceViewFilter.CreateInstance(rule, voiceWorktypes);
		}

		[Test]
		public void CreateInstance_AllWorktypeRuleSet()
		{
			VoiceViewFilter vvf = new VoiceViewFilter();
			PreferredRule rule = new PreferredRule();
			// A rule value of "0" for physician and worktype means all. The result should then
			// have no physician limit (MDFilter empty) and one worktype entry for each transcribed
			// worktype.
			rule.dictatingPhysician = "0";
			rule.voiceWorktype      = "0";

			Hashtable	worktypesTranscribed	= new Hashtable();
			foreach (VoiceWorktype vwt in PrimaryMockDownloadBatch.UserRelationships.transcriptionistUR.voiceWorktypes)
			{
				SuperVoiceWorktype svwt = new SuperVoiceWorktype(vwt);
				worktypesTranscribed.Add(svwt.VoiceWorktype.id, svwt);
			}
			vvf = VoiceViewFilter.CreateInstance(rule, worktypesTranscribed);

			Assert.AreEqual(0,                           vvf.MDFilter.Count);
			Assert.AreEqual(worktypesTranscribed.Count,  vvf.WTFilter.Count);
		}

		/*
		 * ICloneable Method Tests
		 *
		 * Assert assumptions about new references
		 */
		[Test]
		public void ICloneable_AllFilters()
		{
			sv.Voice.status						= statusAvailable;
			sv.Voice.transAccount				= "aamt";
			sv.Voice.transcriptionist			= new Transcriptionist();
			sv.Voice.transcriptionist.id		= "2307";
			sv.Voice.dictatingPhysician			= new Physician();
			sv.Voice.dictatingPhysician.id		= "1";
			sv.Voice.worktype					= new VoiceWorktype();
			sv.Voice.worktype.id				= "21";

			vvf.StatusFilter.Add(SuperVoice.Statuses.Available, "Available");
			vvf.AccountFilter.Add("aamt", "aamt");
			vvf.MTFilter.Add("2307", "TranscriptionistTest");
			vvf.MDFilter.Add("1", "Ellery");
			vvf.WTFilter.Add("21", "TestWorktype");

			VoiceViewFilter vvf2 = (VoiceViewFilter) vvf.Clone();

			// Clone has to copy deeply: the clone and each of its five lists must be separate
			// objects, so editing one filter never changes the other. Equals here compares
			// references.
			Assert.IsFalse(vvf.Equals(vvf2));
			Assert.IsFalse(vvf.AccountFilter.Equals(vvf2.AccountFilter));
			Assert.IsFalse(vvf.MDFilter.Equals(vvf2.MDFilter));
			Assert.IsFalse(vvf.MTFilter.Equals(vvf2.MTFilter));
			Assert.IsFalse(vvf.StatusFilter.Equals(vvf2.StatusFilter));
			Assert.IsFalse(vvf.WTFilter.Equals(vvf2.WTFilter));
		}

		[SetUp]
		public override void SetUp()
		{
			base.SetUp();
			v   = new Voice();
			sv  = new SuperVoice(v);
			vvf = new VoiceViewFilter();
		}
	}
}
