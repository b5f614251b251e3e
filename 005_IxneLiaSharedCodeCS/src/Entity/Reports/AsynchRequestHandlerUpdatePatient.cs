/*
 * Sends the wrapped Patient to transWrapper.updatePatient and stores the patient it returns,
 * wrapped in a new SuperPatient, in Result.
 */
using IxneLia.SharedCodeCS.Entity.Patients;
using IxneLia.SharedCodeCS.WebService;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
  public class AsynchRequestHandlerUpdatePatient : AsynchRequestHandler
    {
        public SuperPatient superPatient;

        public SuperPatient Result;

        public override void DoCall()
        {
            this.Result = new SuperPatient(transWrapper.updatePatient(superPatient.Patient));
        }
    }
}
