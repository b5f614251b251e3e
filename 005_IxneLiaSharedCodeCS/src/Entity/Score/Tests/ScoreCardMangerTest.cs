using System;
using System.IO;
using IxneLia.SharedCodeCS.Entity.Reports;
using NUnit.Framework;

namespace IxneLia.SharedCodeCS.Entity.Score.Tests
{
	/// <summary>
	/// A report saved as XML is loaded for scoring, and finishing writes its score card as XML.
	/// Both files go to CommonApplicationData\IxneLia\LocalReports.
	/// </summary>
	[TestFixture]
	public class ScoreCardMangerTest
	{
		private string name = (DateTime.Now.Ticks % 1000000000).ToString();

		[Test]
		public void LoadAndFinish_ReadsReportXmlAndWritesScoreCardXml()
		{
			SuperReport sr = new SuperReport();
			sr.report.globalTelsarixReportId = "11";
			sr.report.globalTelsarixTransId = "22";
			sr.report.transcriptionist.id = "5";
			SuperReport.Save(sr, name + ".doc");

			ScoreCardManger manager = ScoreCardManger.GetScoreCardManger();
			Assert.IsTrue(manager.Load(name));
			Assert.AreEqual("11", manager.srCurrent.ReportEx.globalTelsarixReportId);
			Assert.AreEqual(22, manager.ssCurrent.ScoreCard.transID);
			manager.FinishCurrent();

			SuperScoreCard saved = SuperScoreCard.Load(name);
			Assert.AreEqual(1, saved.ScoreCard.status);
			Assert.AreEqual(2, saved.IsDirty);
			Assert.AreEqual("5", saved.ScoreCard.transcriptionist);

			// With no current card the advance scoring card "0" is current, and finishing saves it.
			manager = ScoreCardManger.GetScoreCardManger();
			manager.FinishCurrent();
			Assert.AreEqual(1, SuperScoreCard.Load("0").ScoreCard.status);
		}

		[TearDown]
		public void TearDown()
		{
			string path = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), @"IxneLia\LocalReports\" + name);
			File.Delete(path + ".report");
			File.Delete(path + ".score");
			File.Delete(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), @"IxneLia\LocalReports\0.score"));
		}
	}
}
