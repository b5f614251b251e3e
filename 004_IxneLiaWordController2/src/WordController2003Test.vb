' Exercises a WordController2 instance against a live Word process through NUnit. The tests drive
' the controller's file-format lookups, saving, printing, bookmarks, custom properties, macros and
' window states, then check the result on disk, through the controller's own queries, or directly
' through its exposed Word application object. Once per fixture, Word is re-registered by running
' winword.exe with /r from an install path read from the registry. Before every test, SetUp kills
' any running Word, takes a fresh controller from the factory, opens Word, empties a scratch
' folder and copies a fresh test document; TearDown kills Word again, so no process or document
' state carries between tests.
Imports IxneLia.SharedCode2
Imports IxneLia.SharedCode2.Common
Imports IxneLia.SharedCode2.CustomWrappers
Imports IxneLia.SharedCode2.Zip
Imports NUnit.Framework
Imports System
Imports System.Collections
Imports System.Diagnostics
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Threading

''' <summary>
''' The base fixture's TestFixtureSetUp runs first, and only then is Word registered. HardwareTest
''' tests need real printers whose names start with the names written in them.
''' </summary>
<TestFixture()> _
Public Class WordController2003Test
    Inherits IxneLiaTest

    ''' <summary>
    ''' Set in SetUp to the test data directory plus WordController2 with a trailing backslash, so
    ''' file names are appended without a separator.
    ''' </summary>
    Friend testRoot As String
    ''' <summary>
    ''' Scratch folder that SetUp recreates and empties, ending in a backslash. Tests copy the
    ''' template into it with File.Copy without overwrite, which only succeeds because the folder
    ''' starts empty.
    ''' </summary>
    Friend myTempDir As String
    ''' <summary>
    ''' Replaced by a new factory instance before each test, after every Word process has been
    ''' killed.
    ''' </summary>
    Friend wc As WordController2
    Dim accountName As New String("aamt")
    ''' <summary>
    ''' When True, fixture setup runs Word's registration; EnsureRegisterWordIsTrue fails if this is
    ''' switched off.
    ''' </summary>
    Dim registerWord As Boolean = True
    ''' <summary>
    ''' Writable copy of WordControllerTest-1.doc in the temporary directory, recopied in every
    ''' SetUp so edits made by one test are never seen by the next.
    ''' </summary>
    Dim testDocumentFilename As String
    ''' <summary>
    ''' Install folder read from the registry; winword.exe is appended directly, so the stored path
    ''' must end with a separator.
    ''' </summary>
    Protected officeRoot As String

    <Test()> _
    Public Sub GetWordStartupDirectory()
        ' Only non-null is checked; InstallMacroFile builds its target path from the same value.
        Dim o As String = wc.getWordStartupDirectory

        NUnit.Framework.Assert.IsNotNull(o)
    End Sub

    <Test(), _
      ExpectedException(GetType(FileNotFoundException))> _
    Public Sub InstallMacroFile_FileDoesNotExist()
        ' A missing source must surface as FileNotFoundException rather than being skipped.
        wc.installMacroFile("this file does not exist")
    End Sub

    <Test()> _
    Public Sub InstallMacroFile()
        Dim macroFilename As String = testRoot + "TELSARIXMacrosTest.dot"
        Dim macroFileTarget As String
        macroFileTarget = wc.getWordStartupDirectory + "\TELSARIXMacrosTest.dot"

        ' Releases documents held by the controller's Word so that the installed template can be
        ' unlocked and deleted.
        wc.cleanUp()

        ' if we have previously created a document and 
        ' still have a handle open for that document, 
        ' then we must wait for that program to clear up.
        Dim x As Int16 = 0
        ' Polls at most 50 times at 100 ms, about five seconds, for the lock on the installed copy
        ' to clear. File.Exists is tested first, so IsLocked is only asked about a file that is
        ' present. If the lock outlasts the wait, the loop still ends and the delete below runs
        ' anyway.
        Do While x < 50 And File.Exists(macroFileTarget) AndAlso FileUtil.IsLocked(macroFileTarget)
            Thread.Sleep(100)
            x += 1
        Loop

        ' Delete any existing macro file fromn the installation location
        File.Delete(macroFileTarget)
        ' File.Delete does not throw for an absent file, so this confirms the target slot is empty
        ' whether or not an earlier run left a copy.
        NUnit.Framework.Assert.IsFalse(File.Exists(macroFileTarget))

        ' assert will fail if there is no data file in the test data directory
        NUnit.Framework.Assert.IsTrue(File.Exists(macroFilename))
        ' The install must copy into the startup directory under the same file name used to build
        ' macroFileTarget.
        wc.installMacroFile(macroFilename)

        ' windows may need some time to clean up again
        wc.cleanUp()
        ' Existence alone is checked, not the content of the copy.
        NUnit.Framework.Assert.IsTrue(File.Exists(macroFileTarget))

    End Sub

    <Test()> _
    Public Sub GetFileFormats()
        Dim myHashTable As Hashtable
        myHashTable = wc.getFileFormats()
        ' Keys are cast to Integer by the loop, so the table is expected to map integer format
        ' codes to descriptions; the pairs are only written to debug output.
        For Each key As Integer In myHashTable.Keys
            Debug.WriteLine("key = " & key & " - value " & myHashTable(key))
        Next

        wc.cleanUp()
    End Sub

    <Test()> _
    Public Sub ValidReportFormat_Exists()
        ' Format code 0 must be present in the controller's format table.
        Dim bValidFormat As Boolean = wc.validFileFormat(0)
        wc.cleanUp()

        Assert.AreEqual(True, bValidFormat)
    End Sub


    <Test()> _
    Public Sub ValidReportFormat_notExists()
        ' 9999 serves as a code outside the table, so validFileFormat must answer False instead of
        ' throwing.
        Dim bValidFormat As Boolean = wc.validFileFormat(9999)
        wc.cleanUp()

        Assert.AreEqual(False, bValidFormat)
    End Sub

    <Test()> _
    Public Sub GetReportFormatExt_Exists()
        ' Code 2 maps to the extension txt with no leading dot; the save tests use the same code
        ' and expect a .txt output file.
        Dim formatExt As String = wc.getFileFormatExt(2)
        wc.cleanUp()

        Assert.AreEqual(formatExt, "txt")
    End Sub

    <Test(), _
      ExpectedException(GetType(Exception))> _
    Public Sub GetReportFormatExt_notExists()
        ' An unknown code must throw; in that case the cleanUp below is not reached.
        Dim formatExt As String = wc.getFileFormatExt(9999)
        wc.cleanUp()

    End Sub

    <Test(), _
    ExpectedException(GetType(FileNotFoundException))> _
    Public Sub SaveDocumentAs_InvalidOriginalDocument()
        Dim originalFileName As String = "does not exist"
        Dim newFileName As String = "doc1"
        Dim newFileNameExt As String = "txt"
        Dim newFilePath As String = "c:\temp"

        ' Built only for the pre-checks: c:\temp\doc1.txt.
        Dim newFileNamePath As String = newFilePath + "\" + newFileName + "." + newFileNameExt

        File.Delete(newFileNamePath)
        Assert.AreEqual(False, File.Exists(newFileNamePath))
        Assert.AreEqual(False, File.Exists(originalFileName))
        ' The missing original must be reported as FileNotFoundException before any output is
        ' produced.
        wc.saveDocumentAs(originalFileName, newFileName, newFilePath, 2)

    End Sub

    <Test(), _
      ExpectedException(GetType(Exception))> _
    Public Sub SaveDocumentAs_NewFileNameInvalid()
        Dim newFileName As String = ""
        Dim newFileNameExt As String = "txt"
        ' With an empty name the expected path reduces to the temporary directory followed by
        ' \.txt.
        Dim newFilePath As String = TemporaryDirectory() + "\" + newFileName + "." + newFileNameExt

        File.Delete(newFilePath)
        Assert.AreEqual(False, File.Exists(newFilePath))
        wc.saveDocumentAs(testDocumentFilename, newFileName, TemporaryDirectory(), 2)

    End Sub

    <Test()> _
       Public Sub SaveDocumentAs_FilePathNotExists()
        Dim newFileName As String = "doc1"
        Dim newFileNameExt As String = "txt"
        Dim newFilePath As String = myTempDir
        Dim newFileNamePath As String = newFilePath + "\" + newFileName + "." + newFileNameExt

        ' Directory.Delete without recursion only removes an empty folder; SetUp has just emptied
        ' myTempDir of files, so this deletes it and saveDocumentAs must create the missing folder
        ' itself.
        If Directory.Exists(newFilePath) Then
            Directory.Delete(newFilePath)
        End If
        Assert.AreEqual(False, Directory.Exists(newFilePath))
        Assert.AreEqual(True, File.Exists(testDocumentFilename))
        wc.saveDocumentAs(testDocumentFilename, newFileName, newFilePath, 2)
        ' Only the recreated folder is checked, not the saved file.
        Assert.AreEqual(True, Directory.Exists(newFilePath))
    End Sub

    <Test(), _
       ExpectedException(GetType(Exception))> _
    Public Sub SaveDocumentAs_InvalidFileFormat()
        Dim newFileName As String = "doc1"
        Dim newFileNameExt As String = "txt"
        Dim newFilePath As String = myTempDir
        Dim newFileNamePath As String = newFilePath + "\" + newFileName + "." + newFileNameExt

        ' Starts from the same state as the test above, so the format code 9999 is the only input
        ' that differs from a passing save.
        If Directory.Exists(newFilePath) Then
            If File.Exists(newFileNamePath) Then
                File.Delete(newFileNamePath)
            End If
            Assert.AreEqual(False, File.Exists(newFileNamePath))
            Directory.Delete(newFilePath)
        End If
        Assert.AreEqual(False, Directory.Exists(newFilePath))
        wc.saveDocumentAs(testDocumentFilename, newFileName, newFilePath, 9999)

    End Sub

    <Test()> _
       Public Sub SaveDocumentAs_ValidInput()
        Dim newFileName As String = "doc1"
        Dim newFileNameExt As String = "txt"
        Dim newFilePath As String = TemporaryDirectory()
        ' Path.Combine inserts the separator, giving the temporary directory plus doc1.txt, the
        ' name saveDocumentAs is expected to produce from its name and format arguments.
        Dim newFileNamePath As String = Path.Combine(newFilePath, newFileName & "." & newFileNameExt)

        If File.Exists(newFileNamePath) Then
            File.Delete(newFileNamePath)
        End If
        Assert.IsFalse(File.Exists(newFileNamePath))
        wc.saveDocumentAs(testDocumentFilename, newFileName, newFilePath, 2)
        Assert.IsTrue(File.Exists(newFileNamePath))

    End Sub

    <Test()> _
    Public Sub GetActivePrinterName_Valid()
        Dim printerName As String
        ' Passes as long as reading the active printer does not throw.
        printerName = wc.getActivePrinter()
    End Sub

    <Test(), _
    Category("HardwareTest")> _
    Public Sub PrintDocument_NoPrinterSpecified()
        Dim defaultPrinter As String = "DefaultTestPrinter"
        Dim altPrinter As String = "Test2Printer"

        ' With closeAfterPrint True the document must be closed afterwards and the active printer
        ' left at the default, compared by prefix only.
        wc.printDocument(testDocumentFilename, True)
        Assert.IsFalse(wc.documentOpen(testDocumentFilename))
        Assert.IsTrue(wc.getActivePrinter().StartsWith(defaultPrinter))
    End Sub

    <Test(), _
     Category("HardwareTest")> _
    Public Sub PrintDocument_DefaultPrinterSpecified()
        Dim defaultPrinter As String = "DefaultTestPrinter"
        Dim altPrinter As String = "Test2Printer"

        ' Naming the default printer explicitly must end in the same state as passing no printer.
        wc.printDocument(testDocumentFilename, True, defaultPrinter)
        Assert.IsFalse(wc.documentOpen(testDocumentFilename))
        Assert.IsTrue(wc.getActivePrinter().StartsWith(defaultPrinter))
    End Sub

    <Test(), _
    Category("HardwareTest")> _
    Public Sub PrintDocument_AltPrinterSpecified()
        Dim defaultPrinter As String = "DefaultTestPrinter"
        Dim altPrinter As String = "Test2Printer"
        Dim newFileName As String = testDocumentFilename
        ' Printing to another printer must leave Word's active printer back on the default
        ' afterwards, which the prefix check below verifies.
        wc.printDocument(newFileName, True, altPrinter)
        Assert.IsFalse(wc.documentOpen(newFileName))
        Assert.IsTrue(wc.getActivePrinter().StartsWith(defaultPrinter))
    End Sub

    <Test(), _
      ExpectedException(GetType(COMException))> _
    Public Sub PrintDocument_PrinterNotExists()
        Dim defaultPrinter As String = "DefaultTestPrinter"
        Dim altPrinter As String = "Test2Printer"

        ' An unknown printer name is expected to surface as the COM error raised through Word.
        wc.printDocument(testDocumentFilename, True, "bogus_printer_name")
    End Sub

    <Test(), _
      ExpectedException(GetType(FileNotFoundException))> _
    Public Sub PrintDocument_DocumentDoesNotExist()
        Dim defaultPrinter As String = "DefaultTestPrinter"
        Dim altPrinter As String = "Test2Printer"

        ' A missing file must fail as FileNotFoundException before any printing is attempted.
        wc.printDocument("bogus_filename_to_print", True)
    End Sub

    <Test()> _
    Public Sub PrintDocument_NotOpen_CloseAfterPrint_False()
        ' With closeAfterPrint False the document must remain open in Word after printing.
        wc.printDocument(testDocumentFilename, False)
        Assert.IsTrue(wc.documentOpen(testDocumentFilename))
    End Sub

    <Test()> _
    Public Sub PrintDocument_NotOpen_CloseAfterPrint_True()
        wc.printDocument(testDocumentFilename, True)
        Assert.IsFalse(wc.documentOpen(testDocumentFilename))
    End Sub

    <Test()> _
    Public Sub PrintDocument_AlreadyOpen()
        wc.printDocument(testDocumentFilename, False)
        Assert.IsTrue(wc.documentOpen(testDocumentFilename))
    End Sub

    <Test()> _
     Public Sub PrintDocument_NotAlreadyOpen()
        ' Opening first means printDocument meets a document that is already loaded; it must still
        ' be open afterwards.
        wc.openDocument(testDocumentFilename)
        wc.printDocument(testDocumentFilename, False)
        Assert.IsTrue(wc.documentOpen(testDocumentFilename))
    End Sub

    <Test()> _
    Public Sub BeginKillWordWindowsThread()
        ' The thread is checked immediately after the call, so it must be running by the time the
        ' method returns.
        wc.BeginKillWordWindowsThread()

        Assert.IsNotNull(wc.killWordWindowsThread)
        Assert.IsTrue(wc.killWordWindowsThread.IsAlive)
    End Sub

    <Test()> _
    Public Sub WordStartupFolder()
        ' Expected path built from the user profile; String.Compare with ignoreCase True returns 0
        ' when both paths match apart from case.
        Dim startUpFolder As String = System.Environment.GetEnvironmentVariable("userprofile") & "\application data\microsoft\word\startup"
        Dim wordFolderStringCompareResult As Int16
        wordFolderStringCompareResult = CInt(String.Compare(startUpFolder, wc.wordStartUpFolder, True))
        Assert.AreEqual(0, wordFolderStringCompareResult)
    End Sub

    <Test()> _
    Public Sub OfficeVersionNumber()
        ' The controller must report the same version string that the fixture uses for the
        ' registry lookup.
        Assert.AreEqual(GetWordApplicationVersion(), wc.getWordApplicationProperty(Enumerations.WordApplicationProperty.VERSION))
    End Sub

    <Test()> _
    Public Sub GetWordApplicationProperty()
        Dim startUpFolder As String = System.Environment.GetEnvironmentVariable("userprofile") & "\application data\microsoft\word\startup"
        Dim wordFolderStringCompareResult As Int16
        wordFolderStringCompareResult = CInt(String.Compare(startUpFolder, wc.getWordApplicationProperty(Enumerations.WordApplicationProperty.STARTUP_FOLDER), True))
        Assert.AreEqual(0, wordFolderStringCompareResult)
        Assert.AreEqual(GetWordApplicationVersion(), wc.getWordApplicationProperty(Enumerations.WordApplicationProperty.VERSION))
        Assert.AreEqual("Microsoft Word", wc.getWordApplicationProperty(Enumerations.WordApplicationProperty.NAME))
        ' Properties come back as strings; the count is zero right after SetUp opens Word and one
        ' after newDocument with an empty template name.
        Assert.AreEqual("0", wc.getWordApplicationProperty(Enumerations.WordApplicationProperty.DOCUMENT_COUNT))
        wc.newDocument("", myTempDir & "1.doc")
        Assert.AreEqual("1", wc.getWordApplicationProperty(Enumerations.WordApplicationProperty.DOCUMENT_COUNT))
    End Sub

    <Test()> _
    Public Sub OpenWordApplication()
        ' Calling openWordApplication a second time must reuse the running instance, so WordUtil
        ' still counts exactly one Word process.
        wc.openWordApplication()
        Dim tempNum As Integer
        tempNum = WordUtil.getNumberOfWordsRunning()

        Assert.AreEqual(1, tempNum)
        wc.openWordApplication()
        Assert.AreEqual(1, WordUtil.getNumberOfWordsRunning())

    End Sub

    <Test()> _
    Public Sub InvisibleOpenWordApplication()
        ' Closing documents and the application first means the next open starts a new instance to
        ' which WordVisible False applies.
        wc.closeDocuments()
        wc.closeApplication()
        wc.WordVisible = False
        wc.openWordApplication()
        Dim tempNum As Integer
        tempNum = WordUtil.getNumberOfWordsRunning()

        Assert.AreEqual(1, tempNum)
        ' The VISIBLE property comes back as a string and is converted with CBool.
        Assert.IsFalse(CBool(wc.getWordApplicationProperty(Enumerations.WordApplicationProperty.VISIBLE)))
    End Sub

    <Test()> _
    Public Sub Cleanup()
        ' cleanUp is run with zero, one and two new documents open; the test passes as long as
        ' none of the calls throws.
        wc.openWordApplication()
        wc.cleanUp()
        wc.newDocument("", myTempDir & "1.doc")
        wc.cleanUp()
        wc.newDocument("", myTempDir & "2.doc")
        wc.newDocument("", myTempDir & "3.doc")
        wc.cleanUp()
    End Sub

    <Test(), _
     ExpectedException(GetType(FileNotFoundException))> _
    Public Sub GetDocumentBookmarksFileDoesNotExist()
        wc.getDocumentBookmarks(testRoot & "THIS DOCUMENT DOES NOT EXIST.doc")

    End Sub

    <Test()> _
       Public Sub GetDocumentBookmarks()
        ' The bookmark count of 6 is checked with the document open and again after it is closed,
        ' so the result must not depend on its open state.
        wc.openDocument(testDocumentFilename)
        Dim tempHashTable As Hashtable
        tempHashTable = wc.getDocumentBookmarks(testDocumentFilename)
        Assert.AreEqual(6, tempHashTable.Count)
        wc.closeDocument(testDocumentFilename)

        tempHashTable = wc.getDocumentBookmarks(testDocumentFilename)
        Assert.AreEqual(6, tempHashTable.Count)
    End Sub


    <Test()> _
    Public Sub SetDocumentBookmarks()

        Dim tempHashTable As Hashtable
        Dim errorStr As String

        tempHashTable = wc.getDocumentBookmarks(testDocumentFilename)
        ' Values are assigned only to names the document defines; ONE_SPACE is set but its result
        ' is not asserted.
        tempHashTable("HEADER_BOOKMARK") = "HEADER_BOOKMARK_VALUE"
        tempHashTable("FOOTER_BOOKMARK") = "FOOTER_BOOKMARK_VALUE"
        tempHashTable("BODY_BOOKMARK") = "BODY_BOOKMARK_VALUE"
        tempHashTable("ONE_SPACE") = "ONE_SPACE_VALUE"
        tempHashTable("EMPTY_BOOKMARK") = "EMPTY_BOOKMARK_VALUE"

        errorStr = wc.setDocumentBookmarks(testDocumentFilename, tempHashTable)

        ' Reads back straight from the Word object model, where Documents.Item is indexed by the
        ' full file path.
        Assert.AreEqual("HEADER_BOOKMARK_VALUE", wc._wordApplication.Documents.Item(testDocumentFilename).Bookmarks.Item("HEADER_BOOKMARK").Range.Text)
        Assert.AreEqual("FOOTER_BOOKMARK_VALUE", wc._wordApplication.Documents.Item(testDocumentFilename).Bookmarks.Item("FOOTER_BOOKMARK").Range.Text)
        Assert.AreEqual("BODY_BOOKMARK_VALUE", wc._wordApplication.Documents.Item(testDocumentFilename).Bookmarks.Item("BODY_BOOKMARK").Range.Text)
        Assert.AreEqual("EMPTY_BOOKMARK_VALUE", wc._wordApplication.Documents.Item(testDocumentFilename).Bookmarks.Item("EMPTY_BOOKMARK").Range.Text)
        ' A null error string means every key matched a bookmark in the document.
        Assert.IsNull(errorStr)

        ' SaveChanges 0 closes all documents and discards the edits, so the next read starts from
        ' the file as copied in SetUp.
        wc._wordApplication.Documents.Close(SaveChanges:=0)

        tempHashTable = wc.getDocumentBookmarks(testDocumentFilename)
        tempHashTable("BODY_BOOKMARK") = "BODY_BOOKMARK_VALUE"
        tempHashTable("BODY_DOES_NOT_EXIST") = "BODY_DOES_NOT_EXIST_VALUE"
        tempHashTable("BODY_DOES_NOT_EXIST_2") = "BODY_DOES_NOT_EXIST_2_VALUE"

        ' Names with no matching bookmark do not stop the call; BODY_BOOKMARK is still written.
        errorStr = wc.setDocumentBookmarks(testDocumentFilename, tempHashTable)
        Assert.AreEqual("BODY_BOOKMARK_VALUE", wc._wordApplication.Documents.Item(testDocumentFilename).Bookmarks.Item("BODY_BOOKMARK").Range.Text)
        ' Unmatched names are joined with a comma and a space. The expected order is not insertion
        ' order, so the assertion relies on the order in which setDocumentBookmarks walks the
        ' Hashtable.
        Assert.AreEqual("BODY_DOES_NOT_EXIST_2, BODY_DOES_NOT_EXIST", errorStr)


        tempHashTable = wc.getDocumentBookmarks(testDocumentFilename)
        tempHashTable("OVERLAP_PART_A_BOOKMARK") = "OVERLAP_PART_A_BOOKMARK_VALUE"
        ' Has no assertion and passes as long as writing the overlapping bookmark does not throw.
        errorStr = wc.setDocumentBookmarks(testDocumentFilename, tempHashTable)

    End Sub

    <Test()> _
    Public Sub CallApplicationMacro()
        ' canWeTalk runs before any document exists; the remaining macros run after newDocument,
        ' and all these names must resolve in the started Word.
        wc.callApplicationMacro("canWeTalk")

        wc.newDocument("", myTempDir & "1.doc")

        wc.callApplicationMacro("nextBookMark")

        wc.callApplicationMacro("previousBookMark")

        wc.callApplicationMacro("returnToTouchType")

        wc.callApplicationMacro("returnToTouchTypeSC")

        wc.callApplicationMacro("setDocumentStart")
    End Sub


    <Test(), _
     ExpectedException(GetType(Exception))> _
     Public Sub CallApplicationMacroDoesNotExist()
        ' A macro name Word cannot resolve must raise an exception instead of being ignored.
        wc.callApplicationMacro("thisMacroShouldNeverExist!@$!JASDFJ")
    End Sub

    <Test(), _
     ExpectedException(GetType(IOException))> _
    Public Sub NewDocumentDocumentFileNameExists()
        ' The template is copied into the scratch folder, which SetUp guarantees is empty, so
        ' File.Copy without overwrite succeeds.
        System.IO.File.Copy(testRoot + "TT_Test_Template.dot", myTempDir + "TT_Test_Template.dot")
        wc.newDocument(myTempDir + "TT_Test_Template.dot", myTempDir & "1.doc")
        ' The first call creates 1.doc on disk, so the second call with the same target must raise
        ' IOException.
        wc.newDocument(myTempDir + "TT_Test_Template.dot", myTempDir & "1.doc")
    End Sub

    <Test(), _
     ExpectedException(GetType(COMException))> _
    Public Sub NewDocumentTemplateDoesNotExist()
        ' A missing template is expected to be reported by Word as a COMException, not as
        ' FileNotFoundException.
        wc.newDocument(testRoot + "TT_Test_Template_DOESNOTEXIST.dot", myTempDir & "1.doc")
    End Sub

    <Test()> _
    Public Sub NewDocument()
        System.IO.File.Copy(testRoot + "TT_Test_Template.dot", myTempDir + "TT_Test_Template.dot")
        wc.newDocument(myTempDir + "TT_Test_Template.dot", myTempDir & "1.doc")
        Assert.IsTrue(wc.documentOpen(myTempDir & "1.doc"))
        ' newDocument must both leave the document open and write it to disk at the given path.
        Assert.IsTrue(FileUtil.FileExists(myTempDir & "1.doc"))
    End Sub


    <Test(), _
     ExpectedException(GetType(FileNotFoundException))> _
    Public Sub DocumentOpenFileNotFound()
        ' Querying a path that does not exist throws instead of returning False.
        wc.documentOpen(myTempDir & "1.doc")
    End Sub


    <Test()> _
    Public Sub DocumentOpen()
        System.IO.File.Copy(testRoot + "TT_Test_Template.dot", myTempDir + "TT_Test_Template.dot")
        wc.newDocument(myTempDir + "TT_Test_Template.dot", myTempDir & "1.doc")
        Assert.IsTrue(wc.documentOpen(myTempDir & "1.doc"))
        wc.closeDocument(myTempDir & "1.doc")
        ' After closeDocument the same path must report as not open, while the file remains on
        ' disk.
        Assert.IsFalse(wc.documentOpen(myTempDir & "1.doc"))
    End Sub

    <Test(), _
      ExpectedException(GetType(FileNotFoundException))> _
    Public Sub CloseDocumentFileNotFound()
        ' Closing a path that does not exist throws FileNotFoundException.
        wc.closeDocument(myTempDir & "1.doc")
    End Sub

    <Test()> _
    Public Sub CloseDocument()
        System.IO.File.Copy(testRoot + "TT_Test_Template.dot", myTempDir + "TT_Test_Template.dot")
        wc.newDocument(myTempDir + "TT_Test_Template.dot", myTempDir & "1.doc")
        Assert.IsTrue(wc.documentOpen(myTempDir & "1.doc"))
        wc.closeDocument(myTempDir & "1.doc")
        Assert.IsFalse(wc.documentOpen(myTempDir & "1.doc"))
        Assert.IsFalse(wc.documentOpen(myTempDir & "1.doc"))
        ' Closing a document that exists on disk but is no longer open must not throw.
        wc.closeDocument(myTempDir & "1.doc")
        Assert.IsFalse(wc.documentOpen(myTempDir & "1.doc"))
    End Sub

    <Test()> _
    Public Sub SaveDocument()
    End Sub


    <Test()> _
    Public Sub SetDocumentWindowState()
        Dim filename As String = myTempDir & "1.doc"
        wc.newDocument("", filename)
        wc.setDocumentWindowState(filename, Enumerations.WordWindowState.WINDOW_STATE_MAXIMIZE)
        ' Word's numeric WindowState reads back 1 for maximize, 2 for minimize and 0 for normal on
        ' the document's first window.
        Assert.AreEqual(1, wc._wordApplication.Documents.Item(filename).Windows.Item(1).WindowState)
        wc.setDocumentWindowState(filename, Enumerations.WordWindowState.WINDOW_STATE_MINIMIZE)
        Assert.AreEqual(2, wc._wordApplication.Documents.Item(filename).Windows.Item(1).WindowState)
        wc.setDocumentWindowState(myTempDir & "1.doc", Enumerations.WordWindowState.WINDOW_STATE_NORMAL)
        Assert.AreEqual(0, wc._wordApplication.Documents.Item(filename).Windows.Item(1).WindowState)
    End Sub


    <Test()> _
    Public Sub GetCustomProperties()
        Dim outputFilename As String = myTempDir + "1.doc"
        ' The template here is a .doc; the output is expected to carry its custom property
        ' prop_test with the value text_value.
        wc.newDocument(testRoot + "WordControllerTest-2.doc", outputFilename)
        Dim customProperties As Hashtable
        customProperties = wc.getCustomProperties(outputFilename)
        Assert.AreEqual("text_value", customProperties("prop_test"))
        Dim bookmarks As New Hashtable
        ' Bookmarks are read from the new document but not asserted.
        bookmarks = wc.getDocumentBookmarks(outputFilename)
    End Sub

    <Test()> _
     Public Sub SetCustomProperties()
        Dim outputFilename As String = myTempDir + "1.doc"
        wc.newDocument(testRoot + "WordControllerTest-2.doc", outputFilename)
        Dim customProperties As New Hashtable
        customProperties.Add("prop_test", "prop_test_changed")
        ' The changed value must survive closing and reopening, so it has to be written to the
        ' file by the time closeDocument returns.
        wc.setCustomProperties(outputFilename, customProperties)
        wc.closeDocument(outputFilename)
        wc.openDocument(outputFilename)
        customProperties = wc.getCustomProperties(outputFilename)
        Assert.AreEqual("prop_test_changed", customProperties("prop_test"))
    End Sub

    <Test()> _
    Public Sub OpenDocument()

    End Sub

    '''<summary>
    ''' Run only to initially install MSWord via command line and ensure
    ''' registered properly
    ''' </summary>
    <Test()> _
    Public Sub EnsureRegisterWordIsTrue()
        ' Fails whenever registration has been switched off, so a run without it is visible.
        Assert.IsTrue(registerWord)
    End Sub

    <TestFixtureSetUp()> _
    Public Overrides Sub TestFixtureSetUp()
        MyBase.TestFixtureSetUp()
        Log.logEvent("Registering MS Word Application")
        If registerWord Then
            ' The registry key is built from the version string; with the default it is
            ' SOFTWARE\Microsoft\Office\11.0\Word\InstallRoot, value Path.
            officeRoot = RegistryUtil.GetValue("SOFTWARE\Microsoft\Office\" & GetWordApplicationVersion() & "\Word\InstallRoot", "Path")
            ' Waits at most 60000 ms, one minute, for the registration run, then disposes the
            ' Process object without stopping a process still running.
            Using p As Process = Process.Start(officeRoot & "winword.exe", "/r")
                p.WaitForExit(60000)
            End Using

        End If
        Log.logEvent("Registered MS Word Application")
    End Sub

    <SetUp()> _
    Public Sub SetUp()
        ' Kills every Word process before creating the controller, so each test starts with a
        ' single fresh instance.
        WordUtil.KillWordApplications()

        wc = WordControllerFactory.getWordController
        wc.openWordApplication()
        Log.logEvent("Started word version: " + wc._wordApplication.Version)
        ' Folder name kept as written; the trailing backslash lets tests append file names
        ' directly.
        myTempDir = TemporaryDirectory() + "\WordContoller\"
        Directory.CreateDirectory(myTempDir)
        FileUtil.EmtpyDirectory(myTempDir)
        ' Guards the tests that copy into this folder without overwrite.
        Assert.AreEqual(0, Directory.GetFiles(myTempDir).Length)

        testRoot = TestDataDirectory() + "\WordController2\"

        testDocumentFilename = TemporaryDirectory() & "\WordControllerTest-1.doc"
        ' File.Copy without overwrite throws if the target exists, so any copy left by an earlier
        ' test is deleted first.
        If File.Exists(testDocumentFilename) Then
            File.Delete(testDocumentFilename)
        End If
        File.Copy(testRoot & "WordControllerTest-1.doc", testDocumentFilename)

    End Sub

    <TearDown()> _
    Public Sub Teardown()
        ' Kills Word even after a failed test, so no open document or process leaks into the next
        ' test.
        WordUtil.KillWordApplications()
    End Sub

    Protected Overridable Function GetWordApplicationVersion() As String
        ' Used both for the registry path of the install folder and as the version the controller
        ' must report; Overridable so a derived fixture can supply a different string.
        Return "11.0"
    End Function

End Class
