/*
 * Fetches every report of the given patients regardless of status and keys each wrapped
 * SuperReport by id in a new KeyedList. It stores that list as Result, then asks ReportManager to
 * link those reports to the user relationships for UserId.
 */
using System.Collections;

using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.WebService;
using IxneLia.SharedCodeCS.Entity.Patients;
using IxneLia.SharedCodeCS.Entity.Downloads;
using IxneLia.SharedCodeCS.Entity.Users;
using IxneLia.SharedCodeCS.Entity.TransAccounts;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
  public class AsynchRequestHandlerGetPatientReportsWithAllStatus : AsynchRequestHandler
    {
        public Patient[] patients;
        public KeyedList Result;

        public SuperUserRelationships UserRelationships;
        public int UserId;
        public ReportManager ReportManager;

        public override void DoCall()
        {
            KeyedList srKP = new KeyedList();
            ArrayList reports = transWrapper.getPatientReportsWithAllStatus(patients);
            foreach (ReportEx r in reports)
            {
                // Entries are cast to ReportEx here, not Report, so the list must hold only
                // ReportEx objects.
                srKP.Add(r.id, new SuperReport(r));
            }
            // Result is published before linking, so an exception from LinkReportsToRelationships
            // leaves Result set. ReportManager must be assigned before DoCall runs.
            Result = srKP;
            ReportManager.LinkReportsToRelationships(srKP.GetArrayList(), UserRelationships, UserId);
        }

    }
}
