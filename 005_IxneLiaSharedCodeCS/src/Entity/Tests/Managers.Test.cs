/*
 * Exercises the Managers entry point: authentication results, password change, grinding mock
 * download batches, the checks Grind enforces, and the Initialize/Destroy lifecycle. Manager state
 * carries over between tests. SetUp and TearDown therefore both call Destroy, and SetUp asserts
 * every manager is null before a test runs. Tests that need managers enable them before
 * Initialize.
 */
using System;
using System.Windows.Forms;
using NUnit.Framework;
using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS.Entity.Downloads;
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.Entity.Downloads.Tests;
using IxneLia.SharedCodeCS.Entity.TransAccounts;
using IxneLia.SharedCodeCS.Entity.Metadata;
using IxneLia.SharedCodeCS.Entity.Reports;
using IxneLia.SharedCodeCS.Entity.Voices;

namespace IxneLia.SharedCodeCS.Entity.Tests
{
	[TestFixture]
	public class ManagersTest : MockDownloadBatchTest
	{
		[Test]
		public void AuthenticateAndUserId_ValidCredentials()
		{
			Managers.Initialize();
			// Before authentication, UserId is -1 and the user name and account are null.
			Assert.AreEqual(-1, Managers.UserId);
			Assert.IsNull(Managers.Username);
			Assert.IsNull(Managers.UserAccount);

			Managers.Authenticate(UserNameIxnelia, PasswordIxnelia);
			Assert.AreNotEqual(-1, Managers.UserId);
			Assert.IsNotNull(Managers.Username);
			Assert.IsNotNull(Managers.UserAccount);
		}
		
		[Test]
		public void AuthenticateAndUserIdInvalidCredentials()
		{
			Managers.Initialize();
			Assert.AreEqual(-1, Managers.UserId);
			Assert.IsNull(Managers.Username);
			Assert.IsNull(Managers.UserAccount);

			// A wrong password leaves these unauthenticated values in place rather than throwing.
			Managers.Authenticate(UserNameIxnelia, "INVALIDPASSWORD");
			Assert.AreEqual(-1, Managers.UserId);
			Assert.IsNull(Managers.Username);
			Assert.IsNull(Managers.UserAccount);
		}
		
		[Test]
		public void ChangePassword()
		{
			Managers.Initialize();
			Managers.Authenticate(UserNameIxnelia, PasswordIxnelia);
			// The change is expected to fail for an unknown user, with the outcome read from
			// Result after DoCall.
			AsynchRequestHandlerChangePassword handler = Managers.ChangePassword("unknownuser", "invalidpassword", "invalidpassword");
			handler.DoCall();
			Assert.IsFalse(handler.Result);
		}
		
		[Test]
		public void MockGrind()
		{
			Managers.TransAccountManagerEnabled = true;
			Managers.VoiceManagerEnabled = true;
			Managers.DownloadManagerEnabled = true;
			Managers.AnnouncementManagerEnabled = true;
			Managers.Initialize();			
			// Setting the user id directly gives Grind the user it needs without a server login.
			// The primary batch is ground first, then the update batch.
			Managers.userId = 2319;
			Managers.Grind(PrimaryMockDownloadBatch);
			Managers.Grind(UpdateMockDownloadBatch);
		}
		
		
		[Test]
		public void Grind()
		{
			Managers.TransAccountManagerEnabled = true;
			Managers.VoiceManagerEnabled = true;
			Managers.DownloadManagerEnabled = true;
			Managers.AnnouncementManagerEnabled = true;
			Managers.Initialize();

			Managers.Authenticate(UserNameIxnelia, PasswordIxnelia);

			Managers.Grind(PrimaryMockDownloadBatch);
			Managers.Grind(UpdateMockDownloadBatch);
		}

		[Test]
		[ExpectedException(typeof(Exception))]
		public void Grind_VoiceManager_NoTransAccountManager()
		{
			// The voice manager is enabled without the trans account manager, so Grind is expected
			// to throw.
			Managers.VoiceManagerEnabled = true;
			Managers.Initialize();
			Managers.Grind(PrimaryMockDownloadBatch);
		}

		[Test]
		[ExpectedException(typeof(Exception))]
		public void Grind_ReportManager_NoTransAccountManager()
		{
			// The report manager is enabled without the trans account manager, so Grind is
			// expected to throw.
			Managers.ReportManagerEnabled = true;
			Managers.Initialize();

			Managers.Grind(PrimaryMockDownloadBatch);
		}

		[Test]
		[ExpectedException(typeof(Exception))]
		public void Grind_UserIdNotSet()
		{
			// Both required managers are enabled, but no user id is set, so Grind is expected to
			// throw.
			Managers.VoiceManagerEnabled = true;
			Managers.TransAccountManagerEnabled = true;
			Managers.Initialize();

			Managers.Grind(PrimaryMockDownloadBatch);
		}
		
		[Test]
		public void InitializeAndDestroy()
		{
			Managers.TransAccountManagerEnabled = true;
			Managers.ReportManagerEnabled = true;
			Managers.VoiceManagerEnabled = true;
			Managers.AnnouncementManagerEnabled = true;
			Managers.DownloadManagerEnabled = true;
			Managers.SearchResultManagerEnabled = true;
			Managers.AnnouncementManagerEnabled = true;
			Managers.Initialize();

			Assert.IsNotNull(Managers.TransAccountManager);
			Assert.IsNotNull(Managers.ReportManager);
			Assert.IsNotNull(Managers.VoiceManager);
			Assert.IsNotNull(Managers.AnnouncementManager);
			Assert.IsNotNull(Managers.DownloadManager);
			Assert.IsNotNull(Managers.SearchResultManager);
			Assert.IsNotNull(Managers.AnnouncementManager);

			Managers.Destroy();

			// Destroy also resets every enabled flag, so a later Initialize creates no managers
			// unless they are enabled again.
			Assert.IsFalse(Managers.TransAccountManagerEnabled);
			Assert.IsFalse(Managers.ReportManagerEnabled);
			Assert.IsFalse(Managers.VoiceManagerEnabled);
			Assert.IsFalse(Managers.AnnouncementManagerEnabled);
			Assert.IsFalse(Managers.DownloadManagerEnabled);
			Assert.IsFalse(Managers.SearchResultManagerEnabled);
			Assert.IsFalse(Managers.AnnouncementManagerEnabled);
		}

		[SetUp]
		public override void SetUp() 
		{
			base.SetUp();
			
			Managers.Destroy();
			
			Assert.IsNull(Managers.TransAccountManager);
			Assert.IsNull(Managers.ReportManager);
			Assert.IsNull(Managers.VoiceManager);			
			Assert.IsNull(Managers.AnnouncementManager);
			Assert.IsNull(Managers.DownloadManager);
			Assert.IsNull(Managers.AnnouncementManager);
		}
		
		[TearDown]
		public void TearDown()
		{
			Managers.Destroy();
		}
	}
}
