/*
 * Three tests sign in with only the trans account and download managers enabled, then download
 * once and grind the batch into Managers. The first test checks roles and settings, the template
 * file cache with its replace confirmation, account settings kept across Destroy and Start, and
 * the effect of grinding another user's download. The second creates a referring account, finds it
 * by name, associates it with bbmt with fax routing, and reads physicians and report worktypes.
 * The third expects an association with aamt to be refused.
 */
using System;
using System.IO;
using NUnit.Framework;
using IxneLia.SharedCodeCS.Entity.Downloads;
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.WebService;
using IxneLia.SharedCodeCS.WebService.Tests;

namespace IxneLia.SharedCodeCS.Entity.TransAccounts.Tests
{
	/// <summary>
	/// The trans accounts through Managers (accounts and downloads only) against the stand-in, as
	/// vpmgr, manager of bbmt, and noperm, transcriptionist of demo.
	/// </summary>
	[TestFixture]
	public class TransAccountsStandInTest : StandInServerTest
	{
		/// <summary>
		/// The expected content of the downloaded template, CRLF line ending included, compared
		/// with ReadAllText.
		/// </summary>
		const string EastsideTemplate = "Eastside operative note template\r\n";

		/// <summary>
		/// The Enabled flags are set before Initialize builds the managers; the download and grind
		/// follow the sign-in.
		/// </summary>
		static void SignIn(string user, string password)
		{
			Managers.TransAccountManagerEnabled = true;
			Managers.DownloadManagerEnabled = true;
			Managers.Initialize();
			DownloadAndGrind(user, password);
		}

		static void DownloadAndGrind(string user, string password)
		{
			Managers.Authenticate(user, password);
			// The batch from the download is given to Managers.Grind, which fills the managers the
			// tests then query.
			AsynchRequestHandlerDownload download = Managers.DownloadManager.DownloadAsynch(false, new VoiceWorktype[0]);
			download.DoCall();
			Managers.Grind(download.Result);
		}

		[Test]
		public void AccountsGroundTemplatesAndKept()
		{
			SignIn("vpmgr", "vg-Pass1");
			TransAccountManager accounts = Managers.TransAccountManager;
			Assert.IsTrue(accounts.GetTransAccounts(RoleFilter.Manager).Contains("bbmt"));
			Assert.IsTrue(accounts.GetTransAccounts(RoleFilter.QAManagement).Contains("bbmt"));
			// vpmgr holds bbmt as manager and QA management but has no transcriptionist account.
			Assert.AreEqual(0, accounts.GetTransAccounts(RoleFilter.Transcriptionist).Count);
			SuperTransAccount eastside = accounts.GetTransAccount("bbmt");
			Assert.AreEqual(2000, eastside.Settings.GetSetting(TransAccountSettings.DataSetMaxResultsDictatingPhysicians, 0));

			// Downloaded when missing; replaced, once confirmed, when changed here.
			string template = Path.Combine(eastside.Templates.TemplateDirectory, "Eastside.dot");
			// Deleting the file first means GetList has to download it.
			if (File.Exists(template)) File.Delete(template);
			eastside.Templates.GetList().DoCall();
			Assert.AreEqual(EastsideTemplate, File.ReadAllText(template));
			File.WriteAllText(template, "changed here");
			// Each refresh is preceded by ResetRemoteList, and the GetList that follows checks the
			// locally changed file against the server's copy.
			eastside.Templates.ResetRemoteList();
			AsynchRequestHandlerGetTemplates refresh = (AsynchRequestHandlerGetTemplates)eastside.Templates.GetList();
			// Whenever the handler asks to confirm a replace, it is answered yes, so the server's
			// text overwrites the local edit.
			refresh.Update += delegate(object sender, TemplateEventArgs e) { e.ConfirmReplaceResponse = e.ConfirmReplace; };
			refresh.DoCall();
			Assert.AreEqual(EastsideTemplate, File.ReadAllText(template));
			// Declined, the replacement is asked for once and the file stays.
			File.WriteAllText(template, "changed here");
			eastside.Templates.ResetRemoteList();
			refresh = (AsynchRequestHandlerGetTemplates)eastside.Templates.GetList();
			int asked = 0;
			// This handler never sets ConfirmReplaceResponse, so the replacement is declined; it
			// only counts how many times it is asked.
			refresh.Update += delegate(object sender, TemplateEventArgs e) { if (e.ConfirmReplace) asked++; };
			refresh.DoCall();
			Assert.AreEqual(1, asked);
			Assert.AreEqual("changed here", File.ReadAllText(template));

			// Saved under the Accounts folder at Destroy, loaded back at Start.
			eastside.Templates.DefaultTemplateFilename = "Eastside.dot";
			Managers.Destroy();
			Assert.IsTrue(File.Exists(Path.Combine(Path.Combine(accounts.PersistenceDirectory, "bbmt"), "bbmt.ini")));
			SignIn("vpmgr", "vg-Pass1");
			// SignIn initializes Managers again, and Start then reads the saved default back from
			// the ini file.
			Managers.TransAccountManager.Start();
			Assert.AreEqual("Eastside.dot", Managers.TransAccountManager.GetTransAccount("bbmt").Templates.DefaultTemplateFilename);

			// Another user's relationships add demo and prune bbmt.
			DownloadAndGrind("noperm", "np-Pass1");
			Assert.IsTrue(Managers.TransAccountManager.GetTransAccounts(RoleFilter.Transcriptionist).Contains("demo"));
			Assert.IsFalse(Managers.TransAccountManager.TransAccountExists("bbmt"));
		}

		[Test]
		public void AccountsPhysiciansAndReportWorktypes()
		{
			SignIn("vpmgr", "vg-Pass1");
			TransAccountManager accounts = Managers.TransAccountManager;
			Account referring = new Account();
			referring.firstName = "Ida";
			referring.lastName = "Faxon";
			AsynchRequestHandlerCreateAccount create = accounts.CreateAccount(referring);
			create.DoCall();
			// A creationDate on the result shows the server created the account.
			Assert.IsNotNull(create.Result.creationDate);

			AccountSearchCriteria byName = new AccountSearchCriteria();
			byName.searchByName = true;
			// Searching by the partial last name "Fax" finds the new account as the last result.
			byName.lastName = "Fax";
			AsynchRequestHandlerSearchAccounts search = accounts.SearchAccounts(byName);
			search.DoCall();
			Assert.AreEqual(create.Result.accountId, ((Account)search.Result[search.Result.Count - 1]).accountId);

			AccountRouting routing = new AccountRouting();
			routing.transAccount = "bbmt";
			routing.faxNumber = "5550100199";
			routing.faxingEnabled = true;
			accounts.CreateReferringAccountAssociation(create.Result, new AccountRouting[] { routing }).DoCall();
			PhysicianSearchCriteria referringOnes = new PhysicianSearchCriteria();
			referringOnes.physicianType = TransWrapper.PHYSICIAN_REFERRING;
			referringOnes.id = create.Result.accountId.ToString();
			// The physician search goes straight through the manager's transWrapper by account ID,
			// and its fax number is the one set in the routing.
			Assert.AreEqual("5550100199", ((Physician)accounts.transWrapper.SearchPhysicians(referringOnes)[0]).faxNumber);

			// The referring account is no dictating physician of bbmt.
			TransAccount[] eastside = new TransAccount[] { accounts.GetTransAccount("bbmt").TransAccount };
			AsynchRequestHandlerGetDictatingPhysicians dictating = accounts.GetDictatingPhysicians(eastside, false);
			dictating.DoCall();
			// After the association, bbmt still has exactly two dictating physicians.
			Assert.AreEqual(2, dictating.Result.Count);
			Assert.AreEqual("OP", ((ReportWorktype)accounts.GetReportWorktypes(eastside)[0]).name);
		}

		/// <summary>
		/// The test passes only if the call throws InvalidPermissionsException. vpmgr's own account
		/// is to be routed to aamt, which is not among its ground accounts.
		/// </summary>
		[Test, ExpectedException(typeof(InvalidPermissionsException))]
		public void AssociationWithAnotherTransAccountIsRefused()
		{
			SignIn("vpmgr", "vg-Pass1");
			AccountRouting routing = new AccountRouting();
			routing.transAccount = "aamt";
			Managers.TransAccountManager.CreateReferringAccountAssociation(Managers.UserAccount, new AccountRouting[] { routing }).DoCall();
		}
	}
}
