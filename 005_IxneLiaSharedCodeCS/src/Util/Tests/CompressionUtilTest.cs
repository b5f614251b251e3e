/*
 * Runs a temporary file through CompressionUtil's 7z compression and back, then checks that the
 * archive is smaller and that the output matches the input byte for byte.
 */
using System.IO;
using System.Text;
using IxneLia.SharedCodeCS.Util;
using NUnit.Framework;

namespace IxneLia.SharedCodeCS.Util.Tests
{
	[TestFixture]
	public class CompressionUtilTest
	{
		[Test]
		public void CompressAndDecompress()
		{
			string file = Path.Combine(Path.GetTempPath(), "CompressionUtilTest.dra");
			// The 4000 repeated characters compress well, so the archive should come out well
			// under the 4017 input bytes.
			byte[] voice = Encoding.ASCII.GetBytes(new string('a', 4000) + " speech voicefile");
			File.WriteAllBytes(file, voice);

			CompressionUtil.compress7Z(File.OpenRead(file), file + ".7z");
			CompressionUtil.Decompress7Z(File.OpenRead(file + ".7z"), file + ".out");

			Assert.Less(new FileInfo(file + ".7z").Length, voice.Length);
			Assert.AreEqual(voice, File.ReadAllBytes(file + ".out"));
		}
	}
}
