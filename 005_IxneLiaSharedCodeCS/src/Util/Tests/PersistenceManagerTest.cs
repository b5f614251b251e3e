using System;
using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS.Util;

using NUnit.Framework;

namespace IxneLia.SharedCodeCS.Util.Tests {
	///<summary>
	/// A test fixture
	///</summary>
	[TestFixture]
	public class PersistenceManagerTest {

        [Test]
        public void Test()
        {
            // This only confirms the fixture loads and runs; PersistenceManager itself is not
            // used.
            Assert.IsTrue(true);
        }

        [Test]
        [ExpectedException(typeof(Exception))]
        public void Test_Exception()
        {
            // This test checks that NUnit accepts the base Exception type as the expected
            // exception.
            throw new Exception("Test");
        }

        [SetUp]
        public void SetUp()
        {
        }
        
        /// <summary>
        /// Tear down
        /// </summary>
        [TearDown]
        public void TearDown() 
        {
        } // teardown

        /// <summary>
        /// Test fixture set up
        /// </summary>
        [TestFixtureSetUp()]
        public void TestFixtureSetUp() 
        {
        } // testfixturesetup

        /// <summary>
        /// Test fixture tear down
        /// </summary>
        [TestFixtureTearDown()]
        public void TestFixtureTearDown() 
        {
        } // testfixtureteardown

	} // class
} // namespace
