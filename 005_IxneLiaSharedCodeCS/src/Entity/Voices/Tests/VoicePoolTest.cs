using System.Collections;
using NUnit.Framework;
using IxneLia.SharedCodeCS.WebService.Tests;

namespace IxneLia.SharedCodeCS.Entity.Voices.Tests
{
	/// <summary>
	/// The voice pool actions through Managers against the stand-in, on the voices 42000nn of
	/// bbmt that only these tests change: a transcriptionist's (vpmt, worktype 4002) and a
	/// manager's (vpmgr).
	/// </summary>
	[TestFixture]
	public class VoicePoolTest : StandInServerTest
	{
		VoiceManager voices;

		SuperVoice Held(string voiceId)
		{
			return (SuperVoice)voices.AllView[voiceId];
		}

		Voice[] Of(string voiceId)
		{
			return new Voice[] { Held(voiceId).Voice };
		}

		[Test]
		public void TranscriptionistWorksThePool()
		{
			StartManagers("vpmt", "vp-Pass1");
			voices = Managers.VoiceManager;
			AsynchRequestHandlerSelect select = voices.Select(Held("4200001"));
			select.DoCall();
			Assert.AreEqual(select.Result[0].SUCCESS, select.Result[0].status);
			Assert.IsTrue(voices.SelectedView.Contains("4200001"));
			Assert.IsFalse(voices.PoolView.Contains("4200001"));

			// In progress by dlmt: refused, and it stays out of the selected view.
			select = voices.Select(Held("4200002"));
			select.DoCall();
			Assert.AreEqual(select.Result[0].FAILURE, select.Result[0].status);
			Assert.IsFalse(voices.SelectedView.Contains("4200002"));

			voices.Suspend(Of("4200001")).DoCall();
			Assert.AreEqual(SuperVoice.Statuses.Suspended, Held("4200001").Status);
			Assert.IsTrue(voices.SelectedView.Contains("4200001"));

			voices.Select(Held("4200004")).DoCall();
			VoiceNote note = new VoiceNote();
			note.noteText = "Patient name not dictated";
			voices.Incomplete(Of("4200004"), note, -1).DoCall();
			Assert.IsTrue(voices.PoolView.Contains("4200004"));
			AsynchRequestHandlerGetVoice onServer = voices.GetVoice(4200004);
			onServer.DoCall();
			Assert.IsTrue(onServer.Result.Voice.incompleted);
			Assert.AreEqual(1, onServer.Result.Voice.noteCount);

			// Incompleted voices are no candidates: the oldest other pool voice is taken.
			AsynchRequestHandlerAutoSelect auto = voices.AutoSelect(5);
			auto.DoCall();
			Assert.AreEqual("4200003", voices.SelectedView.GetInProgressVoice().VoiceId);

			voices.SendQA(Of("4200003")).DoCall();
			Assert.IsFalse(voices.SelectedView.Contains("4200003"));

			voices.Select(Held("4200001")).DoCall();
			voices.Complete(Of("4200001")).DoCall();
			Assert.IsFalse(voices.AllView.Contains("4200001"));

			// The pool keeps the user's sort through the next download and grind.
			voices.SortPool(SortCriteria.SortFields.CreationDate, SortCriteria.SortDirections.Descending);
			ArrayList sorted = voices.PoolView.GetArrayList();
			Downloads.AsynchRequestHandlerDownload download = Managers.DownloadManager.DownloadAsynch(false,
				voices.RevokedLastModified, voices.ModifiedLastModified, Managers.TransAccountManager.GetVoiceWorktypes());
			download.DoCall();
			Managers.Grind(download.Result);
			CollectionAssert.AreEqual(sorted, voices.PoolView.GetArrayList());

			// A pool voice without a dictating physician is sorted, filtered and counted with the others.
			Held("4200004").voice.dictatingPhysician = null;
			voices.SortPool(SortCriteria.SortFields.DictatingName, SortCriteria.SortDirections.Ascending);
			voices.FilterPool("", "P300");
			Assert.IsTrue(Held("4200004").Hidden);
			foreach (VoiceStatistics stats in voices.CalculateStatistics(voices.PoolView, VoiceStatisticsBuilder.GroupBy.DictatingPhysician))
				Assert.IsNotEmpty(stats.Id);
		}

		[Test]
		public void ManagerMovesVoices()
		{
			StartManagers("vpmgr", "vg-Pass1");
			voices = Managers.VoiceManager;
			voices.ReturnToPool(Of("4200005")).DoCall();
			Assert.AreEqual(SuperVoice.Statuses.Available, Held("4200005").Status);

			voices.Reserve(Of("4200006"), 2801).DoCall();
			Assert.AreEqual(SuperVoice.Statuses.Reserved, Held("4200006").Status);
			Assert.AreEqual("2801", Held("4200006").Voice.transcriptionist.id);

			voices.Update(new SuperVoice[] { Held("4200007") }, "4003", "P300", "1", "B777").DoCall();
			Assert.AreEqual("4003", Held("4200007").Voice.worktype.id);
			Assert.AreEqual(SuperVoice.Priorities.High, Held("4200007").Priority);
			Assert.AreEqual("B777", Held("4200007").Voice.mrn);

			Assert.IsTrue(voices.QAView.Contains("4200008"));
			voices.Complete(Of("4200008")).DoCall();
			Assert.IsFalse(voices.QAView.Contains("4200008"));

			// Returned to Telsarix, the voice leaves at the next download, as revoked.
			voices.ReturnToTelsarix(Of("4200009")).DoCall();
			Downloads.AsynchRequestHandlerDownload download = Managers.DownloadManager.DownloadAsynch(false,
				voices.RevokedLastModified, voices.ModifiedLastModified, Managers.TransAccountManager.GetVoiceWorktypes());
			download.DoCall();
			Managers.Grind(download.Result);
			Assert.IsFalse(voices.AllView.Contains("4200009"));
		}
	}
}
