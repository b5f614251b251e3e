Imports System.IO
Imports System.Threading
Imports IxneLia.SharedCode2
Imports IxneLia.WordController2.Enumerations
Imports NUnit.Framework

''' <summary>
''' The controller's jobs with the template and macro file of TestData. Word's settings (startup
''' folder, printers, print folder) point into a new temporary folder.
''' </summary>
<TestFixture()> Public Class WordControllerTest
    ''' <summary>
    ''' Unique temporary folder for one fixture run. It holds Config.ini, Word's startup folder, the
    ''' prints and every report, and FixtureTearDown deletes all of it recursively.
    ''' </summary>
    Private _folder As String
    ''' <summary>
    ''' TestData beside the test assembly supplies ReportTemplate.dot and Macros.dot.
    ''' </summary>
    Private _testData As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TestData")
    ''' <summary>
    ''' Each test gets a new controller from SetUp with Word already opened, and TearDown calls
    ''' cleanUp on it.
    ''' </summary>
    Private wc As WordController2

    <TestFixtureSetUp()> Public Sub FixtureSetUp()
        _folder = Path.Combine(Path.GetTempPath(), "WordControllerTest-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(_folder)
        ' Config is pointed at the temporary file before any setting is written. The Application
        ' object reads StartupPath, PrintFolder and Printers from section Word when it is created,
        ' and that happens later, in SetUp.
        Config.setFilename(Path.Combine(_folder, "Config.ini"))
        Config.SetSetting("Word", "StartupPath", Path.Combine(_folder, "STARTUP"))
        Config.SetSetting("Word", "PrintFolder", Path.Combine(_folder, "Prints"))
        ' The list is split on commas and trimmed, and its first entry is the default active
        ' printer. So "Printer" is active at the start, and "Second" can only be chosen by name.
        Config.SetSetting("Word", "Printers", "Printer,Second")
    End Sub

    <TestFixtureTearDown()> Public Sub FixtureTearDown()
        Directory.Delete(_folder, True)
    End Sub

    <SetUp()> Public Sub SetUp()
        wc = WordControllerFactory.getWordController()
        wc.openWordApplication()
    End Sub

    <TearDown()> Public Sub TearDown()
        wc.cleanUp()
    End Sub

    ''' <summary>
    ''' Makes a document from the template under the given file name in _folder. The full path it
    ''' returns is the key that the other controller calls take to find the document.
    ''' </summary>
    Private Function NewReport(ByVal name As String) As String
        Dim report As String = Path.Combine(_folder, name)
        wc.newDocument(Path.Combine(_testData, "ReportTemplate.dot"), report)
        Return report
    End Function

    <Test()> Public Sub GetWordController()
        ' Word reports 16.0 unless a setting says otherwise.
        Assert.IsInstanceOf(GetType(WordController2016), WordControllerFactory.getWordController())
        Assert.IsTrue(WordControllerFactory.wordInstalled())
    End Sub

    <Test()> Public Sub WordInstalled_NotAllowed()
        ' The flag stays off for this test only. Config is shared by the whole fixture, so Finally
        ' turns it back on and the later tests still find Word.
        Config.SetSetting("Word", "AllowWord2016", "False")
        Try
            Assert.IsFalse(WordControllerFactory.wordInstalled())
        Finally
            Config.SetSetting("Word", "AllowWord2016", "True")
        End Try
    End Sub

    <Test()> Public Sub OpenSaveAndClose()
        ' Starts the watcher thread that is checked at the end; the test expects it to outlive the
        ' closed documents.
        wc.BeginKillWordWindowsThread()
        Dim report As String = NewReport("open.doc")
        Assert.IsTrue(wc.documentOpen(report))
        wc.saveDocument(report)
        ' Plain Text: the open document becomes open.txt.
        wc.saveDocumentAs(report, "open", _folder, 2, True)
        ' Format 2 is a text format, so only the concatenated text of the document's ranges is
        ' written. Bookmarks, properties and modules are dropped.
        Assert.AreEqual("Patient: " & vbLf & "Findings: (findings)", File.ReadAllText(Path.Combine(_folder, "open.txt")))
        wc.openDocument(report)
        Assert.AreEqual("1", wc.getWordApplicationProperty(WordApplicationProperty.DOCUMENT_COUNT))
        wc.closeDocuments()
        Assert.IsFalse(wc.documentOpen(report))
        ' The kill thread looks for Word's repair window once a second and goes on.
        Thread.Sleep(1500)
        Assert.IsTrue(wc.killWordWindowsThread.IsAlive)
    End Sub

    <Test()> Public Sub SaveDocumentAs_RichText()
        ' The stand-in has no RTF writer: it saves its own document form, which opens again.
        wc.saveDocumentAs(NewReport("rich.doc"), "rich", _folder, 6, True)
        Assert.AreEqual("(findings)", wc.getDocumentBookmarks(Path.Combine(_folder, "rich.rtf"))("BODY_BOOKMARK"))
    End Sub

    <Test()> Public Sub SaveDocumentAs_InvalidFormat()
        Dim report As String = NewReport("invalid.doc")
        ' The reason for the failure is not on the outer exception but on its InnerException.
        Dim ex As Exception = Assert.Throws(Of WordController2.WordCommunicationException)(Sub() wc.saveDocumentAs(report, "invalid", _folder, 9999))
        Assert.AreEqual("fileFormat (9999) is invalid.", ex.InnerException.Message)
    End Sub

    <Test()> Public Sub FillBookmarksAndProperties()
        Dim report As String = NewReport("fill.doc")
        Assert.AreEqual("(findings)", wc.getDocumentBookmarks(report)("BODY_BOOKMARK"))
        Dim values As New Hashtable()
        values("PATIENT_NAME") = "Jane Roe"
        values("BODY_BOOKMARK") = "Normal."
        ' Nothing means every key matched a bookmark. Writing a range's text deletes the bookmark
        ' over it, so reading PATIENT_NAME back below also shows that the bookmark was set again.
        Assert.IsNull(wc.setDocumentBookmarks(report, values))
        Dim properties As New Hashtable()
        properties("prop_test") = "changed"
        properties("ReportId") = "42"
        wc.setCustomProperties(report, properties)
        ' After the close, the values read below must come from what was written to the report
        ' file.
        wc.closeDocument(report)

        Dim bookmarks As Hashtable = wc.getDocumentBookmarks(report)
        Assert.AreEqual("Jane Roe", bookmarks("PATIENT_NAME"))
        Assert.AreEqual("Normal.", bookmarks("BODY_BOOKMARK"))
        properties = wc.getCustomProperties(report)
        Assert.AreEqual("changed", properties("prop_test"))
        Assert.AreEqual("42", properties("ReportId"))
    End Sub

    <Test()> Public Sub SetDocumentBookmarks_Missing()
        Dim values As New Hashtable()
        values("NO_SUCH_BOOKMARK") = "text"
        ' A key that no bookmark matches is returned instead of Nothing.
        Assert.AreEqual("NO_SUCH_BOOKMARK", wc.setDocumentBookmarks(NewReport("missing.doc"), values))
    End Sub

    <Test()> Public Sub InstallAndRunMacros()
        wc.installMacroFile(FileUtil.ScrubFileName(Path.Combine(_testData, "Macros.dot")))
        Assert.IsTrue(File.Exists(Path.Combine(wc.getWordStartupDirectory(), "Macros.dot")))
        ' Run succeeds only if some startup template or open document has a module that defines
        ' this Sub or Function. Otherwise it fails, as CallApplicationMacro_Missing expects.
        wc.callApplicationMacro("setDocumentStart")
        Dim names As String = wc.getDocumentMacroNames(NewReport("macros.doc"))
        StringAssert.Contains("Macro: Public Sub setDocumentStart()", names)
        StringAssert.Contains("Macro: Sub nextBookMark()", names)
    End Sub

    <Test()> Public Sub CallApplicationMacroFunction()
        wc.installMacroFile(FileUtil.ScrubFileName(Path.Combine(_testData, "Macros.dot")))
        ' The stand-in finds the Function but runs no VBA, so its value is Nothing.
        Assert.IsNull(wc.callApplicationMacroFunction("getBookmarkCount"))
    End Sub

    ''' <summary>
    ''' Run throws a COMException for a name no module defines, and the controller reports it as a
    ''' plain Exception with this message.
    ''' </summary>
    <Test(), ExpectedException(GetType(Exception), ExpectedMessage:="Error running macro: noSuchMacro")> _
    Public Sub CallApplicationMacro_Missing()
        wc.callApplicationMacro("noSuchMacro")
    End Sub

    <Test()> Public Sub PrintAndDowngrade()
        Dim report As String = NewReport("print.doc")
        ' A print writes the document's text to PrintFolder/<active printer>/<name>-<n>.txt, where
        ' n starts at 1 and counts past existing files. Here the first print of print.doc on
        ' Second gives print.doc-1.txt.
        wc.printDocument(report, True, "Second")
        Assert.IsTrue(File.Exists(Path.Combine(_folder, "Prints", "Second", "print.doc-1.txt")))
        Assert.AreEqual("Printer", wc.getActivePrinter())

        ' Version 16.0 gives major version 16, which is at least 12, so a new report is saved in
        ' format 12 as a zip package. IsWord2007 is true before the downgrade and false after it,
        ' and the downgrade leaves the document closed.
        Assert.IsTrue(WordUtil.IsWord2007(report))
        wc.downgradeDocument(report)
        Assert.IsFalse(WordUtil.IsWord2007(report))
        Assert.IsFalse(wc.documentOpen(report))
    End Sub

    <Test()> Public Sub SetWindowStates()
        Dim report As String = NewReport("window.doc")
        wc.setApplicationWindowState(WordWindowState.WINDOW_STATE_MAXIMIZE)
        ' Word's window state values are 0 for normal, 1 for maximized and 2 for minimized.
        Assert.AreEqual(1, wc._wordApplication.WindowState)
        wc.setDocumentWindowState(report, WordWindowState.WordWindowStateMinimized)
        ' A document has exactly one window, so index 1 is the only valid index.
        Assert.AreEqual(2, wc._wordApplication.Documents.Item(report).Windows.Item(1).WindowState)
        wc.setDocumentWindowState(report, WordWindowState.WordWindowStateVisible)
        Assert.AreEqual(0, wc._wordApplication.Documents.Item(report).Windows.Item(1).WindowState)
    End Sub

End Class
