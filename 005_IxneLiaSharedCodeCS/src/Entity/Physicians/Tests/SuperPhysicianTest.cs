/*
 * Only builds a SuperPhysician with its default constructor, so it passes as long as that does not
 * throw.
 */
using NUnit.Framework;
using IxneLia.SharedCodeCS.Util;

namespace IxneLia.SharedCodeCS.Entity.Physicians.Tests
{
	[TestFixture]
	public class SuperPhysicianTest
	{
	
		[Test]
		public void ClonePhysician()
		{
			SuperPhysician sp = new SuperPhysician();
		}

		//------------------------------------------------------------
		// SETUP
		//------------------------------------------------------------
		[SetUp]
			public void SetUp()
		{
		}
	}
}
