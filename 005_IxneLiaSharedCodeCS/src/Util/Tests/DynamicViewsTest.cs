using IxneLia.SharedCodeCS.Entity.Voices;

using IxneLia.SharedCodeCS.Util;

using NUnit.Framework;

namespace IxneLia.SharedCodeCS.Util.Tests {
	[TestFixture]
	public class DynamicViewsTest {

        /// <summary>
        /// A new instance is created before each test in SetUp, so no registrations carry over from
        /// one test to another.
        /// </summary>
        DynamicViews dynamicViews; 

        [Test]
        public void RegisterDynamicView()
        {
            // The test passes as long as registering a new VoiceView raises no exception.
            VoiceView vv = new VoiceView();
           
            dynamicViews.RegisterDynamicView(vv);
        }

        [SetUp]
        public void SetUp()
        {
            dynamicViews = new DynamicViews();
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
