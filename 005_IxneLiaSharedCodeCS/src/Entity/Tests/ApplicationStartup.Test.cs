/*
 * Drives the full startup sequence against live services: it enables five managers, initializes,
 * authenticates, downloads and grinds a batch, then starts the managers in a fixed order. The test
 * passes when no step throws.
 */
using System.Windows.Forms;
using NUnit.Framework;
using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS.WebService;
using IxneLia.SharedCodeCS.Entity.TransAccounts;
using IxneLia.SharedCodeCS.Entity.Downloads;
using IxneLia.SharedCodeCS.Entity.Voices;
using IxneLia.SharedCodeCS.Entity.Reports;
using IxneLia.SharedCodeCS.Entity.Announcements;

using IxneLia.WordController2;

namespace IxneLia.SharedCodeCS.Entity.Tests
{
	[TestFixture]
	public class ApplicationStartupTest : IxneLiaTest
	{
		[Test]
		public void ApplicationStartup()
		{
			// initialization
			Managers.TransAccountManagerEnabled = true;
			Managers.DownloadManagerEnabled = true;
			Managers.ReportManagerEnabled = true;
			Managers.VoiceManagerEnabled = true;
			Managers.AnnouncementManagerEnabled = true;
			
			Managers.Initialize();
			Managers.Authenticate(UserNameManager, PasswordManager);
			
			
			// Grind Download
			AsynchRequestHandlerDownload handlerDownload = Managers.DownloadManager.DownloadAsynch(false, new VoiceWorktype[0]);
			handlerDownload.DoCall();
			// Result is read right after DoCall, so the download batch is complete before Grind
			// receives it.
			DownloadBatch downloadBatch = handlerDownload.Result;
			Managers.Grind(downloadBatch);
			
			// set word controller 
			Managers.ReportManager.WordController = WordController2.WordControllerFactory.getWordController();
			
			// legacy bug - Report start must be called first because Report.Start modifies Report.worktypes
			Managers.TransAccountManager.Start();
			Managers.ReportManager.Start();
			
			// grind loacal reports
			AsynchRequestHandler handlerReports = Managers.ReportManager.LocalReports.Load();
			handlerReports.DoCall();
			
			// VoiceManager receives the local reports loaded just above before it starts, so that
			// load has to come first.
			Managers.VoiceManager.localReports = Managers.ReportManager.LocalReports;
			Managers.VoiceManager.Start();

			// Start remaining Managers
			Managers.DownloadManager.Start();
			Managers.AnnouncementManager.Start();
		}


		[TestFixtureTearDown()]
		public void TestFixtureTearDown() 
		{
			// Runs once after the whole fixture and clears the shared manager state.
			Managers.Destroy();
		}
	}
}
