/*
 * Pins down the set arithmetic of DownloadBatch on VoiceWorktype arrays built from id and
 * description pairs. The tests expect Subtract to keep the entries of its first array that are
 * absent from its second. They expect Add to merge three arrays, counting a shared entry once.
 * They expect CalculateGrantedAndRevokedVoiceWorktypes to fill GrantedVoiceWorktypes with the new
 * entries not held before, and RevokedVoiceWorktypes with the old entries no longer present. Each
 * test builds its own batch, so SetUp has nothing to prepare.
 */
using System;
using NUnit.Framework;

namespace IxneLia.SharedCodeCS.Entity.Downloads.Tests
{
    [TestFixture]
    public class DownloadBatchTest
    {
        [Test]
        [ExpectedException(typeof(ApplicationException))]
        public void Subtract_ParamsNull()
        {
            DownloadBatch db = new DownloadBatch(); 
            VoiceWorktype[] newVoiceWorktypes = null;
            VoiceWorktype[] oldVoiceWorktypes = null;

            VoiceWorktype[] extractedVoiceWorktypes = db.Subtract(newVoiceWorktypes, oldVoiceWorktypes);
        }

        [Test]
        public void Subtract_Complete()
        {
            DownloadBatch db = new DownloadBatch();
            // Both fixtures give id 2 the same description, so that entry counts as common whether
            // matching compares the id or the whole entry.
            VoiceWorktype[] oldVoiceWorktypes = new VoiceWorktype[2];
            oldVoiceWorktypes[0] = new VoiceWorktype();
            oldVoiceWorktypes[0].id = "1";
            oldVoiceWorktypes[0].description = "demo1";
            oldVoiceWorktypes[1] = new VoiceWorktype();
            oldVoiceWorktypes[1].id = "2";
            oldVoiceWorktypes[1].description = "demo2";

            VoiceWorktype[] newVoiceWorktypes = new VoiceWorktype[2];
            newVoiceWorktypes[0] = new VoiceWorktype();
            newVoiceWorktypes[0].id = "2";
            newVoiceWorktypes[0].description = "demo2";
            newVoiceWorktypes[1] = new VoiceWorktype();
            newVoiceWorktypes[1].id = "3";
            newVoiceWorktypes[1].description = "demo3";

            // Old ids 1 and 2 minus new ids 2 and 3 leaves only id 1, hence a length of 1.
            VoiceWorktype[] extractedVoiceWorktypes = db.Subtract(oldVoiceWorktypes, newVoiceWorktypes);
            Assert.AreEqual(1, extractedVoiceWorktypes.Length);

            // An empty first array yields an empty result whatever the second array holds.
            extractedVoiceWorktypes = db.Subtract(new VoiceWorktype[0], newVoiceWorktypes);
            Assert.AreEqual(0, extractedVoiceWorktypes.Length);

        }

        [Test]
        public void Add_Complete()
        {
            DownloadBatch db = new DownloadBatch();
            VoiceWorktype[] oldVoiceWorktypes = new VoiceWorktype[2];
            oldVoiceWorktypes[0] = new VoiceWorktype();
            oldVoiceWorktypes[0].id = "1";
            oldVoiceWorktypes[0].description = "demo1";
            oldVoiceWorktypes[1] = new VoiceWorktype();
            oldVoiceWorktypes[1].id = "2";
            oldVoiceWorktypes[1].description = "demo2";

            VoiceWorktype[] newVoiceWorktypes = new VoiceWorktype[2];
            newVoiceWorktypes[0] = new VoiceWorktype();
            newVoiceWorktypes[0].id = "2";
            newVoiceWorktypes[0].description = "demo2";
            newVoiceWorktypes[1] = new VoiceWorktype();
            newVoiceWorktypes[1].id = "3";
            newVoiceWorktypes[1].description = "demo3";
            // The revoked array is the same instance as the new one, so entry 2 appears in all
            // three inputs and entry 3 appears in two.
            VoiceWorktype[] revokedVoiceWorktypes = newVoiceWorktypes;

            VoiceWorktype[] combinedVoiceWorktypes = db.Add(oldVoiceWorktypes, newVoiceWorktypes, revokedVoiceWorktypes);
            // Five entries in total collapse to the three distinct ids 1, 2 and 3.
            Assert.AreEqual(3, combinedVoiceWorktypes.Length); 

        }

        [Test]
        public void CalculateGrantedAndRevokedVoiceWorktypes_Complete()
        {
            DownloadBatch db = new DownloadBatch();
            VoiceWorktype[] oldVoiceWorktypes = new VoiceWorktype[2];
            oldVoiceWorktypes[0] = new VoiceWorktype();
            oldVoiceWorktypes[0].id = "1";
            oldVoiceWorktypes[0].description = "demo1";
            oldVoiceWorktypes[1] = new VoiceWorktype();
            oldVoiceWorktypes[1].id = "2";
            oldVoiceWorktypes[1].description = "demo2";

            VoiceWorktype[] newVoiceWorktypes = new VoiceWorktype[3];
            newVoiceWorktypes[0] = new VoiceWorktype();
            newVoiceWorktypes[0].id = "2";
            newVoiceWorktypes[0].description = "demo2";
            newVoiceWorktypes[1] = new VoiceWorktype();
            newVoiceWorktypes[1].id = "3";
            newVoiceWorktypes[1].description = "demo3";
            newVoiceWorktypes[2] = new VoiceWorktype();
            newVoiceWorktypes[2].id = "4";
            newVoiceWorktypes[2].description = "demo4";

            // New ids 2, 3 and 4 against old ids 1 and 2 should grant 3 and 4 and revoke 1.
            db.CalculateGrantedAndRevokedVoiceWorktypes(oldVoiceWorktypes, newVoiceWorktypes);

            Assert.AreEqual(2, db.GrantedVoiceWorktypes.Length);
            Assert.AreEqual(1, db.RevokedVoiceWorktypes.Length);

        }

        /// <summary>
        /// Empty because every test constructs its own DownloadBatch.
        /// </summary>
        [SetUp]
        public void SetUp()
        { }
    }
}
