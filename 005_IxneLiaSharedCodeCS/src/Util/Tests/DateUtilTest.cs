/*
 * Pins down DateUtil's contract: LeastRecent and MostRecent pick the earliest or latest DateTime
 * from an ArrayList and throw ApplicationException on null or empty input. ParseOracleDate and the
 * two Make...String methods convert between DateTime and a month-first text form. The parse tests
 * and the round-trip tests share one fixed string, so a change to the parse format must be matched
 * in the formatting methods. The set-up and tear-down hooks hold no state.
 */
using System;
using System.Collections;
using System.Windows.Forms;
using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS.Util;

using NUnit.Framework;

namespace IxneLia.SharedCodeCS.Util.Tests {



	///<summary>
	/// A test fixture for DateUtil.cs
	///</summary>
	[TestFixture]
	public class DateUtilTest {

        /// <summary>
        /// Empty and null lists both raise ApplicationException rather than returning a null or
        /// default DateTime.
        /// </summary>
        [Test]
        [ExpectedException(typeof(ApplicationException))]
        public void LeastRecent_EmptyArrayList()
        {
            DateUtil.LeastRecent(new ArrayList());
        }

        [Test]
        [ExpectedException(typeof(ApplicationException))]
        public void LeastRecent_NullArrayList()
        {
            DateUtil.LeastRecent(null);
        }
        
        [Test]
        public void LeastRecent()
        {
            // The earliest value is placed in the middle, so returning the first or last element
            // would fail the assert.
            ArrayList list = new ArrayList();
            list.Add(new DateTime(2005, 6, 15));
            list.Add(new DateTime(2005, 4, 15));
            list.Add(new DateTime(2005, 5, 15));
            
            DateTime least = DateUtil.LeastRecent(list);
        
            Assert.AreEqual(new DateTime(2005, 4, 15), least);
        
        } // LeastRecent




                [Test]
        [ExpectedException(typeof(ApplicationException))]
        public void MostRecent_EmptyArrayList()
        {
            DateUtil.MostRecent(new ArrayList());
        }

        [Test]
        [ExpectedException(typeof(ApplicationException))]
        public void MostRecent_NullArrayList()
        {
            DateUtil.MostRecent(null);
        }
        
        [Test]
        public void MostRecent()
        {
            // As above, the latest value sits in the middle of the list rather than at either end.
            ArrayList list = new ArrayList();
            list.Add(new DateTime(2005, 4, 15));
            list.Add(new DateTime(2005, 6, 15));
            list.Add(new DateTime(2005, 5, 15));
            
            DateTime most = DateUtil.MostRecent(list);
        
            Assert.AreEqual(new DateTime(2005, 6, 15), most);
        
        } // MostRecent











        /// <summary>
        /// Null and empty strings raise ApplicationException, while unparseable text raises
        /// FormatException, so the null and empty checks come before any parsing.
        /// </summary>
        [Test]
        [ExpectedException(typeof(ApplicationException))]
        public void ParseOracleDate_NullDate()
        {
            DateTime d = DateUtil.ParseOracleDate(null);
        }






        [Test]
        [ExpectedException(typeof(ApplicationException))]
        public void ParseOracleDate_EmptyDate()
        {
            DateTime d = DateUtil.ParseOracleDate("");
        }







        [Test]
        [ExpectedException(typeof(FormatException))]
        public void ParseOracleDate_InvalidDate()
        {
            DateTime d = DateUtil.ParseOracleDate("klsdfjasl;dfj987asfdaskfj");

        } // ParseOracleDate_InvalidDate



        [Test]
        public void ParseOracleDate_ValidDate()
        {
            // The asserts fix the field order: the first number is the month (6), the second the
            // day (1), and hour 13 shows a 24-hour clock.
            string dateString = "06/01/2005 13:24:17";
            DateTime d = DateUtil.ParseOracleDate(dateString);

            Assert.IsTrue(d.Day == 1);
            Assert.IsTrue(d.Month == 6);
            Assert.IsTrue(d.Year == 2005);
            Assert.IsTrue(d.Hour == 13);
            Assert.IsTrue(d.Minute == 24);
            Assert.IsTrue(d.Second == 17);

        } // ParseOracleDate_ValidDate




        [Test]
        public void MakeOracleDate()
        {
            string dateString = "06/01/2005 13:24:17";

            DateTime d = DateUtil.ParseOracleDate(dateString);

            // Parsing and then formatting must give back the exact input, so the formatter keeps
            // leading zeros and the 24-hour hour.
            string dateMade = DateUtil.MakeOracleDateString(d);

            Assert.AreEqual(dateString, dateMade);

        } // MakeOracleDate


        [Test]
        public void MakeShortOracleDate()
        {
            string dateString = "06/01/2005";

            // A date-only string is accepted by the parser, and the short form writes back just
            // the date part.
            DateTime d = DateUtil.ParseOracleDate(dateString);

            string dateMade = DateUtil.MakeShortOracleDateString(d);

            Assert.AreEqual(dateString, dateMade);

        } // MakeShortOracleDate


        /// <summary>
        /// Set up
        /// </summary>
        [SetUp]
        public void SetUp()
        {
        } // setup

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
