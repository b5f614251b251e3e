/*
 * Decides whether a SuperReport passes a set of view filters, each a KeyedList of accepted values
 * where an empty list means no restriction. IsMatch applies the filters in a fixed order and
 * returns false at the first that rejects the report. Clone gives a copy whose filter lists are
 * separate from this one's.
 */
namespace IxneLia.SharedCodeCS.Entity.Reports
{
	using System;
	using System.Xml.Serialization;
	using IxneLia.SharedCodeCS.DAO;
	using IxneLia.SharedCodeCS.Util;
	using IxneLia.WordController;

	/// <summary>
	/// Summary description for ReportViewFilter.
	/// </summary>
	public class ReportViewFilter : ICloneable
	{
		public KeyedList AccountFilter
		{
			get{return this.accountFilter;}
			set{this.accountFilter = value;}
		}

		public KeyedList StatusFilter
		{
			get{return this.statusFilter;}
			set{this.statusFilter = value;}
		}

		public KeyedList ReportWorkTypeFilter
		{
			get{return this.reportWorkTypeFilter;}
			set{this.reportWorkTypeFilter = value;}
		}

		public KeyedList MTFilter
		{
			get{return this.mtFilter;}
			set{this.mtFilter = value;}
		}

		public KeyedList MDFilter
		{
			get{return this.mdFilter;}
			set{this.mdFilter = value;}
		}

		public KeyedList QAReviewerFilter
		{
			get{return this.qaReviewerFilter;}
			set{this.qaReviewerFilter = value;}
		}

		public KeyedList QATypeFilter
		{
			get{return this.qaTypeFilter;}
			set{this.qaTypeFilter = value;}
		}

		public bool IsMatch(SuperReport sr)
		{
			// Account, dictating id and transcriptionist id must be present in their lists
			// whenever those lists are non-empty.
			if(accountFilter.Count > 0)
			{
				if(!accountFilter.Contains(sr.Report.transAccount))
				{
					return false;
				}
			}

			if(mdFilter.Count > 0)
			{
				if(!mdFilter.Contains(sr.Report.dictating.id))
				{
					return false;
				}
			}

			if(mtFilter.Count > 0)
			{
				if(!mtFilter.Contains(sr.Report.transcriptionist.id))
				{
					return false;
				}
			}

			if(statusFilter.Count > 0)
			{
				// A report with a null status passes the status filter even when that filter is
				// set.
				if(sr.ReportEx.status != null)
				{
					if(!statusFilter.Contains(sr.ReportEx.status))
					{
						return false;
					}
				}
			}

			if(qaReviewerFilter.Count > 0)
			{
				// Unlike status, a null current reviewer id fails this filter.
				if(sr.ReportEx.currentQAReviewer.id == null || 
					!qaReviewerFilter.Contains(sr.ReportEx.currentQAReviewer.id))
				{
					return false;
				}
			}

			if(qaTypeFilter.Count > 0)
			{
				// Codes "4", "5" and "6" are tested in that order and settle the result outright:
				// the report matches only with QATypeIndicator 1, 2 or 3 respectively and srFlag
				// 1, and the worktype filter and ReviewerAccountFoundFlag are not reached. A
				// filter holding both "5" and "6" therefore acts as "5".
				if(qaTypeFilter.Contains("4"))
				{
					if (sr.ReportEx.QATypeIndicator == 1 && sr.ReportEx.srFlag == 1)
						return true;
					return false;
				}
                else if (qaTypeFilter.Contains("5"))
                {
					if(sr.ReportEx.QATypeIndicator == 2 && sr.ReportEx.srFlag == 1)
						return true;
					return false;
				}
                else if (qaTypeFilter.Contains("6"))
                {
					if(sr.ReportEx.QATypeIndicator == 3 && sr.ReportEx.srFlag == 1)
						return true;
					return false;
				}
                else if(!qaTypeFilter.Contains(sr.ReportEx.QATypeIndicator.ToString()))
                {
					return false;
				}
				// On this path a report whose srFlag is 1 is rejected even when its indicator is
				// listed.
				if(sr.ReportEx.srFlag == 1)
					return false;
			}

			if(this.ReportWorkTypeFilter.Count > 0)
			{
				// Reports with no worktype, or no global id on it, pass this filter.
				if(sr.Report.reportWorktype != null && sr.Report.reportWorktype.telsarixGlobalId != null)
				{
					if (!ReportWorkTypeFilter.Contains(sr.Report.reportWorktype.telsarixGlobalId))
					{
						return false;
					}					
				}
			}
			
			// Reached only when no earlier step returned, so a false flag rejects every report
			// that gets this far.
			if (!ReviewerAccountFoundFlag)
			{
				return false;
			}


			return true;
		}

		private KeyedList accountFilter = new KeyedList();
		private KeyedList statusFilter = new KeyedList();
		private KeyedList reportWorkTypeFilter = new KeyedList();
		private KeyedList mtFilter = new KeyedList();
		private KeyedList mdFilter = new KeyedList();
		private KeyedList qaReviewerFilter = new KeyedList();
		/// <summary>
		/// Starts as true, so by default it rejects nothing.
		/// </summary>
		public bool ReviewerAccountFoundFlag=true;

		private KeyedList qaTypeFilter = new KeyedList();
		/// <summary>
		/// MemberwiseClone alone would leave both objects sharing the filter lists, so each list is
		/// replaced by its own Clone; the flag is copied by value.
		/// </summary>
		public object Clone()
		{
			ReportViewFilter clone = (ReportViewFilter)this.MemberwiseClone();
			clone.AccountFilter  = (KeyedList)this.AccountFilter.Clone();
			clone.MDFilter  = (KeyedList)this.MDFilter.Clone();
			clone.MTFilter  = (KeyedList)this.MTFilter.Clone();
			clone.StatusFilter  = (KeyedList)this.StatusFilter.Clone();
			clone.QAReviewerFilter  = (KeyedList)this.QAReviewerFilter.Clone();
			clone.ReportWorkTypeFilter  = (KeyedList)this.ReportWorkTypeFilter.Clone();
			clone.QATypeFilter  = (KeyedList)this.QATypeFilter.Clone();
			
			return clone;
		}
	}
}
