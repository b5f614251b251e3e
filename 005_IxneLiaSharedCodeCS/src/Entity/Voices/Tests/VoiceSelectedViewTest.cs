/*
 * Checks how the selected view picks out the voice that is in progress. After a grind of the
 * primary mock batch, no selected voice is in progress. Setting the first voice's status to 5
 * makes GetInProgressVoice return that voice, and fixture teardown destroys Managers.
 */
using NUnit.Framework;

using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS;
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.Entity;
using IxneLia.SharedCodeCS.Entity.Reports;
using IxneLia.SharedCodeCS.Entity.Downloads;
using IxneLia.SharedCodeCS.Entity.Voices;
using IxneLia.SharedCodeCS.UserInterface;
using IxneLia.SharedCodeCS.WebService;
using IxneLia.SharedCodeCS.Entity.Downloads.Tests;

namespace IxneLia.SharedCodeCS.Entity.Voices.Tests
{
	[TestFixture]
	public class VoiceSelectedViewTest : MockDownloadBatchTest
    {
        [Test]
        public void GetInProgressVoice()
        {
            Managers.VoiceManagerEnabled = true;
            Managers.TransAccountManagerEnabled = true;
            Managers.DownloadManagerEnabled = true;
            Managers.Initialize();
            Managers.Grind(this.PrimaryMockDownloadBatch);

            VoiceSelectedView voices = Managers.VoiceManager.SelectedView;
            // Straight after the grind, no selected voice has the in-progress status.
            Assert.IsNull(voices.GetInProgressVoice());
            SuperVoice supervoice = (SuperVoice)voices[0];
            // Changing the status on the shared Voice object is enough for the view to report it,
            // with no regrind needed.
            supervoice.Voice.status = 5;
            Assert.AreEqual(supervoice, voices.GetInProgressVoice());
        }
        
        [TestFixtureTearDown]
        public void TestFixtureTearDown()
        {
            Managers.Destroy();
        }
    }
}
