/*
 * Checks that SuperTransAccountComparer orders two accounts that differ only in name, and that
 * switching SortDirection flips the sign of the result. SetUp rebuilds the "demo" and "aamt"
 * accounts before each test.
 */
namespace IxneLia.SharedCodeCS.Entity.TransAccounts.Tests
{
    using IxneLia.SharedCodeCS.Entity.Voices;
    using IxneLia.SharedCodeCS.Util;
    using NUnit.Framework;


    /// <summary>
    /// Provides MD valviRel unit testing capabilities.
    /// </summary>
    [TestFixture]
    public class SuperTransAccountComparerTest
    {
        private SuperTransAccount sta1;
        private SuperTransAccount sta2;
        private SuperTransAccountComparer stac;

        [Test]
        public void Compare()
        {
            // In ascending order "demo" sorts after "aamt", so Compare(sta1, sta2) is positive and
            // the reverse call is negative. Comparing an account with itself gives zero.
            stac.SortDirection = SortCriteria.SortDirections.Ascending;
            Assert.IsTrue(stac.Compare(sta1, sta2) > 0);
            Assert.IsTrue(stac.Compare(sta2, sta1) < 0);
            Assert.IsTrue(stac.Compare(sta1, sta1) == 0);

            // Descending order reverses each sign but leaves the self-comparison at zero.
            stac.SortDirection = SortCriteria.SortDirections.Descending;
            Assert.IsTrue(stac.Compare(sta1, sta2) < 0);
            Assert.IsTrue(stac.Compare(sta2, sta1) > 0);
            Assert.IsTrue(stac.Compare(sta1, sta1) == 0);
        }
        
        [SetUp]
        public void SetUp()
        {
            sta1 = new SuperTransAccount();
            sta2 = new SuperTransAccount();

            stac = new SuperTransAccountComparer();

            sta1.TransAccount      = new TransAccount();
            sta1.TransAccount.name = "demo";

            sta2.TransAccount = new TransAccount();
            sta2.TransAccount.name = "aamt";
        }
    }
}
