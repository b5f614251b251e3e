using System.IO;
using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS.Util;
using NUnit.Framework;

namespace IxneLia.SharedCodeCS.Util.Tests
{
	[TestFixture]
	public class OptionsSampleTest
	{
		[Test]
		public void ColorKeptInConfig()
		{
			string configFile = Config.GetFilename();
			string ini = Path.Combine(Path.GetTempPath(), "OptionsSampleTest.ini");
			File.Delete(ini);
			Config.setFilename(ini);
			try
			{
				OptionsSample.Color = OptionsSample.COLOR.RED;
				Assert.AreEqual(OptionsSample.COLOR.RED, OptionsSample.Color);
				Assert.AreEqual("RED", Config.getSetting("Options", "Color"));
				StringAssert.Contains("Color=RED", File.ReadAllText(ini));
			}
			finally
			{
				Config.setFilename(configFile);
			}
		}
	}
}
