' Builds an in-memory index of the catalog folder. A background thread scans the folder once per
' second, reads the first line of each file it has not seen, and files that file's name under
' handler, then creation date, then physician. Two structures hold the result: _hashtHashedFiles
' maps each file name without extension to a CatalogEntry, and _hashtHandlers nests Hashtables
' down to ArrayLists of file names. Start sets the state to Started and launches the reader, which
' runs until the state becomes Stopping or Stopped or the thread is interrupted. The lookups take
' _writeLockObject, the same lock AddFileToCatalog holds while inserting. Events report each file
' read, scan progress and the end of the first full pass.
Imports IxneLia.SharedCode2

''' <summary>
''' The SentVoicesCatalog object is here to build rich information
''' about the catalog folder. It is intended to provide an efficient
''' way to navigate the catalog folder, find a hashed file, or a
''' hashedfile's sibblings.
''' </summary>
Public Class SentVoicesCatalog

    ''' <summary>
    ''' Start moves the catalog to Started, ReadFiles exits when it sees Stopping or Stopped, and
    ''' Stopped is restored once threadcount returns to zero.
    ''' </summary>
    Public Enum State
        Started
        Stopping
        Stopped
    End Enum

#Region " Delegate and Events "

    ''' <summary>
    ''' Raised synchronously on the reader thread, with sender set to that thread, so handlers run
    ''' off the thread that called Start.
    ''' </summary>
    Public Event CatalogFileWasRead(ByVal sender As Object, ByVal args As SentCatalogEventArgs)
    Public Event CatalogInitialized()
    Public Event CatalogLoaded()
    ''' <summary>
    ''' Raised once at the start of every pass and again after each newly read file.
    ''' </summary>
    Public Event CatalogLoadingUpdate(ByVal sender As Object, ByVal args As SentCatalogLoadingProgressArgs)

#End Region

#Region " Fields "

    Private _autoPurgeCatalogFiles As String
    Private _catalogState As State
    ''' <summary>
    ''' Reused by ReadCatalogFile for the file being parsed; each file still gets a new CatalogEntry
    ''' before it is stored.
    ''' </summary>
    Private _entry As CatalogEntry
    Private _fileContents() As String
    Private _hashtDates As Hashtable
    ''' <summary>
    ''' Handler ID maps to a Hashtable of short-date strings, which maps to a Hashtable of physician
    ''' IDs, which maps to an ArrayList of file names.
    ''' </summary>
    Private _hashtHandlers As Hashtable
    ''' <summary>
    ''' File name without extension maps to its CatalogEntry; ReadFiles uses these keys to decide
    ''' which files are already read.
    ''' </summary>
    Private _hashtHashedFiles As Hashtable
    Private _hashtPhysicians As Hashtable
    Private _loaded As Boolean
    ''' <summary>
    ''' Cached as text from the INI file; an empty value means the INI has not been read yet.
    ''' </summary>
    Private _maxSize As String
    Private _minSize As Integer = 1000
    Private _path As String
    Private _purgeCatalogFilesAge As Integer = -1
    Private _purgeCatalogThread As Threading.Thread
    Private _readFilesThread As Threading.Thread
    ''' <summary>
    ''' Reader for the file currently being parsed; ReadCatalogFile closes it and resets it to
    ''' Nothing in its Finally block.
    ''' </summary>
    Private _sr As IO.StreamReader
    ''' <summary>
    ''' Holds a single listener; Subscribe replaces any earlier one.
    ''' </summary>
    Private _subscribedForm As ICatalogListener
    Private _subscribeLock As Object
    Private _writeLockObject As Object
    ''' <summary>
    ''' Number of reader threads in flight; BeginReadFiles increments it and the Finally block in
    ''' ReadFiles decrements it.
    ''' </summary>
    Private threadcount As Integer

#End Region

#Region " Constructor "

    Public Sub New(ByVal catalogPath As String)
        _path = catalogPath
        ' A failure here is only logged, so construction still succeeds; ReadFiles later meets the
        ' missing folder in GetFiles, logs the exception and ends the thread.
        If Not IO.Directory.Exists(_path) Then
            Try
                IO.Directory.CreateDirectory(_path)
            Catch ex As Exception
                Log.logEvent("Create Catalog - Unable to create catalog path " & _path & ":: " & ex.ToString)
            End Try
        End If
        _writeLockObject = New Object
        _subscribeLock = New Object
        _catalogState = State.Stopped
        _loaded = False
        ' The Synchronized wrappers make single calls thread-safe, while multi-level walks still
        ' rely on _writeLockObject.
        _hashtHashedFiles = Hashtable.Synchronized(New Hashtable)
        _hashtHandlers = Hashtable.Synchronized(New Hashtable)
    End Sub

#End Region

#Region " Properites "

    Public Property CatalogState() As State
        Get
            Return _catalogState
        End Get
        Set(ByVal Value As State)
            _catalogState = Value
        End Set
    End Property

    Public ReadOnly Property Loaded() As Boolean
        Get
            Return _loaded
        End Get
    End Property

    Public Property MaxSize() As Integer
        Get
            ' The INI is read only on first use. A missing or empty value becomes "40000"; a
            ' non-numeric value makes Convert throw, so 40000 is returned while the bad text stays
            ' cached.
            If _maxSize = "" Then
                _maxSize = TheClient2.getINIParameter("Catalog", "MaxSize")
                If _maxSize Is Nothing OrElse _maxSize = "" Then
                    _maxSize = "40000"
                End If
            End If
            Dim iMaxSize As Integer
            Try
                iMaxSize = Convert.ToInt32(_maxSize)
            Catch ex As Exception
                iMaxSize = 40000
            End Try
            Return iMaxSize
        End Get
        Set(value As Integer)
            ' Updates both the cache and the INI file, so the value survives restarts.
            _maxSize = value.ToString
            TheClient2.setINIParameter("Catalog", "MaxSize", value.ToString)
        End Set
    End Property

    Public ReadOnly Property Path() As String
        Get
            Return _path
        End Get
    End Property

    ''' <summary>
    ''' Counts the files read so far, not bytes.
    ''' </summary>
    Public ReadOnly Property Size() As Integer
        Get
            Return _hashtHashedFiles.Count
        End Get
    End Property

#End Region

#Region " Methods "

#Region " PUBLIC methods "

    Public Function IsRunning() As Boolean
        If _catalogState = State.Started Then
            Return True
        Else
            Return False
        End If
    End Function

    Friend Sub [Stop]()
        ' With no reader running, the state is set directly. Otherwise Interrupt makes a blocking
        ' call such as Sleep in ReadFiles throw ThreadInterruptedException, and that thread's
        ' Finally sets Stopped when threadcount reaches zero.
        If threadcount = 0 Then
            CatalogState = State.Stopped
        Else
            If Not _readFilesThread Is Nothing Then
                _readFilesThread.Interrupt()
            End If
            If Not _purgeCatalogThread Is Nothing Then
                _purgeCatalogThread.Interrupt()
            End If
            If _readFilesThread Is Nothing And _purgeCatalogThread Is Nothing Then
                CatalogState = State.Stopped
            End If
        End If
    End Sub

#Region " internal methods "

    ''' <summary>
    ''' Empties both indexes and resets Loaded. A running reader then treats every file as unseen,
    ''' rereads them all on its next pass and raises CatalogLoaded again.
    ''' </summary>
    Friend Sub Clear()
        _hashtHashedFiles.Clear()
        _hashtHandlers.Clear()
        _loaded = False
    End Sub
    ''' <summary>
    ''' Returns a new list of the short-date keys for the handler, in Hashtable order rather than
    ''' sorted; an unknown handler gives an empty list.
    ''' </summary>
    Friend Function GetDates(ByVal handler As String) As ArrayList
        SyncLock _writeLockObject
            Dim hashtDates As Hashtable = DirectCast(_hashtHandlers(handler), Hashtable)
            If hashtDates Is Nothing Then
                Return New ArrayList
            Else
                Return New ArrayList(hashtDates.Keys)
            End If
        End SyncLock
    End Function
    ''' <summary>
    ''' An unknown name returns Nothing, because a Hashtable indexer gives Nothing for a missing
    ''' key.
    ''' </summary>
    Friend Function GetEntry(ByVal hashfile As String) As CatalogEntry
        SyncLock _writeLockObject
            Return _hashtHashedFiles(hashfile)
        End SyncLock
    End Function
    Friend Function GetHashedFiles(ByVal handler As String, ByVal filedate As String) As ArrayList
        ' "-1" tells FindHashedFiles to merge the files of every physician for that handler and
        ' date.
        Return FindHashedFiles(handler, filedate, "-1")
    End Function
    Friend Function GetHashedFiles(ByVal handler As String, ByVal filedate As String, ByVal physid As String) As ArrayList
        Return FindHashedFiles(handler, filedate, physid)
    End Function
    ''' <summary>
    ''' creationDate must match the ToShortDateString text used when filing, which depends on the
    ''' current culture's short date format.
    ''' </summary>
    Friend Function GetPhysicians(ByVal handler As String, ByVal creationDate As String) As ArrayList
        SyncLock _writeLockObject
            Dim hashtDates As Hashtable = DirectCast(_hashtHandlers(handler), Hashtable)
            If hashtDates Is Nothing Then
                Return New ArrayList
            Else
                Dim hashtPhys As Hashtable = DirectCast(hashtDates(creationDate), Hashtable)
                If hashtPhys Is Nothing Then
                    Return New ArrayList
                Else
                    Return New ArrayList(hashtPhys.Keys)
                End If
            End If
        End SyncLock
    End Function
    ''' <summary>
    ''' Indents handlers by 0 spaces, dates by 2, physicians by 5 and files by 11, one
    ''' CRLF-terminated line each. For example, handler H with one file F for physician P gives H,
    ''' then the date, then P, then F at increasing depth.
    ''' </summary>
    Friend Function ShowCatalog() As Text.StringBuilder
        SyncLock _writeLockObject
            Try
                Dim buf As New Text.StringBuilder
                Dim strHandler, strDate, strPhys, strFile As String
                For Each strHandler In _hashtHandlers.Keys
                    buf.Append(strHandler)
                    buf.Append(vbCrLf)
                    Dim hashtDates As Hashtable = DirectCast(_hashtHandlers(strHandler), Hashtable)
                    For Each strDate In hashtDates.Keys
                        buf.Append("  ")
                        buf.Append(strDate)
                        buf.Append(vbCrLf)
                        Dim hashtPhys As Hashtable = DirectCast(hashtDates(strDate), Hashtable)
                        For Each strPhys In hashtPhys.Keys
                            buf.Append("     ")
                            buf.Append(strPhys)
                            buf.Append(vbCrLf)
                            Dim aryFiles As ArrayList = DirectCast(hashtPhys(strPhys), ArrayList)
                            For Each strFile In aryFiles
                                buf.Append("           ")
                                buf.Append(strFile)
                                buf.Append(vbCrLf)
                            Next
                        Next
                    Next
                Next
                Return buf
            Catch ex As Exception
                Debug.WriteLine(ex.ToString)
            End Try
        End SyncLock
    End Function

    ''' <summary>
    ''' Starts the catalog folder look up. Each time
    ''' a new file is detected a CatalogFileWasReadEvent
    ''' is thrown with the full information about the file.
    ''' </summary>
    Friend Sub Start()
        Debug.WriteLine("Starting Catalog...Current State:" & CatalogState)
        ' Only the Stopped state launches a reader. Started or Stopping shows a message box and
        ' does nothing else, so a second Start cannot add a thread while one is marked Started.
        Select Case CatalogState
            Case State.Started
                MsgBox("Catalog Already Started.")
                Debug.WriteLine("Catalog Already Started.")
            Case State.Stopping
                MsgBox("Catalog Already Stopping.")
                Debug.WriteLine("Catalog is Stopping.")
            Case State.Stopped
                ' The state must be Started before the thread runs, or the first state check in
                ' ReadFiles would exit at once.
                CatalogState = State.Started
                BeginReadFiles()
                Debug.WriteLine("Catalog is Started.")
        End Select
    End Sub

    Friend Sub Subscribe(ByRef subscriber As ICatalogListener)
        Debug.WriteLine("[" & Threading.Thread.CurrentThread.Name & "] SUBSCRIBING TO CATALOG")
        ' The lock serializes replacing and clearing the single listener reference across threads.
        SyncLock _subscribeLock
            _subscribedForm = subscriber
        End SyncLock
        Debug.WriteLine("[" & Threading.Thread.CurrentThread.Name & "] SUBSCRIBED TO CATALOG")
    End Sub
    Friend Sub UnSubscribe()
        Debug.WriteLine("[" & Threading.Thread.CurrentThread.Name & "] UNSUBSCRIBING TO CATALOG")
        SyncLock _subscribeLock
            _subscribedForm = Nothing
        End SyncLock
        Debug.WriteLine("[" & Threading.Thread.CurrentThread.Name & "] UNSUBSCRIBED TO CATALOG")
    End Sub

#End Region
#Region " private methods "

    ''' <summary>
    ''' Walks handler, then date, then physician, creates any missing level, and reports the highest
    ''' level created. Example: the first file for handler H on one day with physician P gives
    ''' HandlerAdded; another file with the same values gives FileAdded; one with physician Q gives
    ''' PhysicianAdded; one on a new day gives DateAdded. On an exception the error is logged and
    ''' type keeps its default value.
    ''' </summary>
    Private Function AddFileToCatalog(ByVal file As String, ByVal handler As String, ByVal creationDate As DateTime, ByVal physID As String) As SentCatalogEventArgs.ActionType

        Dim type As SentCatalogEventArgs.ActionType
        SyncLock _writeLockObject
            Try
                Dim hashtDates As Hashtable
                Dim aryFiles As ArrayList
                Dim hashtPhys As Hashtable
                'Is the handler in the catalog
                If _hashtHandlers.ContainsKey(handler) Then
                    hashtDates = DirectCast(_hashtHandlers(handler), Hashtable)

                    'If the handler is there, let's check if we have the date of creation 
                    hashtPhys = DirectCast(hashtDates(creationDate.ToShortDateString), Hashtable)
                    If hashtPhys Is Nothing Then
                        'Physician folder is not there, let's add it with the file in it!
                        aryFiles = ArrayList.Synchronized(New ArrayList)
                        aryFiles.Add(file)
                        hashtPhys = Hashtable.Synchronized(New Hashtable)
                        hashtPhys.Add(physID, aryFiles)
                        hashtDates.Add(creationDate.ToShortDateString, hashtPhys)
                        type = SentCatalogEventArgs.ActionType.DateAdded
                    Else
                        'If we already have the date folder, at least one file OR physician is there. Let's now check if we have
                        'the physician folder. If we do then we just add the file. If we don't then we add the file
                        aryFiles = DirectCast(hashtPhys(physID), ArrayList)
                        If aryFiles Is Nothing Then
                            aryFiles = ArrayList.Synchronized(New ArrayList)
                            aryFiles.Add(file)
                            hashtPhys.Add(physID, aryFiles)
                            type = SentCatalogEventArgs.ActionType.PhysicianAdded
                        Else
                            ' Duplicates are not checked here; ReadFiles avoids them by skipping
                            ' names already in _hashtHashedFiles.
                            aryFiles.Add(file)
                            type = SentCatalogEventArgs.ActionType.FileAdded
                        End If
                    End If
                Else
                    'The handler is not there... let's create all the folders...
                    aryFiles = ArrayList.Synchronized(New ArrayList)
                    aryFiles.Add(file)
                    hashtPhys = Hashtable.Synchronized(New Hashtable)
                    hashtPhys.Add(physID, aryFiles)
                    hashtDates = Hashtable.Synchronized(New Hashtable)
                    hashtDates.Add(creationDate.ToShortDateString, hashtPhys)
                    _hashtHandlers.Add(handler, hashtDates)
                    type = SentCatalogEventArgs.ActionType.HandlerAdded
                End If
            Catch ex As Exception
                TheClient2.logVerbose("ERROR while Cataloging File:: " & ex.ToString)
            End Try
        End SyncLock
        Return type

    End Function
    Private Sub BeginReadFiles()
        _readFilesThread = New Threading.Thread(AddressOf ReadFiles)
        _readFilesThread.Name = "CatalogReadFiles"
        ' The count rises before Start so the thread's Finally decrement cannot bring it to zero,
        ' and reset the state to Stopped, while this reader is still being launched.
        threadcount += 1
        _readFilesThread.Start()
    End Sub
    ''' <summary>
    ''' With "-1" the lists of all physicians are copied into a new ArrayList. A specific ID returns
    ''' the stored list itself, so changes by the caller reach the catalog. An unknown handler, date
    ''' or physician, or a Nothing physid, returns Nothing.
    ''' </summary>
    Private Function FindHashedFiles(ByVal handler As String, ByVal filedate As String, ByVal physid As String) As ArrayList
        Dim aryFiles As ArrayList
        SyncLock _writeLockObject
            Dim hashtDates As Hashtable = DirectCast(_hashtHandlers(handler), Hashtable)

            'first, we retreive all files sent by the same handler for the same filedate
            If hashtDates IsNot Nothing Then
                Dim hashtPhys As Hashtable = DirectCast(hashtDates(filedate), Hashtable)
                'then we retreive all files sent for the same physid as the provided file
                'OR, we just need to get all the files from the physician of the provided file!
                If physid IsNot Nothing AndAlso hashtPhys IsNot Nothing Then
                    If physid = "-1" Then
                        'OR, we just need to get all the files from the physician of the provided file!
                        aryFiles = New ArrayList
                        For Each phys As String In hashtPhys.Keys
                            Dim aryFilesperPhys As ArrayList = DirectCast(hashtPhys(phys), ArrayList)
                            For Each f As String In aryFilesperPhys
                                aryFiles.Add(f)
                            Next
                        Next
                    Else
                        'We only want the files from one physicians as there is no need to send all files every time
                        aryFiles = DirectCast(hashtPhys(physid), ArrayList)
                    End If
                Else
                    'ERROR PHYS NULL
                End If
            Else
                'no files have been sent for the provided handler for that filedate

            End If
            Return aryFiles
        End SyncLock
    End Function
    Private Function GetFileList() As SortedList
        Dim sl As New SortedList
    End Function
    ''' <summary>
    ''' Splits the first line on ';' and reads field 1 as the hashed file path, 2 as handler ID, 3
    ''' as physician ID and 4 as voice ID. A line with fewer than five fields, or an empty file
    ''' whose ReadLine gives Nothing, is logged and skipped; because the name never reaches
    ''' _hashtHashedFiles, it is retried on every pass.
    ''' </summary>
    Private Sub ReadCatalogFile(ByVal file As String)
        Console.WriteLine(Date.Now.ToString & " Reading file " & file)
        Dim dlmtr As String = ";"
        Dim handlerID As String
        Dim creationDate As DateTime
        Dim physicianID As String
        Dim actionType As SentCatalogEventArgs.ActionType
        Dim filename As String = IO.Path.GetFileNameWithoutExtension(file)
        Dim hashed_filepath As String
        Dim voiceid As String
        Try
            _sr = New IO.StreamReader(file)
            Try
                _fileContents = _sr.ReadLine.Split(dlmtr.ToCharArray)
                hashed_filepath = _fileContents(1)
                voiceid = _fileContents(4)
                handlerID = _fileContents(2)
                physicianID = _fileContents(3)
            Catch ex As Exception
                TheClient2.logEssential("ERROR Parsing Hashed File " & file & " :: " & ex.ToString)
                ' Exit Sub still runs the outer Finally, so the reader is closed.
                Exit Sub
            End Try
            ' This is the creation time of the catalog file itself, not of the hashed file it
            ' points to.
            creationDate = IO.File.GetCreationTime(file)

            _entry = New CatalogEntry(filename)
            _entry.Date = creationDate
            _entry.FilePath = hashed_filepath
            _entry.FileSize = FileUtil.GetFileSize(hashed_filepath)
            _entry.SetHandlerPtr(DirectCast(Handlers.ListOfHandlers(handlerID), VoiceHandler))
            _entry.PhysicianID = physicianID
            _entry.Version = 2
            _entry.VoiceID = voiceid
            ' Passing .Date drops the time of day, so the date key depends only on the calendar
            ' day.
            actionType = AddFileToCatalog(filename, handlerID, creationDate.Date, physicianID)
            _hashtHashedFiles.Add(filename, _entry)
            Dim sender As Object
            sender = Threading.Thread.CurrentThread
            Dim sc_args As New SentCatalogEventArgs(actionType, handlerID, creationDate.ToShortDateString, physicianID, file)
            RaiseEvent CatalogFileWasRead(sender, sc_args)
        Catch ex As Threading.ThreadInterruptedException
            ' Rethrown so an interrupt from Stop reaches ReadFiles and ends the thread instead of
            ' being logged as a read error.
            Throw
        Catch ex As Exception
            TheClient2.logEssential("ERROR while reading Catalog file " & [file] & ":: " & ex.ToString)
        Finally
            If Not _sr Is Nothing Then
                _sr.Close()
                _sr = Nothing
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Each pass sleeps one second, checks the state, raises a scanning update, lists the folder
    ''' and reads only unseen files. Loaded is set and CatalogLoaded raised once, after the first
    ''' complete pass. An interrupt ends the loop silently; any other exception is logged and also
    ''' ends it.
    ''' </summary>
    Private Sub ReadFiles()
        Try
            TheClient2.logVerbose("*** Begin Catalog ReadFiles ***")
            Do
                ' Sleep is where an interrupt from Stop is normally delivered, since the thread
                ' spends most of its time here.
                Threading.Thread.Sleep(1000)
                TheClient2.logEssential("Reading Catalog Folder " & _path & " Size: " & Size)
                If _catalogState = State.Stopping Or _catalogState = State.Stopped Then
                    TheClient2.logVerbose("*** Stopping Catalog Reading ***")
                    Exit Sub
                End If
                Dim sender As Object
                sender = Threading.Thread.CurrentThread
                Dim rfp_args As New SentCatalogLoadingProgressArgs("", 0, 0, "Scanning Catalog Folder...", Loaded)
                RaiseEvent CatalogLoadingUpdate(sender, rfp_args)
                Dim filelist() As String = IO.Directory.GetFiles(_path)
                ' cnt counts every listed file, including ones skipped as already read, so an
                ' update of 3 of 10 means three files came before this one in the listing.
                Dim cnt As Integer = 0
                For Each file As String In filelist
                    ' The state is checked again for every file, so a stop request takes effect
                    ' mid-pass instead of after the whole folder.
                    If _catalogState = State.Stopping Or _catalogState = State.Stopped Then
                        TheClient2.logVerbose("*** Stopping Catalog Reading ***")
                        Exit Sub
                    End If
                    If Not _hashtHashedFiles.Contains(IO.Path.GetFileNameWithoutExtension(file)) Then
                        ReadCatalogFile(file)
                        sender = Threading.Thread.CurrentThread
                        rfp_args = New SentCatalogLoadingProgressArgs(file, cnt, filelist.Length, "Reading " & IO.Path.GetFileNameWithoutExtension(file) & "...", Loaded)
                        RaiseEvent CatalogLoadingUpdate(sender, rfp_args)
                    End If
                    cnt += 1
                Next
                If Not _loaded Then
                    _loaded = True
                    RaiseEvent CatalogLoaded()
                End If
            Loop
        Catch ex As Threading.ThreadInterruptedException
        Catch ex As Exception
            TheClient2.logVerbose("Catalog Read Files ERROR:: " & ex.ToString)
        Finally
            ' Finally runs on every exit, including Exit Sub, so the count always falls and the
            ' last thread leaves the catalog Stopped.
            threadcount -= 1
            If threadcount = 0 Then _catalogState = State.Stopped
        End Try
    End Sub

#End Region

#End Region

#End Region

End Class
