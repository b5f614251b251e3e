using System;
using System.IO;

using ICSharpCode.SharpZipLib.Zip;


namespace IxneLia.SharedCodeCS.Entity.Voices
{
	/// <summary>
	/// Provides methods to manage voice files locally.
	/// </summary>
	public class VoiceFiles 
	{
		/// <summary>
		/// Cached voice files older than one day are removed by default.
		/// </summary>
		public const int DefaultMaxAgeDays = 1;
		private WebService.TransWrapper transWrapper;
		internal SharedCode2.DirectoryCleaner expiredFilesRemover = new SharedCode2.DirectoryCleaner();
		private string voiceFileDirectory = null;

		/// <summary>
		/// Initializes a new instance of the <see cref="VoiceFiles"/> class.
		/// </summary>
		public VoiceFiles()
		{
			// The cleaner keeps its age setting as text, so MaxAgeDays converts in both
			// directions.
			expiredFilesRemover.MaxAgeDays = Convert.ToString(DefaultMaxAgeDays);
			// Files go under the user's local application data, in a folder named for the
			// application.
			VoiceFileDirectory = System.IO.Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData), "IxneLia\\" + Util.IxneLiaApplication.AppPathName + "\\VoiceFiles");
		}

		/// <summary>
		/// Gets or sets the max age in days.
		/// </summary>
		/// <value>The max age days.</value>
		public int MaxAgeDays { get { return Convert.ToInt32(expiredFilesRemover.MaxAgeDays); } set { expiredFilesRemover.MaxAgeDays = value.ToString();} }
		/// <summary>
		/// Gets the expired files remover.
		/// </summary>
		/// <value>The expired files remover.</value>
		public SharedCode2.DirectoryCleaner ExpiredFilesRemover { get { return expiredFilesRemover; } }
		/// <summary>
		/// Gets or sets the trans wrapper.
		/// </summary>
		/// <value>The trans wrapper.</value>
		public WebService.TransWrapper TransWrapper { get { return transWrapper; } set { transWrapper = value; } }
		/// <summary>
		/// Gets or sets the voice file directory.
		/// </summary>
		/// <value>The voice file directory.</value>
		public string VoiceFileDirectory
		{
			get
			{
				return voiceFileDirectory;
			}
			set
			{
				//make sure it's created so we can manage it, delete files, etc.
				Directory.CreateDirectory(value);
				voiceFileDirectory = value;
			}
		}

		/// <summary>
		/// Starts this instance.
		/// </summary>
		public void Start()
		{
			SharedCode2.Log.logEvent("Starting VoiceFiles");
			// The directory is handed to the cleaner only at Start, so changing VoiceFileDirectory
			// later does not move cleaning.
			expiredFilesRemover.Directory = VoiceFileDirectory;
			expiredFilesRemover.start();
		}

		/// <summary>
		/// Stops this instance.
		/// </summary>
		public void Stop()
		{
			SharedCode2.Log.logEvent("Stopping VoiceFiles");
			expiredFilesRemover.stop();
		}

		/// <summary>
		/// Prefetches the voice file.
		/// </summary>
		/// <param name="voiceId">The voice id.</param>
		public void PrefetchVoiceFile(int voiceId)
		{

		}

		/// <summary>
		/// Determines whether [is voice file local] [the specified voice id].
		/// </summary>
		/// <param name="voiceId">The voice id.</param>
		/// <returns>
		/// 	<c>true</c> if [is voice file local] [the specified voice id]; otherwise, <c>false</c>.
		/// </returns>
		public bool IsVoiceFileLocal(string voiceId)
		{
			return (GetFilename(voiceId) != null);
		}

		/// <summary>
		/// Gets the local filename.
		/// </summary>
		/// <param name="voiceId">The voice id.</param>
		/// <returns>null if no voicefile with the given Id is found locally or the absolute filaname of the file</returns>
		internal string GetFilename(string voiceId)
		{
			// Scans the whole directory on every call; the first file whose name without extension
			// equals the voice id wins, whatever its extension.
			string[] fileList = Directory.GetFiles(VoiceFileDirectory);
			string result = null;
			
			foreach(string item in fileList)
			{
				if(voiceId == System.IO.Path.GetFileNameWithoutExtension(item))
				{
					result = item;
					break;
				}
			}
			
			return result;
		}

		/// <summary>
		/// Only sets up a fetch handler with this cache and the wrapper; it does not start
		/// downloading.
		/// </summary>
		public AsynchRequestHandlerFetchVoicefiles Fetch(string voiceId)
		{
			AsynchRequestHandlerFetchVoicefiles ctrl = new AsynchRequestHandlerFetchVoicefiles();
			ctrl.TransWrapper = TransWrapper;
			ctrl.voiceFiles = this;
			ctrl.voiceId=voiceId;
			return ctrl;
		}
	}
}
