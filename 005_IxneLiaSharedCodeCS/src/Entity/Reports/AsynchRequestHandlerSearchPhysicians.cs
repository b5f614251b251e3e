/*
 * Searches physicians with the caller's criteria and wraps each Physician found in a new
 * SuperPhysician inside Result.
 */
using System.Collections;

using IxneLia.SharedCodeCS.Entity.Physicians;
using IxneLia.SharedCodeCS.WebService;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
  public class AsynchRequestHandlerSearchPhysicians : AsynchRequestHandler
    {
        public PhysicianSearchCriteria physicianSearchCriteria;

        public ArrayList Result;

        public override void DoCall()
        {
            // The physician search allows 1000 rows, not the 300 the patient and order searches
            // use. The value overwrites the caller's setting.
            physicianSearchCriteria.maxRows = 1000;
            ArrayList results = new ArrayList();
            ArrayList physicians = transWrapper.SearchPhysicians(physicianSearchCriteria);
            foreach (Physician physician in physicians)
                results.Add(new SuperPhysician(physician));
            this.Result = results;
        }
    }
}
