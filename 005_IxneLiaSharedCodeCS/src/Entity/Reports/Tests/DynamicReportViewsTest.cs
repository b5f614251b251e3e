/*
 * Checks that DynamicReportViews.RegisterDynamicView fills a ReportView from the rejected-reports
 * view built from the primary mock download batch. With one account filter entry the view holds 40
 * reports, and with no filter it holds all 54.
 */
using System;
using NUnit.Framework;
using IxneLia.WordController2;
using IxneLia.SharedCodeCS.Entity.Downloads.Tests;

namespace IxneLia.SharedCodeCS.Entity.Reports.Tests
{
	[TestFixture]
	public class DynamicReportViewsTest: MockDownloadBatchTest
	{
		private DynamicReportViews dynamicReportViews;
		
		[Test]
		public void RegisterDynamicView_Filter()
		{
			ReportViewBuilder rvb = new ReportViewBuilder();
			rvb.BuildRejectedView( PrimaryMockDownloadBatch.rejectedReports );
			
			ReportView rv = new ReportView();
			rv.Filter.AccountFilter.Add( "aamt", "aamt" );
			
			dynamicReportViews.RegisterDynamicView( rv, rvb.RejectedReportsView );
			Assert.AreEqual( 40, rv.Count );
		}

		[Test]
		public void RegisterDynamicView_NoFilter()
		{
			ReportViewBuilder rvb = new ReportViewBuilder();
			rvb.BuildRejectedView( PrimaryMockDownloadBatch.rejectedReports );
			
			ReportView rv = new ReportView();
			dynamicReportViews.RegisterDynamicView( rv, rvb.RejectedReportsView );
			Assert.AreEqual( 54, rv.Count );

		}

		#region SetUp
		
		[SetUp]
		public override void SetUp()
		{
			// The base set-up runs first so PrimaryMockDownloadBatch exists before the tests build
			// views; a new DynamicReportViews per test keeps registrations from carrying over.
			base.SetUp();
			dynamicReportViews = new DynamicReportViews();
		}

		#endregion


	}
}
