/*
 * NUnit fixture that checks View's OnRowInserted and OnRowDeleted reach handlers attached to its
 * RowInserted and RowDeleted events.
 */
using NUnit.Framework;

namespace IxneLia.SharedCodeCS.Util.Tests
{
	[TestFixture]
	public class ViewTest
	{
		private View v;
		private bool receivedRowInsertedEvent;
		private bool receivedRowDeletedEvent;

		protected void RowInserted(object sender, ViewEventArgs e)
		{
			receivedRowInsertedEvent = true;
		}

		protected void RowDeleted(object sender, ViewEventArgs e)
		{
			receivedRowDeletedEvent = true;
		}

		[Test]
		public void Events_RowInserted()
		{
			Assert.IsFalse(receivedRowInsertedEvent);
			// Each flag is set only by its own handler, so its turning true proves the event
			// reached the subscriber.
			v.OnRowInserted(new ViewEventArgs(new object()));
			Assert.IsTrue(receivedRowInsertedEvent);
		}

		[Test]
		public void Events_Deleted()
		{
			Assert.IsFalse(receivedRowDeletedEvent);
			v.OnRowDeleted(new ViewEventArgs(new object()));
			Assert.IsTrue(receivedRowDeletedEvent);
		}

		/// <summary>
		/// Runs before each test, giving it a new View with both handlers attached and both flags
		/// false, which the tests' opening asserts depend on.
		/// </summary>
		[SetUp]
		public void SetUp()
		{
			v = new View();
			receivedRowInsertedEvent = false;
			receivedRowDeletedEvent = false;
			v.RowInserted += new View.RowInsertedEventHandler(RowInserted);
			v.RowDeleted += new View.RowDeletedEventHandler(RowDeleted);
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
