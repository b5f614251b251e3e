''' <summary>
''' Logging reachable as SharedCode2.logEvent and, where this namespace is imported, unqualified;
''' it goes to the shared Log.
''' </summary>
Public Module Common

    Public Sub logEvent(ByVal text As String)
        Log.logEvent(text)
    End Sub

    Public Sub logEvent(ByVal text As String, ByVal requiredLevel As LogFile.LogLevel)
        Log.logEvent(text, requiredLevel)
    End Sub

    Public Function createLogEntry(ByVal text As String) As LogEntry
        Return Log.createLogEntry(text)
    End Function

End Module
