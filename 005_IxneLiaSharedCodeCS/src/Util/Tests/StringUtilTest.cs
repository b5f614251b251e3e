/*
 * Checks StringUtil.AreUrlsEquivalent: identical URLs match, and an explicit default port (80 for
 * http, 443 for https) matches the same URL with no port.
 */
using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS.Util;

using NUnit.Framework;

namespace IxneLia.SharedCodeCS.Util.Tests {
	[TestFixture]
	public class StringUtilTest {

		// Test cases
        [Test]
        public void AreUrlsEquivalent()
        {
			Assert.IsTrue (StringUtil.AreUrlsEquivalent("http://host.example/hello",
				"http://host.example/hello"));
			Assert.IsTrue (StringUtil.AreUrlsEquivalent("https://host.example/hello",
				"https://host.example/hello"));
			Assert.IsTrue (StringUtil.AreUrlsEquivalent("http://host.example:80/hello",
				"http://host.example/hello"));
			Assert.IsTrue (StringUtil.AreUrlsEquivalent("https://host.example:443/hello",
				"https://host.example/hello"));
			// Port 81 or 444 differs from the scheme's default, so the URLs count as different.
			Assert.IsFalse(StringUtil.AreUrlsEquivalent("http://host.example:81/hello",
				"http://host.example/hello"));
			Assert.IsFalse(StringUtil.AreUrlsEquivalent("https://host.example:444/hello",
				"https://host.example/hello"));
		}

	} // class
} // namespace
