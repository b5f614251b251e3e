/*
 * Checks voice lookups through the VoiceManager after signing in as vpmgr: a search by id and a
 * search of completed worktype 4001 voices; fetching voice 4300001, adding a note and rereading
 * its notes and history; worktype statistics computed from a held view and fetched as delayed
 * statistics; and the transcriptionists who can take worktype 4002, plus the managed list. Each
 * request handler is run with DoCall before its Result is read. A second test expects
 * InvalidPermissionsException for a voice of another account.
 */
using System;
using NUnit.Framework;
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.WebService.Tests;

namespace IxneLia.SharedCodeCS.Entity.Voices.Tests
{
	/// <summary>
	/// Voices looked up through Managers against the stand-in, as the manager vpmgr of bbmt:
	/// searches, one voice with its notes and history (4300001, which only this test changes),
	/// statistics of worktype 4001 (which no test changes) and transcriptionists.
	/// </summary>
	[TestFixture]
	public class VoiceLookupTest : StandInServerTest
	{
		[Test]
		public void LookUpVoicesStatisticsAndTranscriptionists()
		{
			// Signs in first, since Managers.VoiceManager is read on the next line.
			StartManagers("vpmgr", "vg-Pass1");
			VoiceManager voices = Managers.VoiceManager;
			VoiceSearchCriteria byId = new VoiceSearchCriteria();
			byId.voiceId = "4300001";
			AsynchRequestHandlerSearchVoices search = voices.SearchVoices(false, byId);
			search.DoCall();
			Assert.AreEqual(1, search.Result.Count);
			VoiceSearchCriteria completed = new VoiceSearchCriteria();
			completed.voiceWorktype = "4001";
			completed.searchCompleted = true;
			// The same criteria type is reused with searchCompleted set, and the first argument is
			// true where the id search passed false.
			search = voices.SearchVoices(true, completed);
			search.DoCall();
			Assert.AreEqual("4100008", ((SuperVoice)search.Result[0]).VoiceId);

			AsynchRequestHandlerGetVoice get = voices.GetVoice(4300001);
			get.DoCall();
			VoiceNote note = new VoiceNote();
			note.noteText = "Second opinion requested";
			// The note goes onto the Voice fetched above, and the notes are then reread from the
			// server.
			voices.AddVoiceNote(get.Result.Voice, note).DoCall();
			AsynchRequestHandlerGetNotesAndHistory notes = voices.GetNotesAndHistory(get.Result.Voice);
			notes.DoCall();
			// Two notes after adding one means the voice must hold exactly one note beforehand.
			Assert.AreEqual(2, notes.Result.Voice.voiceNote.Length);
			Assert.AreEqual("Note added", notes.Result.Voice.voiceHistory[1].action);

			VoiceStatistics operative = null;
			// Keeps the group whose Id is 4001; if no group has it, operative stays null and the
			// next line throws.
			foreach (VoiceStatistics s in voices.CalculateStatistics(voices.DictationManagementView, VoiceStatisticsBuilder.GroupBy.Worktype))
				if (s.Id == "4001") operative = s;
			Assert.AreEqual(2, operative.UnassignedCount);
			Assert.AreEqual(1, operative.QACount);
			// Unlike CalculateStatistics, this is a request whose Result is keyed by worktype id.
			AsynchRequestHandlerGetDelayedStats delayed = voices.GetDelayedStatistics(VoiceStatisticsBuilderDelayed.GroupBy.Worktype);
			delayed.DoCall();
			Assert.AreEqual(1, ((VoiceStatistics)delayed.Result["4001"]).CompletedCount);

			VoiceWorktype historyAndPhysical = new VoiceWorktype();
			historyAndPhysical.id = "4002";
			AsynchRequestHandlerGetMTsThatCanTranscribe mts = voices.GetTranscriptionistsThatCanTranscribe(historyAndPhysical);
			mts.DoCall();
			Assert.AreEqual("2802", mts.Result[0].id);
			// GetList is cast to ManagedTranscriptionistsAsynch so that it can be run with DoCall
			// and its Result read.
			ManagedTranscriptionistsAsynch managed = (ManagedTranscriptionistsAsynch)voices.ManagedTranscriptionists.GetList();
			managed.DoCall();
			Assert.IsTrue(managed.Result.Contains("2801") && managed.Result.Contains("2802"));
		}

		/// <summary>
		/// A voice outside the signed-in account must be refused with InvalidPermissionsException
		/// rather than returned.
		/// </summary>
		[Test, ExpectedException(typeof(InvalidPermissionsException))]
		public void VoiceOfAnotherAccountIsRefused()
		{
			StartManagers("vpmgr", "vg-Pass1");
			Managers.VoiceManager.GetVoice(3226148).DoCall();
		}
	}
}
