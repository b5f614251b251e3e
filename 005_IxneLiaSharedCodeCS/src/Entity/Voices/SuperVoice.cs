using System;
using IxneLia.SharedCodeCS.Entity.Physicians;
using IxneLia.SharedCodeCS.Entity.Reports;
using IxneLia.SharedCodeCS.Entity.TransAccounts;
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.WebService;

namespace IxneLia.SharedCodeCS.Entity.Voices
{
	/// <summary>
	/// A wrapper class for Voice.
	/// <para>API Documentation can be found in DataDictionary.doc published along with WebService</para>
	/// </summary>
	public class SuperVoice
	{
		public delegate void ChangedEventHandler(object sender, System.EventArgs e);
		public delegate void DeletedEventHandler(object sender, System.EventArgs e);
		public delegate void LocalReportAddedEventHandler(object sender, SuperVoiceEventArgs e);
		public delegate void LocalReportRemovedEventHandler(object sender, SuperVoiceEventArgs e);

		/// <summary>
		/// Decides every Can... property; the properties dereference it without a null check, so it
		/// must be set before they are read.
		/// </summary>
		internal SuperUserRelationships userRelationships=null;
		/// <summary>
		/// Stays -1 until set; it is compared as text to the transcriptionist id, so -1 only
		/// matches an id of "-1".
		/// </summary>
		internal int userId=-1;
		/// <summary>
		/// Passed negated as isIncompleting to voiceTransitionAllowed, so true here blocks the
		/// transcriptionist's Available and Reserved transitions.
		/// </summary>
		internal bool incompleting=true;
		private bool hidden=false;
		internal Voice voice=null;
		internal bool filtered=false;
		private int ruleIndex=-1;
		private System.Collections.ArrayList superReports = new System.Collections.ArrayList();

		/// <summary>
		/// Initializes a new instance of the <see cref="SuperVoice"/> class.
		/// </summary>
		public SuperVoice()
		{
			// Child objects and empty arrays are filled in so CloneVoice and the permission checks
			// can read them without null checks.
			voice = new Voice();
			voice.dictatingPhysician = new Physician();
			voice.transcriptionist = new Transcriptionist();
			voice.voiceHistory = new VoiceHistoryEntry[0];
			voice.voiceNote = new VoiceNote[0];
			voice.worktype = new VoiceWorktype();
		} 

		/// <summary>
		/// Initializes a new instance of the <see cref="SuperVoice"/> class.
		/// </summary>
		/// <param name="voice">The voice.</param>
		public SuperVoice(Voice voice)
		{
			// Used as given; nothing here fills in missing child objects or arrays.
			this.voice = voice;
		}

		/// <summary>
		/// Called when [changed].
		/// </summary>
		public event ChangedEventHandler Changed;

		/// <summary>
		/// Called when [deleted].
		/// </summary>
		public event DeletedEventHandler Deleted;

		/// <summary>
		/// Called when [local report added].
		/// </summary>
		public event LocalReportAddedEventHandler LocalReportAdded;

		/// <summary>
		/// Called when [local report removed].
		/// </summary>
		public event LocalReportRemovedEventHandler LocalReportRemoved;

		/// <summary>
		/// Raises the <see cref="Changed"/> event.
		/// </summary>
		/// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
		public virtual void OnChanged(EventArgs e)
		{
			if (this.Changed != null) 
			{
				this.Changed(this, e); 
			}
		}

		/// <summary>
		/// Raises the <see cref="Deleted"/> event.
		/// </summary>
		/// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
		public virtual void OnDeleted(EventArgs e)
		{
			if (this.Deleted != null) 
			{
				this.Deleted(this, e); 
			}
		}

		/// <summary>
		/// Raises the <see cref="LocalReportAdded"/> event.
		/// </summary>
		/// <param name="e">The <see cref="IxneLia.SharedCodeCS.Entity.Voices.SuperVoiceEventArgs"/> instance containing the event data.</param>
		public virtual void OnLocalReportAdded(SuperVoiceEventArgs e)
		{
			if (this.LocalReportAdded != null) 
			{
				this.LocalReportAdded(this, e);
			}
		}

		/// <summary>
		/// Raises the <see cref="LocalReportRemoved"/> event.
		/// </summary>
		/// <param name="e">The <see cref="IxneLia.SharedCodeCS.Entity.Voices.SuperVoiceEventArgs"/> instance containing the event data.</param>
		public virtual void OnLocalReportRemoved(SuperVoiceEventArgs e)
		{
			if (this.LocalReportRemoved != null) 
			{
				this.LocalReportRemoved(this, e); 
			}
		}

		/// <summary>
		/// Get the SuperUserRelationships
		/// </summary>
		/// <value>The UserRelationships for the clients on the SuperVoice.</value>
		public SuperUserRelationships UserRelationships	{get{return userRelationships;}}

		/// <summary>
		/// Gets the User Id
		/// </summary>
		/// <value>The user Id.</value>
		public int UserId {get{return userId;}}

		/// <summary>
		/// Gets or sets a value indicating whether this <see cref="SuperVoice"/> is hidden.
		/// </summary>
		/// <value><c>true</c> if hidden; otherwise, <c>false</c>.</value>
		public bool Hidden {get{return hidden;} set{hidden = value;}}

		/// <summary>
		/// Values match the numeric voice.status, which Status casts and CanIncomplete and
		/// CanSendQA test as 5 (InProgress).
		/// </summary>
		public enum Statuses 
		{ 
			Available=1,
			Reserved=2,
			QA=3,
			Completed=4,
			InProgress=5,
			Suspended=6,
			Incomplete=7
		}
		/// <summary>
		/// Gets a value indicating the status 
		/// </summary>
		/// <value>The status</value>
		public Statuses Status	{get{return (Statuses)voice.status;}}

		/// <summary>
		/// Values match the numeric voice.voiceFileStatus cast by VoiceFileStatus.
		/// </summary>
		public enum VoiceFileStatuses
		{
			/// <summary>
			/// Normal Voice file does not exist.
			/// </summary>
			Normal_Voice_Not_Available = 0,
			
			/// <summary>
			/// A Normal Voice file exists.
			/// </summary>
			Normal_Voice_Available = 1,
			
			/// <summary>
			/// Dragon Voice file does not exist yet (still uploading)
			/// </summary>
			Dragon_Voice_Not_Available = 2,
			
			/// <summary>
			/// A Dragon version of the voice exists. Use to indicate that transcriptionist should run DNS against the voice during editing
			/// instead of the STN version.
			/// </summary>
			Dragon_Voice_Available = 3
		};

		/// <summary>
		/// Gets the voice file status.
		/// </summary>
		/// <value>The voice file status.</value>
		public VoiceFileStatuses VoiceFileStatus { get { return (VoiceFileStatuses)voice.voiceFileStatus; } }

		public string VoiceId {get{return this.Voice.voiceId;}}

		public enum Priorities {Normal, High}
		/// <summary>
		/// Gets a value indicating the priority.
		/// </summary>
		/// <value>The priority.</value>
		public Priorities Priority   
		{   get
			{
				// Only the text "1" means High; any other value, including empty, reads as Normal.
				if (voice.priority.Equals("1")) return Priorities.High;
				else return Priorities.Normal;
			}
		}

		/// <summary>
		/// Gets a value indicating if the user can incomplete. 
		/// </summary>
		/// <value>true or false</value>
		public bool CanIncomplete
		{
			// Only the transcriptionist the job is assigned to may incomplete it, and only while
			// it is InProgress.
			get{return (this.Voice.status == 5) &&
				this.Voice.transcriptionist.id.Equals(UserId.ToString());
			}
		}
		/// <summary>
		/// Gets a value indicating if the user can send a job to QA. 
		/// </summary>
		/// <value>true or false</value>
		public bool CanSendQA
		{
			get{return (this.Voice.status == 5) &&
				    this.Voice.transcriptionist.id.Equals(UserId.ToString());
			}
		}
		/// <summary>
		/// Gets a value to see whether the can complete the voice.
		/// </summary>
		/// <value><c>true</c> if this instance can complete; otherwise, <c>false</c>.</value>
		public bool CanComplete
		{
			get
			{
				bool TM_QA = false;
				// Managers and QA reviewers of the account both count as managers for completing.
				if (this.UserRelationships.TranscriptionistManager.TransAccounts.Contains(this.Voice.transAccount) ||
					this.UserRelationships.QAReviewer.TransAccounts.Contains(this.Voice.transAccount))
				{
					TM_QA = true;
				}
				return voiceTransitionAllowed(Statuses.Completed,
					TM_QA,
					this.UserRelationships.Transcriptionist.VoiceWorktypes.Contains(this.Voice.worktype.id),
					!incompleting,
					this.Voice.archived);
			}

		}
		/// <summary>
		/// Gets a value to see whether the can edit the voice.
		/// </summary>
		/// <value><c>true</c> if this instance can edit; otherwise, <c>false</c>.</value>
		public bool CanEdit
		{
			get
			{
				// Completed jobs are read-only; otherwise either the worktype link or managing the
				// account allows editing.
				return (Status != Statuses.Completed &&
					(this.UserRelationships.Transcriptionist.VoiceWorktypes.Contains(this.Voice.worktype.id)
					|| this.UserRelationships.TranscriptionistManager.TransAccounts.Contains(this.Voice.transAccount))
					);
			}
		}
		/// <summary>
		/// Gets a value to see whether the can edit dictating for the voice.
		/// </summary>
		/// <value><c>true</c> if this instance can edit; otherwise, <c>false</c>.</value>
		public bool CanEditDictating
		{
			get
			{
				return (Status != Statuses.Completed &&
					(this.UserRelationships.Transcriptionist.VoiceWorktypes.Contains(this.Voice.worktype.id)
					|| this.UserRelationships.TranscriptionistManager.TransAccounts.Contains(this.Voice.transAccount))
					);
			}
		}

		/// <summary>
		/// Gets a value to see whether the can edit mrn for the voice.
		/// </summary>
		/// <value><c>true</c> if this instance can edit; otherwise, <c>false</c>.</value>
		public bool CanEditMrn
		{
			get
			{
				return (Status != Statuses.Completed &&
					(this.UserRelationships.Transcriptionist.VoiceWorktypes.Contains(this.Voice.worktype.id)
					|| this.UserRelationships.TranscriptionistManager.TransAccounts.Contains(this.Voice.transAccount))
					);
			}
		}

		/// <summary>
		/// Gets a value to see whether the can edit worktype for the voice.
		/// </summary>
		/// <value><c>true</c> if this instance can edit; otherwise, <c>false</c>.</value>
		public bool CanEditWorktype
		{
			get
			{
				// Unlike the other edit rights, changing worktype needs the manager role; the
				// worktype link alone does not allow it.
				return (Status != Statuses.Completed &&
					this.UserRelationships.TranscriptionistManager.TransAccounts.Contains(this.Voice.transAccount));
			}
		}
		/// <summary>
		/// Gets a value to see whether the can edit Priority for the voice.
		/// </summary>
		/// <value><c>true</c> if this instance can edit; otherwise, <c>false</c>.</value>
		public bool CanEditPriority
		{
			get
			{
				return (Status != Statuses.Completed &&
					this.UserRelationships.TranscriptionistManager.TransAccounts.Contains(this.Voice.transAccount));
			}
		}
		/// <summary>
		/// Gets a value indicating if the user can suspend or not
		/// </summary>
		/// <value><c>true</c> if this instance can suspend; otherwise, <c>false</c>.</value>
		public bool CanSuspend
		{
			get
			{
				return voiceTransitionAllowed(Statuses.Suspended,
					this.UserRelationships.TranscriptionistManager.TransAccounts.Contains(this.Voice.transAccount),
					this.UserRelationships.Transcriptionist.VoiceWorktypes.Contains(this.Voice.worktype.id),
					!incompleting,
					this.Voice.archived);
			}
		}
		/// <summary>
		/// Gets a value indicating if the user can reserve the SuperVoice.
		/// </summary>
		/// <value><c>true</c> if this instance can reserve; otherwise, <c>false</c>.</value>
		public bool CanReserve
		{
			get
			{
				return voiceTransitionAllowed(Statuses.Reserved,
					IsManagerorEditor(),
					this.UserRelationships.Transcriptionist.VoiceWorktypes.Contains(this.Voice.worktype.id),
					!incompleting,
					this.Voice.archived);
			}
		}

		private bool IsManagerorEditor()
		{
			if (this.UserRelationships.TranscriptionistManager.TransAccounts.Contains(this.Voice.transAccount) ||
				this.UserRelationships.QAReviewer.TransAccounts.Contains(this.Voice.transAccount))
			{
				return true;
			}
			return false;
		}

		public bool IsPureMT()
		{
			// True for a user who does not manage the account but reaches it as trainee,
			// transcriptionist or through the worktype.
			if (!this.UserRelationships.TranscriptionistManager.TransAccounts.Contains(this.Voice.transAccount) && 
				(this.UserRelationships.Trainee.TransAccounts.Contains(this.Voice.transAccount) ||
				this.UserRelationships.Transcriptionist.VoiceWorktypes.Contains(this.Voice.worktype.id)			     
				|| this.UserRelationships.Transcriptionist.TransAccounts.Contains(this.Voice.transAccount)))
			{
				return true;
			}
			return false;
		}
		/// <summary>
		/// Gets a value indicating if the user can select the SuperVoice.
		/// </summary>
		/// <value><c>true</c> if this instance can select; otherwise, <c>false</c>.</value>
		public bool CanSelect
		{
			get
			{
				return voiceTransitionAllowed(Statuses.InProgress,
					this.UserRelationships.TranscriptionistManager.TransAccounts.Contains(this.Voice.transAccount),
					this.UserRelationships.Transcriptionist.VoiceWorktypes.Contains(this.Voice.worktype.id),
					!incompleting,
					this.Voice.archived);
			}
		}
			
		/// <summary>
		/// Gets a value indicating if the user can return the SuperVoice to the service.
		/// </summary>
		/// <value><c>true</c> if this instance can return to the service; otherwise, <c>false</c>.</value>
		public bool CanReturnToTelsarix
		{
			get
			{
				return (Status != Statuses.Completed &&
					this.UserRelationships.TranscriptionistManager.TransAccounts.Contains(this.Voice.transAccount));
			}
		}
			
		/// <summary>
		/// Gets a value indicating if the user can return the SuperVoice to the pool.
		/// </summary>
		/// <value><c>true</c> if this instance can return to pool; otherwise, <c>false</c>.</value>
		public bool CanReturnToPool
		{
			get
			{
				return (Status != Statuses.Completed &&
					this.UserRelationships.TranscriptionistManager.TransAccounts.Contains(this.Voice.transAccount));
			}
		}

		/// <summary>
		/// Gets a value indicating if the user can create a report.
		/// </summary>
		/// <value><c>true</c> if this instance can create report; otherwise, <c>false</c>.</value>
		public bool CanCreateReport
		{
			get
			{
				return (Status == Statuses.InProgress &&
					this.UserRelationships.Transcriptionist.TransAccounts.Contains(this.Voice.transAccount) &&
					this.Voice.transcriptionist.id.Equals(UserId.ToString()));
			}
		}

		/// <summary>
		/// Gets a value indicating if the user can select and create some reports.
		/// </summary>
		/// <value><c>true</c> if this instance can select and create report; otherwise, <c>false</c>.</value>
		public bool CanSelectAndCreateReport
		{
			get
			{
				return this.CanSelect &&
					   this.UserRelationships.Transcriptionist.TransAccounts.Contains(this.Voice.transAccount);
			}
		}

		/// <summary>
		/// Can the user can search reports for this SuperVoice.
		/// </summary>
		/// <value><c>true</c> if this instance can search reports; otherwise, <c>false</c>.</value>
		public bool CanSearchReports
		{
			get{ return (this.UserRelationships.Transcriptionist.TransAccounts.Contains(this.Voice.transAccount) ||
						this.UserRelationships.QAReviewer.TransAccounts.Contains(this.Voice.transAccount))
						&&
						( Status == Statuses.QA || Status == Statuses.Completed );
			}
		}

		/// <summary>
		/// Gets the FacadeVoice
		/// </summary>
		/// <value>The voice.</value>
		public Voice Voice {get{return voice;}}

		/// <summary>
		/// Gets a value indicating if the user can listen to the SuperVoice's voice file.
		/// </summary>
		/// <value><c>true</c> if this instance can listen; otherwise, <c>false</c>.</value>
		public bool CanListen
		{
			get
			{
				// Listening needs no status check; any role link or being the assigned
				// transcriptionist is enough.
				return this.UserRelationships.TranscriptionistManager.TransAccounts.Contains(this.Voice.transAccount) ||
						this.UserRelationships.QAReviewer.TransAccounts.Contains(this.Voice.transAccount) ||
						this.UserRelationships.Transcriptionist.VoiceWorktypes.Contains(this.Voice.worktype.id) ||
						this.Voice.transcriptionist.id.Equals(UserId.ToString());
			}
		}

		/// <summary>
		/// Gets a value indicating if the user can add a note to the SuperVoice.
		/// </summary>
		/// <value><c>true</c> if this instance can add note; otherwise, <c>false</c>.</value>
		public bool CanAddNote
		{
			get
			{
				return this.UserRelationships.TranscriptionistManager.TransAccounts.Contains(this.Voice.transAccount) ||
						this.UserRelationships.Transcriptionist.VoiceWorktypes.Contains(this.Voice.worktype.id) ||
						this.Voice.transcriptionist.id.Equals(UserId.ToString());
			}
		}

		/// <summary>
		/// Gets the duration of the voice.
		/// </summary>
		/// <value>The duration.</value>
		public TimeSpan Duration
		{
			get 
			{
				// A missing duration is written back as "0" so Convert.ToInt32 does not fail; a
				// non-numeric value still throws.
				if(voice.duration == null || voice.duration == "") 
					voice.duration = "0";
				// Duration is a count of seconds, e.g. "95" becomes 00:01:35.
				return new TimeSpan(0,0,0,Convert.ToInt32(voice.duration));
			}
		}

		/// <summary>
		/// Gets a value indicating whether the SuperVoice has been filtered.
		/// </summary>
		/// <value><c>true</c> if filtered; otherwise, <c>false</c>.</value>
		public bool Filtered {get{return filtered;}}

		/// <summary>
		/// Gets or sets the Index of the matched rule.
		/// </summary>
		/// <value>The rule index.</value>
		public int RuleIndex { get { return ruleIndex; } set { ruleIndex = value;} }

		/// <summary>
		/// Gets or sets the worklypes watch threshold in hours
		/// </summary>
		/// <value>The watch threshold hours.</value>
		public int WatchThresholdHours 
		{ 
			get
			{
				// Throws if the worktype threshold text is not numeric.
				return Convert.ToInt32(voice.worktype.thresholdWatch); 
			}
			set
			{
				voice.worktype.thresholdWatch = value.ToString();
			}
		}

		/// <summary>
		/// Gets or sets the worktypes warning threshold in hours.
		/// </summary>
		/// <value>The warning threshold hours.</value>
		public int WarningThresholdHours
		{
			get
			{
				return Convert.ToInt32(voice.worktype.thresholdWarning);
			}
			set
			{
				voice.worktype.thresholdWarning = value.ToString();
			}
		}

		/// <summary>
		/// Gets local super reports.
		/// </summary>
		/// <value>The local super reports.</value>
		public System.Collections.ArrayList LocalSuperReports
		{
			get { return superReports; }
		}

		/// <summary>
		/// ToString override
		/// </summary>
		/// <returns></returns>
		public override string ToString()
		{
			return voice.voiceId;
		}

		/// <summary>
		/// Add a local report
		/// </summary>
		/// <param name="superReport">The SuperReport</param>
		public void AddLocalReport(SuperReport superReport)
		{
			// Duplicates are rejected so each report raises LocalReportAdded only once.
			if(LocalSuperReports.Contains(superReport))
				throw new IdAlreadyExistsException("SuperReport already exists in localReports collection.");
			
			LocalSuperReports.Add(superReport);       
			OnLocalReportAdded(new SuperVoiceEventArgs(superReport));
		}
		/// <summary>
		/// Remove a local report
		/// </summary>
		/// <param name="superReport">superReport</param>
		public void RemoveSuperReport(SuperReport superReport)
		{
			 // Removing a report that is not present throws instead of silently doing nothing.
			 if(!LocalSuperReports.Contains(superReport))
			 {
				 throw new IdDoesNotExistException("SuperReport was not found in localReport collection.");
			 }
			LocalSuperReports.Remove(superReport);
			OnLocalReportRemoved(new SuperVoiceEventArgs(superReport));
		}

		public enum ThresholdStatuses{Normal, Watch, Warning}
		/// <summary>
		/// Last status reported; ThresholdStatus raises Changed only when the computed status
		/// differs from it.
		/// </summary>
		internal ThresholdStatuses previousThresholdStatus = ThresholdStatuses.Normal;

		/// <summary>
		/// Gets a value indicating the threshold status 
		/// </summary>
		/// <value>The threshold status</value>
		public ThresholdStatuses ThresholdStatus
		{
			// Reading this property can raise Changed, so a getter has a side effect on listeners.
			get 
			{   ThresholdStatuses result = ThresholdStatuses.Normal;
				double relativeAge = GetRelativeAge();
				// Bands follow GetRelativeAge offsets: 2,000,000 and above is past warning,
				// 1,000,000 and above is past watch.
				if(relativeAge >= 2000000)
				{
					result = ThresholdStatuses.Warning;
				}
				else if(relativeAge >= 1000000)
				{
					result = ThresholdStatuses.Watch;
				}
				else
				{
					result = ThresholdStatuses.Normal;
				}
				if(previousThresholdStatus != result)
				{
					previousThresholdStatus = result;
					OnChanged(System.EventArgs.Empty);
				}
				return result;
			} 
		}

		/// <summary>
		/// Returns a sort value: the band offset plus hours past that band's threshold. With watch
		/// 4 and warning 8, a 10-hour-old job gives 2,000,002, a 5-hour-old job 1,000,001 and a
		/// 3-hour-old job 3.
		/// </summary>
		internal double GetRelativeAge()
		{ 
			double result = 0;
			DateTime voiceDate = DateUtil.ParseOracleDate(voice.creationDate);
			DateTime now = System.DateTime.Now;

			TimeSpan timeSpan = now.Subtract(voiceDate);
			double myHours = timeSpan.TotalHours;
			// Warning is tested first so a job past both thresholds lands in the higher band.
			if (myHours >= WarningThresholdHours)
			{
				result = (2000000 + myHours - WarningThresholdHours);
			}
			else if (myHours >= WatchThresholdHours)
			{
				result = (1000000 + myHours - WatchThresholdHours);
			}
			else
			{
				result = myHours;
			}
			return result;

		}

		#region Transitions
		/// <summary>
		/// Decides whether the current user may move this voice from its current Status to
		/// transitionState; any target not listed is refused.
		/// </summary>
		public bool voiceTransitionAllowed(
			Statuses transitionState,
			bool isManager,
			bool isTranscriptionist,
			bool isIncompleting,
			bool isArchived
		)
		{
			bool result = false;
			switch (transitionState)
			{
				case Statuses.Available:
				if ( isManager &&
					(Status == Statuses.InProgress ||
					Status == Statuses.Suspended ||
					Status == Statuses.Reserved))
				{
					result = true;
				}
				else if (
					((UserId.ToString().Equals(this.Voice.transcriptionist.id) && Status == Statuses.InProgress) && isIncompleting)
					)
				{
					result = true;
				}
				break;
					
				case Statuses.Reserved:
				if ( isManager &&
					(Status == Statuses.Available ||
					Status == Statuses.InProgress ||
					Status == Statuses.Suspended ||
					Status == Statuses.Reserved ||
					Status == Statuses.QA ||
					//Added for 8.2.0.0 release to allow TM to reserve a job that's already been completed for future issues.
					(Status == Statuses.Completed && !this.Voice.archived)))
				{
					result = true;
				}
				else if (
					((UserId.ToString().Equals(this.Voice.transcriptionist.id) && Status == Statuses.InProgress) && isIncompleting)
					)
				{
					result = true;
				}
				break;

				// Moving into QA is never allowed through this method.
				case Statuses.QA:
				break;

				case Statuses.Completed:
				// A manager may complete any job that is not already completed.
				if (isManager && Status != Statuses.Completed)
				{
					result = true;
				}
				else if (
					UserId.ToString().Equals(this.Voice.transcriptionist.id) &&
					Status == Statuses.InProgress
					)
				{
					result = true;
				}
				break;

				case Statuses.InProgress:
				if (
					isManager &&
					Status == Statuses.QA
				   )
				{
					result = true;
				}
				else if (UserId.ToString().Equals(this.Voice.transcriptionist.id) &&
					(Status == Statuses.Suspended || Status == Statuses.Reserved))
				{
					result = true;
				}
				else if (isTranscriptionist &&
					Status == Statuses.Available)
				{
					result = true;
				}
				break;


				case Statuses.Suspended:
				if (
					UserId.ToString().Equals(this.Voice.transcriptionist.id) &&
					Status == Statuses.InProgress
					)
				{
					result = true;
				}
					break; 
			}
			return result;
		} 
		#endregion
		/// <summary>
		/// Clone this Voice
		/// </summary>
		/// <returns>clone</returns>
		public Voice CloneVoice()
		{
			int x;
			// The top-level copy is made first, then each child object and array is replaced with
			// its own clone so the copy shares none of them with this voice.
			Voice toReturn = (Voice) EntityUtil.CloneEntity(this.voice);
			toReturn.dictatingPhysician = (Physician) new SuperPhysician(this.voice.dictatingPhysician).ClonePhysician();
			toReturn.transcriptionist = (Transcriptionist) new SuperTranscriptionist(this.voice.transcriptionist).CloneTranscriptionist();

			//clone the VoiceHistoryEntry
			toReturn.voiceHistory = new VoiceHistoryEntry[this.voice.voiceHistory.Length];
			x=0;
			foreach(VoiceHistoryEntry item in this.voice.voiceHistory)
				toReturn.voiceHistory[x++] = (VoiceHistoryEntry) EntityUtil.CloneEntity(item);

			//clone the VoiceNote
			toReturn.voiceNote = new VoiceNote[this.voice.voiceNote.Length];
			x=0;
			foreach(VoiceNote item in this.voice.voiceNote)
				toReturn.voiceNote[x++] = (VoiceNote) EntityUtil.CloneEntity(item);
			
			//clone the SystemVoiceWorktype
			toReturn.worktype = (VoiceWorktype) new SuperVoiceWorktype(this.voice.worktype).CloneVoiceWorktype();

			return toReturn;
		}
	}
}
