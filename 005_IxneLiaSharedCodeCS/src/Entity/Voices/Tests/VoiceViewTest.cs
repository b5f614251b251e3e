/*
 * Checks the distinct-value lists a VoiceView reports, using the all view that SetUp builds from
 * the mock batch. Each test counts distinct accounts, physicians, statuses, transcriptionists or
 * worktypes by hand with a KeyedList, and that count must equal the count from the matching Get
 * method. Most tests also pin which entry sits at fixed positions, so those indexes depend on both
 * the mock data and the order the Get methods return.
 */
using System;
using IxneLia.SharedCodeCS.Entity.Physicians;
using IxneLia.SharedCodeCS.Entity.Downloads.Tests;
using IxneLia.SharedCodeCS.Entity.Transcriptionists;
using IxneLia.SharedCodeCS.Entity.TransAccounts;
using IxneLia.SharedCodeCS.Entity.VoiceWorktypes;
using IxneLia.SharedCodeCS.Util;

namespace IxneLia.SharedCodeCS.Entity.Voices.Tests
{
	using NUnit.Framework;

	[TestFixture]
	public class VoiceViewTest : MockDownloadBatchTest
	{
		private VoiceViewBuilder vb;
		private VoiceView vv;
		[Test]
		public void GetAccounts()
		{
			int count = 0;
			KeyedList transAccounts = new KeyedList();

			// The Contains check guards each Add, so only the first voice with a given account is
			// counted.
			foreach (SuperVoice v in vv)
			{
				if (!transAccounts.Contains(v.voice.transAccount))
				{
					transAccounts.Add(v.voice.transAccount, v.voice.transAccount);
					count++;
				}
			}

			Assert.AreEqual(count, vv.GetAccounts().Count);
			KeyedList superTransAccounts = vv.GetAccounts();
			Assert.AreEqual("aamt", ((SuperTransAccount) superTransAccounts[0]).TransAccount.name);               // index[0]
			Assert.AreEqual("fcspc", ((SuperTransAccount) superTransAccounts[5]).TransAccount.name);
		}

		[Test]
		public void GetPhysicians()
		{
			int count = 0;
			KeyedList physicians = new KeyedList();

			foreach (SuperVoice v in vv)
			{
				if (!physicians.Contains(v.voice.dictatingPhysician.id))
				{
					physicians.Add(v.voice.dictatingPhysician.id, v.voice.dictatingPhysician);
					count++;
				}
			}

			Assert.AreEqual(count, vv.GetDictatingPhysicians().Count);
			KeyedList superPhysicians = vv.GetDictatingPhysicians();
			Assert.AreEqual("2043", ((SuperPhysician) superPhysicians[0]).Physician.id);                // index[0]
			Assert.AreEqual("23769", ((SuperPhysician) superPhysicians[8]).Physician.id);
		}

		[Test]
		public void GetStatuses()
		{
			int count = 0;
			KeyedList statuses = new KeyedList();

			foreach (SuperVoice v in vv)
			{
				// Statuses are keyed by the SuperVoice Status property rather than the raw voice
				// field, and this test checks the count only.
				if (!statuses.Contains(v.Status))
				{
					statuses.Add(v.Status, v.Status);
					count++;
				}
			}

			Assert.AreEqual(count, vv.GetStatuses().Count);
		}

		[Test]
		public void GetTranscriptionists()
		{
			int count = 0;
			KeyedList transcriptionists = new KeyedList();

			foreach (SuperVoice v in vv)
			{
				if (!transcriptionists.Contains(v.voice.transcriptionist.id))
				{
					transcriptionists.Add(v.voice.transcriptionist.id, v.voice.transcriptionist);
					count++;
				}
			}

			Assert.AreEqual(count, vv.GetTranscriptionists().Count);
			KeyedList superTranscriptionists = vv.GetTranscriptionists();
			// Entries come back as SuperTranscriptionist wrappers, so the id is read through their
			// Transcriptionist.
			Assert.AreEqual("-1", ((SuperTranscriptionist) superTranscriptionists[0]).Transcriptionist.id);             // index[0]
			Assert.AreEqual("1005", ((SuperTranscriptionist) superTranscriptionists[13]).Transcriptionist.id);
		}

		[Test]
		public void GetWorktypes()
		{
			int count = 0;
			KeyedList worktypes = new KeyedList();

			foreach (SuperVoice v in vv)
			{
				if (!worktypes.Contains(v.voice.worktype.id))
				{
					worktypes.Add(v.voice.worktype.id, v.voice.worktype);
					count++;
				}
			}

			Assert.AreEqual(count, vv.GetWorktypes().Count);
			KeyedList superWorktypes = vv.GetWorktypes();
			Assert.AreEqual("2087", ((SuperVoiceWorktype) superWorktypes[0]).VoiceWorktype.id);              // index[0]
			Assert.AreEqual("2083", ((SuperVoiceWorktype) superWorktypes[9]).VoiceWorktype.id);
		}

		[SetUp]
		public override void SetUp()
		{
			base.SetUp();
			// AllView stays null until BuildAllView runs, so the view must be built before it is
			// read.
			vb = new VoiceViewBuilder();
			vb.BuildAllView(PrimaryMockDownloadBatch.ModifiedVoices);
			vv = vb.AllView;
		}
	}
}
