/*
 * Tests ReportWorktypes, which returns its worktype list either from a local KeyedList or from a
 * remote lookup for a trans account, chosen by useRemoteList. Both tests build the request with
 * GetList, run it on the calling thread with DoCall and check that a result comes back. The local
 * test shows that this leaves the remote list uninitialized, while the remote test shows that the
 * call initializes it and that ResetRemoteList undoes it. SetUp initializes the managers, logs in
 * and builds three local worktypes.
 */
using IxneLia.SharedCode2 ;
using IxneLia.SharedCode2 ;
using IxneLia.SharedCodeCS.Util ;
using NUnit.Framework ;

namespace IxneLia.SharedCodeCS.Entity.Reports.Tests
{
	[TestFixture]
	public class ReportWorktypesTest : IxneLiaTest
	{
		private KeyedList localReportWorktypes ;

		[Test]
		public void GetList_Local()
		{
			ReportWorktypes rpWorktypes = new ReportWorktypes() ;

			// The test supplies the local list directly, so no server data is needed for this
			// path.
			rpWorktypes.localReportWorktypes = localReportWorktypes ;

			rpWorktypes.useRemoteList = false ;

			// Checked before the call so the later check shows the local path did not initialize
			// the remote list.
			Assert.IsFalse(rpWorktypes.IsRemoteListInitialized) ;

			AsynchRequestHandlerGetReportWorktypes asynchRequest = (AsynchRequestHandlerGetReportWorktypes) rpWorktypes.GetList() ;

			asynchRequest.DoCall() ;

			Assert.IsNotNull(asynchRequest.Result) ;

			Assert.IsFalse(rpWorktypes.IsRemoteListInitialized) ;
		}

		[Test]
		public void GetList_Remote()
		{
			ReportWorktypes rpWorktypes = new ReportWorktypes() ;

			// The remote path needs a trans account whose name is set; "aamt" is the account used
			// across these tests.
			rpWorktypes.transAccount = new IxneLia.SharedCodeCS.Entity.TransAccounts.SuperTransAccount() ;

			rpWorktypes.transAccount.TransAccount = new TransAccount() ;

			rpWorktypes.transAccount.TransAccount.name = "aamt" ;

			rpWorktypes.useRemoteList = true ;

			Assert.IsFalse(rpWorktypes.IsRemoteListInitialized) ;

			AsynchRequestHandlerGetReportWorktypes asynchRequest = (AsynchRequestHandlerGetReportWorktypes) rpWorktypes.GetList() ;

			asynchRequest.DoCall() ;

			Assert.IsNotNull(asynchRequest.Result) ;

			// After a successful remote fetch the remote list is marked as initialized.
			Assert.IsTrue(rpWorktypes.IsRemoteListInitialized) ;

			// Resetting clears that mark, so the next GetList fetches the list again.
			rpWorktypes.ResetRemoteList() ;

			Assert.IsFalse(rpWorktypes.IsRemoteListInitialized) ;
		}

		[SetUp]
		public void SetUp()
		{
			// The trans account manager is enabled before Initialize so that Initialize sets it
			// up, and the login that follows lets the remote test query the server.
			Managers.TransAccountManagerEnabled = true ;

			Managers.Initialize() ;

			Managers.Authenticate(UserNameIxnelia, PasswordIxnelia) ;

			localReportWorktypes = new KeyedList() ;

			SuperReportWorktype srw ;

			ReportWorktype rw1 = new ReportWorktype() ;
			rw1.name = "stat" ;
			rw1.description = "stat desc" ;
			rw1.transAccount = "aamt" ;

			srw = new SuperReportWorktype(rw1) ;

			// Worktypes are keyed by name, so each of the three needs a distinct name; two use the
			// account "aamt" and one uses "demo".
			localReportWorktypes.Add(srw.ReportWorktype.name, srw) ;

			ReportWorktype rw2 = new ReportWorktype() ;
			rw2.name = "stat2" ;
			rw2.description = "stat2 desc" ;
			rw2.transAccount = "demo" ;

			srw = new SuperReportWorktype(rw2) ;

			localReportWorktypes.Add(srw.ReportWorktype.name, srw) ;

			ReportWorktype rw3 = new ReportWorktype() ;
			rw3.name = "stat3" ;
			rw3.description = "stat3 desc" ;
			rw3.transAccount = "aamt" ;

			srw = new SuperReportWorktype(rw3) ;

			localReportWorktypes.Add(srw.ReportWorktype.name, srw) ;
		}
	}
}
