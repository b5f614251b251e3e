/*
 * Searches patients through SearchPatientsWithReports and wraps each Patient returned in a new
 * SuperPatient inside Result.
 */
using System.Collections;

using IxneLia.SharedCodeCS.WebService;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
  public class AsynchRequestHandlerSearchPatientsWithReports : AsynchRequestHandler
   {
       public PatientSearchCriteria patientSearchCriteria;

       public ArrayList Result;

       public override void DoCall()
       {
           // Sets maxRows to 300 on the caller's criteria object, replacing any earlier value. The
           // object keeps that value after DoCall returns.
           patientSearchCriteria.maxRows = 300;
           ArrayList results = new ArrayList();
           ArrayList patients = transWrapper.SearchPatientsWithReports(patientSearchCriteria);
           foreach (Patient patient in patients)
           {
               results.Add(new SuperPatient(patient));
           }
                 
           this.Result = results;
       }
   }
}
