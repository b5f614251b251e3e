/*
 * Abstract base that tracks a KeyedList field, remoteList. IsRemoteListInitialized is true once
 * that field is non-null, and UseRemoteList defaults to true. Subclasses supply ResetRemoteList
 * and GetList, which returns an AsynchRequestHandler.
 */
using System.Security.Permissions;
using System.Windows.Forms;
using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS.WebService;

namespace IxneLia.SharedCodeCS.Util
{
	public abstract class LazyLoadedList
	{
		internal bool useRemoteList = true;
		internal KeyedList remoteList = null;

		protected LazyLoadedList()
		{
		}

		public bool UseRemoteList
		{
			get
			{
				return this.useRemoteList;
			}
			set
			{
				this.useRemoteList = value;
			}
		}
		public bool IsRemoteListInitialized
		{
			get
			{
				return this.remoteList != null;
			}
		}

		public abstract void ResetRemoteList();
		public abstract AsynchRequestHandler GetList();
	}
}
