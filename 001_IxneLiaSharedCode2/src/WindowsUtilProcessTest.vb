Imports NUnit.Framework

<TestFixture()> Public Class WindowsUtilProcessTest
    Inherits TempFolderTest

    ''' <summary>
    ''' Processes are found by name; killProcess ends one, killProcessByName every one of that
    ''' name. They run a copy of sleep under a name no other process has.
    ''' </summary>
    <Test()> Public Sub FindsAndKillsProcesses()
        Dim name As String = "sc2t" & (Now.Ticks Mod 100000000)
        Dim program As String = IO.Path.Combine(TempDir, name)
        IO.File.Copy("/bin/sleep", program)
        Dim start As New ProcessStartInfo(program, "60") With {.UseShellExecute = False}
        Dim first As Process = Process.Start(start)
        Dim second As Process = Process.Start(start)

        Assert.IsTrue(WindowsUtil.isProcessRunning(name))
        Assert.AreEqual(2, WindowsUtil.getNumberOfProcessesRunning(name))
        Assert.IsTrue(WindowsUtil.killProcess(first))
        Assert.AreEqual(1, WindowsUtil.getNumberOfProcessesRunning(name))

        Assert.IsTrue(WindowsUtil.killProcessByName(name))
        Assert.IsTrue(second.WaitForExit(5000))
        Assert.IsFalse(WindowsUtil.isProcessRunning(name))
    End Sub

End Class
