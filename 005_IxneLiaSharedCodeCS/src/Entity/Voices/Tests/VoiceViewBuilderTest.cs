/*
 * Exercises VoiceViewBuilder against the mock download batch inherited from MockDownloadBatchTest.
 * It checks how many voices each built view receives and how DeltaView carries one view's rows and
 * filter into another. SetUp runs before every test and gives a fresh builder whose views are all
 * null, along with an empty worktypesTranscribed table. SetUp also builds two small hand-made
 * views: target holds voices 1, 2, 3 and source holds 2, 3, 4 with different mrn values. The build
 * tests pass ModifiedVoices and the same value 2319, and their expected counts depend on the mock
 * data. Tests that call Managers.Initialize end with Managers.Destroy.
 */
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

	[TestFixture]
	public class VoiceViewBuilderTest : MockDownloadBatchTest
	{
		private VoiceViewBuilder viewBuilder;
		private VoiceView source;
		private VoiceView target;
		/// <summary>
		/// Table of voice worktype id to SuperVoiceWorktype handed to BuildPreferredView and
		/// BuildPoolView; SetUp leaves it empty and only BuildPreferredAndPoolViews fills it, which
		/// is why the same preferred build gives 876 there but 70 in RefreshViewsTest and
		/// FilterPool.
		/// </summary>
		private Hashtable worktypesTranscribed;
		/// <summary>
		/// Hold the SuperVoice carried by the latest RowInserted and RowDeleted events so
		/// DeltaView_Events can check identity with AreSame, not just counts.
		/// </summary>
		private SuperVoice svInserted = null;
		private SuperVoice svDeleted = null;
		/// <summary>
		/// Event tallies, zeroed at the start of DeltaView_Events rather than in SetUp.
		/// </summary>
		private int receivedRowInsertedEventCount;
		private int receivedRowDeletedEventCount;
		private int receivedRowChangedEventCount;

        [Test]
        public void LockViewsWhenInDelta()
        {

        }

		[Test]
		public void BuildTempViews()
		{
			// The flag is set before Initialize; the TransAccountManager it enables supplies the
			// manager accounts and transcriptionist worktypes passed to BuildTempViews below.
			Managers.TransAccountManagerEnabled = true;
			Managers.Initialize();
			// The builder's constructor builds nothing, so all eight views start null and the
			// single BuildTempViews call must populate every one.
			Assert.IsNull(viewBuilder.SelectedView);
			Assert.IsNull(viewBuilder.ReservedView);
			Assert.IsNull(viewBuilder.PreferredView);
			Assert.IsNull(viewBuilder.PoolView);
			Assert.IsNull(viewBuilder.DictationManagementView);
			Assert.IsNull(viewBuilder.DynamicViews);
			Assert.IsNull(viewBuilder.QaView);
			Assert.IsNull(viewBuilder.AllView);

			viewBuilder.BuildTempViews(PrimaryMockDownloadBatch.ModifiedVoices, new DynamicViews().Views, 2319, PrimaryMockDownloadBatch.PreferredRules, Managers.TransAccountManager.GetTransAccounts(IxneLia.SharedCodeCS.Entity.TransAccounts.RoleFilter.Manager), Managers.TransAccountManager.UserRelationships.Transcriptionist.voiceWorktypes);
			Assert.IsNotNull(viewBuilder.SelectedView);
			Assert.IsNotNull(viewBuilder.ReservedView);
			Assert.IsNotNull(viewBuilder.PreferredView);
			Assert.IsNotNull(viewBuilder.PoolView);
			Assert.IsNotNull(viewBuilder.DictationManagementView);
			Assert.IsNotNull(viewBuilder.DynamicViews);
			Assert.IsNotNull(viewBuilder.QaView);
			Assert.IsNotNull(viewBuilder.AllView);
			Managers.Destroy();
		}

		[Test]
		public void BuildSelectedView()
		{
			Assert.IsNull(viewBuilder.SelectedView);
			viewBuilder.BuildSelectedView(PrimaryMockDownloadBatch.ModifiedVoices, 2319);
			// The expected count of 3 comes from the mock batch's ModifiedVoices, so changing the
			// mock data changes it.
			Assert.AreEqual(3, viewBuilder.SelectedView.Count);
		}

		[Test]
		public void BuildReservedView()
		{
			Assert.IsNull(viewBuilder.ReservedView);
			viewBuilder.BuildReservedView(PrimaryMockDownloadBatch.ModifiedVoices, 2319);
			Assert.AreEqual(15, viewBuilder.ReservedView.Count);
		}

		[Test]
		public void BuildPreferredAndPoolViews()
		{
			Assert.IsNull(viewBuilder.PreferredView);
			Assert.IsNull(viewBuilder.PoolView);

			// Filling worktypesTranscribed from the transcriptionist's worktypes is what raises
			// the preferred view to 876 voices, against 70 when the table is left empty.
			foreach (VoiceWorktype vwt in PrimaryMockDownloadBatch.UserRelationships.transcriptionistUR.voiceWorktypes)
			{
				worktypesTranscribed.Add(vwt.id, new SuperVoiceWorktype(vwt));
			}

			viewBuilder.BuildPreferredView(PrimaryMockDownloadBatch.ModifiedVoices, PrimaryMockDownloadBatch.PreferredRules, 2319, worktypesTranscribed);
			Assert.AreEqual(876, viewBuilder.PreferredView.Count);

			// The built PreferredView is passed in; DeltaViews_BuildTempViews shows the pool
			// view's Filter.VoiceViewExclusion ends up referring to the preferred view.
			viewBuilder.BuildPoolView(PrimaryMockDownloadBatch.ModifiedVoices, worktypesTranscribed, viewBuilder.PreferredView);
			Assert.AreEqual(64, viewBuilder.PoolView.Count);
		}

		[Test]
		public void BuildPoolView_NoTranscriptionWorktypes()
		{
			Assert.IsNull(viewBuilder.PreferredView);
			Assert.IsNull(viewBuilder.PoolView);

			// worktypesTranscribed is still empty from SetUp and PreferredView is still null, as
			// asserted above; with no worktypes the pool comes out as an empty view, not null.
			viewBuilder.BuildPoolView(PrimaryMockDownloadBatch.ModifiedVoices, worktypesTranscribed, viewBuilder.PreferredView);
			Assert.AreEqual(0, viewBuilder.PoolView.Count);
		}

		[Test]
		public void BuildAllView()
		{
			Assert.IsNull(viewBuilder.AllView);
			viewBuilder.BuildAllView(PrimaryMockDownloadBatch.ModifiedVoices);
			Assert.AreEqual(1242, viewBuilder.allView.Count);
		}

		[Test]
		public void BuildQAView()
		{
			Assert.IsNull(viewBuilder.QaView);
			// Accounts are keyed by name and wrapped in SuperTransAccount, and the same list shape
			// feeds the QA and dictation management builds.
			KeyedList accounts = new KeyedList();

			foreach (TransAccount ta in PrimaryMockDownloadBatch.UserRelationships.transcriptionManagerUR.transAccounts)
			{
				accounts.Add(ta.name, new SuperTransAccount(ta));
			}

			viewBuilder.BuildQAView(PrimaryMockDownloadBatch.ModifiedVoices, accounts);
			Assert.AreEqual(49, viewBuilder.QaView.Count);
		}

		[Test]
		public void BuildDictationManagementView()
		{
			Assert.IsNull(viewBuilder.DictationManagementView);
			KeyedList accounts = new KeyedList();

			foreach (TransAccount ta in PrimaryMockDownloadBatch.UserRelationships.transcriptionManagerUR.transAccounts)
			{
				accounts.Add(ta.name, new SuperTransAccount(ta));
			}

			viewBuilder.BuildDictationManagementView(PrimaryMockDownloadBatch.ModifiedVoices, accounts);
			Assert.AreEqual(1180, viewBuilder.DictationManagementView.Count);
		}

		[Test]
		public void BuildDynamicViews()
		{
			Assert.IsNull(viewBuilder.DynamicViews);

			// Selected, reserved and QA views are built first so their clones can act as the
			// dynamic view definitions.
			viewBuilder.BuildSelectedView(PrimaryMockDownloadBatch.ModifiedVoices, 2319);
			viewBuilder.BuildReservedView(PrimaryMockDownloadBatch.ModifiedVoices, 2319);

			KeyedList accounts = new KeyedList();
			foreach (TransAccount ta in PrimaryMockDownloadBatch.UserRelationships.transcriptionManagerUR.transAccounts)
			{
				accounts.Add(ta.name, new SuperTransAccount(ta));
			}
			viewBuilder.BuildQAView(PrimaryMockDownloadBatch.ModifiedVoices, accounts);

			DynamicViews dynamicViews = new DynamicViews();
			// Clones rather than the builder's own views are added as definitions; each rebuilt
			// dynamic view must have the same count as the clone at the same index.
			dynamicViews.Views.Add((VoiceView) viewBuilder.SelectedView.Clone());
			dynamicViews.Views.Add((VoiceView) viewBuilder.ReservedView.Clone());
			dynamicViews.Views.Add((VoiceView) viewBuilder.QaView.Clone());
			viewBuilder.BuildDynamicViews(PrimaryMockDownloadBatch.ModifiedVoices, dynamicViews.Views);

			Assert.AreEqual(dynamicViews.Views.Count, viewBuilder.DynamicViews.Views.Count);
			Assert.AreEqual(((VoiceView) dynamicViews.Views[0]).Count, ((VoiceView) viewBuilder.DynamicViews.Views[0]).Count);
			Assert.AreEqual(((VoiceView) dynamicViews.Views[1]).Count, ((VoiceView) viewBuilder.DynamicViews.Views[1]).Count);
			Assert.AreEqual(((VoiceView) dynamicViews.Views[2]).Count, ((VoiceView) viewBuilder.DynamicViews.Views[2]).Count);
		}

		/*
		 * DeltaViews
		 *
		 * Delta refreshes the 'target' Views based on it's 'source' View.  Please verify the
		 * following cases:
		 *   Insertion of new Voices in the source triggers Inserted events in the target
		 *   Deletion of Voices in the source triggers Deleted events in the target
		 *   Modification of Voices in the source triggers Modified events in the target
		 *   Propogation of Filter settings from the source to the target
		 */
		protected void View_RowInserted(object sender, ViewEventArgs e)
		{
			// DeltaView_Events expects this to run exactly once, for voice 4.
			receivedRowInsertedEventCount++;
			svInserted = (SuperVoice) e.o;
		}

		protected void View_RowDeleted(object sender, ViewEventArgs e)
		{
			// Voice 1 exists only in target, so it is the one expected deletion.
			receivedRowDeletedEventCount++;
			svDeleted = (SuperVoice) e.o;
		}

		protected void View_RowChanged(object sender, System.EventArgs e)
		{
			// Subscribed only on voices 2 and 3, so each change reported for those two increments
			// this.
			receivedRowChangedEventCount++;
		}

		[Test]
		public void DeltaView_Events()
		{
			receivedRowInsertedEventCount = 0;
			receivedRowDeletedEventCount = 0;
			receivedRowChangedEventCount = 0;
			// Handlers are attached before DeltaView runs, because the events are raised during
			// it.
			target.RowInserted += new View.RowInsertedEventHandler(View_RowInserted);
			target.RowDeleted += new View.RowDeletedEventHandler(View_RowDeleted);

			// References are taken before the delta so later asserts can show the same SuperVoice
			// objects were reported.
			SuperVoice sv1   = (SuperVoice) target["1"];
			SuperVoice sv2   = (SuperVoice) target["2"];
			SuperVoice sv3   = (SuperVoice) target["3"];
			sv2.Changed += new SuperVoice.ChangedEventHandler(View_RowChanged);
			sv3.Changed += new SuperVoice.ChangedEventHandler(View_RowChanged);

			// Worked from SetUp: source {2,3,4} against target {1,2,3} gives one insert (4), one
			// delete (1) and two changes (2 and 3, whose mrn values differ).
			viewBuilder.DeltaView(source, target);

			Assert.AreEqual(1, receivedRowInsertedEventCount);
			// AreSame shows target now holds the very instance the event reported for voice 4.
			Assert.AreSame(target["4"], svInserted);
			Assert.AreEqual(1, receivedRowDeletedEventCount);
			Assert.AreSame(sv1, svDeleted);
			Assert.AreEqual(2, receivedRowChangedEventCount);
		}

		[Test]
		public void DeltaView()
		{
			// An account filter is put on source first so the last assert can confirm DeltaView
			// copies filter settings along with rows.
			source.Filter.AccountFilter.Add("aamt", "aamt");
			viewBuilder.DeltaView(source, target);
			// After the delta, target mirrors source: 3 rows, voice 1 gone and voices 2 and 3
			// carrying source's mrn values.
			Assert.AreEqual(3,                      target.Count);
			Assert.AreEqual(true,                   target.Contains("2"));
			Assert.AreEqual("222",                  ((SuperVoice) target["2"]).voice.mrn);
			Assert.AreEqual(true,                   target.Contains("3"));
			Assert.AreEqual("333",                  ((SuperVoice) target["3"]).voice.mrn);
			Assert.AreEqual(true,                   target.Contains("4"));
			Assert.AreEqual("444",                  ((SuperVoice) target["4"]).voice.mrn);
			Assert.AreEqual(source.Filter.AccountFilter.Count, target.Filter.AccountFilter.Count);
		}

		[Test]
		public void DeltaViews_BuildTempViews()
		{
			Managers.TransAccountManagerEnabled = true;
			Managers.Initialize();

			DynamicViews dv = new DynamicViews();
			VoiceViewFilter vvf = new VoiceViewFilter();
			vvf.AccountFilter.Add("aamt", "aamt");
			VoiceView view = new VoiceView(vvf);
			dv.Views.Add(view);
			// User relationships are created before BuildTempViews, which reads the
			// transcriptionist's voice worktypes through them.
			Managers.TransAccountManager.CreateUserRelationships(PrimaryMockDownloadBatch.userRelationships);

			viewBuilder.BuildTempViews(PrimaryMockDownloadBatch.ModifiedVoices, dv.Views, 2319, PrimaryMockDownloadBatch.PreferredRules, Managers.TransAccountManager.GetTransAccounts(IxneLia.SharedCodeCS.Entity.TransAccounts.RoleFilter.Manager), Managers.TransAccountManager.UserRelationships.Transcriptionist.voiceWorktypes);

			// Fresh empty views act as the destinations DeltaViews fills from the builder's temp
			// views.
			VoiceSelectedView svv				= new VoiceSelectedView();
			VoiceReservedView rv				= new VoiceReservedView();
			VoicePreferredView pv				= new VoicePreferredView();
			VoicePoolView pov					= new VoicePoolView();
			VoiceDictationManagementView dmv	= new VoiceDictationManagementView();
			VoiceQAView qav						= new VoiceQAView();
			VoiceAllView av						= new VoiceAllView();
			Assert.AreEqual(0, ((VoiceView) dv.Views[0]).Count);
			Assert.AreEqual(0, svv.Count);
			Assert.AreEqual(0, rv.Count);
			Assert.AreEqual(0, pv.Count);
			Assert.AreEqual(0, pov.Count);
			Assert.AreEqual(0, dmv.Count);
			Assert.AreEqual(0, qav.Count);
			Assert.AreEqual(0, av.Count);

			// Arguments follow the order selected, reserved, preferred, pool, dynamic, dictation
			// management, QA, all; each destination must go from empty to non-empty.
			viewBuilder.DeltaViews(svv, rv, pv, pov, dv, dmv, qav, av);

			Assert.IsTrue(((VoiceView) dv.Views[0]).Count > 0);
			Assert.IsTrue(svv.Count > 0);
			Assert.IsTrue(rv.Count > 0);
			Assert.IsTrue(pv.Count > 0);
			Assert.IsTrue(pov.Count > 0);
			Assert.IsTrue(dmv.Count > 0);
			Assert.IsTrue(qav.Count > 0);
			Assert.IsTrue(av.Count > 0);
			// The pool view's exclusion must be the destination preferred view itself, not the
			// builder's own preferred view.
			Assert.AreSame(pv, pov.Filter.VoiceViewExclusion);
			Managers.Destroy();
		}

		[Test]
		public void RefreshViewsTest()
		{
			viewBuilder.BuildSelectedView(PrimaryMockDownloadBatch.ModifiedVoices, 2319);
			Assert.AreEqual(3, viewBuilder.SelectedView.Count);
			viewBuilder.BuildReservedView(PrimaryMockDownloadBatch.ModifiedVoices, 2319);
			Assert.AreEqual(15, viewBuilder.ReservedView.Count);
			viewBuilder.BuildPreferredView(PrimaryMockDownloadBatch.ModifiedVoices, PrimaryMockDownloadBatch.PreferredRules, 2319, worktypesTranscribed);
			// 70 here versus 876 in BuildPreferredAndPoolViews comes only from
			// worktypesTranscribed being empty.
			Assert.AreEqual(70, viewBuilder.PreferredView.Count);
			viewBuilder.BuildPoolView(PrimaryMockDownloadBatch.ModifiedVoices, worktypesTranscribed, viewBuilder.PreferredView);
			Assert.AreEqual(0, viewBuilder.PoolView.Count);
			// Only checks that RefreshViews, given a sort field and direction, returns without
			// throwing once these four views exist.
			viewBuilder.RefreshViews(SortCriteria.SortFields.DictatingName, SortCriteria.SortDirections.Ascending);
			Assert.IsTrue(true);
		}

		[Test]
		public void FilterPool()
		{
			viewBuilder.BuildPreferredView(PrimaryMockDownloadBatch.ModifiedVoices, PrimaryMockDownloadBatch.PreferredRules, 2319, worktypesTranscribed);
			Assert.AreEqual(70, viewBuilder.PreferredView.Count);
			viewBuilder.BuildPoolView(PrimaryMockDownloadBatch.ModifiedVoices, worktypesTranscribed, viewBuilder.PreferredView);
			Assert.AreEqual(0, viewBuilder.PoolView.Count);

			// A voice with account blah and physician 1 is added straight into the empty pool so
			// FilterPool has exactly one row to show or hide.
			Voice v = new Voice();
			v.transAccount = "blah";
			v.voiceId = "213124132453213";
			v.dictatingPhysician = new Physician();
			v.dictatingPhysician.id = "1";
			SuperVoice sv = new SuperVoice(v);
			viewBuilder.poolView.Add(sv.VoiceId, sv);

			// Each of the four account and physician combinations below is expected to leave that
			// one voice not Hidden.
			viewBuilder.FilterPool("blah", "1");
			int counter = 0;
			foreach (SuperVoice foo in viewBuilder.poolView)
				if (!foo.Hidden) counter++;
			Assert.AreEqual(1, counter);
			viewBuilder.FilterPool("blah", "");
			counter = 0;
			foreach (SuperVoice foo in viewBuilder.poolView)
				if (!foo.Hidden) counter++;
			Assert.AreEqual(1, counter);
			viewBuilder.FilterPool("", "1");
			counter = 0;
			foreach (SuperVoice foo in viewBuilder.poolView)
				if (!foo.Hidden) counter++;
			Assert.AreEqual(1, counter);
			viewBuilder.FilterPool("", "");
			counter = 0;
			foreach (SuperVoice foo in viewBuilder.poolView)
				if (!foo.Hidden) counter++;
			Assert.AreEqual(1, counter);
		}

		[SetUp]
		public override void SetUp()
		{
			base.SetUp();
			viewBuilder = new VoiceViewBuilder();
			target      = new VoiceView();
			source      = new VoiceView();

			// Voices 2 and 3 sit in both views with different mrn values, while 1 and 4 each sit
			// in only one, giving DeltaView an insert, a delete and two changes.
			Voice v  = null;
			v        = new Voice();
			v.voiceId = "1";
			v.mrn    = "123";
			target.Add(v.voiceId, new SuperVoice(v));
			v        = new Voice();
			v.voiceId = "2";
			v.mrn    = "231";
			target.Add(v.voiceId, new SuperVoice(v));
			v        = new Voice();
			v.voiceId = "3";
			v.mrn    = "312";
			target.Add(v.voiceId, new SuperVoice(v));

			v        = new Voice();
			v.voiceId = "2";
			v.mrn    = "222";
			source.Add(v.voiceId, new SuperVoice(v));
			v        = new Voice();
			v.voiceId = "3";
			v.mrn    = "333";
			source.Add(v.voiceId, new SuperVoice(v));
			v        = new Voice();
			v.voiceId = "4";
			v.mrn    = "444";
			source.Add(v.voiceId, new SuperVoice(v));

			// Recreated for each test, so worktypes added by one test do not carry into the next.
			worktypesTranscribed = new Hashtable();
		}
	}
}
