/*
 * Keeps one shared cache of scorecards and their reports, keyed by a numeric report name, and
 * tracks which entry is current. Load reads a SuperReport and a SuperScoreCard from storage. When
 * the stored card has no ScoreCard, Load builds one from the report's fields, then stores both
 * objects under the name and makes it current. FinishCurrent stamps and saves the current card,
 * then drops it from both caches and clears the current key. Every GetScoreCardManger call points
 * the manager back at a placeholder entry under key "0" whenever no current scorecard resolves.
 */
using System.Threading;
using System;
using System.Web.Services;
using System.Xml.Serialization;
using System.Collections.Generic;
using System.Windows.Forms;


using IxneLia.SharedCodeCS.Entity.Transcriptionists;
using IxneLia.SharedCodeCS.Entity.Metadata;
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.Entity.Voices;
using IxneLia.SharedCodeCS.Entity.Reports;
using IxneLia.SharedCodeCS.Entity.TransAccounts;
namespace IxneLia.SharedCodeCS.Entity.Score
{
    //Thread SafeSingleton Pattern
    public class ScoreCardManger
    {
        /// <summary>
        /// Only the Currentkey setter takes this lock; no other member uses it.
        /// </summary>
        private object syncObject = new object();
        ///
        /// DataBase
        ///
        private Dictionary<string, SuperScoreCard> ssDict = new Dictionary<string, SuperScoreCard>();
        /// <summary>
        /// Shares keys with ssDict, except that the placeholder "0" entry from init has a scorecard
        /// but no report here, so srCurrent yields null for it.
        /// </summary>
        private Dictionary<string, SuperReport> srDict = new Dictionary<string, SuperReport>();
        //////
        private static ScoreCardManger mScorecardManger = new ScoreCardManger();
        /// <summary>
        /// Null means no entry is current; ssCurrent and srCurrent then return null, and the next
        /// GetScoreCardManger call selects key "0".
        /// </summary>
        private string currentkey = null;
        //
        private ScoreCardManger()
        {
            mScorecardManger = this;
        }

        /// <summary>
        /// Runs init on every call, not just the first, so a manager whose current entry was
        /// finished is redirected to key "0" before it is returned.
        /// </summary>
        public static ScoreCardManger GetScoreCardManger()
        {
            init();
            return mScorecardManger;
        }

        private static void init()
        {
            SuperScoreCard Advancessc = mScorecardManger.ssCurrent;
            if (null == Advancessc)//if the superscorecard is not already loaded
            {

                // The placeholder card has transID, reportID and status 0, QAType 1 and IsDirty 1.
                // It is not loaded from storage.
                ScoreCard dumyAdvancescr = new ScoreCard();
                dumyAdvancescr.transID = 0;
                dumyAdvancescr.reportID = 0;
                dumyAdvancescr.status = 0;
                dumyAdvancescr.QAType = 1;
                Advancessc = new SuperScoreCard(dumyAdvancescr);
                Advancessc.IsDirty = 1;
                Advancessc.KeyName = "0";
                // If "0" already exists, the newly built placeholder is discarded and the stored
                // one becomes current again. It is added directly rather than through
                // AddSuperScoreCard, so no SaveEvent handler is attached.
                if (!mScorecardManger.ScoringDict.ContainsKey("0"))
                {
                    mScorecardManger.ScoringDict.Add("0", Advancessc);
                }
                mScorecardManger.Currentkey = "0";
            }
        }

        public Dictionary<string, SuperScoreCard> ScoringDict
        {
            get { return ssDict; }
        }

        public Dictionary<string, SuperReport> SrDict
        {
            get { return srDict; }
        }

        /// <summary>
        /// current ScoreCard,("0" indicates "Advance Scoring")
        /// </summary>
        public string Currentkey
        {
            set
            {
                lock (syncObject)
                {
                    currentkey = value;
                }
            }
            get { return currentkey; }
        }

        /// <summary>
        /// Returns null both when no key is set and when the key is missing from ssDict, because
        /// the indexer's KeyNotFoundException is swallowed.
        /// </summary>
        public SuperScoreCard ssCurrent
        {
            get
            {
                try
                {
                    if (currentkey != null)
                        return ssDict[currentkey];
                    else
                        return null;
                }
                catch
                {
                    return null;
                }
            }
        }

        public SuperReport srCurrent
        {
            get
            {
                try
                {
                    if (currentkey != null)
                        return srDict[currentkey];
                    else
                        return null;
                }
                catch
                {
                    return null;
                }
            }
        }

        public Boolean ContainsKeySS(string key)
        {
            return ssDict.ContainsKey(key);
        }

        public bool Load(string name)
        {
            return Load(name, true);
        }

        /// <summary>
        /// Returns false without touching the caches when name does not parse as a long (e.g.
        /// "12a") or when SuperReport.Load throws. A failing SuperScoreCard.Load is tolerated, and
        /// the card is rebuilt from the report instead. The name must not already be cached:
        /// Dictionary.Add throws ArgumentException on a duplicate key, and nothing here catches it.
        /// </summary>
        public bool Load(string name, bool isReadOnly)
        {
            SuperReport sr = null;
            try
            {
                long tempId = 0;
                // tempId only validates the name; the string itself is what the loaders receive
                // and what becomes the key.
                if (!long.TryParse(name, out tempId))
                {
                    //    no good
                    return false;
                }
                sr = SuperReport.Load(name);

            }
            catch
            {
                return false;
            }
            //origin
            SuperScoreCard ssc = null;

            try
            {
                ssc = SuperScoreCard.Load(name);
                // Only when isReadOnly is false is a loaded card reset to IsDirty 0. With the
                // default true, the loaded value is kept.
                if (!isReadOnly)
                    if (null != ssc)
                    {
                        ssc.IsDirty = 0;
                    }
            }
            catch
            { }
            ssc = scurbSuperScorecard(sr, ssc);

            ssc.KeyName = name;
            AddSuperScoreCard(name, ssc);
            AddSuperReport(name, sr);
            Currentkey = name;
            return true;
        }

        /// <summary>
        /// Supplies a new SuperScoreCard when ssc is null and a new ScoreCard when it has none, so
        /// KeyName can be set afterwards. An existing ScoreCard is returned unchanged, and sr must
        /// be non-null because its ReportEx is read.
        /// </summary>
        private SuperScoreCard scurbSuperScorecard(SuperReport sr, SuperScoreCard ssc)
        {
            if (ssc == null)
            {
                ssc = new SuperScoreCard();
            }
            if (ssc.ScoreCard == null)
            {
                ScoreCard scr = new ScoreCard();
                scr.originalMT = sr.ReportEx.releaseMT;
                scr.QACurrentRequestDate = sr.ReportEx.lastModifiedDate;
                scr.QANote = "";
                // int.Parse throws on non-numeric or out-of-range ids, and that exception
                // propagates out of Load.
                scr.reportID = int.Parse(sr.ReportEx.globalTelsarixReportId);
                scr.transID = int.Parse(sr.ReportEx.globalTelsarixTransId);
                scr.QAType = sr.ReportEx.QATypeIndicator;
                scr.transcriptionist = sr.ReportEx.transcriptionist.id;

                // New cards start at status 0; FinishCurrent sets 1.
                scr.status = 0;
                ssc.ScoreCard = scr;
            }
            return ssc;
        }

        /// <summary>
        /// Re-reads the current card from storage and replaces its ssDict entry under the same key,
        /// leaving srDict as it is. A current card is required, because ssCurrent.KeyName is read
        /// first.
        /// </summary>
        public bool ReLoadCurrentScoreCard()
        {
            string name = ssCurrent.KeyName;

            SuperScoreCard ssc = null;
            try
            {
                ssc = SuperScoreCard.Load(name);
                ssc.IsDirty = 0;

            }
            catch
            { }
            ssc.KeyName = name;
            // Removing first is required, since Dictionary.Add throws if the key still exists.
            removeSuperScorecard(name);
            AddSuperScoreCard(name, ssc);
            return true;

        }

        private void AddSuperScoreCard(string Key, SuperScoreCard ss)
        {
            // removeSuperScorecard detaches this handler again. A fresh delegate instance matches
            // the attached one because delegate equality compares target and method.
            ss.SaveEvent += new EventHandler<ScoringEventArg>(ss_SaveEvent);
            ssDict.Add(Key,ss);
            Currentkey = Key;
        }

        private void AddSuperReport(string Key, SuperReport sr)
        {
            srDict.Add(Key, sr);
        }

        void ss_SaveEvent(object sender, ScoringEventArg e)
        {
        }

        /// <summary>
        /// FinishReport
        /// </summary>
        public void FinishCurrent()
        {
            SuperScoreCard curss = ssCurrent;
            curss.IsDirty = 2;
            curss.ScoreCard.status = 1;
            // The format is two-digit month and day, a four-digit year, and a 12-hour time with
            // the culture's AM/PM designator.
            curss.ScoreCard.QACurrentScoringDate = System.DateTime.Now.ToString("MM/dd/yyyy h:mm:ss tt");
            SuperScoreCard.Save(curss);

            // Removal happens only after SuperScoreCard.Save returns; if Save throws, the card
            // stays cached and current.
            Remove(curss.KeyName);
        }

        private void Remove(string Key)
        {
            removeSuperScorecard(Key);
            removeSuperRepor(Key);
            if (Currentkey == Key) Currentkey = null;
        }

        /// <summary>
        /// Uses the indexer, so a key that is not cached throws KeyNotFoundException.
        /// </summary>
        private void removeSuperScorecard(string key)
        {
            SuperScoreCard ssc = ssDict[key];
            ssc.SaveEvent -= new EventHandler<ScoringEventArg>(ss_SaveEvent);
            ssDict.Remove(key);
        }

        private void removeSuperRepor(string key)
        {
            // Dictionary.Remove returns false for a missing key, so finishing the "0" placeholder,
            // which has no report, does not throw here.
            srDict.Remove(key);
        }
    }

    public class ScoringEventArg : EventArgs
    {
        public String keyName = null;
    }
}
