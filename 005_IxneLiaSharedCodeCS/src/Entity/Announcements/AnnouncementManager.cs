/*
 * Tracks the announcements delivered with each successful download and signals when any of them
 * are new. Grind replaces the held list with the batch's list. It raises NewAnnouncements if at
 * least one item's lastModifiedDate is at or after lastUpdated, then moves lastUpdated to the
 * current time. lastUpdated is the only state kept between runs: Initialize reads it from an ini
 * file and Destroy writes it back. Initialize must therefore run before the first Grind, or the
 * cutoff starts at DateTime's default value.
 */
using System;
using System.IO;
using System.Collections;
using System.Timers;
using IxneLia.SharedCodeCS;
using IxneLia.SharedCodeCS.Entity.Downloads;
using IxneLia.SharedCodeCS.Entity.Reports;
using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS.Util;

namespace IxneLia.SharedCodeCS.Entity.Announcements
{
	/// <summary>
	/// Event data that carries a count of new announcements; Grind in this file raises its event
	/// with EventArgs.Empty instead.
	/// </summary>
	public class AnnouncementEventArgs : EventArgs
	{

		private int numberOfNewAnnouncements;

        public int NumberOfNewAnnouncements
        {
            get { return numberOfNewAnnouncements; }
        }

        public AnnouncementEventArgs (int numberOfNewAnnouncements)
        {
            this.numberOfNewAnnouncements = numberOfNewAnnouncements;
        }
	}

	public class AnnouncementManager : Manager, IPersistableByFile
	{
		private string persistenceFilename = "";
		private ArrayList announcements = null;
		/// <summary>
		/// The cutoff for what counts as new. It is internal so tests can set it directly, for
		/// example to DateTime.MinValue so that every announcement counts.
		/// </summary>
		internal DateTime lastUpdated;

        public AnnouncementManager()
        {
            // This is the default ini location under the common application data folder; setting
            // PersistenceFilename before Initialize points loading and saving elsewhere.
            persistenceFilename = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), @"IxneLia\" + IxneLiaApplication.AppPathName + @"\Announcements.ini");
        }

		public DateTime LastUpdated
		{
			get {return lastUpdated;}
		}
		public string PersistenceFilename
		{
			get {return persistenceFilename;  }
			set { persistenceFilename = value; }
		}
		public ArrayList Announcements
		{
			get { return announcements; }
			set { announcements = value; }
		}

        #region Event Declarations

        public delegate void NewAnnouncementsEventHandler(object sender, EventArgs e);
        public event NewAnnouncementsEventHandler NewAnnouncements;

        protected virtual void OnNewAnnouncements(EventArgs e)
        {
            if (NewAnnouncements != null) NewAnnouncements(this, e);
        }

        #endregion Event Declarations
		#region Manager Functions

        public override void Initialize()
        {
            Log.logEvent("Initializing AnnouncementManager");
            // Restores lastUpdated before the base initialization runs.
            LoadFromPersistence(PersistenceFilename);
            base.Initialize();
        }


		public override void Start()
		{
			Log.logEvent("Starting AnnouncementManager");
			base.Start();
		}


        public override void Destroy()
        {
            Log.logEvent("Destroying AnnouncementManager");
            base.Destroy();
            // Saving happens after base.Destroy, so the value written is lastUpdated as the last
            // Grind left it.
            SaveToPersistence(PersistenceFilename);
        }

		#endregion

        /// <summary>
        /// Handles all activities when a successful download has occurred.
        /// </summary>
        public void Grind(DownloadBatch downloadBatch)
        {
            // The batch's list replaces the previous one outright; announcements are not merged
            // across downloads.
            announcements = downloadBatch.Announcements;
            // With lastUpdated at DateTime.MinValue and one announcement dated DateTime.MinValue,
            // MinValue >= MinValue holds, so the count is 1 and the event fires. A second Grind
            // with the same batch compares against the later lastUpdated and fires nothing.
            if (getNewAnnouncements(this.Announcements, this.LastUpdated).Count > 0)
            {
                OnNewAnnouncements(EventArgs.Empty);
            }
            // This is set only after the comparison, so the batch is judged against the previous
            // cutoff and not against the current time.
            lastUpdated = DateTime.Now;
        }

        #region Getters

        internal ArrayList getNewAnnouncements(ArrayList announcementList, DateTime minDate)
		{
			ArrayList retVal = new ArrayList();
			foreach(Announcement a in announcements)
			{
				// Filters the manager's announcements field with an inclusive comparison;
				// DateTime.Parse throws a FormatException on a date string it cannot read.
				if (DateTime.Parse(a.lastModifiedDate) >= minDate)
					retVal.Add(a);
			}
			return retVal;
        }

        #endregion

        #region IPersistable

        /// <summary>
        /// Writes the attributes to a persistent store.
        /// </summary>
		public void SaveToPersistence(string filename)
		{
			Log.logEvent("Saving AnnouncementManager to persistence");
			
			IniFile ini = new IniFile(filename);
			
			// Stored with DateTime.ToString in the current culture, which drops fractions of a
			// second, so a reloaded value can be up to a second earlier than the one in memory.
			ini.setIniParameter("AnnouncementManager", "DateLastUpdated", this.LastUpdated.ToString());
		}


        /// <summary>
        /// Reads the attributes from a persistent store.
        /// </summary>
		public void LoadFromPersistence(string filename)
		{
			Log.logEvent("Loading AnnouncementManager from persistence");
			
			IniFile ini = new IniFile(filename);
			// The third argument is the fallback text, now minus 24 hours, so on a first run
			// announcements modified within the last day count as new.
			this.lastUpdated = DateTime.Parse(ini.getIniParameter("AnnouncementManager", "DateLastUpdated", DateTime.Now.Subtract(new TimeSpan(24, 0, 0)).ToString()));
		}


        #endregion
	}
}
