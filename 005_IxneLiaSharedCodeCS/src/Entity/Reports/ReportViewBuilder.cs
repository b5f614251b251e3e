/*
 * Builds fresh report views from downloaded report lists and merges them into long-lived target
 * views, raising row deleted and inserted events on the targets instead of replacing them. Each
 * Build method replaces a field with a new view, often a QA-specific subclass given the user id
 * and an account list. It fills that view through PopulateView, which admits only reports matching
 * the view's filter. Dynamic views are rebuilt by copying each old view's filter in order, and the
 * Delta methods later pair source and target dynamic views by index. Build calls must run before
 * the Delta calls that read these fields.
 */
using System;
using System.Collections;
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCode2;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
    public class ReportViewBuilder
    {
        // these are for the QA work flow
        internal ReportView rejectedReportsView;
        public ReportView RejectedReportsView
        {
            get { return rejectedReportsView; }
            set { rejectedReportsView = value; }
        }

        /// <summary>
        /// Built by BuildQAPoolReportView and also used as the report source for the QA dynamic
        /// views.
        /// </summary>
        internal ReportQAPoolView qAPoolReportView;
        public ReportQAPoolView QAPoolReportView
        {
            get { return qAPoolReportView; }
            set { qAPoolReportView = value; }
        }

        /// <summary>
        /// Its contents also feed the QA inbox dynamic views.
        /// </summary>
        internal ReportView qAReviewerInBoxView;
        public ReportView QAReviewerInBoxView
        {
            get { return qAReviewerInBoxView; }
            set { qAReviewerInBoxView = value; }
        }

        /// <summary>
        /// Its contents also feed the QA outbox dynamic views.
        /// </summary>
        internal ReportView qAReviewerOutBoxView;
        public ReportView QAReviewerOutBoxView
        {
            get { return qAReviewerOutBoxView; }
            set { qAReviewerOutBoxView = value; }
        }
        internal ReportView myQASubmissionsView;
        public ReportView MyQASubmissionsView
        {
            get { return myQASubmissionsView; }
            set { myQASubmissionsView = value; }
        }
        internal ReportView myQAReviewedReportView;
        public ReportView MyQAReviewedReportView
        {
            get { return myQAReviewedReportView; }
            set { myQAReviewedReportView = value; }
        }
        /// <summary>
        /// Merged by DeltaViewForQAManagement rather than DeltaView, and its contents feed the QA
        /// management dynamic views.
        /// </summary>
        internal ReportView qAManagementReportView;
        public ReportView QAManagementReportView
        {
            get { return qAManagementReportView; }
            set { qAManagementReportView = value; }
        }
        internal ReportView qAManagementReportReviewView;
        public ReportView QAManagementReportReviewView
        {
            get { return qAManagementReportReviewView; }
            set { qAManagementReportReviewView = value; }
        }
        internal ReportView qAManagementReportReviewingView;
        public ReportView QAManagementReportReviewingView
        {
            get { return qAManagementReportReviewingView; }
            set { qAManagementReportReviewingView = value; }
        }
        internal ReportView qAManagementReportReviewedView;
        public ReportView QAManagementReportReviewedView
        {
            get { return qAManagementReportReviewedView; }
            set { qAManagementReportReviewedView = value; }
        }
        internal ReportView localReportsView;
        public ReportView LocalReportsView
        {
            get { return localReportsView; }
            set { localReportsView = value; }
        }
        /// <summary>
        /// Filled from the rejected report list by BuildDynamicViews, with one view per old dynamic
        /// view.
        /// </summary>
        internal DynamicViews dynamicViews;
        public DynamicViews DynamicViews
        {
            get { return dynamicViews; }
            set { dynamicViews = value; }
        }
        /// <summary>
        /// Built from QAPoolReportView, not from a download list.
        /// </summary>
        internal DynamicViews qAdynamicViews;
        public DynamicViews QADynamicViews
        {
            get { return qAdynamicViews;  }
            set { qAdynamicViews = value; }
        }
        internal DynamicViews qainboxDynamicViews;
        public DynamicViews QAinboxDynamicViews
        {
            get { return qainboxDynamicViews; }
            set { qainboxDynamicViews = value; }
        }
        internal DynamicViews qaoutboxDynamicViews;
        public DynamicViews QAOutboxDynamicViews
        {
            get { return qaoutboxDynamicViews; }
            set { qaoutboxDynamicViews = value; }
        }
        internal DynamicViews qamanagementDynamicViews;
        public DynamicViews QAManagementDynamicViews
        {
            get { return qamanagementDynamicViews; }
            set { qamanagementDynamicViews = value; }
        }

        /// <summary>
        /// The rejected view and the dynamic views are filled from the same oldRejectedReports
        /// list, each through its own filter.
        /// </summary>
        internal void BuildTempViews(KeyedList oldRejectedReports, ArrayList oldDynamicViews)
        {
            this.BuildRejectedView(oldRejectedReports);
            this.BuildDynamicViews(oldRejectedReports, oldDynamicViews);
        }

        /// <summary>
        /// The fixed views come first: nine of them. The four QA management views read from
        /// qaManagementReportsFromDownload and the rest read from qAReportsFromDownLoad. The four
        /// dynamic groups follow because they are filled from the views just built, not from the
        /// raw downloads.
        /// </summary>
        internal void BuildQATempViews(KeyedList qAReportsFromDownLoad,
                                       KeyedList qaManagementReportsFromDownload,
                                       ArrayList oldDynamicViews,
                                       ArrayList oldQaInboxDynamicViews,
                                       ArrayList oldQaOutboxDynamicViews,
                                       ArrayList oldQaManagementDynamicViews,
                                       KeyedList qaReviewerAccounts,
                                       KeyedList transcriptionistAccounts,
                                       KeyedList qaManagementAccounts, 
                                       int userId)
        {
            this.BuildQAPoolReportView(qAReportsFromDownLoad, userId, qaReviewerAccounts);
            this.BuildReviewerInBoxView(qAReportsFromDownLoad, userId, qaReviewerAccounts);
            this.BuildReviewerOutBoxView(qAReportsFromDownLoad, userId, qaReviewerAccounts);
            this.BuildMyQASubmissionsView(qAReportsFromDownLoad, userId, transcriptionistAccounts);
            this.BuildMyReviewedReportView(qAReportsFromDownLoad, userId, transcriptionistAccounts);
            this.BuildQAManagementReportView(qaManagementReportsFromDownload, userId, qaManagementAccounts);
            this.BuildQAManagementReportReviewView(qaManagementReportsFromDownload, userId, qaManagementAccounts);
            this.BuildQAManagementReportReviewingView(qaManagementReportsFromDownload, userId, qaManagementAccounts);
            this.BuildQAManagementReportReviewedView(qaManagementReportsFromDownload, userId, qaManagementAccounts);
            // The QA dynamic views draw on the pool view, so a report reaches them only if it
            // passed both the pool view's filter and its own.
            this.BuildQADynamicViews(this.QAPoolReportView, oldDynamicViews);
            // The inbox, outbox and management dynamic views are likewise filled from their
            // matching fixed views built above.
            this.BuildQAInboxDynamicViews(this.qAReviewerInBoxView, oldQaInboxDynamicViews);
            this.BuildQAOutboxDynamicViews(this.qAReviewerOutBoxView, oldQaOutboxDynamicViews);
            this.BuildQAManagementDynamicViews(this.qAManagementReportView, oldQaManagementDynamicViews);
        }

        internal void BuildRejectedView(KeyedList reports)
        {
            rejectedReportsView = new ReportView();
            PopulateView(reports, rejectedReportsView);
        }

        /// <summary>
        /// Like the other Build methods, this reassigns the field to a new view. The previous
        /// instance is not changed, so whoever holds it keeps its contents until a Delta call
        /// updates it.
        /// </summary>
        internal void BuildQAPoolReportView(KeyedList reports, int userId, KeyedList qaReviewerAccounts)
        {
            this.qAPoolReportView = new ReportQAPoolView(userId, qaReviewerAccounts);
            PopulateView(reports, this.qAPoolReportView);
        }

        internal void BuildReviewerInBoxView(KeyedList reports, int userId, KeyedList qaReviewerAccounts)
        {
            this.qAReviewerInBoxView = new ReportReviewerInboxView(userId, qaReviewerAccounts);
            PopulateView(reports, this.qAReviewerInBoxView);
        }

        internal void BuildReviewerOutBoxView(KeyedList reports, int userId, KeyedList qaReviewerAccounts)
        {
            this.qAReviewerOutBoxView = new ReportReviewerOutboxView(userId, qaReviewerAccounts);
            PopulateView(reports, this.qAReviewerOutBoxView);
        }

        internal void BuildMyQASubmissionsView(KeyedList reports, int userId, KeyedList transcriptionistAccounts)
        {
            this.myQASubmissionsView = new ReportQASubmissionsView(userId, transcriptionistAccounts);
            PopulateView(reports, this.myQASubmissionsView);
        }

        internal void BuildMyReviewedReportView(KeyedList reports, int userId, KeyedList transcriptionistAccounts)
        {
            this.myQAReviewedReportView = new ReportMyReviewedReportsView(userId, transcriptionistAccounts);
            PopulateView(reports, this.myQAReviewedReportView);
        }

        internal void BuildQAManagementReportView(KeyedList reports, int userId, KeyedList managerAccounts)
        {
            this.qAManagementReportView = new ReportQAManagementView(userId, managerAccounts);
            PopulateView(reports, this.qAManagementReportView);
        }

        internal void BuildQAManagementReportReviewView(KeyedList reports, int userId, KeyedList managerAccounts)
        {
            this.qAManagementReportReviewView = new ReportByStatusReviewView(userId, managerAccounts);
            PopulateView(reports, this.qAManagementReportReviewView);
        }

        internal void BuildQAManagementReportReviewingView(KeyedList reports, int userId, KeyedList managerAccounts)
        {
            this.qAManagementReportReviewingView = new ReportByStatusReviewingView(userId, managerAccounts);
            PopulateView(reports, this.qAManagementReportReviewingView);
        }

        internal void BuildQAManagementReportReviewedView(KeyedList reports, int userId, KeyedList managerAccounts)
        {
            this.qAManagementReportReviewedView = new ReportByStatusReviewedView(userId, managerAccounts);
            PopulateView(reports, this.qAManagementReportReviewedView);
        }

        /// <summary>
        /// Each old view's filter is cloned into a new view, and the views are added in the old
        /// list's order, which the index pairing in DeltaViews depends on.
        /// </summary>
        internal void BuildDynamicViews(KeyedList oldRejectedReports, ArrayList oldDynamicViews)
        {
            this.dynamicViews = new DynamicViews();
            foreach (ReportView view in oldDynamicViews)
            {
                ReportViewFilter filter = (ReportViewFilter)view.Filter.Clone();
                ReportView newView = new ReportView(filter);
                PopulateView(oldRejectedReports, newView);
                this.dynamicViews.Views.Add(newView);
            }
        }

        /// <summary>
        /// Same cloning and ordering as BuildDynamicViews; BuildQATempViews passes QAPoolReportView
        /// as the report source.
        /// </summary>
        internal void BuildQADynamicViews(KeyedList qAReportsFromDownLoad, ArrayList oldDynamicViews)
        {
            this.qAdynamicViews = new DynamicViews();
            foreach (ReportView view in oldDynamicViews)
            {
                ReportViewFilter filter = (ReportViewFilter)view.Filter.Clone();
                ReportView newView = new ReportView(filter);
                PopulateView(qAReportsFromDownLoad, newView);
                this.qAdynamicViews.Views.Add(newView);
            }
        }

        internal void BuildQAInboxDynamicViews(KeyedList qAReportsFromDownLoad, ArrayList oldDynamicViews)
        {
            this.qainboxDynamicViews = new DynamicViews();
            foreach (ReportView view in oldDynamicViews)
            {
                ReportViewFilter filter = (ReportViewFilter)view.Filter.Clone();
                ReportView newView = new ReportView(filter);
                PopulateView(qAReportsFromDownLoad, newView);
                this.qainboxDynamicViews.Views.Add(newView);
            }
        }

        internal void BuildQAOutboxDynamicViews(KeyedList qAReportsFromDownLoad, ArrayList oldDynamicViews)
        {
            this.qaoutboxDynamicViews = new DynamicViews();
            foreach (ReportView view in oldDynamicViews)
            {
                ReportViewFilter filter = (ReportViewFilter)view.Filter.Clone();
                ReportView newView = new ReportView(filter);
                PopulateView(qAReportsFromDownLoad, newView);
                this.qaoutboxDynamicViews.Views.Add(newView);
            }
        }

        internal void BuildQAManagementDynamicViews(KeyedList qAReportsFromDownLoad, ArrayList oldDynamicViews)
        {
            this.qamanagementDynamicViews = new DynamicViews();
            foreach (ReportView view in oldDynamicViews)
            {
                ReportViewFilter filter = (ReportViewFilter)view.Filter.Clone();
                ReportView newView = new ReportView(filter);
                PopulateView(qAReportsFromDownLoad, newView);
                this.qamanagementDynamicViews.Views.Add(newView);
            }
        }

        /// <summary>
        /// Adds each report that matches the filter, keyed by globalTelsarixReportId. A report
        /// whose match check or add throws is logged and skipped, so one bad report does not stop
        /// the rest.
        /// </summary>
        public void PopulateView(KeyedList reports, ReportView view)
        {
            foreach (SuperReport report in reports)
            {
                // try to avoid a crash on the populate
                try
                {
                    if (view.Filter.IsMatch(report))
                    {
                        // Keyed by globalTelsarixReportId, the same key the Delta methods use to
                        // compare views.
                        view.Add(report.Report.globalTelsarixReportId, report);
                    }
                }
                catch (Exception exc)
                {
                    Log.logEvent("Populate View:: Additions. " + exc.ToString());
                }
            }
        }

        /// <summary>
        /// Merges the rejected view, then pairs dynamic view i here with view i of
        /// targetDynamicViews. The target list needs at least as many views in the same order, and
        /// target views beyond this count are left untouched.
        /// </summary>
        public void DeltaViews(ReportView targetRejectedView, DynamicReportViews targetDynamicViews)
        {
            this.DeltaView(this.RejectedReportsView, targetRejectedView);
            ReportView sourceView;
            ReportView targetView;
            for (int i = 0; i < this.DynamicViews.Views.Count; i++)
            {
                sourceView = (ReportView)this.DynamicViews.Views[i];
                targetView = (ReportView)targetDynamicViews.Views[i];
                this.DeltaView(sourceView, targetView);
            }
        }

        /// <summary>
        /// The nine fixed views are merged first, with the management view going through
        /// DeltaViewForQAManagement so that status changes show up. Then each of the four dynamic
        /// groups is paired with its target by index, as in DeltaViews.
        /// </summary>
        public void QADeltaViews(ReportView targetQAPoolReportView, 
                                 ReportView targetQAReviewerInBoxView,
                                 ReportView targetQAPoolReviewerOutBoxView,
                                 ReportView targetQAReviewedReportsView,
                                 ReportView targetQAMySubmissionsView,
                                 ReportView targetQAManagementView,
                                 ReportView targetQAByStatusReviewView,
                                 ReportView targetQAByStatusReviewingView,
                                 ReportView targetQAByStatusReviewedView,
                                 QADynamicReportViews targetDynamicViews,
                                 QADynamicReportViews targetQAInboxDynamicViews,
                                 QADynamicReportViews targetQAOutboxDynamicViews,
                                 QADynamicReportViews targetQAManagementDynamicViews)
        {
            this.DeltaView(this.QAPoolReportView, targetQAPoolReportView);
            this.DeltaView(this.QAReviewerInBoxView, targetQAReviewerInBoxView);
            this.DeltaView(this.QAReviewerOutBoxView, targetQAPoolReviewerOutBoxView);
            this.DeltaView(this.MyQAReviewedReportView, targetQAReviewedReportsView);
            this.DeltaView(this.MyQASubmissionsView, targetQAMySubmissionsView);
            this.DeltaViewForQAManagement(this.QAManagementReportView, targetQAManagementView);
            this.DeltaView(this.QAManagementReportReviewView, targetQAByStatusReviewView);
            this.DeltaView(this.qAManagementReportReviewingView, targetQAByStatusReviewingView);
            this.DeltaView(this.QAManagementReportReviewedView, targetQAByStatusReviewedView);
            ReportView sourceView;
            ReportView targetView;
            
            for (int i = 0; i < this.QADynamicViews.Views.Count; i++)
            {
                sourceView = (ReportView)this.QADynamicViews.Views[i];
                targetView = (ReportView)targetDynamicViews.Views[i];
                this.DeltaView(sourceView, targetView);
            }
            for (int i = 0; i < this.QAinboxDynamicViews.Views.Count; i++)
            {
                sourceView = (ReportView)this.qainboxDynamicViews.Views[i];
                targetView = (ReportView)targetQAInboxDynamicViews.Views[i];
                this.DeltaView(sourceView, targetView);
            }
            for (int i = 0; i < this.QAOutboxDynamicViews.Views.Count; i++)
            {
                sourceView = (ReportView)this.qaoutboxDynamicViews.Views[i];
                targetView = (ReportView)targetQAOutboxDynamicViews.Views[i];
                this.DeltaView(sourceView, targetView);
            }
            for (int i = 0; i < this.QAManagementDynamicViews.Views.Count; i++)
            {
                sourceView = (ReportView)this.qamanagementDynamicViews.Views[i];
                targetView = (ReportView)targetQAManagementDynamicViews.Views[i];
                this.DeltaView(sourceView, targetView);
            }
             
        }

        /// <summary>
        /// Makes target hold the same report ids as source. Example: with target {A, B} and source
        /// {B, C}, A is removed with OnRowDeleted and C is inserted with OnRowInserted. B is kept
        /// as target's existing object, so changes inside B's source object are not copied.
        /// </summary>
        public void DeltaView(ReportView source, ReportView target)
        {
            //delete items in target not in source
           
           ArrayList deletions = new ArrayList();
            // Keys are collected first and removed afterwards, since removing from target inside
            // this foreach would change the collection being enumerated.
            foreach (SuperReport report in target)
            {
                // try to avoid a crash on the populate
                try
                {
                    if (!source.Contains(report.Report.globalTelsarixReportId))
                        deletions.Add(report.Report.globalTelsarixReportId);
                }
                catch (Exception exc)
                {
                    Log.logEvent("Delta View:: Deletions. " + exc.ToString());
                }
            }
           

            // The key cast assumes globalTelsarixReportId is a string.
            foreach (string key in deletions)
            {
                // The report is read before Remove so that the deleted event can carry it.
                SuperReport sr = (SuperReport)target[key];

                target.Remove(key);
                target.OnRowDeleted(new ViewEventArgs(sr));
            }
           
            //add items in source not in target
            foreach (SuperReport report in source)
            {
                // try to avoid a crash on the populate
                try
                {
                    // A report whose id lookup throws is logged and skipped, and the rest of the
                    // source is still merged.
                    if (!target.Contains(report.Report.globalTelsarixReportId))
                    {
                        target.Add(report.Report.globalTelsarixReportId, report);
                        target.OnRowInserted(new ViewEventArgs(report));
                    }
                }
                catch (Exception exc)
                {
                    Log.logEvent("Delta View:: Additions. " + exc.ToString());
                }
            }
        }

        /// <summary>
        /// Works like DeltaView but without the per-report error handling, and adds a second rule:
        /// a report present in both views with a different status is replaced by the source object.
        /// Example: target holds R with status X and source holds R with status Y. R is then
        /// deleted with OnRowDeleted, and the source's R is inserted with OnRowInserted.
        /// </summary>
        public void DeltaViewForQAManagement(ReportView source, ReportView target)
        {
            //delete items in target not in source
            ArrayList deletions = new ArrayList();
            ArrayList keyList = new ArrayList();

            // first, check if an item in the target does not exist in the source -> delete
            foreach (SuperReport report in target)
            {
                if (!source.Contains(report.Report.globalTelsarixReportId))
                    deletions.Add(report.Report.globalTelsarixReportId);
            }

            foreach (string key in deletions)
            {
                SuperReport sr = (SuperReport)target[key];

                target.Remove(key);
                target.OnRowDeleted(new ViewEventArgs(sr));
            }

            // Cleared so the same list can collect the keys of status-changed reports.
            deletions.Clear();

            // 2nd pass, compare reports in target with source's report
            // if the status has changed then Delete this report from target
            // and add the new one from the source

            foreach (SuperReport sourceReport in source)
            {
                // New reports can be added at once, but a status-changed report still has its old
                // entry, so its source object is queued in keyList until that entry is removed.
                if (!target.Contains(sourceReport.Report.globalTelsarixReportId))
                {
                    target.Add(sourceReport.Report.globalTelsarixReportId, sourceReport);
                    target.OnRowInserted(new ViewEventArgs(sourceReport));
                }
                else
                {
                    // report exists in Target
                    SuperReport targetReport = (SuperReport)target[sourceReport.Report.globalTelsarixReportId];
                    // Only status is compared; any other difference between the two objects leaves
                    // the target's report in place.
                    if (targetReport.Report.status != sourceReport.Report.status)
                    {
                        // we need to delete this guy
                       
                        deletions.Add(targetReport.Report.globalTelsarixReportId);
                        keyList.Add(sourceReport);
                    }

                }
            }


            // Removing the old entries first keeps the later Add calls from meeting a key that is
            // already present.
            foreach (string key in deletions)
            {
                SuperReport sr = (SuperReport)target[key];

                target.Remove(key);
                target.OnRowDeleted(new ViewEventArgs(sr));
            }

            // now add the source reports

            foreach (SuperReport sr in keyList)
            {
                // Replacements are inserted as the source objects, so the target now holds the
                // updated status.
                target.Add(sr.Report.globalTelsarixReportId, sr);
                target.OnRowInserted(new ViewEventArgs(sr));
            }
        }
        
        
    }
}
