/*
 * Holds a physician, a physicianType and a SuperPhysician Result, but DoCall is empty, so Result
 * stays null.
 */
using IxneLia.SharedCodeCS.Entity.Physicians;
using IxneLia.SharedCodeCS.WebService;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
  public class AsynchRequestHandlerGetPhysician : AsynchRequestHandler
    {
        public Physician physician;
        public int physicianType;

        public SuperPhysician Result;

        public override void DoCall()
        {
        }
    }
}
