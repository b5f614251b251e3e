/*
 * Ordered map from keys to values. A Hashtable serves key lookups, and an ArrayList keeps the
 * values in insertion order for indexing, enumeration and sorting. Add, Insert, Remove, Clear and
 * the key indexer update both containers. Members that would change the list by index alone throw.
 * The list holds values rather than keys, so finding a key's position goes through value equality.
 */
using System;
using System.Collections;

namespace IxneLia.SharedCodeCS.Util
{
	[Serializable]
	public class KeyedList : ICollection, IEnumerable, IList, ICloneable
	{
		private Hashtable hashtable = new Hashtable();
		private ArrayList arraylist = new ArrayList();

		//IList properties
		public int Count
		{
			get { return arraylist.Count; }
		}
		public bool IsSynchronized
		{
			get { return false; }
		}
		public object SyncRoot
		{
			get { return hashtable; }
		}
		/// <summary>
		/// Copies the hashtable's DictionaryEntry pairs in hash order, whereas enumeration yields
		/// values in list order.
		/// </summary>
		public void CopyTo( Array array, int idx )
		{
			hashtable.CopyTo( array, idx );
		}
		public IEnumerator GetEnumerator()
		{
			return arraylist.GetEnumerator();
		}
		/// <summary>
		/// Both containers are copied, but the keys and values themselves are shared with the
		/// original.
		/// </summary>
		public object Clone()
		{
			KeyedList c = (KeyedList)this.MemberwiseClone();
			c.arraylist = (ArrayList)this.arraylist.Clone();
			c.hashtable = (Hashtable)this.hashtable.Clone();
			return c;
		}

		/// <summary>
		/// Sorting reorders only the list. Key lookups are unaffected, and IndexOf then reports the
		/// new positions.
		/// </summary>
		public virtual void Sort()
		{
			this.arraylist.Sort();
		}

		public virtual void Sort( IComparer comparer )
		{
			this.arraylist.Sort( comparer );
		}

		//IKeyedList properties
		public bool IsFixedSize
		{
			get { return false; }
		}

		public bool IsReadOnly
		{
			get { return false; }
		}

		//IKeyedList methods
		public int Add( object key )
		{
			throw new Exception( "Not supported, KeyList requires a key, call Add( object key, object value )" );
		}
		/// <summary>
		/// The hashtable is updated first, so a duplicate or null key throws before the list is
		/// touched and the two stay in step.
		/// </summary>
		public void Add( object key, object value )
		{
			hashtable.Add( key, value );
			arraylist.Add( value );
		}
		public void Clear()
		{
			hashtable.Clear();
			arraylist.Clear();
		}
		public bool Contains( object key )
		{
			return hashtable.Contains( key );
		}
		public bool ContainsValue( object value )
		{
			return hashtable.ContainsValue( value );
		}
		/// <summary>
		/// Looks up the key's value, then returns the first list element equal to it. If keys a and
		/// b both hold "x", IndexOf(b) returns 0. A missing key yields null, which matches no
		/// non-null element, so the result is -1.
		/// </summary>
		public int IndexOf( object key )
		{
			object item = hashtable[key];
			int idx = 0;
			foreach( object temp in arraylist )
			{
				if( temp.Equals( item ) )
				{
					return idx;
				}
				idx++;
			}
			return -1;
		}
		public void Insert( int idx, object key )
		{
			throw new Exception( "Not implemented, KeyList requires a key, call Insert (int idx, object key, object value)" );
		}
		/// <summary>
		/// An idx equal to Count appends the value.
		/// </summary>
		public void Insert( int idx, object key, object value )
		{
			if( idx > this.Count )
				throw new ArgumentOutOfRangeException( "index" );

			hashtable.Add( key, value );
			arraylist.Insert( idx, value );
		}
		/// <summary>
		/// An unknown key gives IndexOf -1, so RemoveAt throws before the hashtable is changed.
		/// </summary>
		public void Remove( object key )
		{
			this.arraylist.RemoveAt(this.IndexOf( key ));
			this.hashtable.Remove( key );
		}
		public void RemoveAt( int idx )
		{
			if( idx > Count - 1 || idx < 0 )
				throw new ArgumentOutOfRangeException( "index: " + idx );

			throw new Exception( "Not implemented" );
		}
		public object this[int idx]
		{
			get
			{
				return arraylist[idx];
			}
			set
			{
				if( ( idx < 0 ) || ( ( idx ) >= Count ) )
					throw new ArgumentOutOfRangeException( "index" );
				throw new Exception( "Not implemented, KeyList requires a key" );
			}
		}
		//IKeyedList
		public object this[object key]
		{
			get
			{
				return hashtable[key];
			}
			// An existing key has its value replaced in place at the same position. A new key is
			// appended through Add.
			set
			{
				if( hashtable.Contains( key ) )
				{
					arraylist[IndexOf( key )] = value;
					hashtable[key] = value;
				}
				else
					Add( key, value );
			}
		}
		/// <summary>
		/// Returns a copy, so a caller's changes cannot put the list out of step with the
		/// hashtable.
		/// </summary>
		public ArrayList GetArrayList()
		{
			ArrayList list = (ArrayList)arraylist.Clone();
			return list;
		}
		/// <summary>
		/// Keys and Values come from the hashtable, so they follow hash order, not list order.
		/// </summary>
		public ICollection Keys
		{
			get
			{
				return hashtable.Keys;
			}
		}
		public ICollection Values
		{
			get
			{
				return hashtable.Values;
			}
		}
	}
}
