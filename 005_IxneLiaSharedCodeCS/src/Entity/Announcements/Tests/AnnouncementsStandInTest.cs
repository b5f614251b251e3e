/*
 * Checks announcement downloads end to end. A DateLastUpdated written into the announcement
 * manager's persistence file before startup bounds what counts as new. One download raises
 * NewAnnouncements once, and a repeat raises nothing. LastUpdated then survives a Destroy and
 * restart of the managers.
 */
using System;
using System.IO;
using NUnit.Framework;
using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS.Entity.Downloads;
using IxneLia.SharedCodeCS.WebService.Tests;

namespace IxneLia.SharedCodeCS.Entity.Announcements.Tests
{
	/// <summary>
	/// Announcements downloaded through Managers from the stand-in, whose enabled announcement is
	/// dated 03/10/2002; LastUpdated starts from a date written before it into the manager's file.
	/// </summary>
	[TestFixture]
	public class AnnouncementsStandInTest : StandInServerTest
	{
		/// <summary>
		/// Enables only the announcement and download managers before Initialize; calling it again
		/// after Destroy reruns initialization from the persisted file.
		/// </summary>
		static void Start()
		{
			Managers.AnnouncementManagerEnabled = true;
			Managers.DownloadManagerEnabled = true;
			Managers.Initialize();
		}

		static void DownloadAndGrind()
		{
			Managers.Authenticate(UserName, Password);
			AsynchRequestHandlerDownload download = Managers.DownloadManager.DownloadAsynch(false, new VoiceWorktype[0]);
			download.DoCall();
			Managers.Grind(download.Result);
		}

		[Test]
		public void NewAnnouncementsAndLastUpdatedKept()
		{
			string persistence = new AnnouncementManager().PersistenceFilename;
			Directory.CreateDirectory(Path.GetDirectoryName(persistence));
			// This is written before Start, so initialization starts LastUpdated from a date that
			// falls before the server's enabled announcement.
			Assert.IsTrue(new IniFile(persistence).setIniParameter("AnnouncementManager", "DateLastUpdated", new DateTime(2002, 3, 1).ToString()));
			Start();
			int raised = 0;
			Managers.AnnouncementManager.NewAnnouncements += delegate { raised++; };
			DownloadAndGrind();
			Assert.AreEqual(1, raised);
			Assert.AreEqual(1, Managers.AnnouncementManager.Announcements.Count);
			DownloadAndGrind();
			Assert.AreEqual(1, raised, "nothing newer than the last download");

			string lastUpdated = Managers.AnnouncementManager.LastUpdated.ToString();
			Managers.Destroy();
			Start();
			Assert.AreEqual(lastUpdated, Managers.AnnouncementManager.LastUpdated.ToString());
		}
	}
}
