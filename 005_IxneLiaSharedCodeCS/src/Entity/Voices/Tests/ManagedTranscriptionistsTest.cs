/*
 * Tests the ManagedTranscriptionists list held by the global Managers VoiceManager, seeding its
 * remoteList by hand so GetList can answer from it. SetUp enables three managers, initializes and
 * authenticates them, then installs a two-entry list keyed "1" and "2"; because Managers is shared
 * static state, every test depends on this running first. GetList returns a task that is cast to
 * ManagedTranscriptionistsAsynch and run with DoCall before Result is read. The fixture teardown
 * destroys Managers once after all tests.
 */
using System;

using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS.Util;

using NUnit.Framework;

namespace IxneLia.SharedCodeCS.Entity.Voices.Tests
{
	[TestFixture()]
	public class ManagedTranscriptionistsTest : IxneLiaTest
	{
		[Test()]
		public void GetList_Local()
		{
			Assert.IsTrue(Managers.VoiceManager.ManagedTranscriptionists.IsRemoteListInitialized);

			// With the seeded list in place, the result is exactly the two hand-made entries.
			ManagedTranscriptionistsAsynch task = (ManagedTranscriptionistsAsynch)Managers.VoiceManager.ManagedTranscriptionists.GetList();
			task.DoCall();

			Assert.AreEqual(2,task.Result.Count);
			Assert.IsTrue(task.Result.Contains("1"));
			Assert.IsTrue(task.Result.Contains("2"));		
		
			Assert.IsTrue(Managers.VoiceManager.ManagedTranscriptionists.IsRemoteListInitialized);
		}

		[Test()]
		public void GetList_Remote()
		{
			// After a reset remoteList is null and flagged uninitialized; DoCall must then fill it
			// from GetList's own source.
			Managers.VoiceManager.ManagedTranscriptionists.ResetRemoteList();
			Assert.IsNull(Managers.VoiceManager.ManagedTranscriptionists.remoteList);
			Assert.IsFalse(Managers.VoiceManager.ManagedTranscriptionists.IsRemoteListInitialized);
			ManagedTranscriptionistsAsynch task = (ManagedTranscriptionistsAsynch)Managers.VoiceManager.ManagedTranscriptionists.GetList();
			task.DoCall();

			Assert.IsNotNull(Managers.VoiceManager.ManagedTranscriptionists.remoteList);
			Assert.IsNotNull(task.Result);		
		
			Assert.IsTrue(Managers.VoiceManager.ManagedTranscriptionists.IsRemoteListInitialized);
		}

		[Test()]
		public void ResetList()
		{
			// We've already manually set the remote list
			Assert.IsTrue(Managers.VoiceManager.ManagedTranscriptionists.IsRemoteListInitialized);
			
			// Kill the remote list then
			Managers.VoiceManager.ManagedTranscriptionists.ResetRemoteList();
			
			// Now grab it
			ManagedTranscriptionistsAsynch task = (ManagedTranscriptionistsAsynch)Managers.VoiceManager.ManagedTranscriptionists.GetList();
			task.DoCall();

			Assert.IsTrue(Managers.VoiceManager.ManagedTranscriptionists.IsRemoteListInitialized);
			
			// Reset
			Managers.VoiceManager.ManagedTranscriptionists.ResetRemoteList();
			// A second reset after reloading returns the flag to false, so reset works whether the
			// list was seeded or loaded.
			Assert.IsFalse(Managers.VoiceManager.ManagedTranscriptionists.IsRemoteListInitialized);
		}

		[SetUp()]
		public void SetUp()
		{
			Managers.VoiceManagerEnabled = true;
			Managers.TransAccountManagerEnabled = true;
			Managers.DownloadManagerEnabled = true;

			Managers.Initialize();
			// Authenticates with the credentials supplied by the IxneLiaTest base class.
			Managers.Authenticate( UserNameIxnelia, PasswordIxnelia);

			// Set up the remote list- we don't want to hit the network for it
			Managers.VoiceManager.ManagedTranscriptionists.remoteList = new KeyedList();
			
			Transcriptionist t1 = new Transcriptionist();
			t1.id = "1";
			Managers.VoiceManager.ManagedTranscriptionists.remoteList.Add(t1.id,t1);

			Transcriptionist t2 = new Transcriptionist();
			t2.id = "2";
			Managers.VoiceManager.ManagedTranscriptionists.remoteList.Add(t2.id,t2);
		}

		[TestFixtureTearDown()]
		public void TestFixtureTearDown()
		{
			Managers.Destroy();
		}
	}
}
