/*
 * NUnit test checking that SuperReportWorktypeComparer orders report worktypes by name, that
 * Descending reverses the sign of each result, and that equal items give zero either way.
 */
using System.Web.Services.Protocols;
using NUnit.Framework;
using IxneLia.SharedCodeCS.Entity.Voices;

namespace IxneLia.SharedCodeCS.Entity.Reports.Tests 
{  
  [TestFixture]
  public class SuperReportWorktypeComparerTest
  {
    private SuperReportWorktype srwt1;
    private SuperReportWorktype srwt2;
    private SuperReportWorktypeComparer srwtc;

    [Test]
    public void Compare()
    {
      srwtc.SortDirection = SortCriteria.SortDirections.Ascending;
      // Ascending: "stat" sorts after "normal", so comparing them in that order is positive;
      // comparing an item with itself is zero.
      Assert.IsTrue(srwtc.Compare(srwt1, srwt2) > 0);
      Assert.IsTrue(srwtc.Compare(srwt2, srwt1) < 0);
      Assert.IsTrue(srwtc.Compare(srwt1, srwt1) == 0);
      // Descending flips both signs, but comparing an item with itself must still give zero.
      srwtc.SortDirection = SortCriteria.SortDirections.Descending;
      Assert.IsTrue(srwtc.Compare(srwt1, srwt2) < 0);
      Assert.IsTrue(srwtc.Compare(srwt2, srwt1) > 0);
      Assert.IsTrue(srwtc.Compare(srwt1, srwt1) == 0);
    }

    [SetUp]
    public void SetUp()
    {
      // New objects each time, so the name changes made by one test never reach another.
      srwt1 = new SuperReportWorktype();
      srwt2 = new SuperReportWorktype();
      srwtc = new SuperReportWorktypeComparer();
      srwt1.ReportWorktype.name = "stat";
      srwt2.ReportWorktype.name = "normal";
    }   
  }
}
