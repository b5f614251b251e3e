using System;
using System.Collections;
using System.IO;
using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS.WebService;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
	/// <summary>
	/// Reads the report documents (*.doc) in LocalReports.ReportDirectory: each report is rebuilt
	/// from the custom properties that creating it wrote into its document. A document already
	/// listed is skipped. Documents that cannot be read are left out and named, all together, in
	/// one CorruptReports event at the end.
	/// </summary>
	public class AsynchRequestHandlerLoad : AsynchRequestHandler
	{
		public delegate void CorruptReportsEventHandler(object sender, CorruptReportsEventArgs e);
		public event CorruptReportsEventHandler CorruptReports;
		protected virtual void OnCorruptReports(CorruptReportsEventArgs e)
		{
			if (CorruptReports != null) CorruptReports(this, e);
		}

		public LocalReports LocalReports = null;

		public override void DoCall()
		{
			CorruptReportsEventArgs corrupt = new CorruptReportsEventArgs();
			ArrayList listed = new ArrayList();
			foreach (SuperReport sr in LocalReports)
			{
				listed.Add(sr.WordDocumentFilename);
			}

			Directory.CreateDirectory(LocalReports.ReportDirectory);
			foreach (string filename in Directory.GetFiles(LocalReports.ReportDirectory, "*.doc"))
			{
				if (listed.Contains(filename))
				{
					continue;
				}
				try
				{
					Hashtable customProperties = LocalReports.WordController.getCustomProperties(filename);
					LocalReports.WordController.closeDocument(filename);
					SuperReport sr = SuperReport.CreateInstance(customProperties);
					sr.WordDocumentFilename = filename;
					LocalReports.Add(sr);
				}
				catch (Exception ex)
				{
					Log.logEvent("Local report " + filename + " could not be loaded: " + ex.ToString());
					corrupt.Filenames.Add(filename);
				}
			}

			if (corrupt.Filenames.Count > 0)
			{
				OnCorruptReports(corrupt);
			}
		}
	}
}
