/*
 * Serializable pair of a column name, empty by default, and an integer width, 0 by default,
 * exposed through read-write properties.
 */
using System;

namespace IxneLia.SharedCodeCS.Util
{
	[Serializable]
	public class GridColumn
	{
		internal string name = "";
		internal int width;

		public GridColumn() {}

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
		public int Width
		{
			get
			{
				return this.width;
			}
			set
			{
				this.width = value;
			}
		}
	}
}
