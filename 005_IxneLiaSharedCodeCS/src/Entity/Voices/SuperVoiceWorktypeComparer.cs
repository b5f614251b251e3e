/*
 * Orders SuperVoiceWorktype objects by trans account and then description, comparing the combined
 * text case-insensitively and negating the result for descending order.
 */
using System.Collections;

namespace IxneLia.SharedCodeCS.Entity.Voices
{
	/// <summary>
	/// A comparer class for SuperVoiceWorktype
	/// </summary>
	public class SuperVoiceWorktypeComparer:IComparer
	{
		internal int PAD_COUNT = 100;

		public SortCriteria.SortDirections		SortDirection=SortCriteria.SortDirections.Ascending;
		
		public int Compare(object x, object y)
		{
			int result=0;
			string keyX, keyY;

			SuperVoiceWorktype vwtX = (SuperVoiceWorktype) x;
			SuperVoiceWorktype vwtY = (SuperVoiceWorktype) y;

			// The key is the account text directly followed by the description, right-padded with
			// spaces to 100 characters.
			keyX = (vwtX.voiceWorktype.transAccount + vwtX.voiceWorktype.description).PadRight(PAD_COUNT);
			keyY = (vwtY.voiceWorktype.transAccount + vwtY.voiceWorktype.description).PadRight(PAD_COUNT);
		
			if(this.SortDirection == SortCriteria.SortDirections.Ascending)
				result = new System.Collections.CaseInsensitiveComparer().Compare(keyX, keyY);
			else
				result = -new System.Collections.CaseInsensitiveComparer().Compare(keyX, keyY);
	
			return result;
		}
	}
}
