/*
 * Wraps a ReportWorktype for display, copying and sorting. ToString shows either "description -
 * name" or the name alone. CloneReportWorktype copies the entity through EntityUtil.CloneEntity.
 * SuperReportWorktypeComparer orders wrappers by worktype name, case-insensitively, in either
 * direction.
 */
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.Entity.Voices;
using System.Collections;
using System.Collections.Generic;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
	public class SuperReportWorktype
	{
		/// <summary>
		/// The default constructor creates a fresh worktype, so ReportWorktype is not null for
		/// wrappers built this way; the other constructor stores whatever it is given.
		/// </summary>
		public SuperReportWorktype()
		{
			reportWorktype = new ReportWorktype();
		}

		public SuperReportWorktype(ReportWorktype reportWorktype)
		{
			this.reportWorktype = reportWorktype;
		}

		private ReportWorktype reportWorktype;

		public ReportWorktype ReportWorktype
		{
			get
			{
				return reportWorktype;
			}
		}

		public override string ToString()
		{
			string result = "";
			// A null worktype falls back to Object.ToString, which gives the type name; the
			// description prefix is used only when description is not exactly "".
			if (reportWorktype != null)
			{
				if (reportWorktype.description == "")
					result = reportWorktype.name;
				else
					result = reportWorktype.description + " - " + reportWorktype.name;
			}
			else
				result = base.ToString();


			return result;
		}

		public ReportWorktype CloneReportWorktype()
		{
			ReportWorktype reportWorktype = (ReportWorktype)EntityUtil.CloneEntity(this.ReportWorktype);
			return reportWorktype;
		}
	}

	/// <summary>
	/// Sorts by names.
	/// </summary>
	public class SuperReportWorktypeComparer : IComparer
	{
		/// <summary>
		/// A public field that callers set before sorting; Descending negates each comparison
		/// result.
		/// </summary>
		public SortCriteria.SortDirections SortDirection = SortCriteria.SortDirections.Ascending;
		internal int PAD_COUNT = 100;

		public int Compare(object x, object y)
		{
			int result = 0;
			string xName, yName;

			SuperReportWorktype superX = (SuperReportWorktype)x;
			SuperReportWorktype superY = (SuperReportWorktype)y;

			// Prefixing "" turns a null name into "", and PadRight pads shorter names with spaces
			// to PAD_COUNT characters before the comparison.
			xName = ("" + superX.ReportWorktype.name).PadRight(PAD_COUNT);
			yName = ("" + superY.ReportWorktype.name).PadRight(PAD_COUNT);

			// CaseInsensitiveComparer compares using the current culture, so "abc" and "ABC"
			// compare equal.
			if (SortDirection == SortCriteria.SortDirections.Ascending)
				result = new CaseInsensitiveComparer().Compare(xName, yName);
			else
				result = -(new CaseInsensitiveComparer().Compare(xName, yName));

			return result;
		}

	}
}
