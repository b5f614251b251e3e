/*
 * Opens report 6203 and loads its score card under the document name. It changes Critical_DRG and
 * saves without a QA note, while a WinForms timer closes every open form and keeps the caption of
 * the last one. The card on disk keeps Critical_DRG at 0 after that save. Once the note is set,
 * the save goes through, and the reloaded card is finished and submitted with the report.
 */
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using IxneLia.SharedCodeCS.Entity.Reports;
using IxneLia.SharedCodeCS.Entity.Reports.Tests;
using IxneLia.SharedCodeCS.WebService;
using NUnit.Framework;

namespace IxneLia.SharedCodeCS.Entity.Score.Tests
{
	/// <summary>
	/// A QA reviewer scores report 6203 (a request review, QA type 1) of rpmt: the card fetched when
	/// the report is opened is loaded, saved (not without the reviewer's note), reloaded, finished
	/// and submitted with the report.
	/// </summary>
	[TestFixture]
	public class ScoreCardJobTest : ReportJobTest
	{
		[Test]
		public void ScoreCard_LoadedSavedReloadedFinishedSubmitted()
		{
			Start();
			SuperReport sr = Open("6203");
			string name = Path.GetFileNameWithoutExtension(sr.WordDocumentFilename);
			ScoreCardManger cards = ScoreCardManger.GetScoreCardManger();
			Assert.IsTrue(cards.Load(name, false));
			Assert.AreEqual(6303, cards.ssCurrent.ScoreCard.transID);
			cards.ssCurrent.Critical_DRG = 2;

			string shown = null;
			// Save blocks on a modal box. A System.Windows.Forms.Timer ticks on the message loop
			// that box runs, so every 100 ms it can close whatever forms are open.
			using (Timer closer = new Timer())
			{
				closer.Interval = 100;
				closer.Tick += delegate
				{
					foreach (Form box in Application.OpenForms.Cast<Form>().ToArray())
					{
						shown = box.Text;
						box.Close();
					}
				};
				closer.Start();
				SuperScoreCard.Save();
			}
			Assert.AreEqual("Warning", shown);
			// Reading the card from disk shows that the save without a note left Critical_DRG at
			// 0, while the card in memory still holds 2.
			Assert.AreEqual(0, SuperScoreCard.Load(name).Critical_DRG);
			cards.ssCurrent.QA_NOTE = "Two drug names misheard";
			SuperScoreCard.Save();
			cards.ReLoadCurrentScoreCard();
			Assert.AreEqual(2, cards.ssCurrent.Critical_DRG);
			cards.FinishCurrent();

			AsynchRequestHandlerSubmitReportsWithScoreCardSync submit = new AsynchRequestHandlerSubmitReportsWithScoreCardSync();
			submit.superReportsToSubmit = List(sr);
			submit.ReportManager = Reports;
			Run(submit);
			Assert.AreEqual("Unsigned", OnServer("6203").status);
			ScoreCard kept = new TransWrapper().getReportCurrentScorecard(6303);
			Assert.AreEqual(2, new SuperScoreCard(kept).Critical_DRG);
			Assert.AreEqual("Two drug names misheard", kept.QANote);
			// After submission the local .score copy of the card is gone.
			Assert.IsFalse(File.Exists(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), @"IxneLia\LocalReports\" + name + ".score")));
		}
	}
}
