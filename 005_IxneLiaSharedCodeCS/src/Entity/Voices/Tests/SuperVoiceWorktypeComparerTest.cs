/*
 * NUnit fixture checking that SuperVoiceWorktypeComparer orders two worktypes whose only set
 * difference is the description, "stat" against "normal". Ascending puts "stat" after "normal",
 * descending flips the sign, and comparing an object with itself gives 0 in both directions.
 */
using NUnit.Framework;

using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.Entity.Downloads.Tests;

namespace IxneLia.SharedCodeCS.Entity.Voices.Tests
{
	[TestFixture]
	public class SuperVoiceWorktypeComparerTest
	{
		#region Instance Variables
		private SuperVoiceWorktype svwt1;
		private SuperVoiceWorktype svwt2;
		private SuperVoiceWorktypeComparer svwtc = new SuperVoiceWorktypeComparer();
		#endregion

		#region unit tests
		[Test]
		public void testVoiceWorktypeCompare()
		{
			svwtc.SortDirection = SortCriteria.SortDirections.Ascending;
			Assert.IsTrue( svwtc.Compare( svwt1, svwt2 ) > 0 );
			Assert.IsTrue( svwtc.Compare( svwt2, svwt1 ) < 0 );
			Assert.IsTrue( svwtc.Compare( svwt1, svwt1 ) == 0 );
			svwtc.SortDirection = SortCriteria.SortDirections.Descending;
			Assert.IsTrue( svwtc.Compare( svwt1, svwt2 ) < 0 );
			Assert.IsTrue( svwtc.Compare( svwt2, svwt1 ) > 0 );
			Assert.IsTrue( svwtc.Compare( svwt1, svwt1 ) == 0 );
		}
		#endregion

		[SetUp]
		public void SetUp() 
		{
			svwt1 = new SuperVoiceWorktype();
			svwt2 = new SuperVoiceWorktype();
			// A new comparer per test, so the SortDirection set by one test never carries into the
			// next.
			svwtc = new SuperVoiceWorktypeComparer();
			svwt1.voiceWorktype.description = "stat";
			svwt2.voiceWorktype.description = "normal";
		}
	}
}
