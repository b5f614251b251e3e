/*
 * Sends the wrapped Patient and the autoGeneratePatientId flag to transWrapper.createPatient, then
 * stores the patient it returns, wrapped in a new SuperPatient, in Result.
 */
using IxneLia.SharedCodeCS.Entity.Patients;
using IxneLia.SharedCodeCS.WebService;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
  public class AsynchRequestHandlerCreatePatient : AsynchRequestHandler
    {
        public SuperPatient superPatient;
        public bool autoGeneratePatientId;

        public SuperPatient Result;

        public override void DoCall()
        {
            Patient p = transWrapper.createPatient(superPatient.Patient, autoGeneratePatientId);
            Result = new SuperPatient(p);
        }
    }
}
