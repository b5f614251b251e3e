' Gives the program one shared log. Every call goes to a single LogFile in a Shared field, which
' starts at a default file under the common application-data folder and is replaced by
' setFilename. Level, MaxSize and autoClean pass through to whichever LogFile is current.
Imports System
Imports System.Environment
Public Class Log
#Region "properties"
    ' Initialize the module level log object to a temporary log file
    ' until a real one is given to us.
    Private Shared filename As String = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & _
            Config.AppPathNameForLog & "\\Logs\\Logfile.txt"

    ''' <summary>
    ''' Built when the class is first used, from the default path above.
    ''' </summary>
    Private Shared currentLog As LogFile = New LogFile(filename)

    Public Shared Property autoClean() As Integer
        Get
            Return currentLog.AutoClean
        End Get
        Set(ByVal source As Integer)
            currentLog.AutoClean = source
        End Set
    End Property


    ''' <summary>
    ''' Reports the size of the file at the path last given to setFilename, or the default path.
    ''' </summary>
    Public Shared ReadOnly Property fileSize() As Integer
        Get
            Return FileUtil.FileSize(filename)
        End Get
    End Property

    Public Shared Property MaxSize() As Integer
        Get
            Return currentLog.MaxSize
        End Get
        Set(ByVal source As Integer)
            currentLog.MaxSize = source
        End Set
    End Property

    Public Shared ReadOnly Property FilePath() As String
        Get
            Return filename
        End Get
    End Property


#End Region

#Region "Public Methods"
    Public Shared Sub setFilename(ByVal filename As String)
        Log.filename = filename
        ' The new LogFile re-reads its level and auto-clean setting from Config. A Level set on
        ' the old object is lost, while MaxSize and AutoClean were saved to Config by their
        ' setters and come back.
        currentLog = New LogFile(filename)
    End Sub

    Public Shared Sub logEvent(ByVal text As String, ByVal requiredLevel As LogFile.LogLevel)
        ' With throwEx True, a failed write is rethrown inside LogFile.logEvent and then swallowed
        ' by its outer handler, so neither an exception nor a message box reaches the caller.
        currentLog.logEvent(text, requiredLevel, True)
    End Sub

    Public Shared Sub logEvent(ByVal text As String)
        currentLog.logEvent(text, LogFile.LogLevel.Essential, True)
    End Sub

    Public Shared Function createLogEntry(ByVal text As String) As LogEntry
        ' The entry keeps the LogFile that is current now, so a later setFilename does not
        ' redirect it.
        Dim l As LogEntry = New LogEntry(currentLog, text)

        Return l
    End Function

    Public Shared Property Level() As LogFile.LogLevel
        Get
            Return currentLog.Level
        End Get
        Set(ByVal value As LogFile.LogLevel)
            currentLog.Level = value
        End Set
    End Property

    Public Shared Sub clean()
        currentLog.Clean()
    End Sub

#End Region
End Class
