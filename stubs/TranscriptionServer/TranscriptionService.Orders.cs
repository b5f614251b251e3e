// Part of the stand-in for the transcription server: patients, orders and their routing slips, the cancelling
// of orders, physicians and report worktypes. A patient is named by its global id, else by its MRN in its trans
// account; an order by its global id, else by its id in its trans account (an order id may repeat). The records
// must be in a trans account the user holds a role in (200 when there is none, 203 when it is not the user's).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Reflection;

namespace TranscriptionServer
{
    public partial class TranscriptionService
    {
        /// <summary>Physician types as 005's TransWrapper sends them (PHYSICIAN_BOTH, _DICTATING, _REFERRING).</summary>
        const int PhysicianBoth = 0, PhysicianDictating = 1, PhysicianReferring = 2;

        static bool Starts(string value, string prefix)
        {
            return string.IsNullOrEmpty(prefix) || (value ?? "").StartsWith(prefix, StringComparison.OrdinalIgnoreCase);
        }

        /// <summary>Whether a date lies between from and to; an empty bound, or "N", is open.</summary>
        static bool InRange(string date, string from, string to)
        {
            Func<string, bool> open = b => string.IsNullOrEmpty(b) || b == "N";
            return (open(from) || (!string.IsNullOrEmpty(date) && Store.ParseDate(date) >= Store.ParseDate(from)))
                && (open(to) || (!string.IsNullOrEmpty(date) && Store.ParseDate(date) <= Store.ParseDate(to)));
        }

        static T[] Rows<T>(IEnumerable<T> found, int maxRows)
        {
            return found.Take(maxRows > 0 ? maxRows : int.MaxValue).ToArray();
        }

        static string NextNumber(IEnumerable<string> taken, int first)
        {
            int n;
            return Math.Max(first, taken.Select(t => int.TryParse(t, out n) ? n + 1 : 0).DefaultIfEmpty(0).Max()).ToString();
        }

        /// <summary>The named trans accounts (each the user's), or all of the user's when none is named.</summary>
        List<string> AccountsNamed(string[] names)
        {
            return names == null || names.Length == 0 ? AccountsOf().Distinct().ToList() : names.Select(n => UsersTransAccount(n).name).ToList();
        }

        // ---- Patients ----

        Patient StoredPatient(Patient p)
        {
            Patient found = !string.IsNullOrEmpty(p.telsarixGlobalPatientId)
                ? store.Patients.FirstOrDefault(s => s.telsarixGlobalPatientId == p.telsarixGlobalPatientId)
                : store.Patients.FirstOrDefault(s => s.mrn == p.mrn && s.transAccount == p.transAccount);
            if (found == null) throw new SoapFault(IdDoesNotExist, "No patient " + (p.telsarixGlobalPatientId ?? p.mrn));
            UsersTransAccount(found.transAccount);
            return found;
        }

        IEnumerable<Patient> PatientsFound(PatientSearchCriteria c)
        {
            List<string> accounts = AccountsNamed(c.transAccounts);
            return store.Patients.Where(p => accounts.Contains(p.transAccount) && Starts(p.lastName, c.lastName)
                && Starts(p.firstName, c.firstName) && Starts(p.middleName, c.middleName)
                && (c.exactIDMatch ? string.IsNullOrEmpty(c.mrn) || p.mrn == c.mrn : Starts(p.mrn, c.mrn))
                && (string.IsNullOrEmpty(c.dob) || p.dob == c.dob) && (string.IsNullOrEmpty(c.ssn) || p.ssn == c.ssn))
                .Skip(Math.Max(0, c.startIndex));
        }

        bool HasReports(Patient p)
        {
            return store.Reports.Any(r => r.transAccount == p.transAccount && r.patient != null && r.patient.mrn == p.mrn);
        }

        public Patient[] searchPatients(PatientSearchCriteria PatientSearchCriteria_1)
        {
            return Rows(PatientsFound(PatientSearchCriteria_1), PatientSearchCriteria_1.maxRows);
        }

        public Patient[] searchPatientsWithReports(PatientSearchCriteria PatientSearchCriteria_1)
        {
            return Rows(PatientsFound(PatientSearchCriteria_1).Where(HasReports), PatientSearchCriteria_1.maxRows);
        }

        /// <summary>A new patient gets a global id, and the next free number of its account as MRN when asked to (else 202 without an MRN, 201 for one taken).</summary>
        public Patient createPatient(Patient Patient_1, bool boolean_2)
        {
            UsersTransAccount(Patient_1.transAccount);
            Patient[] inAccount = store.Patients.Where(s => s.transAccount == Patient_1.transAccount).ToArray();
            if (boolean_2) Patient_1.mrn = NextNumber(inAccount.Select(s => s.mrn), 1000);
            else if (string.IsNullOrEmpty(Patient_1.mrn)) throw new SoapFault(202, "A patient needs an MRN");
            else if (inAccount.Any(s => s.mrn == Patient_1.mrn)) throw new SoapFault(201, "MRN " + Patient_1.mrn + " is taken");
            Patient_1.telsarixGlobalPatientId = NextNumber(store.Patients.Select(s => s.telsarixGlobalPatientId), 9000);
            store.Patients = store.Patients.Concat(new[] { Patient_1 }).ToArray();
            return Patient_1;
        }

        /// <summary>Takes the patient's fields as sent, but for its keys (global id, MRN, trans account).</summary>
        public Patient updatePatient(Patient Patient_1)
        {
            Patient stored = StoredPatient(Patient_1);
            foreach (FieldInfo f in typeof(Patient).GetFields())
                if (f.Name != "telsarixGlobalPatientId" && f.Name != "mrn" && f.Name != "transAccount")
                    f.SetValue(stored, f.GetValue(Patient_1));
            return stored;
        }

        public Patient getPatient(Patient Patient_1)
        {
            return StoredPatient(Patient_1);
        }

        /// <summary>Moves the reports, orders and voices of the first MRN to the second, and drops the first patient.</summary>
        public void mergeMrn(string String_1, string String_2, string String_3)
        {
            Patient from = StoredPatient(new Patient { mrn = String_1, transAccount = String_3 });
            Patient to = StoredPatient(new Patient { mrn = String_2, transAccount = String_3 });
            if (from == to) return;
            foreach (ReportEx r in store.Reports.Where(r => r.transAccount == String_3 && r.patient != null && r.patient.mrn == String_1))
            {
                r.patient = to;
                r.lastModifiedDate = Store.Now();
            }
            foreach (Order o in store.Orders.Where(o => o.transAccount == String_3 && o.patient != null && o.patient.mrn == String_1))
                o.patient = to;
            foreach (Voice v in store.Voices.Select(v => v.Voice).Where(v => v.transAccount == String_3 && v.mrn == String_1))
            {
                v.mrn = String_2;
                v.lastModifiedDate = Store.Now();
            }
            store.Patients = store.Patients.Where(p => p != from).ToArray();
        }

        /// <summary>The patients' reports out of the work flow (complete, signed); ...WithAllStatus gives all of them.</summary>
        public Report[] getPatientReports(Patient[] arrayOfPatient_1)
        {
            string[] inWorkFlow = { "Incomplete", "Rejected", "Review", "Reviewing", "Reviewed" };
            return getPatientReportsWithAllStatus(arrayOfPatient_1).Where(r => !inWorkFlow.Contains(r.status)).ToArray();
        }

        public ReportEx[] getPatientReportsWithAllStatus(Patient[] arrayOfPatient_1)
        {
            List<Patient> patients = arrayOfPatient_1.Select(StoredPatient).ToList();
            return store.Reports.Where(r => r.patient != null && patients.Any(p => p.mrn == r.patient.mrn && p.transAccount == r.transAccount)).ToArray();
        }

        /// <summary>The referring physicians on the routing slips of the patient's orders, newest order first.</summary>
        public Physician[] getReferringPhysiciansForPatient(Patient Patient_1)
        {
            Patient patient = StoredPatient(Patient_1);
            DateTime d;
            return store.OrderRoutingSlips.Where(s => s.Order.patient == patient)
                .OrderByDescending(s => DateTime.TryParse(s.Order.creationDate, CultureInfo.InvariantCulture, DateTimeStyles.None, out d) ? d : DateTime.MinValue)
                .SelectMany(s => s.RoutingSlips).Select(r => r.physician).Where(p => p.physicianType != PhysicianDictating).Distinct().ToArray();
        }

        // ---- Orders ----

        Order StoredOrder(Order o)
        {
            Order found = !string.IsNullOrEmpty(o.telsarixGlobalOrderId)
                ? store.Orders.FirstOrDefault(s => s.telsarixGlobalOrderId == o.telsarixGlobalOrderId)
                : store.Orders.FirstOrDefault(s => s.id == o.id && s.transAccount == o.transAccount);
            if (found == null) throw new SoapFault(IdDoesNotExist, "No order " + (o.telsarixGlobalOrderId ?? o.id));
            UsersTransAccount(found.transAccount);
            return found;
        }

        /// <summary>The stored patient an order names, in the order's account (202 when it names none).</summary>
        Patient PatientOfOrder(Order o, string transAccount)
        {
            if (o.patient == null) throw new SoapFault(202, "An order needs a patient");
            return StoredPatient(new Patient { telsarixGlobalPatientId = o.patient.telsarixGlobalPatientId, mrn = o.patient.mrn, transAccount = transAccount });
        }

        /// <summary>A new order gets a global id (also its id when it has none) and its creation date.</summary>
        public Order createOrder(Order Order_1)
        {
            UsersTransAccount(Order_1.transAccount);
            Order_1.patient = PatientOfOrder(Order_1, Order_1.transAccount);
            Order_1.telsarixGlobalOrderId = NextNumber(store.Orders.Select(s => s.telsarixGlobalOrderId), 8000);
            if (string.IsNullOrEmpty(Order_1.id)) Order_1.id = Order_1.telsarixGlobalOrderId;
            Order_1.creationDate = Store.Now();
            Order_1.isDeleted = 0;
            store.Orders = store.Orders.Concat(new[] { Order_1 }).ToArray();
            return Order_1;
        }

        /// <summary>Takes the order's fields as sent, but for its keys, account, creation date and state.</summary>
        public Order updateOrder(Order Order_1)
        {
            Order stored = StoredOrder(Order_1);
            Patient patient = PatientOfOrder(Order_1, stored.transAccount);
            string[] kept = { "telsarixGlobalOrderId", "id", "transAccount", "creationDate", "isDeleted" };
            foreach (FieldInfo f in typeof(Order).GetFields())
                if (!kept.Contains(f.Name)) f.SetValue(stored, f.GetValue(Order_1));
            stored.patient = patient;
            return stored;
        }

        public Order getOrder(Order Order_1)
        {
            return StoredOrder(Order_1);
        }

        public RoutingSlip[] getOrderRoutingSlip(Order Order_1)
        {
            Order order = StoredOrder(Order_1);
            OrderRoutingSlip slips = store.OrderRoutingSlips.FirstOrDefault(s => s.Order == order);
            return slips == null ? new RoutingSlip[0] : slips.RoutingSlips;
        }

        /// <summary>The slips sent become the order's routing slips; each physician must be one of the order's account.</summary>
        public void createOrderRoutingSlips(RoutingSlip[] arrayOfRoutingSlip_1, Order Order_2)
        {
            Order order = StoredOrder(Order_2);
            RoutingSlip[] slips = (arrayOfRoutingSlip_1 ?? new RoutingSlip[0]).Select(r => new RoutingSlip {
                physician = store.Physicians.FirstOrDefault(p => r.physician != null && p.id == r.physician.id && p.transAccount == order.transAccount),
                physicianType = r.physicianType, transAccount = order.transAccount }).ToArray();
            if (slips.Any(s => s.physician == null)) throw new SoapFault(IdDoesNotExist, "A physician of the routing slips is not in " + order.transAccount);
            store.OrderRoutingSlips = store.OrderRoutingSlips.Where(s => s.Order != order)
                .Concat(new[] { new OrderRoutingSlip { Order = order, RoutingSlips = slips } }).ToArray();
        }

        /// <summary>The orders not cancelled of the account (all of the user's when none is named) that fit the criteria.</summary>
        public Order[] searchOrder(OrderSearchCriteria OrderSearchCriteria_1)
        {
            OrderSearchCriteria c = OrderSearchCriteria_1;
            List<string> accounts = AccountsNamed(string.IsNullOrEmpty(c.transAccount) ? null : new[] { c.transAccount });
            string physician = c.scheduledPhysician == null ? null : c.scheduledPhysician.id;
            return Rows(store.Orders.Where(o => accounts.Contains(o.transAccount) && o.isDeleted == 0
                && (string.IsNullOrEmpty(c.patientMrn) || (o.patient != null && o.patient.mrn == c.patientMrn))
                && (string.IsNullOrEmpty(physician) || (o.scheduledPhysician != null && o.scheduledPhysician.id == physician))
                && InRange(o.dateOfService, c.dateOfServiceFrom, c.dateOfServiceTo) && InRange(o.creationDate, c.createdDateFrom, c.createdDateTo)), c.maxRows);
        }

        /// <summary>
        /// Cancels the order of the account with the id (and the patient's MRN, when sent): none found answers no
        /// order; several are each answered "Duplicate", one with a transcription (trans id) "Order In Use", and
        /// both stay; else the order is cancelled and answered "Success". Each answer carries the order's fields.
        /// </summary>
        public OrderEx[] processCancelOrder(OrderEx OrderEx_1)
        {
            UsersTransAccount(OrderEx_1.transAccount);
            string mrn = OrderEx_1.patient == null ? null : OrderEx_1.patient.mrn;
            Order[] found = store.Orders.Where(o => o.transAccount == OrderEx_1.transAccount && o.id == OrderEx_1.id && o.isDeleted == 0
                && (string.IsNullOrEmpty(mrn) || (o.patient != null && o.patient.mrn == mrn))).ToArray();
            string status = found.Length > 1 ? "Duplicate" : found.Length == 1 && !string.IsNullOrEmpty(found[0].transId) ? "Order In Use" : "Success";
            return found.Select(o => {
                if (status == "Success") o.isDeleted = 1;
                OrderEx answer = new OrderEx { responseStatus = status, requestAction = OrderEx_1.requestAction };
                foreach (FieldInfo f in typeof(Order).GetFields())
                {
                    FieldInfo same = typeof(OrderEx).GetField(f.Name);
                    if (same != null && same.FieldType == f.FieldType) same.SetValue(answer, f.GetValue(o));
                }
                if (o.orderingPhysician != null)
                {
                    answer.physicianFirstName = o.orderingPhysician.firstName;
                    answer.physicianLastName = o.orderingPhysician.lastName;
                }
                return answer; }).ToArray();
        }

        // ---- Physicians and report worktypes ----

        /// <summary>Physicians of the accounts by type (one of both types fits either) and by id, or by name beginnings unless byIdOnly.</summary>
        public Physician[] searchPhysicians(PhysicianSearchCriteria PhysicianSearchCriteria_1)
        {
            PhysicianSearchCriteria c = PhysicianSearchCriteria_1;
            List<string> accounts = AccountsNamed(c.transAccounts);
            return Rows(store.Physicians.Where(p => accounts.Contains(p.transAccount)
                && (c.physicianType == PhysicianBoth || p.physicianType == PhysicianBoth || p.physicianType == c.physicianType)
                && (string.IsNullOrEmpty(c.id) || p.id == c.id)
                && (c.byIdOnly || (Starts(p.lastName, c.lastName) && Starts(p.firstName, c.firstName) && Starts(p.middleName, c.middleName)))), c.maxRows);
        }

        public ReportWorktype[] searchReportWorktype(ReportWorktypeSearchCriteria ReportWorktypeSearchCriteria_1)
        {
            ReportWorktypeSearchCriteria c = ReportWorktypeSearchCriteria_1;
            List<string> accounts = AccountsNamed(c.transAccounts);
            return store.ReportWorktypes.Where(w => accounts.Contains(w.transAccount) && Starts(w.name, c.name) && Starts(w.description, c.description)
                && (string.IsNullOrEmpty(c.telsarix_global_id) || w.telsarixGlobalId == c.telsarix_global_id)).ToArray();
        }
    }
}
