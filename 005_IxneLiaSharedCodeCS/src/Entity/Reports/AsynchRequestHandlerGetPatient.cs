/*
 * Reloads the patient that matches superPatient.Patient and wraps the returned patient in a new
 * SuperPatient in Result.
 */
using IxneLia.SharedCodeCS.Entity.Patients;
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.WebService;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
  public class AsynchRequestHandlerGetPatient : AsynchRequestHandler
    {
        public SuperPatient superPatient;

        public SuperPatient Result;

        public override void DoCall()
        {
            try
            {
                Result = new SuperPatient(transWrapper.getPatient(superPatient.Patient));
            }
            catch (IdDoesNotExistException)
            {
                // An IdDoesNotExistException is turned into a null Result, while any other
                // exception propagates to the caller.
                Result = null;
            }
        }
    }
}
