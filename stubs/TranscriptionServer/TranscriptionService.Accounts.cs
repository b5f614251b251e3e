// Part of the stand-in for the transcription server: user accounts created, searched and associated with trans
// accounts as referring physicians. Created accounts become users of the store (without roles); an association
// keeps the account as a referring physician (PHYSICIAN_REFERRING, 2) of each trans account routed to.
using System;
using System.Linq;

namespace TranscriptionServer
{
    public partial class TranscriptionService
    {
        const int NotEnoughInformation = 202, IdAlreadyExists = 201;

        static Account WithoutPassword(Account a)
        {
            Account c = Copy(a);
            c.password = null;
            return c;
        }

        /// <summary>A new account with the next id and a creation date; without a username one is made of the names.</summary>
        public Account createAccount(Account Account_1)
        {
            if (Account_1 == null || string.IsNullOrEmpty(Account_1.lastName))
                throw new SoapFault(NotEnoughInformation, "An account needs at least a last name");
            Account a = Copy(Account_1);
            if (string.IsNullOrEmpty(a.username))
            {
                string name = ((a.firstName ?? "") + a.lastName).ToLowerInvariant();
                a.username = name;
                for (int i = 2; store.FindUser(a.username) != null; i++) a.username = name + i;
            }
            else if (store.FindUser(a.username) != null)
                throw new SoapFault(IdAlreadyExists, "The username " + a.username + " is taken");
            a.accountId = store.Users.Max(u => u.Account.accountId) + 1;
            a.active = true;
            a.creationDate = Store.Now();
            a.createdBy = User.Account.username;
            store.Users = store.Users.Concat(new[] { new User { Account = a, Roles = new Role[0], PreferredRules = new PreferredRule[0] } }).ToArray();
            return WithoutPassword(a);
        }

        /// <summary>Accounts whose first, middle and last names start with those given (when searching by name), at most maxRows.</summary>
        public Account[] searchAccounts(AccountSearchCriteria AccountSearchCriteria_1)
        {
            AccountSearchCriteria c = AccountSearchCriteria_1;
            var found = store.Users.Select(u => u.Account).Where(a => !c.searchByName
                || (Like(a.firstName, c.firstName) && Like(a.middleName, c.middleName) && Like(a.lastName, c.lastName)));
            return (c.maxRows > 0 ? found.Take(c.maxRows) : found).Select(WithoutPassword).ToArray();
        }

        /// <summary>Keeps the account as referring physician, with its fax routing, in each trans account of the user routed to.</summary>
        public void createReferringAccountAssociation(Account Account_1, AccountRouting[] arrayOfAccountRouting_2)
        {
            if (Account_1 == null || arrayOfAccountRouting_2 == null || arrayOfAccountRouting_2.Length == 0)
                throw new SoapFault(NotEnoughInformation, "An account and at least one routing are needed");
            User referring = store.Users.FirstOrDefault(u => u.Account.accountId == Account_1.accountId);
            if (referring == null) throw new SoapFault(IdDoesNotExist, "No account " + Account_1.accountId);
            foreach (AccountRouting r in arrayOfAccountRouting_2) UsersTransAccount(r.transAccount);
            foreach (AccountRouting r in arrayOfAccountRouting_2)
            {
                string id = referring.Account.accountId.ToString();
                Physician p = store.Physicians.FirstOrDefault(x => x.id == id && x.transAccount == r.transAccount);
                if (p == null)
                {
                    p = new Physician { id = id, transAccount = r.transAccount, physicianType = 2 };
                    store.Physicians = store.Physicians.Concat(new[] { p }).ToArray();
                }
                p.firstName = referring.Account.firstName;
                p.lastName = referring.Account.lastName;
                p.faxNumber = r.faxNumber;
                p.faxEnabled = r.faxingEnabled;
            }
        }
    }
}
