using System;
using System.IO;
using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS.Entity.Downloads;
using IxneLia.SharedCodeCS.Entity.Voices;
using NUnit.Framework;

namespace IxneLia.SharedCodeCS.WebService.Tests
{
	using Managers = IxneLia.SharedCodeCS.Entity.Managers;

	/// <summary>
	/// Base fixture for tests against the transcription server stand-in (stubs/TranscriptionServer),
	/// which run-tests.sh starts on port 8189: Config points at a copy of the stand-in's settings in
	/// a temporary folder (TS_PORT, when set, names another port). Its users are in the stand-in's
	/// data.xml.
	/// </summary>
	public abstract class StandInServerTest
	{
		protected const string UserName = "mtuser";
		protected const string Password = "mt-Pass1";
		protected const string ManagerName = "manager";
		protected const string ManagerPassword = "mgr-Pass1";
		protected string TempFolder;

		[TestFixtureSetUp]
		public virtual void PointConfigAtStandIn()
		{
			TempFolder = Path.Combine(Path.GetTempPath(), GetType().Name + "-" + Guid.NewGuid().ToString("N"));
			Directory.CreateDirectory(TempFolder);
			string settings = File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "StandInServer.ini"));
			string port = Environment.GetEnvironmentVariable("TS_PORT");
			if (!String.IsNullOrEmpty(port))
				settings = settings.Replace(":8189/", ":" + port + "/");
			string configFile = Path.Combine(TempFolder, "Config.ini");
			File.WriteAllText(configFile, settings);
			Config.setFilename(configFile);
			// TransWrapper reads the cluster's address once, when the class is first used, which may be before this.
			TransWrapper.clusterUrl = Config.getSetting("Cluster", "TransClusterURL", TransWrapper.clusterUrl);
		}

		[TestFixtureTearDown]
		public virtual void RemoveTempFolder()
		{
			Managers.Destroy();
			Directory.Delete(TempFolder, true);
		}

		/// <summary>Waits up to five seconds for what a thread or another program does.</summary>
		protected static bool WaitFor(Func<bool> condition)
		{
			for (int i = 0; i < 50 && !condition(); i++)
				System.Threading.Thread.Sleep(100);
			return condition();
		}

		/// <summary>
		/// Signs in through Managers with the managers enabled that a program would, downloads and
		/// grinds, in the order of Entity/Tests/ApplicationStartup.Test.cs.
		/// </summary>
		protected void StartManagers(string user, string password)
		{
			Managers.TransAccountManagerEnabled = true;
			Managers.DownloadManagerEnabled = true;
			Managers.ReportManagerEnabled = true;
			Managers.VoiceManagerEnabled = true;
			Managers.AnnouncementManagerEnabled = true;
			Managers.Initialize();
			Managers.Authenticate(user, password);
			AsynchRequestHandlerDownload download = Managers.DownloadManager.DownloadAsynch(false, new VoiceWorktype[0]);
			download.DoCall();
			Managers.Grind(download.Result);
		}
	}
}
