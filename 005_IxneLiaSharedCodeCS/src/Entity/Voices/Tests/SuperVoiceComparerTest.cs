/*
 * Checks the sort order that SuperVoiceComparer gives two voices for each sort field, primary and
 * tie-break, in both directions. NUnit runs SetUp before every test, so each test starts with a
 * fresh comparer and its settings do not carry over. Most tests swap in voices from the inherited
 * mock download batch. Each test then makes every key equal except the one under test and checks
 * the sign of Compare both ways round. Several asserts expect numeric-looking strings such as ids,
 * durations and MRNs to order as numbers, not as text.
 */
using System;
using NUnit.Framework;
using IxneLia.SharedCodeCS.Entity;
using IxneLia.SharedCodeCS.Entity.Downloads;
using IxneLia.SharedCodeCS.Entity.Downloads.Tests;

namespace IxneLia.SharedCodeCS.Entity.Voices.Tests
{
    [TestFixture]
    public class SuperVoiceComparerTest : MockDownloadBatchTest
    {
        /// <summary>
        /// Replaced before every test; most tests then overwrite sv1 and sv2 with voices taken from
        /// the mock batch.
        /// </summary>
        SuperVoiceComparer svc;
        SuperVoice sv1;
        SuperVoice sv2;

        [SetUp]
        public override void SetUp()
        {
            // The base setup runs first, before these fields are reset, so the inherited
            // PrimaryMockDownloadBatch is ready when a test reads it.
            base.SetUp();

            svc = new SuperVoiceComparer();
            sv1 = new SuperVoice();
            sv2 = new SuperVoice();
        }

        [Test]
        public void CompareSelectedReservedTest()
        {
            // ModifiedVoices holds its items under a wider type, so they are cast to SuperVoice to
            // reach RuleIndex and the threshold fields.
            sv1 = (SuperVoice)PrimaryMockDownloadBatch.ModifiedVoices[0];
            sv2 = (SuperVoice)PrimaryMockDownloadBatch.ModifiedVoices[1];

            svc.SortField1 = SortCriteria.SortFields.CreationDate;
            svc.SortDirection = SortCriteria.SortDirections.Ascending;

            // Only the voice ids are changed here. The asserts expect 12 to sort after 5
            // ascending, which holds only if they compare as numbers, since as text "12" comes
            // before "5".
            sv1.voice.voiceId = "12";
            sv2.voice.voiceId = "5";

            //first, standard, ascending
            Assert.IsTrue(svc.Compare(sv1, sv2) > 0);
            Assert.IsTrue(svc.Compare(sv2, sv1) < 0);
            // A voice compared with itself must give 0, in either direction.
            Assert.IsTrue(svc.Compare(sv1, sv1) == 0);

            //descending
            svc.SortDirection = SortCriteria.SortDirections.Descending;
            // Descending flips the sign of every non-equal result and leaves the equal case at 0.
            Assert.IsTrue(svc.Compare(sv1, sv2) < 0);
            Assert.IsTrue(svc.Compare(sv2, sv1) > 0);
            Assert.IsTrue(svc.Compare(sv1, sv1) == 0);
        }

        [Test]
        public void ComparePriorityTest()
        {
            // This test keeps the plain voices from SetUp rather than the batch voices, and sets
            // only the first sort field.
            svc.SortField1 = SortCriteria.SortFields.Priority;

            // Every other key is tied first, so only the priority value can change the result.
            sv1.voice.priority = "1";
            sv2.voice.priority = "1";
            sv1.RuleIndex = 1;
            sv2.RuleIndex = 1;
            sv1.voice.voiceId = "1";
            sv2.voice.voiceId = "1";

            #region Priority Size tests
            sv1.voice.priority = "0";
            sv2.voice.priority = "1";

            svc.SortDirection = SortCriteria.SortDirections.Ascending;
            // Priority "0" sorts after "1" both ascending and descending, so the sort direction is
            // expected not to change the priority order.
            Assert.IsTrue(svc.Compare(sv1, sv2) > 0);

            svc.SortDirection = SortCriteria.SortDirections.Descending;
            Assert.IsTrue(svc.Compare(sv1, sv2) > 0);

            sv1.voice.priority = "1";
            sv2.voice.priority = "0";

            svc.SortDirection = SortCriteria.SortDirections.Ascending;
            // The mirror case: priority "1" sorts before "0" in both directions.
            Assert.IsTrue(svc.Compare(sv1, sv2) < 0);

            svc.SortDirection = SortCriteria.SortDirections.Descending;
            Assert.IsTrue(svc.Compare(sv1, sv2) < 0);

            sv1.voice.priority = "1";
            sv2.voice.priority = "1";

            svc.SortDirection = SortCriteria.SortDirections.Ascending;
            Assert.IsTrue(svc.Compare(sv1, sv2) == 0);

            svc.SortDirection = SortCriteria.SortDirections.Descending;
            Assert.IsTrue(svc.Compare(sv1, sv2) == 0);
            #endregion
        }

        [Test]
        public void ComparePreferredTest()
        {
            sv1 = (SuperVoice)PrimaryMockDownloadBatch.ModifiedVoices[0];
            sv2 = (SuperVoice)PrimaryMockDownloadBatch.ModifiedVoices[1];

            // Rule is the tie-break used once priorities are equal; all priorities below stay at
            // "1".
            svc.SortField1 = SortCriteria.SortFields.Priority;
            svc.SortField2 = SortCriteria.SortFields.Rule;

            sv1.voice.priority = "1";
            sv2.voice.priority = "1";
            sv1.RuleIndex = 1;
            sv2.RuleIndex = 1;
            sv1.voice.voiceId = "1";
            sv2.voice.voiceId = "1";

            #region Rule Size tests
            sv1.RuleIndex = 2;
            sv2.RuleIndex = 1;

            svc.SortDirection = SortCriteria.SortDirections.Ascending;
            // Unlike priority, RuleIndex follows the direction: 2 sorts after 1 ascending and
            // before it descending.
            Assert.IsTrue(svc.Compare(sv1, sv2) > 0);

            svc.SortDirection = SortCriteria.SortDirections.Descending;
            Assert.IsTrue(svc.Compare(sv1, sv2) < 0);

            sv1.RuleIndex = 1;
            sv2.RuleIndex = 2;

            svc.SortDirection = SortCriteria.SortDirections.Ascending;
            Assert.IsTrue(svc.Compare(sv1, sv2) < 0);

            svc.SortDirection = SortCriteria.SortDirections.Descending;
            Assert.IsTrue(svc.Compare(sv1, sv2) > 0);

            sv1.RuleIndex = 1;
            sv2.RuleIndex = 1;

            svc.SortDirection = SortCriteria.SortDirections.Ascending;
            // Equal priority and equal rule give 0 when no third field is set.
            Assert.IsTrue(svc.Compare(sv1, sv2) == 0);

            svc.SortDirection = SortCriteria.SortDirections.Descending;
            Assert.IsTrue(svc.Compare(sv1, sv2) == 0);
            #endregion

            #region PvrVoiceId
            svc.SortField1 = SortCriteria.SortFields.Priority;
            svc.SortField2 = SortCriteria.SortFields.Rule;
            // CreationDate is the third key, reached only after both priority and rule tie.
            svc.SortField3 = SortCriteria.SortFields.CreationDate;

            sv1.voice.priority = "1";
            sv2.voice.priority = "1";
            sv1.RuleIndex = 1;
            sv2.RuleIndex = 1;
            sv1.voice.voiceId = "1";
            sv2.voice.voiceId = "1";

            sv1.voice.voiceId = "10";
            sv2.voice.voiceId = "5";
            svc.SortDirection = SortCriteria.SortDirections.Ascending;
            // Again "10" after "5" ascending means the ids are compared as numbers, because as
            // text "10" would come first.
            Assert.IsTrue(svc.Compare(sv1, sv2) > 0);

            svc.SortDirection = SortCriteria.SortDirections.Descending;
            Assert.IsTrue(svc.Compare(sv1, sv2) < 0);

            sv1.voice.voiceId = "5";
            sv2.voice.voiceId = "10";
            svc.SortDirection = SortCriteria.SortDirections.Ascending;
            Assert.IsTrue(svc.Compare(sv1, sv2) < 0);

            svc.SortDirection = SortCriteria.SortDirections.Descending;
            Assert.IsTrue(svc.Compare(sv1, sv2) > 0);

            sv1.voice.voiceId = "10";
            sv2.voice.voiceId = "10";

            svc.SortDirection = SortCriteria.SortDirections.Ascending;
            Assert.IsTrue(svc.Compare(sv1, sv2) == 0);

            svc.SortDirection = SortCriteria.SortDirections.Descending;
            Assert.IsTrue(svc.Compare(sv1, sv2) == 0);
            #endregion
        }

        [Test]
        public void ComparePoolTest()
        {
            sv1 = (SuperVoice)PrimaryMockDownloadBatch.ModifiedVoices[0];
            sv2 = (SuperVoice)PrimaryMockDownloadBatch.ModifiedVoices[1];

            #region DictatingName
            svc.SortField1 = SortCriteria.SortFields.Priority;
            // Dictating physician name is the tie-break after equal priorities in this region.
            svc.SortField2 = SortCriteria.SortFields.DictatingName;

            sv1.voice.priority = "1";
            sv2.voice.priority = "1";

            sv1.voice.dictatingPhysician.lastName = "";
            sv1.voice.dictatingPhysician.firstName = "";

            sv2.voice.dictatingPhysician.lastName = "";
            sv2.voice.dictatingPhysician.firstName = "";

            sv1.voice.dictatingPhysician.lastName = "Sample";
            sv1.voice.dictatingPhysician.firstName = "Pat";

            sv2.voice.dictatingPhysician.lastName = "Sample";
            sv2.voice.dictatingPhysician.firstName = "Pat";

            svc.SortDirection = SortCriteria.SortDirections.Ascending;
            // Identical last and first names give 0 in both directions.
            Assert.IsTrue(svc.Compare(sv1, sv2) == 0);


            svc.SortDirection = SortCriteria.SortDirections.Descending;
            Assert.IsTrue(svc.Compare(sv1, sv2) == 0);

            sv1.voice.dictatingPhysician.lastName = "Zsample";
            sv1.voice.dictatingPhysician.firstName = "Pat";

            sv2.voice.dictatingPhysician.lastName = "Sample";
            sv2.voice.dictatingPhysician.firstName = "Pat";

            svc.SortDirection = SortCriteria.SortDirections.Ascending;
            // "Zsample" sorts after "Sample" ascending, the usual alphabetical order, and the
            // reverse order gives the opposite sign.
            Assert.IsTrue(svc.Compare(sv1, sv2) > 0);
            Assert.IsTrue(svc.Compare(sv2, sv1) < 0);

            svc.SortDirection = SortCriteria.SortDirections.Descending;
            Assert.IsTrue(svc.Compare(sv1, sv2) < 0);
            Assert.IsTrue(svc.Compare(sv2, sv1) > 0);
            #endregion

            #region Duration
            svc.SortField1 = SortCriteria.SortFields.Priority;
            svc.SortField2 = SortCriteria.SortFields.Duration;

            sv1.voice.priority = "1";
            sv2.voice.priority = "1";

            sv1.voice.duration = "1";
            sv2.voice.duration = "1";
            
            sv1.voice.duration = "1";
            sv2.voice.duration = "1";

            svc.SortDirection = SortCriteria.SortDirections.Ascending;
            Assert.IsTrue(svc.Compare(sv1, sv2) == 0);


            svc.SortDirection = SortCriteria.SortDirections.Descending;
            Assert.IsTrue(svc.Compare(sv1, sv2) == 0);

            // 123 sorts after 50, which holds only as numbers: as text "123" would come before
            // "50".
            sv1.voice.duration = "123";
            sv2.voice.duration = "50";

            svc.SortDirection = SortCriteria.SortDirections.Ascending;
            Assert.IsTrue(svc.Compare(sv1, sv2) > 0);
            Assert.IsTrue(svc.Compare(sv2, sv1) < 0);

            svc.SortDirection = SortCriteria.SortDirections.Descending;
            Assert.IsTrue(svc.Compare(sv1, sv2) < 0);
            Assert.IsTrue(svc.Compare(sv2, sv1) > 0);
            #endregion

            #region Mrn
            svc.SortField1 = SortCriteria.SortFields.Priority;
            svc.SortField2 = SortCriteria.SortFields.PatientMrn;

            sv1.voice.priority = "1";
            sv2.voice.priority = "1";

            sv1.voice.mrn = "1";
            sv2.voice.mrn = "1";
            
            sv1.voice.mrn = "1";
            sv2.voice.mrn = "1";

            svc.SortDirection = SortCriteria.SortDirections.Ascending;
            Assert.IsTrue(svc.Compare(sv1, sv2) == 0);


            svc.SortDirection = SortCriteria.SortDirections.Descending;
            Assert.IsTrue(svc.Compare(sv1, sv2) == 0);

            sv1.voice.mrn = "123";
            // MRNs are expected to compare as numbers too, since "123" after "50" is the reverse
            // of text order.
            sv2.voice.mrn = "50";

            svc.SortDirection = SortCriteria.SortDirections.Ascending;
            Assert.IsTrue(svc.Compare(sv1, sv2) > 0);
            Assert.IsTrue(svc.Compare(sv2, sv1) < 0);

            svc.SortDirection = SortCriteria.SortDirections.Descending;
            Assert.IsTrue(svc.Compare(sv1, sv2) < 0);
            Assert.IsTrue(svc.Compare(sv2, sv1) > 0);
            #endregion

            #region Threshold and Creation time
            svc.SortField1 = SortCriteria.SortFields.Priority;
            svc.SortField2 = SortCriteria.SortFields.Threshold;

            sv1.voice.priority = "1";
            sv2.voice.priority = "1";

            // Both voices get the same 48-hour warning and 24-hour watch limits, so only their
            // creation dates can decide the order.
            sv1.WarningThresholdHours = 48;
            sv1.WatchThresholdHours = 24;
            sv2.WarningThresholdHours = 48;
            sv2.WatchThresholdHours = 24;
            TimeSpan ts = new TimeSpan(50, 0, 0);
            sv1.voice.creationDate = Util.DateUtil.MakeOracleDateString(DateTime.Now.Subtract(ts));
            ts = new TimeSpan(50, 0, 0);
            // The string is copied rather than built again from a second DateTime.Now call, so the
            // two dates are exactly equal and the 0 result is certain.
            sv2.voice.creationDate = sv1.voice.creationDate;

            svc.SortDirection = SortCriteria.SortDirections.Ascending;
            Assert.AreEqual(0, svc.Compare(sv1, sv2));

            svc.SortDirection = SortCriteria.SortDirections.Descending;
            Assert.AreEqual(0, svc.Compare(sv1, sv2));

            ts = new TimeSpan(50, 0, 0);
            // sv1 is 50 hours old, past its 48-hour warning limit. sv2 is 30 hours old, past the
            // 24-hour watch limit but under the warning limit.
            sv1.voice.creationDate = Util.DateUtil.MakeOracleDateString(DateTime.Now.Subtract(ts));
            ts = new TimeSpan(30, 0, 0);
            sv2.voice.creationDate = Util.DateUtil.MakeOracleDateString(DateTime.Now.Subtract(ts));

            svc.SortDirection = SortCriteria.SortDirections.Ascending;
            // Ascending puts the older voice, the one past its warning limit, after the younger
            // one; descending reverses this.
            Assert.IsTrue(svc.Compare(sv1, sv2) > 0);
            Assert.IsTrue(svc.Compare(sv2, sv1) < 0);

            svc.SortDirection = SortCriteria.SortDirections.Descending;
            Assert.IsTrue(svc.Compare(sv1, sv2) < 0);
            Assert.IsTrue(svc.Compare(sv2, sv1) > 0);
            #endregion

            #region TransAccount
            svc.SortField1 = SortCriteria.SortFields.Priority;
            svc.SortField2 = SortCriteria.SortFields.TransAccount;

            sv1.voice.priority = "1";
            sv2.voice.priority = "1";

            sv1.voice.transAccount = "aamt";
            sv2.voice.transAccount = "aamt";

            sv1.voice.transAccount = "aamt";
            sv2.voice.transAccount = "aamt";

            svc.SortDirection = SortCriteria.SortDirections.Ascending;
            Assert.IsTrue(svc.Compare(sv1, sv2) == 0);


            svc.SortDirection = SortCriteria.SortDirections.Descending;
            Assert.IsTrue(svc.Compare(sv1, sv2) == 0);

            // "youn" sorts after "aamt" in plain alphabetical order.
            sv1.voice.transAccount = "youn";
            sv2.voice.transAccount = "aamt";

            svc.SortDirection = SortCriteria.SortDirections.Ascending;
            Assert.IsTrue(svc.Compare(sv1, sv2) > 0);
            Assert.IsTrue(svc.Compare(sv2, sv1) < 0);

            svc.SortDirection = SortCriteria.SortDirections.Descending;
            Assert.IsTrue(svc.Compare(sv1, sv2) < 0);
            Assert.IsTrue(svc.Compare(sv2, sv1) > 0);
            #endregion

            #region WorktypeId
            svc.SortField1 = SortCriteria.SortFields.Priority;
            svc.SortField2 = SortCriteria.SortFields.WorktypeId;

            sv1.voice.priority = "1";
            sv2.voice.priority = "1";

            sv1.voice.worktype.id = "2";
            sv2.voice.worktype.id = "2";

            sv1.voice.worktype.id = "2";
            sv2.voice.worktype.id = "2";

            svc.SortDirection = SortCriteria.SortDirections.Ascending;
            Assert.IsTrue(svc.Compare(sv1, sv2) == 0);


            svc.SortDirection = SortCriteria.SortDirections.Descending;
            Assert.IsTrue(svc.Compare(sv1, sv2) == 0);

            sv1.voice.worktype.id = "20";
            // Worktype ids compare as numbers: 20 sorts after 5, though as text "20" would come
            // first.
            sv2.voice.worktype.id = "5";

            svc.SortDirection = SortCriteria.SortDirections.Ascending;
            Assert.IsTrue(svc.Compare(sv1, sv2) > 0);
            Assert.IsTrue(svc.Compare(sv2, sv1) < 0);

            svc.SortDirection = SortCriteria.SortDirections.Descending;
            Assert.IsTrue(svc.Compare(sv1, sv2) < 0);
            Assert.IsTrue(svc.Compare(sv2, sv1) > 0);
            #endregion
        }
    }
}
