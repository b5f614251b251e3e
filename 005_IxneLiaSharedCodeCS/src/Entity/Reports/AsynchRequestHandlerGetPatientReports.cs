/*
 * Fetches the reports of the given patients and keys each wrapped SuperReport by report id in a
 * new KeyedList. It publishes that list as Result, then has ReportManager link those reports to
 * the given user relationships for UserId.
 */
using System.Collections;

using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.WebService;
using IxneLia.SharedCodeCS.Entity.Patients;
using IxneLia.SharedCodeCS.Entity.Downloads;
using IxneLia.SharedCodeCS.Entity.TransAccounts;
using IxneLia.SharedCodeCS.Entity.Users;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
  public class AsynchRequestHandlerGetPatientReports : AsynchRequestHandler
    {
        public Patient[] patients;
        public KeyedList Result;

        public SuperUserRelationships UserRelationships;
        public int UserId;
        public ReportManager ReportManager;

        public override void DoCall()
        {
            KeyedList srKP = new KeyedList();
            ArrayList reports = transWrapper.getPatientReports(patients);
            foreach (Report r in reports)
            {
                // Each entry is cast to Report, so getPatientReports must return only Report
                // objects.
                srKP.Add(r.id, new SuperReport(r)); 
            }
            // Result is set before linking, so if LinkReportsToRelationships throws, Result
            // already holds the unlinked reports. ReportManager must have been assigned, because
            // it is used without a check.
            Result = srKP;
            ReportManager.LinkReportsToRelationships(srKP.GetArrayList(), UserRelationships, UserId);
        }

    }
}
