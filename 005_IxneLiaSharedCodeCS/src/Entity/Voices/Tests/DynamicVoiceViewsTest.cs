/*
 * Checks that RegisterDynamicView fills a new view from the all-view built over the mock batch's
 * modified voices, expecting fewer voices with a one-account filter than with none.
 */
using System;

using NUnit.Framework;

namespace IxneLia.SharedCodeCS.Entity.Voices.Tests
{
	[TestFixture]
	public class DynamicVoiceViewsTest : IxneLia.SharedCodeCS.Entity.Downloads.Tests.MockDownloadBatchTest
	{
		private DynamicVoiceViews dynamicVoiceViews;

		[Test]
		public void RegisterDynamicView_Filter()
		{
			VoiceViewBuilder vvb = new VoiceViewBuilder();
			vvb.BuildAllView(PrimaryMockDownloadBatch.ModifiedVoices);

			VoiceView view = new VoiceView();
			// A non-empty AccountFilter makes IsMatch reject any voice whose transAccount is not a
			// key here.
			view.Filter.AccountFilter.Add("aamt", "aamt");
			
			this.dynamicVoiceViews.RegisterDynamicView(view, vvb.AllView);
			
			Assert.AreEqual(1079, view.Count);

		}

		[Test]
		public void RegisterDynamicView_NoFilter()
		{
			VoiceViewBuilder vvb = new VoiceViewBuilder();
			vvb.BuildAllView(PrimaryMockDownloadBatch.ModifiedVoices);

			VoiceView view = new VoiceView();
			
			this.dynamicVoiceViews.RegisterDynamicView(view, vvb.AllView);
			
			Assert.AreEqual(1242, view.Count);
		}

		[SetUp] public override void SetUp()
		{
			base.SetUp();

			// Recreated before each test so that views registered by one test do not carry into
			// the next.
			this.dynamicVoiceViews = new DynamicVoiceViews();
		}
	}
}
