/*
 * Registers a report view with the inherited registry, then fills it from a second view, doing the
 * same steps as DynamicReportViews.
 */
using IxneLia.SharedCodeCS.Util;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
	public class QADynamicReportViews : DynamicViews
	{
		public void RegisterDynamicView(ReportView viewToPopulate, ReportView viewUsedToPoplulate)
		{
			this.RegisterDynamicView(viewToPopulate);
			ReportViewBuilder rvb = new ReportViewBuilder();
			rvb.PopulateView(viewUsedToPoplulate, viewToPopulate);
		}
	}
}
