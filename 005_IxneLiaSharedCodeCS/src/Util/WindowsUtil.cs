/*
 * Reports whether another copy of the current executable is running in the same Windows session.
 * Processes are matched by the module file name without its extension.
 */
using System;
using System.Diagnostics;
using IxneLia.SharedCodeCS.Util;
using System.IO;
using IxneLia.SharedCode2;

namespace IxneLia.SharedCodeCS.Util
{
	public class WindowsUtil
	{
		public static bool OtherInstancesRunning()
		{
			Process currentProcess = Process.GetCurrentProcess();

			int sessionId = currentProcess.SessionId;
			String currentModuleName = currentProcess.MainModule.ModuleName;
			String processName = Path.GetFileNameWithoutExtension( currentModuleName );

			int counter = 0;
			while( true )
			{
				// Counted again after each wait, so instances that exit meanwhile are no longer counted.
				Process[] processes = Process.GetProcessesByName( processName );
				int i = 0;
				foreach (Process p in processes )
				{
					if (p.SessionId == sessionId)
					{
						i++;
					}
				}
				// The count includes this process, so more than one means another copy exists.
				// Counter values 0 to 5 each wait 10 s before recounting, so true comes after
				// about 60 s. False is returned as soon as only this process remains.
				if ( i > 1 )
				{
					if( counter == 6 )
						return true;
					counter ++;
					System.Threading.Thread.Sleep( 10000 );
				}
				else
					return false;
			}
		}
	}
}
