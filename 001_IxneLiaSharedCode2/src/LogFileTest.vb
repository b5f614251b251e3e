Imports NUnit.Framework

<TestFixture()> Public Class LogFileTest
    Inherits TempFolderTest

    ''' <summary>
    ''' At Essential only Essential entries are written, each as "date time [thread] - text"; a
    ''' timed entry ends with its elapsed time.
    ''' </summary>
    <Test()> Public Sub LevelsAndTimedEntries()
        Log.Level = LogFile.LogLevel.Essential
        Log.logEvent("kept")
        Log.logEvent("dropped", LogFile.LogLevel.Verbose)
        Dim entry As LogEntry = Log.createLogEntry("timed")
        entry.LogLevel = LogFile.LogLevel.Essential
        entry.Flush(" done")

        Assert.AreEqual(LogPath, Log.FilePath)
        Dim lines() As String = IO.File.ReadAllLines(LogPath)
        Assert.AreEqual(3, lines.Length)
        StringAssert.EndsWith("] - LOG MODE CHANCED TO ESSENTIAL", lines(0))
        StringAssert.IsMatch("^\d\d/\d\d/\d{4} \d\d:\d\d:\d\d [AP]M \[.+\] - kept$", lines(1))
        StringAssert.IsMatch(" - timed done \[\d\d:\d\d:\d\d(\.\d+)?\]$", lines(2))
    End Sub

    ''' <summary>
    ''' From the sixth entry on, a log over MaxSize KB is trimmed to its last 30000 bytes before
    ''' the entry is added.
    ''' </summary>
    <Test()> Public Sub TrimmedWhenOverMaxSize()
        IO.File.WriteAllText(LogPath, New String("#"c, 10000) & New String("-"c, 30000))
        Log.MaxSize = 30
        For i As Integer = 1 To 6
            Log.logEvent("entry " & i)
        Next

        Dim text As String = IO.File.ReadAllText(LogPath)
        Assert.IsFalse(text.Contains("#"))
        Assert.Less(text.Length, 30100)
        StringAssert.Contains("] - entry 1", text)
        StringAssert.EndsWith("] - entry 6", text.TrimEnd())
        Assert.IsFalse(IO.File.Exists(LogPath & ".archive"))
    End Sub

End Class
