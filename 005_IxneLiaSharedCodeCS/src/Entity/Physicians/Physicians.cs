#region Using Directives
using System.Collections;
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.WebService;
using IxneLia.SharedCodeCS.Entity.TransAccounts;

#endregion

namespace IxneLia.SharedCodeCS.Entity.Physicians
{
  public class Physicians : LazyLoadedList
  {
    /// <summary>
    /// Trans account of this particular instance.
    /// </summary>
    internal SuperTransAccount transAccount;

    /// <summary>
    /// Default dictating physician of this particular instance.
    /// </summary>
    internal Physician defaultDictatingPhysician;

    /// <summary>
    /// The list of physicians local to the current network association.
    /// </summary>
    internal KeyedList localPhysicians = new KeyedList();

    /// <summary>
    /// Trans account of this particular instance.
    /// </summary>
    public SuperTransAccount TransAccount
    {
      get 
      {
        return transAccount;
      }
      set
      {
        transAccount = value;
      }
    }

    /// <summary>
    /// Default dictating physician of this particular instance.
    /// </summary>
    public Physician DefaultDictatingPhysician
    {
      get 
      {
        return defaultDictatingPhysician;
      }
      set
      {
        defaultDictatingPhysician = value;
      }
    }

    /// <summary>
    /// The list of physicians local to the current network association.
    /// </summary>
    public KeyedList LocalPhysicians
    {
      get { return localPhysicians; }
      set { localPhysicians = value; }
    }

    /// <summary>
    /// Reset the remote dictating physician list.
    /// </summary>
    public override void ResetRemoteList()
    {            
      remoteList = null;
    }

    /// <summary>
    /// Retrieves the physicians.
    /// </summary>
    /// <returns>Retrieves the physicians.</returns>
    public override AsynchRequestHandler GetList()
    {
      // The handler works on this instance. DoCall reads its local list and writes its remote
      // cache through that reference.
      AsynchRequestHandlerGetPhysicians handler = new AsynchRequestHandlerGetPhysicians();
      handler.TransWrapper = Managers.TransAccountManager.transWrapper;
      handler.Physicians = this;
      return handler;
    }  
  } 
  #region Asynch

  /// <summary>
  /// A class to handle an asynchronous call to get a list of physicians.
  /// </summary>
  public class AsynchRequestHandlerGetPhysicians : AsynchRequestHandler
  {            
    public KeyedList Result;
    public Physicians Physicians;

    #region AsynchRequestHandler members

    /// <summary>
    /// Handles the call performed when the remote object is called asynchronously.
    /// </summary>
    public override void DoCall()
    {
      // Local
      if (!Physicians.UseRemoteList)
      {
        // The local list is merged by physician id on every call and is never cached.
        Result = SuperPhysicianUtil.BuildDistinctList(
          Physicians.localPhysicians.GetArrayList());  
      }

      // Remote
      else
      {
        // Initialize the remote list
        ArrayList physicians;
        // The remote search runs only once. Later calls reuse remoteList until ResetRemoteList
        // clears it.
        if (!Physicians.IsRemoteListInitialized)
        {
          // The row limit is never lower than 1000. A trans account setting can only raise it, for
          // example a setting of 5000 gives 5000, while 200 or a missing setting (0) gives 1000.
          int dfMaxRows = 1000;
          PhysicianSearchCriteria srchCrit = new PhysicianSearchCriteria();
          srchCrit.transAccounts = new string[1];
          srchCrit.transAccounts[0] = Physicians.TransAccount.TransAccount.name;

          SuperTransAccount sta
            = Managers.TransAccountManager.GetTransAccount(
            Physicians.TransAccount.TransAccount.name);

          int srchCritMax
            = sta.Settings.GetSetting(
            TransAccountSettings.DataSetMaxResultsDictatingPhysicians, 0);
          if (srchCritMax > dfMaxRows)
          {
            dfMaxRows = srchCritMax;
          }

          srchCrit.maxRows = dfMaxRows;
          srchCrit.physicianType = IxneLia.SharedCodeCS.WebService.TransWrapper.PHYSICIAN_DICTATING;
          physicians =
            TransWrapper.SearchPhysicians(srchCrit);
          // remoteList is keyed by physician id, so the search results are stored by that id here.
          Physicians.remoteList = new KeyedList();
          foreach (Physician physician in physicians)
            Physicians.remoteList.Add(physician.id, new SuperPhysician(physician));
        }

        // Both the cached and the fresh remote lists go through the same id-based merge as the
        // local list.
        physicians = Physicians.remoteList.GetArrayList();                          
        Result = SuperPhysicianUtil.BuildDistinctList(physicians);  
      }      
    }   
    #endregion
  }
  #endregion
}
