/*
 * Merges physician entries that share a Physician.id into one SuperPhysician each, keyed by id,
 * collecting every entry's fax number, faxEnabled flag and trans account.
 */
#region Using Directives
using System;
using System.Collections;
using IxneLia.SharedCodeCS.Managers;
using IxneLia.SharedCodeCS.Entity.Voices;
using IxneLia.SharedCodeCS.Util;
#endregion

namespace IxneLia.SharedCodeCS.Entity.Physicians
{
  public class SuperPhysicianUtil
  {
    public static KeyedList BuildDistinctList(ArrayList physicians)
    {
      KeyedList retList = new KeyedList();
      SuperPhysician sp1, sp2;
      foreach (SuperPhysician sp in physicians)
      {
        // For a repeated id, the first entry's SuperPhysician is kept and this entry's values are
        // appended. Example: id "7" seen from two trans accounts gives one item with two items in
        // each of the three lists, in input order.
        if (retList.Contains(sp.Physician.id))
        {
          sp2 = (SuperPhysician) retList[sp.Physician.id];
          sp2.faxNumbers.Add(sp.Physician.faxNumber);
          sp2.routingCodes.Add(sp.Physician.faxEnabled);
          sp2.transAccounts.Add(sp.Physician.transAccount);
          retList[sp.Physician.id] = sp2;
        }
        else
        {
          // A new wrapper is built rather than reusing the input, so the input's own lists are not
          // added to; the Physician object itself is shared.
          sp1 = new SuperPhysician(sp.Physician);
          sp1.faxNumbers.Add(sp.Physician.faxNumber);
          sp1.routingCodes.Add(sp.Physician.faxEnabled);
          sp1.transAccounts.Add(sp.Physician.transAccount);
          retList.Add(sp1.Physician.id, sp1);
        }        
      }
      return retList;
    }
  }
}
