/*
 * Keeps the local list of transcription accounts and, for the current user, a per-role view of
 * which accounts and voice worktypes each role is related to. Grind rebuilds that view from a
 * downloaded batch in four steps. It replaces the role relationships, adds accounts newly seen in
 * any role (fetching their settings through TransWrapper), drops accounts no longer listed in any
 * role, and then relinks every role table to the surviving account objects. Query methods read the
 * role tables to list accounts and worktypes or to decide interception. Start loads each account's
 * persisted data from a per-account subfolder, and Destroy saves it back.
 */
namespace IxneLia.SharedCodeCS.Entity.TransAccounts
{
	using System;
	using System.IO;
	using System.Xml.Serialization;
	using System.Collections;

	using IxneLia.SharedCode2;
	using IxneLia.SharedCodeCS.Entity.Voices;
	using IxneLia.SharedCodeCS.Entity.Downloads;
	using IxneLia.SharedCodeCS.WebService;
	using IxneLia.SharedCodeCS.Util;
	using IxneLia.SharedCodeCS;

	using IxneLia.WordController2;

    /// <summary>
    /// Runs under the Manager lifecycle: Initialize only logs, Start loads persisted account data,
    /// and Destroy saves it. The directory-based persistence is done by SaveToPersistence and
    /// LoadFromPersistence, which take the directory as an argument.
    /// </summary>
    public class TransAccountManager : Manager, IPersistableByDirectory
	{
		/// <summary>
		/// Holds SuperTransAccount objects with distinct names, which the AddTransAccount overloads
		/// enforce by throwing on a repeat. Lookups are linear scans using case-sensitive
		/// string.Equals on TransAccount.name.
		/// </summary>
		internal ArrayList transAccounts = new ArrayList();
		/// <summary>
		/// Filled lazily by the UserTemplateDirectory getter the first time it is read.
		/// </summary>
		string userTemplateDirectory = null;
		string persistenceDirectory = null;
		/// <summary>
		/// Starts empty and is replaced wholesale by CreateUserRelationships during each Grind, so
		/// references taken before a Grind point at the old object.
		/// </summary>
		internal SuperUserRelationships userRelationships = new SuperUserRelationships();
	
		public TransAccountManager()
		{
			// Builds a path such as <common app data>\IxneLia\<AppPathName>\Accounts; assigning it
			// through the property creates the folder.
			PersistenceDirectory =Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData),
				@"IxneLia\"+IxneLiaApplication.AppPathName+ @"\Accounts");
		}
	
		public string PersistenceDirectory
		{
			set
			{
				// Creates the folder, including any missing parents, before storing the value; an
				// invalid path throws here and leaves the previous value in place.
				Directory.CreateDirectory(value);
				persistenceDirectory = value;
			}
			get
			{
				return persistenceDirectory;
			}
		}
	
		string UserTemplateDirectory
		{
			get
			{
				// Recomputed only while the cached value is null or whitespace, so the folder
				// check and creation happen once per instance.
				if(userTemplateDirectory==null || userTemplateDirectory.Trim().Length == 0)
				{
					userTemplateDirectory = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData),
							                                 @"IxneLia\" + IxneLiaApplication.AppPathName + @"\");
	
					if(!FileUtil.FolderExists(userTemplateDirectory))
						Directory.CreateDirectory(userTemplateDirectory);
				}
	
				return userTemplateDirectory;	
			}
		}
	
		public SuperUserRelationships UserRelationships
		{
			get
			{
				return userRelationships;
			}
		}
	
		/// <summary>
		/// Returns the first account whose name matches exactly; a missing name throws
		/// ApplicationException, which AddMissingTransAccounts uses as its not-found test.
		/// </summary>
		public SuperTransAccount GetTransAccount(string accountName)
		{
			foreach (SuperTransAccount superTransAccount in transAccounts)
				if(superTransAccount.TransAccount.name.Equals(accountName))
					return superTransAccount;

			throw new ApplicationException("SuperTransAccount: " + accountName + " does not exist.");
		}
	
		/// <summary>
		/// Only the first Intercept entry matching the account, transcriptionist id and physician
		/// id decides the result. A threshold of 1 gives true and any other value gives false. When
		/// no entry matches, the result is true, e.g. an empty interception list gives true.
		/// </summary>
		public bool isFullInterception(string transAccount, string physicianId, string mt)
		{
			bool isFullInterception = true;

			foreach(Intercept intercept in userRelationships.InterceptionDetails.interceptionDetails)
			{
				if(intercept.transAccount == transAccount &&
					intercept.transcriptionist.id == mt &&
					intercept.dictating.id == physicianId)
				{
					if(intercept.interceptThreshold == 1)
						return true;
					else
					{
						isFullInterception = false;
						// Stops at the first matching entry, so later duplicates for the same
						// triple are never consulted.
						break;
					}
				}
			}
			
			return isFullInterception;
		}
	
		/// <summary>
		/// Merges the voice worktypes of six role tables, deduplicated by id, and returns them
		/// sorted. The tables are clinical, dictating physician, medical records manager,
		/// transcriptionist, QA reviewer and transcriptionist manager; the Trainee and QAManagement
		/// tables are not read. Entries with a null worktype or a null id are skipped.
		/// </summary>
		public VoiceWorktype[] GetVoiceWorktypes()
		{
			Hashtable tempHashTable = new Hashtable();
	
			ICollection vwlist;
			vwlist = userRelationships.Clinical.voiceWorktypes.Values;
			
			foreach (SuperVoiceWorktype vw in vwlist)
			{
                
				if (vw.VoiceWorktype!=null && vw.VoiceWorktype.id!=null)
				{
					// The first occurrence of an id wins, so a worktype present under clinical and
					// transcriptionist keeps the clinical instance.
					if(!tempHashTable.ContainsKey(vw.VoiceWorktype.id))
						tempHashTable.Add(vw.VoiceWorktype.id, vw.VoiceWorktype);
				}
				else
				{
					Log.logEvent("");
				}
			}
	
			vwlist = userRelationships.DictatingPhysician.voiceWorktypes.Values;
			
			foreach (SuperVoiceWorktype vw in vwlist)
			{
				if (vw.VoiceWorktype!=null && vw.VoiceWorktype.id!=null)
				{
					if(!tempHashTable.ContainsKey(vw.VoiceWorktype.id))
						tempHashTable.Add(vw.VoiceWorktype.id, vw.VoiceWorktype);
				}


			}
	
			vwlist = userRelationships.MedicalRecordsManager.voiceWorktypes.Values;
	
			foreach (SuperVoiceWorktype vw in vwlist)
			{
				if (vw.VoiceWorktype!=null && vw.VoiceWorktype.id!=null)
				{
					if(!tempHashTable.ContainsKey(vw.VoiceWorktype.id))
						tempHashTable.Add(vw.VoiceWorktype.id, vw.VoiceWorktype);
				}


			}
	
			vwlist = userRelationships.Transcriptionist.voiceWorktypes.Values; 
	
			foreach (SuperVoiceWorktype vw in vwlist)
			{
				if (vw.VoiceWorktype!=null && vw.VoiceWorktype.id!=null)
				{
					if(!tempHashTable.ContainsKey(vw.VoiceWorktype.id))
						tempHashTable.Add(vw.VoiceWorktype.id, vw.VoiceWorktype);
				}
			}
	
			vwlist = userRelationships.QAReviewer.voiceWorktypes.Values; 
	
			foreach (SuperVoiceWorktype vw in vwlist)
			{
				if (vw.VoiceWorktype!=null && vw.VoiceWorktype.id!=null)
				{
					if(!tempHashTable.ContainsKey(vw.VoiceWorktype.id))
						tempHashTable.Add(vw.VoiceWorktype.id, vw.VoiceWorktype);
				}
			}

			vwlist = userRelationships.TranscriptionistManager.voiceWorktypes.Values;
			
			foreach (SuperVoiceWorktype vw in vwlist)
			{
				if (vw.VoiceWorktype!=null && vw.VoiceWorktype.id!=null)
				{
					if(!tempHashTable.ContainsKey(vw.VoiceWorktype.id))
						tempHashTable.Add(vw.VoiceWorktype.id, vw.VoiceWorktype);
				}
			}
	
			// Hashtable enumeration order is unspecified, so the values are copied out here and
			// sorted below before being returned.
			VoiceWorktype[] availableVoiceWorktypes = new VoiceWorktype[tempHashTable.Count];
	
			vwlist = tempHashTable.Values;
			
			int i = 0;
			foreach (VoiceWorktype vw in vwlist)
			{
				availableVoiceWorktypes[i] = vw;
				i++;
			}
			
			// Each worktype is wrapped in a new SuperVoiceWorktype because
			// SuperVoiceWorktypeComparer orders wrappers, not bare VoiceWorktype objects.
			ArrayList superAvailableVoiceWorktypes = new ArrayList();
            			
			foreach(VoiceWorktype voiceWorvtype in availableVoiceWorktypes)
			{
				superAvailableVoiceWorktypes.Add(new SuperVoiceWorktype(voiceWorvtype));
			}
					
			superAvailableVoiceWorktypes.Sort(new SuperVoiceWorktypeComparer());

			ArrayList listOfVoiceWorktypes = new ArrayList();
			
			foreach(SuperVoiceWorktype voiceWorktype in superAvailableVoiceWorktypes)
			{
				listOfVoiceWorktypes.Add(voiceWorktype.VoiceWorktype);
			}
	
			// Produces a typed array; when no role has worktypes, the result is an empty array
			// rather than null.
			return (VoiceWorktype[])listOfVoiceWorktypes.ToArray(typeof(VoiceWorktype));
		}
	
		/// <summary>
		/// Builds a name-keyed list of SuperTransAccount objects for the chosen role and sorts it
		/// with SuperTransAccountComparer. Entries with a null account or a null name are skipped.
		/// A filter value with no case here yields an empty list.
		/// </summary>
		public KeyedList GetTransAccounts(RoleFilter roleFilter)
		{
			KeyedList accounts = new KeyedList();
	
			ICollection vw;
	
			switch(roleFilter)
			{
				case RoleFilter.Manager:
	
					// No Contains check is done here because the role table is a Hashtable keyed
					// by account name, so the names it yields are already distinct.
					vw = userRelationships.TranscriptionistManager.transAccounts.Values;
						
					foreach (SuperTransAccount ta in vw)
					{
						if (ta.TransAccount!=null && ta.TransAccount.name!=null)
							accounts.Add(ta.TransAccount.name, ta);
					}
					break;
	
				case RoleFilter.Transcriptionist:

					vw = userRelationships.Transcriptionist.transAccounts.Values;
						
					foreach (SuperTransAccount ta in vw)
					{
						if (ta.TransAccount!=null && ta.TransAccount.name!=null)
							accounts.Add(ta.TransAccount.name, ta);
					}
					break;
	
				// Manager accounts are added first, then transcriptionist accounts whose names are
				// not yet present. An account in both roles appears once, using the manager
				// table's entry.
				case RoleFilter.TranscriptionistAndManager:
					
					vw = userRelationships.TranscriptionistManager.transAccounts.Values;
						
					foreach (SuperTransAccount ta in vw)
					{
						if (ta.TransAccount!=null && ta.TransAccount.name!=null)
							accounts.Add(ta.TransAccount.name, ta);
					}

					vw = userRelationships.Transcriptionist.transAccounts.Values;
						
					foreach (SuperTransAccount ta in vw)
					{
						if (ta.TransAccount!=null && ta.TransAccount.name!=null)
						{
							if(!accounts.Contains(ta.TransAccount.name))
								accounts.Add(ta.TransAccount.name, ta);
						}

					}
					
					break;
	
				case RoleFilter.QAReviewer:
	
					vw = userRelationships.QAReviewer.transAccounts.Values;
						
					foreach (SuperTransAccount ta in vw)
					{
						if (ta.TransAccount!=null && ta.TransAccount.name!=null)
						{
							if(!accounts.Contains(ta.TransAccount.name))
								accounts.Add(ta.TransAccount.name, ta);
						}

					}
					break;
				
				case RoleFilter.Trainee:

					vw = userRelationships.Trainee.transAccounts.Values;
						
					foreach (SuperTransAccount ta in vw)
					{
						if (ta.TransAccount!=null && ta.TransAccount.name!=null)
						{
							if(!accounts.Contains(ta.TransAccount.name))
								accounts.Add(ta.TransAccount.name, ta);
						}
					}
					
					break;

				case RoleFilter.QAManagement :
					vw = userRelationships.QAManagement.transAccounts.Values;
						
					foreach (SuperTransAccount ta in vw)
					{
						if (ta.TransAccount!=null && ta.TransAccount.name!=null)
						{
							if(!accounts.Contains(ta.TransAccount.name))
								accounts.Add(ta.TransAccount.name, ta);
						}

					}
					break;

			}
	
			accounts.Sort( new SuperTransAccountComparer());
		
			return accounts;
		}
	
		/// <summary>
		/// Sends a single report-worktype search to TransWrapper for the names of the given
		/// accounts. It throws ApplicationException on a null or empty array, and a null element
		/// causes a NullReferenceException when its name is read.
		/// </summary>
		public ArrayList GetReportWorktypes(TransAccount[] transAccounts)
		{
			if(transAccounts == null || transAccounts.Length == 0)
				throw new ApplicationException("transAccounts cannot be null.");
	
			ArrayList results = new ArrayList();
	
			ReportWorktypeSearchCriteria criteria = new ReportWorktypeSearchCriteria();
			// The names are copied in input order, e.g. accounts named A and B give
			// criteria.transAccounts = {"A", "B"}.
			criteria.transAccounts = new string[transAccounts.Length];
			int i = 0;
			foreach (TransAccount account in transAccounts)
			{
				criteria.transAccounts[i] = account.name;
				i++;
			}
	
			results = TransWrapper.SearchReportWorktypes(criteria);

			return results;
		}
	

		/// <summary>
		/// Create Referring Account association for facilities.
		/// </summary>
		/// <param name="account">account info</param>
		/// <returns>AsynchRequestHandlerCreateReferringAccountAssociation with result</returns>
		public AsynchRequestHandlerCreateReferringAccountAssociation CreateReferringAccountAssociation(Account account, AccountRouting[] accountRouting)
		{
			// Only packages the inputs and this manager's TransWrapper; no service call is made
			// until the handler's DoCall runs.
			AsynchRequestHandlerCreateReferringAccountAssociation pResp = new AsynchRequestHandlerCreateReferringAccountAssociation();
			pResp.TransWrapper = this.TransWrapper;
			pResp.account = account;
			pResp.accountRouting = accountRouting;
			return pResp;
		}
		

		/// <summary>
		/// Create account.
		/// </summary>
		/// <param name="account">account</param>
		/// <returns>AsynchRequestHandlerCreateAccount with result</returns>
		public AsynchRequestHandlerCreateAccount CreateAccount(Account account)
		{
			// Same pattern: the returned handler makes the CreateAccount call when DoCall runs and
			// stores the created account in Result.
			AsynchRequestHandlerCreateAccount pResp = new AsynchRequestHandlerCreateAccount();
			pResp.TransWrapper = this.TransWrapper;
			pResp.account = account;
			return pResp;
		}
		

		/// <summary>
		/// Search Accounts.
		/// </summary>
		/// <param name="accountSearchCriteria">accountSearchCriteria</param>
		/// <returns>AsynchRequestHandlerSearchAccounts with result</returns>
		public AsynchRequestHandlerSearchAccounts SearchAccounts(AccountSearchCriteria accountSearchCriteria)
		{
			// The search itself runs in the handler's DoCall, which places the returned list in
			// Result.
			AsynchRequestHandlerSearchAccounts pResp = new AsynchRequestHandlerSearchAccounts();
			pResp.TransWrapper = this.TransWrapper;
			pResp.accountSearchCriteria = accountSearchCriteria;
			return pResp;
		}

		public AsynchRequestHandlerGetDictatingPhysicians  GetDictatingPhysicians(TransAccount[] transAccounts,bool includeDuplicates)
		{
			// Packages the account filter and the includeDuplicates flag together with
			// TransWrapper for the handler to use.
			AsynchRequestHandlerGetDictatingPhysicians pResp = new AsynchRequestHandlerGetDictatingPhysicians();
			pResp.TransWrapper = this.TransWrapper;
			pResp.transAccounts = transAccounts;
			pResp.includeDuplicates=includeDuplicates;
			return pResp;
		}
	
		public void RefreshTemplates()
		{
		}
	
		public void RefreshServerDictatingLists(TransAccount[] transAccountFilter)
		{
		}

		/// <summary>
		/// The order of these steps matters. CreateUserRelationships swaps in a fresh relationships
		/// object whose account tables Link later fills. Add and Prune bring the account list in
		/// line with the batch first, so that Link only ever points role tables at accounts that
		/// survived pruning.
		/// </summary>
		public void Grind(DownloadBatch downloadBatch)
		{
			Log.logEvent("Grinder:: Creating user relationships...");
				CreateUserRelationships(downloadBatch.UserRelationships);
			
			Log.logEvent("Grinder:: Adding missing trans accounts...");
				AddMissingTransAccounts(downloadBatch.UserRelationships);
			
			Log.logEvent("Grinder:: Pruning deleted trans accounts...");
				PruneDeletedTransAccounts(downloadBatch.UserRelationships);
			
			Log.logEvent("Grinder:: Linking user relationships to trans accounts...");
				LinkUserRelationshipsToTransAccounts(downloadBatch.UserRelationships);
		}
	
	
		internal void CreateUserRelationships(UserRelationships userRelationships)
		{	
			// The previous relationships object, including its account and worktype tables, is
			// dropped rather than merged.
			this.userRelationships = BuildSuperUserRelationships(userRelationships);		
		}
	
		internal void AddMissingTransAccounts(UserRelationships userRelationships)
		{
			// Each distinct name in the batch is checked against the local list. On a miss, the
			// account is added and its settings are fetched. If fetching throws, the exception
			// escapes this catch block and aborts Grind, with the account already added.
			KeyedList transAccounts = BuildDistinctTransAccountList(userRelationships);
	
			foreach(TransAccount transAccount in transAccounts)
			{
				try
				{
					SuperTransAccount superTransAccount = GetTransAccount(transAccount.name);
				}
				catch(ApplicationException)
				{
					AddTransAccount(transAccount);
					loadTransAccountsetting(transAccount);
				}
			}
		}
		/// <summary>
		/// Replaces the account's remoteList with a new KeyedList of setting name to settingValue
		/// from TransWrapper. The account must already be in the list, because GetTransAccount is
		/// called once per setting.
		/// </summary>
		private void loadTransAccountsetting(TransAccount transAccount)
		{
			ArrayList transAccountSettings = TransWrapper.getTransAccountSettings(transAccount.name);
			GetTransAccount(transAccount.name).Settings.remoteList = new KeyedList();
			foreach (TransAccountSetting transAccountSetting in transAccountSettings)
				GetTransAccount(transAccount.name).Settings.remoteList.Add(transAccountSetting.name, transAccountSetting.settingValue);
		}

		internal void PruneDeletedTransAccounts(UserRelationships userRelationships)
		{
			// Rebuilds the same distinct list as AddMissingTransAccounts, so a local account
			// survives only if its exact name appears in at least one downloaded role list.
			KeyedList transAccounts = BuildDistinctTransAccountList(userRelationships);
	
			// Names are collected first and removed afterwards, because removing from the
			// ArrayList while enumerating it would make the enumerator throw
			// InvalidOperationException.
			ArrayList transAccountsForRemoval = new ArrayList();
	
			//find accounts that need to be removed
			foreach(SuperTransAccount superTransAccount in this.transAccounts)
			{
				bool accountStillExists = false;
				
				foreach(TransAccount transAccount in transAccounts)
					if(superTransAccount.TransAccount.name.Equals(transAccount.name))
						accountStillExists = true;
				
				if(accountStillExists == false)
					transAccountsForRemoval.Add(superTransAccount.TransAccount.name);
			}
			//remove accounts whose account name is in the transAccountsForRemoval list
			foreach(string accountName in transAccountsForRemoval)
				RemoveTransAccount(accountName);
		}
	
		/// <summary>
		/// Empties every role's account table and then, for each role's downloaded accounts, stores
		/// the local SuperTransAccount with the same name under that name. Downloaded names with no
		/// local account are skipped silently. Each role has its own try block: if one role's list
		/// is null or a name repeats, the Hashtable Add throws, that role's remaining entries are
		/// lost, and the other roles still link.
		/// </summary>
		internal void LinkUserRelationshipsToTransAccounts(UserRelationships userRelationships)
		{
			ClearSuperUserRelationshipsSuperTransAccounts();

			Log.logEvent("Grinder:: Linking user relationships to trans accounts (clinical)...");
			try
			{
				foreach (TransAccount transAccount in userRelationships.clinicalUR.transAccounts)
				{
					// This inner loop walks the transAccounts field (the local account list), not
					// the downloaded relationships, so role tables share the same objects that
					// persistence and GetTransAccount use.
					foreach (SuperTransAccount superTransAccount in transAccounts)
						if (superTransAccount.TransAccount.name.Equals(transAccount.name))
							this.userRelationships.Clinical.transAccounts.Add(transAccount.name, superTransAccount);
				}
			}
			catch(Exception ex)
			{
				Log.logEvent(ex.ToString());
			}
			
			Log.logEvent("Grinder:: Linking user relationships to trans accounts (dictating)...");
			try
			{
				foreach (TransAccount transAccount in userRelationships.dictatingUR.transAccounts)
				{
					foreach (SuperTransAccount superTransAccount in transAccounts)
						if (superTransAccount.TransAccount.name.Equals(transAccount.name))
							this.userRelationships.DictatingPhysician.transAccounts.Add(transAccount.name, superTransAccount);
				}
			}
			catch(Exception ex)
			{
				Log.logEvent(ex.ToString());
			}
			
			Log.logEvent("Grinder:: Linking user relationships to trans accounts (medical records manager)...");
			try
			{
				foreach (TransAccount transAccount in userRelationships.medicalRecordManagerUR.transAccounts)
				{
					foreach (SuperTransAccount superTransAccount in transAccounts)
						if (superTransAccount.TransAccount.name.Equals(transAccount.name))
							this.userRelationships.MedicalRecordsManager.transAccounts.Add(transAccount.name, superTransAccount);
				}
			}
			catch(Exception ex)
			{
				Log.logEvent(ex.ToString());
			}
			
			Log.logEvent("Grinder:: Linking user relationships to trans accounts (MT)...");
				try
				{
					foreach (TransAccount transAccount in userRelationships.transcriptionistUR.transAccounts)
					{
						foreach (SuperTransAccount superTransAccount in transAccounts)
							if (superTransAccount.TransAccount.name.Equals(transAccount.name))
								this.userRelationships.Transcriptionist.transAccounts.Add(transAccount.name, superTransAccount);
					}
				}
				catch(Exception ex)
				{
					Log.logEvent(ex.ToString());
				}
			
			Log.logEvent("Grinder:: Linking user relationships to trans accounts (manager)...");
				try
				{
					foreach (TransAccount transAccount in userRelationships.transcriptionManagerUR.transAccounts)
					{
						foreach (SuperTransAccount superTransAccount in transAccounts)
							if (superTransAccount.TransAccount.name.Equals(transAccount.name))
								this.userRelationships.TranscriptionistManager.transAccounts.Add(transAccount.name, superTransAccount);
					}
				}
				catch(Exception ex)
				{
					Log.logEvent(ex.ToString());
				}
			
			Log.logEvent("Grinder:: Linking user relationships to trans accounts (qa reviewer)...");
				try
				{
					foreach (TransAccount transAccount in userRelationships.QAReviewerUR.transAccounts)
					{
						foreach (SuperTransAccount superTransAccount in transAccounts)
							if (superTransAccount.TransAccount.name.Equals(transAccount.name))
								this.userRelationships.QAReviewer.transAccounts.Add(transAccount.name, superTransAccount);
					}
				}
				catch(Exception ex)
				{
					Log.logEvent(ex.ToString());
				}
			
			Log.logEvent("Grinder:: Linking user relationships to trans accounts (trainee)...");
				try
				{
					foreach (TransAccount transAccount in userRelationships.traineeUR.transAccounts)
					{
						foreach (SuperTransAccount superTransAccount in transAccounts)
							if (superTransAccount.TransAccount.name.Equals(transAccount.name))
								this.userRelationships.Trainee.transAccounts.Add(transAccount.name, superTransAccount);
					}
				}
				catch(Exception ex)
				{
					Log.logEvent(ex.ToString());
				}

			Log.logEvent("Grinder:: Linking user relationships to trans accounts (QA Management)...");
				try
				{
					foreach (TransAccount transAccount in userRelationships.QAManagementUR.transAccounts)
					{
						foreach (SuperTransAccount superTransAccount in transAccounts)
							if (superTransAccount.TransAccount.name.Equals(transAccount.name))
								this.userRelationships.QAManagement.transAccounts.Add(transAccount.name, superTransAccount);
					}
				}
				catch(Exception ex)
				{
					Log.logEvent(ex.ToString());
				}
		}
	
		/// <summary>
		/// Only the eight account tables are replaced; the voice worktype tables and interception
		/// details built by BuildSuperUserRelationships are kept.
		/// </summary>
		internal void ClearSuperUserRelationshipsSuperTransAccounts()
		{
			userRelationships.Clinical.transAccounts = new Hashtable();
			userRelationships.DictatingPhysician.transAccounts = new Hashtable();
			userRelationships.MedicalRecordsManager.transAccounts = new Hashtable();
			userRelationships.Transcriptionist.transAccounts = new Hashtable();
			userRelationships.TranscriptionistManager.transAccounts = new Hashtable();
			userRelationships.QAReviewer.transAccounts = new Hashtable();
			userRelationships.Trainee.transAccounts = new Hashtable();
			userRelationships.QAManagement.transAccounts = new Hashtable();
		}
	
	
		/// <summary>
		/// Collects one TransAccount per name across the eight downloaded roles in this order:
		/// transcriptionist, manager, QA reviewer, trainee, clinical, dictating, medical records
		/// manager, QA management. The first object seen for a name is kept, so its interception
		/// and scoring flags are the ones AddTransAccount copies. A failing role, such as one with
		/// a null list, is logged and skipped.
		/// </summary>
		internal KeyedList BuildDistinctTransAccountList(UserRelationships userRelationships)
		{
			KeyedList list = new KeyedList();
	
			try
			{
				foreach (TransAccount ta in userRelationships.transcriptionistUR.transAccounts)
					if(list.Contains(ta.name) == false)
						list.Add(ta.name, ta);
			}
				catch(Exception ex)
				{
					Log.logEvent("Grinder Error:: While BuildDistinctTransAccountList userRelationships.transcriptionistUR " + ex.ToString());
				}
				
			try
			{
				foreach (TransAccount ta in userRelationships.transcriptionManagerUR.transAccounts)
					if(list.Contains(ta.name) == false)
						list.Add(ta.name, ta);
			}
			catch(Exception ex)
			{
				Log.logEvent(ex.ToString());
			}

			try
			{
				foreach (TransAccount ta in userRelationships.QAReviewerUR.transAccounts)
					if(list.Contains(ta.name) == false)
						list.Add(ta.name, ta);
			}
			catch(Exception ex)
			{
				Log.logEvent(ex.ToString());
			}

			try
			{
				foreach (TransAccount ta in userRelationships.traineeUR.transAccounts)
					if(list.Contains(ta.name) == false)
						list.Add(ta.name, ta);
			}
			catch(Exception ex)
			{
				Log.logEvent(ex.ToString());
			}

			try
			{
				foreach (TransAccount ta in userRelationships.clinicalUR.transAccounts)
					if(list.Contains(ta.name) == false)
						list.Add(ta.name, ta);
			}
			catch(Exception ex)
			{
				Log.logEvent(ex.ToString());
			}
 
			try
			{
				foreach (TransAccount ta in userRelationships.dictatingUR.transAccounts)
					if(list.Contains(ta.name) == false)
						list.Add(ta.name, ta);
			}
			catch(Exception ex)
			{
				Log.logEvent(ex.ToString());
			}
			
			try
			{
				foreach (TransAccount ta in userRelationships.medicalRecordManagerUR.transAccounts)
					if(list.Contains(ta.name) == false)
						list.Add(ta.name, ta);
			}
			catch(Exception ex)
			{
				Log.logEvent(ex.ToString());
			}

			try
			{
				foreach (TransAccount ta in userRelationships.QAManagementUR.transAccounts)
					if(list.Contains(ta.name) == false)
						list.Add(ta.name, ta);
			}
			catch(Exception ex)
			{
				Log.logEvent(ex.ToString());
			}


			return list;
		}
	
		/// <summary>
		/// Same exact-name scan as GetTransAccount, but it reports absence as false instead of
		/// throwing.
		/// </summary>
		internal bool TransAccountExists(string accountName)
		{
			foreach (SuperTransAccount superTransAccount in transAccounts)
				if(superTransAccount.TransAccount.name.Equals(accountName))
					return true;
	
			return false;
		}
	
		/// <exception cref="System.ApplicationException"
		/// > <paramref name="accountName"/> already exists.</exception>
		internal SuperTransAccount AddTransAccount(string accountName)
		{
			if(TransAccountExists(accountName))
				throw new ApplicationException("SuperTransAccount: " + accountName + " already exists.");
	
			// Each child collection gets a back-reference to the new account. The template folder
			// is derived from the persistence directory but not created here, e.g. name A1 gives
			// <PersistenceDirectory>\A1\Templates.
			SuperTransAccount newSuperTransAccount = new SuperTransAccount();
			newSuperTransAccount.TransAccount = new TransAccount();
			newSuperTransAccount.TransAccount.name = accountName;
			newSuperTransAccount.Templates.TransAccount = newSuperTransAccount;
			newSuperTransAccount.DictatingPhysicians.TransAccount = newSuperTransAccount;
			newSuperTransAccount.ReportWorktypes.TransAccount = newSuperTransAccount;
			newSuperTransAccount.Templates.TemplateDirectory = Path.Combine(persistenceDirectory, accountName + @"\Templates");

			transAccounts.Add(newSuperTransAccount);
	
			return newSuperTransAccount;
		}
	
		/// <exception cref="System.ApplicationException"
		/// > The name of <paramref name="account"/> already exists.</exception>
		internal SuperTransAccount AddTransAccount(TransAccount account)
		{
			// Copies only the name and the interception and scoring flags into a new TransAccount,
			// so the caller's object is not stored and its other fields are not carried over.
			if(TransAccountExists(account.name))
				throw new ApplicationException("SuperTransAccount: " + account.name + " already exists.");
	
			SuperTransAccount newSuperTransAccount = new SuperTransAccount();
			newSuperTransAccount.TransAccount = new TransAccount();
			newSuperTransAccount.TransAccount.name = account.name;
			newSuperTransAccount.TransAccount.isInterceptionEnabled = account.isInterceptionEnabled;
			newSuperTransAccount.TransAccount.isScoringEnabled	= account.isScoringEnabled;
			newSuperTransAccount.Templates.TransAccount = newSuperTransAccount;
			newSuperTransAccount.DictatingPhysicians.TransAccount = newSuperTransAccount;
			newSuperTransAccount.ReportWorktypes.TransAccount = newSuperTransAccount;
			newSuperTransAccount.Templates.TemplateDirectory = Path.Combine(persistenceDirectory, account.name + @"\Templates");

			transAccounts.Add(newSuperTransAccount);
	
			return newSuperTransAccount;
		}
	
		/// <exception cref="System.ApplicationException"
		/// > <paramref name="accountName"/> does not exist.</exception>
		internal SuperTransAccount RemoveTransAccount(string accountName)
		{
			// Returns right after Remove, so the enumerator is never advanced over the modified
			// list. Only the first match is removed, and a missing name throws
			// ApplicationException.
			foreach (SuperTransAccount superTransAccount in transAccounts)
			{
				if(superTransAccount.TransAccount.name.Equals(accountName))
				{
					transAccounts.Remove(superTransAccount);
					return superTransAccount;
				}
			}
	
			throw new ApplicationException("SuperTransAccount: " + accountName + " does not exist.");
		}
	
	
		/// <summary>
		/// Builds a new relationships object whose seven role worktype tables come from the
		/// downloaded lists, keyed by worktype id and wrapped in SuperVoiceWorktype. Any exception
		/// while adding, such as a null list, is logged, and only the rest of that role's list is
		/// skipped. QA management worktypes are not built here, and the account tables are filled
		/// later by LinkUserRelationshipsToTransAccounts.
		/// </summary>
		internal SuperUserRelationships BuildSuperUserRelationships(UserRelationships userRelationships)
		{
			SuperUserRelationships newSuperUserRelationships = new SuperUserRelationships();
			Log.logEvent("Grinder:: Building user relationships (clinical worktypes)...");
	
			try
			{
				foreach (VoiceWorktype voiceWorktype in userRelationships.clinicalUR.voiceWorktypes)
				newSuperUserRelationships.Clinical.voiceWorktypes.Add(voiceWorktype.id, 
					new SuperVoiceWorktype(voiceWorktype));
			}
			catch(Exception ex)
			{
				Log.logEvent("Grinder Error:: Building user relationships (clinical worktypes)..." + ex.ToString());
			}
	
			Log.logEvent("Grinder:: Building user relationships (dictating worktypes)...");
			
			try
			{
					foreach (VoiceWorktype voiceWorktype in userRelationships.dictatingUR.voiceWorktypes)
					newSuperUserRelationships.DictatingPhysician.voiceWorktypes.Add(voiceWorktype.id, 
						new SuperVoiceWorktype(voiceWorktype));
			}
			catch(Exception ex)
			{
				Log.logEvent(ex.ToString());
			}
			Log.logEvent("Grinder:: Building user relationships (MRM worktypes)...");
			
			try
			{
				foreach (VoiceWorktype voiceWorktype in userRelationships.medicalRecordManagerUR.voiceWorktypes)
					newSuperUserRelationships.MedicalRecordsManager.voiceWorktypes.Add(voiceWorktype.id, 
						new SuperVoiceWorktype(voiceWorktype));
			}
			catch(Exception ex)
			{
				Log.logEvent(ex.ToString());
			}
	
			Log.logEvent("Grinder:: Building user relationships (MT worktypes)...");
			
			try
			{
				foreach (VoiceWorktype voiceWorktype in userRelationships.transcriptionistUR.voiceWorktypes)
					newSuperUserRelationships.Transcriptionist.voiceWorktypes.Add(voiceWorktype.id, 
						new SuperVoiceWorktype(voiceWorktype));
			}
			catch(Exception ex)
			{
				Log.logEvent(ex.ToString());
			}
	
			Log.logEvent("Grinder:: Building user relationships (QA User worktypes)...");
			
			try
			{
				foreach (VoiceWorktype voiceWorktype in userRelationships.QAReviewerUR.voiceWorktypes)
					newSuperUserRelationships.QAReviewer.voiceWorktypes.Add(voiceWorktype.id, 
						new SuperVoiceWorktype(voiceWorktype));
			}
			catch(Exception ex)
			{
				Log.logEvent(ex.ToString());
			}
	
			Log.logEvent("Grinder:: Building user relationships (MT manager worktypes)...");
			
			try
			{
				foreach (VoiceWorktype voiceWorktype in userRelationships.transcriptionManagerUR.voiceWorktypes)
						newSuperUserRelationships.TranscriptionistManager.voiceWorktypes.Add(voiceWorktype.id, 
							new SuperVoiceWorktype(voiceWorktype));
			}
			catch(Exception ex)
			{
				Log.logEvent(ex.ToString());
			}
 

			Log.logEvent("Grinder:: Building user relationships (trainee worktypes)...");
			
			try
			{
				foreach (VoiceWorktype voiceWorktype in userRelationships.traineeUR.voiceWorktypes)
					newSuperUserRelationships.Trainee.voiceWorktypes.Add(voiceWorktype.id, 
						new SuperVoiceWorktype(voiceWorktype));
			}
			catch(Exception ex)
			{
				Log.logEvent(ex.ToString());
			}

			Log.logEvent("Grinder:: Building user relationships (Interception Details)...");
			
			try
			{
				// Intercept objects are added as they come from the batch, and isFullInterception
				// later searches this list.
				foreach (Intercept interceptDetails in userRelationships.interceptionDetails)
					newSuperUserRelationships.InterceptionDetails.interceptionDetails.Add(interceptDetails);
			}
			catch(Exception ex)
			{
				Log.logEvent(ex.ToString());
			}

			return newSuperUserRelationships;
		}
	
		override public void Initialize()
		{
			Log.logEvent("Initializing TransAccountMananger");
			base.Initialize();
		}
	
		/// <summary>
		/// Loads data only for accounts already in transAccounts; no accounts are created here, and
		/// each one reads from its own subfolder under PersistenceDirectory.
		/// </summary>
		override public void Start()
		{
			Log.logEvent("Starting TransAccountMananger");
			base.Start();
	
			LoadFromPersistence(PersistenceDirectory);
		}
	
		override public void Destroy()
		{
			Log.logEvent("Destroying TransAccountMananger");
			base.Destroy();

			// Runs after base.Destroy, writing every account in the current list to
			// PersistenceDirectory.
			SaveToPersistence(PersistenceDirectory);
		}
	
		public void SaveToPersistence(string directory)
		{
			Log.logEvent("Saving TransAccountMananger to persistence");
			// Each account writes to directory\<account name>; LoadFromPersistence reads back from
			// the same layout.
			foreach (SuperTransAccount superTransAccount in transAccounts)
				superTransAccount.SaveToPersistence(Path.Combine(directory, superTransAccount.TransAccount.name));
		}
	
		public void LoadFromPersistence(string directory)
		{
			Log.logEvent("Loading TransAccountMananger from persistence");
			foreach(SuperTransAccount superTransAccount in transAccounts)
				superTransAccount.LoadFromPersistence(Path.Combine(directory, superTransAccount.TransAccount.name));
		}
	}
	
	/// <summary>
	/// Create Referring Account association for facilities.
	/// </summary>
	public class AsynchRequestHandlerCreateReferringAccountAssociation : AsynchRequestHandler
	{
		/// <summary>
		/// account to be associated
		/// </summary>
		public Account account ;
		/// <summary>
		/// Routing entries sent together with the account in the association call.
		/// </summary>
		public AccountRouting[] accountRouting;
	
		public override void DoCall()
		{
			
			// Nothing is stored from this call, and any exception propagates to whatever runs
			// DoCall.
			transWrapper.CreateReferringAccountAssociation(account, accountRouting); 

		}
	}
	

	/// <summary>
	/// Create account.
	/// </summary>
	public class AsynchRequestHandlerCreateAccount : AsynchRequestHandler
	{
		/// <summary>
		/// account to be created
		/// </summary>
		public Account account ;
		/// <summary>
		/// Return value.
		/// </summary>
		public Account Result ;
	
		public override void DoCall()
		{
			// Result is assigned only after the call returns, so it stays null if the call throws.
			Result = transWrapper.CreateAccount(account); 

		}
	}
	

	/// <summary>
	/// Search Accounts.
	/// </summary>
	public class AsynchRequestHandlerSearchAccounts : AsynchRequestHandler
	{
		/// <summary>
		/// accountSearchCriteria for searching
		/// </summary>
		public AccountSearchCriteria accountSearchCriteria ;
		/// <summary>
		/// Return value.
		/// </summary>
		public ArrayList Result ;
	
		public override void DoCall()
		{
			// Result is replaced by the service's list and stays at its previous value if the call
			// throws.
			Result = transWrapper.SearchAccounts(accountSearchCriteria); 

		}
	}
}
