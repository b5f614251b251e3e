/*
 * Fetches the dictating physicians for a set of transcription accounts in one search and groups
 * the returned rows into SuperPhysician entries sorted with SuperPhysicianComparer. DoCall first
 * walks the accounts to collect their names for the search criteria and to raise the row limit to
 * the largest per-account setting. It then calls SearchPhysicians on the handler's transWrapper.
 * With includeDuplicates set, one entry is kept per id and account pair; otherwise rows that share
 * an id merge into one entry listing each account's fax number, fax flag and account name. The
 * caller sets transAccounts and includeDuplicates before DoCall and reads Result afterwards.
 */
namespace IxneLia.SharedCodeCS.Entity.TransAccounts
{
    using System;
    using System.Collections;
    using IxneLia.SharedCodeCS.Entity.Physicians;
    using IxneLia.SharedCodeCS.Managers;
    using IxneLia.SharedCodeCS.Util;
    using IxneLia.SharedCodeCS.WebService;

    /// <summary>
    /// Summary description for AsynchRequestHandlerGetDictatingPhysicians.
    /// </summary>
    public class AsynchRequestHandlerGetDictatingPhysicians : AsynchRequestHandler
    {
        /// <summary>
        /// Inputs are set by the caller before DoCall. Result is assigned only as the last step, so
        /// it stays null if DoCall throws, for example on an empty transAccounts.
        /// </summary>
        public TransAccount[] transAccounts;
        public bool           includeDuplicates;
        public ArrayList      Result;

        public override void DoCall()
        {
            // This is the floor for the row limit, and a per-account setting can only raise it.
            // For example, settings of 500 and 2500 give 2500. A missing setting reads as 0, so
            // settings of 0 and 500 leave the limit at 1000.
            int maxRows = 1000;

            // A null array and an empty array are both rejected.
            if (transAccounts == null || transAccounts.Length == 0)
            {
                throw new ApplicationException("transAccounts cannot be null.");
            }

            ArrayList superphysicians = new ArrayList();

            KeyedList physicianmap = new KeyedList(); // maps physician.id -> superphysician

            PhysicianSearchCriteria criteria = new PhysicianSearchCriteria();

            criteria.transAccounts = new string[transAccounts.Length];

            int i = 0;

            foreach (TransAccount transAccount in transAccounts)
            {
                criteria.transAccounts[i] = transAccount.name;

                SuperTransAccount superTransAccount = Managers.TransAccountManager.GetTransAccount(transAccount.name);

                // The highest value across all accounts wins, because one search serves every
                // account.
                int newMaxRows = superTransAccount.Settings.GetSetting(TransAccountSettings.DataSetMaxResultsDictatingPhysicians, 0);

                if (newMaxRows > maxRows)
                {
                    maxRows = newMaxRows;
                }

                i++;
            }

            criteria.physicianType = TransWrapper.PHYSICIAN_DICTATING;
            criteria.maxRows       = maxRows;

            ArrayList physicians = transWrapper.SearchPhysicians(criteria);

            // for every result from TransWrapper.SearchPhysicians...

            if (includeDuplicates)
            {
                ArrayList checkList = new ArrayList();
    
                foreach (Physician physician in physicians)
                {
                    // The key joins the id and the account name, so id "1" in account "demo" gives
                    // "1demo". The same id under another account is kept as a separate entry.
                    // checkList.Contains scans the list linearly for each row.
                    string checkString = physician.id + physician.transAccount;
    
                    if (! checkList.Contains(checkString))
                    {
                        checkList.Add(checkString);
                        SuperPhysician superPhysician = new SuperPhysician(physician);
                        superPhysician.faxNumbers.Add(physician.faxNumber);      
                        superPhysician.routingCodes.Add(physician.faxEnabled);
                        superPhysician.transAccounts.Add(physician.transAccount);  
    
                        superphysicians.Add(superPhysician);                      
                    }
                }
            }
            else
            {
                foreach (Physician physician in physicians)
                {
                    // The map is keyed by physician id. The first row for an id creates the entry.
                    // Later rows from a different account append to the three lists in step, so
                    // index n of faxNumbers, routingCodes and transAccounts describes the same
                    // account. A row whose account is already listed is dropped.
                    if (physicianmap.Contains(physician.id))
                    {
                        if (!((SuperPhysician)physicianmap[physician.id]).transAccounts.Contains(physician.transAccount))
                        {
                            ((SuperPhysician) physicianmap[physician.id]).faxNumbers.Add(physician.faxNumber);
                            ((SuperPhysician) physicianmap[physician.id]).routingCodes.Add(physician.faxEnabled);
                            ((SuperPhysician) physicianmap[physician.id]).transAccounts.Add(physician.transAccount);
                        }
                    }
                    else
                    {
                        SuperPhysician superPhysician = new SuperPhysician(physician);
                        superPhysician.faxNumbers.Add(physician.faxNumber);
                        superPhysician.routingCodes.Add(physician.faxEnabled);
                        superPhysician.transAccounts.Add(physician.transAccount);
                        physicianmap.Add(superPhysician.Physician.id, superPhysician);
                    }
                }

                // This replaces the empty list created at the start with the merged entries from
                // the map.
                superphysicians = physicianmap.GetArrayList();
            }

            // Both branches end here, so Result is always sorted whichever mode ran.
            superphysicians.Sort(new SuperPhysicianComparer());

            this.Result = superphysicians;
        }
    }
}
