/*
 * Tests Templates against a live back end. Fixture setup enables the account manager, initializes
 * and authenticates through Managers, and empties an aamt\templates folder under the temporary
 * directory. GetList runs the handler from Templates.GetList twice: the first DoCall must raise
 * one Update event per template returned, and the second must raise none because the list is
 * already held. ResetRemoteList checks that the initialized flag turns on after a fetch and off
 * after a reset. SuggestedTemplateFileName checks the filename fallback, and teardown calls
 * Managers.Destroy.
 */
namespace IxneLia.SharedCodeCS.Entity.TransAccounts.Tests
{
    using System;
    using System.IO;
    using IxneLia.SharedCode2;
    using IxneLia.SharedCodeCS.Managers;
    using IxneLia.SharedCodeCS.WebService;
    using NUnit.Framework;

    /// <summary>
    /// Provides Templates unit testing capabilities.
    /// </summary>
    [TestFixture]
    public class TemplatesTest : IxneLiaTest
    {
        private string templateDirectory;
        /// <summary>
        /// Counts Update events raised by a handler. The field is shared by the tests in this
        /// fixture.
        /// </summary>
        private int receivedUpdatedEventCount;

        #region Event handling

        protected void arh_Update(object sender, TemplateEventArgs e)
        {
            receivedUpdatedEventCount++;
            Assert.IsTrue(e.Filename.Length > 0, "Template filename is populated");
            // CurrentTemplate must equal the running count, so events must arrive numbered 1, 2, 3
            // and so on, in order.
            Assert.AreEqual(receivedUpdatedEventCount, e.CurrentTemplate);
        }

        #endregion

        #region Test cases

        [Test]
        public void GetList()
        {
            Templates templates = new Templates();
            templates.transAccount = new SuperTransAccount();
            templates.transAccount.TransAccount = new TransAccount();
            templates.transAccount.TransAccount.name = "aamt";
            templates.templateDirectory = this.templateDirectory;

            // First test...call DoCall
            AsynchRequestHandlerGetTemplates arh = (AsynchRequestHandlerGetTemplates)templates.GetList();
            // The handler is wired before DoCall so that every event raised during the call
            // reaches arh_Update.
            arh.Update += new AsynchRequestHandlerGetTemplates.UpdateEventHandler(this.arh_Update);
            arh.DoCall();
            Assert.IsNotNull(arh.Result);

            // Now validate the results
            foreach (Template t in arh.Result)
            {
                Assert.IsNotNull(t.filename);
            }
            // The number of results must equal the number of events; for example, 3 templates must
            // produce 3 events numbered 1 to 3.
            Assert.AreEqual(arh.Result.Count, this.receivedUpdatedEventCount);

            // Now a second test to test cache performance...reset the event update count
            receivedUpdatedEventCount = 0;

            // Re-fetch the call handler, but this time we expect it to get data from the local cache instead
            arh = (AsynchRequestHandlerGetTemplates)templates.GetList();
            arh.Update += new AsynchRequestHandlerGetTemplates.UpdateEventHandler(this.arh_Update);
            arh.DoCall();
            Assert.IsNotNull(arh.Result);

            // Zero events on the second call shows that the result came from the list stored by
            // the first call.
            Assert.AreEqual(0, receivedUpdatedEventCount);
        }
        
        [Test]
        public void ResetRemoteList()
        {
            Templates templates = new Templates();
            templates.transAccount = new SuperTransAccount();
            templates.transAccount.TransAccount = new TransAccount();
            templates.transAccount.TransAccount.name = "aamt";
            templates.templateDirectory = this.templateDirectory;

            // A new Templates object has not fetched anything yet.
            Assert.IsFalse(templates.IsRemoteListInitialized);
            AsynchRequestHandlerGetTemplates arh = (AsynchRequestHandlerGetTemplates)templates.GetList();
            arh.Update += new AsynchRequestHandlerGetTemplates.UpdateEventHandler(this.arh_Update);
            arh.DoCall();
            Assert.IsTrue(templates.IsRemoteListInitialized);
            
            templates.ResetRemoteList();
            // ResetRemoteList returns the flag to false.
            Assert.IsFalse(templates.IsRemoteListInitialized);
        }

        #region SuggestedTemplateFilename

        [Test]
        public void SuggestedTemplateFileName()
        {
            {
                const string defaultTemplateFileName = "defaultTemplateFileName";
                const string lastUsedTemplateFileName = "lastUsedTemplateFileName";
                string filename;
                Templates templates = new Templates();

                // A new Templates object with neither filename set suggests null.
                filename = templates.SuggestedTemplateFilename;
                Assert.AreEqual(null, filename);

                templates.DefaultTemplateFilename = defaultTemplateFileName;
                filename = templates.SuggestedTemplateFilename;
                Assert.AreEqual(defaultTemplateFileName, filename);

                // The default is cleared to null before the last-used name is set, so the expected
                // value can only come through the fallback.
                templates.DefaultTemplateFilename = null;
                templates.LastUsedTemplateFilename = lastUsedTemplateFileName;
                filename = templates.SuggestedTemplateFilename;
                Assert.AreEqual(lastUsedTemplateFileName, filename);
            }
        }
        #endregion
        #endregion
        [TestFixtureSetUp]
        public override void TestFixtureSetUp()
        {
            base.TestFixtureSetUp();

            // Initialize MD valviRel
            Managers.TransAccountManagerEnabled = true;

            // Production initialization is used because we're actually testing stuff that uses remoted objects, etc.
            Managers.Initialize();

            // Do the authentication
            Managers.Authenticate(UserNameIxnelia, PasswordIxnelia);

            // This is the same aamt\templates folder that the Templates objects in both fetch
            // tests use as templateDirectory.
            this.templateDirectory = Path.Combine(this.TemporaryDirectory, @"aamt\templates");
            if (!Directory.Exists(this.templateDirectory))
                Directory.CreateDirectory(this.templateDirectory);

            // emtpy the template directory. 
            FileUtil.EmptyDirectory(this.templateDirectory);

            // The tests start from an empty folder, so files left by earlier runs cannot feed into
            // the results.
            Assert.AreEqual(0, Directory.GetFiles(this.templateDirectory).Length);
            this.receivedUpdatedEventCount = 0;
        }

        [TestFixtureTearDown]
        public void TestFixtureTearDown()
        {
            // Shutdown MD valviRel
            Managers.Destroy();
        }

    }
}
