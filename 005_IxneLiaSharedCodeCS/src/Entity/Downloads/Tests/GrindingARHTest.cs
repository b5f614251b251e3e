/*
 * Checks how a GrindingARH interacts with the shared AutoDownloader, using
 * AsynchRequestHandlerWait, whose grinding step only waits WaitTimeMillis through
 * TransWrapper.wait. Each test begins the handler with a 1000 ms wait and checks state 500 ms in.
 * The downloader must be Stopped while grinding and Running after WaitForRequestToComplete, even
 * when it was stopped beforehand. Fixture setup mirrors DownloadManagerTest, and SetUp calls
 * Stop(true) so tests start from a stopped downloader.
 */
using System;
using NUnit.Framework;
using System.Threading;
using IxneLia.SharedCodeCS.WebService;
using IxneLia.SharedCodeCS.Util;

namespace IxneLia.SharedCodeCS.Entity.Downloads.Tests
{
	[TestFixture]
	public class GrindingARHTest : MockDownloadBatchTest
	{
		[Test]
		public void GrindingDoCall_DownloaderStartedWhileARHRunning()
		{
			AsynchRequestHandlerWait arh = new AsynchRequestHandlerWait();
			arh.transWrapper = new TransWrapper();
			// Any exception from Stop is ignored; only the state checked afterwards matters.
			try { Managers.DownloadManager.AutoDownloader.Stop(); }
			catch ( Exception ) { }

			arh.WaitTimeMillis = 1000;
			arh.Begin();
			Thread.Sleep( 500 );
			Assert.AreEqual( States.Stopped, Managers.DownloadManager.AutoDownloader.State );
			// A Start issued mid-grind takes effect at once and must still hold after the handler
			// finishes.
			Managers.DownloadManager.AutoDownloader.Start();
			Assert.AreEqual( States.Running, Managers.DownloadManager.AutoDownloader.State );

			arh.WaitForRequestToComplete();

			Assert.AreEqual( States.Running, Managers.DownloadManager.AutoDownloader.State );
		}

		[Test]
		public void GrindingDoCall_DownloaderAlreadyStopped()
		{
			AsynchRequestHandlerWait arh = new AsynchRequestHandlerWait();
			arh.transWrapper = new TransWrapper();
			try { Managers.DownloadManager.AutoDownloader.Stop(); }
			catch ( Exception ) { }

			arh.WaitTimeMillis = 1000;
			arh.Begin();
			Thread.Sleep( 500 );
			Assert.AreEqual( States.Stopped, Managers.DownloadManager.AutoDownloader.State );
			arh.WaitForRequestToComplete();
			// Although the downloader was stopped before the handler began, it is expected to be
			// running once the handler completes.
			Assert.AreEqual( States.Running, Managers.DownloadManager.AutoDownloader.State );
		}

		[Test]
		public void GrindingDoCall_NoDownloadRunning()
		{
			AsynchRequestHandlerWait arh = new AsynchRequestHandlerWait();
			arh.transWrapper = new TransWrapper();
			DateTime lastDownload = Managers.DownloadManager.AutoDownloader.LastDownload;
			Managers.DownloadManager.AutoDownloader.Start();
			Assert.IsFalse( arh.CancelledDownload );
			Assert.AreEqual( States.Running, Managers.DownloadManager.AutoDownloader.State );

			arh.WaitTimeMillis = 1000;
			arh.Begin();
			Thread.Sleep( 500 );
			Assert.AreEqual( States.Stopped, Managers.DownloadManager.AutoDownloader.State );
			Assert.IsFalse( arh.CancelledDownload );
			arh.WaitForRequestToComplete();
			Assert.AreEqual( States.Running, Managers.DownloadManager.AutoDownloader.State );
			Assert.IsFalse( arh.CancelledDownload );
			// With no download in flight, nothing is cancelled and LastDownload keeps the value
			// read before the run.
			Assert.AreEqual( lastDownload, Managers.DownloadManager.AutoDownloader.LastDownload );
		}

		[Test]
		public void GrindingDoCall_DownloadRunning()
		{
			AsynchRequestHandlerWait arh = new AsynchRequestHandlerWait();
			arh.transWrapper = new TransWrapper();
			DateTime lastDownload = Managers.DownloadManager.AutoDownloader.LastDownload;
			Managers.DownloadManager.AutoDownloader.Start();

			// A real download is started and given 100 ms to get going before the grinding handler
			// begins.
			AsynchRequestHandlerDownload arhDownload = Managers.DownloadManager.DownloadAsynch( false, new VoiceWorktype[0] );
			arhDownload.Begin();
			Thread.Sleep( 100 );
			Assert.IsFalse( arh.CancelledDownload );
			Assert.AreEqual( States.Running, Managers.DownloadManager.AutoDownloader.State );

			arh.WaitTimeMillis = 1000;
			arh.Begin();
			Thread.Sleep( 500 );
			Assert.AreEqual( States.Stopped, Managers.DownloadManager.AutoDownloader.State );
			// Grinding over a running download must cancel it.
			Assert.IsTrue( arh.CancelledDownload );
			arh.WaitForRequestToComplete();
			// After the cancel, the next download is expected about 10 s out: LastDownload plus
			// DownloadInterval minus now must fall between 8 and 12 s.
			DateTime newDownloadTime = Managers.DownloadManager.AutoDownloader.LastDownload.Add( Managers.DownloadManager.AutoDownloader.DownloadInterval );
			TimeSpan timeDiff = newDownloadTime.Subtract( DateTime.Now );
			Assert.IsTrue( timeDiff.TotalSeconds > 8 && timeDiff.TotalSeconds < 12 );
			Assert.AreEqual( States.Running, Managers.DownloadManager.AutoDownloader.State );
			Assert.IsTrue( arh.CancelledDownload );
		}

		[TestFixtureSetUp]
		public override void TestFixtureSetUp()
		{
			base.TestFixtureSetUp();
			Managers.DownloadManagerEnabled = true;
			Managers.Initialize();
			Managers.Authenticate( UserNameManager, PasswordManager );
		}

		[SetUp]
		public override void SetUp()
		{
			base.SetUp();
			try
			{
				Managers.DownloadManager.AutoDownloader.Stop( true );
			}
			catch ( Exception )
			{
			}
		}
		[TestFixtureTearDown]
		public void TestFixtureTearDown()
		{
			Managers.Destroy();
		}

		public class AsynchRequestHandlerWait : GrindingARH
		{
			/// <summary>
			/// The number of milliseconds GrindingDoCall waits; the tests use 1000 so that the 500
			/// ms checks fall mid-grind.
			/// </summary>
			public int WaitTimeMillis;

			public override void GrindingDoCall()
			{
				TransWrapper.wait( WaitTimeMillis );
			}
		}
	}
}
