/*
 * Drives IxneLiaApplication's static state machine directly, checking that an allowed change
 * raises Changed and that a refused change throws.
 */
using System;
using IxneLia.SharedCodeCS.Util;
using NUnit.Framework;

namespace IxneLia.SharedCodeCS.Util.Tests
{
	/// <summary>
	/// The application's state machine alone, without starting an application (no Word, no server).
	/// </summary>
	[TestFixture]
	public class IxneLiaApplicationStateTest
	{
		int changes;

		private void Changed(EventArgs e)
		{
			changes++;
		}

		[Test]
		public void AllowedChangeRaisesChanged()
		{
			// The starting state is set through state, not State, before the handler is attached,
			// so only the two assignments below are counted.
			IxneLiaApplication.state = IxneLiaApplication.ApplicationState.Idle;
			changes = 0;
			IxneLiaApplication.Changed += new IxneLiaApplication.ChangedEventHandler(Changed);
			try
			{
				IxneLiaApplication.State = IxneLiaApplication.ApplicationState.Configuring;
				IxneLiaApplication.State = IxneLiaApplication.ApplicationState.Idle;
			}
			finally
			{
				// Changed is reached through the class itself, so a handler left attached would
				// keep counting in later tests.
				IxneLiaApplication.Changed -= new IxneLiaApplication.ChangedEventHandler(Changed);
			}
			// Each allowed assignment raises Changed once: Idle to Configuring, then back to Idle,
			// gives 2.
			Assert.AreEqual(2, changes);
			Assert.AreEqual(IxneLiaApplication.ApplicationState.Idle, IxneLiaApplication.State);
		}

		[Test]
		[ExpectedException(typeof(Exception))]
		public void RefusedChangeThrows()
		{
			// Terminating to Busy is a change the State setter refuses, so it throws.
			IxneLiaApplication.state = IxneLiaApplication.ApplicationState.Terminating;
			IxneLiaApplication.State = IxneLiaApplication.ApplicationState.Busy;
		}
	}
}
