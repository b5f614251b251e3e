/*
 * Holds a snapshot of a SuperTransAccount's preference values. These are the remote-list flags and
 * defaults for dictating physicians and worktypes, the default template filename, and the
 * submit-as-incomplete and QA-only flags. The constructor copies each value once from the
 * account's DictatingPhysicians, ReportWorktypes and Templates sections and from its own
 * properties. After that, the setters change only this object.
 */
namespace IxneLia.SharedCodeCS.Entity.TransAccounts
{
    public class TransAccountPreferences
    {
        private bool           _useRemoteDictatingList = false;
        private Physician      _defaultDictatingPhysician = null;

        private bool           _useRemoteWorktypeList = false;
        private ReportWorktype _defaultReportWorktype = null;

        /// <summary>
        /// The "" initializer never survives, because the only constructor overwrites every field,
        /// including this one, with Templates.DefaultTemplateFilename.
        /// </summary>
        private string _defaultTemplate = "";

        private bool _alwaysSubmitAsIncomplete = false;

		/// <summary>
		/// Determine whether this class makes use of the remote dictating list.
		/// </summary>
		public bool UseRemoteDictatingList
		{
			get {return _useRemoteDictatingList;}
			set	{_useRemoteDictatingList = value;}
		}

        public Physician DefaultDictatingPhysician
        {
            get { return _defaultDictatingPhysician; }
            set { _defaultDictatingPhysician = value; }
        }

		/// <summary>
		/// Determine whether this class makes use of the remote worktype list.
		/// </summary>
		public bool UseRemoteWorktypeList
		{
			get {return _useRemoteWorktypeList;}
			set	{_useRemoteWorktypeList = value;}
		}

        public ReportWorktype DefaultReportWorktype
        {
            get { return _defaultReportWorktype; }
            set { _defaultReportWorktype = value; }
        }

        public string DefaultTemplate
        {
            get { return _defaultTemplate; }
            set { _defaultTemplate = value; }
        }

        public bool AlwaysSubmitAsIncomplete
        {
            get { return _alwaysSubmitAsIncomplete; }
            set { _alwaysSubmitAsIncomplete = value; }
        }

        private bool _allowsQASubmissionsOnly = false;

        public bool AllowsQASubmissionsOnly
        {
            get { return _allowsQASubmissionsOnly; }
            set { _allowsQASubmissionsOnly = value; }
        }

        /// <summary>
        /// sta must not be null, and its DictatingPhysicians, ReportWorktypes and Templates must be
        /// set. A newly constructed SuperTransAccount has all three.
        /// </summary>
        public TransAccountPreferences(SuperTransAccount sta)
        {
            _useRemoteDictatingList  = sta.DictatingPhysicians.UseRemoteList;
            _defaultDictatingPhysician = sta.DictatingPhysicians.DefaultDictatingPhysician;
            _useRemoteWorktypeList   = sta.ReportWorktypes.UseRemoteList;
            _defaultReportWorktype   = sta.ReportWorktypes.DefaultWorktype;
            _defaultTemplate         = sta.Templates.DefaultTemplateFilename;
            _alwaysSubmitAsIncomplete = sta.AlwaysSubmitAsIncomplete;
            _allowsQASubmissionsOnly = sta.AllowsQASubmissionsOnly;
        }
    }
}
