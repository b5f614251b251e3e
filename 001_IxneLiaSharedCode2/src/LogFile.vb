Imports System
Imports System.IO
Imports System.Threading
''' <summary>
''' Creates a log file
''' 
''' handles LogLevels Essential and Verbose
''' 
''' </summary>
''' <remarks></remarks>
Public Class LogFile

    Private _fileLoc As String
    Private _lockObject As Object = New Object
    Private _autoClean As Config.YesNoOption = Config.YesNoOption.Undefined

    Public Enum LogLevel
        Essential = 0
        Verbose = 1
        ' The names the other parts log with; each is written as Essential or Verbose.
        INFO = Essential
        [ERROR] = Essential
        LOG_ESSENTIAL = Essential
        DEBUG = Verbose
        PROD_DEBUG = Verbose
        Detailed = Verbose
        LOG_VERBOSE = Verbose
    End Enum


    Private _logLevel As LogLevel
    Private _maxSize As Integer
    ''' <summary>
    ''' Bytes kept by Clean, and the size below which Clean does nothing.
    ''' </summary>
    Private _minSize As Integer = 30000
    Private _writer As StreamWriter
    Private _ignoreCleanupCounter As Integer

    ''' <summary>
    ''' Falls through and returns 0 when the size cannot be read, so no automatic clean is
    ''' triggered.
    ''' </summary>
    Private ReadOnly Property FileSize() As Integer
        Get
            Try
                Return FileUtil.GetFileSize(_fileLoc)
            Catch ex As Exception
                ' did not find log file for some reason
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Folder creation errors reach the caller. Level defaults to Verbose and AutoClean to Yes when
    ''' Config has no value.
    ''' </summary>
    Sub New(ByVal filePath As String)

        ' Create an error log path for troubleshooting
        ' Don't handle errors here, the developer should always know
        ' if this fails.
        If Not FileUtil.FolderExists(FileUtil.GetFilePath(filePath)) Then
            Directory.CreateDirectory(FileUtil.GetFilePath(filePath))
        End If

        _fileLoc = filePath

        _logLevel = Config.getEnumSetting("LogFile", "Level", GetType(LogLevel), LogLevel.Verbose)
        'Default value
        _autoClean = Config.getYesNoSetting("LogFile", "AutoClean", Config.YesNoOption.Yes)
    End Sub

    ''' <summary>
    ''' MsgBox is modal, so a failure inside Clean or logEvent blocks the calling thread until the
    ''' box is dismissed.
    ''' </summary>
    Private Sub ShowError(ByVal message As String)
        Console.WriteLine(message)
        MsgBox(message, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Log File Error")
    End Sub

    Public Sub Delete()
        Try
            IO.File.Delete(_fileLoc)
        Catch ex As Exception
            Throw New Exception("Unable to delete log file. " & ex.Message, ex)
        End Try
    End Sub


    ''' <summary>
    ''' Keeps only the last _minSize bytes: rename to .archive, read its tail, write it as a new
    ''' log, delete the archive. The cut can fall mid-line, so the first kept line may be partial.
    ''' </summary>
    Public Sub Clean()

        ' Preserve a specified number of log entries
        ' in a specially created tmpLog file.
        Dim size As Integer
        Try
            size = FileUtil.GetFileSize(_fileLoc)
            ' Do not waste resources cleaning up a smallish file
            If size < _minSize Then Return
        Catch ex As Exception
            ShowError("Unable to determine the size of the current log file. " + ex.Message + vbCrLf + "Log file was not cleaned.")
            Exit Sub
        End Try


        ' Delete any existing archive file and archive this file
        ' if this process fails, bail we'll try again later
        Try
            ' A leftover archive from an earlier failed pass is removed first, because File.Move
            ' fails when the target exists.
            If FileUtil.FileExists(_fileLoc + ".archive") Then
                File.Delete(_fileLoc + ".archive")
            End If
            File.Move(_fileLoc, _fileLoc + ".archive")
        Catch ex As Exception
            ' If we fail here then new entries from the app to the log file
            ' will generate errors probably, but error are trapped in the log
            ' class themselves. This gives us a chance to try again later.
            ShowError("Unable to archive of the current log file. " + ex.Message + vbCrLf + "Log file was not cleaned.")
            Exit Sub
        End Try

        ' Lop off the older entries and add them to the new empty log file
        Dim fsRead As FileStream = Nothing
        Dim binRead As BinaryReader = Nothing
        Dim blob As Byte()
        Try
            fsRead = New FileStream(_fileLoc + ".archive", FileMode.Open)
            ' size was measured before the move. For example, a 100000-byte log seeks to 70000 and
            ' keeps the last 30000 bytes.
            fsRead.Seek(size - _minSize, SeekOrigin.Begin)
            binRead = New BinaryReader(fsRead)
            blob = binRead.ReadBytes(_minSize)

        Catch ex As Exception
            ' if any error occurred here, rename the tmpLog file back
            ' to the original log file to avoid losing the lot of it
            ' because there is no handy tmp log file.
            Try
                ' The archive is only moved back when no new log has appeared in its place, so
                ' newer entries are never overwritten.
                If (FileUtil.FileExists(_fileLoc + ".archive") And Not FileUtil.FileExists(_fileLoc)) Then
                    File.Move(_fileLoc + ".archive", _fileLoc)
                End If
            Catch exInner As Exception
                ShowError("Unable to recover archived log file. The archived log file might have been lost. " + ex.Message + vbCrLf + vbCrLf + _
                    "This will not affect your use of TouchType. A new log file will be created for you.")
                Exit Sub
            End Try

            ShowError("Error while archiving log file. " + ex.Message + vbCrLf + "The log file was not modified.")
            Return
        Finally
            If fsRead IsNot Nothing Then fsRead.Close()
            If binRead IsNot Nothing Then binRead.Close()
        End Try

        Dim fsWrite As FileStream = Nothing
        Dim binWrite As BinaryWriter = Nothing
        Try
            ' FileMode.Create truncates anything written to the log path since the move.
            fsWrite = New FileStream(_fileLoc, FileMode.Create, FileAccess.Write)
            binWrite = New BinaryWriter(fsWrite)
            binWrite.Seek(0, SeekOrigin.Begin)
            binWrite.Write(blob)

            ' Delete the archive file
            ' if we fail to delete the file move that way too on the next pass through
            If (FileUtil.FileExists(_fileLoc + ".archive")) Then
                File.Delete(_fileLoc + ".archive")
            End If
        Catch ex As Exception
            ' If this fails we lose the last bit of our log entries and should switch
            ' the backup file to the existing file and use the existing file so as not to lose them.
            Try
                If (FileUtil.FileExists(_fileLoc + ".archive") And Not FileUtil.FileExists(_fileLoc)) Then
                    File.Move(_fileLoc + ".archive", _fileLoc)
                End If
            Catch exInner As Exception
                ShowError("Unable to recover archived log file. The archived log file might have been lost. " + ex.Message + vbCrLf + vbCrLf + _
    "This will not affect your use of TouchType. A new log file will be created for you.")
            Exit Sub
            End Try

            ShowError("Unable to save the last few entries of the archived log file into the new log file. " + ex.Message + vbCrLf + vbCrLf + "This will not affect your use of TouchType.")
            Exit Sub
        Finally
            If fsWrite IsNot Nothing Then fsWrite.Close()
            If binWrite IsNot Nothing Then binWrite.Close()
        End Try
    End Sub


    Public Property Level() As LogLevel
        Get
            Return _logLevel
        End Get

        Set(ByVal Value As LogLevel)
            Select Case Value
                Case LogLevel.Essential
                    ' The change is written at Essential so it always appears, and it is written
                    ' before _logLevel switches.
                    If (_logLevel = LogLevel.Verbose) Then logEvent("LOG MODE CHANCED TO ESSENTIAL", LogLevel.Essential)
                Case LogLevel.Verbose
                    If (_logLevel = LogLevel.Essential) Then logEvent("LOG MODE CHANCED TO VERBOSE", LogLevel.Essential)
            End Select
            _logLevel = Value
        End Set
    End Property

    Public Property MaxSize() As Integer
        Get
            ' Set a default if it is not respecified in the ini file
            If _maxSize = 0 OrElse _maxSize < (_minSize / 1000) Then
                _maxSize = Config.getIntegerSetting("LogFile", "MaxSize", 5000)
            End If
            Return _maxSize
        End Get

        Set(ByVal Value As Integer)
            ' Persisted so that later LogFile instances pick up the same limit.
            _maxSize = Value
            Config.SetSetting("LogFile", "MaxSize", Value.ToString)
        End Set
    End Property

    Public Property AutoClean() As Boolean
        Get
            Return (Config.YesNoOptionToBoolean(_autoClean))
        End Get

        Set(ByVal Value As Boolean)
            _autoClean = Config.BooleanToYesNoOption(Value)
            Config.SetSetting("LogFile", "AutoClean", _autoClean.ToString())
        End Set
    End Property


    Public Property Path() As String
        Get
            Return _fileLoc
        End Get
        Set(ByVal value As String)
            _fileLoc = value
        End Set
    End Property

    ''' <summary>
    ''' Re-enters the same lock in the three-argument overload; Monitor locks are reentrant on the
    ''' owning thread.
    ''' </summary>
    Public Sub logEvent(ByVal text As String, ByVal requiredLevel As LogFile.LogLevel)
        Try
            SyncLock _lockObject
                Me.logEvent(text, requiredLevel, True)
            End SyncLock
        Catch ex As Exception
            ' Don't let it blow up in the callers face
        End Try
    End Sub

    Public Sub logEvent(ByVal text As String, ByVal requiredLevel As LogFile.LogLevel, ByVal throwEx As Boolean)
        Try
            SyncLock _lockObject

                Dim write As Boolean = False

                ' determine if the message is going to make it into the log or not
                If requiredLevel = LogLevel.Verbose And _logLevel = LogLevel.Verbose Then
                    write = True
                ElseIf requiredLevel = LogLevel.Essential Then
                    write = True
                End If

                ' The first five calls, counting filtered ones, skip the size check. After that
                ' every call checks until a Clean resets the counter.
                _ignoreCleanupCounter += 1
                If _ignoreCleanupCounter > 5 Then
                    If MaxSize > 0 Then
                        ' FileSize/1000 is in KB. With the default MaxSize of 5000, cleaning
                        ' starts once the file passes 5,000,000 bytes.
                        If (FileSize / 1000) > MaxSize Then
                            Debug.WriteLine("AUTOMATICALLY CLEANING LOG FILE")
                            System.Threading.Thread.Sleep(500)
                            Clean()
                            _ignoreCleanupCounter = 0
                        End If
                    End If
                End If
                ' write the log entry
                If write Then
                    Dim threadName As String = Thread.CurrentThread.Name
                    If threadName = "" Then threadName = "NoName"
                    Try
                        ' The writer is opened and closed for each entry, so no handle from this
                        ' class stays on the file between entries when Clean moves it.
                        _writer = File.AppendText(_fileLoc)
                        ' Date right-aligned in 10 characters and 12-hour time with AM/PM in 12,
                        ' then " [thread] - text".
                        _writer.WriteLine("{0,10:MM/dd/yyyy}{0,12:hh:mm:ss tt}{1,1}", Now(), " [" + threadName + "] - " + text)
                    Catch ex As Exception
                        ' The rethrow lands in the outer Catch and is dropped; ShowError only runs
                        ' when throwEx is False.
                        If throwEx Then Throw ex
                        ShowError("Unable to add entry to log file. " + ex.ToString())
                    Finally
                        If _writer IsNot Nothing Then
                            _writer.Close()
                            Debug.WriteLine(Now.ToLongTimeString() + " [" + threadName + "] - " + text)
                        End If
                    End Try
                End If
            End SyncLock
        Catch ex As Exception
            ' Don't let it blow up in the callers face
        End Try
    End Sub

End Class
