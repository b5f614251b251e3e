/*
 * NUnit fixture with one test that always passes and one that passes only because it throws the
 * Exception it declares as expected; its setup and teardown hooks are empty.
 */
using System;
using NUnit.Framework;

namespace IxneLia.SharedCodeCS.Samples.Tests
{
	
	[TestFixture]
	public class BasicTest
	{
		[Test]
		public void Test()
		{
			Assert.IsTrue(true);
		}

		[Test]
		[ExpectedException(typeof(Exception))]
		public void Test_Exception()
		{
			throw new Exception("Test");
		}

		[SetUp]
		public void SetUp()
		{

		}

		[TearDown]
		public void TearDown()
		{
		}

		[TestFixtureSetUp]
		public void TestFixtureSetUp()
		{
		}

		[TestFixtureTearDown]
		public void TestFixtureTearDown()
		{
		}
	}
}
