/*
 * Points Config at an ini file under the test data directory and checks that a boolean setting
 * reads true rather than the false default.
 */
using System.IO;

using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCode2;

using NUnit.Framework;

namespace IxneLia.SharedCodeCS.Util.Tests {
	[TestFixture]
	public class OptionsTest : IxneLiaTest {

        [Test]
        public void Test()
        {

            Config  .setFilename (Path.Combine(TestDataDirectory,  "SharedCodeCS\\Util\\Options.ini"));

            Assert.IsTrue( Config 
            	.getBooleanSetting ("section1"  , "boolvalue", false));

        }



	} // class
} // namespace
