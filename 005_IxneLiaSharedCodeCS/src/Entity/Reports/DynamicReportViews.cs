/*
 * Registers a report view with the inherited dynamic view registry, then fills it from a second
 * view.
 */
namespace IxneLia.SharedCodeCS.Entity.Reports
{
	public class DynamicReportViews : IxneLia.SharedCodeCS.Util.DynamicViews
	{
		public void RegisterDynamicView(ReportView viewToPopulate, ReportView viewUsedToPoplulate)
		{
			this.RegisterDynamicView(viewToPopulate);
			ReportViewBuilder rvb = new ReportViewBuilder();
			// The source view is passed first and the target view second.
			rvb.PopulateView(viewUsedToPoplulate, viewToPopulate);
		}
	} // class DynamicReportViews
} // namespace IxneLia.SharedCodeCS.Entity.Reports
