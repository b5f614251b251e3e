/*
 * Checks that SuperPhysicianComparer orders by name and honours SortDirection. With Walker and
 * Miller, ascending puts Walker after Miller (Compare > 0), descending flips the sign, and
 * comparing a physician with itself gives 0 either way.
 */
using NUnit.Framework;
using IxneLia.SharedCodeCS.Entity.Voices;

namespace IxneLia.SharedCodeCS.Entity.Physicians.Tests
{
	[TestFixture]
	public class SuperPhysicianComparerTest
	{
		SuperPhysician sp1;
		SuperPhysician sp2;
		SuperPhysicianComparer   spc;

		[Test]
		public void Compare()
		{
			spc.SortDirection = SortCriteria.SortDirections.Ascending;
			Assert.IsTrue(spc.Compare(sp1,sp2) > 0);
			Assert.IsTrue(spc.Compare(sp2,sp1) < 0);
			Assert.IsTrue(spc.Compare(sp1,sp1) == 0);

			spc.SortDirection = SortCriteria.SortDirections.Descending;
			Assert.IsTrue(spc.Compare(sp1,sp2) < 0);
			Assert.IsTrue(spc.Compare(sp2,sp1) > 0);
			Assert.IsTrue(spc.Compare(sp1,sp1) == 0);
		}

		[SetUp]
		public void SetUp()
		{
			sp1 = new SuperPhysician(); sp1.Physician.lastName = "Walker"; sp1.Physician.firstName = "Frank";
			sp2 = new SuperPhysician(); sp2.Physician.lastName = "Miller"; sp2.Physician.firstName = "Dana";
			spc = new SuperPhysicianComparer();
		}
	}
}
