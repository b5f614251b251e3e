namespace IxneLia.SharedCodeCS.Entity.Voices
{
	/// <summary>
	/// A wrapper class for Transcriptionist
	/// <para>API Documentation can be found in DataDictionary.doc published along with WebService</para>
	/// </summary>
	public class SuperTranscriptionist
	{
		/// <summary>
		/// The wrapped web-service entity; ToString, the comparer and cloning all read its lastName
		/// and firstName directly.
		/// </summary>
		private Transcriptionist transcriptionist;

		public SuperTranscriptionist()
		{
			transcriptionist = new Transcriptionist();
		}

		public SuperTranscriptionist(Transcriptionist transcriptionist)
		{
			this.transcriptionist = transcriptionist;
		}

		/// <summary>
		/// Gets the proper transcriptionist
		/// </summary>
		public Transcriptionist Transcriptionist{ get{return transcriptionist;}}

		/// <summary>
		/// Provides string representation of SuperTranscriptionist
		/// </summary>
		/// <returns>string</returns>
		public override string ToString()
		{
			string result = "";
			// Both names empty means no transcriptionist is assigned, so a placeholder is shown
			// instead of a lone comma.
			if(transcriptionist.lastName == "" && transcriptionist.firstName == "")
			{
				result = "<Unassigned>";		
			}
			else
			{
				result = transcriptionist.lastName + ", " + transcriptionist.firstName;
			}
			return result;
		}

	    /// <summary>
	    /// Clone this Transcriptionist
	    /// </summary>
		/// <returns>clone</returns>
		public Transcriptionist CloneTranscriptionist()
		{
			return (Transcriptionist) Util.EntityUtil.CloneEntity(this.Transcriptionist);
		}
	}

	/// <summary>
	/// A comparer class for SuperTranscriptionist
	/// </summary>
	public class SuperTranscriptionistComparer : System.Collections.IComparer
	{
		/// <summary>
		/// Names are right-padded with spaces to this width so keys compare as fixed-width text.
		/// </summary>
		internal int PAD_COUNT = 100;

		public SortCriteria.SortDirections SortDirection=SortCriteria.SortDirections.Ascending;
		
		public int Compare(object x, object y)
		{
			int result=0;
			string keyX, keyY;

			SuperTranscriptionist stransX = (SuperTranscriptionist) x;
			SuperTranscriptionist stransY = (SuperTranscriptionist) y;

			// Key is "last first", so sorting is by last name, then first name, ignoring case.
			keyX = (stransX.Transcriptionist.lastName + " " + stransX.Transcriptionist.firstName).PadRight(PAD_COUNT);
			keyY = (stransY.Transcriptionist.lastName + " " + stransY.Transcriptionist.firstName).PadRight(PAD_COUNT);
		
			if(this.SortDirection == SortCriteria.SortDirections.Ascending)
				result = new System.Collections.CaseInsensitiveComparer().Compare(keyX, keyY);
			else
				result = -new System.Collections.CaseInsensitiveComparer().Compare(keyX, keyY);
	
			return result;
		}
	}
}
