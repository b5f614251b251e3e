using System;
using System.Collections;

namespace IxneLia.SharedCodeCS.Entity.TransAccounts
{	
	/// <summary>
	/// Holding class.
	/// This object is constructed by the TransAccountManager.
	/// It uses the SuperTransAccount to keep track of appropriate
	/// local disk settings about TransAccounts.
	/// 
	/// It uses the TransAccount, UserDefinedCriteria, and VoiceFilter
	/// to determine most of its contents.
	/// </summary>
	public class SuperUserRelationship
	{
		///<summary>
		///Hashtable of type &lt;String,SuperTransAccount&gt;
		///All trans accounts that the user displays folders and work for.
		///Used for picking folders and determining tab order.
		///</summary>
		internal Hashtable transAccounts;

		///<summary>
		///Hashtable of type &lt;String,SuperVoiceWorktype&gt;
		///The union of all the independent worktypes associated with
		///the columns of all of the filters, for all of the transAccounts.
		///
		///BTW, VoiceWorktype, for the purpose of this server field,
		///is just a wrapper for the worktypeName.
		///</summary>
		internal Hashtable voiceWorktypes;
		
		/// <summary>
		/// Every voice task held for this user gets
		/// added to this array, topmost first.
		/// </summary>
		internal ArrayList interceptionDetails;
		

		public SuperUserRelationship()
		{
			// All collections start empty, so callers can enumerate them without null checks.
			transAccounts = new Hashtable();
			voiceWorktypes = new Hashtable();
			interceptionDetails = new ArrayList();			
		}
		
		/// <summary>
		/// Returns the live table, not a copy. VoicePlayer looks accounts up in it by name.
		/// </summary>
		public Hashtable TransAccounts
		{
			get { return transAccounts; }
		}

		public Hashtable VoiceWorktypes
		{
			get { return voiceWorktypes; }
		}

		public ArrayList InterceptionDetails
		{
			get { return interceptionDetails; }
		}
	}

	/// <summary>
	/// Superset of a SplitOfficeWS.SuperUserRelationship.
	/// </summary>
	public class SuperUserRelationships
	{
		/// <summary>
		/// One holder per role, each with its own account, worktype and interception tables.
		/// </summary>
		internal SuperUserRelationship dictatingPhysician;
		internal SuperUserRelationship medicalRecordsManager;
		internal SuperUserRelationship clinical;
		internal SuperUserRelationship transcriptionist;
		internal SuperUserRelationship transcriptionistManager;
		internal SuperUserRelationship qAReviewer;
		internal SuperUserRelationship trainee;
		internal SuperUserRelationship interceptionDetails;
		internal SuperUserRelationship qaManagement;

		public SuperUserRelationships() 
		{
			// Every role is constructed here, so the role getters never return null.
			clinical = new SuperUserRelationship();
			dictatingPhysician = new SuperUserRelationship();
			medicalRecordsManager = new SuperUserRelationship();
			transcriptionist = new SuperUserRelationship();
			transcriptionistManager = new SuperUserRelationship();
			qAReviewer = new SuperUserRelationship();
			trainee = new SuperUserRelationship();
			interceptionDetails = new SuperUserRelationship();
			qaManagement = new SuperUserRelationship();				
		}
		
		public SuperUserRelationship DictatingPhysician
		{
			get { return dictatingPhysician; }
		}

		public SuperUserRelationship MedicalRecordsManager
		{
			get { return medicalRecordsManager; }
		}

		public SuperUserRelationship Clinical
		{
			get { return clinical; }
		}

		public SuperUserRelationship Transcriptionist
		{
			get { return transcriptionist; }
		}

		public SuperUserRelationship TranscriptionistManager
		{
			get { return transcriptionistManager; }
		}

		public SuperUserRelationship QAReviewer
		{
			get { return qAReviewer; }
		}

		public SuperUserRelationship Trainee
		{
			get { return trainee; }
		}

		public SuperUserRelationship InterceptionDetails
		{
			get { return interceptionDetails; }
		}

		public SuperUserRelationship QAManagement
		{
			get { return qaManagement; }
		}		
	}
}
