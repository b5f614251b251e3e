/*
 * Orders SuperVoice objects by building one string key per voice from up to three chosen sort
 * fields, then comparing the two keys case-insensitively and negating the result for descending
 * order. addToKeys appends each field's segment to the shared keyX and keyY fields, and Compare
 * resets them before every comparison, so the fields count in the order SortField1, SortField2,
 * SortField3.
 */
using System;
using System.Collections;

namespace IxneLia.SharedCodeCS.Entity.Voices
{
	/// <summary>
	/// A comparer class for SuperVoice
	/// </summary>
	public class SuperVoiceComparer:IComparer
	{
		public SortCriteria.SortDirections 	SortDirection = SortCriteria.SortDirections.Ascending;
		public SortCriteria.SortFields		SortField1 = SortCriteria.SortFields.None;
		public SortCriteria.SortFields		SortField2 = SortCriteria.SortFields.None;
		public SortCriteria.SortFields		SortField3 = SortCriteria.SortFields.None;
		internal string keyX = "";
		internal string keyY = "";
		
		/// <summary>
		/// Width each key segment is padded to. Numeric-looking values are left-padded with '0' so
		/// that string order matches numeric order: "9" and "10" become ...09 and ...10. Text
		/// values are right-padded with spaces so that the next field's segment starts at the same
		/// position.
		/// </summary>
		internal int 						PAD_COUNT = 100;

		internal void addToKeys (SuperVoice sv1, SuperVoice sv2, SortCriteria.SortFields sortField)
		{
			switch(sortField)
			{
				case SortCriteria.SortFields.CreationDate:
					keyX += sv1.VoiceId.PadLeft(PAD_COUNT, '0');
					keyY += sv2.VoiceId.PadLeft(PAD_COUNT, '0');
					break;
				case SortCriteria.SortFields.DictatingName:
					keyX += ((sv1.voice.dictatingPhysician == null ? "" : sv1.voice.dictatingPhysician.lastName + " " + sv1.voice.dictatingPhysician.firstName).PadRight(PAD_COUNT));
					keyY += ((sv2.voice.dictatingPhysician == null ? "" : sv2.voice.dictatingPhysician.lastName + " " + sv2.voice.dictatingPhysician.firstName).PadRight(PAD_COUNT));
					break;
				case SortCriteria.SortFields.Duration:
					keyX += (sv1.voice.duration.PadLeft(PAD_COUNT, '0'));
					keyY += (sv2.voice.duration.PadLeft(PAD_COUNT, '0'));
					break;
				case SortCriteria.SortFields.PatientMrn:
					keyX += (sv1.voice.mrn.PadLeft(PAD_COUNT, '0'));
					keyY += (sv2.voice.mrn.PadLeft(PAD_COUNT, '0'));
					break;
				// High priority sorts first in both directions. Descending pads the raw values,
				// and "1" comes first once the result is negated. Ascending maps "1" to "0" and
				// anything else to "1", appended as a single unpadded character.
				case SortCriteria.SortFields.Priority:
					if (SortDirection == SortCriteria.SortDirections.Descending)
					{
						keyX += (sv1.voice.priority.PadLeft(PAD_COUNT, '0'));
						keyY += (sv2.voice.priority.PadLeft(PAD_COUNT, '0'));
					}
					else{
						string x = sv1.voice.priority;
						if (x=="1") x="0"; else x="1";
						string y = sv2.voice.priority;
						if (y=="1") y="0"; else y="1";
						keyX += (x);
						keyY += (y);
					}
					break;
				case SortCriteria.SortFields.Rule:
					keyX += (Convert.ToString(sv1.RuleIndex).PadLeft(PAD_COUNT, '0'));
					keyY += (Convert.ToString(sv2.RuleIndex).PadLeft(PAD_COUNT, '0'));
					break;
				case SortCriteria.SortFields.Threshold:
					keyX += System.Convert.ToString(sv1.GetRelativeAge()).PadLeft(PAD_COUNT, '0');
					keyY += System.Convert.ToString(sv2.GetRelativeAge()).PadLeft(PAD_COUNT, '0');
					break;
				case SortCriteria.SortFields.TransAccount:
					keyX += (sv1.voice.transAccount.PadRight(PAD_COUNT));
					keyY += (sv2.voice.transAccount.PadRight(PAD_COUNT));
					break;
				case SortCriteria.SortFields.WorktypeId:
					keyX += (sv1.voice.worktype.id.PadLeft(PAD_COUNT, '0'));
					keyY += (sv2.voice.worktype.id.PadLeft(PAD_COUNT, '0'));
					break;
				// None adds nothing. If SortField1 is None and no other field is set, both keys
				// stay empty and every pair compares equal.
				case SortCriteria.SortFields.None:
					break;
				default:                
					throw new Exception("Unsupported SortField: " + SortField1);
			}



		}

		public int Compare(object x, object y)
		{
			int result=0;
			keyX = "";
			keyY = "";
			
			SuperVoice v1 = (SuperVoice) x;
			SuperVoice v2 = (SuperVoice) y;

			addToKeys(v1, v2, SortField1);
			// Later fields are appended after the earlier segments, so they act only as
			// tie-breakers.
			if (SortField2 != SortCriteria.SortFields.None) addToKeys(v1, v2, SortField2);
			if (SortField3 != SortCriteria.SortFields.None) addToKeys(v1, v2, SortField3);

			if(this.SortDirection == SortCriteria.SortDirections.Ascending)
				result = new System.Collections.CaseInsensitiveComparer().Compare(keyX, keyY);
			else
				result = -new System.Collections.CaseInsensitiveComparer().Compare(keyX, keyY);
	
			return result;
		}
	}
}
