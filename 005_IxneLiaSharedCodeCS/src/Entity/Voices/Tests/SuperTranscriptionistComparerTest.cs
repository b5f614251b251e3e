/*
 * Checks that SuperTranscriptionistComparer orders two SuperTranscriptionist objects and flips the
 * sign when SortDirection changes, with self-comparison staying zero.
 */
using NUnit.Framework;

using IxneLia.SharedCodeCS.Util;

namespace IxneLia.SharedCodeCS.Entity.Voices.Tests
{
	[TestFixture()]
	public class SuperTranscriptionistComparerTest
	{
		private SuperTranscriptionist st1;
		private SuperTranscriptionist st2;
		private SuperTranscriptionistComparer stc;

		[Test()]
		public void Compare()
		{
			stc.SortDirection = SortCriteria.SortDirections.Ascending;

			// st1 sorts after st2 in ascending order; since st1's first name sorts before st2's,
			// the expected signs follow the last names.
			Assert.IsTrue(stc.Compare(st1,st2) > 0);
			Assert.IsTrue(stc.Compare(st2,st1) < 0);
			Assert.IsTrue(stc.Compare(st1,st1) == 0);

			stc.SortDirection = SortCriteria.SortDirections.Descending;

			// Descending reverses the sign for the two distinct items.
			Assert.IsTrue(stc.Compare(st1,st2) < 0);
			Assert.IsTrue(stc.Compare(st2,st1) > 0);
			Assert.IsTrue(stc.Compare(st1,st1) == 0);

		}

		[SetUp()]
		public void SetUp()
		{
			st1 = new SuperTranscriptionist();
			st2 = new SuperTranscriptionist();
			stc = new SuperTranscriptionistComparer(); 

			// Writes straight into Transcriptionist, so a new SuperTranscriptionist must already
			// hold a non-null one.
			st1.Transcriptionist.lastName = "Zip";
			st1.Transcriptionist.firstName = "Alice";

			st2.Transcriptionist.lastName = "Ciprace";
			st2.Transcriptionist.firstName = "Blice";
		}
	}
}
