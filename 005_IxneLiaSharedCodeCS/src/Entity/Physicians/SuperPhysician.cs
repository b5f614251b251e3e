#region Using Directives
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.Entity.Voices;
using System.Collections;
#endregion

namespace IxneLia.SharedCodeCS.Entity.Physicians
{
  public class SuperPhysician
  {
    private Physician physician;
    public ArrayList transAccounts = new ArrayList();
    public ArrayList faxNumbers = new ArrayList();
    public ArrayList routingCodes = new ArrayList();
    public string comment ="";

    public SuperPhysician()
    {
      physician = new Physician();
    }

    public SuperPhysician(Physician physician)
    {
      this.physician = physician;
    }

    /// <summary>
    /// A list of FaxNumber objects.
    /// 
    /// Right now there is only a single physician integrated with the download
    /// object, eventually there will be multiple physicians combined into one SuperPhysician
    /// object. The FaxNumbers can then be used to contain a list of fax numbers, rather than the
    /// physician object, which loses its significance once merged with another physician.
    /// </summary>
    public ArrayList FaxNumbers
    {
      get 
      {
        // When no merged fax numbers exist, a one-element list holding the physician's own fax
        // number is returned. That element may be null.
        if (faxNumbers.Count > 0)
        {
          return faxNumbers;
        }
        else
        {
          ArrayList abc = new ArrayList();
          abc.Add(Physician.faxNumber);
          return abc;
        }
      }
    }

    /// <summary>
    /// The physician.
    /// </summary>
    public Physician Physician
    {
      get 
      {
        return physician;
      }
    }

    /// <summary>
    /// Override Object.ToString
    /// </summary>
    /// <returns></returns>
    public override string ToString()
    {
      return Physician.lastName + ", " +  Physician.firstName;
    }
    
    /// <summary>
    /// Performs a deep copy on the Physician instance stored in this instance.
    /// </summary>
    /// <returns>A copy of the physician instance.</returns>
    public Physician ClonePhysician()
    {
      // The copy is made through EntityUtil, so changes to the returned Physician stay out of this
      // instance.
      return (Physician) EntityUtil.CloneEntity(Physician);
    }
  }       
}
