/*
 * Drives DownloadManager through the shared Managers state, which is set up once per fixture.
 * TestFixtureSetUp enables the download manager, initializes Managers and authenticates with the
 * manager credentials from IxneLiaTest. TestFixtureTearDown destroys Managers. The tests track
 * ExecutingDownload around Begin and WaitForRequestToComplete, expect a second concurrent request
 * to fail, and count the StatusChanged events raised by DoCall runs.
 */
using System;
using NUnit.Framework;
using System.Threading;
using IxneLia.SharedCodeCS.WebService;
using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS.Util;

namespace IxneLia.SharedCodeCS.Entity.Downloads.Tests
{
	[TestFixture]
	public class DownloadManagerTest : IxneLiaTest
	{
		private int receivedStatusChangedEventCount;

		[Test]
		public void Manager_Interface()
		{
			DownloadManager sut = new DownloadManager();

			// A fresh manager starts with its AutoDownloader stopped; Start sets it running and
			// Destroy stops it again.
			Assert.AreEqual( States.Stopped, sut.AutoDownloader.State );
			sut.Start();
			Assert.AreEqual( States.Running, sut.AutoDownloader.State );
			sut.Destroy();
			Assert.AreEqual( States.Stopped, sut.AutoDownloader.State );
		}

		protected void arh_StatusChanged( object sender, DownloadStatusChangedEventArgs e )
		{
			receivedStatusChangedEventCount++;
			Log.logEvent( "Received event: " + e.Status );
		}


		[Test]
		public void DownloadAsynch_ExecutingDownload()
		{
			AsynchRequestHandlerDownload arh = Managers.DownloadManager.DownloadAsynch( false, new VoiceWorktype[0] );

			Assert.IsNull( Managers.DownloadManager.ExecutingDownload );
			arh.Begin();
			// The 100 ms pause lets the request claim ExecutingDownload before the check.
			Thread.Sleep( 100 );
			Assert.AreSame( arh, Managers.DownloadManager.ExecutingDownload );
			Assert.IsTrue( Managers.DownloadManager.IsDownloadExecuting );
			arh.WaitForRequestToComplete();
			Assert.IsNull( Managers.DownloadManager.ExecutingDownload );
			Assert.IsFalse( Managers.DownloadManager.IsDownloadExecuting );
		}

		[Test]
		public void DownloadAsynch_ExceptionTwoSimulRequests()
		{
			AsynchRequestHandlerDownload arh1 = Managers.DownloadManager.DownloadAsynch( false, new VoiceWorktype[0] );
			AsynchRequestHandlerDownload arh2 = Managers.DownloadManager.DownloadAsynch( false, new VoiceWorktype[0] );
			arh1.Begin();
			// arh1 is already executing when arh2 begins, so only arh2 should carry an exception.
			Thread.Sleep( 100 );
			arh2.Begin();
			arh1.WaitForRequestToComplete();
			arh2.WaitForRequestToComplete();
			Assert.IsNull( arh1.Exception );
			Assert.IsNotNull( arh2.Exception );
		}

		[Test]
		public void DownloadAsynch_IncludingEvents()
		{
			receivedStatusChangedEventCount = 0;
			AsynchRequestHandlerDownload arh = Managers.DownloadManager.DownloadAsynch(false, new VoiceWorktype[0]);
			arh.StatusChanged += new AsynchRequestHandlerDownload.StatusChangedEventHandler( arh_StatusChanged );
			// Result is read straight after DoCall with no wait, and even an empty worktype list
			// must produce six status changes.
			arh.DoCall();
			DownloadBatch result = arh.Result;

			Assert.AreEqual( 6, receivedStatusChangedEventCount );

			Assert.IsNotNull( result.UserRelationships );
			Assert.IsNotNull( result.GrantedVoiceWorktypes );
			Assert.IsNotNull( result.RevokedVoiceWorktypes );
			Assert.IsNotNull( result.RevokedVoices );
			Assert.IsNotNull( result.ModifiedVoices );
			Assert.IsNotNull( result.RejectedReports );
			Assert.IsNotNull( result.PreferredRules );

			receivedStatusChangedEventCount = 0;
			// Requests the union of the transcriptionist, transcription manager and QA reviewer
			// worktypes taken from the first result.
			arh = Managers.DownloadManager.DownloadAsynch( false, result.Add( result.UserRelationships.transcriptionistUR.voiceWorktypes,
				result.UserRelationships.transcriptionManagerUR.voiceWorktypes, result.UserRelationships.QAReviewerUR.voiceWorktypes ) );
			arh.StatusChanged += new AsynchRequestHandlerDownload.StatusChangedEventHandler( arh_StatusChanged );
			// With ModifiedLastModified set, the second call is expected to report seven status
			// changes instead of six.
			arh.ModifiedLastModified = DateTime.Now;

			arh.DoCall();
			Assert.AreEqual( 7, receivedStatusChangedEventCount );
		}

		[TestFixtureSetUp]
		public override void TestFixtureSetUp()
		{
			base.TestFixtureSetUp();
			// Enables the download manager, then initializes and authenticates, the same sequence
			// GrindingARHTest uses.
			Managers.DownloadManagerEnabled = true;
			Managers.Initialize();
			Managers.Authenticate( UserNameManager, PasswordManager );
		}
		[TestFixtureTearDown]
		public void TestFixtureTearDown()
		{
			Managers.Destroy();
		}

	}
}
