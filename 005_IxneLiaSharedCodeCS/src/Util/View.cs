/*
 * View is a KeyedList with RowInserted and RowDeleted events, each carrying the affected object in
 * ViewEventArgs.o. KeyedList never raises them, so code that adds or removes rows must call
 * OnRowInserted or OnRowDeleted itself.
 */
using System;

namespace IxneLia.SharedCodeCS.Util
{
	public class ViewEventArgs : EventArgs 
	{ 
		public object o = null;

		public ViewEventArgs( object o )
		{ 
			this.o = o; 
		}
	} 

	public class View : KeyedList
	{
		public View() : base()
		{ 
		}

		public delegate void RowInsertedEventHandler( object sender, ViewEventArgs e );
		public event RowInsertedEventHandler RowInserted;

		public virtual void OnRowInserted( ViewEventArgs e )
		{ 
			if (RowInserted != null) RowInserted(this, e); 
		} 

		public delegate void RowDeletedEventHandler( object sender, ViewEventArgs e );
		public event RowDeletedEventHandler RowDeleted;

		public virtual void OnRowDeleted( ViewEventArgs e )
		{ 
			if (RowDeleted != null) RowDeleted(this, e); 
		} 
	}
}
