/*
 * Smoke test for VoiceThresholdUpdater with one freshly dated voice in a KeyedList; it has no
 * assertions and only checks that Start, a three-second wait and Stop run without an exception on
 * the test thread.
 */
using System;
using NUnit.Framework;
using IxneLia.SharedCodeCS;
using IxneLia.SharedCodeCS.Util;

namespace IxneLia.SharedCodeCS.Entity.Voices.Tests
{
	[TestFixture] 
	public class VoiceThresholdUpdaterTest
	{
		[Test]
		public void Test()
		{
			SuperVoice sv = new SuperVoice();
			sv.voice.voiceId = "1";
			sv.voice.creationDate = DateUtil.MakeOracleDateString(DateTime.Now);

			VoiceThresholdUpdater vtu = new VoiceThresholdUpdater();
			vtu.Voices = new KeyedList();
			vtu.Voices.Add(sv.VoiceId, sv);
			vtu.Start();
			System.Threading.Thread.Sleep(3000);
			vtu.Stop();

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
