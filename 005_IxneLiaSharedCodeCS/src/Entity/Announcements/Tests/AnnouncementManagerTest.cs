/*
 * NUnit tests for AnnouncementManager, driven by the mock download batches that
 * MockDownloadBatchTest rebuilds before each test. SetUp creates a fresh manager and subscribes a
 * handler that records whether NewAnnouncements fired and with which argument. The tests then call
 * Grind or the ini persistence methods and check those recorded values.
 */
using System;
using System.IO;
using System.Threading;
using NUnit.Framework;
using IxneLia.SharedCodeCS.WebService;
using IxneLia.SharedCodeCS.Entity.Downloads.Tests;

namespace IxneLia.SharedCodeCS.Entity.Announcements.Tests
{
	[TestFixture]
	public class AnnouncementManagerTest : MockDownloadBatchTest
	{
		private AnnouncementManager am = null;
		private bool receivedNewAnnouncementsEvent = false;
		private EventArgs newAnnouncementsEventArg = null;

		protected void NewAnnouncements(object sender, EventArgs e)
		{
			receivedNewAnnouncementsEvent = true;
			newAnnouncementsEventArg = e;
		}

		[Test]
		public void Grind_WithEvents()
		{
			// MinValue makes the primary batch's announcement, which is dated DateTime.MinValue,
			// count as new.
			am.lastUpdated = DateTime.MinValue;
			am.Grind(PrimaryMockDownloadBatch);
			Assert.IsTrue(receivedNewAnnouncementsEvent);
			Assert.IsNotNull(newAnnouncementsEventArg);

			receivedNewAnnouncementsEvent = false;
			newAnnouncementsEventArg = null;
			// lastUpdated now holds the time of the first Grind, which is later than MinValue, so
			// nothing is new.
			am.Grind(PrimaryMockDownloadBatch);
			Assert.IsFalse(receivedNewAnnouncementsEvent);
			Assert.IsNull(newAnnouncementsEventArg);

			// The date string has whole-second precision while lastUpdated keeps fractions. A
			// Grind at 10:00:00.700 followed at once by an edit stamped 10:00:00 would compare as
			// older. Waiting one second makes the new stamp at least equal to the cutoff.
			Thread.Sleep(1000);
			((Announcement)PrimaryMockDownloadBatch.announcements[0]).lastModifiedDate = DateTime.Now.ToString();
			receivedNewAnnouncementsEvent = false;
			newAnnouncementsEventArg = null;
			am.Grind(PrimaryMockDownloadBatch);
			Assert.IsTrue(receivedNewAnnouncementsEvent);
			Assert.IsNotNull(newAnnouncementsEventArg);
		}

		[Test]
		public void GetAnnouncements()
		{
			// The constructor does not load announcements, so the list stays null until the first
			// Grind.
			Assert.IsNull(am.Announcements);
			am.Grind(PrimaryMockDownloadBatch);
			Assert.IsNotNull(am.Announcements);
		}

		[Test]
		public void IPersistable()
		{
			string filename = Path.Combine(base.TemporaryDirectory, "Announcements.ini");
			File.Delete(filename);
			Assert.IsFalse(File.Exists(filename));

			AnnouncementManager first = new AnnouncementManager();
			first.LoadFromPersistence(filename);
			// The file was just deleted, so the loaded value is expected to be the fallback of now
			// minus 24 hours, accepted within 10 seconds either side.
			DateTime lowerBound = DateTime.Now.Subtract(new TimeSpan(0, 24, 0, 10, 0));
			DateTime upperBound = DateTime.Now.Subtract(new TimeSpan(0, 23, 59, 50, 0));
			Assert.IsTrue(first.LastUpdated > lowerBound);
			Assert.IsTrue(first.LastUpdated < upperBound);

			DateTime saved = first.LastUpdated;
			first.SaveToPersistence(filename);
			Assert.IsTrue(File.Exists(filename));

			AnnouncementManager second = new AnnouncementManager();
			second.LoadFromPersistence(filename);
			// Exact equality holds because the fallback was itself parsed from text, so saved has
			// no fractional seconds to lose in the ToString round trip.
			Assert.AreEqual(saved, second.LastUpdated);
		}

		[SetUp]
		public override void SetUp()
		{
			base.SetUp();
			am = new AnnouncementManager();
			receivedNewAnnouncementsEvent = false;
			am.NewAnnouncements += new AnnouncementManager.NewAnnouncementsEventHandler(NewAnnouncements);
		}
	}
}
