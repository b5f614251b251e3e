using System;
using System.Collections;
using System.IO;
using IxneLia.SharedCodeCS.Entity.TransAccounts;
using IxneLia.SharedCodeCS.Entity.Voices;
using IxneLia.SharedCodeCS.WebService;
using IxneLia.SharedCodeCS.WebService.Tests;
using IxneLia.WordController2;
using NUnit.Framework;

namespace IxneLia.SharedCodeCS.Entity.Reports.Tests
{
	/// <summary>
	/// Base of the report jobs against the stand-in, as rptqa of the account rpmt (transcriptionist,
	/// QA reviewer, manager and QA manager there; rptrev, 3102, reviews too). Each test keeps its
	/// local reports in a folder of its own and works on voices and reports only it changes.
	/// </summary>
	public abstract class ReportJobTest : StandInServerTest
	{
		protected const int Me = 3101, OtherReviewer = 3102;
		protected string ReportDirectory;
		protected ReportManager Reports;

		[SetUp]
		public void NewReportDirectory()
		{
			ReportDirectory = Path.Combine(TempFolder, Guid.NewGuid().ToString("N"));
		}

		/// <summary>The score card and report copies that opening reports for QA left in the common LocalReports folder.</summary>
		ArrayList sideFiles = new ArrayList();

		[TearDown]
		public void StopManagers()
		{
			Managers.Destroy();
			foreach (string file in sideFiles)
			{
				File.Delete(file);
			}
		}

		/// <summary>The corrupt documents the last start's load of the local reports named.</summary>
		protected ArrayList Corrupt;

		/// <summary>
		/// Signs in and downloads, then, as Entity/Tests/ApplicationStartup.Test.cs, gives the report
		/// manager Word and loads the local reports (kept in ReportDirectory), linking them to the voices.
		/// </summary>
		protected void Start()
		{
			StartManagers("rptqa", "rq-Pass1");
			Reports = Managers.ReportManager;
			Reports.LocalReports.ReportDirectory = ReportDirectory;
			Reports.WordController = WordControllerFactory.getWordController();
			AsynchRequestHandlerLoad load = Reports.LocalReports.Load();
			load.CorruptReports += delegate(object sender, CorruptReportsEventArgs e) { Corrupt = e.Filenames; };
			load.DoCall();
			Managers.VoiceManager.LocalReports = Reports.LocalReports;
			Managers.VoiceManager.Start();
		}

		protected SuperVoice Voice(string voiceId)
		{
			return (SuperVoice)Managers.VoiceManager.SelectedView[voiceId];
		}

		/// <summary>A new local report for the voice, from the account's template as the server hands it out.</summary>
		protected SuperReport FromTemplate(SuperVoice voice, bool reviewChanges)
		{
			AsynchRequestHandlerGetTemplates templates = (AsynchRequestHandlerGetTemplates)Managers.TransAccountManager.GetTransAccount("rpmt").Templates.GetList();
			templates.DoCall();
			SuperReport sr = new SuperReport();
			sr.ReportEx.transAccount = "rpmt";
			sr.ReportEx.voice = voice.Voice;
			sr.ReportEx.dictating = voice.Voice.dictatingPhysician;
			sr.ReportEx.patient.mrn = voice.Voice.mrn;
			sr.ReportEx.additionalOrders = new Order[0];
			Reports.CreateLocalReport(null, ((Template)templates.Result[0]).filename, sr, voice, reviewChanges, true, true).DoCall();
			return sr;
		}

		protected SuperReport Named(string reportId)
		{
			SuperReport sr = new SuperReport();
			sr.ReportEx.id = sr.ReportEx.globalTelsarixReportId = reportId;
			sr.ReportEx.transAccount = "rpmt";
			return sr;
		}

		/// <summary>A server report made a local report from its document, as a QA reviewer opens it.</summary>
		protected SuperReport Open(string reportId)
		{
			AsynchRequestHandlerGetReportInformationAndFile file = Reports.GetReportInformationAndFile(Named(reportId), TransWrapper.DOCUMENT_FORMAT_WORD);
			file.DoCall();
			Reports.CreateLocalReport(null, null, file.Result, null, false, true, true).DoCall();
			string copies = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), @"IxneLia\LocalReports\"
				+ Path.GetFileNameWithoutExtension(file.Result.WordDocumentFilename));
			sideFiles.AddRange(new string[] { copies + ".score", copies + ".report" });
			return file.Result;
		}

		protected ReportEx OnServer(string reportId)
		{
			AsynchRequestHandlerGetReportInformation info = Reports.GetReportInformation(Named(reportId));
			info.DoCall();
			return info.Result.ReportEx;
		}

		/// <summary>The server's report with that tag (the submitted ones are found so).</summary>
		protected ReportEx Found(string tag)
		{
			ReportSearchCriteria criteria = new ReportSearchCriteria();
			criteria.tag = tag;
			AsynchRequestHandlerSearchReports search = Reports.SearchReports(criteria);
			search.DoCall();
			Assert.AreEqual(1, search.Result.Count, tag);
			return ((SuperReport)search.Result[0]).ReportEx;
		}

		/// <summary>Runs a handler the manager has no factory for, on a connection of its own as a program gives it.</summary>
		protected T Run<T>(T handler) where T : AsynchRequestHandler
		{
			handler.TransWrapper = new TransWrapper();
			handler.DoCall();
			return handler;
		}

		protected static ArrayList List(params SuperReport[] reports)
		{
			return new ArrayList(reports);
		}
	}
}
