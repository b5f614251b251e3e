' Provides the shared base for file handlers: it keeps a handler's type, lifecycle state and
' folder settings, raises device and download events, and leaves file parsing to subclasses
' through ProcessFile and the worktype methods. Start moves the state from Starting to Started
' around launching two below-normal-priority threads, one running ReadFiles and one running
' PurgeVoiceFiles. Stop moves to Stopping and then either goes straight to Stopped or interrupts
' those threads. The Type property, the parameter reset and the duplicate-path list are guarded by
' one private lock object, whereas state changes lock the instance itself. Subclasses raise events
' through the protected On helpers, which report the handler as the sender.
Imports System.IO
Public MustInherit Class VoiceHandler
    ''' <summary>
    ''' Set once by the constructor and used to name the worker threads, for example
    ''' "Olympus4000_ReadFiles".
    ''' </summary>
    Private _type As Enumerations2.HandlerType
    ''' <summary>
    ''' Written only by the constructor and SetHandlerState, so HandlerStopped fires only for
    ''' changes made through SetHandlerState.
    ''' </summary>
    Private _state As Enumerations2.HandlerState
    ''' <summary>
    ''' Kept as text rather than Boolean; the Enabled getter parses it and treats an empty value as
    ''' False.
    ''' </summary>
    Private _enabled As String
    Private _workFolder As String
    Private _backupFolder As String
    Private _errorFolder As String
    Private _duplicatesFolder As String
    Private _externalSystem As String
    Private _includeRootFiles As Boolean
    Private _defaultBackupFolder As String
    Private _defaultErrorFolder As String
    Private _defaultDuplicatesFolder As String
    Protected _ignoreSubFoldersList As ArrayList
    ''' <summary>
    ''' Compared against Path.GetExtension results lowercased, so entries must be lowercase and
    ''' include the leading dot, such as ".wav", to match.
    ''' </summary>
    Protected _fileExtFilter As ArrayList
    Private _duplicateList As New System.Collections.Specialized.StringCollection
    ''' <summary>
    ''' Guards _type, the InitParameters reset and _duplicateList; SetHandlerState locks Me instead,
    ''' so it does not exclude holders of this lock.
    ''' </summary>
    Private _lockObject As New Object
    ''' <summary>
    ''' Each Begin call replaces this reference with a new thread, and Stop interrupts whichever
    ''' thread it holds at that moment.
    ''' </summary>
    Private _combForFilesT As System.Threading.Thread
    Private _purgeOldFilesT As System.Threading.Thread
    ''' <summary>
    ''' Stop reads this count, and while it is 0, Stop finishes at once without interrupting either
    ''' thread.
    ''' </summary>
    Private _threadcount As Integer
    Private processedCount As Integer

    '##############################################################################
    '# EVENT HANDLERS
    '##############################################################################
    Public Event HandlerStarted(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event HandlerStopped(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event DeviceDetected(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event DeviceRemoved(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event DeviceCommFailed(ByVal sender As Object, ByVal e As DeviceCommFailedEventArgs)
    Public Event FileDownloadStarted(ByVal sender As Object, ByVal e As DownloadEventArgs)
    Public Event FileDownloadCompleted(ByVal sender As Object, ByVal e As DownloadEventArgs)
    Public Event FileDownloadFailed(ByVal sender As Object, ByVal e As DownloadFailedEventArgs)
    Public Event FileDownloadTransactionComplete(ByVal sender As Object, ByVal e As TransactionEventArgs)

    ''' <summary>
    ''' Each On helper ignores its sender argument and raises the event with Me, so subscribers
    ''' always see the handler itself as the source.
    ''' </summary>
    Protected Sub OnDeviceDetected(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent DeviceDetected(Me, e)
    End Sub

    Protected Sub OnDeviceRemoved(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent DeviceRemoved(Me, e)
    End Sub

    Protected Sub OnDeviceCommFailed(ByVal sender As Object, ByVal e As DeviceCommFailedEventArgs)
        RaiseEvent DeviceCommFailed(Me, e)
    End Sub

    Protected Sub OnFileDownloadStarted(ByVal sender As Object, ByVal e As DownloadEventArgs)
        RaiseEvent FileDownloadStarted(Me, e)
    End Sub

    Protected Sub OnFileDownloadCompleted(ByVal sender As Object, ByVal e As DownloadEventArgs)
        RaiseEvent FileDownloadCompleted(Me, e)
    End Sub

    Protected Sub OnFileDownloadTransactionComplete(ByVal sender As Object, ByVal e As TransactionEventArgs)
        RaiseEvent FileDownloadTransactionComplete(Me, e)
    End Sub

    Protected Sub OnFileDownloadFailed(ByVal sender As Object, ByVal e As DownloadFailedEventArgs)
        RaiseEvent FileDownloadFailed(Me, e)
    End Sub

    ''' <summary>
    ''' Derives from CancelEventArgs so a subscriber can set Cancel; index and totalFiles stay 0
    ''' unless the three-argument constructor is used.
    ''' </summary>
    Public Class DownloadEventArgs
        Inherits System.ComponentModel.CancelEventArgs

        Public filePath As String
        Public totalFiles As Integer
        Public index As Integer
        Public Sub New()
            filePath = ""
            totalFiles = 0
            index = 0
        End Sub
        Public Sub New(ByVal filepath As String)
            Me.filePath = filepath
            Me.totalFiles = 0
            Me.index = 0
        End Sub
        Public Sub New(ByVal filepath As String, ByVal index As Integer, ByVal totalFiles As Integer)
            Me.filePath = filepath
            Me.totalFiles = totalFiles
            Me.index = index
        End Sub
    End Class

    ''' <summary>
    ''' Same shape as DownloadEventArgs plus the exception that caused the failure, which is Nothing
    ''' when built with the parameterless constructor.
    ''' </summary>
    Public Class DownloadFailedEventArgs
        Inherits System.ComponentModel.CancelEventArgs

        Public filePath As String
        Public totalFiles As Integer
        Public index As Integer
        Public exception As Exception
        Public Sub New()
            filePath = ""
            exception = Nothing
            totalFiles = 0
            index = 0
        End Sub
        Public Sub New(ByVal filepath As String, ByVal exception As Exception)
            Me.filePath = filepath
            Me.exception = exception
            Me.totalFiles = 0
            Me.index = 0
        End Sub
        Public Sub New(ByVal filepath As String, ByVal exception As Exception, ByVal index As Integer, ByVal totalFiles As Integer)
            Me.filePath = filepath
            Me.exception = exception
            Me.totalFiles = totalFiles
            Me.index = index
        End Sub
    End Class

    ''' <summary>
    ''' Cancellable; processedFileCount records how many files were handled before communication
    ''' failed and defaults to 0.
    ''' </summary>
    Public Class DeviceCommFailedEventArgs
        Inherits System.ComponentModel.CancelEventArgs

        Public exception As Exception
        Public processedFileCount As Integer
        Public Sub New()
            exception = Nothing
            processedFileCount = 0
        End Sub
        Public Sub New(ByVal exception As Exception)
            Me.exception = exception
            processedFileCount = 0
        End Sub
        Public Sub New(ByVal exception As Exception, ByVal processedFileCount As Integer)
            Me.exception = exception
            Me.processedFileCount = processedFileCount
        End Sub
    End Class

    ''' <summary>
    ''' Plain EventArgs, so unlike the other argument classes it offers no Cancel flag.
    ''' </summary>
    Public Class TransactionEventArgs
        Inherits EventArgs

        Public processedFileCount As Integer
        Public failedFileCount As Integer
        Public totalFileCount As Integer
        Public Sub New()
            processedFileCount = 0
            failedFileCount = 0
            totalFileCount = 0
        End Sub
        Public Sub New(ByVal processedFileCount As Integer, ByVal failedFileCount As Integer, ByVal totalFileCount As Integer)
            Me.processedFileCount = processedFileCount
            Me.failedFileCount = failedFileCount
            Me.totalFileCount = totalFileCount
        End Sub
    End Class

    Public Class DisplayErrorArgs
        Public ex As Exception
        Public message As String
        Public heading As String
        Public Sub New(ByVal message As String, ByVal ex As Exception, ByVal heading As String)
            Me.message = message
            Me.ex = ex
            Me.heading = heading
        End Sub
    End Class

    Private Delegate Sub addToActivityGridDelegate(ByRef listviewItemPtr As VoiceListViewItem)
    Private Delegate Sub RemoveListItemDelegate(ByVal filepath As String)
    Private Delegate Sub updateStatusBarDelegate(ByVal message As String)
    Private Delegate Sub outputToConsoleDelegate(ByVal message As String)
    Private Delegate Sub DisplayErrorDelegate(ByVal sender As Object, ByVal args As DisplayErrorArgs)

    ''' <summary>
    ''' Both accessors take _lockObject, so a read never overlaps a write from another thread.
    ''' </summary>
    Public Property Type() As Enumerations2.HandlerType
        Get
            SyncLock _lockObject
                Return _type
            End SyncLock
        End Get
        Set(ByVal value As Enumerations2.HandlerType)
            SyncLock _lockObject
                _type = value
            End SyncLock
        End Set
    End Property

    ''' <summary>
    ''' Read without a lock, so a caller on another thread may see a value that SetHandlerState is
    ''' about to replace.
    ''' </summary>
    Public ReadOnly Property State() As Enumerations2.HandlerState
        Get
            Return _state
        End Get
    End Property


    ''' <summary>
    ''' An empty string is first rewritten to "False". Only "true" in any casing or "1" gives True:
    ''' "TRUE" gives True, "yes" gives False. The setter stores Boolean.ToString, so it writes
    ''' "True" or "False".
    ''' </summary>
    Public Property Enabled() As Boolean
        Get
            If _enabled = "" Then
                _enabled = CStr(False)
            End If
            If Not _enabled Is Nothing AndAlso ((_enabled.ToLower = "true") OrElse (_enabled = "1")) Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            _enabled = value.ToString
        End Set
    End Property

    Public Property IncludeRootFiles() As Boolean
        Get
            Return _includeRootFiles
        End Get
        Set(ByVal value As Boolean)
            _includeRootFiles = value
        End Set
    End Property

    'Get ExtVoiceID (FileName without extension)
    Public Overridable Function GetExtVoiceID(ByVal filePath As String) As String
        ' Drops the folder and the last extension only, so "C:\in\A123.wav" gives "A123" and
        ' "A.B.wav" gives "A.B".
        Return Path.GetFileNameWithoutExtension(filePath)
    End Function

    'Get creation time
    Public Overridable Function GetDictationDate(ByVal filePath As String) As String
        'Set the dictation date to be the Date/Time the file was created on the Device
        Dim fileCreationDateTime As DateTime = File.GetCreationTime(filePath)
        ' Uses the local creation time in month/day/year order with 24-hour time and no zero
        ' padding, so minute 5 appears as "5" and not "05".
        Dim dictationDate As String = fileCreationDateTime.Month & "/" & fileCreationDateTime.Day & "/" & fileCreationDateTime.Year & " " & fileCreationDateTime.Hour & ":" & fileCreationDateTime.Minute & ":" & fileCreationDateTime.Second
        Return dictationDate
    End Function

    '# Parameter constructor
    Public Sub New(ByVal type As Enumerations2.HandlerType)
        ' Sets _state directly rather than through SetHandlerState, so construction does not raise
        ' HandlerStopped.
        _type = type
        _state = Enumerations2.HandlerState.Stopped
        _includeRootFiles = True
        InitParameters()
    End Sub

    ''' <summary>
    ''' Clears the string settings and the ignore list, but leaves _fileExtFilter, the default
    ''' folders and the duplicate list untouched.
    ''' </summary>
    Private Sub InitParameters()
        SyncLock _lockObject
            _enabled = ""
            _workFolder = ""
            _backupFolder = ""
            _errorFolder = ""
            _duplicatesFolder = ""
            _externalSystem = ""
            _ignoreSubFoldersList = Nothing
        End SyncLock
    End Sub

    ''' <summary>
    ''' Subclasses can override this to reload their settings; the base version only resets the
    ''' fields to empty.
    ''' </summary>
    Public Overridable Sub ReloadParameters()
        InitParameters()
    End Sub

    ''' <summary>
    ''' HandlerStopped is raised while the lock on Me is still held, so a subscriber that waits on
    ''' another thread which locks this handler would block.
    ''' </summary>
    Private Sub SetHandlerState(ByVal theState As Enumerations2.HandlerState)
        SyncLock Me
            _state = theState
            If _state = Enumerations2.HandlerState.Stopped Then RaiseEvent HandlerStopped(Me, EventArgs.Empty)
        End SyncLock
    End Sub

    Private Sub ReadFiles()

    End Sub

    Public Sub ReadFilesWithCancellationToken(ByVal ct As Threading.CancellationToken)

    End Sub

    ''' <summary>
    ''' Counts only paths whose lowercased extension is in _fileExtFilter. For a.WAV and b.txt with
    ''' filter {".wav"}, the result is 1. With no filter, the result is 0.
    ''' </summary>
    Private Function getFilesCount(ByVal files As ArrayList) As Integer
        Dim newcount As Integer
        For Each filepath As String In files
            If Not _fileExtFilter Is Nothing Then
                Dim ext As String = Path.GetExtension(filepath)
                If _fileExtFilter.Contains(ext.ToLower) Then
                    newcount += 1
                End If
            End If
        Next
        Return newcount
    End Function

    Private Sub PurgeFolder(ByVal folderPath As String, ByVal days As Integer)

    End Sub

    '##########################################################################
    '# SUBROUTINES TO PROPERLY START AND STOP THE BACKGROUND THREAD WORKIGN
    '# PROCESSING THE FILES
    '##########################################################################
    Private Sub PurgeVoiceFiles()

    End Sub

    Public Sub PurgeVoiceFilesWithCancellationToken(ByVal ct As Threading.CancellationToken)

    End Sub

    ''' <summary>
    ''' Creates a fresh foreground thread on each call, so the process stays alive until ReadFiles
    ''' returns.
    ''' </summary>
    Private Sub BeginReadFiles()
        '# start the thread that will read voice file lists from the devices and
        '# start filling up the listview
        _combForFilesT = New System.Threading.Thread(AddressOf ReadFiles)
        _combForFilesT.Name = _type.ToString & "_ReadFiles"
        _combForFilesT.Priority = System.Threading.ThreadPriority.BelowNormal
        _combForFilesT.Start()
    End Sub

    ''' <summary>
    ''' Follows the same pattern as BeginReadFiles, with the thread named after the handler type and
    ''' "_PurgeFiles".
    ''' </summary>
    Private Sub BeginPurgeVoiceFiles()
        _purgeOldFilesT = New System.Threading.Thread(AddressOf PurgeVoiceFiles)
        _purgeOldFilesT.Name = _type.ToString & "_PurgeFiles"
        _purgeOldFilesT.Priority = System.Threading.ThreadPriority.BelowNormal
        _purgeOldFilesT.Start()
    End Sub

    ''' <summary>
    ''' Started is set as soon as both threads have been launched, not when their work completes.
    ''' </summary>
    Public Overridable Sub Start()
        SetHandlerState(Enumerations2.HandlerState.Starting)
        '# start the threads that will start working on processing
        '# the files and properly setting up the requirement to monitor the
        '# devices
        BeginReadFiles()
        BeginPurgeVoiceFiles()
        SetHandlerState(Enumerations2.HandlerState.Started)
    End Sub

    ''' <summary>
    ''' If _threadcount is 0, the state goes straight to Stopped, which raises HandlerStopped, and
    ''' neither thread is interrupted.
    ''' </summary>
    Public Overridable Sub [Stop]()

        SetHandlerState(Enumerations2.HandlerState.Stopping)
        If _threadcount = 0 Then SetHandlerState(Enumerations2.HandlerState.Stopped) : Exit Sub

        ' Thread.Interrupt only takes effect when the target thread is sleeping, waiting or
        ' joining, where it throws ThreadInterruptedException.
        If Not _combForFilesT Is Nothing Then _combForFilesT.Interrupt()
        If Not _purgeOldFilesT Is Nothing Then _purgeOldFilesT.Interrupt()
        ' Reaches Stopped here only if neither thread has ever been created; otherwise the state
        ' stays at Stopping.
        If _combForFilesT Is Nothing And _purgeOldFilesT Is Nothing Then SetHandlerState(Enumerations2.HandlerState.Stopped)

    End Sub

    ''' <summary>
    ''' StringCollection accepts repeats and compares case-sensitively, so the same path added twice
    ''' needs two removals.
    ''' </summary>
    Public Sub DuplicateListAdd(ByVal filePath As String)
        SyncLock _lockObject
            _duplicateList.Add(filePath)
        End SyncLock
    End Sub

    Public Function DuplicateListContains(ByVal filepath As String) As Boolean
        SyncLock _lockObject
            Return _duplicateList.Contains(filepath)
        End SyncLock
    End Function

    Public Sub DuplicateListRemove(ByVal filepath As String)
        SyncLock _lockObject
            _duplicateList.Remove(filepath)
        End SyncLock
    End Sub

    Private Sub ReadFile(ByVal filePath As String)

    End Sub

    ''' <summary>
    ''' Reads bytes from startIndex to endIndex inclusive, one char per byte, and stops at the first
    ''' byte that is not a letter, digit or underscore. Bytes "AB_1 x" read from 0 to 5 give "AB_1".
    ''' A file that ends before endIndex gives "". Int16 limits offsets to 32767.
    ''' </summary>
    Protected Function getStringFromFile(ByVal filename As String, ByVal startIndex As Int16, ByVal endIndex As Int16) As String
        ' FileShare.ReadWrite lets the file be opened while another process still has it open for
        ' writing.
        Dim fstream As New FileStream(filename, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
        Try
            ' The file must hold at least endIndex + 1 bytes. For a 6-byte file, endIndex 5 is
            ' read, but endIndex 6 returns "".
            If fstream.Length <= endIndex Then
                Return ""
            End If
            fstream.Seek(startIndex, SeekOrigin.Begin)
            Dim str As String = ""
            Dim indx As Int16
            Dim ch As Char
            Dim exceptions As New ArrayList
            exceptions.Add(Convert.ToChar("_"))
            For indx = startIndex To endIndex
                ' Each byte becomes the character with the same code, 0 to 255, so letters above
                ' 127 such as accented ones also pass the IsLetterOrDigit test.
                ch = Convert.ToChar(fstream.ReadByte)
                If Not Char.IsLetterOrDigit(ch) And Not exceptions.Contains(ch) Then
                    Exit For
                Else
                    str &= ch
                End If
            Next
            exceptions.Clear()
            Return str
        Finally
            ' Runs on the early return and on exceptions as well, so the stream is closed on every
            ' path.
            fstream.Close()
        End Try
    End Function

    ''' <summary>
    ''' CaptionsHandler and DbaseHandler implement both worktype methods as no-ops that return "".
    ''' </summary>
    Public MustOverride Sub SetWorktype(ByVal folder As String, ByVal value As String)
    Public MustOverride Function GetWorktype(ByVal folder As String) As String

    '##############################################################################
    '# MUST OVERRIDE IN THE INHERITING FILES THE PROCESSING LOGIC SPECIFIC TO
    '# THE HANDLER
    '##############################################################################
    Public MustOverride Function ProcessFile(ByVal filepath As String) As SuperVoice
End Class
