using System;
using System.Diagnostics;
using System.IO;
using NUnit.Framework;
using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS.Entity.Voices;
using IxneLia.SharedCodeCS.WebService.Tests;

namespace IxneLia.SharedCodeCS.Entity.VoicePlayer.Tests
{
	/// <summary>
	/// A voice file fetched through Managers from the stand-in, cached, aged out and played. The
	/// player set in Config is a shell script written here, which records its arguments.
	/// </summary>
	[TestFixture]
	public class PlayVoiceFileTest : StandInServerTest
	{
		[Test]
		public void FetchCacheAgeOutAndPlay()
		{
			string player = Path.Combine(TempFolder, "player.sh");
			string played = Path.Combine(TempFolder, "played.txt");
			File.WriteAllText(player, "#!/bin/sh\necho \"$@\" > \"" + played + "\"\n");
			Process.Start("chmod", "+x \"" + player + "\"").WaitForExit();
			Config.SetSetting("Options", "VoicePlayer", player);
			StartManagers("dlmt", "dl-Pass1");
			VoiceFiles files = Managers.VoiceManager.VoiceFiles;
			File.Delete(Path.Combine(files.VoiceFileDirectory, "4100001.wav"));

			// The stand-in keeps this voice as .tsp; the cache holds it as .wav.
			AsynchRequestHandlerFetchVoicefiles fetch = files.Fetch("4100001");
			fetch.DoCall();
			Assert.AreEqual(Path.Combine(files.VoiceFileDirectory, "4100001.wav"), fetch.Result);
			Assert.IsTrue(files.IsVoiceFileLocal("4100001"));

			Managers.VoiceManager.VoicePlayer.Play(fetch.Result);
			Assert.IsTrue(WaitFor(() => File.Exists(played)), "the player ran");
			Assert.AreEqual(fetch.Result, File.ReadAllText(played).Trim());

			File.SetLastWriteTime(fetch.Result, DateTime.Now.AddDays(-2));
			Managers.VoiceManager.LocalReports = Managers.ReportManager.LocalReports;
			Managers.VoiceManager.Start();
			Assert.IsTrue(WaitFor(() => !File.Exists(fetch.Result)), "aged out");
		}
	}
}
