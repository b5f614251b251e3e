/*
 * NUnit tests for Physicians.GetList. The local test gives it a prepared list and checks it
 * answers without initializing the remote list. The remote test turns useRemoteList on for the
 * trans account "aamt" and checks that the remote list gets initialized, then cleared again by
 * ResetRemoteList. SetUp enables the trans-account manager, initializes and authenticates Managers
 * before each test, and builds four local physicians keyed by id. Managers are destroyed only
 * once, after the whole fixture.
 */
using NUnit.Framework;
using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS.Entity.TransAccounts;
using IxneLia.SharedCodeCS.Util;

namespace IxneLia.SharedCodeCS.Entity.Physicians.Tests
{
	[TestFixture]
	public class PhysiciansTest : IxneLiaTest
	{
	
		KeyedList localPhysicians;


		//-------------------------------------------------------------------
		// TESTS
		//-------------------------------------------------------------------

		[Test]
		public void GetList_Local()
		{
			Physicians physicians = new Physicians();
			physicians.localPhysicians = this.localPhysicians;
			physicians.useRemoteList = false;
	
			// Checked before and after the call, to show the local path never touches the remote
			// list.
			Assert.IsFalse(physicians.IsRemoteListInitialized);

			AsynchRequestHandlerGetPhysicians arh = (AsynchRequestHandlerGetPhysicians)
					physicians.GetList();
			// DoCall runs synchronously here, so Result can be asserted right after it.
			arh.DoCall();

			Assert.IsNotNull(arh.Result);

			Assert.IsFalse(physicians.IsRemoteListInitialized);
		}

		[Test]
		public void GetList_Remote()
		{
			Physicians physicians = new Physicians();
			physicians.transAccount = new SuperTransAccount();
			physicians.transAccount.TransAccount = new TransAccount();
			physicians.transAccount.TransAccount.name = "aamt";
			physicians.useRemoteList = true;

			Assert.IsFalse(physicians.IsRemoteListInitialized);

			AsynchRequestHandlerGetPhysicians arh = (AsynchRequestHandlerGetPhysicians)
					physicians.GetList();
			arh.DoCall();

			Assert.IsNotNull(arh.Result);

			// Running the remote request is what sets the initialized flag.
			Assert.IsTrue(physicians.IsRemoteListInitialized);

			physicians.ResetRemoteList();

			Assert.IsFalse(physicians.IsRemoteListInitialized);
		}

		//-------------------------------------------------------------------
		// SETUP
		//-------------------------------------------------------------------

		[SetUp]
		public void SetUp()
		{
			// Must be set before Initialize for it to take effect during setup.
			Managers.TransAccountManagerEnabled = true;
			Managers.Initialize();
			Managers.Authenticate(UserNameIxnelia, PasswordIxnelia);

			// Four physicians, two under "aamt" and two under "demo", with fax enabled on only the
			// first two.
			localPhysicians = new KeyedList(); 

			SuperPhysician sp1;
			Physician p1 = new Physician();
			p1.id = "1";
			p1.firstName = "George";
			p1.lastName = "Washington";
			p1.faxNumber = "305-111-1111";
			p1.faxEnabled = true;
			p1.transAccount = "aamt";
			sp1 = new SuperPhysician(p1);
			localPhysicians.Add(sp1.Physician.id,sp1);

			SuperPhysician sp2;
			Physician p2 = new Physician();
			p2.id = "2";
			p2.firstName = "John";
			p2.lastName = "Adams";
			p2.faxNumber = "305-222-2222";
			p2.faxEnabled = true;
			p2.transAccount = "demo";
			sp2 = new SuperPhysician(p2);
			localPhysicians.Add(sp2.Physician.id,sp2);

			SuperPhysician sp3;
			Physician p3 = new Physician();
			p3.id = "3";
			p3.firstName = "Georgy";
			p3.lastName = "Washington";
			p3.faxNumber = "305-333-3333";
			p3.faxEnabled = false;
			p3.transAccount = "demo";
			sp3 = new SuperPhysician(p3);
			localPhysicians.Add(sp3.Physician.id,sp3);

			SuperPhysician sp4;
			Physician p4 = new Physician();
			p4.id = "4";
			p4.firstName = "Thomas";
			p4.lastName = "Jefferson";
			p4.faxNumber = "305-444-4444";
			p4.faxEnabled = false;
			p4.transAccount = "aamt";
			sp4 = new SuperPhysician(p4);
			localPhysicians.Add(sp4.Physician.id,sp4);
		}
	
		[TestFixtureTearDown]
		public void TestFixtureTearDown()
		{
			Managers.Destroy();
		}
	}
}
