/*
 * Exercises the download manager as dlmt. The first login sorts the bbmt voices into the voice
 * manager's views. A later download sends the last-modified stamps and reports granted and revoked
 * worktypes, which a registered dynamic view picks up after the grind. Two overlapping downloads
 * leave the second one failed, and a request that cannot run beside a download cancels it. A
 * second test drives AutoDownloader's timer and the DisableAutoDownloader setting.
 */
using System;
using System.Threading;
using NUnit.Framework;
using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS.Entity.Voices;
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.WebService;
using IxneLia.SharedCodeCS.WebService.Tests;

namespace IxneLia.SharedCodeCS.Entity.Downloads.Tests
{
	/// <summary>
	/// Downloads and grinds through Managers against the stand-in as dlmt, transcriptionist and QA
	/// reviewer of worktype 4001 in bbmt, whose voices 41000nn no other test changes.
	/// </summary>
	[TestFixture]
	public class DownloadAndGrindTest : StandInServerTest
	{
		[Test]
		public void DownloadGrindAndDownloadAgain()
		{
			StartManagers("dlmt", "dl-Pass1");
			VoiceManager voices = Managers.VoiceManager;
			Assert.IsTrue(voices.PoolView.Contains("4100001"));
			Assert.IsTrue(voices.PreferredView.Contains("4100003"), "the rule for P301");
			Assert.IsFalse(voices.PoolView.Contains("4100003"));
			Assert.IsTrue(voices.ReservedView.Contains("4100005"));
			Assert.IsTrue(voices.SelectedView.Contains("4100006"));
			Assert.IsTrue(voices.QAView.Contains("4100007"));
			Assert.IsTrue(voices.AllView.Contains("4100004"), "in progress by another");
			Assert.IsFalse(voices.AllView.Contains("4100008"), "completed");
			Assert.AreEqual(6, voices.DictationManagementView.Count);
			Assert.AreEqual(6, Managers.VoiceCount);

			// A dynamic view is rebuilt by every grind; the later download reports 4001 as newly
			// granted and 4002, which the caller still held, as revoked.
			VoiceView byLeePark = new VoiceView();
			// Filters on the single MD P300; after the grind 4100001 matches and 4100003 is kept
			// out.
			byLeePark.Filter.MDFilter.Add("P300", "P300");
			voices.DynamicViews.RegisterDynamicView(byLeePark);
			VoiceWorktype held = new VoiceWorktype();
			held.id = "4002";
			// The stamps from the first download ask only for changes since then, and the list
			// names the worktypes the caller already holds.
			AsynchRequestHandlerDownload later = Managers.DownloadManager.DownloadAsynch(false, voices.RevokedLastModified, voices.ModifiedLastModified, new VoiceWorktype[] { held });
			later.DoCall();
			Assert.AreEqual("4001", later.Result.GrantedVoiceWorktypes[0].id);
			Assert.AreEqual("4002", later.Result.RevokedVoiceWorktypes[0].id);
			Assert.IsTrue(later.Result.NewWorktypesVoices.Contains("4100001"));
			Managers.Grind(later.Result);
			Assert.IsTrue(byLeePark.Contains("4100001"));
			Assert.IsFalse(byLeePark.Contains("4100003"));

			// A download started while one runs fails.
			AsynchRequestHandlerDownload first = Managers.DownloadManager.DownloadAsynch(false, new VoiceWorktype[0]);
			AsynchRequestHandlerDownload second = Managers.DownloadManager.DownloadAsynch(false, new VoiceWorktype[0]);
			// The second download is started from inside the first one's status change, so the two
			// overlap; the Pending check keeps later status changes from beginning it again.
			first.StatusChanged += delegate
			{
				if (second.Status == AsynchRequestHandler.Statuses.Pending)
				{
					second.Begin();
					second.WaitForRequestToComplete();
				}
			};
			first.DoCall();
			Assert.IsNotNull(first.Result);
			Assert.AreEqual(AsynchRequestHandler.Statuses.Failed, second.Status);

			// A request that must not run alongside a download cancels it and waits for its end.
			AsynchRequestHandlerDownload running = Managers.DownloadManager.DownloadAsynch(false, new VoiceWorktype[0]);
			ManualResetEvent reported = new ManualResetEvent(false);
			// Sleeping in the handler holds the download in its running phase long enough for the
			// request below to find it executing.
			running.StatusChanged += delegate { reported.Set(); Thread.Sleep(300); };
			running.Begin();
			Assert.IsTrue(reported.WaitOne(5000));
			GrindingARHTest.AsynchRequestHandlerWait request = new GrindingARHTest.AsynchRequestHandlerWait();
			request.transWrapper = new TransWrapper();
			request.DoCall();
			Assert.IsTrue(request.CancelledDownload);
			// DoCall returns only after the cancelled download has ended, so IsDownloadExecuting
			// is already false here.
			Assert.IsFalse(Managers.DownloadManager.IsDownloadExecuting);
			running.WaitForRequestToComplete();
			Assert.AreEqual(AsynchRequestHandler.Statuses.Cancelled, running.Status);
		}

		[Test]
		public void AutoDownloaderRaisesDownloadStartUnlessDisabled()
		{
			Managers.Destroy();
			Managers.DownloadManagerEnabled = true;
			Managers.Initialize();
			AutoDownloader auto = Managers.DownloadManager.AutoDownloader;
			// A 100 ms sleep lets the timer notice SetNextDownload(TimeSpan.Zero) quickly; before
			// that call, nothing may start within 500 ms.
			auto.SleepMilliseconds = 100;
			ManualResetEvent started = new ManualResetEvent(false);
			auto.DownloadStart += delegate { started.Set(); };
			Managers.DownloadManager.Start();
			Assert.IsFalse(started.WaitOne(500), "the interval has not passed");
			auto.SetNextDownload(TimeSpan.Zero);
			Assert.IsTrue(started.WaitOne(3000));
			Managers.Destroy();

			// The setting is made before Initialize, so the new download manager sees it and its
			// AutoDownloader stays Stopped even after Start.
			Config.SetSetting("Options", "DisableAutoDownloader", "Yes");
			Managers.DownloadManagerEnabled = true;
			Managers.Initialize();
			Managers.DownloadManager.Start();
			Assert.AreEqual(States.Stopped, Managers.DownloadManager.AutoDownloader.State);
		}
	}
}
