' SaveMemory passes -1 for both limits to the Win32 SetProcessWorkingSetSize, which asks Windows
' to trim this process's working set, and it returns the call's result.
Imports System

Public Class MemoryUtil
    Private Declare Function SetProcessWorkingSetSize Lib "kernel32.dll" (ByVal hProcess As IntPtr, ByVal dwMinimumWorkingSetSize As Integer, ByVal dwMaximumWorkingSetSize As Integer) As Integer

    Public Shared Function SaveMemory() As Integer
        Return SetProcessWorkingSetSize(System.Diagnostics.Process.GetCurrentProcess().Handle, -1, -1)
    End Function
End Class
