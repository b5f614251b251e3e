using System;
using System.Collections;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
	/// <summary>
	/// Summary description for CorruptReportsEventArgs.
	/// </summary>
	public class CorruptReportsEventArgs : EventArgs
	{
		/// <summary>
		/// Holds the file names of damaged reports; starts empty, so handlers see an empty list
		/// rather than null.
		/// </summary>
		public ArrayList Filenames = new ArrayList();

		public CorruptReportsEventArgs() {}
	}
}
