/*
 * Carries a patient and a SuperOrder array Result, but DoCall is empty, so Result stays null.
 */
using IxneLia.SharedCodeCS.Entity.Patients;
using IxneLia.SharedCodeCS.WebService;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
  public class AsynchRequestHandlerGetPatientOrders : AsynchRequestHandler
    {
        public Patient patient;

        public SuperOrder[] Result;

        public override void DoCall()
        {
        }
    }
}
