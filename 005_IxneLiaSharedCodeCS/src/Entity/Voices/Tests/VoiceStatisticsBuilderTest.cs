/*
 * Exercises VoiceStatisticsBuilder over a VoiceView filled by hand with SuperVoice wrappers around
 * Voice records. GetDistinctGroupByList is checked to return the distinct key strings for each
 * grouping criterion. BuildStatistics is checked to return one VoiceStatistics per group, or a
 * single aggregate for GroupBy.None, with per-status counts, total minutes and newest and oldest
 * creation dates. Each test fills the shared vv field, and SetUp replaces it and the builder
 * before every test, so records from one test never reach another. The expected figures tie status
 * codes to counters: 1 unassigned, 2 reserved, 3 QA, 4 completed, 5 in progress, 6 suspended, plus
 * the incompleted flag for the incomplete count.
 */
using System;
using NUnit.Framework;
using System.Collections;
using IxneLia.SharedCodeCS;
using IxneLia.SharedCodeCS.Entity;
using IxneLia.SharedCodeCS.Entity.Downloads;
using IxneLia.SharedCodeCS.Entity.Downloads.Tests;
using IxneLia.SharedCodeCS.Util;

namespace IxneLia.SharedCodeCS.Entity.Voices.Tests
{
	/// <summary>
	/// Inherits MockDownloadBatchTest, whose SetUp is invoked from the override at the bottom
	/// before the builder and view are created.
	/// </summary>
	[TestFixture]
	public class VoiceStatisticsBuilderTest : MockDownloadBatchTest
	{
		/// <summary>
		/// Builder under test, created anew for every test in SetUp.
		/// </summary>
		private VoiceStatisticsBuilder vsb;
		/// <summary>
		/// View that each test fills with voices keyed by VoiceId, replaced in SetUp so every test
		/// starts from an empty view.
		/// </summary>
		private VoiceView vv;

		/// <summary>
		/// Three voices that differ in every grouping field, so each criterion must yield exactly
		/// three keys; no two voices share a value, so merging of repeated keys is not exercised
		/// here.
		/// </summary>
		[Test]
		public void GetDistinctGroupByList_Test()
		{
			SuperVoice v;
			Voice voice;

			voice = new Voice();
			voice.voiceId = "1";
			voice.dictatingPhysician = new Physician();
			voice.dictatingPhysician.id = "10";
			voice.status = 1;
			voice.transcriptionist = new Transcriptionist();
			voice.transcriptionist.id = "51";
			voice.transAccount = "aamt";
			voice.worktype = new VoiceWorktype();
			voice.worktype.id = "12";
			// The wrapper supplies VoiceId, which becomes the key of the entry in the view, so
			// each voice needs a distinct voiceId.
			v = new SuperVoice( voice );
			this.vv.Add( v.VoiceId, v);

			voice = new Voice();
			voice.voiceId = "2";
			voice.dictatingPhysician = new Physician();
			voice.status = 2;
			voice.transcriptionist = new Transcriptionist();
			voice.transcriptionist.id = "52";
			voice.dictatingPhysician.id = "20";
			voice.transAccount = "aamt2";
			voice.worktype = new VoiceWorktype();
			voice.worktype.id = "13";
			v = new SuperVoice( voice );
			this.vv.Add( v.VoiceId, v);

			voice = new Voice();
			voice.voiceId = "3";
			voice.status = 3;
			voice.dictatingPhysician = new Physician();
			voice.dictatingPhysician.id = "30";
			voice.transcriptionist = new Transcriptionist();
			voice.transcriptionist.id = "53";
			voice.transAccount = "aamt3";
			voice.worktype = new VoiceWorktype();
			voice.worktype.id = "14";
			v = new SuperVoice( voice );
			this.vv.Add( v.VoiceId, v );

			// Account keys are the transAccount strings exactly as set on the voices.
			ArrayList list = this.vsb.GetDistinctGroupByList( this.vv, VoiceStatisticsBuilder.GroupBy.Account );
			Assert.IsTrue( list.Contains( "aamt" ) );
			Assert.IsTrue( list.Contains( "aamt2" ) );
			Assert.IsTrue( list.Contains( "aamt3" ) );
			Assert.AreEqual( 3, list.Count );

			// Physician, transcriptionist and worktype groups key on the id of the nested object,
			// so each nested object must be created before its id is assigned.
			list = this.vsb.GetDistinctGroupByList( this.vv, VoiceStatisticsBuilder.GroupBy.DictatingPhysician );
			Assert.IsTrue( list.Contains( "10" ) );
			Assert.IsTrue( list.Contains( "20" ) );
			Assert.IsTrue( list.Contains( "30" ) );
			Assert.AreEqual( 3, list.Count );

			// Status is an integer on the voice but is expected back as a string key, e.g. status
			// 1 gives "1".
			list = this.vsb.GetDistinctGroupByList( this.vv, VoiceStatisticsBuilder.GroupBy.Status );
			Assert.IsTrue( list.Contains( "1" ) );
			Assert.IsTrue( list.Contains( "2" ) );
			Assert.IsTrue( list.Contains( "3" ) );
			Assert.AreEqual( 3, list.Count );

			list = this.vsb.GetDistinctGroupByList( this.vv, VoiceStatisticsBuilder.GroupBy.Transcriptionist );
			Assert.IsTrue( list.Contains( "51" ) );
			Assert.IsTrue( list.Contains( "52" ) );
			Assert.IsTrue( list.Contains( "53" ) );
			Assert.AreEqual( 3, list.Count );

			list = this.vsb.GetDistinctGroupByList( this.vv, VoiceStatisticsBuilder.GroupBy.Worktype );
			Assert.IsTrue( list.Contains( "12" ) );
			Assert.IsTrue( list.Contains( "13" ) );
			Assert.IsTrue( list.Contains( "14" ) );
			Assert.AreEqual( 3, list.Count );
		}

		/// <summary>
		/// Four voices split two and two over every field except status, so every grouping other
		/// than Status is expected to yield the same two groups with identical figures.
		/// </summary>
		[Test]
		public void BuildStats_Grouped()
		{
			SuperVoice v;
			Voice voice;

			voice = new Voice();
			// Creation dates are stored through DateUtil.MakeOracleDateString; the later Newest
			// and Oldest checks require CompareTo to return exactly zero, so they rely on that
			// round trip keeping the seconds.
			voice.creationDate = DateUtil.MakeOracleDateString( new DateTime(3000,1,1,1,1,1) );
			voice.voiceId = "1";
			voice.status = 4;
			voice.duration = "60";
			voice.transAccount = "aamt";
			voice.dictatingPhysician = new Physician();
			voice.dictatingPhysician.id = "1";
			voice.transcriptionist = new Transcriptionist();
			voice.transcriptionist.id = "1";
			voice.worktype = new VoiceWorktype();
			voice.worktype.id = "1";
			v = new SuperVoice( voice );
			this.vv.Add( v.VoiceId, v );

			voice = new Voice();
			voice.creationDate = DateUtil.MakeOracleDateString( new DateTime(3001,1,1,1,1,1) );
			voice.voiceId = "2";
			voice.status = 3;
			voice.duration = "60";
			voice.transAccount = "aamt2";
			voice.dictatingPhysician = new Physician();
			voice.dictatingPhysician.id = "2";
			voice.transcriptionist = new Transcriptionist();
			voice.transcriptionist.id = "2";
			voice.worktype = new VoiceWorktype();
			voice.worktype.id = "2";
			v = new SuperVoice( voice );
			this.vv.Add( v.VoiceId, v );

			voice = new Voice();
			voice.creationDate = DateUtil.MakeOracleDateString( new DateTime(2000,1,1,1,1,1) );
			voice.voiceId = "3";
			voice.duration = "60";
			voice.status = 7;
			// Status 7 together with incompleted contributes only to IncompleteCount in the
			// expectations below, not to any status counter.
			voice.incompleted = true;
			voice.transAccount = "aamt";
			voice.dictatingPhysician = new Physician();
			voice.dictatingPhysician.id = "1";
			voice.transcriptionist = new Transcriptionist();
			voice.transcriptionist.id = "1";
			voice.worktype = new VoiceWorktype();
			voice.worktype.id = "1";
			v = new SuperVoice( voice );
			this.vv.Add( v.VoiceId, v );

			voice = new Voice();
			voice.creationDate = DateUtil.MakeOracleDateString( new DateTime(2001,1,1,1,1,1) );
			voice.voiceId = "4";
			voice.status = 6;
			// Empty duration: the aamt2 totals expect it to add nothing, leaving 1 minute from
			// voice 2 alone.
			voice.duration = "";
			voice.transAccount = "aamt2";
			voice.dictatingPhysician = new Physician();
			voice.dictatingPhysician.id = "2";
			voice.transcriptionist = new Transcriptionist();
			voice.transcriptionist.id = "2";
			voice.worktype = new VoiceWorktype();
			voice.worktype.id = "2";
			v = new SuperVoice( voice );
			this.vv.Add( v.VoiceId, v );


			VoiceStatistics stat1, stat2;
			ArrayList l;

			//group by account
			l = this.vsb.BuildStatistics(this.vv, VoiceStatisticsBuilder.GroupBy.Account);
			// Groups are expected in the order their key first appears in the view: aamt from
			// voice 1 at index 0, then aamt2 from voice 2 at index 1.
			stat1 = (VoiceStatistics) l[0];
			stat2 = (VoiceStatistics) l[1];
			Assert.AreEqual( "aamt", stat1.Id );
			Assert.AreEqual( 1, stat1.CompletedCount );
			Assert.AreEqual( 1, stat1.IncompleteCount );
			Assert.AreEqual( 0, stat1.InProgressCount );
			Assert.AreEqual( 0, stat1.QACount );
			Assert.AreEqual( 0, stat1.ReservedCount );
			Assert.AreEqual( 0, stat1.SuspendedCount );
			Assert.AreEqual( 0, stat1.UnassignedCount );
			// Voices 1 and 3 each have duration "60", giving 2, so TotalMinutes is expected to be
			// the summed seconds divided by 60.
			Assert.AreEqual( 2, stat1.TotalMinutes );
			// The aamt group holds voices created in 3000 and 2000, which become its Newest and
			// Oldest.
			Assert.AreEqual( 0, stat1.Newest.CompareTo( new DateTime(3000, 1, 1, 1, 1, 1) ) );
			Assert.AreEqual( 0, stat1.Oldest.CompareTo( new DateTime(2000, 1, 1, 1, 1, 1) ) );

			Assert.AreEqual( "aamt2", stat2.Id );
			Assert.AreEqual( 0, stat2.CompletedCount );
			Assert.AreEqual( 0, stat2.IncompleteCount );
			Assert.AreEqual( 0, stat2.InProgressCount );
			Assert.AreEqual( 1, stat2.QACount );
			Assert.AreEqual( 0, stat2.ReservedCount );
			Assert.AreEqual( 1, stat2.SuspendedCount );
			Assert.AreEqual( 0, stat2.UnassignedCount );
			// Voice 2 gives 60 seconds and voice 4 nothing, so 1 minute.
			Assert.AreEqual( 1, stat2.TotalMinutes );
			Assert.AreEqual( 0, stat2.Newest.CompareTo( new DateTime(3001, 1, 1, 1, 1, 1) ) );
			// Dates 3001 from voice 2 and 2001 from voice 4 bound the aamt2 group.
			Assert.AreEqual( 0, stat2.Oldest.CompareTo( new DateTime(2001, 1, 1, 1, 1, 1) ) );

			//Group By Dictating Physician
			l = this.vsb.BuildStatistics(this.vv, VoiceStatisticsBuilder.GroupBy.DictatingPhysician);
			stat1 = (VoiceStatistics) l[0];
			stat2 = (VoiceStatistics) l[1];
			Assert.AreEqual( "1", stat1.Id );
			Assert.AreEqual( 1, stat1.CompletedCount );
			Assert.AreEqual( 1, stat1.IncompleteCount );
			Assert.AreEqual( 0, stat1.InProgressCount );
			Assert.AreEqual( 0, stat1.QACount );
			Assert.AreEqual( 0, stat1.ReservedCount );
			Assert.AreEqual( 0, stat1.SuspendedCount );
			Assert.AreEqual( 0, stat1.UnassignedCount );
			Assert.AreEqual( 2, stat1.TotalMinutes );
			Assert.AreEqual( 0, stat1.Newest.CompareTo( new DateTime(3000, 1, 1, 1, 1, 1) ) );
			Assert.AreEqual( 0, stat1.Oldest.CompareTo( new DateTime(2000, 1, 1, 1, 1, 1) ) );

			Assert.AreEqual( "2", stat2.Id );
			Assert.AreEqual( 0, stat2.CompletedCount );
			Assert.AreEqual( 0, stat2.IncompleteCount );
			Assert.AreEqual( 0, stat2.InProgressCount );
			Assert.AreEqual( 1, stat2.QACount );
			Assert.AreEqual( 0, stat2.ReservedCount );
			Assert.AreEqual( 1, stat2.SuspendedCount );
			Assert.AreEqual( 0, stat2.UnassignedCount );
			Assert.AreEqual( 1, stat2.TotalMinutes );
			Assert.AreEqual( 0, stat2.Newest.CompareTo( new DateTime(3001, 1, 1, 1, 1, 1) ) );
			Assert.AreEqual( 0, stat2.Oldest.CompareTo( new DateTime(2001, 1, 1, 1, 1, 1) ) );

			//Group By Status
			l = this.vsb.BuildStatistics(this.vv, VoiceStatisticsBuilder.GroupBy.Status);
			// Four distinct statuses exist but only the first two groups are checked; "4" is
			// expected before "3", matching the insertion order of voices 1 and 2 rather than
			// sorted order.
			stat1 = (VoiceStatistics) l[0];
			stat2 = (VoiceStatistics) l[1];
			Assert.AreEqual( "4", stat1.Id );
			Assert.AreEqual( 1, stat1.CompletedCount );
			Assert.AreEqual( 0, stat1.IncompleteCount );
			Assert.AreEqual( 0, stat1.InProgressCount );
			Assert.AreEqual( 0, stat1.QACount );
			Assert.AreEqual( 0, stat1.ReservedCount );
			Assert.AreEqual( 0, stat1.SuspendedCount );
			Assert.AreEqual( 0, stat1.UnassignedCount );
			// This group and the next each hold a single voice, so TotalMinutes is 1 and Newest
			// and Oldest are the same date.
			Assert.AreEqual( 1, stat1.TotalMinutes );
			Assert.AreEqual( 0, stat1.Newest.CompareTo( new DateTime(3000, 1, 1, 1, 1, 1) ) );
			Assert.AreEqual( 0, stat1.Oldest.CompareTo( new DateTime(3000, 1, 1, 1, 1, 1) ) );

			Assert.AreEqual( "3", stat2.Id );
			Assert.AreEqual( 0, stat2.CompletedCount );
			Assert.AreEqual( 0, stat2.IncompleteCount );
			Assert.AreEqual( 0, stat2.InProgressCount );
			Assert.AreEqual( 1, stat2.QACount );
			Assert.AreEqual( 0, stat2.ReservedCount );
			Assert.AreEqual( 0, stat2.SuspendedCount );
			Assert.AreEqual( 0, stat2.UnassignedCount );
			Assert.AreEqual( 1, stat2.TotalMinutes );
			Assert.AreEqual( 0, stat2.Newest.CompareTo( new DateTime(3001, 1, 1, 1, 1, 1) ) );
			Assert.AreEqual( 0, stat2.Oldest.CompareTo( new DateTime(3001, 1, 1, 1, 1, 1) ) );

			//Group By Transcriptionist
			l = this.vsb.BuildStatistics(this.vv, VoiceStatisticsBuilder.GroupBy.Transcriptionist);
			// Transcriptionist ids repeat the physician pattern 1, 2, 1, 2, so the figures match
			// the physician grouping above.
			stat1 = (VoiceStatistics) l[0];
			stat2 = (VoiceStatistics) l[1];
			Assert.AreEqual( "1", stat1.Id );
			Assert.AreEqual( 1, stat1.CompletedCount );
			Assert.AreEqual( 1, stat1.IncompleteCount );
			Assert.AreEqual( 0, stat1.InProgressCount );
			Assert.AreEqual( 0, stat1.QACount );
			Assert.AreEqual( 0, stat1.ReservedCount );
			Assert.AreEqual( 0, stat1.SuspendedCount );
			Assert.AreEqual( 0, stat1.UnassignedCount );
			Assert.AreEqual( 2, stat1.TotalMinutes );
			Assert.AreEqual( 0, stat1.Newest.CompareTo( new DateTime(3000, 1, 1, 1, 1, 1) ) );
			Assert.AreEqual( 0, stat1.Oldest.CompareTo( new DateTime(2000, 1, 1, 1, 1, 1) ) );

			Assert.AreEqual( "2", stat2.Id );
			Assert.AreEqual( 0, stat2.CompletedCount );
			Assert.AreEqual( 0, stat2.IncompleteCount );
			Assert.AreEqual( 0, stat2.InProgressCount );
			Assert.AreEqual( 1, stat2.QACount );
			Assert.AreEqual( 0, stat2.ReservedCount );
			Assert.AreEqual( 1, stat2.SuspendedCount );
			Assert.AreEqual( 0, stat2.UnassignedCount );
			Assert.AreEqual( 1, stat2.TotalMinutes );
			Assert.AreEqual( 0, stat2.Newest.CompareTo( new DateTime(3001, 1, 1, 1, 1, 1) ) );
			Assert.AreEqual( 0, stat2.Oldest.CompareTo( new DateTime(2001, 1, 1, 1, 1, 1) ) );

			//Group By Worktype
			l = this.vsb.BuildStatistics(this.vv, VoiceStatisticsBuilder.GroupBy.Worktype);
			stat1 = (VoiceStatistics) l[0];
			stat2 = (VoiceStatistics) l[1];
			Assert.AreEqual( "1", stat1.Id );
			Assert.AreEqual( 1, stat1.CompletedCount );
			Assert.AreEqual( 1, stat1.IncompleteCount );
			Assert.AreEqual( 0, stat1.InProgressCount );
			Assert.AreEqual( 0, stat1.QACount );
			Assert.AreEqual( 0, stat1.ReservedCount );
			Assert.AreEqual( 0, stat1.SuspendedCount );
			Assert.AreEqual( 0, stat1.UnassignedCount );
			Assert.AreEqual( 2, stat1.TotalMinutes );
			Assert.AreEqual( 0, stat1.Newest.CompareTo( new DateTime(3000, 1, 1, 1, 1, 1) ) );
			Assert.AreEqual( 0, stat1.Oldest.CompareTo( new DateTime(2000, 1, 1, 1, 1, 1) ) );

			Assert.AreEqual( "2", stat2.Id );
			Assert.AreEqual( 0, stat2.CompletedCount );
			Assert.AreEqual( 0, stat2.IncompleteCount );
			Assert.AreEqual( 0, stat2.InProgressCount );
			Assert.AreEqual( 1, stat2.QACount );
			Assert.AreEqual( 0, stat2.ReservedCount );
			Assert.AreEqual( 1, stat2.SuspendedCount );
			Assert.AreEqual( 0, stat2.UnassignedCount );
			Assert.AreEqual( 1, stat2.TotalMinutes );
			Assert.AreEqual( 0, stat2.Newest.CompareTo( new DateTime(3001, 1, 1, 1, 1, 1) ) );
			Assert.AreEqual( 0, stat2.Oldest.CompareTo( new DateTime(2001, 1, 1, 1, 1, 1) ) );



		}

		/// <summary>
		/// Nine voices with no grouping: GroupBy.None is expected to return one aggregate at index
		/// 0 covering all of them.
		/// </summary>
		[Test]
		public void BuildStats_NoGroup()
		{
			SuperVoice v;
			Voice voice;

			voice = new Voice();
			// Most dates are DateTime.Now so that only the 1999 and year 3000 voices decide Oldest
			// and Newest.
			voice.creationDate = DateUtil.MakeOracleDateString( DateTime.Now );
			voice.voiceId = "1";
			voice.status = 4;
			voice.duration = "60";
			v = new SuperVoice( voice );
			this.vv.Add( v.VoiceId, v );

			voice = new Voice();
			voice.creationDate = DateUtil.MakeOracleDateString( DateTime.Now );
			voice.voiceId = "2";
			voice.status = 4;
			voice.duration = "60";
			v = new SuperVoice( voice );
			this.vv.Add( v.VoiceId, v );

			voice = new Voice();
			voice.creationDate = DateUtil.MakeOracleDateString( DateTime.Now );
			voice.voiceId = "3";
			voice.duration = "60";
			// No status is assigned here; only incompleted is set, and the expectations count this
			// voice once, as incomplete.
			voice.incompleted = true;
			v = new SuperVoice( voice );
			this.vv.Add( v.VoiceId, v );

			voice = new Voice();
			voice.creationDate = DateUtil.MakeOracleDateString( DateTime.Now );
			voice.voiceId = "4";
			voice.status = 5;
			voice.duration = "60";
			v = new SuperVoice( voice );
			this.vv.Add( v.VoiceId, v );

			voice = new Voice();
			voice.creationDate = DateUtil.MakeOracleDateString( DateTime.Now );
			voice.voiceId = "5";
			voice.status = 5;
			voice.duration = "60";
			v = new SuperVoice( voice );
			this.vv.Add( v.VoiceId, v );

			voice = new Voice();
			voice.creationDate = DateUtil.MakeOracleDateString( new DateTime(1999, 5, 1, 0,0,0) );
			voice.voiceId = "6";
			voice.status = 3;
			voice.duration = "60";
			v = new SuperVoice( voice );
			this.vv.Add( v.VoiceId, v );

			voice = new Voice();
			voice.creationDate = DateUtil.MakeOracleDateString( DateTime.Now );
			voice.voiceId = "7";
			voice.status = 2;
			voice.duration = "60";
			v = new SuperVoice( voice );
			this.vv.Add( v.VoiceId, v );

			voice = new Voice();
			voice.creationDate = DateUtil.MakeOracleDateString( new DateTime(3000, 1, 5, 0,0,0) );
			voice.voiceId = "8";
			voice.status = 6;
			voice.duration = "60";
			v = new SuperVoice( voice );
			this.vv.Add( v.VoiceId, v );

			voice = new Voice();
			voice.creationDate = DateUtil.MakeOracleDateString( DateTime.Now );
			voice.voiceId = "9";
			voice.status = 1;
			voice.duration = "60";
			v = new SuperVoice( voice );
			this.vv.Add( v.VoiceId, v );

			VoiceStatistics stat1;
			ArrayList l;

			l = this.vsb.BuildStatistics(this.vv, VoiceStatisticsBuilder.GroupBy.None);
			stat1 = (VoiceStatistics) l[0];
			// The expected counts sum to nine, one per voice: status 4 twice, status 5 twice,
			// statuses 1, 2, 3 and 6 once each, plus the incompleted voice.
			Assert.AreEqual( 2, stat1.CompletedCount );
			Assert.AreEqual( 1, stat1.IncompleteCount );
			Assert.AreEqual( 2, stat1.InProgressCount );
			Assert.AreEqual( 1, stat1.QACount );
			Assert.AreEqual( 1, stat1.ReservedCount );
			Assert.AreEqual( 1, stat1.SuspendedCount );
			Assert.AreEqual( 1, stat1.UnassignedCount );
			// Nine durations of "60" seconds give 9 minutes.
			Assert.AreEqual( 9, stat1.TotalMinutes );
			// The year 3000 voice is later and the 1999 voice earlier than every DateTime.Now
			// entry.
			Assert.AreEqual( 0, stat1.Newest.CompareTo( new DateTime(3000, 1, 5, 0,0,0) ) );
			Assert.AreEqual( 0, stat1.Oldest.CompareTo(new DateTime(1999, 5, 1, 0, 0, 0) ) );

		}



		/// <summary>
		/// Called prior to a test method is being executed.
		/// </summary>		
		[SetUp]
		public override void SetUp()
		{
			// The base fixture's setup runs first, before the builder and view are replaced.
			base.SetUp();

			this.vsb = new VoiceStatisticsBuilder();
			this.vv = new VoiceView();
		}

	}
}
