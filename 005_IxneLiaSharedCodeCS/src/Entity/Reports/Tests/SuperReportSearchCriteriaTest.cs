/*
 * Tests the text SuperReportSearchCriteria.ToString builds from a ReportSearchCriteria, one
 * section per field that is set. The test fills fields one at a time and extends the expected
 * string to match, which pins down the order of sections and their labels. Sections are joined by
 * "; " with none before the first; several values in one section are joined by ", "; a date range
 * reads "label: from - to". A new ReportSearchCriteria starts a fresh expected string, and a new
 * wrapper is built from the criteria before each ToString.
 */
using NUnit.Framework ;
using IxneLia.SharedCodeCS.Util ;
using IxneLia.SharedCodeCS.Entity.Worktypes ;

namespace IxneLia.SharedCodeCS.Entity.Reports.Tests
{
	[TestFixture]
	public class SuperReportSearchCriteriaTest
	{
		private SuperReportSearchCriteria	srsc ;
		private ReportSearchCriteria rsc ;

		[Test]
		public void ToStringTest()
		{
			// The expected text grows in step with the criteria, so each assertion checks every
			// section set so far, in order.
			string expectedResult = "" ;
			string result = "" ;

			// Search patient
			rsc.searchPatients = new Patient[1] ;
			rsc.searchPatients[0] = new Patient() ;
			rsc.searchPatients[0].lastName = "Smith" ;
			// The first section gets no "; " before it.
			expectedResult += "Patient Lastname(s): " + rsc.searchPatients[0].lastName ;
			srsc = new SuperReportSearchCriteria(rsc) ;
			result = srsc.ToString() ;
			Assert.AreEqual(expectedResult, result) ;

			rsc.searchPatients[0].firstName = "John" ;
			// Patient sections come in the order last name, first name, MRN.
			expectedResult += "; Patient Firstname(s): " + rsc.searchPatients[0].firstName ;
			srsc = new SuperReportSearchCriteria(rsc) ;
			result = srsc.ToString() ;
			Assert.AreEqual(expectedResult, result) ;
			
			rsc.searchPatients[0].mrn = "123" ;
			expectedResult += "; Patient MRN(s): " + rsc.searchPatients[0].mrn ;
			srsc = new SuperReportSearchCriteria(rsc) ;
			result = srsc.ToString() ;
			Assert.AreEqual(expectedResult, result) ;
			
			// Search account
			rsc.searchAccounts = new string[1] ;
			rsc.searchAccounts[0] = "aamt" ;
			expectedResult += "; Trans Account(s): " + rsc.searchAccounts[0] ;
			srsc = new SuperReportSearchCriteria(rsc) ;
			result = srsc.ToString() ;
			Assert.AreEqual(expectedResult, result) ;
			
			// Replacing the criteria drops the patient sections, so the expected text is rebuilt
			// from the accounts section alone.
			rsc = new ReportSearchCriteria() ;
			rsc.searchAccounts = new string[2] ;
			rsc.searchAccounts[0] = "aamt" ;
			rsc.searchAccounts[1] = "demo" ;
			// Several values in one section are joined by ", ", giving "Trans Account(s): aamt,
			// demo".
			expectedResult = "Trans Account(s): " + rsc.searchAccounts[0] + ", " + rsc.searchAccounts[1] ;
			srsc = new SuperReportSearchCriteria(rsc) ;
			result = srsc.ToString() ;
			Assert.AreEqual(expectedResult, result) ;
			
			// Search trans ID
			rsc.transId = "123" ;
			expectedResult += "; Trans Id: " + rsc.transId ;
			srsc = new SuperReportSearchCriteria(rsc) ;
			result = srsc.ToString() ;
			Assert.AreEqual(expectedResult, result) ;
			
			// Search voice ID
			rsc.searchVoice = new Voice() ;
			rsc.searchVoice.voiceId = "3222" ;
			expectedResult += "; Voice Id: " + rsc.searchVoice.voiceId ;
			srsc = new SuperReportSearchCriteria(rsc) ;
			result = srsc.ToString() ;
			Assert.AreEqual(expectedResult, result) ;
			
			// Search Physician
			rsc.searchDictatings = new Physician[1] ;
			rsc.searchDictatings[0] = new Physician() ;
			rsc.searchDictatings[0].lastName = "Brook" ;
			expectedResult += "; Physician Lastname(s): " + rsc.searchDictatings[0].lastName ;
			srsc = new SuperReportSearchCriteria(rsc) ;
			result = srsc.ToString() ;
			Assert.AreEqual(expectedResult, result) ;
			
			// Search Transcriptionist
			rsc.searchTranscriptionists = new Transcriptionist[1] ;
			rsc.searchTranscriptionists[0] = new Transcriptionist() ;
			rsc.searchTranscriptionists[0].lastName = "Harwell" ;
			expectedResult += "; MT Lastname(s): " + rsc.searchTranscriptionists[0].lastName ;
			srsc = new SuperReportSearchCriteria(rsc) ;
			result = srsc.ToString() ;
			Assert.AreEqual(expectedResult, result) ;
			
			// Search ReportWorktypes
			rsc.searchReportWorktypes = new ReportWorktype[1] ;
			rsc.searchReportWorktypes[0] = new ReportWorktype() ;
			rsc.searchReportWorktypes[0].name = "STAT" ;
			expectedResult += "; ReportWorktype(s): " + rsc.searchReportWorktypes[0].name ;
			srsc = new SuperReportSearchCriteria(rsc) ;
			result = srsc.ToString() ;
			Assert.AreEqual(expectedResult, result) ;

			// Creation Date
			rsc = new ReportSearchCriteria() ;
			expectedResult = "" ;
			// From and to are both built with the same helper; the test only needs the two strings
			// to appear in the output as given.
			rsc.creationDateFrom = DateUtil.MakeOracleDateString(new System.DateTime(2005, 06, 01)) ;
			rsc.creationDateTo = DateUtil.MakeOracleDateString(new System.DateTime(2005, 06, 01)) ;
			expectedResult += "Creation Date: " + rsc.creationDateFrom + " - " + rsc.creationDateTo ;
			srsc = new SuperReportSearchCriteria(rsc) ;
			result = srsc.ToString() ;
			Assert.AreEqual(expectedResult, result) ;

			// Last modified date
			rsc = new ReportSearchCriteria() ;
			expectedResult = "" ;
			rsc.lastModifiedDateFrom = DateUtil.MakeOracleDateString(new System.DateTime(2005, 06, 01)) ;
			rsc.lastModifiedDateTo = DateUtil.MakeOracleDateString(new System.DateTime(2005, 06, 01)) ;
			expectedResult += "Last Modified Date: " + rsc.lastModifiedDateFrom + " - " + rsc.lastModifiedDateTo ;
			srsc = new SuperReportSearchCriteria(rsc) ;
			result = srsc.ToString() ;
			Assert.AreEqual(expectedResult, result) ;

			// Date of service
			rsc = new ReportSearchCriteria() ;
			expectedResult = "" ;
			rsc.dateOfServiceFrom = DateUtil.MakeOracleDateString(new System.DateTime(2005, 06, 01)) ;
			rsc.dateOfServiceTo = DateUtil.MakeOracleDateString(new System.DateTime(2005, 06, 01)) ;
			expectedResult += "DOS Date: " + rsc.dateOfServiceFrom + " - " + rsc.dateOfServiceTo ;
			srsc = new SuperReportSearchCriteria(rsc) ;
			result = srsc.ToString() ;
			Assert.AreEqual(expectedResult, result) ;

			// Status
			rsc.unsignedSearchStatus = "on" ;
			expectedResult += "; Status: Unsigned" ;
			srsc = new SuperReportSearchCriteria(rsc) ;
			result = srsc.ToString() ;
			Assert.AreEqual(expectedResult, result) ;

			rsc.signedSearchStatus = "on" ;
			// Each further flag adds its name after ", " in the order unsigned, signed,
			// incomplete, rejected.
			expectedResult += ", Signed" ;
			srsc = new SuperReportSearchCriteria(rsc) ;
			result = srsc.ToString() ;
			Assert.AreEqual(expectedResult, result) ;

			rsc.incompleteSearchStatus = "on" ;
			expectedResult += ", Incomplete" ;
			srsc = new SuperReportSearchCriteria(rsc) ;
			result = srsc.ToString() ;
			Assert.AreEqual(expectedResult, result) ;

			rsc.rejectedSearchStatus = "on" ;
			expectedResult += ", Rejected" ;
			srsc = new SuperReportSearchCriteria(rsc) ;
			result = srsc.ToString() ;
			Assert.AreEqual(expectedResult, result) ;
		}
		
		[SetUp]
		public void SetUp()
		{
			// Gives each test a fresh ReportSearchCriteria; the single test also replaces it part
			// way through.
			this.rsc = new ReportSearchCriteria() ;
		}
	}
}
