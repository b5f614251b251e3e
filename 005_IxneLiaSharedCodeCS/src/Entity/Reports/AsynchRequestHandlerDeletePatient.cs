/*
 * Holds a patient and an object Result, but DoCall has an empty body, so no service call is made
 * and Result stays null.
 */
using IxneLia.SharedCodeCS.Entity.Patients;
using IxneLia.SharedCodeCS.WebService;

using IxneLia.SharedCode2;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
  public class AsynchRequestHandlerDeletePatient : AsynchRequestHandler
    {
        public Patient patient;

        public object Result;

        public override void DoCall()
        {
          
        }
    }
}
