/*
 * Holds one account's dictating physician list, worktype list, template choices, settings object
 * and two submission flags, and reads and writes all but the settings object under a per-account
 * directory. LoadFromPersistence picks the source. If a marker file is present in the directory,
 * the TT2 layout is read. If it is absent and a TT1 work folder is found through the registry,
 * settings are imported from the TT1 layout, templates are copied over, and the marker is written
 * so later loads skip the import. SaveToPersistence writes only the TT2 layout: an ini named after
 * the account plus two caret-separated list files in a misc subfolder, in the field order the TT2
 * loaders read back. SuperTransAccountComparer orders accounts by name.
 */
using System;
using System.IO;

using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS.Entity.Physicians;
using IxneLia.SharedCodeCS.Entity.Reports;
using IxneLia.SharedCodeCS.Util;

namespace IxneLia.SharedCodeCS.Entity.TransAccounts
{	
	/// <summary>
	/// Summary description for SuperTransAccount.
	/// </summary>
	public class SuperTransAccount : IPersistableByDirectory
	{
		/// <summary>
		/// Created with the object so the loaders can clear and fill its local list without a null
		/// check; loads replace the list's contents, never this instance.
		/// </summary>
		private IxneLia.SharedCodeCS.Entity.Physicians.Physicians dictatingPhysicians = new IxneLia.SharedCodeCS.Entity.Physicians.Physicians();
		private TransAccountSettings transAccountSettings = new TransAccountSettings();
		private Templates templates = new Templates();
		private IxneLia.SharedCodeCS.Entity.Reports.ReportWorktypes reportWorktypes = new IxneLia.SharedCodeCS.Entity.Reports.ReportWorktypes();

		/// <summary>
		/// Only the existence of this file in the account directory is checked; its text is never
		/// read back.
		/// </summary>
		private const string MigratedFromTT1Filename = "MigratedFromTT1";
		
		/// <summary>
		/// Stored through bool.ToString as "True" or "False"; the TT2 loader compares against
		/// exactly "True".
		/// </summary>
		private bool alwaysSubmitAsIncomplete = false;

		private bool allowsQASubmissionsOnly = false;

		/// <summary>
		/// Must be assigned before ToString, LoadFromPersistence or SaveToPersistence, since each
		/// of them reads its name.
		/// </summary>
		public TransAccount TransAccount;

		public IxneLia.SharedCodeCS.Entity.Physicians.Physicians DictatingPhysicians
		{
			get { return dictatingPhysicians; }
		}

		public TransAccountSettings Settings
		{
			get { return transAccountSettings; }
		}

		public Templates Templates
		{
			get { return templates; }
		}

		public IxneLia.SharedCodeCS.Entity.Reports.ReportWorktypes ReportWorktypes
		{
			get { return reportWorktypes; }
		}

		public bool AlwaysSubmitAsIncomplete
		{
			get { return alwaysSubmitAsIncomplete; }
			set { alwaysSubmitAsIncomplete = value; }
		}

		public bool AllowsQASubmissionsOnly
		{
			get { return allowsQASubmissionsOnly; }
			set { allowsQASubmissionsOnly = value; }
		}
		
		public SuperTransAccount()
		{
		}

		public SuperTransAccount(TransAccount transAccount)
		{
			this.TransAccount = transAccount;			
		}

		public override string ToString()
		{
			return TransAccount.name;
		}

		/// <summary>
		/// If the chosen load throws, MarkAsAlreadyTriedToMigrate is not reached, so the next call
		/// makes the same decision again. The TT1 import only fills this object and copies
		/// templates; nothing is written in TT2 form until SaveToPersistence runs.
		/// </summary>
		public void LoadFromPersistence(string directory) 
		{			
			if (AlreadyTriedToMigrate(directory))
			{
				LoadFromTT2Directory(directory);
			}
			else
			{
				String tt1Directory = LocateTT1WorkDirectory();
				if (tt1Directory != null) // must be upgrading!
				{
					// The TT1 per-account folder is the work folder plus the account name, e.g.
					// work folder C:\tt1 and account Ward1 give C:\tt1\Ward1.
					LoadFromTT1Directory(
						 Path.Combine(tt1Directory, TransAccount.name)
						,directory
					);
				}
				else // this is probably a new install
				{
					LoadFromTT2Directory(directory);
				}
				// Written after either branch, so an install that had no TT1 folder is marked too
				// and never looks for one on later loads.
				MarkAsAlreadyTriedToMigrate(directory);				
			}
		}

		/// <summary>
		/// Looks in the directory for a "marker" file which denotes
		/// that the localSuperTransAccount is now in TT2 mode.
		/// </summary>
		internal Boolean AlreadyTriedToMigrate(string markerDirectory)
		{
			if (File.Exists(Path.Combine(markerDirectory,MigratedFromTT1Filename)))
				return true;
			return false;
		}

		/// <summary>
		/// Places a "marker" file into the directory.
		/// </summary>
		internal void MarkAsAlreadyTriedToMigrate(string markerDirectory)
		{			
			// The marker can be the first thing written for an account, e.g. on a fresh install,
			// so the directory may not exist yet.
			if (! Directory.Exists(markerDirectory)) 
				Directory.CreateDirectory(markerDirectory);
			
			String filename = Path.Combine(markerDirectory,MigratedFromTT1Filename);

			// An existing marker is left as it is, so its text keeps the time of the first
			// marking.
			if (! File.Exists(filename))
			{			
				StreamWriter writer = new StreamWriter(filename);
				writer.WriteLine("migrated on " + DateTime.Now.ToString());

				writer.Close();			
			}
		}

		/// <summary>
		/// Gets the TT1 work directory from the registry.
		/// First looks at the settings in the install directory's program.ini file,
		/// then fetches the workFolder value from it.
		/// Fetches the file from HKLM\SOFTWARE\IxneLia\TouchType\Installation\Directory
		/// If there is no TT1 install, returns null
		/// </summary>
		internal string LocateTT1WorkDirectory()
		{
			String installDir = RegistryUtil.GetValue(
				@"SOFTWARE\IxneLia\TouchType\Installation"
				,"Directory"
			);
			String tt1WorkDirectory = "";
			// Only an empty string counts as no install; any other value leads to reading
			// program.ini, and the result is whatever getIniParameter gives for General/workFolder
			// with null passed as its default.
			if (installDir == "") // no TT1 install exists
			{
				return null;
			}
			else
			{
				IniFile tt1InstallProgramDotIni = new IniFile(
					Path.Combine(installDir,"program.ini")
					);
				tt1WorkDirectory = tt1InstallProgramDotIni.getIniParameter("General","workFolder",null);
			}
			return tt1WorkDirectory;
		}

		/// <summary>
		/// Looks for the file prefWorkTypeList and restores its contents
		/// into the hashtable. TT1 version must be used
		/// </summary>
		internal void loadTT1WorktypeList(string filename)
		{
			// Clearing first makes the file the whole content of the local list instead of merging
			// it with entries already loaded.
			reportWorktypes.localReportWorktypes.Clear();
			using (StreamReader srMyFile = new StreamReader(filename))
			{
				while (srMyFile.Peek() >=0 )
				{
					String line = srMyFile.ReadLine();
					// Each TT1 line is wrapped in one leading and one trailing character, e.g.
					// "[ABC^Radiology]" becomes "ABC^Radiology", giving name ABC and description
					// Radiology.
					line = line.Substring(1,line.Length-2); // strip brackets
					StringTokenizer toker = new StringTokenizer(line,"^");
					ReportWorktype worktype = new ReportWorktype();
					worktype.name = toker.NextToken();
					worktype.description = toker.NextToken();
					// Keyed by worktype name.
					reportWorktypes.localReportWorktypes.Add(worktype.name,new SuperReportWorktype(worktype));
				}
			}
		}

		/// <summary>
		/// Looks for the local worktype list file and restores its contents
		/// into the hashtable. TT2 version must be used
		/// </summary>
		internal void loadTT2WorktypeList(string filename)
		{
			reportWorktypes.localReportWorktypes.Clear();
			using (StreamReader srMyFile = new StreamReader(filename))
			{
				while (srMyFile.Peek() >=0 )
				{
					String line = srMyFile.ReadLine();
					// TT2 lines carry no wrapping characters; fields are name then description,
					// the order saveWorktypeList writes them.
					StringTokenizer toker = new StringTokenizer(line,"^");
					ReportWorktype worktype = new ReportWorktype();
					worktype.name = toker.NextToken();
					worktype.description = toker.NextToken();
					reportWorktypes.localReportWorktypes.Add(worktype.name,new SuperReportWorktype(worktype));
				}
			}
		}

		/// <summary>
		/// Looks for the file prefDictatingPhysician and restores its contents
		/// into the hashtable. TT1 version must be used
		/// </summary>
		internal void loadTT1DictatingPhysicianList(string filename)
		{
			dictatingPhysicians.localPhysicians.Clear();
			using (StreamReader srMyFile = new StreamReader(filename))
			{
				while (srMyFile.Peek() >=0 )
				{
					String line = srMyFile.ReadLine();
					// Same stripping as the TT1 worktype list. TT1 lines hold only id, first name
					// and last name, so fax number, middle name and title are not set here.
					line = line.Substring(1,line.Length-2); // strip brackets
					StringTokenizer toker = new StringTokenizer(line,"^");
					Physician physician = new Physician();
					physician.id = toker.NextToken();
					physician.firstName = toker.NextToken();
					physician.lastName = toker.NextToken();
					// Keyed by physician id.
					dictatingPhysicians.localPhysicians.Add(physician.id,new SuperPhysician(physician));
				}
			}
		}

		/// <summary>
		/// Looks for the local dictating physician list file and restores its contents
		/// into the hashtable. TT2 version must be used
		/// </summary>
		internal void loadTT2DictatingPhysicianList(string filename)
		{
			dictatingPhysicians.localPhysicians.Clear();
			using (StreamReader srMyFile = new StreamReader(filename))
			{
				while (srMyFile.Peek() >=0 )
				{
					String line = srMyFile.ReadLine();
					StringTokenizer toker = new StringTokenizer(line,"^");
					Physician physician = new Physician();
					// Six fields in the exact order saveDictatingPhysicianList writes them;
					// changing the order on one side only breaks the round trip.
					physician.id = toker.NextToken();
					physician.firstName = toker.NextToken();
					physician.lastName = toker.NextToken();
					physician.faxNumber = toker.NextToken();
					physician.middleName = toker.NextToken();
					physician.title = toker.NextToken();
					dictatingPhysicians.localPhysicians.Add(physician.id,new SuperPhysician(physician));
				}
			}
		}


		internal void saveWorktypeList(string filename)
		{
			// StreamWriter replaces any existing file, so the file mirrors the in-memory list; an
			// empty list gives an empty file.
			using (StreamWriter srMyFile = new StreamWriter(filename))
			{
				String line = "";
				ReportWorktype worktype;
				foreach (SuperReportWorktype superWorktype in reportWorktypes.localReportWorktypes)
				{
					worktype = superWorktype.ReportWorktype;
					// Values must not contain '^', the separator the TT2 loader splits on.
					line = worktype.name + "^" + worktype.description;
					srMyFile.WriteLine(line);
				}
			}
		}

		internal void saveDictatingPhysicianList(string filename)
		{
			using (StreamWriter srMyFile = new StreamWriter(filename))
			{
				String line = "";
				Physician physician;
				foreach (SuperPhysician superPhysician in dictatingPhysicians.localPhysicians)
				{
					physician = superPhysician.Physician;
					// Field order must match loadTT2DictatingPhysicianList: id, first, last, fax,
					// middle, title.
					line = physician.id + "^"
						+ physician.firstName + "^"
						+ physician.lastName + "^"
						+ physician.faxNumber + "^"
						+ physician.middleName + "^"
						+ physician.title;							
					srMyFile.WriteLine(line);
				}
			}
		}

		/// <summary>
		/// Takes a tt1Dirctaory and a tt2Directory and migrates
		/// the settings into the tt2Directory.
		/// Also copies the templates, from the TT1 directory,
		/// into the touchType2 directory.
		/// </summary>
		internal void LoadFromTT1Directory(string tt1Directory, string tt2Directory)
		{
			String transName = this.TransAccount.name;
			// The account's TT1 ini sits one level above its TT1 folder: for C:\tt1\Ward1 the path
			// is C:\tt1\Ward1\..\Ward1.ini, i.e. C:\tt1\Ward1.ini.
			String iniFilename = Path.Combine(
					Path.Combine(tt1Directory,"..")
					, transName + ".ini"
				);
			IniFile tt1TransDotIni = new IniFile(iniFilename);
			
			// "1" selects the local list; any other value, including the "2" passed as default,
			// selects the remote list.
			String dictatingListLoc = tt1TransDotIni.getIniParameter("Configuration","DictatingListLoc","2");
			if (dictatingListLoc == "1") this.dictatingPhysicians.UseRemoteList = false;
			else this.dictatingPhysicians.UseRemoteList = true;

			String dictatingPhysLocalFile = Path.Combine(Path.Combine(tt1Directory,"misc"),"prefDictatingPhy.txt");
			// List files are loaded only when present; when absent, the in-memory list keeps what
			// it already held.
			if (File.Exists(dictatingPhysLocalFile))
				this.loadTT1DictatingPhysicianList(dictatingPhysLocalFile);

			String worktypeListLoc = tt1TransDotIni.getIniParameter("Configuration","WorktypeListLoc","2");
			if (worktypeListLoc == "1") this.reportWorktypes.UseRemoteList = false;
			else this.reportWorktypes.UseRemoteList = true;

			String workTypeLocalFile = Path.Combine(Path.Combine(tt1Directory,"misc"),"prefWorkType.txt");
			if (File.Exists(workTypeLocalFile))
				this.loadTT1WorktypeList(workTypeLocalFile);

			// Template names are taken as read; no TT1 default physician or default worktype is
			// imported.
			String defaultTemplate = tt1TransDotIni.getIniParameter("Configuration","DefaultTemplate");
			this.Templates.DefaultTemplateFilename = defaultTemplate;

			String lastTemplate = tt1TransDotIni.getIniParameter("Configuration","LastTemplate");
			this.Templates.LastUsedTemplateFilename = lastTemplate;

			String tt1TemplateDir = Path.Combine(tt1Directory,"templates");
			if (Directory.Exists(tt1TemplateDir))
			{
				String tt2TemplateDir = Path.Combine(tt2Directory, "templates");
				if (! Directory.Exists(tt2TemplateDir)) 
					Directory.CreateDirectory(tt2TemplateDir);
				
				// Every matching file is copied with overwrite, so a TT2 template with the same
				// name is replaced by the TT1 copy; subfolders are not copied.
				String[] templates = Directory.GetFiles(tt1TemplateDir,"*.dot");
				String tt2File = "";
				foreach(String tt1File in templates )
				{
					tt2File = Path.Combine(tt2TemplateDir, Path.GetFileName(tt1File));
					File.Copy(tt1File,tt2File,true);
				}
			}
		}
		
		/// <summary>
		/// Saves the settings to disk.
		/// TT2 settings file is
		/// $directory/&lt;transaccount&gt;.ini
		/// </summary>
		public void SaveToPersistence( String directory ) 
		{
			String transName = this.TransAccount.name;
			String iniFilename = Path.Combine(directory, transName + ".ini");
			IniFile tt2TransDotIni = new IniFile(iniFilename);

			String miscdir = Path.Combine(directory,"misc");
			// misc must exist before the two list files are written into it.
			if (! Directory.Exists(miscdir)) Directory.CreateDirectory(miscdir);


			// bool.ToString gives "True" or "False", the exact strings LoadFromTT2Directory
			// compares against.
			tt2TransDotIni.setIniParameter("Configuration", "DictatingUseRemoteList", dictatingPhysicians.UseRemoteList.ToString() );
			String defaultPhysicianId = "";
			String defaultPhysicianFirstName = "";
			String defaultPhysicianLastName = "";
			// With no default physician, empty strings are written for all three keys.
			if (dictatingPhysicians.DefaultDictatingPhysician != null)
			{
				defaultPhysicianId = dictatingPhysicians.DefaultDictatingPhysician.id;
				defaultPhysicianFirstName = dictatingPhysicians.DefaultDictatingPhysician.firstName;
				defaultPhysicianLastName = dictatingPhysicians.DefaultDictatingPhysician.lastName;
			}
			tt2TransDotIni.setIniParameter("Configuration", "DefaultPhysicianId", defaultPhysicianId );
			tt2TransDotIni.setIniParameter("Configuration", "DefaultPhysicianFirstName", defaultPhysicianFirstName );
			tt2TransDotIni.setIniParameter("Configuration", "DefaultPhysicianLastName", defaultPhysicianLastName );

			this.saveDictatingPhysicianList(Path.Combine(miscdir,"dictPhysLocalList.txt"));

			tt2TransDotIni.setIniParameter("Configuration", "WorktypeUseRemoteList", reportWorktypes.UseRemoteList.ToString() );
			String defaultTypeName = "";
			String defaultTypeDescription = "";
			if (reportWorktypes.DefaultWorktype != null)
			{
				defaultTypeName = reportWorktypes.DefaultWorktype.name;
				defaultTypeDescription = reportWorktypes.DefaultWorktype.description;
			}
			tt2TransDotIni.setIniParameter("Configuration", "DefaultWorktypeName", defaultTypeName );
			tt2TransDotIni.setIniParameter("Configuration", "DefaultWorktypeDesc", defaultTypeDescription );
			
			this.saveWorktypeList(Path.Combine(miscdir,"workTypeLocalList.txt"));

			tt2TransDotIni.setIniParameter("Configuration", "DefaultTemplate", this.Templates.DefaultTemplateFilename );

			tt2TransDotIni.setIniParameter("Configuration", "LastTemplate", this.Templates.LastUsedTemplateFilename );
			
			tt2TransDotIni.setIniParameter("Configuration", "AlwaysSubmitAsIncomplete", this.AlwaysSubmitAsIncomplete.ToString() );

			tt2TransDotIni.setIniParameter("Configuration", "AllowsQASubmissionsOnly", this.AllowsQASubmissionsOnly.ToString() );
		}
		
		internal void LoadFromTT2Directory(string directory) 
		{
			String transName = this.TransAccount.name;
			String iniFilename = Path.Combine(directory, transName + ".ini");
			IniFile tt2TransDotIni = new IniFile(iniFilename);

			String miscdir = Path.Combine(directory,"misc");
			if (! Directory.Exists(miscdir)) Directory.CreateDirectory(miscdir);


			// Only the exact text "False" selects the local list; anything else, including the
			// "True" default, selects remote.
			String dictatingUseRemoteList = tt2TransDotIni.getIniParameter("Configuration", "DictatingUseRemoteList","True");
			if (dictatingUseRemoteList == "False") this.dictatingPhysicians.UseRemoteList = false;
			else this.dictatingPhysicians.UseRemoteList = true;
			
			String defaultPhysicianId = tt2TransDotIni.getIniParameter("Configuration", "DefaultPhysicianId");
			String defaultPhysicianFirstName = tt2TransDotIni.getIniParameter("Configuration", "DefaultPhysicianFirstName");
			String defaultPhysicianLastName = tt2TransDotIni.getIniParameter("Configuration", "DefaultPhysicianLastName");
			// A new default Physician is built on every load, even from empty keys, so
			// DefaultDictatingPhysician is non-null afterwards; only id and names come from the
			// ini.
			dictatingPhysicians.DefaultDictatingPhysician = new Physician();
			dictatingPhysicians.DefaultDictatingPhysician.id = defaultPhysicianId;
			dictatingPhysicians.DefaultDictatingPhysician.firstName = defaultPhysicianFirstName;
			dictatingPhysicians.DefaultDictatingPhysician.lastName = defaultPhysicianLastName;

			String dictatingPhysLocalFile = Path.Combine(Path.Combine(directory,"misc"),"dictPhysLocalList.txt");
			if (File.Exists(dictatingPhysLocalFile))
				this.loadTT2DictatingPhysicianList(dictatingPhysLocalFile);


			String worktypeUseRemoteList = tt2TransDotIni.getIniParameter("Configuration", "WorktypeUseRemoteList","True");
			if (worktypeUseRemoteList == "False") this.reportWorktypes.UseRemoteList = false;
			else this.reportWorktypes.UseRemoteList = true;
			
			String defaultTypeName = tt2TransDotIni.getIniParameter("Configuration", "DefaultWorktypeName");
			String defaultTypeDescription = tt2TransDotIni.getIniParameter("Configuration", "DefaultWorktypeDesc");
			// Same as the physician default: a new worktype is always built, from name and
			// description only.
			reportWorktypes.DefaultWorktype = new ReportWorktype();
			reportWorktypes.DefaultWorktype.name = defaultTypeName;
			reportWorktypes.DefaultWorktype.description = defaultTypeDescription;
			
			String workTypeLocalFile = Path.Combine(Path.Combine(directory,"misc"),"workTypeLocalList.txt");
			if (File.Exists(workTypeLocalFile))
				this.loadTT2WorktypeList(workTypeLocalFile);

			String defaultTemplate = tt2TransDotIni.getIniParameter("Configuration", "DefaultTemplate");
			this.Templates.DefaultTemplateFilename = defaultTemplate;

			String lastTemplate = tt2TransDotIni.getIniParameter("Configuration", "LastTemplate");
			this.Templates.LastUsedTemplateFilename = lastTemplate;

			String boolText = tt2TransDotIni.getIniParameter("Configuration", "AlwaysSubmitAsIncomplete");
			// Exact, case-sensitive comparison matching what bool.ToString wrote.
			if ((boolText != null) &&(boolText.Equals("True")))
			{
				alwaysSubmitAsIncomplete = true;
			}

			boolText = tt2TransDotIni.getIniParameter("Configuration", "AllowsQASubmissionsOnly");
			// A null value or any text other than exactly "True" sets this flag to false.
			if ((boolText != null) &&(boolText.Equals("True")))
			{
				allowsQASubmissionsOnly = true;
			}
			else
			{
				allowsQASubmissionsOnly = false;
			}
		}		
	}

	
	/// <summary>
	/// Sorts SuperTransAccount objects by account name, ignoring case, in the direction given by
	/// SortDirection; both arguments must be SuperTransAccount or the casts throw.
	/// </summary>
	public class SuperTransAccountComparer : System.Collections.IComparer 
	{
		internal int PAD_COUNT = 100;
		public IxneLia.SharedCodeCS.Entity.Voices.SortCriteria.SortDirections SortDirection = IxneLia.SharedCodeCS.Entity.Voices.SortCriteria.SortDirections.Ascending;
		public int Compare(object x, object y)
		{
			int result = 0;
			String xKey;
			String yKey;

			SuperTransAccount ex = (SuperTransAccount) x;
			SuperTransAccount ey = (SuperTransAccount) y;
			
			// Names are right-padded with spaces to PAD_COUNT characters and longer names are kept
			// whole, so "Ward" is compared as "Ward" plus 96 spaces against "Ward1" plus 95.
			xKey = String.Concat(
				ex.TransAccount.name
				).PadRight(PAD_COUNT);
			yKey = String.Concat(
				ey.TransAccount.name
				).PadRight(PAD_COUNT);

			// Descending negates the ascending result; equal names give 0 in both directions.
			if (SortDirection == IxneLia.SharedCodeCS.Entity.Voices.SortCriteria.SortDirections.Ascending)
				result = new System.Collections.CaseInsensitiveComparer().Compare(xKey,yKey);
			else
				result = - new System.Collections.CaseInsensitiveComparer().Compare(xKey,yKey);
			
			return result;
		}
	}
}
