/*
 * Tests SuperPhysicianUtil.BuildDistinctList, which merges SuperPhysicians that share an id. SetUp
 * builds four entries in which id "1" appears twice, with different fax numbers and trans
 * accounts. The expected result therefore has three entries. The entry for "1" collects two fax
 * numbers, routing codes and trans accounts, while "2" and "4" keep one of each. The second test
 * checks the key set and that the merged entry stays at index 0.
 */
using System;
using System.Collections;
using NUnit.Framework;
using IxneLia.SharedCodeCS.Util;

namespace IxneLia.SharedCodeCS.Entity.Physicians.Tests
{

	[TestFixture]
	public class SuperPhysicianUtilTest
	{
	
		SuperPhysician sp;
		Physician p;
		ArrayList physicians;

		[Test]
		public void Test()
		{
			KeyedList list = SuperPhysicianUtil.BuildDistinctList(physicians);
			// Four inputs with one repeated id collapse to three entries.
			Assert.AreEqual(3,list.Count);

			Assert.IsTrue(list.Contains("1"));
			// Counts of 2 show that both source records for id "1" were merged into one entry.
			Assert.AreEqual(2,((SuperPhysician)list["1"]).faxNumbers.Count);
			Assert.AreEqual(2,((SuperPhysician)list["1"]).routingCodes.Count);
			Assert.AreEqual(2,((SuperPhysician)list["1"]).transAccounts.Count);

			Assert.IsTrue(list.Contains("2"));
			Assert.AreEqual(1,((SuperPhysician)list["2"]).faxNumbers.Count);
			Assert.AreEqual(1,((SuperPhysician)list["2"]).routingCodes.Count);
			Assert.AreEqual(1,((SuperPhysician)list["2"]).transAccounts.Count);

			Assert.IsTrue(list.Contains("4"));
			Assert.AreEqual(1,((SuperPhysician)list["4"]).faxNumbers.Count);
			Assert.AreEqual(1,((SuperPhysician)list["4"]).routingCodes.Count);
			Assert.AreEqual(1,((SuperPhysician)list["4"]).transAccounts.Count);
		}

		[Test]
		public void MergedPhysicianKeepsItsKeyAndPlace()
		{
			// Writing the merged physician back under its id adds no key and keeps it first.
			KeyedList list = SuperPhysicianUtil.BuildDistinctList(physicians);
			// AreEquivalent ignores order, so the position is checked separately below.
			CollectionAssert.AreEquivalent(new string[] { "1", "2", "4" }, list.Keys);
			// The first input had id "1", so the merged entry must still be the one at index 0.
			Assert.AreSame(list["1"], list[0]);
		}

		//------------------------------------------------------------
		// SETUP
		//------------------------------------------------------------
		[SetUp]
			public void SetUp()
		{
			physicians = new ArrayList();
	
			p = new Physician();
			p.id = "1";
			p.firstName = "George";
			p.lastName = "Washington";
			p.faxNumber = "305-111-1111";
			p.faxEnabled = true;
			p.transAccount = "aamt";
			sp = new SuperPhysician(p);
			physicians.Add(sp);

			p = new Physician();
			p.id = "2";
			p.firstName = "John";
			p.lastName = "Adams";
			p.faxNumber = "305-222-2222";
			p.faxEnabled = true;
			p.transAccount = "demo";
			sp = new SuperPhysician(p);
			physicians.Add(sp);

			p = new Physician();
			// Same id and name as the first record, but a different fax number and trans account,
			// so the merge has distinct values to collect.
			p.id = "1";
			p.firstName = "George";
			p.lastName = "Washington";
			p.faxNumber = "305-333-3333";
			p.faxEnabled = false;
			p.transAccount = "demo";
			sp = new SuperPhysician(p);
			physicians.Add(sp);

			p = new Physician();
			p.id = "4";
			p.firstName = "Thomas";
			p.lastName = "Jefferson";
			p.faxNumber = "305-444-4444";
			p.faxEnabled = false;
			p.transAccount = "aamt";
			sp = new SuperPhysician(p);
			physicians.Add(sp);
		}
	}
}
