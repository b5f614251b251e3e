/*
 * Checks the text that SuperVoiceSearchCriteria.ToString gives for a VoiceSearchCriteria. Set
 * fields appear as "Label: value" parts joined by "; ", in the order the test adds them.
 */
using System;
using NUnit.Framework;
using IxneLia.SharedCodeCS.Util;

namespace IxneLia.SharedCodeCS.Entity.Voices.Tests
{
	/// <summary>
	/// Unit tests for SuperVoiceSearchCriteria
	/// </summary>
	[TestFixture]
	public class SuperVoiceSearchCriteriaTest
	{
        /// <summary>
        /// A new instance is built after each change to vsc, so every assert sees the current
        /// fields whether the constructor copies vsc or keeps a reference to it.
        /// </summary>
        private SuperVoiceSearchCriteria svsc;
        private VoiceSearchCriteria vsc;

        [SetUp]
        public void SetUp()
        {
            vsc = new VoiceSearchCriteria();
        }

        [Test]
        public void ToStringTest() 
        {
            // desc builds up the expected text step by step, one part per field set so far.
            string desc = "";

            //normal
            vsc.voiceId = "01";
            // The first part has no leading separator; each later part starts with "; ".
            desc += "Voice Id: " + vsc.voiceId;
            svsc = new SuperVoiceSearchCriteria(vsc);
            Assert.AreEqual(desc, svsc.ToString());

            //'external' parameters
            vsc.externalVoiceId = "123";
            desc += "; External Voice Id: " + vsc.externalVoiceId;
            svsc = new SuperVoiceSearchCriteria(vsc);
            Assert.AreEqual(desc, svsc.ToString());
            
            vsc.transcriptionId = "321";
            desc += "; Transcription Id: " + vsc.transcriptionId;
            svsc = new SuperVoiceSearchCriteria(vsc);
            Assert.AreEqual(desc, svsc.ToString());

            vsc.transAccount = "aamt";
            desc += "; Trans Account: " + vsc.transAccount;
            svsc = new SuperVoiceSearchCriteria(vsc);
            Assert.AreEqual(desc, svsc.ToString());
            
            vsc.mrn = "123";
            desc += "; MRN: " + vsc.mrn;
            svsc = new SuperVoiceSearchCriteria(vsc);
            Assert.AreEqual(desc, svsc.ToString());
            
            vsc.voiceWorktype = "2323";
            desc += "; Worktype: " + vsc.voiceWorktype;
            svsc = new SuperVoiceSearchCriteria(vsc);
            Assert.AreEqual(desc, svsc.ToString());
            
            //Reset
            vsc = new VoiceSearchCriteria();

            //physician lastname same as search auto suggest
            desc = "";
            vsc.physicianLastName = "1212";
            // The expected label here is "Physician Lastname", with a lower-case "name".
            desc += "Physician Lastname: " + vsc.physicianLastName;
            svsc = new SuperVoiceSearchCriteria(vsc);
            Assert.AreEqual(desc, svsc.ToString());
            
            //transcriptionist last name same as search auto suggest
            vsc.transcriptionistLastName = "Typistson";
            desc += "; MT LastName: " + vsc.transcriptionistLastName;
            svsc = new SuperVoiceSearchCriteria(vsc);
            Assert.AreEqual(desc, svsc.ToString());
            
            vsc = new VoiceSearchCriteria();
            desc = "";
            vsc.receivedDateFrom = DateUtil.MakeOracleDateString(new DateTime(2005, 6, 1));
            vsc.receivedDateTo = DateUtil.MakeOracleDateString(new DateTime(2005, 6, 1));
            // A from/to pair shows as one "Received Date: from - to" part, even when both ends are
            // the same day.
            desc += "Received Date: " + vsc.receivedDateFrom + " - " + vsc.receivedDateTo;
            svsc = new SuperVoiceSearchCriteria(vsc);
            Assert.AreEqual(desc, svsc.ToString());
            
            vsc.searchAvailable = true;
            // When searchAvailable is true, the fixed part "Status: Available" comes after the
            // date range.
            desc += "; Status: Available";
            svsc = new SuperVoiceSearchCriteria(vsc);
            Assert.AreEqual(desc, svsc.ToString());
        }
	}
}
