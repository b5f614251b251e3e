namespace IxneLia.SharedCodeCS.Entity.Voices
{
	/// <summary>
	/// A wrapper class for VoiceWorktype
	/// <para>API Documentation can be found in DataDictionary.doc published along with WebService</para>
	/// </summary>
	public class SuperVoiceWorktype
	{
		/// <summary>
		/// May be null when built with the one-argument constructor; ToString handles that case but
		/// CloneVoiceWorktype does not.
		/// </summary>
		internal VoiceWorktype voiceWorktype;

		public SuperVoiceWorktype()
		{
			voiceWorktype = new VoiceWorktype();
		}

		public SuperVoiceWorktype(VoiceWorktype voiceWorktype)
		{
			this.voiceWorktype = voiceWorktype;
		}

		/// <summary>
		/// Provides string representation of SuperVoiceWorktype
		/// </summary>
		/// <returns>string</returns>
		public override string ToString()
		{
			string result = "";			
			if(voiceWorktype != null)
			{
				// Shows account, description and id, e.g. "ACC - Discharge (12)".
				result = this.VoiceWorktype.transAccount+" - " + this.VoiceWorktype.description + " ("+this.VoiceWorktype.id+")";
			}
			else
			{
				result = base.ToString();
			}
			return result;
		}

	    /// <summary>
	    /// Clone this VoiceWorktype
	    /// </summary>
		/// <returns>clone</returns>
		public VoiceWorktype CloneVoiceWorktype()
		{
			return (VoiceWorktype) IxneLia.SharedCodeCS.Util.EntityUtil.CloneEntity(this.VoiceWorktype);
		}

		/// <summary>
		/// Gets the proper VoiceWorktype
		/// </summary>
		/// <value>The voice worktype.</value>
		public VoiceWorktype VoiceWorktype
		{
			get {return voiceWorktype;}
		}

	}
}
