/*
 * Builds two mock DownloadBatch objects from CSV files in the TouchType2 test data folder so that
 * derived fixtures can feed downloads to their managers. SetUp runs before each test and rebuilds
 * both batches, so every test starts from unmodified objects. The primary batch reads the base
 * files. The update batch reads the files named for voices with last-modified dates, new-worktype
 * voices, revoked voices, updated rejected reports and updated worktypes. Each reader opens one
 * file and splits every line on a single or a double comma. It maps fields by position into the
 * web service types and collects them in a KeyedList or Hashtable. Short lines surface as
 * IndexOutOfRangeException and bad numbers as conversion exceptions.
 */
using System;
using System.IO;
using System.Collections;
using System.Text.RegularExpressions;
using NUnit.Framework;
using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS.WebService;
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.Entity.Downloads;

namespace IxneLia.SharedCodeCS.Entity.Downloads.Tests
{
	[TestFixture]
	public class MockDownloadBatchTest : IxneLiaTest
	{
		/// <summary>
		/// Both batches are replaced on every SetUp, so a test may change them without affecting
		/// other tests.
		/// </summary>
		private DownloadBatch primaryMockDownloadBatch;
		private DownloadBatch updateMockDownloadBatch;

		internal DownloadBatch PrimaryMockDownloadBatch
		{
			get { return primaryMockDownloadBatch; }
		}

		internal DownloadBatch UpdateMockDownloadBatch
		{
			get { return updateMockDownloadBatch; }
		}


		private KeyedList getLastModVoices()
		{
			return readVoiceFile("testVoicesWithLastModDate.csv");			
		}
		
		/// <summary>
		/// Parses one voice per line into SuperVoice wrappers keyed by voiceId. Fields are
		/// positional: 0 to 6 are voice attributes, and 7 and 12 are flags. Fields 13 to 15 hold
		/// the physician, 16 to 18 the transcriptionist, 19 the status, 21 to 24 the worktype, 25
		/// the account and 26 the note count; field 20 is not read. A line with fewer than 27
		/// fields throws IndexOutOfRangeException.
		/// </summary>
		private KeyedList readVoiceFile(string fileName)
		{
			String testDataDir = "";
			String currentline = "";
			// Splits on every comma with no quoting, so a value containing a comma shifts all
			// later fields.
			Regex rex = new Regex(",");
            KeyedList preMockModifiedVoice = new KeyedList();

            testDataDir = Path.Combine(base.TestDataDirectory, "TouchType2");

			string inputFile = Path.Combine(testDataDir, fileName);

			StreamReader reader = new StreamReader(inputFile);

            while ((currentline = reader.ReadLine()) != null)
			{

				String[] fields = rex.Split(currentline);
				bool archived = false;
				bool incompleted = false;

                Voice voice = new Voice();
				voice.voiceId=fields[0];
				voice.creationDate=fields[1];
				voice.startDate=fields[2];
				voice.endDate=fields[3];
				voice.priority=fields[4];
				voice.mrn=fields[5];
				voice.duration=fields[6];
                // Only the exact text 1 sets the flag; 0, true or an empty field leave it false.
                if(fields[7].Equals("1"))
                {
                    archived = true;
                }
				voice.archived=archived;
				voice.extJobId=fields[8];
				voice.lastRevokedDate=fields[9];
				voice.extCreationDate=fields[10];
				voice.lastModifiedDate=fields[11];
				if(fields[12].Equals("1"))
				{
					incompleted = true;
				}
				voice.incompleted = incompleted;
                voice.dictatingPhysician = new Physician();
				voice.dictatingPhysician.id = fields[13];
				voice.dictatingPhysician.firstName = fields[14];
				voice.dictatingPhysician.lastName = fields[15];
				voice.transcriptionist = new Transcriptionist();
				voice.transcriptionist.id = fields[16];
				voice.transcriptionist.firstName = fields[17];
				voice.transcriptionist.lastName = fields[18];
				// Convert.ToInt16 throws on non-numeric text and on values outside -32768 to
				// 32767; the note count below likewise needs a valid Int32.
				voice.status=Convert.ToInt16(fields[19]);
				voice.worktype = new VoiceWorktype();
                voice.worktype.id = fields[21];
                voice.worktype.description = fields[22];
                voice.worktype.thresholdWatch = fields[23];
                voice.worktype.thresholdWarning = fields[24];
				voice.transAccount = fields[25];
                voice.noteCount = Convert.ToInt32(fields[26]);
                IxneLia.SharedCodeCS.Entity.Voices.SuperVoice spVoice = new IxneLia.SharedCodeCS.Entity.Voices.SuperVoice(voice);
                preMockModifiedVoice.Add((object)spVoice.Voice.voiceId, (object)spVoice);
			}
            reader.Close();
            return preMockModifiedVoice;
		}

		/// <summary>
		/// Parses rejected reports, 17 comma-separated fields per line, into SuperReport wrappers.
		/// Fields 4 to 7 fill the patient, 9 to 11 the dictating physician and 12 to 14 the
		/// transcriptionist. The key is the account and the report id joined with no separator, so
		/// account ACC with id 42 gives ACC42.
		/// </summary>
		private KeyedList readRejectedReportFile(string fileName)
		{
			String testDataDir = "";
			String currentline = "";
            Regex rex = new Regex(",");
            KeyedList rejReps = new KeyedList();

			testDataDir = Path.Combine(base.TestDataDirectory, "TouchType2");

            string inputFile = Path.Combine(testDataDir, fileName);

            StreamReader reader = new StreamReader(inputFile);

            while ((currentline = reader.ReadLine()) != null)
			{
				String[] fields = rex.Split(currentline);
                Report report = new Report();
                report.patient = new Patient();
                report.dictating = new Physician();
                report.transcriptionist = new Transcriptionist();
                report.globalTelsarixTransId = fields[0];
                report.transId = fields[1];
                report.id = fields[2];
                report.lastModifiedDate = fields[3];
                report.patient.firstName = fields[4];
                report.patient.lastName = fields[5];
                report.patient.mrn = fields[6];
                report.patient.telsarixGlobalPatientId = fields[7];
                report.transAccount = fields[8];
                report.dictating.id = fields[9];
                report.dictating.firstName = fields[10];
                report.dictating.lastName = fields[11];
                report.transcriptionist.id = fields[12];
                report.transcriptionist.firstName = fields[13];
                report.transcriptionist.lastName = fields[14];
                report.lastNoteDate = fields[15];
                report.globalTelsarixReportId = fields[16];
                IxneLia.SharedCodeCS.Entity.Reports.SuperReport spReport = new IxneLia.SharedCodeCS.Entity.Reports.SuperReport(report);
                rejReps.Add((object)(spReport.Report.transAccount + spReport.Report.id), (object)spReport);
            }
            reader.Close();
            return rejReps;
        }

		/// <summary>
		/// Assembles the five user relationships. Both passes read the same clinical, medical
		/// record and dictating account file and the same transcriptionist and manager account
		/// files. Only the transcriptionist and manager worktype files differ, switching to the
		/// Update variants when firstPass is false. The other three roles get empty worktype arrays
		/// rather than null.
		/// </summary>
		private UserRelationships getUserRelationships(bool firstPass)
		{
			// The relationship objects must exist before the helpers below write arrays into them.
			UserRelationships ur = new UserRelationships();
			ur.clinicalUR = new UserRelationship();
			ur.dictatingUR = new UserRelationship();
			ur.medicalRecordManagerUR = new UserRelationship();
			ur.transcriptionistUR = new UserRelationship();
			ur.transcriptionManagerUR = new UserRelationship();

			if(firstPass)
			{
				// The helper fills transAccounts on this same ur object and returns it.
				ur = getClinicalMRDictatingTransAccounts(ur, "userRelationshipClinicalMRDictatingTransAccount.csv");
				ur.transcriptionistUR.voiceWorktypes = getVoiceWorktypesFromFile("userRelationshipTranscriptionistVoiceWorktypes.csv");
				ur.transcriptionManagerUR.voiceWorktypes = getVoiceWorktypesFromFile("userRelationshipTransManagerVoiceWorktypes.csv");
				ur.transcriptionistUR.transAccounts = getTransAccountsFromFile("userRelationshipsTranscriptionistTransAccounts.csv");
				ur.transcriptionManagerUR.transAccounts = getTransAccountsFromFile("userRelationshipsTransManagerTransAccounts.csv");
				ur.clinicalUR.voiceWorktypes = new VoiceWorktype[0];
				ur.dictatingUR.voiceWorktypes = new VoiceWorktype[0];
				ur.medicalRecordManagerUR.voiceWorktypes = new VoiceWorktype[0];
			}
			else
			{
				ur = getClinicalMRDictatingTransAccounts(ur, "userRelationshipClinicalMRDictatingTransAccount.csv");
				ur.transcriptionistUR.voiceWorktypes = getVoiceWorktypesFromFile("userRelationshipUpdateTranscriptionistVoiceWorktypes.csv");
				ur.transcriptionManagerUR.voiceWorktypes = getVoiceWorktypesFromFile("userRelationshipUpdateTransManagerVoiceWorktypes.csv");
				ur.transcriptionistUR.transAccounts = getTransAccountsFromFile("userRelationshipsTranscriptionistTransAccounts.csv");
				ur.transcriptionManagerUR.transAccounts = getTransAccountsFromFile("userRelationshipsTransManagerTransAccounts.csv");
				ur.clinicalUR.voiceWorktypes = new VoiceWorktype[0];
				ur.dictatingUR.voiceWorktypes = new VoiceWorktype[0];
				ur.medicalRecordManagerUR.voiceWorktypes = new VoiceWorktype[0];
			}
			
			return ur;
		}

        /// <summary>
        /// Reads worktypes from a file whose fields are separated by a double comma; field 0, the
        /// text before the first separator, is ignored. Entries are keyed by id in a Hashtable, so
        /// a repeated id throws ArgumentException, and the returned array follows hash order rather
        /// than file order.
        /// </summary>
        private VoiceWorktype[] getVoiceWorktypesFromFile(string fileName)
		{
			String testDataDir = "";
			String currentline = "";
			// A single comma is not a separator here: a,,b,,c splits into a, b and c, while a,b
			// stays one field.
			Regex rex = new Regex(",,");
			Hashtable ht = new Hashtable();
			testDataDir = Path.Combine(base.TestDataDirectory, "TouchType2");

			string inputFile = Path.Combine(testDataDir, fileName);

			StreamReader reader = new StreamReader(inputFile);

			while ((currentline = reader.ReadLine()) != null)
			{
				String[] fields = rex.Split(currentline);
				VoiceWorktype vwt = new VoiceWorktype();
				vwt.id=fields[1];
				vwt.description=fields[2];
				vwt.thresholdWatch=fields[3];
				vwt.thresholdWarning=fields[4];
				ht.Add(vwt.id, vwt);
			}

			reader.Close();

			// The array is sized to the table's count, so duplicates rejected above never leave
			// empty slots.
			VoiceWorktype[] vwts = new VoiceWorktype[ht.Count];
			int i =0;

			foreach(VoiceWorktype vwt in ht.Values)
			{
				vwts[i] = vwt;
				i++;
			}
			return vwts;
		}


		/// <summary>
		/// Reads one account file and sorts each line by the role code in field 6 into the
		/// clinical, dictating or medical record manager table. Codes that match none of the three
		/// are dropped. Within one role a repeated account name throws ArgumentException. Each
		/// table then becomes the transAccounts array of the matching relationship on ur, which is
		/// changed in place and returned.
		/// </summary>
		private UserRelationships getClinicalMRDictatingTransAccounts(UserRelationships ur, string fileName)
		{
			String testDataDir = "";
			String currentline = "";
			Regex rex = new Regex(",,");
			Hashtable cht = new Hashtable();
			Hashtable mrht = new Hashtable();
			Hashtable dtht = new Hashtable();
			testDataDir = Path.Combine(base.TestDataDirectory, "TouchType2");

			string inputFile = Path.Combine(testDataDir, fileName);

			StreamReader reader = new StreamReader(inputFile);

			while ((currentline = reader.ReadLine()) != null)
			{
				String[] fields = rex.Split(currentline);
				TransAccount ta = new TransAccount();
				ta.owningOrganization = new Organization();
				ta.name=fields[1];
				ta.description=fields[2];
				ta.owningOrganization.id=fields[3];
				ta.owningOrganization.description=fields[4];
				ta.owningOrganization.name=fields[5];
				// Convert.ToInt32 throws a FormatException if field 6 is not a number.
				switch(Convert.ToInt32(fields[6]))
				{
					case (int)RoleFilter.Clinical:
						cht.Add(ta.name, ta);
						break;
					case (int)RoleFilter.Dictating:
						dtht.Add(ta.name, ta);
						break;
					case (int)RoleFilter.MedicalRecordManager:
						mrht.Add(ta.name, ta);
						break;
				}
			}

			reader.Close();

			// An empty table still yields an empty array, not null, for that relationship.
			ur.clinicalUR.transAccounts = new TransAccount[cht.Count];
			int i =0;

			foreach(TransAccount ta in cht.Values)
			{
				ur.clinicalUR.transAccounts[i] = ta;
				i++;
			}

			ur.dictatingUR.transAccounts = new TransAccount[dtht.Count];
			i =0;

			foreach(TransAccount ta in dtht.Values)
			{
				ur.dictatingUR.transAccounts[i] = ta;
				i++;
			}

			ur.medicalRecordManagerUR.transAccounts = new TransAccount[mrht.Count];
			i =0;

			foreach(TransAccount ta in mrht.Values)
			{
				ur.medicalRecordManagerUR.transAccounts[i] = ta;
				i++;
			}
			return ur;
		}

		/// <summary>
		/// Uses the same double-comma layout as the worktype reader, without a role column.
		/// Accounts are keyed by name, so a duplicate name throws ArgumentException and the result
		/// is in hash order.
		/// </summary>
		private TransAccount[] getTransAccountsFromFile(string fileName)
		{
			String testDataDir = "";
			String currentline = "";
			Regex rex = new Regex(",,");
			Hashtable ht = new Hashtable();
			testDataDir = Path.Combine(base.TestDataDirectory, "TouchType2");
			string inputFile = Path.Combine(testDataDir, fileName);

			StreamReader reader = new StreamReader(inputFile);

			while ((currentline = reader.ReadLine()) != null)
			{
				String[] fields = rex.Split(currentline);
				TransAccount ta = new TransAccount();
				ta.owningOrganization = new Organization();
				ta.name=fields[1];
				ta.description=fields[2];
				ta.owningOrganization.id=fields[3];
				ta.owningOrganization.description=fields[4];
				ta.owningOrganization.name=fields[5];
				ht.Add(ta.name, ta);
			}

			reader.Close();

			TransAccount[] tas = new TransAccount[ht.Count];
			int i =0;

			foreach(TransAccount ta in ht.Values)
			{
				tas[i] = ta;
				i++;
			}
			return tas;
		}

		/// <summary>
		/// Reads dictating physician and worktype pairs from a comma-separated file. Each rule
		/// object is its own key, so whether two equal lines collapse depends on PreferredRule's
		/// Equals and GetHashCode. The array again follows hash order.
		/// </summary>
		private PreferredRule[] getPreferredRulesFromFile(string fileName)
		{
			String testDataDir = "";
			String currentline = "";
			Regex rex = new Regex(",");
			Hashtable ht = new Hashtable();
			testDataDir = Path.Combine(base.TestDataDirectory, "TouchType2");

			string inputFile = Path.Combine(testDataDir, fileName);

			StreamReader reader = new StreamReader(inputFile);

			while ((currentline = reader.ReadLine()) != null)
			{
				String[] fields = rex.Split(currentline);
				PreferredRule pr = new PreferredRule();
				pr.dictatingPhysician=fields[0];
				pr.voiceWorktype=fields[1];
				ht.Add(pr, pr);
			}


			PreferredRule[] prs = new PreferredRule[ht.Count];
			int i =0;

			foreach(PreferredRule pr in ht.Values)
			{
				prs[i] = pr;
				i++;
			}
			return prs;
		}

		/// <summary>
		/// Builds a one-item announcement list. The primary item is dated DateTime.MinValue, which
		/// Grind treats as new only when the cutoff is also MinValue. The update item carries the
		/// current time, so it counts as new against any cutoff at least a second older.
		/// </summary>
		private ArrayList getAnnoucements(bool primaryDownloadBatch)
		{
			ArrayList announcements = new ArrayList();
			announcements.Add(new Announcement());
			if(primaryDownloadBatch)
				((Announcement)announcements[0]).lastModifiedDate = DateTime.MinValue.ToString();
			else
				((Announcement)announcements[0]).lastModifiedDate = DateTime.Now.ToString();
			return announcements;
		}
		
		/// <summary>
		/// Virtual so derived fixtures can extend it; an override must call base.SetUp to get the
		/// batches, as AnnouncementManagerTest does.
		/// </summary>
		[SetUp]
		public virtual void SetUp()
		{
			// Selects the first-pass worktype files for the primary batch; it is set to false
			// before the update batch is built.
			bool firstPass = true;
			primaryMockDownloadBatch = new DownloadBatch();
			primaryMockDownloadBatch.modifiedVoices = readVoiceFile("testVoices.csv");
			primaryMockDownloadBatch.preferredRules = getPreferredRulesFromFile("preferredRules.csv");
			primaryMockDownloadBatch.rejectedReports = readRejectedReportFile("rejectedReports.csv");
			primaryMockDownloadBatch.userRelationships =getUserRelationships(firstPass);
			// The primary batch gets empty collections rather than null for the parts it does not
			// fill.
			primaryMockDownloadBatch.revokedVoiceWorktypes = new VoiceWorktype[0];
			primaryMockDownloadBatch.newWorktypesVoices = new KeyedList();
			primaryMockDownloadBatch.revokedVoices = new KeyedList();
			primaryMockDownloadBatch.announcements = getAnnoucements(true);
			
			
			
			
			
			firstPass = false;
			updateMockDownloadBatch = new DownloadBatch();
			updateMockDownloadBatch.modifiedVoices = readVoiceFile("testVoicesWithLastModDate.csv");
			updateMockDownloadBatch.preferredRules = getPreferredRulesFromFile("preferredRules.csv");
			updateMockDownloadBatch.rejectedReports = readRejectedReportFile("updatedRejectedReports.csv");
			updateMockDownloadBatch.userRelationships =getUserRelationships(firstPass);
			updateMockDownloadBatch.revokedVoiceWorktypes = new VoiceWorktype[0];
			updateMockDownloadBatch.newWorktypesVoices = readVoiceFile("testVoicesNewWorktypeAddtitions.csv");
			updateMockDownloadBatch.revokedVoices = readVoiceFile("testVoicesRevoked.csv");
			updateMockDownloadBatch.announcements = getAnnoucements(false);

            Managers.userId = 2319;
		}
	}
}
