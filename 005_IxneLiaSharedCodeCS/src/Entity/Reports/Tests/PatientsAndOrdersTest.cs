/*
 * NUnit tests for the patient, order, physician and worktype factories of ReportManager. Each
 * handler runs synchronously through DoCall against a test server, with the managers signed in as
 * orduser. The tests rely on fixed server records for account ccmt: patients M01, M02 and C01,
 * physicians P400, P410 and P411, and its worktypes. They check that results come back with the
 * expected contents and that ids that do not resolve return null.
 */
using System.Collections;
using IxneLia.SharedCodeCS.Entity.Physicians;
using IxneLia.SharedCodeCS.WebService;
using IxneLia.SharedCodeCS.WebService.Tests;
using NUnit.Framework;

namespace IxneLia.SharedCodeCS.Entity.Reports.Tests
{
	/// <summary>
	/// The patient, order, physician and worktype jobs through ReportManager against the stand-in,
	/// as orduser on the records of account ccmt that only these tests and the cancel-order test use.
	/// </summary>
	[TestFixture]
	public class PatientsAndOrdersTest : StandInServerTest
	{
		ReportManager reports;

		/// <summary>
		/// Overrides the base hook so that, once the config points at the server, the managers
		/// start signed in as orduser; reports is taken from them.
		/// </summary>
		public override void PointConfigAtStandIn()
		{
			base.PointConfigAtStandIn();
			StartManagers("orduser", "ord-Pass1");
			reports = Managers.ReportManager;
		}

		/// <summary>
		/// A minimal patient key, MRN plus account, which is enough for the get and report lookups.
		/// </summary>
		static Patient InCcmt(string mrn)
		{
			Patient p = new Patient();
			p.mrn = mrn;
			p.transAccount = "ccmt";
			return p;
		}

		/// <summary>
		/// A linear scan in which each item must be a SuperPatient.
		/// </summary>
		static bool HasMrn(ArrayList patients, string mrn)
		{
			foreach (SuperPatient p in patients)
				if (p.Patient.mrn == mrn) return true;
			return false;
		}

		[Test]
		public void Patients()
		{
			SuperPatient sp = new SuperPatient();
			sp.Patient.lastName = "Vale";
			sp.Patient.transAccount = "ccmt";
			// No MRN is supplied, and the test reads the one the server put in the result.
			AsynchRequestHandlerCreatePatient create = reports.CreatePatient(sp, true);
			create.DoCall();
			Patient created = create.Result.Patient;
			created.firstName = "Anna";
			reports.UpdatePatient(new SuperPatient(created)).DoCall();
			SuperPatient byId = new SuperPatient();
			// Fetched by global id alone, to check that the update reached the server.
			byId.Patient.telsarixGlobalPatientId = created.telsarixGlobalPatientId;
			AsynchRequestHandlerGetPatient get = reports.GetPatient(byId);
			get.DoCall();
			Assert.AreEqual("Anna", get.Result.Patient.firstName);
			Assert.AreEqual(created.mrn, get.Result.Patient.mrn);

			PatientSearchCriteria criteria = new PatientSearchCriteria();
			criteria.transAccounts = new string[] { "ccmt" };
			AsynchRequestHandlerSearchPatients search = reports.SearchPatients(criteria);
			search.DoCall();
			AsynchRequestHandlerSearchPatientsWithReports withReports = reports.SearchPatientsWithReports(criteria);
			withReports.DoCall();
			Assert.IsTrue(HasMrn(search.Result, created.mrn));
			// The new patient has no reports, so the with-reports search leaves it out, while M02
			// is included.
			Assert.IsFalse(HasMrn(withReports.Result, created.mrn));
			Assert.IsTrue(HasMrn(withReports.Result, "M02"));

			// M01 (an Unsigned report, order W-1 with a referring physician) into M02 (an Incomplete report).
			reports.MergePatient("M01", "M02", "ccmt").DoCall();
			get = reports.GetPatient(new SuperPatient(InCcmt("M01")));
			get.DoCall();
			// After the merge, the source MRN no longer resolves and GetPatient gives null.
			Assert.IsNull(get.Result);
			Patient[] merged = { InCcmt("M02") };
			AsynchRequestHandlerGetPatientReports complete = reports.GetPatientReports(merged);
			complete.DoCall();
			AsynchRequestHandlerGetPatientReportsWithAllStatus all = reports.GetPatientReportsWithAllStatus(merged);
			all.DoCall();
			// The plain call yields one report, 5401, and the all-status call yields two. Both
			// results are keyed by report id.
			Assert.AreEqual(new object[] { "5401" }, new ArrayList(complete.Result.Keys).ToArray());
			Assert.AreEqual(2, all.Result.Count);
			// The factory passed the user id, so the returned reports carry it.
			Assert.AreEqual(Managers.UserId, ((SuperReport)all.Result["5402"]).UserId);
			AsynchRequestHandlerGetRecentRefPhysiciansforPatient referring = reports.GetRecentRefPhysiciansforPatient(merged[0]);
			referring.DoCall();
			// The referring physician from the order merged in from M01 now appears for M02.
			Assert.AreEqual("P410", ((SuperPhysician)referring.Result[0]).Physician.id);
		}

		/// <summary>
		/// Builds a one-entry routing-slip list. physicianType is kept as given and read back in
		/// Orders.
		/// </summary>
		static ArrayList SlipTo(string physicianId, int type)
		{
			Physician p = new Physician();
			p.id = physicianId;
			p.physicianType = type;
			return new ArrayList(new object[] { new SuperPhysician(p) });
		}

		[Test]
		public void Orders()
		{
			SuperOrder so = new SuperOrder();
			so.order.transAccount = "ccmt";
			so.order.patient.mrn = "C01";
			so.order.orderingPhysician.id = "P400";
			so.order.dateOfService = "05/20/2002";
			AsynchRequestHandlerCreateOrder create = reports.CreateOrder(so, SlipTo("P410", 2));
			create.DoCall();
			Order created = create.Result.order;
			AsynchRequestHandlerGetOrderAndOrderRoutingSlip get = reports.GetOrderAndOrderRoutingSlips(new SuperOrder(created));
			get.DoCall();
			// The first name comes from the server's record for C01, not from the request, which
			// sent only the MRN.
			Assert.AreEqual("Hugo", get.Result.order.patient.firstName);
			Assert.AreEqual("P410", ((SuperRoutingSlip)get.ResultRoutingSlip[0]).RoutingSlip.physician.id);

			created.dateOfService = "05/21/2002";
			// The update replaces the slip list: afterwards there is exactly one slip, of type 2.
			reports.UpdateOrder(new SuperOrder(created), SlipTo("P411", 2)).DoCall();
			AsynchRequestHandlerGetOrder getOrder = reports.GetOrder(new SuperOrder(created));
			getOrder.DoCall();
			Assert.AreEqual("05/21/2002", getOrder.Result.order.dateOfService);
			AsynchRequestHandlerGetOrderRoutingSlips slips = reports.GetOrderRoutingSlips(created);
			slips.DoCall();
			Assert.AreEqual(1, slips.Result.Count);
			Assert.AreEqual(2, ((SuperRoutingSlip)slips.Result[0]).RoutingSlip.physicianType);

			OrderSearchCriteria criteria = new OrderSearchCriteria();
			criteria.transAccount = "ccmt";
			criteria.patientMrn = "C01";
			criteria.dateOfServiceFrom = "05/21/2002";
			AsynchRequestHandlerSearchOrders search = reports.SearchOrders(criteria);
			search.DoCall();
			// The search from 05/21/2002 must return the updated order as its last entry, and only
			// orders for C01.
			Assert.AreEqual(created.telsarixGlobalOrderId, ((SuperOrder)search.Result[search.Result.Count - 1]).order.telsarixGlobalOrderId);
			foreach (SuperOrder found in search.Result)
				Assert.AreEqual("C01", found.order.patient.mrn);

			// An id that no order on the server has, so GetOrder returns null.
			created.telsarixGlobalOrderId = "1982304982171";
			getOrder = reports.GetOrder(new SuperOrder(created));
			getOrder.DoCall();
			Assert.IsNull(getOrder.Result);
		}

		[Test]
		public void PhysiciansAndWorktypes()
		{
			PhysicianSearchCriteria criteria = new PhysicianSearchCriteria();
			criteria.transAccounts = new string[] { "ccmt" };
			criteria.physicianType = TransWrapper.PHYSICIAN_REFERRING;
			AsynchRequestHandlerSearchPhysicians search = reports.SearchPhysicians(criteria);
			search.DoCall();
			// There are two referring physicians in ccmt. The dictating search, narrowed by the
			// last-name fragment "wo", finds only P400.
			Assert.AreEqual(2, search.Result.Count);
			criteria.physicianType = TransWrapper.PHYSICIAN_DICTATING;
			criteria.lastName = "wo";
			search = reports.SearchPhysicians(criteria);
			search.DoCall();
			Assert.AreEqual("P400", ((SuperPhysician)search.Result[0]).Physician.id);
			Assert.AreEqual(1, search.Result.Count);

			ReportWorktypeSearchCriteria worktypes = new ReportWorktypeSearchCriteria();
			worktypes.transAccounts = new string[] { "ccmt" };
			worktypes.name = "o";
			// The name fragment "o" matches only "Operative note" among the ccmt worktypes.
			AsynchRequestHandlerSearchReportWorktypes searchWorktypes = reports.SearchReportWorktypes(worktypes);
			searchWorktypes.DoCall();
			Assert.AreEqual("Operative note", ((SuperReportWorktype)searchWorktypes.Result[0]).ReportWorktype.description);
			Assert.AreEqual(1, searchWorktypes.Result.Count);

			// The account's list is fetched once and kept.
			ReportWorktypes cached = Managers.TransAccountManager.GetTransAccount("ccmt").ReportWorktypes;
			// The list is keyed by worktype code, HP among them. AreSame below checks that both
			// calls return the same object, not just equal contents.
			AsynchRequestHandlerGetReportWorktypes list = (AsynchRequestHandlerGetReportWorktypes)cached.GetList();
			list.DoCall();
			Assert.AreEqual(2, list.Result.Count);
			Assert.IsNotNull(list.Result["HP"]);
			AsynchRequestHandlerGetReportWorktypes again = (AsynchRequestHandlerGetReportWorktypes)cached.GetList();
			again.DoCall();
			Assert.AreSame(list.Result, again.Result);
		}
	}
}
