/*
 * Test assertion that two Hashtables have the same keys and values whose ToString results match.
 */
using System.Collections;
using IxneLia.SharedCodeCS;
using NUnit;
using NUnit.Framework;

namespace IxneLia.SharedCodeCS.Util
{
	public class NUnitUtil
	{
		public static void AssertEqualsAsString( Hashtable ht1, Hashtable ht2 )
		{
			IEnumerator myEnumerator = ht1.GetEnumerator();
			while ( myEnumerator.MoveNext() == true )
			{
				DictionaryEntry entry = (DictionaryEntry)myEnumerator.Current;
				// Each key must have a non-null value in the other table, and the values are
				// compared as strings, so 1 and "1" count as equal. Checking both directions
				// catches keys that appear in only one table.
				Assert.IsNotNull( ht2[entry.Key] ,"HT2 contains " + entry.Key );
				Assert.AreEqual( entry.Value.ToString(), ht2[entry.Key].ToString() );
			}

			myEnumerator = ht2.GetEnumerator();
			while ( myEnumerator.MoveNext() == true )
			{
				DictionaryEntry entry = (DictionaryEntry)myEnumerator.Current;
				Assert.IsNotNull( ht1[entry.Key] ,"HT1 contains " + entry.Key );
				Assert.AreEqual( entry.Value.ToString(), ht1[entry.Key].ToString() );
			}
		}
	}
}
