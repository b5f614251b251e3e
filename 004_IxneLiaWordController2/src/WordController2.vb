' Drives a late-bound Word instance through COM to open, print, save, close and query documents,
' to fill bookmarks and custom document properties, and to install macro files into Word's startup
' folder. Nearly every public operation first calls openWordApplication, which reuses the instance
' held in _wordApplication or creates one. Document work then goes through openDocument, whose
' retry loop relies on documentOpen and the subclass's openCall. Documents are found again by
' their scrubbed file name in Word's Documents collection, so open, edit and close calls must all
' be given the same name. Most failures are rethrown through throwWordCommunicationException as
' WordCommunicationException, and a background thread can be started that dismisses a dialog with
' a given title by sending Escape.
Imports IxneLia.SharedCode2
Imports IxneLia.WordController2.Enumerations

''' <summary>
''' Derived classes supply how a document is opened, which save formats are standard and what their
''' extensions are; this base class holds the shared Word instance and all other document
''' operations.
''' </summary>
Public MustInherit Class WordController2
    ''' <summary>
    ''' Late-bound Word application object. It is Nothing until openWordApplication creates it and
    ''' again after closeApplication succeeds, and every member call on it is resolved at run time.
    ''' </summary>
    Friend _wordApplication As Object

    'APPLICATION CONSTANTS
    'Window States
    Protected Const WINDOW_STATE_MINIMIZE As Integer = 2
    ''' <summary>
    ''' These are the integers Word's WindowState accepts; getWindowStateValue maps the
    ''' WordWindowState enumeration onto them.
    ''' </summary>
    Protected Const WINDOW_STATE_NORMAL As Integer = 0
    Protected Const WINDOW_STATE_MAXIMIZE As Integer = 1

    'SAVE CONSTANTS
    Protected Const WORD_SAVE_CHANGES As Integer = -1
    'file formats... http://www.gotreportgo.com/faxfaq/VbaWord.htm
    'RTF 				6
    'XML				11
    'DOC97-2003			0
    'Bitmap 				1	.bmp
    'WebArchive			9	.mht,.mhtml
    'WordPro				30	.lwp
    'Overall: ".doc,.dot,.rtf,.txt,.wri,.lwp,.mcw,.xml,.bmp,.mht,.mhtml"  

    Protected _wordStartUpFolder As String
    ''' <summary>
    ''' -1 means not yet read; officeVersionNumber fills it on first use.
    ''' </summary>
    Protected _officeVersionNumber As Integer = -1
    ''' <summary>
    ''' NotSet marks the cached officeVersion as not yet computed.
    ''' </summary>
    Protected _officeVersion As OfficeVersion = OfficeVersion.NotSet
    ''' <summary>
    ''' Applied only when openWordApplication creates a new instance; changing it later does not
    ''' affect a Word that is already running.
    ''' </summary>
    Protected _wordVisible As Boolean = True

    'Allows us to capture errors that hange on a dialog... Word is smart. It does not allow us to do anything until the dialog is closed.
    'We have to be sneakier than that.
    Public Declare Function FindWindow Lib "user32" Alias "FindWindowA" (<MarshalAs(UnmanagedType.LPStr)> ByVal lpClassName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpWindowName As String) As Integer
    ''' <summary>
    ''' Virtual-key code that killWordWindows sends through keybd_event to dismiss the dialog it
    ''' finds.
    ''' </summary>
    Private Const VK_ESCAPE As Byte = &H1B
    Public Declare Sub keybd_event Lib "user32" (ByVal bVk As Byte, ByVal bScan As Byte, ByVal dwFlags As Integer, ByVal dwExtraInfo As Integer)
    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As Integer) As Integer
    ''' <summary>
    ''' Set by BeginKillWordWindowsThread. Each call replaces this reference with a new thread, and
    ''' the earlier thread goes on looping.
    ''' </summary>
    Protected Friend killWordWindowsThread As System.Threading.Thread

    ''' <summary>
    ''' Called repeatedly by openDocument until documentOpen reports the document. An
    ''' IO.FileNotFoundException thrown here ends the retries at once, while any other exception is
    ''' retried for up to five seconds.
    ''' </summary>
    Protected MustOverride Sub openCall(ByVal reportName As String)
    ''' <summary>
    ''' Fills the table that getFileFormats returns and validFileFormat checks, keyed by the integer
    ''' save format later passed to SaveAs.
    ''' </summary>
    Protected MustOverride Sub appendStandardFileFormats(ByRef fileFormats As Hashtable)
    ''' <summary>
    ''' Must return the extension without a leading dot, because saveDocumentAs inserts the dot
    ''' between the name and the extension.
    ''' </summary>
    Protected Friend MustOverride Function getFileFormatExt(ByVal fileFormat As Integer) As String
    Public MustOverride Sub downgradeDocument(ByVal documentName As String)

    ''' <summary>
    ''' Does nothing when Word has not been started. It changes only the running instance, leaves
    ''' _wordVisible unchanged and always returns Nothing.
    ''' </summary>
    Public Function SetVisible(ByVal newValue As Boolean)
        If _wordApplication IsNot Nothing Then
            _wordApplication.Visible = newValue
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Read by openWordApplication only when it has to create a new Word instance.
    ''' </summary>
    Public Property WordVisible() As Boolean
        Get
            Return _wordVisible
        End Get
        Set(ByVal value As Boolean)
            _wordVisible = value
        End Set
    End Property
    ' obtain all macros in document

    Public Function getDocumentMacroNames(ByVal documentName As String) As String
        ' Opening the document starts Word if needed, but the loop below walks every VB project
        ' the application's VBE exposes, not only this document's.
        openDocument(documentName)
        Dim test As String = Nothing
        ' http://www.velocityreviews.com/forums/t68697-macros-security-validating-macro-signatures.html
        ' http://www.edrawsoft.com/Comments/addin-com-doesn't-show-imageMso-.php
        For Each vba In _wordApplication.VBE.VBProjects

            Debug.WriteLine(vba.Name) ' Our VB projects in the document
            Debug.WriteLine("protect = " & vba.Protection)
            ' access denied if protection <> 1
            If vba.Protection <> 1 Then
                ' Look into the VBComponents of our VBProject
                For Each vbac In vba.VBComponents
                    Debug.WriteLine("---" & vbac.Name & ", " & vbac.Type) ' Main code, Class1 etc.
                    With vbac
                        ' Look at all the procedures of our document
                        For lineNum As Integer = 1 To .CodeModule.CountOfLines
                            ' Return the content of our modules
                            Dim retline As String = Trim(.CodeModule.Lines(lineNum, 1))
                            ' A trimmed line counts when it begins with "private sub ", "public
                            ' sub " or "sub ", ignoring case. For example, "  Public Sub Foo()" is
                            ' trimmed to "Public Sub Foo()" and adds "Macro: Public Sub Foo()"
                            ' plus a line break, while Function procedures and "Friend Sub" lines
                            ' are not matched.
                            If InStr(1, retline, "private sub ", vbTextCompare) = 1 Or _
                            InStr(1, retline, "public sub ", vbTextCompare) = 1 Or _
                            InStr(1, retline, "sub ", vbTextCompare) = 1 Then
                                test = test & "Macro: " & retline + vbCrLf
                            End If
                        Next
                    End With
                Next
            End If
        Next
        ' Nothing when no project was read or no line matched; otherwise one "Macro: " line per
        ' matched procedure.
        Return test
    End Function


    Public Sub BeginKillWordWindowsThread()
        ' Marked as a background thread so that the endless loop in killWordWindows does not keep
        ' the process alive once the foreground threads end.
        killWordWindowsThread = New System.Threading.Thread(New Threading.ThreadStart(AddressOf killWordWindows))
        killWordWindowsThread.Name = "Kill Word Windows"
        killWordWindowsThread.IsBackground = True
        killWordWindowsThread.Start()
    End Sub

    'Call me on a thread
    Private Sub killWordWindows()
        ' Once started, this loop runs for the life of the process, checking once per second.
        Do
            System.Threading.Thread.Sleep(1000)
            ' Looks up a top-level window by its exact title only, with no class name; 0 means no
            ' such window exists at the moment.
            Dim result As Long = FindWindow(Nothing, "Show Repairs")
            If result <> 0 Then
                SharedCode2.logEvent("FOUND 2003 Word REPAIR WINDOW..closing it!", SharedCode2.LogFile.LogLevel.DEBUG)
                ' Escape goes to whichever window has focus, so the found window is brought to the
                ' foreground first; only the key-down event is sent.
                SetForegroundWindow(result)
                'Send an escape character to the word window.
                keybd_event(VK_ESCAPE, 0, 0, 0)
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Starts Word if needed before assigning, because ActivePrinter belongs to the application
    ''' object.
    ''' </summary>
    Private Sub setActivePrinter(ByVal printerName As Object)
        openWordApplication()
        _wordApplication.ActivePrinter = printerName
    End Sub

    Public Function getActivePrinter() As String
        ' Starts Word if needed; printDocument compares this name and later restores it.
        openWordApplication()
        Return _wordApplication.activePrinter
    End Function

    ''' <summary>
    ''' An empty printerName prints on Word's current printer. Otherwise Word is switched to the
    ''' named printer for this job and switched back in the Finally block, even when printing or
    ''' closing fails.
    ''' </summary>
    Public Sub printDocument(ByVal reportName As String, ByVal closeAfterPrint As Boolean, ByVal printerName As String)
        Try
            openDocument(reportName)
            'store the current printer
            Dim currentPrinter As String = getActivePrinter()
            SharedCode2.logEvent("word active printer = " & currentPrinter)
            Dim changedPrinter As Boolean = False
            Try
                ' A prefix match counts as the same printer. If the current name is "Office
                ' Printer on Ne01:" and printerName is "Office Printer", no switch is made and
                ' nothing is restored afterwards.
                If Not printerName.Equals("") And Not currentPrinter.StartsWith(printerName) Then
                    ' DoNotSetAsSysDefault:=1 changes Word's printer without changing the Windows
                    ' default printer.
                    _wordApplication.WordBasic.FilePrintSetup(Printer:=printerName, DoNotSetAsSysDefault:=1)
                    SharedCode2.logEvent("setting word active printer to --> " & printerName)
                    changedPrinter = True
                End If
                ' Background:=False makes the call wait until Word has handed off the job, so
                ' closing the document or restoring the printer afterwards does not interrupt it.
                ' Only page 1 is printed, as one copy.
                _wordApplication.PrintOut(Background:=False, Append:=False, Copies:="1", Pages:="1", PrintToFile:=False, Collate:=True, ManualDuplexPrint:=False, FileName:=reportName)
                If closeAfterPrint Then
                    closeDocument(reportName)
                End If
            Finally
                'set our default printer back
                If changedPrinter Then
                    ' Restores the name read before any change was made.
                    _wordApplication.WordBasic.FilePrintSetup(Printer:=currentPrinter, DoNotSetAsSysDefault:=1)
                    SharedCode2.logEvent("setting printers back to default --> " & currentPrinter)
                End If
            End Try

        Catch ex As Exception
            ' Errors raised during the printer restore in the Finally block are also caught and
            ' wrapped here.
            throwWordCommunicationException(ex)
        End Try
    End Sub

    Public Sub printDocument(ByVal reportName As String, ByVal closeAfterPrint As Boolean)
        ' An empty string keeps Word's current printer.
        printDocument(reportName, closeAfterPrint, "")
    End Sub

    ''' <summary>
    ''' A fresh table is built on every call, so each validFileFormat check asks the subclass again.
    ''' </summary>
    Public Function getFileFormats() As Hashtable
        Dim fileFormats As Hashtable = New Hashtable()
        appendStandardFileFormats(fileFormats)
        Return fileFormats
    End Function

    ''' <summary>
    ''' Adds each converter that can save, keyed by its SaveFormat, with a description such as "Name
    ''' (ext)". Hashtable.Add throws if a converter's SaveFormat is already a key.
    ''' </summary>
    Private Sub appendCustomFileFormats(ByRef fileFormats As Hashtable)
        For Each fileConverter In _wordApplication.FileConverters
            If fileConverter.CanSave Then
                Dim newFileFormatDesc As String = fileConverter.FormatName & " (" & fileConverter.Extensions & ")"
                fileFormats.Add(fileConverter.SaveFormat, newFileFormatDesc)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Lookup by key only: the format is valid when the subclass's standard table contains it as a
    ''' key.
    ''' </summary>
    Protected Friend Function validFileFormat(ByVal fileFormat As Integer) As Boolean
        Dim fileFormatValid As Boolean = False
        Dim formats As Hashtable = getFileFormats()
        If formats.Contains(fileFormat) Then
            fileFormatValid = True
        End If
        Return fileFormatValid
    End Function

    Public Sub saveDocumentAs(ByVal originalDocumentFileName As String, ByVal newDocumentFileNameNoExtNoPath As String, ByVal filePath As String, ByVal fileFormat As Integer)
        ' Leaves the saved document open.
        saveDocumentAs(originalDocumentFileName, newDocumentFileNameNoExtNoPath, filePath, fileFormat, False)
    End Sub

    Public Sub saveDocumentAs(ByVal originalDocumentFileName As String, ByVal newDocumentFileNameNoExtNoPath As String, ByVal filePath As String, ByVal fileFormat As Integer, ByVal closeAfterSave As Boolean)
        'we need to return the new filename that this document is saved as
        'originalDocument can be a fully qualified path here, or just a document name in Word's 'current directory'
        '   so in the sub we handle it as best we cna.
        'newDocumentFileNameNoExtNoPath is just a filename, no extension, and no path at all.
        'destination path will be used to create a fully qualified path for the new document. If it isn't there, we create it!
        Try

            ' These checks run in order before any document is opened: the source must exist, the
            ' new name must not be empty, the target folder is created if it is absent, and the
            ' format must be one the subclass lists.
            If Not IO.File.Exists(originalDocumentFileName) Then
                Throw New IO.FileNotFoundException(originalDocumentFileName & " not found.")
            End If
            If newDocumentFileNameNoExtNoPath.Equals("") Then
                Throw New Exception("newDocumentFileNameNoExtNoPath cannot be blank.")
            End If
            If Not IO.Directory.Exists(filePath) Then
                IO.Directory.CreateDirectory(filePath)
            End If
            If Not validFileFormat(fileFormat) Then
                Throw New Exception("fileFormat (" & fileFormat & ") is invalid.")
            End If
            Dim fileExt As String = getFileFormatExt(fileFormat)
            openDocument(FileUtil.ScrubFileName(originalDocumentFileName))
            'we have to at least use the document Path essentially, becuase we may not yet be running the application... and have no default
            'document path
            Dim newDocumentFileName As String = FileUtil.ScrubFileName(IO.Path.Combine(filePath, newDocumentFileNameNoExtNoPath & "." & fileExt))
            ' The open document is found under its original name and saved under the new one.
            ' After SaveAs, Word lists it under the new name, which is why the close below uses
            ' newDocumentFileName.
            _wordApplication.Documents.Item(FileUtil.ScrubFileName(originalDocumentFileName)).SaveAs(newDocumentFileName, fileFormat)
            If closeAfterSave Then
                ' closeDocument requires the file to exist on disk, and SaveAs has just written
                ' it.
                closeDocument(newDocumentFileName)
            End If
        Catch ex As Exception
            throwWordCommunicationException(ex)
        End Try
    End Sub

    Public Function getWordStartupDirectory() As String
        ' Starts Word if needed. The result is not cached, unlike wordStartUpFolder.
        Return getWordApplicationProperty(WordApplicationProperty.STARTUP_FOLDER)
    End Function

    Public Sub installMacroFile(ByVal macroFilename As String)
        Dim destinationFileName As String
        Try
            'Caller must set these
            'Populate the macro Filename
            'We expect something like: Touch.dotm
            destinationFileName = getWordStartupDirectory() + "\" + FileUtil.GetFileName(macroFilename)
            ' The startup folder is read before this line because reading it needs Word running.
            ' cleanUp then closes all documents, saving their changes, and quits Word before the
            ' file is copied.
            cleanUp() 'close word if we've found it open.
            'Wait for word to actually close.
            Dim counter As Short
            ' Waits at most five one-second rounds; after that the copy goes ahead even if Word is
            ' still running.
            While AreAnyWordsRunning() AndAlso counter < 5
                'this is a code race condition, where our counter can be > 5 if Word.Visible is set proir to this call.
                'there is a thread in start editing that will kill any word instances... and this can
                'be problematic.
                counter += 1
                SharedCode2.logEvent("Waiting for Word to close...")
                Threading.Thread.Sleep(1000)
            End While
            If Not IO.File.Exists(macroFilename) Then
                'Throwing here as unable to create.
                Throw New IO.FileNotFoundException("Source file: " & macroFilename & " was not found.")
            End If

            ' Clearing the attributes lets the overwriting copy below replace a read-only file.
            If IO.File.Exists(destinationFileName) Then
                'Make sure it isn't read only
                IO.File.SetAttributes(destinationFileName, IO.FileAttributes.Normal)
            End If

            SharedCode2.logEvent("Installing macro file to " & destinationFileName)
            ' True overwrites an existing file of the same name.
            IO.File.Copy(macroFilename, destinationFileName, True)
            ' Confirms that the copy landed; this failure and every one above are rethrown as
            ' WordCommunicationException.
            If Not IO.File.Exists(destinationFileName) Then
                'Throwing here as unable to copy it over.
                Throw New IO.FileNotFoundException("Destination file: " & destinationFileName & " was not created.")
            End If
        Catch ex As Exception
            throwWordCommunicationException(ex)
        End Try
    End Sub

    Public Sub activateDocument(ByVal documentName As String)
        ' Looks the document up by its scrubbed name. Unlike most members, it neither starts Word
        ' nor wraps errors.
        _wordApplication.Documents.Item(FileUtil.ScrubFileName(documentName)).Activate()
    End Sub

    ''' <summary>
    ''' When the document is already open, the loop is skipped and only its window is minimized
    ''' again.
    ''' </summary>
    Public Sub openDocument(ByVal reportName As String)
        Try
            openWordApplication()
            ' Checked against the name as given, while Word lookups use the scrubbed name.
            If Not IO.File.Exists(reportName) Then
                Throw New IO.FileNotFoundException("openDocument failed, the following file was not found. " & reportName)
            End If
            Dim start As DateTime = Now()
            Dim timeOutInMS As Int32 = 5000
            ' One log entry is shared by all attempts and flushed after each attempt in the
            ' Finally block.
            Dim entry As LogEntry = createLogEntry("")
            ' The five-second limit is measured from start and checked only after a failed
            ' openCall. Each failure waits 100 ms, so about fifty failed attempts fit before the
            ' timeout.
            While Not documentOpen(reportName)
                Try
                    Try
                        openCall(reportName)
                        entry.Append("Opening " & reportName & "...")
                    Catch ex1 As IO.FileNotFoundException
                        ' A missing file is not retried; it leaves the loop immediately.
                        Throw New IO.FileNotFoundException("Document " & reportName & " was not found.", ex1)
                    Catch ex2 As Exception
                        Threading.Thread.Sleep(100)
                        If Now.Subtract(start).TotalMilliseconds > timeOutInMS Then
                            entry.Append("timed out " & timeOutInMS & "...")
                            Throw New Exception("Open report timed out due to " & ex2.Message, ex2)
                        End If
                    End Try
                Finally
                    entry.Flush("done")
                End Try
            End While
            ' Opened documents are kept minimized; a failure here is only logged.
            setDocumentWindowState(reportName, WordWindowState.WINDOW_STATE_MINIMIZE)
        Catch ex As Exception
            throwWordCommunicationException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Always throws. The two listed messages keep their own text, and every other error gets a
    ''' generic retry message; the original exception is the inner exception in every case. Messages
    ''' are compared exactly, including case and trailing text.
    ''' </summary>
    Private Sub throwWordCommunicationException(ByVal ex As Exception)
        If ex.Message.Equals("The Add method or property is not available because the Find or Replace dialog box is open") Then
            Throw New WordCommunicationException(ex.Message, ex)
        ElseIf ex.Message.Equals("The Add method or property is not available because this document is in other application") Then
            Throw New WordCommunicationException(ex.Message, ex)
        Else
            Throw New WordCommunicationException("Microsoft Word has stopped responding. Please try the operation again." & vbLf & _
                                "If the error continues, please restart Microsoft Word/TouchType.", ex)
        End If
    End Sub

    ''' <summary>
    ''' Exception type used for nearly every failure the controller raises, so callers can catch a
    ''' single type.
    ''' </summary>
    Public Class WordCommunicationException
        Inherits ApplicationException

        Public Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, innerException)
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

    End Class

    Public ReadOnly Property wordStartUpFolder() As String
        Get
            ' Cached after the first non-empty read. An empty or Nothing result is requested again
            ' on each access, because VB compares both as equal to "".
            If _wordStartUpFolder = "" Then
                _wordStartUpFolder = getWordApplicationProperty(WordApplicationProperty.STARTUP_FOLDER)
            End If
            Return _wordStartUpFolder
        End Get
    End Property

    Public ReadOnly Property officeVersionNumber() As String
        Get
            If _officeVersionNumber = -1 Then
                ' Word's version string is converted with CInt, so "16.0" yields 16.
                _officeVersionNumber = CInt(getWordApplicationProperty(WordApplicationProperty.VERSION))
            End If
            ' The cached integer is returned through a String property, so callers receive text
            ' such as "16".
            Return _officeVersionNumber
        End Get
    End Property

    Public ReadOnly Property officeVersion() As OfficeVersion
        Get
            If _officeVersion = OfficeVersion.NotSet Then
                ' The value is compared with each integer case. A number not listed here, such as
                ' 13, maps to Unknown and is cached like any other result.
                Select Case officeVersionNumber
                    Case 16
                        _officeVersion = OfficeVersion.Office2016
                    Case 15
                        _officeVersion = OfficeVersion.Office2013
                    Case 14
                        _officeVersion = OfficeVersion.Office2010
                    Case 12
                        _officeVersion = OfficeVersion.Office2007
                    Case 11
                        _officeVersion = OfficeVersion.Office2003
                    Case 10
                        _officeVersion = OfficeVersion.OfficeXP
                    Case 9
                        _officeVersion = OfficeVersion.Office2000
                    Case Else
                        _officeVersion = OfficeVersion.Unknown
                End Select
            End If
            Return _officeVersion
        End Get
    End Property

    ''' <summary>
    ''' Returns a comma-separated list of the keys that failed, for example "Name, Date", or Nothing
    ''' when every bookmark was set.
    ''' </summary>
    Public Function setDocumentBookmarks(ByVal reportName As String, ByVal bookmarkCollection As Hashtable) As String
        'returns a list of bookmarks that were not present!
        'assume bookmarkCollection Key = bookmark name, value = bookmarkvalue
        Try
            openDocument(reportName)
            Dim invalidBookmarks As String = Nothing
            ' Hashtable order is not defined, so the failure list may not follow the order in
            ' which keys were added.
            For Each bookmarkName In bookmarkCollection.Keys
                Try
                    Dim bookmarkRange = _wordApplication.Documents.Item(FileUtil.ScrubFileName(reportName)).Bookmarks.Item(bookmarkName).Range
                    ' In Word, replacing the text of a bookmark's range removes the bookmark, so
                    ' it is added again over the range and stays available for later fills.
                    bookmarkRange.Text = bookmarkCollection.Item(bookmarkName)
                    _wordApplication.Documents.Item(FileUtil.ScrubFileName(reportName)).Bookmarks.Add(bookmarkName, bookmarkRange)
                Catch ex As Exception
                    ' Any error for one key, whether a missing bookmark or an unusable value, is
                    ' recorded, and the loop continues with the next key.
                    If invalidBookmarks Is Nothing Then
                        invalidBookmarks = bookmarkName
                    Else
                        invalidBookmarks += ", " & bookmarkName
                    End If
                End Try
            Next
            Return invalidBookmarks
        Catch ex As Exception
            throwWordCommunicationException(ex)
        End Try
        'If we get to the catch, set the result to null and retorn
        Return Nothing
    End Function

    Public Function getDocumentBookmarks(ByVal fileName As String) As Hashtable
        Try
            ' Checked before opening so that the message names the report.
            If Not IO.File.Exists(fileName) Then
                Throw New IO.FileNotFoundException("Report " & fileName & " was not found.")
            End If
            openDocument(fileName)
            Dim bookmarkCollection As Hashtable = New Hashtable()
            For Each bookmark In _wordApplication.Documents.Item(FileUtil.ScrubFileName(fileName)).Bookmarks
                ' The key is the bookmark name and the value is its current text.
                bookmarkCollection.Add(bookmark.Name, bookmark.Range.Text)
            Next
            Return bookmarkCollection
        Catch ex As Exception
            throwWordCommunicationException(ex)
        End Try
        'if we get to the catch, set the result to nothing and return
        Return Nothing
    End Function

    Public Sub closeDocuments()
        Try
            ' Closes every open document, saving changes. Errors, including having no Word
            ' instance, are swallowed so that cleanUp can still go on to quit.
            _wordApplication.Documents.Close(WORD_SAVE_CHANGES)
        Catch ex As Exception

        End Try
        ' Skipped when no instance is held, and only logged if it fails.
        setApplicationWindowState(WordWindowState.WINDOW_STATE_MINIMIZE)
    End Sub

    Public Sub cleanUp()
        ' Documents are closed with their changes saved before the application is quit without
        ' saving.
        closeDocuments()
        closeApplication()
    End Sub

    Public Sub closeApplication()
        Try
            ' The reference is cleared only when Quit succeeds. After a failed Quit, the old
            ' object stays in place, and openWordApplication reuses it if it still responds.
            _wordApplication.Quit(False)
            _wordApplication = Nothing
        Catch ex As Exception

        End Try
    End Sub

    Public Sub callApplicationMacro(ByVal macroName As String)
        ' This call sits outside the Try, so a start-up failure arrives as
        ' WordCommunicationException, while a macro failure arrives as a plain Exception that
        ' names the macro.
        openWordApplication()
        Try
            _wordApplication.Run(macroName)
        Catch ex As Exception
            Throw New Exception("Error running macro: " & macroName, ex)
        End Try

    End Sub

    Public Function callApplicationMacroFunction(ByVal macroName As String) As Object
        'same as callApplicationMacro... except it returns the result of the macro..
        Try
            openWordApplication()
            ' Returns whatever Run returns for the macro; failures are wrapped as
            ' WordCommunicationException rather than as a plain Exception.
            Return _wordApplication.Run(macroName)
        Catch ex As Exception
            throwWordCommunicationException(ex)
        End Try
        'If we get to the catch block, set the result to null and return
        Return Nothing
    End Function

    Public Sub newDocument(ByVal templateFileName As String, ByVal documentFileName As String)
        'does not save or close the document... just gets it ready for editing
        Try
            ' An existing target file ends the call before Word is started, so nothing is ever
            ' overwritten.
            If IO.File.Exists(documentFileName) Then
                Throw New IO.IOException("File " & documentFileName & " already exists.")
            End If
            openWordApplication()
            ' The document created from the template becomes the active one, which is why SaveAs
            ' is called on ActiveDocument.
            _wordApplication.Documents.Add(templateFileName)
            _wordApplication.ActiveDocument.SaveAs(documentFileName)
        Catch ex As Exception
            throwWordCommunicationException(ex)
        End Try
    End Sub

    Public Sub openWordApplication()
        'Starts the word application and sets the visisbility to define.
        Try
            ' Reading Name serves as a liveness probe. With no instance, the late-bound call on
            ' Nothing fails, and with a dead instance the COM call fails; both cases lead to
            ' creating a new instance.
            Dim test As String = _wordApplication.Name
            'we connect to the outstanding word instance
        Catch ex As Exception
            'Word is not running.. so we start it and set the visibility
            Try

                SharedCode2.logEvent("opening [WordController2] application", SharedCode2.LogFile.LogLevel.INFO)
                ' Starts a new Word instance rather than attaching to one that is already running.
                _wordApplication = CreateObject("Word.Application")
                _wordApplication.Visible = _wordVisible
                If _wordVisible = True Then
                    ' Only a visible instance is minimized; an invisible one keeps Word's default
                    ' state.
                    _wordApplication.WindowState = WINDOW_STATE_MINIMIZE
                End If
                'kill old autocorrect settings... we are controlling if the user adds autocorrect
                'using this word addin so we know when it is turned on/off
                _wordApplication.Options.AutoFormatAsYouTypeReplaceQuotes = False
                ' These four options are switched off only on instances this method creates, never
                ' on one the controller already held.
                _wordApplication.Options.AutoFormatAsYouTypeReplaceSymbols = False
                _wordApplication.Options.AutoFormatReplaceQuotes = False
                _wordApplication.Options.AutoFormatReplaceSymbols = False
            Catch ex2 As Exception
                throwWordCommunicationException(ex2)
            End Try
        End Try
    End Sub


    ''' <summary>
    ''' A value outside the three cases falls through and returns 0, the same value as
    ''' WINDOW_STATE_NORMAL.
    ''' </summary>
    Protected Function getWindowStateValue(ByVal windowState As WordWindowState) As Integer
        Select Case windowState
            Case WordWindowState.WINDOW_STATE_MAXIMIZE
                Return WINDOW_STATE_MAXIMIZE
            Case WordWindowState.WINDOW_STATE_MINIMIZE
                Return WINDOW_STATE_MINIMIZE
            Case WordWindowState.WINDOW_STATE_NORMAL
                Return WINDOW_STATE_NORMAL
        End Select
    End Function

    Public Sub setApplicationWindowState(ByVal windowState As WordWindowState)
        Dim intWindowState As Integer = getWindowStateValue(windowState)
        Try
            If _wordApplication IsNot Nothing Then
                ' Skipped when no instance is held. Errors are logged at INFO level and never
                ' raised.
                _wordApplication.WindowState = intWindowState
            End If
        Catch ex As Exception
            SharedCode2.logEvent("Error changing application window state. " & ex.Message, SharedCode2.LogFile.LogLevel.INFO)
        End Try
    End Sub

    Public Sub setDocumentWindowState(ByVal documentFileName As String, ByVal windowState As WordWindowState)
        Dim intWindowState As Integer = getWindowStateValue(windowState)
        Try
            ' Only the document's first window is changed; a missing document or window is logged,
            ' not raised.
            _wordApplication.Documents.Item(FileUtil.ScrubFileName(documentFileName)).Windows.Item(1).WindowState = intWindowState
        Catch ex As Exception
            SharedCode2.logEvent("Error changing window state. " & ex.Message, SharedCode2.LogFile.LogLevel.INFO)
        End Try
    End Sub

    Public Function getWordApplicationProperty(ByVal propertyName As WordApplicationProperty) As String
        ' CStr(8) gives the string "8", which is the argument passed to DefaultFilePath below.
        Dim empty As String = CStr(8)
        ' Every case needs Word, so reading any property starts it if it is not running.
        openWordApplication()
        Select Case propertyName
            Case WordApplicationProperty.NAME
                Return _wordApplication.Name
            Case WordApplicationProperty.VERSION
                Return _wordApplication.Version
            Case WordApplicationProperty.STARTUP_FOLDER
                Return _wordApplication.Options.DefaultFilePath(empty)
            Case WordApplicationProperty.DOCUMENT_COUNT
                ' Each result is returned as a String, so a count of zero becomes "0", which is
                ' the text closeDocument compares against.
                Return _wordApplication.Documents.Count
            Case WordApplicationProperty.VISIBLE
                Return _wordApplication.Visible
            Case Else
                'we should not get here
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' True only when Word lists the document under its scrubbed name. A file missing from disk
    ''' throws instead of returning False.
    ''' </summary>
    Public Function documentOpen(ByVal documentFileName As String) As Boolean
        Try
            If Not FileUtil.FileExists(documentFileName) Then
                Throw New IO.FileNotFoundException("File was not found. " & documentFileName)
            End If
            Try
                ' Any lookup failure, including having no Word instance, counts as not open.
                Dim whatever As String = _wordApplication.Documents.Item(FileUtil.ScrubFileName(documentFileName)).Name
                Return True
            Catch ex2 As Exception
                Return False
            End Try
        Catch ex As Exception
            throwWordCommunicationException(ex)
        End Try
        'if we take an exception, return nothing
        Return Nothing
    End Function

    Public Sub closeDocument(ByVal documentFileName As String)
        'documentPath - fully qualified documentName
        Dim start As DateTime = Now()
        ' The limit is counted from before the loop, so all close attempts share one five-second
        ' budget.
        Dim timeOutInMS As Int32 = 5000
        Try
            If Not IO.File.Exists(documentFileName) Then
                Throw New IO.FileNotFoundException(documentFileName & " was not found.")
            End If
            ' documentOpen is evaluated again each round and checks the file on disk each time;
            ' the loop ends once Word no longer lists the document.
            While documentOpen(documentFileName)
                Dim entry As LogEntry = createLogEntry("")
                Try
                    Try
                        ' Each attempt waits 100 ms and then closes the document with its changes
                        ' saved.
                        entry.Append("Closing " & documentFileName & "...")
                        'CANNOT kill this... breaks everything worse
                        Threading.Thread.Sleep(100)
                        'CANNOT ACTIVATE ITEM!!!!
                        _wordApplication.documents.item(FileUtil.ScrubFileName(documentFileName)).Close(WORD_SAVE_CHANGES)
                    Catch ex1 As NullReferenceException
                        'document could have closed itself in background/timed out
                        Exit Sub
                    Catch ex0 As IO.FileNotFoundException
                        'document has not been closed because it is not
                        'open or it doesn't exist anymore.
                        Throw New IO.FileNotFoundException("File not found in documentOpen. " & ex0.Message, ex0)
                    Catch ex2 As Exception
                        'we still don't know the save has been released
                        If Now.Subtract(start).TotalMilliseconds > timeOutInMS Then
                            ' Other errors are retried without logging until the budget measured
                            ' from start runs out.
                            Throw New Exception("Closing report timed out. " & ex2.Message, ex2)
                        End If
                    End Try
                Finally
                    ' Each round creates its own log entry, and the entry is flushed here even
                    ' when the attempt failed.
                    entry.Flush("done")
                End Try
            End While
            ' Minimizes Word once no documents remain open; the early Exit Sub above skips this
            ' step.
            If getWordApplicationProperty(WordApplicationProperty.DOCUMENT_COUNT).Equals("0") Then
                setApplicationWindowState(WordWindowState.WINDOW_STATE_MINIMIZE)
            End If
        Catch ex As Exception
            throwWordCommunicationException(ex)
        End Try
    End Sub

    Public Sub saveDocument(ByVal documentFileName As String)
        ' Saves without closing.
        saveDocument(documentFileName, False)
    End Sub

    Public Sub saveDocument(ByVal documentFileName As String, ByVal closeAfterSave As Boolean)
        Try
            ' The name is scrubbed once here, so openDocument, the lookup and closeDocument all
            ' receive the scrubbed form, and its existence on disk is also checked in that form.
            documentFileName = FileUtil.ScrubFileName(documentFileName)
            openDocument(documentFileName)
            Dim document = _wordApplication.Documents.Item(documentFileName)
            ' Saves the document in its current format and location.
            document.Save()
            If closeAfterSave Then
                closeDocument(documentFileName)
            End If
        Catch ex As Exception
            throwWordCommunicationException(ex)
        End Try
    End Sub

    Public Function getCustomProperties(ByVal reportName As String) As Hashtable
        Try
            Dim customProperties As New Hashtable()
            openDocument(reportName)
            ' Only custom properties are read; built-in document properties are not included.
            Dim props = _wordApplication.Documents.Item(FileUtil.ScrubFileName(reportName)).CustomDocumentProperties
            For Each cp In props
                ' The key is the property name and the value is whatever Word returns for it.
                customProperties.Add(cp.Name, cp.Value)
            Next
            Return customProperties
        Catch ex As Exception
            throwWordCommunicationException(ex)
        End Try
        'If we get an exception, return null and exit function
        Return Nothing
    End Function

    Public Sub setCustomProperties(ByVal reportName As String, ByVal customProperties As Hashtable)
        Try
            openDocument(reportName)
            For Each cp In customProperties.Keys
                ' Every key and value is converted to String, so a value of 5 is stored as the
                ' text "5".
                setCustomProperty(reportName, CStr(cp), CStr(customProperties.Item(cp)))
            Next
            ' Marking the document as unsaved makes later saves and closes treat it as modified,
            ' so the new properties get written.
            _wordApplication.Documents.Item(FileUtil.ScrubFileName(reportName)).saved = False
        Catch ex As Exception
            throwWordCommunicationException(ex)
        End Try
    End Sub

    Private Sub setCustomProperty(ByVal fileName As String, ByVal name As String, ByVal value As String)
        'Core flow for this method:
        'http://www.gotreportgo.com/faxfaq/VbaWord.htm
        Dim msoPropertyTypeNumber As Integer = 1
        Dim msoPropertyTypeBoolean As Integer = 2
        Dim msoPropertyTypeDate As Integer = 3
        Dim msoPropertyTypeString As Integer = 4
        Dim msoPropertyTypeFloat As Integer = 5
        Try
            Try
                ' Assigning to an existing property updates it; a missing name raises
                ' ArgumentException, which triggers the Add below.
                _wordApplication.Documents.Item(FileUtil.ScrubFileName(fileName)).CustomDocumentProperties(name).Value = value
            Catch ex1 As ArgumentException
                ' New properties are added unlinked to document content and always typed as text,
                ' whatever the value looks like.
                _wordApplication.Documents.Item(FileUtil.ScrubFileName(fileName)).CustomDocumentProperties.Add(name, False, msoPropertyTypeString, value)
            End Try
        Catch ex As Exception
            throwWordCommunicationException(ex)
        End Try

    End Sub

End Class
