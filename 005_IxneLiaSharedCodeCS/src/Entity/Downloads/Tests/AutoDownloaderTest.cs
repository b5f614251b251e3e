/*
 * Checks AutoDownloader scheduling with NUnit. SetUp builds a fresh instance for each test, and
 * TearDown stops it with Stop(true). The tests shrink the intervals to seconds, count
 * DownloadStart events in al_DownloadStart, and write the static TransWrapper.lastActivity to
 * signal activity.
 */
using System;
using NUnit.Framework;
using System.Threading;
using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS.WebService;


namespace IxneLia.SharedCodeCS.Entity.Downloads.Tests
{
	[TestFixture]
	public class AutoDownloaderTest
	{
		private AutoDownloader al = null;
		private int downloadEventCount = 0;

		public void al_DownloadStart( object o, EventArgs e )
		{
			downloadEventCount++;
			TransWrapper.lastActivity = DateTime.Now;
		}

		[Test]
		public void SetNextDownload()
		{
			// With a 60 s interval, the last download 50 s ago and the next one wanted in 40 s,
			// lastDownload must become now minus 20 s, because 20 s ago plus 60 s is 40 s ahead.
			al.DownloadInterval = new TimeSpan( 0, 0, 60 );
			al.lastDownload = DateTime.Now.Subtract( new TimeSpan( 0, 0, 50 ) );
			al.SetNextDownload( new TimeSpan( 0, 0, 40 ) );
			Assert.AreEqual( DateTime.Now.Subtract( new TimeSpan( 0, 0, 20 ) ), al.lastDownload );
		}

		[Test]
		public void StartStop()
		{
			al.SleepMilliseconds = 100;
			al.HibernationInterval = new TimeSpan( 0, 0, 3 );
			al.DownloadInterval = new TimeSpan( 0, 0, 1 );
			downloadEventCount = 0;
			al.DownloadStart +=new AutoDownloader.DownloadStartEventHandler(al_DownloadStart);
			al.Start();
			Thread.Sleep( 250 );
			DateTime time = al.LastDownload;
			// Stop(true) followed by Start must keep the LastDownload value read after 250 ms.
			al.Stop( true );
			al.Start();
			Assert.AreEqual( time, al.LastDownload );
			al.Stop();
		}

		[Test]
		public void DoLoop()
		{
			al.SleepMilliseconds = 500;
			al.HibernationInterval = new TimeSpan( 0, 0, 3 );
			al.DownloadInterval = new TimeSpan( 0, 0, 1 );
			downloadEventCount = 0;
			al.DownloadStart += new AutoDownloader.DownloadStartEventHandler( al_DownloadStart );
			al.Start();
			// Four seconds outlast the 3 s hibernation interval, so downloads should have fired
			// and the loop should then have hibernated.
			Thread.Sleep( 4000 );
			Assert.IsTrue( downloadEventCount > 0, "At least one event should have been fired" );
			Assert.IsTrue( al.IsHibernating, "Hibernating for first time" );
			downloadEventCount = 0;
			Log.logEvent( "Trying to wake it" );
			int j = 0;
			// Refreshes lastActivity once a second, for up to ten tries, until hibernation ends.
			for ( ; j++ < 10 && al.IsHibernating; )
			{
				TransWrapper.lastActivity = DateTime.Now;
				Thread.Sleep( 1000 );
			}
			Assert.IsFalse( al.IsHibernating, "Not Hibernating, should have been woken up" );
			Assert.IsTrue( downloadEventCount > 0, "At least one event should have been fired" );
		}

		[Test]
		public void AreClose()
		{
			TimeSpan ts = new TimeSpan( 0, 0, 0, 1, 500 );
			DateTime source = DateTime.Now;
			DateTime target = source.Add( ts );
			// The two times are 1.5 s apart: a tolerance of 1.499 s fails, while 1.5 s and 1.501 s
			// pass, in both argument orders.
			Assert.IsFalse( al.AreClose( source, target, new TimeSpan( 0, 0, 0, 1, 499 ) ) );
			Assert.IsTrue( al.AreClose( source, target, new TimeSpan( 0, 0, 0, 1, 500 ) ) );
			Assert.IsTrue( al.AreClose(source,target,new TimeSpan(0,0,0,1,501)));
			Assert.IsFalse( al.AreClose( target, source, new TimeSpan( 0, 0, 0, 1, 499 ) ) );
			Assert.IsTrue( al.AreClose( target, source, new TimeSpan( 0, 0, 0, 1, 500 ) ) );
			Assert.IsTrue( al.AreClose( target, source, new TimeSpan( 0, 0, 0, 1, 501 ) ) );
		}

		[SetUp]
		public void SetUp()
		{
			al = new AutoDownloader();
		}

		[TearDown]
		public void TearDown()
		{
			// Exceptions from Stop are ignored so that cleanup cannot fail a test.
			try
			{
				al.Stop( true );
			}
			catch ( Exception )
			{
			}
			al = null;
		}
	}
}
