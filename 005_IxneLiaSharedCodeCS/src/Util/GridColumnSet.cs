/*
 * Serializable named group of columns: a name, empty by default, plus an untyped ArrayList that
 * stays null until assigned. The getter returns that same list, so callers share it and can change
 * it.
 */
using System;
using System.Collections;

namespace IxneLia.SharedCodeCS.Util
{
	[Serializable]
	public class GridColumnSet
	{
		internal string name = "";
		internal ArrayList gridColumnArrayList;

		public GridColumnSet() {}

		public string Name
		{
			get
			{
				return this.name;
			}
			set
			{
				this.name = value;
			}
		}
		public ArrayList GridColumnArrayList
		{
			get
			{
				return this.gridColumnArrayList;
			}
			set
			{
				this.gridColumnArrayList = value;
			}
		}
	}
}
