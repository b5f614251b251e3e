/*
 * Holds a filtered set of SuperReport objects keyed by report id and derives distinct lookup lists
 * from them: trans accounts, dictating physicians, transcriptionists, QA reviewers, worktypes,
 * statuses and QA types. Each Get method walks every report in the view on each call and returns a
 * new KeyedList in which a key appears once. The first report with that key supplies the entry.
 * The filter is stored here, and PopulateView in ReportViewBuilder applies it when filling the
 * view.
 */
using System;
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.Entity.TransAccounts;
using IxneLia.SharedCodeCS.Entity.Physicians;
using IxneLia.SharedCodeCS.Entity.Voices;
using IxneLia.SharedCode2;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
    public class ReportView : View
    {
        /// <summary>
        /// Starts with a new filter, so Filter is non-null after the parameterless constructor; the
        /// other constructor stores whatever it is given, null included.
        /// </summary>
        private ReportViewFilter filter = new ReportViewFilter();

        public ReportView()
            : base()
        {
        }

        public ReportView(ReportViewFilter filter)
            : base()
        {
            this.filter = filter;
        }

        public ReportViewFilter Filter
        {
            get { return filter; }
            set { filter = value; }
        }

        /// <summary>
        /// Keyed by account name. A TransAccount is made for each report, but an entry is added
        /// only when the name is not null and not yet present.
        /// </summary>
        public KeyedList GetAccounts()
        {
            KeyedList accounts = new KeyedList();
            foreach (SuperReport sr in this.Values)
            {
                TransAccount account = new TransAccount();
                account.name = sr.Report.transAccount;

                if (sr.Report.transAccount != null)
                {
                    if (!accounts.Contains(account.name))
                        accounts.Add(account.name, new SuperTransAccount(account));
                }
            }

            return accounts;
        }

        /// <summary>
        /// Reports without a dictating physician, or with a null physician id, are skipped; the
        /// first report per id supplies the SuperPhysician.
        /// </summary>
        public KeyedList GetDictatingPhysicians()
        {
            KeyedList result = new KeyedList();
            foreach (SuperReport sr in this.Values)
            {
                if (sr.Report.dictating != null && sr.Report.dictating.id != null)
                {
                    if (!result.Contains(sr.Report.dictating.id))
                        result.Add(sr.Report.dictating.id, new SuperPhysician(sr.Report.dictating));
                }
            }

            return result;
        }

        /// <summary>
        /// Same pattern as GetDictatingPhysicians, keyed by transcriptionist id.
        /// </summary>
        public KeyedList GetTranscriptionists()
        {
            KeyedList result = new KeyedList();
            foreach (SuperReport sr in this.Values)
            {
                if (sr.Report.transcriptionist != null && sr.Report.transcriptionist.id != null)
                {
                    if (!result.Contains(sr.Report.transcriptionist.id))
                        result.Add(sr.Report.transcriptionist.id, new SuperTranscriptionist(sr.Report.transcriptionist));
                }
            }

            return result;
        }

        /// <summary>
        /// Skips reports with no sr.ReportEx, like GetReportbyQATypes below.
        /// </summary>
        public KeyedList GetQAReviewers()
        {
            KeyedList result = new KeyedList();
            foreach (SuperReport sr in this.Values)
            {
				if (sr.ReportEx != null && sr.ReportEx.currentQAReviewer != null && sr.ReportEx.currentQAReviewer.id != null)
				{
				    if (!result.Contains(sr.ReportEx.currentQAReviewer.id))
                        result.Add(sr.ReportEx.currentQAReviewer.id, new SuperQAReviewer(sr.ReportEx.currentQAReviewer));
				}
			}

            return result;
        }

		/// <summary>
		/// Keyed by the worktype's telsarixGlobalId, with the same null skipping as the other Get
		/// methods.
		/// </summary>
		public KeyedList GetReportWorkTypes()
		{
			KeyedList result = new KeyedList();
			foreach (SuperReport sr in this.Values)
			{
				if (sr.Report.reportWorktype != null && sr.Report.reportWorktype.telsarixGlobalId != null)
				{
					if (!result.Contains(sr.Report.reportWorktype.telsarixGlobalId))
						result.Add(sr.Report.reportWorktype.telsarixGlobalId, new SuperReportWorktype(sr.Report.reportWorktype));
				}
			}

			return result;
		}

		/// <summary>
		/// The status serves as both key and value, and unlike the other Get methods there is no
		/// null check here.
		/// </summary>
		public KeyedList GetReportbyStatus()
		{
			KeyedList result = new KeyedList();
			foreach (SuperReport sr in this.Values)
			{
				if (!result.Contains(sr.Report.status))
					result.Add(sr.Report.status, sr.Report.status);
			}
			return result;
		}

		/// <summary>
		/// Uses two key schemes. When srFlag is 1, indicator 0 or 1 maps to key "4" with Request
		/// SR, 2 maps to "5" with Intercept SR, and 3 maps to "6" with Reject SR. Otherwise the
		/// indicator value itself is the key, mapped to Request, Intercept or Reject. Indicators
		/// outside 0 to 3 add nothing.
		/// </summary>
		public  KeyedList GetReportbyQATypes()
		{
			KeyedList result = new KeyedList();

			foreach (SuperReport sr in this.Values)
			{
				if (sr.ReportEx != null)
				{
					if (sr.ReportEx.srFlag == 1)
					{
						if (!result.Contains("4"))
						{
							if (sr.ReportEx.QATypeIndicator == 1 || sr.ReportEx.QATypeIndicator == 0)
							{
								result.Add("4", "Request SR"); 
							}
						}

						if (!result.Contains("5"))
						{
							if (sr.ReportEx.QATypeIndicator == 2)
							{
								result.Add("5", "Intercept SR");
							}							
						}

						if (!result.Contains("6"))
						{
							if (sr.ReportEx.QATypeIndicator == 3)
							{
								result.Add("6", "Reject SR");
							}
						}							
					}					
					else
					{
						if (!result.Contains(sr.ReportEx.QATypeIndicator))
						{
							if (sr.ReportEx.QATypeIndicator == 1 || sr.ReportEx.QATypeIndicator == 0)
							{
								// Indicators 0 and 1 share the label Request, so only the first
								// one seen is added: reports with 0 and then 1 give a single entry
								// keyed 0.
								if (!result.ContainsValue("Request"))
								{
									result.Add(sr.ReportEx.QATypeIndicator, "Request");
								}
							}

							if (sr.ReportEx.QATypeIndicator == 2)
							{
								result.Add(sr.ReportEx.QATypeIndicator, "Intercept");
							}

							if (sr.ReportEx.QATypeIndicator == 3)
							{
								result.Add(sr.ReportEx.QATypeIndicator, "Reject");
							}
						}
					}
				}
			}
			return result;		
		}

	}
}
