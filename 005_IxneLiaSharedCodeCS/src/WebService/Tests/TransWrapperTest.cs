/*
 * Provides shared fixture state for tests that drive a TransWrapper against two transcription
 * server nodes. Before each test it marks both nodes online through an HTTP status page and sets
 * the network timeout. It also builds a fresh TransWrapper with null credentials, plus sample
 * voice and worktype data. The fixture teardown marks both nodes online again. Members are
 * protected, so subclasses such as TransWrapperMultiTest inherit the same setup.
 */
using System.Xml.Serialization;
using NUnit.Framework;
using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS.Util;

namespace IxneLia.SharedCodeCS.WebService.Tests
{
	[TestFixture]
    public class TransWrapperTest : IxneLiaTest
	{
		protected static string transServiceName = "transcription-1.3";
		protected static string host = "transserver.corp.example";

        protected string[] nodes = { "http://localhost", "http://localhost:81" };
		
        protected string account = "aamt";
		protected string[] accounts = { "aamt", "demo" };
		protected PhysicianSearchCriteria physicianSearchCriteria = new PhysicianSearchCriteria();
		protected PatientSearchCriteria patientSearchCriteria = new PatientSearchCriteria();
		protected ReportWorktypeSearchCriteria reportWorktypeSearchCriteria = new ReportWorktypeSearchCriteria();
		
		protected Voice voice = new Voice();
		protected VoiceWorktype[] voiceWorktypes = null;
		protected Patient patient = new Patient();
		
		protected TransWrapper tw;

		protected const int VOICEACTIONSUCCESS = 0;
		protected const int VOICEACTIONWARNING = 1;
		protected const int VOICEACTIONFAILURE = 2;

		[TestFixtureSetUp]
        public override void TestFixtureSetUp()
        {
			base.TestFixtureSetUp();
			// This runs after the base setup, so this level is the one in effect for the rest of
			// the fixture.
			Log.Level = LogFile.LogLevel.PROD_DEBUG;
        }

		[SetUp]
		public virtual void SetUp()
		{
			// need to reset this to its default in case some test changed it!
			Log.logEvent("=============== New Test - begin setup ==================");

			setNodeStatus("online", transServiceName, nodes[0]);
			setNodeStatus("online", transServiceName, nodes[1]);

			Config.SetSetting("Network", "ServerTimeout", (900000).ToString());
			
			tw = new TransWrapper();
			// Each fresh wrapper starts with null credentials, so no username or password carries
			// over from an earlier test.
			tw.Username = null;
			tw.Password = null;
			
			voice.voiceId = "3226148";
			voiceWorktypes = new VoiceWorktype[2];
			voiceWorktypes[0] = new VoiceWorktype();
			voiceWorktypes[0].id = "2043";
			voiceWorktypes[1] = new VoiceWorktype();
			voiceWorktypes[1].id = "2044";

			Log.logEvent("=============== New Test - end setup ==================");
		}

		[TestFixtureTearDown]
		public void TestFixtureTearDown() 
		{
			// ensure that the nodes are marked as online for any future TestCases
			setNodeStatus("online", transServiceName, nodes[0]);
			setNodeStatus("online", transServiceName, nodes[1]);
		}


		/// <summary>
		/// Builds the URL from the host, the service name and the nodeStatus.jsp page with
		/// newStatus set to the status, then fetches it. The host parameter shadows the static host
		/// field, so callers pass a node URL from nodes.
		/// </summary>
		protected void setNodeStatus(string status, string service, string host)
		{
			string url = host + "/" + service + "/nodeStatus.jsp?newStatus=" + status;
			WebUtil.GetHTTPPage(url, 30 * 1000);
		}
	}
}
