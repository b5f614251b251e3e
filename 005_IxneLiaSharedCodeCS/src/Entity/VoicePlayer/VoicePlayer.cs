using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Microsoft.Win32;
using Microsoft.Win32.SafeHandles;
using System.Diagnostics;
using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.Entity.TransAccounts;

namespace IxneLia.SharedCodeCS.Entity.VoicePlayer
{
	/// <summary>
	/// Summary description for VoicePlayer.
	/// </summary>
	public class VoicePlayer
	{
		/// <summary>
		/// Null until set. Play treats null and empty alike as "no player configured".
		/// </summary>
		internal String playerFileName; // optional filename

        internal SuperTransAccount _superTransAccount; //optional super trans acct

        public string PlayerFileName
        {
            get { return playerFileName; }
        }

        public SuperTransAccount SuperTransAcount
        {
            get { return _superTransAccount; }
            set { _superTransAccount = value; }
        }

        public VoicePlayer() 
        {
        }

		/// <summary>
		/// Sets the playerFilename. Throws a VoicePlayerNotFoundException
		/// if playerFileName is not an empty string, yet that file
		/// does not exists.
		/// </summary>
		public void SetPlayerFilename(String playerFileName)
		{
		    // An empty string clears the player so that Play falls back to StartStop. Any other
		    // value must name an existing file.
		    if (playerFileName != "") // empty string is ok
		    {
		        if (!File.Exists(playerFileName)) 
		        {
					throw new VoicePlayerNotFoundException(
						 playerFileName
				    );
		        }			
		    }
			this.playerFileName = playerFileName;
		}
		

		/// <summary>
		/// This lets us use the best-configured 
		/// playback software if it exists.
		/// Start/Stop rules!
		/// Returns an empty string if StartStop is not installed
		/// </summary>
		internal String LocateStartStopPlayer()
		{
		    String startStopFilename = "";
			String path = RegistryUtil.GetValue(
				@"SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\StartStopV9.exe",
				"Path"
			);
			// An empty Path value means StartStop is not installed, and the empty result tells
			// Play there is nothing to fall back to.
			if (!path.Equals("")) startStopFilename = Path.Combine(path,"StartStopV9.exe");
			return startStopFilename;
		}
		
		/// <summary>
		/// This method launches the voice player, passing in the
		/// voice filename to be played.
		/// Throws VoiceFileNotFoundException if that voice file
		/// doesn't exist.
		/// </summary>
		public void Play(string voiceFileName)
		{
			// The player is resolved and checked before the voice file, so a missing player is
			// reported even when the voice file is also missing.
			if ((playerFileName == "") || (playerFileName == null)) // use StartStop if no filename is set
			{
				String startStopFilename = LocateStartStopPlayer();
				if (! startStopFilename.Equals("")) 
				{
					// Going through SetPlayerFilename stores the located player, so later calls
					// skip the registry lookup while it stays set.
					SetPlayerFilename(startStopFilename);	// look Ma! Dogfooding!	
				}
				else
				{
					throw new VoicePlayerNotConfigured(); // oops - user needs to pick something
				}
			}
			else // validate that player filename exists
			{
		        if (! File.Exists(playerFileName)) 
		        {
					throw new VoicePlayerNotFoundException(
						 playerFileName
					);
		        }	
			}

			if (! File.Exists(voiceFileName)) 
		    {
					throw new VoiceFileNotFoundException(
						voiceFileName
				    );
		    }			

			LaunchVoiceFile(voiceFileName);
		}

        private void LaunchVoiceFile(string voiceFileName)
        {
            // Express Scribe can only hold a limited number of voice files.
            // The .wav and .sollatra files in every NCH folder count towards the limit.
            if (playerFileName.ToLower().Contains("scribe.exe"))
            {
                // The cap is applied to each top-level folder under the roaming application data
                // whose name starts with NCH. Each one is counted separately, together with its
                // subfolders.
                var ncheaderslisting =
                    Directory.GetDirectories(
                        Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "NCH*",
                        SearchOption.TopDirectoryOnly);

                // Accounts listed under the transcriptionist-manager relationship are exempt from
                // the cap. _superTransAccount must be set before playing with this player, because
                // it is dereferenced here.
                if (!Managers.TransAccountManager.UserRelationships.TranscriptionistManager.TransAccounts.Contains(_superTransAccount.TransAccount.name))
                {
                    foreach (String ncheaderrec in ncheaderslisting)
                    {
                        if (Directory.Exists(ncheaderrec))
                        {
                            var scribeexts = new[] { ".wav" , ".sollatra"};
                            var existingfiles = GetFiles(ncheaderrec, scribeexts, SearchOption.AllDirectories).ToArray();

                            // a limit of 0 means no limit
                            int maxscribevoicefilecount = _superTransAccount.Settings.GetSetting(TransAccountSettings.VoicePlayerCurrentVoiceFileCountScribe, 0);
                            // With a limit of 20, a folder already holding 20 matching files
                            // refuses the new file, while 19 lets it through.
                            if ((maxscribevoicefilecount != 0) && (existingfiles.Length >= maxscribevoicefilecount))
                            {
                                MessageBox.Show("The voice file cannot be loaded. There is/are already " + maxscribevoicefilecount + " current voice files loaded in Express Scribe" + Environment.NewLine + "which is the limit. Please delete any unnecessary files from Express Scribe and try again.        ", "Error", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                                // Returning skips the launch. The user sees only the message and
                                // the caller gets no exception.
                                return;
                            }
                        }
                    }
                }
            }

            // The quotes keep a voice path that contains spaces as a single argument.
            Process.Start(playerFileName, "\"" + voiceFileName + "\"");
        }

        /// <summary>
        /// borrowed this method from http://stackoverflow.com/a/2910672/34520
        /// </summary>
        private static IEnumerable<string> GetFiles(string sourceFolder, string[] exts, SearchOption searchOption)
        {
            // The extension match ignores case, so .WAV and .Sollatra files count too.
            return Directory.GetFiles(sourceFolder, "*.*", searchOption)
                            .Where(s => exts.Contains(Path.GetExtension(s),
                                                      StringComparer.OrdinalIgnoreCase));
        }
	}
	public class VoiceFileNotFoundException : LoggedException
	{
		public VoiceFileNotFoundException(String voiceFilename) : base(voiceFilename)
		{
		}
	}
	public class VoicePlayerNotFoundException : LoggedException
	{
		public VoicePlayerNotFoundException(String playerFilename) : base(playerFilename)
		{
		}		
	}
	public class VoicePlayerNotConfigured : LoggedException
	{
		public VoicePlayerNotConfigured() : base()
		{
		}		
	}
}
