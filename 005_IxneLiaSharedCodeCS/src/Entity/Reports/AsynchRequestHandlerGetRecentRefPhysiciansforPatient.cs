/*
 * Fetches the recent referring physicians for patient, wraps each one in a SuperPhysician and
 * stores the new list in Result.
 */
using IxneLia.SharedCodeCS.Entity.Patients;
using System.Collections;
using IxneLia.SharedCodeCS.Entity.Physicians;
using IxneLia.SharedCodeCS.WebService;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
  public class AsynchRequestHandlerGetRecentRefPhysiciansforPatient : AsynchRequestHandler
    {
        public Patient patient;

        public ArrayList Result;

        public override void DoCall()
        {
          ArrayList results = new ArrayList();
          ArrayList recentRefPhysicians = transWrapper.GetRecentRefPhysiciansforPatient(patient);
          // The loop has no braces, so only the Add repeats. Result is assigned once, after every
          // physician is wrapped.
          foreach (Physician recentPhysician in recentRefPhysicians)
          results.Add(new SuperPhysician(recentPhysician));
          this.Result = results;
        }
    }
}
