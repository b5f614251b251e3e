/*
 * Searches patients with the caller's criteria and wraps each Patient found in a new SuperPatient
 * inside Result.
 */
using System.Collections;

using IxneLia.SharedCodeCS.WebService;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
  public class AsynchRequestHandlerSearchPatients : AsynchRequestHandler
    {
        public PatientSearchCriteria patientSearchCriteria;

        public ArrayList Result;

        public override void DoCall()
        {
            // Overwrites maxRows on the caller's criteria object with 300, whatever value it held
            // before, and the caller keeps seeing that value afterwards.
            patientSearchCriteria.maxRows = 300;
            ArrayList results = new ArrayList();
            ArrayList patients = transWrapper.SearchPatients(patientSearchCriteria);
            foreach (Patient patient in patients)
                results.Add(new SuperPatient(patient));
            this.Result = results;
        }
    }
}
