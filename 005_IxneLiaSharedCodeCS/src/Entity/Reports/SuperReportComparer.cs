/*
 * Supplies a non-generic IComparer type in the reports namespace whose Compare method takes any
 * two objects.
 */
using System;
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.Entity.Voices;
using System.Collections;
using System.Collections.Generic;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
	public class SuperReportComparer : IComparer
	{
		public int Compare(object x, object y)
		{
			throw new Exception("Not implemented");
		}
	}
}
