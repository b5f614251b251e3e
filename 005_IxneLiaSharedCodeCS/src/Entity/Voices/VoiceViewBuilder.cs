using System;
using System.Collections;

using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS.Util;



namespace IxneLia.SharedCodeCS.Entity.Voices
{
	/// <summary>
	/// Builds one view per working list from the same set of voices, then merges freshly built
	/// views into the views already on screen so that rows keep their identity and raise row
	/// events.
	/// </summary>
	public class VoiceViewBuilder
	{

		internal VoiceSelectedView selectedView = null;
		internal VoiceReservedView reservedView = null;
		internal VoicePreferredView preferredView = null;
		internal VoicePoolView poolView = null;
		internal VoiceDictationManagementView dictationManagementView = null;
		internal DynamicViews dynamicViews = null;
		internal VoiceQAView qaView = null;
		internal VoiceAllView allView = null;

		public VoiceSelectedView SelectedView
		{
			get { return selectedView; }
			set { selectedView = value; }
		}

		public VoiceReservedView ReservedView
		{
			get { return reservedView; }
			set { reservedView = value; }
		}


		public VoicePreferredView PreferredView
		{
			get { return preferredView; }
			set { preferredView = value; }
		}



		public VoicePoolView PoolView
		{
			get { return poolView; }
			set{ poolView = value; }
		}



		public VoiceDictationManagementView DictationManagementView
		{
			get { return dictationManagementView; }
			set { dictationManagementView = value; }
		}



		public DynamicViews DynamicViews
		{
			get { return dynamicViews; }
			set { dynamicViews = value; }
		}


		public VoiceQAView QaView
		{
			get { return qaView; }
			set { qaView = value; }
		}


		public VoiceAllView AllView
		{
			get{ return allView; }
			set{ allView = value; }
		}

		/// <summary>
		///  Builds the base temporary views
		/// </summary>
		/// <param name="voices">The model containing the definitive list of Voices</param>
		/// <param name="oldDynamicViews">The ArrayList containing the previous selected views</param>
		internal void BuildTempViews(KeyedList voices, ArrayList oldDynamicViews, int userId, PreferredRule[] rules, KeyedList accountsManage, Hashtable worktypesTranscribe)
		{
			// Order matters: the preferred view must be filled before the pool view is built,
			// because the pool filter uses it as its exclusion list.
			BuildSelectedView(voices, userId);
			BuildReservedView(voices, userId);
			BuildPreferredView(voices, rules, userId, worktypesTranscribe);
			BuildPoolView(voices, worktypesTranscribe, PreferredView);
			BuildDictationManagementView(voices, accountsManage);
			BuildDynamicViews(voices, oldDynamicViews);
			BuildQAView(voices, accountsManage);
			BuildAllView(voices);
		}


		/// <summary>
		/// Builds the selected Tempview
		/// </summary>
		/// <param name="voices">The model containing the definitive list of Voices</param>
		/// <param name="userId">The user id.</param>
		internal void BuildSelectedView(KeyedList voices, int userId)
		{
			selectedView = new VoiceSelectedView(userId);
			PopulateView(voices, selectedView);
		}


		/// <summary>
		/// Builds the reserved View
		/// </summary>
		/// <param name="voices">The model containing the list of Voices</param>
		/// <param name="userId">The user id.</param>
		internal void BuildReservedView(KeyedList voices, int userId)
		{
			reservedView = new VoiceReservedView(userId);
			PopulateView(voices, reservedView);
		}


		/// <summary>
		/// Builds the prefered view.(phase 1)
		/// </summary>
		/// <param name="voices">The model containing the definitive list of Voices</param>
		/// <param name="rules">An array containing all preferedRule for a specific user</param>
		/// <param name="worktypesTranscribe"> a HashtTable containing all WTs that the current user is able to transcribe</param>
		internal void BuildPreferredView(KeyedList voices, PreferredRule[] rules, int userId, Hashtable worktypesTranscribe)
		{	
			preferredView = new VoicePreferredView();

			// Each rule gets its own temporary view, and the list keeps the rule order, so the
			// list index is the rule's priority.
			ArrayList preferredTempViews = CreatePreferredRuleViews(  rules, worktypesTranscribe);

			PopulateRuleViews (voices, preferredTempViews);
			
		}

		/// <summary>
		///Builds the pool view(phase2)
		/// </summary>
		/// <param name="voices">The model containing the definitive list of Voices</param>
		/// <param name="PreferredView">The PreferedView previously built(PH1)</param>
		/// <param name="worktypesTranscribe"> An Hashtable containing all worktypes who user is able to transcribe</param>
		internal void BuildPoolView(KeyedList voices, Hashtable worktypesTranscribe, VoicePreferredView PreferredView)
		{
			// The pool view is given the preferred view, so a voice already claimed by a rule
			// never also appears in the pool.
			poolView = new VoicePoolView(worktypesTranscribe, PreferredView);
			PopulateView(voices, poolView);
		}

		

		internal void BuildDictationManagementView(KeyedList voices, KeyedList managedAccounts)
		{
			dictationManagementView = new VoiceDictationManagementView(managedAccounts);

			PopulateView(voices, dictationManagementView);
		}

		/// <summary>
		///  Builds the dynamic views based on the previously selected dynamic views
		/// </summary>
		/// <param name="voices">The model containing the definitive list of Voices</param>
		/// <param name="oldDynamicViews">empty for a first call or contains a collection of wantged views</param>
		internal void BuildDynamicViews(KeyedList voices, ArrayList oldDynamicViews)
		{
			dynamicViews = new DynamicViews();
			
			// create new views similar to oldDynamicViews
			foreach(VoiceView oldTempView in oldDynamicViews)
			{
				// The filter is cloned so the rebuilt view does not share filter lists with the
				// view it replaces.
				VoiceViewFilter filter = (VoiceViewFilter) oldTempView.Filter.Clone();
				VoiceView theView = new VoiceView(filter);

				PopulateView(voices, theView);

				// Views are added in the same order as oldDynamicViews, and DeltaViews pairs
				// dynamic views by this index.
				dynamicViews.Views.Add(theView);
			}
		}


		internal void BuildQAView(KeyedList voices, KeyedList accountsManage)
		{
			qaView = new VoiceQAView(accountsManage);
			PopulateView(voices, qaView);
		}


		internal void BuildAllView(KeyedList voices)
		{
			allView = new VoiceAllView();
			PopulateView(voices, allView);
		}



		/// <summary>
		/// Add items to the voiceView depending on the filterrequirements
		/// </summary>
		/// <param name="voices">The model containing the Voices</param>
		/// <param name="view">The voiceView that needs to be populated</param>
		public void PopulateView (KeyedList voices, VoiceView view)
		{
			foreach (SuperVoice sv in voices)
			{
				// A failure on one voice is logged and skipped, so one bad record never stops the
				// rest of the view from filling.
				try
				{
					
					if (view.Filter.IsMatch(sv))
					{
						// A voice id that is already in the view makes Add fail; that failure is
						// logged and the first entry stays.
						view.Add(sv.Voice.voiceId, sv);
					}

				}
					catch (Exception e)
				{
					Log.logEvent("populate view:: Addition " + e.ToString());
				}
			}

		}


		internal ArrayList CreatePreferredRuleViews(PreferredRule[] rules, Hashtable worktypesTranscribe)
		{
			ArrayList views;

			// creates a temporary vorktaypeView for each Prefered Rule
			views = new ArrayList(rules.Length);
			
			foreach (PreferredRule preferedRule in rules)
			{
				VoiceViewFilter voiceViewFilter = VoiceViewFilter.CreateInstance(preferedRule, worktypesTranscribe);
				VoiceView view = new VoiceView(voiceViewFilter);
				views.Add(view);
			}

			return views;
		}

		/// <summary>
		/// Rule premodel with Prefiltered dictations on an user basis and populates each one of them based 
		/// on the matching rule filterview; if it doesnt match any, nothing happens.
		/// </summary>
		/// <param name="voices">The model containing the definitive list of Voices</param>
		/// <param name="preferredTempViews">Temporary Voiceviews, each one filtering Voices for a PreferedRule</param>
		internal void PopulateRuleViews( KeyedList voices, ArrayList preferredTempViews)
		{
			// Each voice goes to at most one rule view, the first one that matches, and RuleIndex
			// records that rule's position so the preferred list can sort by rule.
			foreach (SuperVoice sv in voices)
			{
				// Find the first filter that matches.
				for (int i = 0; i < preferredTempViews.Count; i++)
				{
					if (((VoiceView) preferredTempViews[i]).Filter.IsMatch(sv))
					{
						sv.RuleIndex = i;
						((VoiceView) preferredTempViews[i]).Add(sv.Voice.voiceId, sv);
						break;
					}
				}
			}

			// Voices are copied rule by rule, so the preferred view starts out grouped in rule
			// order before it is sorted.
			foreach (VoiceView voiceView in preferredTempViews)
			{
				foreach (SuperVoice sv in voiceView)
				{
					try
					{
						PreferredView.Add(sv.Voice.voiceId, sv);
					}
					catch (Exception e)
					{
						Log.logEvent("PopulateRuleViews:: Additions " + e.ToString());
					}
				}
			}
		}


		/// <summary>
		/// Compares with a secondary view and updates that view based on the feed TempView
		/// </summary>
		/// <param name="targetSelectedView"></param>
		/// <param name="targetReservedView"></param>
		/// <param name="targetPreferredView"></param>
		/// <param name="targetPoolView"></param>
		/// <param name="targetDynamicViews"></param>
		/// <param name="targetDictationManagementView"></param>
		/// <param name="targetQaView"></param>
		/// <param name="targetAllView"></param>
		public void DeltaViews(
			VoiceSelectedView targetSelectedView, 
			VoiceReservedView targetReservedView, 
			VoicePreferredView targetPreferredView,
			VoicePoolView targetPoolView, 
			DynamicViews targetDynamicViews, 
			VoiceDictationManagementView targetDictationManagementView, 
			VoiceQAView targetQaView,
			VoiceAllView targetAllView
			)
		{
			Log.logEvent("Delta Views:: Processing Delta Views.");
			
			Log.logEvent("Delta Views:: Selected View.");
			DeltaView(SelectedView, targetSelectedView);

			Log.logEvent("Delta Views:: Reserved View.");
			DeltaView(ReservedView, targetReservedView);

			Log.logEvent("Delta Views:: Preferred View.");
			DeltaView(PreferredView, targetPreferredView);
			
			Log.logEvent("Delta Views:: Pool View.");
			DeltaView(PoolView, targetPoolView);

			Log.logEvent("Delta Views:: Dictation Management View.");
			DeltaView(DictationManagementView, targetDictationManagementView);
			
			Log.logEvent("Delta Views:: Dynamic Views.");
			// This assumes the target holds at least as many dynamic views as this builder, in the
			// same order; otherwise the index lookup throws.
			for (int i = 0; i < DynamicViews.Views.Count; i++)
			{
				Log.logEvent("Delta View:: Dynamic View " + i.ToString() + ".");
				DeltaView((VoiceView) DynamicViews.Views[i],  (VoiceView) targetDynamicViews.Views[i]);
			}

			Log.logEvent("Delta Views:: QA View.");
			DeltaView(QaView, targetQaView);

			Log.logEvent("Delta Views:: All View.");
			DeltaView(AllView, targetAllView);

			Log.logEvent("Delta Views:: Synch the tempPreferredView Exclusion Filter in source pool View to the Preferred View.");
			// The target pool keeps excluding the target preferred view, not the temporary one
			// being merged in, because the temporary view is not what stays on screen.
			targetPoolView.Filter.VoiceViewExclusion = targetPreferredView;
			
		}

		/// <summary>
		/// Compares 2 views based on the delta and affects appropriate changes in the targeted View
		/// </summary>
		/// <param name="source"></param>
		/// <param name="target"></param>
		public void DeltaView(VoiceView source, VoiceView target)
		{
			// If the lock is not taken within one second, this merge is skipped and the target
			// keeps its current rows until the next merge.
			bool lockTaken = System.Threading.Monitor.TryEnter(target.SyncRoot, TimeSpan.FromMilliseconds(1000)); // 1 second
			if (!lockTaken)
			{
				// Could not acquire the lock on the target in 1 second.
				Log.logEvent("Delta View:: could not acquire Lock in 1 sec.");
				return;
			}
			try
			{
				//  Remove unwanted currentDictations.
				Log.logEvent("Delta View:: Deletions.");
				// Keys are collected first and removed afterwards, because removing from
				// target.Values while looping over it would break the enumeration.
				ArrayList removals = new ArrayList();

				// Build a list of currentDictations to remove.
				foreach(SuperVoice sv in target.Values)
				{
					try
					{
						if (!source.Contains(sv.VoiceId))
							removals.Add(sv.VoiceId);
					}
					catch (Exception e)
					{
						Log.logEvent("Delta View:: Deletions. " + e.ToString());
					}
				}

				// Do the remove.
				foreach(System.String key in removals)
				{
					// The entry is read before Remove so the row-deleted event can still carry the
					// removed voice.
					SuperVoice sv = (SuperVoice)target[key];
					target.Remove(key);
					target.OnRowDeleted(new ViewEventArgs(sv));
				}

				// Add new currentDictations.
				Log.logEvent("Delta View:: Additions.");
				foreach(SuperVoice sv in source.Values)
				{
					try
					{
						if (!target.Contains(sv.VoiceId))
						{
							target.Add(sv.VoiceId, sv);
							target.OnRowInserted(new ViewEventArgs(sv));
						}
					}
					catch(Exception e)
					{
						Log.logEvent("Delta View:: Additions. " + e.ToString());
					}
				}

				// Update modified currentDictations.
				Log.logEvent("Delta View:: Updates.");
				// Existing target rows keep their own SuperVoice object and only get new voice
				// data, so bound rows update in place instead of being replaced.
				foreach(SuperVoice sv in source.Values)
				{
					if (target.Contains(sv.VoiceId))
					{
						SuperVoice tv = (SuperVoice) target[sv.VoiceId];
						tv.voice = sv.Voice;

						tv.OnChanged(EventArgs.Empty);
					}
				}

				Log.logEvent("Delta View:: Sync Source filter to targer filter.");
				// The target takes a copy of the source filter, so later changes to the source
				// filter do not reach the view on screen.
				target.Filter = (VoiceViewFilter) source.Filter.Clone();
			}
			finally
			{
				System.Threading.Monitor.Exit(target.SyncRoot);
			}
		}

		
		/// <summary>
		/// Sorts the views based on voiceviewTable specifications 
		/// </summary>
		public void RefreshViews(SortCriteria.SortFields poolSortField, SortCriteria.SortDirections poolSortDirection)
		{
			SortSelected();
			SortReserved();
			SortPreferred();
			SortPool(poolSortField, poolSortDirection);
			// Empty strings clear every pool filter, so a refresh always shows all pool rows.
			FilterPool("", "");
		}


		// Sorter for the Selected list.
		internal void SortSelected()
		{
			SuperVoiceComparer comparer = new SuperVoiceComparer();

			comparer.SortField1 = SortCriteria.SortFields.Priority;
			comparer.SortField2 = SortCriteria.SortFields.CreationDate;
			comparer.SortDirection = SortCriteria.SortDirections.Ascending;

			SelectedView.Sort(comparer);
		}


		// Sorter for the Reserved list.
		internal void SortReserved()
		{
			SuperVoiceComparer comparer = new SuperVoiceComparer();

			comparer.SortField1 = SortCriteria.SortFields.Priority;
			comparer.SortField2 = SortCriteria.SortFields.CreationDate;
			comparer.SortDirection = SortCriteria.SortDirections.Ascending;

			ReservedView.Sort(comparer);
		}



		// Sorter for the Preferred list.
		internal void SortPreferred()
		{
			SuperVoiceComparer comparer = new SuperVoiceComparer();

			comparer.SortField1 = SortCriteria.SortFields.Priority;
			comparer.SortField2 = SortCriteria.SortFields.Rule;
			comparer.SortField3 = SortCriteria.SortFields.CreationDate;
			comparer.SortDirection = SortCriteria.SortDirections.Ascending;

			PreferredView.Sort(comparer);
		}


		// Sorter for the Pool lists.
		public void SortPool(SortCriteria.SortFields poolSortField, SortCriteria.SortDirections poolSortDirection)
		{
			SuperVoiceComparer comparer = new SuperVoiceComparer();

			// Priority always sorts first; the caller's field and direction only order voices
			// within the same priority.
			comparer.SortField1 = SortCriteria.SortFields.Priority;
			comparer.SortField2 = poolSortField;
			comparer.SortDirection = poolSortDirection;

			PoolView.Sort(comparer);
		}


		/// <summary>
		/// Filters the Pool for a particular combination of account and Md id's
		/// </summary>
		/// <param name="accountName">A transcription account name</param>
		/// <param name="physicianId">A physician id</param>
		public void FilterPool(String accountName, String physicianId)
		{
			// A null value is treated as empty, which means no filter on that field.
			if (accountName == null)
				accountName = "";
			if (physicianId == null)
				physicianId = "";

			// Both an account filter needs to happen
			if (accountName != "" && physicianId != "")
			{
				foreach (SuperVoice current in PoolView.Values)
				{
					// Entries are hidden rather than removed, so clearing the filter brings them
					// back without rebuilding the pool.
					if (current.voice.transAccount == accountName && current.voice.dictatingPhysician != null && current.voice.dictatingPhysician.id == physicianId)
						current.Hidden = false;
					else
						current.Hidden = true;
				}
			}
			else if (accountName != "" && physicianId == "")		// only an account filter must happen
			{
				foreach (SuperVoice current in PoolView.Values)
				{
					if (current.voice.transAccount == accountName)
						current.Hidden = false;
					else
						current.Hidden = true;
				}
			}
			else if (accountName == "" && physicianId != "")		//only an physician filter must happen
			{
				foreach (SuperVoice current in PoolView.Values)
				{
					if (current.voice.dictatingPhysician != null && current.voice.dictatingPhysician.id == physicianId)
						current.Hidden = false;
					else
						current.Hidden = true;
				}
			}
			else // No filter is applied so show all items
			{
				foreach (SuperVoice current in PoolView.Values)
					current.Hidden = false;
			}
		}
	}
}
