/*
 * Checks that CollectionUtil.GetArrayListOfStrings splits a delimited string into an ArrayList
 * whose first element is the first piece.
 */
using System.Collections;
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCode2;

using NUnit.Framework;

namespace IxneLia.SharedCodeCS.Util.Tests {
	[TestFixture]
	public class CollectionUtilTest {

        [Test]
        public void GetArrayListOfStrings()
        {
            ArrayList list = CollectionUtil.GetArrayListOfStrings("aamt,demo", ",");
            Assert.AreEqual("aamt", (string)list[0]);
        }



	} // class
} // namespace
