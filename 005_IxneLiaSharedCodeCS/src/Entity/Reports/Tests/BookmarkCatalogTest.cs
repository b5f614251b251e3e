/*
 * Checks BookmarkCatalog, which fills a Hashtable keyed by bookmark names with values taken from
 * the report in its Report property, and two helpers of that class: one prunes null entries and
 * one builds a custom-property table. SetUp builds a fully populated ReportEx before each test and
 * stores it, with a fresh catalog, in the shared field bc. Each test then adjusts or replaces that
 * report, calls the catalog, and compares table entries with values read back from the same
 * report. Date expectations come from parsing the stored strings with DateUtil.ParseOracleDate and
 * formatting them with the pattern each bookmark is expected to use, so they do not depend on when
 * the test runs. Several report members point at one shared Physician or Transcriptionist object,
 * so changing a name through one path changes it for every path within that test.
 */
using System;
using System.Collections;
using NUnit.Framework;
using System.Security.Cryptography;
using System.Windows.Forms;

using IxneLia.SharedCodeCS.Entity.Reports;
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.Entity;
using IxneLia.SharedCodeCS.Entity.ExceptionWrapper;
namespace IxneLia.SharedCodeCS.Entity.Reports.Tests
{
    /// <summary>
    /// The fixture keeps one catalog in bc, and every test reads and writes bc.Report through it.
    /// The tests rely on SetUp replacing both the catalog and its report before each run, not on
    /// the field initializer below, so a mutation made in one test cannot leak into the next.
    /// </summary>
    [TestFixture]
    public class BookmarkCatalogTest
    {
        /// <summary>
        /// The catalog created here only serves until SetUp runs. SetUp assigns a new
        /// BookmarkCatalog and a new ReportEx before every test, so no assertion ever sees this
        /// instance or the report its constructor leaves in place.
        /// </summary>
        private BookmarkCatalog bc = new BookmarkCatalog();

        /// <summary>
        /// NUnit creates the fixture through this public parameterless constructor. It adds nothing
        /// beyond the field initializer above.
        /// </summary>
        public BookmarkCatalogTest() : base(){}
        
        /// <summary>
        /// The test passes in one null-valued entry and one string-valued entry and expects only
        /// the string entry to remain. A null value is therefore what marks an entry for removal.
        /// </summary>
        [Test]
        public void RemoveNullBookmarks()
        {
            Hashtable bookmarks = new Hashtable();
            // A Hashtable accepts null as a value, though not as a key, so this entry is stored
            // and counts toward Count even though it carries nothing.
            bookmarks.Add("DICT_PHYS_FIRSTNAME", null);
            bookmarks.Add("DICT_PHYS_LASTNAME", "Jacobs");
            // The count of 2 before the call proves that the null entry is really present. The
            // drop to 1 afterwards can then only come from RemoveNullBookmarks.
            Assert.AreEqual(2, bookmarks.Count);
            
            // The result is assigned back to bookmarks, so the test passes whether the method
            // edits the table it receives or returns a different one.
            bookmarks = bc.RemoveNullBookmarks(bookmarks);
            Assert.AreEqual(1, bookmarks.Count);            
        }

        /// <summary>
        /// The test pins the result sizes of GetNewCustomPropertyBookmarkCatalog for two bookmark
        /// tables that differ by one key, while the custom-property table stays the same in both
        /// calls.
        /// </summary>
        [Test]
        public void GetNewCustomPropertyBookmarkCatalog()
        {
            Hashtable bookmarks = new Hashtable();
            bookmarks.Add("DICT_PHYS_FULLNAME", "Jimmy Carter, ExPres");
            
            // customExtProp holds a numbered entry whose value is a bookmark key, plus a count
            // entry. Both values are strings, so the count is the text "1" and not an integer.
            Hashtable customExtProp = new Hashtable();
            customExtProp.Add("validBookmark1", "DICT_PHYS_FULLNAME");     
            customExtProp.Add("validBookmarkCnt", "1");
            
            // On this first call the only bookmark present is the one named by validBookmark1, and
            // the expected result has no entries.
            Hashtable ret = bc.GetNewCustomPropertyBookmarkCatalog(bookmarks, customExtProp);
       
            Assert.AreEqual(0, ret.Count);                       
            
            // The added key is not named anywhere in customExtProp. The same custom-property table
            // is passed again, so any change in the result comes from this key alone.
            bookmarks.Add("DICT_PHYS_FN", "Jimmy");
            
            ret = bc.GetNewCustomPropertyBookmarkCatalog(bookmarks, customExtProp);
            // With the extra key present, the expected result grows from 0 to 2 entries. The test
            // checks only the count and does not say which keys end up in the result.
            Assert.AreEqual(2, ret.Count);                       
        }
        
        /// <summary>
        /// The test covers the basic copy rules of PopulateBookmarks: a non-empty value, the
        /// HEADER_ and FOOTER_ prefixes, a zero-length value, and a key the catalog does not
        /// recognise.
        /// </summary>
        [Test()]
        public void PopulateBookmarks_Core()
        {                       
            Hashtable bookmarks = new Hashtable();
            // The bare, HEADER_ and FOOTER_ forms of the same name are all added. This lets the
            // asserts show that both prefixed keys resolve to the same value as the bare key.
            bookmarks.Add("DICT_PHYS_FIRSTNAME", null);
            bookmarks.Add("HEADER_DICT_PHYS_FIRSTNAME", null);
            bookmarks.Add("FOOTER_DICT_PHYS_FIRSTNAME", null);
            bookmarks.Add("DICT_PHYS_LASTNAME", null);
            // This key starts with a non-null string. The expectation below is null, so
            // PopulateBookmarks must overwrite an unknown key with null instead of leaving its old
            // value.
            bookmarks.Add("NONEXISTANTBOOKMARKNAME", "SOMETHING_THAT_WILL_BE_REPLACED_WITH_NULL");
            
            // The last name is set to an empty string, not to null. This checks that a zero-length
            // value is copied through as it is rather than treated as missing.
            bc.Report.dictating.lastName = "";
            
            bc.PopulateBookmarks(bookmarks);

            // This guards the equality checks that follow. The first name comes from SetUp and
            // must not be empty, otherwise those checks could pass on two blank values.
            Assert.IsTrue(bc.Report.dictating.firstName.Length > 0);
            Assert.AreEqual(bc.Report.dictating.firstName, bookmarks["DICT_PHYS_FIRSTNAME"], "Non-zero length bookmark value");
            Assert.AreEqual(bc.Report.dictating.firstName, bookmarks["HEADER_DICT_PHYS_FIRSTNAME"], "Header");
            Assert.AreEqual(bc.Report.dictating.firstName, bookmarks["FOOTER_DICT_PHYS_FIRSTNAME"], "Footer");
            // The length check confirms that the empty string set above is still in place, so the
            // next assert compares against a real empty copy and not a null.
            Assert.AreEqual(0, bc.Report.dictating.lastName.Length);
            Assert.AreEqual(bc.Report.dictating.lastName, bookmarks["DICT_PHYS_LASTNAME"], "Zero length bookmark value");
            Assert.IsNull(bookmarks["NONEXISTANTBOOKMARKNAME"], "Null bookmark value");                              
        }

        /// <summary>
        /// The test replaces SetUp's two routing slips with an empty array. Every REF1 and REFER
        /// bookmark asserted here must then come back as an empty string, and the call itself must
        /// not throw when there is no first slip to read from.
        /// </summary>
        [Test()]
        public void PopulateBookmarks_ZeroLengthRoutingSlip()
        {
            bc.Report.routingSlips = new RoutingSlip[0];
            Hashtable bookmarks = new Hashtable();

            // Six of the keys added here (ADDRESS2, COUNTY, DEPARTMENT, PREFIX, PRINTERNAME and
            // SPECIALTY) have no assert below, so this test fixes no value for them. The
            // empty-report test expects null for those six.
            bookmarks.Add("REF1_PHYS_ADDRESS2", null);
            bookmarks.Add("REF1_PHYS_COUNTY", null);
            bookmarks.Add("REF1_PHYS_DEPARTMENT", null);
            bookmarks.Add("REF1_PHYS_FAX", null);
            bookmarks.Add("REF1_PHYS_FULLNAME", null);
            bookmarks.Add("REF1_PHYS_LASTNAME", null);
            bookmarks.Add("REF1_PHYS_MIDDLENAME", null);
            bookmarks.Add("REF1_PHYS_PHONE", null);
            bookmarks.Add("REF1_PHYS_PREFIX", null);
            bookmarks.Add("REF1_PHYS_PRINTERNAME", null);
            bookmarks.Add("REF1_PHYS_STATE", null);
            bookmarks.Add("REF1_PHYS_SUFFIX", null);
            bookmarks.Add("REFER_PHYSICIANS", null);
            bookmarks.Add("REF1_PHYS_ADDRESS1", null);
            bookmarks.Add("REF1_PHYS_CITY", null);
            bookmarks.Add("REF1_PHYS_DEGREE", null);
            bookmarks.Add("REF1_PHYS_FIRSTNAME", null);
            bookmarks.Add("REF1_PHYS_INITIALS", null);
            bookmarks.Add("REF1_PHYS_PAGER", null);
            bookmarks.Add("REF1_PHYS_PHYSICIANID", null);
            bookmarks.Add("REF1_PHYS_SPECIALTY", null);
            bookmarks.Add("REF1_PHYS_ZIP", null);

            // Apart from the routing slips, the report still holds SetUp's dictating physician,
            // patient and order. The test therefore isolates the case where no slip exists.
            bc.PopulateBookmarks(bookmarks);
            // Each expectation here is "" and not null. Without a slip, the asserted bookmarks are
            // set to an empty string instead of staying absent.
            Assert.AreEqual("", bookmarks["REF1_PHYS_FAX"]);
            Assert.AreEqual("", bookmarks["REF1_PHYS_FULLNAME"]);
            Assert.AreEqual("", bookmarks["REF1_PHYS_LASTNAME"]);
            Assert.AreEqual("", bookmarks["REF1_PHYS_MIDDLENAME"]);
            Assert.AreEqual("", bookmarks["REF1_PHYS_PHONE"]);
            Assert.AreEqual("", bookmarks["REF1_PHYS_STATE"]);
            Assert.AreEqual("", bookmarks["REF1_PHYS_SUFFIX"]);
            // REFER_PHYSICIANS joins all the slips, not just the first one. With zero slips the
            // joined text is empty, the same as the single-slip REF1 bookmarks.
            Assert.AreEqual("", bookmarks["REFER_PHYSICIANS"]);
            Assert.AreEqual("", bookmarks["REF1_PHYS_ADDRESS1"]);
            Assert.AreEqual("", bookmarks["REF1_PHYS_CITY"]);
            Assert.AreEqual("", bookmarks["REF1_PHYS_DEGREE"]);
            Assert.AreEqual("", bookmarks["REF1_PHYS_FIRSTNAME"]);
            Assert.AreEqual("", bookmarks["REF1_PHYS_INITIALS"]);
            Assert.AreEqual("", bookmarks["REF1_PHYS_PAGER"]);
            Assert.AreEqual("", bookmarks["REF1_PHYS_PHYSICIANID"]);
            Assert.AreEqual("", bookmarks["REF1_PHYS_ZIP"]);
        }
        
        // if all names are empty, then don't populate initials
        [Test()]
        public void PeopleWithNoNames_InitialsTest()
        {
            // One initials bookmark is added for each role: the dictating physician, the first
            // referring physician and the transcriptionist.
            Hashtable bookmarks = new Hashtable();
            bookmarks.Add("DICT_PHYS_INITIALS", null);
            bookmarks.Add("REF1_PHYS_INITIALS", null);
            bookmarks.Add("TRANS_INITIALS", null);

            // Only the first and last names are blanked. The middle names from SetUp stay in place
            // ("m" for the dictating physician, "M" for the transcriptionist), so the expected ""
            // shows that a middle initial alone does not produce an initials string. The dictating
            // physician is also the order's ordering physician and the voice's dictating
            // physician, so those are blanked too for this test.
            bc.Report.dictating.firstName = "";
            bc.Report.dictating.lastName = "";
            // A single slip replaces SetUp's two. Its physician gets an id, blank first and last
            // names and no middle name at all, so the REF1 initials are checked with every name
            // part empty or unset.
            bc.Report.routingSlips = new RoutingSlip[1];
            bc.Report.routingSlips[0] = new RoutingSlip();
            bc.Report.routingSlips[0].physician = new Physician();
            bc.Report.routingSlips[0].physician.id = "0";
            bc.Report.routingSlips[0].physician.lastName = "";
            bc.Report.routingSlips[0].physician.firstName = "";
            // This Transcriptionist is the same object as originalTranscriptionist and
            // voice.transcriptionist, so clearing its names here clears them through all three
            // members.
            bc.Report.transcriptionist.lastName = "";
            bc.Report.transcriptionist.firstName = "";

            bc.PopulateBookmarks(bookmarks);
            
            // All three initials bookmarks must be the empty string, not null and not a lone
            // middle letter, even though two of the three people still have a middle name.
            Assert.AreEqual("", bookmarks["DICT_PHYS_INITIALS"]);
            Assert.AreEqual("", bookmarks["TRANS_INITIALS"]);
            Assert.AreEqual("", bookmarks["REF1_PHYS_INITIALS"]);
        }

        /// <summary>
        /// The test runs the full bookmark list against an unpopulated report. It records which
        /// bookmarks then become an empty string and which stay null.
        /// </summary>
        [Test()]
        public void PopulateBookmarks_EmptySuperReport()
        {
            // SetUp's report is swapped for the report held by a newly constructed SuperReport, so
            // none of the values that SetUp filled in reach the catalog.
            bc.Report = new SuperReport().report;

            // The keys match, one for one, the list in PopulateBookmarks_AllBookmarks, so the two
            // tests compare an empty report and a full report key by key. Hashtable.Add throws on
            // a repeated key, so any duplicate added to the list fails the test before
            // PopulateBookmarks runs.
            Hashtable bookmarks = new Hashtable();
            bookmarks.Add("ADMIT_DATE", null);
            bookmarks.Add("HEADER_ADMIT_DATE", null);
            bookmarks.Add("FOOTER_ADMIT_DATE", null);
            bookmarks.Add("ADMIT_DATE_mmddyyyy", null);
            bookmarks.Add("ADMIT_DATE_TIME", null);
            bookmarks.Add("ADMIT_PHYSICIANS", null);
            bookmarks.Add("ASSIGNED_LOCATION_BUILDING", null);
            bookmarks.Add("ASSIGNED_LOCATION_FLOOR", null);
            bookmarks.Add("ASSIGNED_LOCATION_POC", null);
            bookmarks.Add("ATTEND_PHYSICIANS", null);
            bookmarks.Add("BODY_BEGIN", null);
            bookmarks.Add("COSIGNER_NAME", null);
            bookmarks.Add("DATE_OF_SERVICE", null);
            bookmarks.Add("DICT_DATE_COMPLETE", null);
            bookmarks.Add("DICT_DATE_TIME_COMPLETE", null);
            bookmarks.Add("DICT_DEPT_NUM", null);
            bookmarks.Add("DICT_DOC", null);
            bookmarks.Add("DICT_JOB_NUM", null);
            bookmarks.Add("DICT_ORIG_ID", null);
            bookmarks.Add("DICT_PHYS_ADDRESS1", null);
            bookmarks.Add("DICT_PHYS_ADDRESS2", null);
            bookmarks.Add("DICT_PHYS_CITY", null);
            bookmarks.Add("DICT_PHYS_COUNTY", null);
            bookmarks.Add("DICT_PHYS_DEGREE", null);
            bookmarks.Add("DICT_PHYS_DEPARTMENT", null);
            bookmarks.Add("DICT_PHYS_FAX", null);
            bookmarks.Add("DICT_PHYS_FIRSTNAME", null);
            bookmarks.Add("DICT_PHYS_FULLNAME", null);
            bookmarks.Add("DICT_PHYS_INITIALS", null);
            bookmarks.Add("DICT_PHYS_LASTNAME", null);
            bookmarks.Add("DICT_PHYS_MIDDLENAME", null);
            bookmarks.Add("DICT_PHYS_PAGER", null);
            bookmarks.Add("DICT_PHYS_PHONE", null);
            bookmarks.Add("DICT_PHYS_PHYSICIANID", null);
            bookmarks.Add("DICT_PHYS_PREFIX", null);
            bookmarks.Add("DICT_PHYS_PRINTERNAME", null);
            bookmarks.Add("DICT_PHYS_SPECIALTY", null);
            bookmarks.Add("DICT_PHYS_STATE", null);
            bookmarks.Add("DICT_PHYS_SUFFIX", null);
            bookmarks.Add("DICT_PHYS_ZIP", null);
            bookmarks.Add("DICT_REPORT_LEN", null);
            bookmarks.Add("DICT_TRANS_ASSGN", null);
            bookmarks.Add("DICT_TRANS_NUM", null);
            bookmarks.Add("DICT_WORK_TYPE", null);
            bookmarks.Add("DISCHARGE_DATE_mmddyyyy", null);
            bookmarks.Add("DOCUMENT_START", null);
            bookmarks.Add("DOS", null);
            bookmarks.Add("ENC_ADMIT_PHYSICIANS", null);
            bookmarks.Add("ENC_CONSULT_PHYSICIANS", null);
            bookmarks.Add("ENC_PRIMARY_PHYSICIANS", null);
            bookmarks.Add("LOCATION_ADDRESS", null);
            bookmarks.Add("LOCATION_CITY", null);
            bookmarks.Add("LOCATION_COUNTY", null);
            bookmarks.Add("LOCATION_STREET", null);
            bookmarks.Add("ORDER_DATE_OF_TRANSACTION", null);
            bookmarks.Add("ORDER_DATE_TIME_OF_TRANSACTION", null);
            bookmarks.Add("ORDER_DOT", null);
            bookmarks.Add("ORDER_ENTERED_BY", null);
            bookmarks.Add("ORDER_ENTERERS_LOC", null);
            bookmarks.Add("ORDER_ENTERING_ORG", null);
            bookmarks.Add("ORDER_ORDER_CONTROL", null);
            bookmarks.Add("ORDER_ORDERID", null);
            bookmarks.Add("ORDER_ORDERING_PROVIDER", null);
            bookmarks.Add("ORDER_PHYS_ADDRESS1", null);
            bookmarks.Add("ORDER_PHYS_CITY", null);
            bookmarks.Add("ORDER_PHYS_COUNTY", null);
            bookmarks.Add("ORDER_PHYS_DEGREE", null);
            bookmarks.Add("ORDER_PHYS_DEPARTMENT", null);
            bookmarks.Add("ORDER_PHYS_FAX", null);
            bookmarks.Add("ORDER_PHYS_FIRSTNAME", null);
            bookmarks.Add("ORDER_PHYS_LASTNAME", null);
            bookmarks.Add("ORDER_PHYS_MIDDLENAME", null);
            bookmarks.Add("ORDER_PHYS_PAGER", null);
            bookmarks.Add("ORDER_PHYS_PHONE", null);
            bookmarks.Add("ORDER_PHYS_PREFIX", null);
            bookmarks.Add("ORDER_PHYS_PRINTERNAME", null);
            bookmarks.Add("ORDER_PHYS_SPECIALITY", null);
            bookmarks.Add("ORDER_PHYS_STATE", null);
            bookmarks.Add("ORDER_PHYS_SUFFIX", null);
            bookmarks.Add("ORDER_QUANTITY_TIMING", null);
            bookmarks.Add("ORDER_RESPONSE_FLAG", null);
            bookmarks.Add("PATIENT_ACCOUNT_NUM", null);
            bookmarks.Add("PATIENT_ADDR1", null);
            bookmarks.Add("PATIENT_AGE", null);
            bookmarks.Add("PATIENT_BIRTH_PLACE", null);
            bookmarks.Add("PATIENT_CITIZENSHIP", null);
            bookmarks.Add("PATIENT_CURRENT_HEALTH_SERVICE", null);
            bookmarks.Add("PATIENT_CURRENTLOC_BUILDING", null);
            bookmarks.Add("PATIENT_CURRENTLOC_DESCRIPTION", null);
            bookmarks.Add("PATIENT_CURRENTLOC_POC", null);
            bookmarks.Add("PATIENT_DATE_OF_BIRTH", null);
            bookmarks.Add("PATIENT_DATE_OF_DEATH", null);
            bookmarks.Add("PATIENT_DEATH_INDICATOR", null);
            bookmarks.Add("PATIENT_ETHNIC_GROUP", null);
            bookmarks.Add("PATIENT_LASTNAME", null);
            bookmarks.Add("PATIENT_MARITAL_STATUS", null);
            bookmarks.Add("PATIENT_MULTIPLE_BIRTH_INDICATOR", null);
            bookmarks.Add("PATIENT_PATIENTID", null);
            bookmarks.Add("PATIENT_PHONE_HOME", null);
            bookmarks.Add("PATIENT_RACE", null);
            bookmarks.Add("PATIENT_STATE", null);
            bookmarks.Add("PATIENT_VISIT_CLASS", null);
            bookmarks.Add("PATIENT_VISIT_TYPE", null);
            bookmarks.Add("PATIENT_ZIP", null);
            bookmarks.Add("PRIMARY_PHYSICIANS", null);
            bookmarks.Add("REF1_PHYS_ADDRESS2", null);
            bookmarks.Add("REF1_PHYS_COUNTY", null);
            bookmarks.Add("REF1_PHYS_DEPARTMENT", null);
            bookmarks.Add("REF1_PHYS_FAX", null);
            bookmarks.Add("REF1_PHYS_FULLNAME", null);
            bookmarks.Add("REF1_PHYS_LASTNAME", null);
            bookmarks.Add("REF1_PHYS_MIDDLENAME", null);
            bookmarks.Add("REF1_PHYS_PHONE", null);
            bookmarks.Add("REF1_PHYS_PREFIX", null);
            bookmarks.Add("REF1_PHYS_PRINTERNAME", null);
            bookmarks.Add("REF1_PHYS_STATE", null);
            bookmarks.Add("REF1_PHYS_SUFFIX", null);
            bookmarks.Add("REFER_PHYSICIANS", null);
            bookmarks.Add("TRANS_ADDR1", null);
            bookmarks.Add("TRANS_DEPT", null);
            bookmarks.Add("TRANS_FIRSTNAME", null);
            bookmarks.Add("TRANS_INCENTIVE_PLAN", null);
            bookmarks.Add("TRANS_LASTNAME", null);
            bookmarks.Add("TRANS_STATE", null);
            bookmarks.Add("TRANS_ZIP", null);
            bookmarks.Add("WORK_TYPE_DESCRIPTION", null);
            bookmarks.Add("PATIENT_DATE_TIME_OF_DEATH", null);
            bookmarks.Add("ORDER_PHYS_ZIP", null);
            bookmarks.Add("ORDER_PHYS_PHYSICIANID", null);
            bookmarks.Add("ORDER_PHYS_FULLNAME", null);
            bookmarks.Add("PATIENT_ALIAS", null);
            bookmarks.Add("PATIENT_CITY", null);
            bookmarks.Add("PATIENT_MIDDLENAME", null);
            bookmarks.Add("PATIENT_LATEST_ACCOUNT_NUM", null);
            bookmarks.Add("PATIENT_ID_EXTERNAL", null);
            bookmarks.Add("PATIENT_FIRSTNAME", null);
            bookmarks.Add("PATIENT_RELIGION", null);
            bookmarks.Add("PATIENT_PRIMARY_LANG", null);
            bookmarks.Add("PATIENT_PHONE_BUSINESS", null);
            bookmarks.Add("PATIENT_NATIONALITY", null);
            bookmarks.Add("PATIENT_MOTHERS_MAIDEN_NAME", null);
            bookmarks.Add("PATIENT_VETERANS_MILITARY_STATUS", null);
            bookmarks.Add("PATIENT_SEX", null);
            bookmarks.Add("PATIENT_CURRENTLOC_FLOOR", null);
            bookmarks.Add("PATIENT_CURRENTLOC_BED", null);
            bookmarks.Add("PATIENT_CURRENT_PATIENT_CLASS", null);
            bookmarks.Add("PATIENT_COUNTY", null);
            bookmarks.Add("PATIENT_DRIVERS_LICENSE_NUM", null);
            bookmarks.Add("PATIENT_DOB", null);
            bookmarks.Add("PATIENT_DATE_TIME_OF_BIRTH", null);
            bookmarks.Add("PATIENT_CURRENTLOC_ROOM", null);
            bookmarks.Add("PATIENT_BIRTH_ORDER", null);
            bookmarks.Add("PATIENT_ADDR2", null);
            bookmarks.Add("PATIENT_MOTHERS_ID", null);
            bookmarks.Add("PATIENT_FULLNAME", null);
            bookmarks.Add("PATIENT_SSN", null);
            bookmarks.Add("PATIENT_DOD", null);
            bookmarks.Add("TRANS_COUNTY", null);
            bookmarks.Add("TRANS_WGT", null);
            bookmarks.Add("TRANS_MIDDLENAME", null);
            bookmarks.Add("TRANS_ADDR2", null);
            bookmarks.Add("TRANS_INITIALS", null);
            bookmarks.Add("TRANS_PHONE", null);
            bookmarks.Add("TRANS_CITY", null);
            bookmarks.Add("TRANS_TRANSID", null);
            bookmarks.Add("WORK_TYPE_NAME", null);
            bookmarks.Add("LOCATION_ZIP", null);
            bookmarks.Add("LOCATION_POBOX", null);
            bookmarks.Add("LOCATION_BLOCK", null);
            bookmarks.Add("ASSIGNED_LOCATION_BED", null);
            bookmarks.Add("ASSIGNED_LOCATION_DESCRIPTION", null);
            bookmarks.Add("ASSIGNED_LOCATION_ROOM", null);
            bookmarks.Add("COMMENTS", null);
            bookmarks.Add("CONSULT_PHYSICIANS", null);
            bookmarks.Add("COSIGNER_SPECIALTY", null);
            bookmarks.Add("DISCHARGE_DATE", null);
            bookmarks.Add("DISCHARGE_DATE_TIME", null);
            bookmarks.Add("ENC_ATTEND_PHYSICIANS", null);
            bookmarks.Add("ENC_REFER_PHYSICIANS", null);
            bookmarks.Add("LOCATION_APARTMENT", null);
            bookmarks.Add("LOCATION_STATE", null);
            bookmarks.Add("ORDER_PHYS_ADDRESS2", null);
            bookmarks.Add("PATIENT_CURRENT_PATIENT_TYPE", null);
            bookmarks.Add("PATIENT_VISIT_HEALTH_SERVICE", null);
            bookmarks.Add("REF1_PHYS_ADDRESS1", null);
            bookmarks.Add("REF1_PHYS_CITY", null);
            bookmarks.Add("REF1_PHYS_DEGREE", null);
            bookmarks.Add("REF1_PHYS_FIRSTNAME", null);
            bookmarks.Add("REF1_PHYS_INITIALS", null);
            bookmarks.Add("REF1_PHYS_PAGER", null);
            bookmarks.Add("REF1_PHYS_PHYSICIANID", null);
            bookmarks.Add("REF1_PHYS_SPECIALTY", null);
            bookmarks.Add("REF1_PHYS_ZIP", null);
            bookmarks.Add("ORDER_STUDY_DESCRIPTION", null);
            bookmarks.Add("DICT_CREATION_DATE", null);
            bookmarks.Add("DICT_EXT_CREATION_DATE", null);
            
           
            // The table is filled in place. The asserts read it back through the same reference,
            // with no returned value involved.
            bc.PopulateBookmarks(bookmarks);
            

            // With no data, the date bookmarks built from a formatted date expect "" while most
            // bookmarks copied straight from a report field expect null. The asserts below pin
            // this split key by key.
            Assert.AreEqual("", bookmarks["ADMIT_DATE"]);
            Assert.AreEqual("", bookmarks["HEADER_ADMIT_DATE"]);
            Assert.AreEqual("", bookmarks["FOOTER_ADMIT_DATE"]);
            // The _mmddyyyy forms stay null even though ADMIT_DATE becomes "". The full-report
            // test expects null for them as well, so nothing fills these keys in either case.
            Assert.AreEqual(null, bookmarks["ADMIT_DATE_mmddyyyy"]);
            Assert.AreEqual("", bookmarks["ADMIT_DATE_TIME"]);
            Assert.AreEqual(null, bookmarks["ADMIT_PHYSICIANS"]);
            Assert.AreEqual(null, bookmarks["ASSIGNED_LOCATION_BUILDING"]);
            Assert.AreEqual(null, bookmarks["ASSIGNED_LOCATION_FLOOR"]);
            Assert.AreEqual(null, bookmarks["ASSIGNED_LOCATION_POC"]);
            Assert.AreEqual(null, bookmarks["ATTEND_PHYSICIANS"]);
            Assert.AreEqual(null, bookmarks["BODY_BEGIN"]);
            Assert.AreEqual(null, bookmarks["COSIGNER_NAME"]);
            Assert.AreEqual("", bookmarks["DATE_OF_SERVICE"]);
            Assert.AreEqual("", bookmarks["DICT_DATE_COMPLETE"]);
            Assert.AreEqual("", bookmarks["DICT_DATE_TIME_COMPLETE"]);
            Assert.AreEqual(null, bookmarks["DICT_DEPT_NUM"]);
            Assert.AreEqual(null, bookmarks["DICT_DOC"]);
            Assert.AreEqual(null, bookmarks["DICT_JOB_NUM"]);
            Assert.AreEqual(null, bookmarks["DICT_ORIG_ID"]);
            Assert.AreEqual(null, bookmarks["DICT_PHYS_ADDRESS1"]);
            Assert.AreEqual(null, bookmarks["DICT_PHYS_ADDRESS2"]);
            Assert.AreEqual(null, bookmarks["DICT_PHYS_CITY"]);
            Assert.AreEqual(null, bookmarks["DICT_PHYS_COUNTY"]);
            Assert.AreEqual(null, bookmarks["DICT_PHYS_DEGREE"]);
            Assert.AreEqual(null, bookmarks["DICT_PHYS_DEPARTMENT"]);
            Assert.AreEqual(null, bookmarks["DICT_PHYS_FAX"]);
            Assert.AreEqual(null, bookmarks["DICT_PHYS_FIRSTNAME"]);
            // The full name and the initials expect "" while the first-name and last-name keys
            // next to them expect null. A composed value is blanked even when every part it is
            // built from is missing.
            Assert.AreEqual("", bookmarks["DICT_PHYS_FULLNAME"]);
            Assert.AreEqual("", bookmarks["DICT_PHYS_INITIALS"]);
            Assert.AreEqual(null, bookmarks["DICT_PHYS_LASTNAME"]);
            Assert.AreEqual(null, bookmarks["DICT_PHYS_MIDDLENAME"]);
            Assert.AreEqual(null, bookmarks["DICT_PHYS_PAGER"]);
            Assert.AreEqual(null, bookmarks["DICT_PHYS_PHONE"]);
            Assert.AreEqual(null, bookmarks["DICT_PHYS_PHYSICIANID"]);
            Assert.AreEqual(null, bookmarks["DICT_PHYS_PREFIX"]);
            Assert.AreEqual(null, bookmarks["DICT_PHYS_PRINTERNAME"]);
            Assert.AreEqual(null, bookmarks["DICT_PHYS_SPECIALTY"]);
            Assert.AreEqual(null, bookmarks["DICT_PHYS_STATE"]);
            Assert.AreEqual(null, bookmarks["DICT_PHYS_SUFFIX"]);
            Assert.AreEqual(null, bookmarks["DICT_PHYS_ZIP"]);
            Assert.AreEqual(null, bookmarks["DICT_REPORT_LEN"]);
            Assert.AreEqual(null, bookmarks["DICT_TRANS_ASSGN"]);
            Assert.AreEqual(null, bookmarks["DICT_TRANS_NUM"]);
            Assert.AreEqual(null, bookmarks["DICT_WORK_TYPE"]);
            Assert.AreEqual(null, bookmarks["DISCHARGE_DATE_mmddyyyy"]);
            Assert.AreEqual(null, bookmarks["DOCUMENT_START"]);
            // DOS and DATE_OF_SERVICE behave alike: both become "" here, and the full-report test
            // expects both to hold the same formatted service date.
            Assert.AreEqual("", bookmarks["DOS"]);
            Assert.AreEqual(null, bookmarks["ENC_ADMIT_PHYSICIANS"]);
            Assert.AreEqual(null, bookmarks["ENC_CONSULT_PHYSICIANS"]);
            Assert.AreEqual(null, bookmarks["ENC_PRIMARY_PHYSICIANS"]);
            Assert.AreEqual(null, bookmarks["LOCATION_ADDRESS"]);
            Assert.AreEqual(null, bookmarks["LOCATION_CITY"]);
            Assert.AreEqual(null, bookmarks["LOCATION_COUNTY"]);
            Assert.AreEqual(null, bookmarks["LOCATION_STREET"]);
            // All three transaction-date bookmarks expect "", matching the other date bookmarks
            // that are derived from order.dateOfService.
            Assert.AreEqual("", bookmarks["ORDER_DATE_OF_TRANSACTION"]);
            Assert.AreEqual("", bookmarks["ORDER_DATE_TIME_OF_TRANSACTION"]);
            Assert.AreEqual("", bookmarks["ORDER_DOT"]);
            Assert.AreEqual(null, bookmarks["ORDER_ENTERED_BY"]);
            Assert.AreEqual(null, bookmarks["ORDER_ENTERERS_LOC"]);
            Assert.AreEqual(null, bookmarks["ORDER_ENTERING_ORG"]);
            Assert.AreEqual(null, bookmarks["ORDER_ORDER_CONTROL"]);
            Assert.AreEqual(null, bookmarks["ORDER_ORDERID"]);
            Assert.AreEqual(null, bookmarks["ORDER_ORDERING_PROVIDER"]);
            Assert.AreEqual(null, bookmarks["ORDER_PHYS_ADDRESS1"]);
            Assert.AreEqual(null, bookmarks["ORDER_PHYS_CITY"]);
            Assert.AreEqual(null, bookmarks["ORDER_PHYS_COUNTY"]);
            Assert.AreEqual(null, bookmarks["ORDER_PHYS_DEGREE"]);
            Assert.AreEqual(null, bookmarks["ORDER_PHYS_DEPARTMENT"]);
            Assert.AreEqual(null, bookmarks["ORDER_PHYS_FAX"]);
            Assert.AreEqual(null, bookmarks["ORDER_PHYS_FIRSTNAME"]);
            Assert.AreEqual(null, bookmarks["ORDER_PHYS_LASTNAME"]);
            Assert.AreEqual(null, bookmarks["ORDER_PHYS_MIDDLENAME"]);
            Assert.AreEqual(null, bookmarks["ORDER_PHYS_PAGER"]);
            Assert.AreEqual(null, bookmarks["ORDER_PHYS_PHONE"]);
            Assert.AreEqual(null, bookmarks["ORDER_PHYS_PREFIX"]);
            Assert.AreEqual(null, bookmarks["ORDER_PHYS_PRINTERNAME"]);
            Assert.AreEqual(null, bookmarks["ORDER_PHYS_SPECIALITY"]);
            Assert.AreEqual(null, bookmarks["ORDER_PHYS_STATE"]);
            Assert.AreEqual(null, bookmarks["ORDER_PHYS_SUFFIX"]);
            Assert.AreEqual(null, bookmarks["ORDER_QUANTITY_TIMING"]);
            Assert.AreEqual(null, bookmarks["ORDER_RESPONSE_FLAG"]);
            Assert.AreEqual(null, bookmarks["PATIENT_ACCOUNT_NUM"]);
            Assert.AreEqual(null, bookmarks["PATIENT_ADDR1"]);
            Assert.AreEqual(null, bookmarks["PATIENT_BIRTH_PLACE"]);
            Assert.AreEqual(null, bookmarks["PATIENT_CITIZENSHIP"]);
            Assert.AreEqual(null, bookmarks["PATIENT_CURRENT_HEALTH_SERVICE"]);
            Assert.AreEqual(null, bookmarks["PATIENT_CURRENTLOC_BUILDING"]);
            Assert.AreEqual(null, bookmarks["PATIENT_CURRENTLOC_DESCRIPTION"]);
            Assert.AreEqual(null, bookmarks["PATIENT_CURRENTLOC_POC"]);
            // The date of birth becomes "" while PATIENT_DATE_OF_DEATH just above stays null. So
            // not every date-named key is blanked; it is the birth and service dates that are
            // filled from the report.
            Assert.AreEqual("", bookmarks["PATIENT_DATE_OF_BIRTH"]);
            Assert.AreEqual(null, bookmarks["PATIENT_DATE_OF_DEATH"]);
            Assert.AreEqual(null, bookmarks["PATIENT_DEATH_INDICATOR"]);
            Assert.AreEqual(null, bookmarks["PATIENT_ETHNIC_GROUP"]);
            Assert.AreEqual(null, bookmarks["PATIENT_LASTNAME"]);
            Assert.AreEqual(null, bookmarks["PATIENT_MARITAL_STATUS"]);
            Assert.AreEqual(null, bookmarks["PATIENT_MULTIPLE_BIRTH_INDICATOR"]);
            Assert.AreEqual(null, bookmarks["PATIENT_PATIENTID"]);
            Assert.AreEqual(null, bookmarks["PATIENT_PHONE_HOME"]);
            Assert.AreEqual(null, bookmarks["PATIENT_RACE"]);
            Assert.AreEqual(null, bookmarks["PATIENT_STATE"]);
            Assert.AreEqual(null, bookmarks["PATIENT_VISIT_CLASS"]);
            Assert.AreEqual(null, bookmarks["PATIENT_VISIT_TYPE"]);
            Assert.AreEqual(null, bookmarks["PATIENT_ZIP"]);
            Assert.AreEqual(null, bookmarks["PRIMARY_PHYSICIANS"]);
            Assert.AreEqual(null, bookmarks["REF1_PHYS_ADDRESS2"]);
            Assert.AreEqual(null, bookmarks["REF1_PHYS_COUNTY"]);
            Assert.AreEqual(null, bookmarks["REF1_PHYS_DEPARTMENT"]);
            // In the REF1 group, FAX, the name parts, PHONE, STATE and SUFFIX become "" while
            // PREFIX, PRINTERNAME, ADDRESS2, COUNTY and DEPARTMENT stay null. This is the same
            // split the zero-slip test relies on.
            Assert.AreEqual("", bookmarks["REF1_PHYS_FAX"]);
            Assert.AreEqual("", bookmarks["REF1_PHYS_FULLNAME"]);
            Assert.AreEqual("", bookmarks["REF1_PHYS_LASTNAME"]);
            Assert.AreEqual("", bookmarks["REF1_PHYS_MIDDLENAME"]);
            Assert.AreEqual("", bookmarks["REF1_PHYS_PHONE"]);
            Assert.AreEqual(null, bookmarks["REF1_PHYS_PREFIX"]);
            Assert.AreEqual(null, bookmarks["REF1_PHYS_PRINTERNAME"]);
            Assert.AreEqual("", bookmarks["REF1_PHYS_STATE"]);
            Assert.AreEqual("", bookmarks["REF1_PHYS_SUFFIX"]);
            Assert.AreEqual("", bookmarks["REFER_PHYSICIANS"]);
            Assert.AreEqual(null, bookmarks["TRANS_ADDR1"]);
            Assert.AreEqual(null, bookmarks["TRANS_DEPT"]);
            Assert.AreEqual(null, bookmarks["TRANS_FIRSTNAME"]);
            Assert.AreEqual(null, bookmarks["TRANS_INCENTIVE_PLAN"]);
            Assert.AreEqual(null, bookmarks["TRANS_LASTNAME"]);
            Assert.AreEqual(null, bookmarks["TRANS_STATE"]);
            Assert.AreEqual(null, bookmarks["TRANS_ZIP"]);
            Assert.AreEqual(null, bookmarks["WORK_TYPE_DESCRIPTION"]);
            Assert.AreEqual(null, bookmarks["PATIENT_DATE_TIME_OF_DEATH"]);
            // These two keys were never added to the table. A Hashtable indexer returns null for a
            // missing key, so this assert also holds if PopulateBookmarks adds nothing under them.
            Assert.AreEqual(null, bookmarks["FOOTER_DISCHARGE_DATE_mmddyyyy"]);
            Assert.AreEqual(null, bookmarks["HEADER_ADMIT_DATE_mmddyyyy"]);
            Assert.AreEqual(null, bookmarks["ORDER_PHYS_ZIP"]);
            Assert.AreEqual(null, bookmarks["ORDER_PHYS_PHYSICIANID"]);
            Assert.AreEqual("", bookmarks["ORDER_PHYS_FULLNAME"]);
            Assert.AreEqual(null, bookmarks["PATIENT_ALIAS"]);
            Assert.AreEqual(null, bookmarks["PATIENT_CITY"]);
            Assert.AreEqual(null, bookmarks["PATIENT_MIDDLENAME"]);
            Assert.AreEqual(null, bookmarks["PATIENT_LATEST_ACCOUNT_NUM"]);
            Assert.AreEqual(null, bookmarks["PATIENT_ID_EXTERNAL"]);
            Assert.AreEqual(null, bookmarks["PATIENT_FIRSTNAME"]);
            Assert.AreEqual(null, bookmarks["PATIENT_RELIGION"]);
            Assert.AreEqual(null, bookmarks["PATIENT_PRIMARY_LANG"]);
            Assert.AreEqual(null, bookmarks["PATIENT_PHONE_BUSINESS"]);
            Assert.AreEqual(null, bookmarks["PATIENT_NATIONALITY"]);
            Assert.AreEqual(null, bookmarks["PATIENT_MOTHERS_MAIDEN_NAME"]);
            Assert.AreEqual(null, bookmarks["PATIENT_VETERANS_MILITARY_STATUS"]);
            Assert.AreEqual(null, bookmarks["PATIENT_SEX"]);
            Assert.AreEqual(null, bookmarks["PATIENT_CURRENTLOC_FLOOR"]);
            Assert.AreEqual(null, bookmarks["PATIENT_CURRENTLOC_BED"]);
            Assert.AreEqual(null, bookmarks["PATIENT_CURRENT_PATIENT_CLASS"]);
            Assert.AreEqual(null, bookmarks["PATIENT_COUNTY"]);
            Assert.AreEqual(null, bookmarks["PATIENT_DRIVERS_LICENSE_NUM"]);
            Assert.AreEqual("", bookmarks["PATIENT_DOB"]);
            Assert.AreEqual("", bookmarks["PATIENT_DATE_TIME_OF_BIRTH"]);
            Assert.AreEqual(null, bookmarks["PATIENT_CURRENTLOC_ROOM"]);
            Assert.AreEqual(null, bookmarks["PATIENT_BIRTH_ORDER"]);
            Assert.AreEqual(null, bookmarks["PATIENT_ADDR2"]);
            Assert.AreEqual(null, bookmarks["PATIENT_MOTHERS_ID"]);
            // The patient's full name follows the composed-value rule and becomes "", while the
            // first-name, middle-name and last-name keys remain null.
            Assert.AreEqual("", bookmarks["PATIENT_FULLNAME"]);
            Assert.AreEqual(null, bookmarks["PATIENT_SSN"]);
            Assert.AreEqual(null, bookmarks["PATIENT_DOD"]);
            Assert.AreEqual(null, bookmarks["TRANS_COUNTY"]);
            Assert.AreEqual(null, bookmarks["TRANS_WGT"]);
            Assert.AreEqual(null, bookmarks["TRANS_MIDDLENAME"]);
            Assert.AreEqual(null, bookmarks["TRANS_ADDR2"]);
            // TRANS_INITIALS is "" here, matching the dictating and REF1 initials on an empty
            // report.
            Assert.AreEqual("", bookmarks["TRANS_INITIALS"]);
            Assert.AreEqual(null, bookmarks["TRANS_PHONE"]);
            Assert.AreEqual(null, bookmarks["TRANS_CITY"]);
            Assert.AreEqual(null, bookmarks["TRANS_TRANSID"]);
            Assert.AreEqual(null, bookmarks["WORK_TYPE_NAME"]);
            Assert.AreEqual(null, bookmarks["LOCATION_ZIP"]);
            Assert.AreEqual(null, bookmarks["LOCATION_POBOX"]);
            Assert.AreEqual(null, bookmarks["LOCATION_BLOCK"]);
            Assert.AreEqual(null, bookmarks["ASSIGNED_LOCATION_BED"]);
            Assert.AreEqual(null, bookmarks["ASSIGNED_LOCATION_DESCRIPTION"]);
            Assert.AreEqual(null, bookmarks["ASSIGNED_LOCATION_ROOM"]);
            Assert.AreEqual(null, bookmarks["COMMENTS"]);
            Assert.AreEqual(null, bookmarks["CONSULT_PHYSICIANS"]);
            Assert.AreEqual(null, bookmarks["COSIGNER_SPECIALTY"]);
            Assert.AreEqual(null, bookmarks["DISCHARGE_DATE"]);
            Assert.AreEqual(null, bookmarks["DISCHARGE_DATE_TIME"]);
            Assert.AreEqual(null, bookmarks["ENC_ATTEND_PHYSICIANS"]);
            Assert.AreEqual(null, bookmarks["ENC_REFER_PHYSICIANS"]);
            Assert.AreEqual(null, bookmarks["LOCATION_APARTMENT"]);
            Assert.AreEqual(null, bookmarks["LOCATION_STATE"]);
            Assert.AreEqual(null, bookmarks["ORDER_PHYS_ADDRESS2"]);
            Assert.AreEqual(null, bookmarks["PATIENT_CURRENT_PATIENT_TYPE"]);
            Assert.AreEqual(null, bookmarks["PATIENT_VISIT_HEALTH_SERVICE"]);
            Assert.AreEqual("", bookmarks["REF1_PHYS_ADDRESS1"]);
            Assert.AreEqual("", bookmarks["REF1_PHYS_CITY"]);
            Assert.AreEqual("", bookmarks["REF1_PHYS_DEGREE"]);
            Assert.AreEqual("", bookmarks["REF1_PHYS_FIRSTNAME"]);
            Assert.AreEqual("", bookmarks["REF1_PHYS_INITIALS"]);
            Assert.AreEqual("", bookmarks["REF1_PHYS_PAGER"]);
            // REF1_PHYS_PHYSICIANID is "" here but null in the full-report test, where the first
            // slip's physician never gets an id.
            Assert.AreEqual("", bookmarks["REF1_PHYS_PHYSICIANID"]);
            Assert.AreEqual(null, bookmarks["REF1_PHYS_SPECIALTY"]);
            Assert.AreEqual("", bookmarks["REF1_PHYS_ZIP"]);
            Assert.AreEqual(null, bookmarks["ORDER_STUDY_DESCRIPTION"]);
            // Both voice creation-date bookmarks become "", like the other formatted dates.
            Assert.AreEqual("", bookmarks["DICT_CREATION_DATE"]);
            Assert.AreEqual("", bookmarks["DICT_EXT_CREATION_DATE"]);
		}
        
        /// <summary>
        /// The test runs against SetUp's full report. Each expected value is read from bc.Report
        /// after the call, so every assert names the report member and the format that the bookmark
        /// is expected to draw from.
        /// </summary>
        [Test()]
        public void PopulateBookmarks_AllBookmarks()
        {
            Hashtable bookmarks = new Hashtable();
            bookmarks.Add("ADMIT_DATE", null);
            bookmarks.Add("HEADER_ADMIT_DATE", null);
            bookmarks.Add("FOOTER_ADMIT_DATE", null);
            bookmarks.Add("ADMIT_DATE_mmddyyyy", null);
            bookmarks.Add("ADMIT_DATE_TIME", null);
            bookmarks.Add("ADMIT_PHYSICIANS", null);
            bookmarks.Add("ASSIGNED_LOCATION_BUILDING", null);
            bookmarks.Add("ASSIGNED_LOCATION_FLOOR", null);
            bookmarks.Add("ASSIGNED_LOCATION_POC", null);
            bookmarks.Add("ATTEND_PHYSICIANS", null);
            bookmarks.Add("BODY_BEGIN", null);
            bookmarks.Add("COSIGNER_NAME", null);
            bookmarks.Add("DATE_OF_SERVICE", null);
            bookmarks.Add("DICT_DATE_COMPLETE", null);
            bookmarks.Add("DICT_DATE_TIME_COMPLETE", null);
            bookmarks.Add("DICT_DEPT_NUM", null);
            bookmarks.Add("DICT_DOC", null);
            bookmarks.Add("DICT_JOB_NUM", null);
            bookmarks.Add("DICT_ORIG_ID", null);
            bookmarks.Add("DICT_PHYS_ADDRESS1", null);
            bookmarks.Add("DICT_PHYS_ADDRESS2", null);
            bookmarks.Add("DICT_PHYS_CITY", null);
            bookmarks.Add("DICT_PHYS_COUNTY", null);
            bookmarks.Add("DICT_PHYS_DEGREE", null);
            bookmarks.Add("DICT_PHYS_DEPARTMENT", null);
            bookmarks.Add("DICT_PHYS_FAX", null);
            bookmarks.Add("DICT_PHYS_FIRSTNAME", null);
            bookmarks.Add("DICT_PHYS_FULLNAME", null);
            bookmarks.Add("DICT_PHYS_INITIALS", null);
            bookmarks.Add("DICT_PHYS_LASTNAME", null);
            bookmarks.Add("DICT_PHYS_MIDDLENAME", null);
            bookmarks.Add("DICT_PHYS_PAGER", null);
            bookmarks.Add("DICT_PHYS_PHONE", null);
            bookmarks.Add("DICT_PHYS_PHYSICIANID", null);
            bookmarks.Add("DICT_PHYS_PREFIX", null);
            bookmarks.Add("DICT_PHYS_PRINTERNAME", null);
            bookmarks.Add("DICT_PHYS_SPECIALTY", null);
            bookmarks.Add("DICT_PHYS_STATE", null);
            bookmarks.Add("DICT_PHYS_SUFFIX", null);
            bookmarks.Add("DICT_PHYS_ZIP", null);
            bookmarks.Add("DICT_REPORT_LEN", null);
            bookmarks.Add("DICT_TRANS_ASSGN", null);
            bookmarks.Add("DICT_TRANS_NUM", null);
            bookmarks.Add("DICT_WORK_TYPE", null);
            bookmarks.Add("DISCHARGE_DATE_mmddyyyy", null);
            bookmarks.Add("DOCUMENT_START", null);
            bookmarks.Add("DOS", null);
            bookmarks.Add("ENC_ADMIT_PHYSICIANS", null);
            bookmarks.Add("ENC_CONSULT_PHYSICIANS", null);
            bookmarks.Add("ENC_PRIMARY_PHYSICIANS", null);
            bookmarks.Add("LOCATION_ADDRESS", null);
            bookmarks.Add("LOCATION_CITY", null);
            bookmarks.Add("LOCATION_COUNTY", null);
            bookmarks.Add("LOCATION_STREET", null);
            bookmarks.Add("ORDER_DATE_OF_TRANSACTION", null);
            bookmarks.Add("ORDER_DATE_TIME_OF_TRANSACTION", null);
            bookmarks.Add("ORDER_DOT", null);
            bookmarks.Add("ORDER_ENTERED_BY", null);
            bookmarks.Add("ORDER_ENTERERS_LOC", null);
            bookmarks.Add("ORDER_ENTERING_ORG", null);
            bookmarks.Add("ORDER_ORDER_CONTROL", null);
            bookmarks.Add("ORDER_ORDERID", null);
            bookmarks.Add("ORDER_ORDERING_PROVIDER", null);
            bookmarks.Add("ORDER_PHYS_ADDRESS1", null);
            bookmarks.Add("ORDER_PHYS_CITY", null);
            bookmarks.Add("ORDER_PHYS_COUNTY", null);
            bookmarks.Add("ORDER_PHYS_DEGREE", null);
            bookmarks.Add("ORDER_PHYS_DEPARTMENT", null);
            bookmarks.Add("ORDER_PHYS_FAX", null);
            bookmarks.Add("ORDER_PHYS_FIRSTNAME", null);
            bookmarks.Add("ORDER_PHYS_LASTNAME", null);
            bookmarks.Add("ORDER_PHYS_MIDDLENAME", null);
            bookmarks.Add("ORDER_PHYS_PAGER", null);
            bookmarks.Add("ORDER_PHYS_PHONE", null);
            bookmarks.Add("ORDER_PHYS_PREFIX", null);
            bookmarks.Add("ORDER_PHYS_PRINTERNAME", null);
            bookmarks.Add("ORDER_PHYS_SPECIALITY", null);
            bookmarks.Add("ORDER_PHYS_STATE", null);
            bookmarks.Add("ORDER_PHYS_SUFFIX", null);
            bookmarks.Add("ORDER_QUANTITY_TIMING", null);
            bookmarks.Add("ORDER_RESPONSE_FLAG", null);
            bookmarks.Add("PATIENT_ACCOUNT_NUM", null);
            bookmarks.Add("PATIENT_ADDR1", null);
            bookmarks.Add("PATIENT_AGE", null);
            bookmarks.Add("PATIENT_BIRTH_PLACE", null);
            bookmarks.Add("PATIENT_CITIZENSHIP", null);
            bookmarks.Add("PATIENT_CURRENT_HEALTH_SERVICE", null);
            bookmarks.Add("PATIENT_CURRENTLOC_BUILDING", null);
            bookmarks.Add("PATIENT_CURRENTLOC_DESCRIPTION", null);
            bookmarks.Add("PATIENT_CURRENTLOC_POC", null);
            bookmarks.Add("PATIENT_DATE_OF_BIRTH", null);
            bookmarks.Add("PATIENT_DATE_OF_DEATH", null);
            bookmarks.Add("PATIENT_DEATH_INDICATOR", null);
            bookmarks.Add("PATIENT_ETHNIC_GROUP", null);
            bookmarks.Add("PATIENT_LASTNAME", null);
            bookmarks.Add("PATIENT_MARITAL_STATUS", null);
            bookmarks.Add("PATIENT_MULTIPLE_BIRTH_INDICATOR", null);
            bookmarks.Add("PATIENT_PATIENTID", null);
            bookmarks.Add("PATIENT_PHONE_HOME", null);
            bookmarks.Add("PATIENT_RACE", null);
            bookmarks.Add("PATIENT_STATE", null);
            bookmarks.Add("PATIENT_VISIT_CLASS", null);
            bookmarks.Add("PATIENT_VISIT_TYPE", null);
            bookmarks.Add("PATIENT_ZIP", null);
            bookmarks.Add("PRIMARY_PHYSICIANS", null);
            bookmarks.Add("REF1_PHYS_ADDRESS2", null);
            bookmarks.Add("REF1_PHYS_COUNTY", null);
            bookmarks.Add("REF1_PHYS_DEPARTMENT", null);
            bookmarks.Add("REF1_PHYS_FAX", null);
            bookmarks.Add("REF1_PHYS_FULLNAME", null);
            bookmarks.Add("REF1_PHYS_LASTNAME", null);
            bookmarks.Add("REF1_PHYS_MIDDLENAME", null);
            bookmarks.Add("REF1_PHYS_PHONE", null);
            bookmarks.Add("REF1_PHYS_PREFIX", null);
            bookmarks.Add("REF1_PHYS_PRINTERNAME", null);
            bookmarks.Add("REF1_PHYS_STATE", null);
            bookmarks.Add("REF1_PHYS_SUFFIX", null);
            bookmarks.Add("REFER_PHYSICIANS", null);
            bookmarks.Add("TRANS_ADDR1", null);
            bookmarks.Add("TRANS_DEPT", null);
            bookmarks.Add("TRANS_FIRSTNAME", null);
            bookmarks.Add("TRANS_INCENTIVE_PLAN", null);
            bookmarks.Add("TRANS_LASTNAME", null);
            bookmarks.Add("TRANS_STATE", null);
            bookmarks.Add("TRANS_ZIP", null);
            bookmarks.Add("WORK_TYPE_DESCRIPTION", null);
            bookmarks.Add("PATIENT_DATE_TIME_OF_DEATH", null);
            bookmarks.Add("ORDER_PHYS_ZIP", null);
            bookmarks.Add("ORDER_PHYS_PHYSICIANID", null);
            bookmarks.Add("ORDER_PHYS_FULLNAME", null);
            bookmarks.Add("PATIENT_ALIAS", null);
            bookmarks.Add("PATIENT_CITY", null);
            bookmarks.Add("PATIENT_MIDDLENAME", null);
            bookmarks.Add("PATIENT_LATEST_ACCOUNT_NUM", null);
            bookmarks.Add("PATIENT_ID_EXTERNAL", null);
            bookmarks.Add("PATIENT_FIRSTNAME", null);
            bookmarks.Add("PATIENT_RELIGION", null);
            bookmarks.Add("PATIENT_PRIMARY_LANG", null);
            bookmarks.Add("PATIENT_PHONE_BUSINESS", null);
            bookmarks.Add("PATIENT_NATIONALITY", null);
            bookmarks.Add("PATIENT_MOTHERS_MAIDEN_NAME", null);
            bookmarks.Add("PATIENT_VETERANS_MILITARY_STATUS", null);
            bookmarks.Add("PATIENT_SEX", null);
            bookmarks.Add("PATIENT_CURRENTLOC_FLOOR", null);
            bookmarks.Add("PATIENT_CURRENTLOC_BED", null);
            bookmarks.Add("PATIENT_CURRENT_PATIENT_CLASS", null);
            bookmarks.Add("PATIENT_COUNTY", null);
            bookmarks.Add("PATIENT_DRIVERS_LICENSE_NUM", null);
            bookmarks.Add("PATIENT_DOB", null);
            bookmarks.Add("PATIENT_DATE_TIME_OF_BIRTH", null);
            bookmarks.Add("PATIENT_CURRENTLOC_ROOM", null);
            bookmarks.Add("PATIENT_BIRTH_ORDER", null);
            bookmarks.Add("PATIENT_ADDR2", null);
            bookmarks.Add("PATIENT_MOTHERS_ID", null);
            bookmarks.Add("PATIENT_FULLNAME", null);
            bookmarks.Add("PATIENT_SSN", null);
            bookmarks.Add("PATIENT_DOD", null);
            bookmarks.Add("TRANS_COUNTY", null);
            bookmarks.Add("TRANS_WGT", null);
            bookmarks.Add("TRANS_MIDDLENAME", null);
            bookmarks.Add("TRANS_ADDR2", null);
            bookmarks.Add("TRANS_INITIALS", null);
            bookmarks.Add("TRANS_PHONE", null);
            bookmarks.Add("TRANS_CITY", null);
            bookmarks.Add("TRANS_TRANSID", null);
            bookmarks.Add("WORK_TYPE_NAME", null);
            bookmarks.Add("LOCATION_ZIP", null);
            bookmarks.Add("LOCATION_POBOX", null);
            bookmarks.Add("LOCATION_BLOCK", null);
            bookmarks.Add("ASSIGNED_LOCATION_BED", null);
            bookmarks.Add("ASSIGNED_LOCATION_DESCRIPTION", null);
            bookmarks.Add("ASSIGNED_LOCATION_ROOM", null);
            bookmarks.Add("COMMENTS", null);
            bookmarks.Add("CONSULT_PHYSICIANS", null);
            bookmarks.Add("COSIGNER_SPECIALTY", null);
            bookmarks.Add("DISCHARGE_DATE", null);
            bookmarks.Add("DISCHARGE_DATE_TIME", null);
            bookmarks.Add("ENC_ATTEND_PHYSICIANS", null);
            bookmarks.Add("ENC_REFER_PHYSICIANS", null);
            bookmarks.Add("LOCATION_APARTMENT", null);
            bookmarks.Add("LOCATION_STATE", null);
            bookmarks.Add("ORDER_PHYS_ADDRESS2", null);
            bookmarks.Add("PATIENT_CURRENT_PATIENT_TYPE", null);
            bookmarks.Add("PATIENT_VISIT_HEALTH_SERVICE", null);
            bookmarks.Add("REF1_PHYS_ADDRESS1", null);
            bookmarks.Add("REF1_PHYS_CITY", null);
            bookmarks.Add("REF1_PHYS_DEGREE", null);
            bookmarks.Add("REF1_PHYS_FIRSTNAME", null);
            bookmarks.Add("REF1_PHYS_INITIALS", null);
            bookmarks.Add("REF1_PHYS_PAGER", null);
            bookmarks.Add("REF1_PHYS_PHYSICIANID", null);
            bookmarks.Add("REF1_PHYS_SPECIALTY", null);
            bookmarks.Add("REF1_PHYS_ZIP", null);
            bookmarks.Add("ORDER_STUDY_DESCRIPTION", null);
            bookmarks.Add("DICT_CREATION_DATE", null);
            bookmarks.Add("DICT_EXT_CREATION_DATE", null);
            
           
            // PopulateBookmarks reads bc.Report, which SetUp filled, and writes into the table
            // passed to it.
            bc.PopulateBookmarks(bookmarks);
            

            // The "d" pattern is the current culture's short date. The expected string is built
            // from the same order.admitDate text, so the assert holds whatever time SetUp
            // recorded.
            Assert.AreEqual((DateUtil.ParseOracleDate(bc.Report.order.admitDate).ToString("d")), bookmarks["ADMIT_DATE"]);
            Assert.AreEqual((DateUtil.ParseOracleDate(bc.Report.order.admitDate).ToString("d")), bookmarks["HEADER_ADMIT_DATE"]);
            Assert.AreEqual((DateUtil.ParseOracleDate(bc.Report.order.admitDate).ToString("d")), bookmarks["FOOTER_ADMIT_DATE"]);
            Assert.AreEqual(null, bookmarks["ADMIT_DATE_mmddyyyy"]);
            // "G" is the short date followed by the long time, so ADMIT_DATE_TIME carries the time
            // of day that ADMIT_DATE leaves out.
            Assert.AreEqual((DateUtil.ParseOracleDate(bc.Report.order.admitDate).ToString("G")), bookmarks["ADMIT_DATE_TIME"]);
            Assert.AreEqual(null, bookmarks["ADMIT_PHYSICIANS"]);
            // The assigned-location bookmarks are plain copies of the order's assigned* fields,
            // with no formatting applied.
            Assert.AreEqual(bc.Report.order.assignedBuilding, bookmarks["ASSIGNED_LOCATION_BUILDING"]);
            Assert.AreEqual(bc.Report.order.assignedFloor, bookmarks["ASSIGNED_LOCATION_FLOOR"]);
            Assert.AreEqual(bc.Report.order.assignedPoc, bookmarks["ASSIGNED_LOCATION_POC"]);
            Assert.AreEqual(null, bookmarks["ATTEND_PHYSICIANS"]);
            Assert.AreEqual(null, bookmarks["BODY_BEGIN"]);
            Assert.AreEqual(null, bookmarks["COSIGNER_NAME"]);
            // "MMMM dd, yyyy" gives the full month name, a two-digit day, a comma and a four-digit
            // year. DOS further down expects the same string.
            Assert.AreEqual((DateUtil.ParseOracleDate(bc.Report.order.dateOfService).ToString("MMMM dd, yyyy")), bookmarks["DATE_OF_SERVICE"]);
            // Both dictation-complete bookmarks are derived from voice.endDate, one as the short
            // date and one with the time added.
            Assert.AreEqual((DateUtil.ParseOracleDate(bc.Report.voice.endDate).ToString("d")), bookmarks["DICT_DATE_COMPLETE"]);
            Assert.AreEqual((DateUtil.ParseOracleDate(bc.Report.voice.endDate).ToString("G")), bookmarks["DICT_DATE_TIME_COMPLETE"]);
            Assert.AreEqual(null, bookmarks["DICT_DEPT_NUM"]);
            // DICT_DOC and DICT_PHYS_PHYSICIANID both expect the dictating physician's id, which
            // SetUp sets to "1".
            Assert.AreEqual(bc.Report.dictating.id, bookmarks["DICT_DOC"]);
            // Report.voiceId is null in SetUp, so this non-null expectation shows that
            // DICT_JOB_NUM reads voice.voiceId ("12312") and not the report's own voiceId.
            Assert.AreEqual(bc.Report.voice.voiceId, bookmarks["DICT_JOB_NUM"]);
            Assert.AreEqual(bc.Report.voice.extJobId, bookmarks["DICT_ORIG_ID"]);
            Assert.AreEqual(bc.Report.dictating.pager, bookmarks["DICT_PHYS_ADDRESS1"]);
            Assert.AreEqual(null, bookmarks["DICT_PHYS_ADDRESS2"]);
            Assert.AreEqual(bc.Report.dictating.city, bookmarks["DICT_PHYS_CITY"]);
            Assert.AreEqual(null, bookmarks["DICT_PHYS_COUNTY"]);
            // DICT_PHYS_DEGREE and DICT_PHYS_SUFFIX both expect the physician's title, "MD" in
            // SetUp.
            Assert.AreEqual(bc.Report.dictating.title, bookmarks["DICT_PHYS_DEGREE"]);
            Assert.AreEqual(null, bookmarks["DICT_PHYS_DEPARTMENT"]);
            Assert.AreEqual(bc.Report.dictating.faxNumber, bookmarks["DICT_PHYS_FAX"]);
            Assert.AreEqual(bc.Report.dictating.firstName, bookmarks["DICT_PHYS_FIRSTNAME"]);
            // The full name is first, space, middle, space, last, then ", " and the title. With
            // SetUp's values the middle part is the single letter "m" and the name ends in ", MD".
            Assert.AreEqual(bc.Report.dictating.firstName + " " + bc.Report.dictating.middleName + " " + bc.Report.dictating.lastName + ", " + bc.Report.dictating.title, bookmarks["DICT_PHYS_FULLNAME"]);
            // The initials take one character each from the first, middle and last names and keep
            // their stored case, so the middle letter stays a lowercase "m". Substring(0, 1) needs
            // each part to be non-empty, which SetUp's values ensure.
            Assert.AreEqual(bc.Report.dictating.firstName.Substring(0, 1) + bc.Report.dictating.middleName.Substring(0, 1) + bc.Report.dictating.lastName.Substring(0, 1), bookmarks["DICT_PHYS_INITIALS"]);
            Assert.AreEqual(bc.Report.dictating.lastName, bookmarks["DICT_PHYS_LASTNAME"]);
            Assert.AreEqual(bc.Report.dictating.middleName, bookmarks["DICT_PHYS_MIDDLENAME"]);
            Assert.AreEqual(bc.Report.dictating.pager, bookmarks["DICT_PHYS_PAGER"]);
            Assert.AreEqual(bc.Report.dictating.phone, bookmarks["DICT_PHYS_PHONE"]);
            Assert.AreEqual(bc.Report.dictating.id, bookmarks["DICT_PHYS_PHYSICIANID"]);
            Assert.AreEqual(null, bookmarks["DICT_PHYS_PREFIX"]);
            Assert.AreEqual(null, bookmarks["DICT_PHYS_PRINTERNAME"]);
            Assert.AreEqual(null, bookmarks["DICT_PHYS_SPECIALTY"]);
            Assert.AreEqual(bc.Report.dictating.state, bookmarks["DICT_PHYS_STATE"]);
            Assert.AreEqual(bc.Report.dictating.title, bookmarks["DICT_PHYS_SUFFIX"]);
            Assert.AreEqual(bc.Report.dictating.zip, bookmarks["DICT_PHYS_ZIP"]);
            Assert.AreEqual(null, bookmarks["DICT_REPORT_LEN"]);
            Assert.AreEqual(null, bookmarks["DICT_TRANS_ASSGN"]);
            // DICT_TRANS_NUM comes from globalTelsarixTransId ("2"), not from transId or
            // voice.transId.
            Assert.AreEqual(bc.Report.globalTelsarixTransId, bookmarks["DICT_TRANS_NUM"]);
            // DICT_WORK_TYPE and WORK_TYPE_NAME both expect reportWorktype.name ("demo").
            // voice.worktype is an empty VoiceWorktype and supplies neither.
            Assert.AreEqual(bc.Report.reportWorktype.name, bookmarks["DICT_WORK_TYPE"]);
            Assert.AreEqual(null, bookmarks["DISCHARGE_DATE_mmddyyyy"]);
            Assert.AreEqual(null, bookmarks["DOCUMENT_START"]);
            Assert.AreEqual((DateUtil.ParseOracleDate(bc.Report.order.dateOfService).ToString("MMMM dd, yyyy")), bookmarks["DOS"]);
            Assert.AreEqual(null, bookmarks["ENC_ADMIT_PHYSICIANS"]);
            Assert.AreEqual(null, bookmarks["ENC_CONSULT_PHYSICIANS"]);
            Assert.AreEqual(null, bookmarks["ENC_PRIMARY_PHYSICIANS"]);
            Assert.AreEqual(null, bookmarks["LOCATION_ADDRESS"]);
            Assert.AreEqual(null, bookmarks["LOCATION_CITY"]);
            Assert.AreEqual(null, bookmarks["LOCATION_COUNTY"]);
            Assert.AreEqual(null, bookmarks["LOCATION_STREET"]);
            // The date-of-transaction and date-time-of-transaction bookmarks both expect the same
            // yyyy/MM/dd string, formatted from order.dateOfService.
            Assert.AreEqual((DateUtil.ParseOracleDate(bc.Report.order.dateOfService).ToString("yyyy/MM/dd")), bookmarks["ORDER_DATE_OF_TRANSACTION"]);
            Assert.AreEqual((DateUtil.ParseOracleDate(bc.Report.order.dateOfService).ToString("yyyy/MM/dd")), bookmarks["ORDER_DATE_TIME_OF_TRANSACTION"]);
            // ORDER_DOT is formatted from the same source as DOS but uses numeric MM/dd/yyyy, with
            // two-digit month and day.
            Assert.AreEqual((DateUtil.ParseOracleDate(bc.Report.order.dateOfService).ToString("MM/dd/yyyy")), bookmarks["ORDER_DOT"]);
            Assert.AreEqual(bc.Report.order.enteredBy, bookmarks["ORDER_ENTERED_BY"]);
            Assert.AreEqual(bc.Report.order.entryLocation, bookmarks["ORDER_ENTERERS_LOC"]);
            Assert.AreEqual(bc.Report.order.enteringOrganization, bookmarks["ORDER_ENTERING_ORG"]);
            Assert.AreEqual(null, bookmarks["ORDER_ORDER_CONTROL"]);
            // ORDER_ORDERID copies order.id ("oid"). The ordering-provider and
            // ORDER_PHYS_PHYSICIANID keys both expect the ordering physician's id.
            Assert.AreEqual(bc.Report.order.id, bookmarks["ORDER_ORDERID"]);
            Assert.AreEqual(bc.Report.order.orderingPhysician.id, bookmarks["ORDER_ORDERING_PROVIDER"]);
            // orderingPhysician is the same Physician instance as dictating, so the ORDER_PHYS and
            // DICT_PHYS expectations compare against identical values throughout this block.
            Assert.AreEqual(bc.Report.order.orderingPhysician.pager, bookmarks["ORDER_PHYS_ADDRESS1"]);
            Assert.AreEqual(bc.Report.order.orderingPhysician.city, bookmarks["ORDER_PHYS_CITY"]);
            Assert.AreEqual(null, bookmarks["ORDER_PHYS_COUNTY"]);
            Assert.AreEqual(bc.Report.order.orderingPhysician.title, bookmarks["ORDER_PHYS_DEGREE"]);
            Assert.AreEqual(null, bookmarks["ORDER_PHYS_DEPARTMENT"]);
            Assert.AreEqual(bc.Report.order.orderingPhysician.faxNumber, bookmarks["ORDER_PHYS_FAX"]);
            Assert.AreEqual(bc.Report.order.orderingPhysician.firstName, bookmarks["ORDER_PHYS_FIRSTNAME"]);
            Assert.AreEqual(bc.Report.order.orderingPhysician.lastName, bookmarks["ORDER_PHYS_LASTNAME"]);
            Assert.AreEqual(bc.Report.order.orderingPhysician.middleName, bookmarks["ORDER_PHYS_MIDDLENAME"]);
            Assert.AreEqual(bc.Report.order.orderingPhysician.pager, bookmarks["ORDER_PHYS_PAGER"]);
            Assert.AreEqual(bc.Report.order.orderingPhysician.phone, bookmarks["ORDER_PHYS_PHONE"]);
            // ORDER_PHYS_PREFIX, DEGREE and SUFFIX all expect the title, whereas DICT_PHYS_PREFIX
            // above expects null.
            Assert.AreEqual(bc.Report.order.orderingPhysician.title, bookmarks["ORDER_PHYS_PREFIX"]);
            Assert.AreEqual(null, bookmarks["ORDER_PHYS_PRINTERNAME"]);
            Assert.AreEqual(null, bookmarks["ORDER_PHYS_SPECIALITY"]);
            Assert.AreEqual(bc.Report.order.orderingPhysician.state, bookmarks["ORDER_PHYS_STATE"]);
            Assert.AreEqual(bc.Report.order.orderingPhysician.title, bookmarks["ORDER_PHYS_SUFFIX"]);
            Assert.AreEqual(null, bookmarks["ORDER_QUANTITY_TIMING"]);
            Assert.AreEqual(null, bookmarks["ORDER_RESPONSE_FLAG"]);
            Assert.AreEqual(null, bookmarks["PATIENT_ACCOUNT_NUM"]);
            Assert.AreEqual(null, bookmarks["PATIENT_ADDR1"]);
            Assert.AreEqual(null, bookmarks["PATIENT_BIRTH_PLACE"]);
            Assert.AreEqual(null, bookmarks["PATIENT_CITIZENSHIP"]);
            Assert.AreEqual(null, bookmarks["PATIENT_CURRENT_HEALTH_SERVICE"]);
            Assert.AreEqual(null, bookmarks["PATIENT_CURRENTLOC_BUILDING"]);
            Assert.AreEqual(null, bookmarks["PATIENT_CURRENTLOC_DESCRIPTION"]);
            Assert.AreEqual(null, bookmarks["PATIENT_CURRENTLOC_POC"]);
            // PATIENT_DATE_OF_BIRTH uses yyyy/MM/dd, while PATIENT_DOB further down uses
            // MM/dd/yyyy, both formatted from patient.dob.
            Assert.AreEqual((DateUtil.ParseOracleDate(bc.Report.patient.dob).ToString("yyyy/MM/dd")), bookmarks["PATIENT_DATE_OF_BIRTH"]);
            Assert.AreEqual(null, bookmarks["PATIENT_DATE_OF_DEATH"]);
            Assert.AreEqual(null, bookmarks["PATIENT_DEATH_INDICATOR"]);
            Assert.AreEqual(null, bookmarks["PATIENT_ETHNIC_GROUP"]);
            // Patient values are read from Report.patient. order.patient is a separate, blank
            // Patient, so every non-null expectation here rests on Report.patient.
            Assert.AreEqual(bc.Report.patient.lastName, bookmarks["PATIENT_LASTNAME"]);
            Assert.AreEqual(null, bookmarks["PATIENT_MARITAL_STATUS"]);
            Assert.AreEqual(null, bookmarks["PATIENT_MULTIPLE_BIRTH_INDICATOR"]);
            // PATIENT_PATIENTID is filled from mrn, not from externalId or telsarixGlobalPatientId.
            Assert.AreEqual(bc.Report.patient.mrn, bookmarks["PATIENT_PATIENTID"]);
            Assert.AreEqual(null, bookmarks["PATIENT_PHONE_HOME"]);
            Assert.AreEqual(null, bookmarks["PATIENT_RACE"]);
            Assert.AreEqual(null, bookmarks["PATIENT_STATE"]);
            Assert.AreEqual(null, bookmarks["PATIENT_VISIT_CLASS"]);
            Assert.AreEqual(null, bookmarks["PATIENT_VISIT_TYPE"]);
            Assert.AreEqual(null, bookmarks["PATIENT_ZIP"]);
            Assert.AreEqual(null, bookmarks["PRIMARY_PHYSICIANS"]);
            Assert.AreEqual(null, bookmarks["REF1_PHYS_ADDRESS2"]);
            Assert.AreEqual(null, bookmarks["REF1_PHYS_COUNTY"]);
            Assert.AreEqual(null, bookmarks["REF1_PHYS_DEPARTMENT"]);
            // The REF1 bookmarks are expected to draw only from routingSlips[0]. The second slip
            // appears only in REFER_PHYSICIANS.
            Assert.AreEqual(bc.Report.routingSlips[0].physician.faxNumber, bookmarks["REF1_PHYS_FAX"]);
            // Same layout as the dictating full name. The first slip's physician has middle "H"
            // and title "MD", so the name ends in ", MD".
            Assert.AreEqual(bc.Report.routingSlips[0].physician.firstName + " " + bc.Report.routingSlips[0].physician.middleName + " " + bc.Report.routingSlips[0].physician.lastName + ", " + bc.Report.routingSlips[0].physician.title, bookmarks["REF1_PHYS_FULLNAME"]);
            Assert.AreEqual(bc.Report.routingSlips[0].physician.lastName, bookmarks["REF1_PHYS_LASTNAME"]);
            Assert.AreEqual(bc.Report.routingSlips[0].physician.middleName, bookmarks["REF1_PHYS_MIDDLENAME"]);
            Assert.AreEqual(bc.Report.routingSlips[0].physician.phone, bookmarks["REF1_PHYS_PHONE"]);
            Assert.AreEqual(null, bookmarks["REF1_PHYS_PREFIX"]);
            Assert.AreEqual(null, bookmarks["REF1_PHYS_PRINTERNAME"]);
            Assert.AreEqual(bc.Report.routingSlips[0].physician.state, bookmarks["REF1_PHYS_STATE"]);
            Assert.AreEqual(bc.Report.routingSlips[0].physician.title, bookmarks["REF1_PHYS_SUFFIX"]);
            String referPhysStr = "";
            foreach (RoutingSlip rs in bc.Report.routingSlips)
                referPhysStr += rs.physician.firstName + " " + rs.physician.lastName + ", ";
            if (referPhysStr.Length >= 2)
                referPhysStr = referPhysStr.Substring(0, referPhysStr.Length-2);
            // The expected list puts each slip's physician on its own line as first and last name,
            // adding ", " and the title only when a title is set. The lines are joined by CRLF
            // with no trailing separator and no middle names. The second slip has no title, so its
            // line ends at the surname.
            Assert.AreEqual("John Adams, MD\r\nGeorge Washington", bookmarks["REFER_PHYSICIANS"]);
            Assert.AreEqual(null, bookmarks["TRANS_ADDR1"]);
            Assert.AreEqual(null, bookmarks["TRANS_DEPT"]);
            // The transcriptionist's names come from Report.transcriptionist, which is the same
            // object as originalTranscriptionist and voice.transcriptionist.
            Assert.AreEqual(bc.Report.transcriptionist.firstName, bookmarks["TRANS_FIRSTNAME"]);
            Assert.AreEqual(null, bookmarks["TRANS_INCENTIVE_PLAN"]);
            Assert.AreEqual(bc.Report.transcriptionist.lastName, bookmarks["TRANS_LASTNAME"]);
            Assert.AreEqual(null, bookmarks["TRANS_STATE"]);
            Assert.AreEqual(null, bookmarks["TRANS_ZIP"]);
            // WORK_TYPE_DESCRIPTION copies reportWorktype.description ("demo desc"), next to the
            // name used by the two work-type name bookmarks.
            Assert.AreEqual(bc.Report.reportWorktype.description, bookmarks["WORK_TYPE_DESCRIPTION"]);
            Assert.AreEqual(null, bookmarks["PATIENT_DATE_TIME_OF_DEATH"]);
            Assert.AreEqual(null, bookmarks["FOOTER_DISCHARGE_DATE_mmddyyyy"]);
            Assert.AreEqual(null, bookmarks["HEADER_ADMIT_DATE_mmddyyyy"]);
            Assert.AreEqual(bc.Report.order.orderingPhysician.zip, bookmarks["ORDER_PHYS_ZIP"]);
            Assert.AreEqual(bc.Report.order.orderingPhysician.id, bookmarks["ORDER_PHYS_PHYSICIANID"]);
            // Same first-middle-last-comma-title layout as the dictating and REF1 full names.
            // Since the ordering physician is the dictating physician, the expected text is the
            // same as for DICT_PHYS_FULLNAME.
            Assert.AreEqual(bc.Report.order.orderingPhysician.firstName + " " + bc.Report.order.orderingPhysician.middleName + " " + bc.Report.order.orderingPhysician.lastName + ", " + bc.Report.order.orderingPhysician.title, bookmarks["ORDER_PHYS_FULLNAME"]);
            Assert.AreEqual(null, bookmarks["PATIENT_ALIAS"]);
            Assert.AreEqual(null, bookmarks["PATIENT_CITY"]);
            Assert.AreEqual(bc.Report.patient.middleName, bookmarks["PATIENT_MIDDLENAME"]);
            Assert.AreEqual(null, bookmarks["PATIENT_LATEST_ACCOUNT_NUM"]);
            // PATIENT_ID_EXTERNAL expects externalId ("1"), which SetUp keeps distinct from mrn
            // ("3333") so the two ID bookmarks can be told apart.
            Assert.AreEqual(bc.Report.patient.externalId, bookmarks["PATIENT_ID_EXTERNAL"]);
            Assert.AreEqual(bc.Report.patient.firstName, bookmarks["PATIENT_FIRSTNAME"]);
            Assert.AreEqual(bc.Report.patient.religion, bookmarks["PATIENT_RELIGION"]);
            Assert.AreEqual(null, bookmarks["PATIENT_PRIMARY_LANG"]);
            Assert.AreEqual(null, bookmarks["PATIENT_PHONE_BUSINESS"]);
            Assert.AreEqual(bc.Report.patient.nationality, bookmarks["PATIENT_NATIONALITY"]);
            Assert.AreEqual(bc.Report.patient.mothersMaidenName, bookmarks["PATIENT_MOTHERS_MAIDEN_NAME"]);
            Assert.AreEqual(null, bookmarks["PATIENT_VETERANS_MILITARY_STATUS"]);
            // PATIENT_SEX copies patient.gender ("M") unchanged.
            Assert.AreEqual(bc.Report.patient.gender, bookmarks["PATIENT_SEX"]);
            Assert.AreEqual(null, bookmarks["PATIENT_CURRENTLOC_FLOOR"]);
            Assert.AreEqual(null, bookmarks["PATIENT_CURRENTLOC_BED"]);
            Assert.AreEqual(null, bookmarks["PATIENT_CURRENT_PATIENT_CLASS"]);
            Assert.AreEqual(null, bookmarks["PATIENT_COUNTY"]);
            Assert.AreEqual(null, bookmarks["PATIENT_DRIVERS_LICENSE_NUM"]);
            // PATIENT_DOB uses MM/dd/yyyy: two-digit month, two-digit day and a four-digit year
            // separated by slashes.
            Assert.AreEqual((DateUtil.ParseOracleDate(bc.Report.patient.dob).ToString("MM/dd/yyyy")), bookmarks["PATIENT_DOB"]);
            // hh is the 12-hour hour and tt the AM/PM designator, so the time held in the stored
            // dob string appears in 12-hour form after the date.
            Assert.AreEqual((DateUtil.ParseOracleDate(bc.Report.patient.dob).ToString("yyyy/MM/dd hh:mm:ss tt")), bookmarks["PATIENT_DATE_TIME_OF_BIRTH"]);
            Assert.AreEqual(null, bookmarks["PATIENT_CURRENTLOC_ROOM"]);
            Assert.AreEqual(null, bookmarks["PATIENT_BIRTH_ORDER"]);
            Assert.AreEqual(null, bookmarks["PATIENT_ADDR2"]);
            Assert.AreEqual(bc.Report.patient.mothersId, bookmarks["PATIENT_MOTHERS_ID"]);
            // The patient's full name is first, middle and last joined by single spaces, with no
            // trailing comma and no title, unlike the physician full names.
            Assert.AreEqual(bc.Report.patient.firstName + " " + bc.Report.patient.middleName + " " + bc.Report.patient.lastName, bookmarks["PATIENT_FULLNAME"]);
            Assert.AreEqual(bc.Report.patient.ssn, bookmarks["PATIENT_SSN"]);
            Assert.AreEqual(null, bookmarks["PATIENT_DOD"]);
            Assert.AreEqual(null, bookmarks["TRANS_COUNTY"]);
            Assert.AreEqual(null, bookmarks["TRANS_WGT"]);
            Assert.AreEqual(null, bookmarks["TRANS_MIDDLENAME"]);
            Assert.AreEqual(null, bookmarks["TRANS_ADDR2"]);
            // The expected value takes one letter from each of the transcriptionist's three names.
            // Substring(0, 1) relies on SetUp giving all three a value.
            String expectedTI = bc.Report.transcriptionist.firstName.Substring(0, 1) +
                                bc.Report.transcriptionist.middleName.Substring(0, 1) +
                                bc.Report.transcriptionist.lastName.Substring(0, 1);
            // The whole string is lowercased, so the middle "M" and both capital initials come out
            // lowercase. DICT_PHYS_INITIALS keeps the stored case instead.
            Assert.AreEqual(expectedTI.ToLower(), bookmarks["TRANS_INITIALS"]);
            Assert.AreEqual(null, bookmarks["TRANS_PHONE"]);
            Assert.AreEqual(null, bookmarks["TRANS_CITY"]);
            // TRANS_TRANSID expects the transcriptionist's id ("1"), not the report's transId
            // ("323") or voice.transId ("123").
            Assert.AreEqual(bc.Report.transcriptionist.id, bookmarks["TRANS_TRANSID"]);
            Assert.AreEqual(bc.Report.reportWorktype.name, bookmarks["WORK_TYPE_NAME"]);
            Assert.AreEqual(null, bookmarks["LOCATION_ZIP"]);
            Assert.AreEqual(null, bookmarks["LOCATION_POBOX"]);
            Assert.AreEqual(null, bookmarks["LOCATION_BLOCK"]);
            // The bed, description and room copy the order's assigned* fields, completing the
            // assigned-location group begun above.
            Assert.AreEqual(bc.Report.order.assignedBed, bookmarks["ASSIGNED_LOCATION_BED"]);
            Assert.AreEqual(bc.Report.order.assignedLocDesc, bookmarks["ASSIGNED_LOCATION_DESCRIPTION"]);
            Assert.AreEqual(bc.Report.order.assignedRoom, bookmarks["ASSIGNED_LOCATION_ROOM"]);
            // COMMENTS expects the report's own tag ("tago!"). order.tag ("3434") holds a
            // different value, so the assert shows which of the two tags is read.
            Assert.AreEqual(bc.Report.tag, bookmarks["COMMENTS"]);
            Assert.AreEqual(null, bookmarks["CONSULT_PHYSICIANS"]);
            Assert.AreEqual(null, bookmarks["COSIGNER_SPECIALTY"]);
            Assert.AreEqual(null, bookmarks["DISCHARGE_DATE"]);
            Assert.AreEqual(null, bookmarks["DISCHARGE_DATE_TIME"]);
            Assert.AreEqual(null, bookmarks["ENC_ATTEND_PHYSICIANS"]);
            Assert.AreEqual(null, bookmarks["ENC_REFER_PHYSICIANS"]);
            Assert.AreEqual(null, bookmarks["LOCATION_APARTMENT"]);
            Assert.AreEqual(null, bookmarks["LOCATION_STATE"]);
            Assert.AreEqual(null, bookmarks["ORDER_PHYS_ADDRESS2"]);
            Assert.AreEqual(null, bookmarks["PATIENT_CURRENT_PATIENT_TYPE"]);
            Assert.AreEqual(null, bookmarks["PATIENT_VISIT_HEALTH_SERVICE"]);
            Assert.AreEqual(bc.Report.routingSlips[0].physician.pager, bookmarks["REF1_PHYS_ADDRESS1"]);
            Assert.AreEqual(bc.Report.routingSlips[0].physician.city, bookmarks["REF1_PHYS_CITY"]);
            // REF1_PHYS_DEGREE expects the first slip physician's title, "MD".
            Assert.AreEqual(bc.Report.routingSlips[0].physician.title, bookmarks["REF1_PHYS_DEGREE"]);
            Assert.AreEqual(bc.Report.routingSlips[0].physician.firstName, bookmarks["REF1_PHYS_FIRSTNAME"]);
            // The first slip's physician has first, middle ("H") and last names set, so the
            // expected initials are three uppercase letters taken in that order.
            Assert.AreEqual(bc.Report.routingSlips[0].physician.firstName.Substring(0, 1) +
                            bc.Report.routingSlips[0].physician.middleName.Substring(0, 1) + bc.Report.routingSlips[0].physician.lastName.Substring(0, 1)
                            , bookmarks["REF1_PHYS_INITIALS"]);
            Assert.AreEqual(bc.Report.routingSlips[0].physician.pager, bookmarks["REF1_PHYS_PAGER"]);
            // null is expected because SetUp never assigns an id to either slip's physician. The
            // zero-slip and empty-report tests expect "" for this key instead.
            Assert.AreEqual(null, bookmarks["REF1_PHYS_PHYSICIANID"]);
            Assert.AreEqual(null, bookmarks["REF1_PHYS_SPECIALTY"]);
            Assert.AreEqual(bc.Report.routingSlips[0].physician.zip, bookmarks["REF1_PHYS_ZIP"]);
            // ORDER_STUDY_DESCRIPTION copies order.description ("description").
            Assert.AreEqual(bc.Report.order.description, bookmarks["ORDER_STUDY_DESCRIPTION"]);
            // The two creation-date bookmarks use the short-date pattern and read
            // voice.creationDate and voice.extCreationDate separately.
            Assert.AreEqual((DateUtil.ParseOracleDate(bc.Report.voice.creationDate)).ToString("d"), bookmarks["DICT_CREATION_DATE"]);
            Assert.AreEqual((DateUtil.ParseOracleDate(bc.Report.voice.extCreationDate)).ToString("d"), bookmarks["DICT_EXT_CREATION_DATE"]);
        }

        /// <summary>
        /// NUnit runs this method before every test, so each test starts from a new catalog and a
        /// fully populated report, whatever the previous test changed.
        /// </summary>
        [SetUp()]
        public void SetUp()
        {
            bc = new BookmarkCatalog();
            bc.Report = new ReportEx();
            // This one Physician becomes the dictating physician, the order's ordering physician
            // and the voice's dictating physician. A name change through any of these members
            // changes all three.
            Physician physician = new Physician();
            physician.faxEnabled = true;
            physician.faxNumber = "3054449999";
            physician.firstName = "Samuel";
            physician.id = "1";
            physician.lastName = "Porter";
            // The middle name is stored in lowercase, which is why the expected dictating and
            // ordering initials keep a lowercase middle letter.
            physician.middleName = "m";
            physician.physicianType = 1;
            physician.title = "MD";
            physician.transAccount = "aamt";
            physician.city = "Miami";
            physician.pager = "8888888888";
            physician.phone = "3333333333";
            physician.state = "FL";
            // Every name part is non-empty, which the Substring(0, 1) calls in the initials
            // expectations need.
            physician.zip = "12345";
            bc.Report.dictating = physician;
            bc.Report.displayId = "1";
            bc.Report.documentType = "docType";
            bc.Report.downloaded = true;
            bc.Report.firstReportInTrans = "1";
            bc.Report.globalTelsarixReportId = "1";
            // The three transaction ids (this one, transId and voice.transId) are given different
            // values, so the DICT_TRANS_NUM assert can tell them apart.
            bc.Report.globalTelsarixTransId = "2";
            bc.Report.id = "1";
            // Each date is stored as DateTime.Now.ToString(), text in the current culture. Each
            // call reads the clock separately, and every date assertion parses these strings
            // before formatting them.
            bc.Report.lastModifiedDate = DateTime.Now.ToString();
            bc.Report.lastNoteDate = DateTime.Now.ToString();
            // Only the order fields that the bookmark expectations read are relevant to the
            // asserts. The others are filled so the order is fully populated.
            bc.Report.order = new Order();
            bc.Report.order.accountNumber = "123";
            bc.Report.order.admitDate = DateTime.Now.ToString();
            bc.Report.order.assignedBed = "1";
            bc.Report.order.assignedBuilding = "Blding";
            bc.Report.order.assignedFloor = "5th floor";
            bc.Report.order.assignedLocDesc = "locdesc";
            bc.Report.order.assignedPoc = "34234";
            bc.Report.order.assignedRoom = "521";
            bc.Report.order.creationDate = DateTime.Now.ToString();
            bc.Report.order.dateOfService = DateTime.Now.ToString();
            bc.Report.order.description = "description";
            bc.Report.order.dischargeDate = DateTime.Now.ToString();
            bc.Report.order.encounterId = "123241235321";
            bc.Report.order.enteredBy = "dskjgslkj";
            bc.Report.order.enteringOrganization = "entering org";
            bc.Report.order.entryLocation = "location";
            bc.Report.order.id = "oid";
            bc.Report.order.telsarixGlobalOrderId = "1231";
            // The ordering physician is the same instance as dictating, not a copy.
            bc.Report.order.orderingPhysician = physician;
            // order.patient is left blank. The patient bookmarks are expected to come from
            // Report.patient, set further down.
            bc.Report.order.patient = new Patient();
            bc.Report.order.resultStatus = 1;
            bc.Report.order.tag = "3434";
            bc.Report.order.transAccount = "aamt";
            // This Transcriptionist is assigned to originalTranscriptionist, transcriptionist and
            // voice.transcriptionist, so all three share one object.
            Transcriptionist transcriptionist = new Transcriptionist();
            transcriptionist.firstName = "Dana";
            // An uppercase middle name shows that TRANS_INITIALS lowercases it, in contrast to the
            // dictating physician's stored lowercase "m".
            transcriptionist.middleName = "M";
            transcriptionist.id = "1";
            transcriptionist.lastName = "Whitfield";
            bc.Report.originalTranscriptionist = transcriptionist;
            // mrn, externalId and telsarixGlobalPatientId get three different values, so each
            // patient ID bookmark can be traced to a single source field.
            bc.Report.patient = new Patient();
            bc.Report.patient.dob = DateTime.Now.ToString();
            bc.Report.patient.externalId = "1";
            bc.Report.patient.firstName = "John";
            bc.Report.patient.gender = "M";
            bc.Report.patient.lastName = "Smith";
            bc.Report.patient.telsarixGlobalPatientId = "3523";
            bc.Report.patient.middleName = "H";
            bc.Report.patient.mothersId = "33";
            bc.Report.patient.mothersMaidenName = "Johnson";
            bc.Report.patient.mrn = "3333";
            bc.Report.patient.nationality = "W";
            bc.Report.patient.religion = "Cath";
            bc.Report.patient.ssn = "222345567";
            bc.Report.patient.transAccount = "aamt";
            bc.Report.reportCreationDate = DateTime.Now.ToString();
            bc.Report.reportHistory = new ReportHistory();
            bc.Report.reportWorktype = new ReportWorktype();
            bc.Report.reportWorktype.description = "demo desc";
            bc.Report.reportWorktype.telsarixGlobalId = "1";
            bc.Report.reportWorktype.name = "demo";
            bc.Report.reportWorktype.transAccount = "aamt";
            bc.Report.searchBeginCreationDate = DateTime.Now.ToString();
            bc.Report.searchBeginDateOfService = DateTime.Now.ToString();
            bc.Report.searchBeginLastModifiedDate = DateTime.Now.ToString();
            bc.Report.searchEndCreationDate = DateTime.Now.ToString();
            bc.Report.searchEndDateOfService = DateTime.Now.ToString();
            bc.Report.searchEndLastModifiedDate = DateTime.Now.ToString();
            bc.Report.signDate = DateTime.Now.ToString();
            bc.Report.signoffPhysicianId = "1";
            bc.Report.status = "whatever status";
            // The report's tag differs from order.tag, so the COMMENTS assert shows which of the
            // two tags is read.
            bc.Report.tag = "tago!";
            bc.Report.templateName = "template name";
            bc.Report.transAccount = "aamt";
            bc.Report.transcriptionist = transcriptionist;
            bc.Report.transId = "323";
            // voice.voiceId is set while Report.voiceId is set to null further down, so
            // DICT_JOB_NUM can only match by reading the voice.
            bc.Report.voice = new Voice();
            bc.Report.voice.archived = true;
            bc.Report.voice.creationDate = DateTime.Now.ToString();
            bc.Report.voice.dictatingPhysician = physician;
            bc.Report.voice.duration = "1231";
            bc.Report.voice.endDate = DateTime.Now.ToString();
            bc.Report.voice.error = "343215";
            bc.Report.voice.extCreationDate = DateTime.Now.ToString();
            bc.Report.voice.extJobId = "132412";
            bc.Report.voice.extSystem = "fcs";
            bc.Report.voice.filename = "3253253.sollatra";
            bc.Report.voice.filesize = "342";
            bc.Report.voice.filetype = "333";
            bc.Report.voice.incompleted = false;
            bc.Report.voice.installId = "3423";
            bc.Report.voice.lastModifiedDate = DateTime.Now.ToString();
            bc.Report.voice.lastRevokedDate = DateTime.Now.ToString();
            bc.Report.voice.mrn = "21342";
            bc.Report.voice.noteCount = 45;
            bc.Report.voice.priority = "high";
            bc.Report.voice.sourceDevice = "323";
            bc.Report.voice.startDate = DateTime.Now.ToString();
            bc.Report.voice.status = 4;
            bc.Report.voice.transAccount = "demo";
            bc.Report.voice.transcriptionist = transcriptionist;
            bc.Report.voice.transId = "123";
            bc.Report.voice.voiceId = "12312";
            // The voice's worktype is left empty, so the work-type bookmarks can only be filled
            // from reportWorktype.
            bc.Report.voice.worktype = new VoiceWorktype();
            bc.Report.voiceId = null;
            // There are two slips: the first has a title, and the second has none and no id. The
            // REF1 asserts read the first slip, and the REFER_PHYSICIANS expectation relies on the
            // second having no title.
            bc.Report.routingSlips = new RoutingSlip[2];
            bc.Report.routingSlips[0] = new RoutingSlip();
            bc.Report.routingSlips[0].physician = new Physician();
            bc.Report.routingSlips[0].physician.lastName = "Adams";
            bc.Report.routingSlips[0].physician.firstName = "John";
            bc.Report.routingSlips[0].physician.middleName = "H";
            bc.Report.routingSlips[0].physician.city = "Miami";
            bc.Report.routingSlips[0].physician.pager = "8888888888";
            bc.Report.routingSlips[0].physician.phone = "3333333333";
            bc.Report.routingSlips[0].physician.state = "FL";
            bc.Report.routingSlips[0].physician.zip = "12345";
            bc.Report.routingSlips[0].physician.title = "MD";
            // No title is assigned to this physician, so its line in the REFER_PHYSICIANS list has
            // no comma-and-title suffix.
            bc.Report.routingSlips[1] = new RoutingSlip();
            bc.Report.routingSlips[1].physician = new Physician();
            bc.Report.routingSlips[1].physician.lastName = "Washington";
            bc.Report.routingSlips[1].physician.firstName = "George";
            bc.Report.routingSlips[1].physician.middleName = "W";
            bc.Report.routingSlips[1].physician.city = "Miami";
            bc.Report.routingSlips[1].physician.pager = "8888888888";
            bc.Report.routingSlips[1].physician.phone = "3333333333";
            bc.Report.routingSlips[1].physician.state = "FL";
            bc.Report.routingSlips[1].physician.zip = "12345";

        }
    }
}
