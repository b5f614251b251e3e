using System;
using IxneLia.SharedCodeCS.Entity.Reports;

namespace IxneLia.SharedCodeCS.Entity.Voices
{
	/// <summary>
	/// Summary description for SuperVoiceEventArgs.
	/// </summary>
	public class SuperVoiceEventArgs : System.EventArgs
	{
		/// <summary>
		/// The report that was added to or removed from the voice.
		/// </summary>
		private SuperReport superReport;

		/// <summary>
		/// Initializes a new instance of the <see cref="SuperVoiceEventArgs"/> class.
		/// </summary>
		/// <param name="superReport">The super report.</param>
		public SuperVoiceEventArgs(SuperReport superReport)
		{
			SuperReport = superReport;
		}

		/// <summary>
		/// Gets or sets the super report.
		/// </summary>
		/// <value>The super report.</value>
		public SuperReport SuperReport
		{
			get {return superReport;}
			set {superReport = value;}
		}
	}
}
