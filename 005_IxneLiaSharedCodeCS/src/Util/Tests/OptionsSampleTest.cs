/*
 * Checks that OptionsSample.Color is written through Config to an ini file, and that it is read
 * from that file in a fresh application domain.
 */
using System;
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
			// The current Config file is saved here and restored in finally, so later tests see
			// the file they expect.
			string configFile = Config.GetFilename();
			string ini = Path.Combine(Path.GetTempPath(), "OptionsSampleTest.ini");
			// Deleting the file first means RED can only have come from the setter above.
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

		/// <summary>A program whose Config holds Color=RED reads RED, in a domain of its own as a program starts.</summary>
		[Test]
		public void ColorReadFromConfigAtStart()
		{
			string ini = Path.Combine(Path.GetTempPath(), "OptionsSampleStartTest.ini");
			File.WriteAllText(ini, "[Options]\r\nColor=RED\r\n");
			// A new domain has its own static state, so Color is read there as a starting program
			// would read it; copying SetupInformation gives it the same base directory.
			AppDomain program = AppDomain.CreateDomain("program", null, AppDomain.CurrentDomain.SetupInformation);
			try
			{
				program.SetData("ini", ini);
				program.DoCallBack(ReadColor);
				Assert.AreEqual("RED", program.GetData("color"));
			}
			finally
			{
				AppDomain.Unload(program);
			}
		}

		/// <summary>
		/// Runs inside the new domain, which gets its file name and returns the colour as strings
		/// through SetData and GetData.
		/// </summary>
		static void ReadColor()
		{
			Config.setFilename((string)AppDomain.CurrentDomain.GetData("ini"));
			AppDomain.CurrentDomain.SetData("color", OptionsSample.Color.ToString());
		}
	}
}
