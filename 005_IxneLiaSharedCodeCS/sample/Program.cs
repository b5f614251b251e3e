using System;

namespace IxneLiaApplicationSampleProgram
{
	/// <summary>
	/// Starts the library's sample application: splash with the startup steps, main window, exit.
	/// </summary>
	static class Program
	{
		[STAThread]
		static void Main()
		{
			IxneLia.SharedCodeCS.Util.IxneLiaApplicationSample.Main();
		}
	}
}
