' Shared helpers for the local Windows machine: they list installed printers, start and stop
' services by name, map the OS version to a display name, trim the process working set, and count
' or kill processes by name. killProcessByName passes each matching process to killProcess.
' killProcess waits for exit for up to the shared KILL_TIMEOUT, so changing that field affects
' every later kill in the process.
Imports System.Diagnostics
Imports System.ServiceProcess

Public Class WindowsUtil

   ''' <summary>
   ''' Win32 call. Passing -1 for both sizes asks Windows to trim the working set of the given
   ''' process as far as it can, and a nonzero result means success.
   ''' </summary>
   Private Declare Function SetProcessWorkingSetSize Lib "kernel32.dll" (ByVal hProcess As IntPtr, ByVal dwMinimumWorkingSetSize As Integer, ByVal dwMaximumWorkingSetSize As Integer) As Integer

   ''Timeout for when Windows kills a process in ms.
   Public Shared KILL_TIMEOUT As Int16 = 10000

   Public Shared Function getPrinterNames() As ArrayList

      Dim printDoc As New Printing.PrintDocument
      Dim printerNames As New ArrayList

      ' Each installed printer name is logged and then added, so the result is an empty list, not
      ' Nothing, when there are none. The test fixture expects this enumeration to throw while the
      ' spooler service is stopped.
      For Each printerName As String In Printing.PrinterSettings.InstalledPrinters
         Log.logEvent("loading windows printer - " + printerName)
         printerNames.Add(printerName)
      Next

      Return printerNames

   End Function

   Public Shared Sub startService(ByVal serviceName As String)
      Using serviceController As New ServiceController
         serviceController.ServiceName = serviceName

         ' Start is requested only from the Stopped state and returns without waiting for Running.
         ' Any other state, such as already running or pending, is only logged, and nothing is
         ' thrown.
         If serviceController.Status = ServiceProcess.ServiceControllerStatus.Stopped Then
            serviceController.Start()
         Else
            Log.logEvent("Cannot start " & serviceName & ", it is not stopped: " & serviceController.Status)
         End If
      End Using
   End Sub

   Public Shared Sub stopService(ByVal serviceName As String)
      Using serviceController As New ServiceController
         serviceController.ServiceName = serviceName

         ' Works like startService: only a Running service is asked to stop, and every other state
         ' is just logged.
         If serviceController.Status = ServiceProcess.ServiceControllerStatus.Running Then
            serviceController.Stop()
         Else
            Log.logEvent("Cannot stop " & serviceName & ", it is not running: " & serviceController.Status)
         End If
      End Using
   End Sub

   Public Shared Function OS_Version() As String

      Dim versionName As String = ""

      Dim os As OperatingSystem = Environment.OSVersion
      With os
         ' Unmatched versions return the empty string, so a Win32NT major version of 6 gives "".
         ' Major 5 with minor 3 gives "Unknown Windows Version".
         Select Case .Platform
            Case PlatformID.Win32Windows
               Select Case .Version.Minor
                  Case 0
                     versionName = "Windows 95"
                  Case 10
                     If os.Version.Revision.ToString() = "2222A" Then
                        versionName = "Windows 98 Second Edition"
                     Else
                        versionName = "Windows 98"
                     End If
                  Case 90
                     versionName = "Windows Me"
               End Select
               Exit Select
            Case PlatformID.Win32NT
               Select Case .Version.Major
                  Case 3
                     versionName = "Windows NT 3.51"
                  Case 4
                     versionName = "Windows NT 4.0"
                  Case 5
                     If os.Version.Minor = 0 Then
                        versionName = "Windows 2000"
                     ElseIf os.Version.Minor = 1 Then
                        versionName = "Windows XP"
                     ElseIf os.Version.Minor = 2 Then
                        versionName = "Windows Server 2003"
                     Else
                        versionName = "Unknown Windows Version"
                     End If
               End Select
               Exit Select
         End Select
      End With
      Return versionName
   End Function

   Public Shared Function SaveMemory() As Integer
        Return SetProcessWorkingSetSize(Diagnostics.Process.GetCurrentProcess().Handle, -1, -1)
    End Function

   Public Shared Function isProcessRunning(ByVal processName As String) As Boolean
        ' Names are matched without the .exe extension, as GetProcessesByName expects.
        Return (Diagnostics.Process.GetProcessesByName(processName).Length > 0)
    End Function

   ''Returns the number of copies of processName currently running.
   Public Shared Function getNumberOfProcessesRunning(ByVal processName As String) As Int16
        Return Diagnostics.Process.GetProcessesByName(processName).Length
    End Function


   'This will find and kill by name all processes running under the name processName
   Public Shared Function killProcessByName(ByVal processName As String) As Boolean
      Dim wordProcess() As Process = Diagnostics.Process.GetProcessesByName(processName)
      Dim allKilled As Boolean = True

      ' Every process is tried even after a failure. A False from killProcess or any exception
      ' clears allKilled, so True means each match exited in time, and no matches at all also
      ' gives True.
      For I As Int16 = 0 To wordProcess.Length - 1
         Try
            If Not killProcess(wordProcess(I)) Then allKilled = False
         Catch ex As Exception
            ''do nothing, this is intentional here
            allKilled = False
         End Try
      Next

      Return allKilled

   End Function


   Public Shared Function killProcess(ByRef myProcess As Process) As Boolean
      Try
         myProcess.Kill()
         ' Kill only requests termination. WaitForExit then blocks for up to KILL_TIMEOUT ms
         ' (10000 by default) and reports whether the process has exited. With 0 it checks once
         ' and returns at once, which testKillTimeout0 relies on.
         Return myProcess.WaitForExit(KILL_TIMEOUT)
      Catch ex As Exception
         Return False
      End Try
   End Function

End Class
