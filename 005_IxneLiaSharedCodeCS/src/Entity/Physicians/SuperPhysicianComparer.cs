/*
 * Orders SuperPhysician objects by "last first" name, ignoring case, for sorting with any
 * IComparer-based sort; SortDirection chooses ascending or descending.
 */
#region Using Directives
using System.Collections;
using IxneLia.SharedCodeCS.Entity.Voices;
#endregion

namespace IxneLia.SharedCodeCS.Entity.Physicians
{
  public class SuperPhysicianComparer : IComparer
  {
    public SortCriteria.SortDirections SortDirection
              = SortCriteria.SortDirections.Ascending;
    /// <summary>
    /// Width that each "last first" key is padded to with trailing spaces; longer names are kept
    /// whole, not cut.
    /// </summary>
    internal int PAD_COUNT = 100;

    public int Compare(object x, object y)
    {
      int rval=0;
      string xs, ys;

      // Both casts throw InvalidCastException if a list holds anything other than SuperPhysician.
      SuperPhysician p1 = (SuperPhysician) x;
      SuperPhysician p2 = (SuperPhysician) y;
      
      xs = (p1.Physician.lastName + " " + p1.Physician.firstName).PadRight(PAD_COUNT);
      ys = (p2.Physician.lastName + " " + p2.Physician.firstName).PadRight(PAD_COUNT);

      if (SortDirection == SortCriteria.SortDirections.Ascending)
      {
        // CaseInsensitiveComparer built this way uses the thread's current culture, so "adams x"
        // and "Adams x" compare as 0.
        rval = new CaseInsensitiveComparer().Compare(xs, ys);
      }
      else
      {
        // Descending negates the ascending result: a key that sorted first (negative) now returns
        // positive and sorts last.
        rval = -new CaseInsensitiveComparer().Compare(xs, ys);
      }
      return (rval);
    }
  }
}
