using IxneLia.SharedCodeCS.Util;

namespace IxneLia.SharedCodeCS.Entity.Voices
{
	/// <summary>
	/// Summary description for DynamicVoiceViews.
	/// </summary>
	public class DynamicVoiceViews : DynamicViews
	{
		/// <summary>
		/// Register a dynamic view and populate it from
		/// the view used to populate it.
		/// </summary>
		public void RegisterDynamicView(VoiceView viewToPopulate, VoiceView viewUsedToPoplulate)
		{
			// The view is registered before it is filled, so it is already known to the registry
			// while being populated.
			RegisterDynamicView(viewToPopulate);
			VoiceViewBuilder vvb = new VoiceViewBuilder();
			vvb.PopulateView(viewUsedToPoplulate, viewToPopulate);
		}
	}
}
