/*
 * NUnit tests for VoicePlayer. SetUp builds a fresh player and paths under the shared test data
 * directory before every test, and TearDown clears them. The tests check filename validation, the
 * registry lookup for the fallback player, and which exception Play throws for blank, valid and
 * missing player paths; those in the HardwareTest category start a real process.
 */
using System;
using System.IO;

using IxneLia.SharedCode2;
using NUnit.Framework;
using IxneLia.SharedCodeCS.Entity.VoicePlayer;

namespace IxneLia.SharedCodeCS.Entity.VoicePlayer.Tests
{
	[TestFixture]
	public class VoicePlayerTest : IxneLiaTest
	{
		private VoicePlayer myVP;
		
		private String playerFileNameExists;
		private String playerFileNameNotExists;
		private String voiceFileName;
		
		[Test] public void SetPlayerFileNameExists()
		{
			myVP.SetPlayerFilename(playerFileNameExists);
			Assert.AreEqual(playerFileNameExists,myVP.playerFileName);
		}	

		[Test, ExpectedException(typeof(VoicePlayerNotFoundException))]
		public void SetPlayerFileNameNotExists()
		{
			myVP.SetPlayerFilename(playerFileNameNotExists);
		}	
		
		[Test]
		public void LocateStartStop()
		{
			String expectedString = myVP.LocateStartStopPlayer();
			String registryValue = RegistryUtil.GetValue(
				@"SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\StartStopV9.exe"
				,"Path"
			);
			// Joins the path the same way LocateStartStopPlayer does, so the assertion compares
			// like with like.
			if (!String.IsNullOrEmpty(registryValue)) registryValue = Path.Combine(registryValue, "StartStopV9.exe");
			Assert.AreEqual(
				 registryValue
				, expectedString 
			);
		}

		[Test,ExpectedException(typeof(VoicePlayerNotConfigured))]
		public void PlayPlayerNotConfigured_NoStartStop()
		{
			// Passes only where LocateStartStopPlayer returns empty; otherwise Play falls back to
			// the registered player instead of throwing.
			myVP.playerFileName = ""; // blank filename
			myVP.Play(voiceFileName);			
		}
		
		[Test]
		[Category("HardwareTest")]
		public void PlayPlayerConfigured_NoStartStop()
		{
			myVP.playerFileName = playerFileNameExists;
			myVP.Play(voiceFileName);
		}

		[Test,ExpectedException(typeof(VoicePlayerNotFoundException))]
		public void PlayPlayerBadlyConfigured_StartStopDoesNotMatter()
		{
			// A non-empty player path is checked directly, so the registry fallback is never
			// consulted.
			myVP.playerFileName = playerFileNameNotExists;
			myVP.Play(voiceFileName);			
		}

		[Test]
		[Category("HardwareTest")]
		public void PlayPlayerNotConfigured_StartStopInstalled()
		{
			// Needs a registered player: the blank filename makes Play fall back to it and then
			// launch the voice file.
			myVP.playerFileName = ""; // blank filename
			myVP.Play(voiceFileName);			
		}
		
		[SetUp]
		public void SetUp() 
		{
			myVP = new VoicePlayer();
						
			String testDataDir = "";
			testDataDir = Path.Combine(TestDataDirectory,"TouchType2");
			
			playerFileNameExists = Path.Combine(testDataDir, @"sndrec32.exe");

		    // A path expected not to exist, used to trigger VoicePlayerNotFoundException.
		    playerFileNameNotExists = @"c:/lsihglksdhglskdhglskjglksejglksejg/sndrec32.exe";

			voiceFileName = Path.Combine(testDataDir,@"AAA 0022.SOLLATRA");			
		}
		
		[TearDown]
		public void TearDown() 
		{
			myVP = null;
			playerFileNameExists = "";
			playerFileNameNotExists = "";
			voiceFileName = "";			
		}
	}
}
