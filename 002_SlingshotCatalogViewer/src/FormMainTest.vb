Imports System.IO
Imports NUnit.Framework
Imports IxneLia.SharedCode2

''' <summary>
''' Drives the viewer's window in this process, one window per test, over a catalog folder of its
''' own. Each window adds its handler to the shared Handlers.ListOfHandlers, so that is emptied
''' first. A dialog the window opens is answered from a timer that ticks inside its modal loop.
''' </summary>
<TestFixture()> Public Class FormMainTest

    ''' <summary>
    ''' _root is a fresh folder under the temp path for each test. _folder holds the catalog text
    ''' files and _voices holds the voice files they name, so TearDown clears everything by deleting
    ''' _root.
    ''' </summary>
    Private _root, _folder, _voices As String
    Private _window As FormMain

    <SetUp()> Public Sub SetUp()
        ' A GUID in "N" form has no dashes and differs on every run, so no test sees another
        ' test's catalog files.
        _root = Path.Combine(Path.GetTempPath(), "catalogviewer" & Guid.NewGuid().ToString("N"))
        _folder = Path.Combine(_root, "catalog")
        _voices = Path.Combine(_root, "voices")
        Directory.CreateDirectory(_folder)
        Directory.CreateDirectory(_voices)
    End Sub

    <TearDown()> Public Sub TearDown()
        ' The IsDisposed check skips a window the test already closed itself, such as the one the
        ' Exit test shuts down.
        If _window IsNot Nothing AndAlso Not _window.IsDisposed Then _window.Close()
        ' The recursive delete removes the catalog and voice files together, after the window is
        ' closed.
        Directory.Delete(_root, True)
    End Sub

    ''' <summary>
    ''' A catalog file as the sender writes it, naming a voice file of 3000 bytes by its Windows path.
    ''' </summary>
    Private Sub WriteCatalogFile(ByVal name As String, ByVal physician As String, ByVal voiceId As String)
        ' The voice file is 3000 zero bytes, which the voice list shows as "3 KB".
        Dim voice As String = Path.Combine(_voices, name & ".sollatra")
        File.WriteAllBytes(voice, New Byte(2999) {})
        ' Writes one CRLF-ended line with five semicolon-separated fields: name, voice path with
        ' backslashes, model, physician and voice id. The malformed-file test writes only four
        ' fields.
        File.WriteAllText(Path.Combine(_folder, name & ".txt"), name & ";" & voice.Replace("/", "\") & ";Olympus4000;" & physician & ";" & voiceId & vbCrLf)
    End Sub

    Private Sub OpenWindow(ByVal lastCatalogPath As String)
        ' Set before the window is built, so the window starts with this folder. An empty string
        ' makes it start with no folder open.
        My.Settings.LastCatalogPath = lastCatalogPath
        Handlers.ListOfHandlers.Clear()
        _window = New FormMain()
        ' Show returns at once, unlike ShowDialog, so the test keeps this thread and pumps
        ' messages itself through WaitFor.
        _window.Show()
    End Sub

    ''' <summary>
    ''' Polls the condition while DoEvents pumps this thread's messages, so the window's timers and
    ''' updates can run. It gives up after 15 seconds and returns the condition's last value for
    ''' callers to assert on.
    ''' </summary>
    Private Function WaitFor(ByVal condition As Func(Of Boolean)) As Boolean
        Dim till As Date = Now.AddSeconds(15)
        Do Until condition() OrElse Now > till
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        Loop
        ' Checked once more, so a condition that turns true right at the deadline still counts.
        Return condition()
    End Function

    ''' <summary>
    ''' Walks three levels: handler, then date, then physician nodes. It returns Nothing when no
    ''' physician node has the text, which tests use both to wait for a node and to assert it is
    ''' absent.
    ''' </summary>
    Private Function PhysicianNode(ByVal text As String) As TreeNode
        For Each handlerNode As TreeNode In _window.treeVoiceFiles.Nodes
            For Each dateNode As TreeNode In handlerNode.Nodes
                For Each node As TreeNode In dateNode.Nodes
                    If node.Text = text Then Return node
                Next
            Next
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Arms a timer before the call that opens a dialog. That call blocks in the dialog's modal
    ''' loop, which still dispatches this timer's ticks, and a tick that finds a modal form stops
    ''' the timer and passes that form to answer.
    ''' </summary>
    Private Sub OnDialog(ByVal answer As Action(Of Form))
        Dim timer As New Windows.Forms.Timer()
        timer.Interval = 200
        AddHandler timer.Tick, Sub()
                                   ' Loops over a copy of OpenForms, since answer may close a form
                                   ' and change the collection.
                                   For Each dialog As Form In New ArrayList(Application.OpenForms)
                                       If dialog.Modal Then timer.Stop() : answer(dialog)
                                   Next
                               End Sub
        timer.Start()
    End Sub

    Private Function LogText() As String
        ' ReadWrite and Delete sharing let the log be read while the logger still holds it open
        ' for writing.
        Using reader As New StreamReader(New FileStream(Log.FilePath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite Or FileShare.Delete))
            Return reader.ReadToEnd()
        End Using
    End Function

    <Test()> Public Sub Start_ReopensTheLastCatalogFolder()
        WriteCatalogFile("AB0012", "101", "V-0001")
        OpenWindow(_folder)
        ' The saved path shows at once, but the tree fills only after the folder is read, so the
        ' test waits for the node.
        Assert.AreEqual(_folder, _window.txtCatalogFolderPath.Text)
        Assert.IsTrue(WaitFor(Function() PhysicianNode("101") IsNot Nothing))
    End Sub

    <Test()> Public Sub Start_WithoutASavedFolder_SaysNoneIsOpen()
        OpenWindow("")
        ' With no folder open, the text box holds a message instead of a path.
        StringAssert.StartsWith("No Catalog Folder is open.", _window.txtCatalogFolderPath.Text)
    End Sub

    <Test()> Public Sub Open_ShowsHandlerDatesAndPhysicians_AndRemembersThePath()
        WriteCatalogFile("AB0012", "101", "V-0001")
        WriteCatalogFile("AB0013", "7", "V-0002")
        OpenWindow("")
        ' Setting SelectedPath before returning OK makes the window use the test's folder as if a
        ' user had picked it.
        OnDialog(Sub(dialog)
                     _window.FolderBrowserDialogCatalog.SelectedPath = _folder
                     dialog.DialogResult = DialogResult.OK
                 End Sub)
        ' PerformClick blocks inside the folder dialog until the timer answers it.
        _window.bttnOpenCatalogFolder.PerformClick()
        Assert.IsTrue(WaitFor(Function() PhysicianNode("101") IsNot Nothing))
        Dim handlerNode As TreeNode = _window.treeVoiceFiles.Nodes(0)
        Assert.AreEqual("Olympus Professional", handlerNode.Text)
        Assert.IsTrue(handlerNode.IsExpanded AndAlso handlerNode.Nodes(0).IsExpanded)
        ' A date node shows the catalog file's creation date in short date form.
        Assert.AreEqual(File.GetCreationTime(Path.Combine(_folder, "AB0012.txt")).ToShortDateString, handlerNode.Nodes(0).Text)
        ' "7" comes before "101" although it was written second, and text order would put "101"
        ' first. So physicians are ordered by number.
        Assert.AreEqual("7", handlerNode.Nodes(0).Nodes(0).Text)
        Assert.AreEqual("101", handlerNode.Nodes(0).Nodes(1).Text)
        ' Reload rereads the stored settings, which shows the path was saved and not only held in
        ' memory.
        My.Settings.Reload()
        Assert.AreEqual(_folder, My.Settings.LastCatalogPath)
    End Sub

    <Test()> Public Sub SelectPhysician_ListsItsVoices_AndSelectingTheDateClearsThem()
        WriteCatalogFile("AB0012", "101", "V-0001")
        ' Read before the window opens, because the list's date column shows this time.
        Dim created As Date = File.GetCreationTime(Path.Combine(_folder, "AB0012.txt"))
        OpenWindow(_folder)
        WaitFor(Function() PhysicianNode("101") IsNot Nothing)
        ' Setting SelectedNode fills the list right away, so the next line needs no wait.
        _window.treeVoiceFiles.SelectedNode = PhysicianNode("101")
        Dim row As ListViewItem = _window.lviewVoiceFiles.Items(0)
        ' The columns are voice file name, voice id, catalog file creation date and time, length
        ' text and size. The 3000-byte file shows as "3 KB".
        Assert.AreEqual(New String() {"AB0012.sollatra", "V-0001", created.ToShortDateString & " " & created.ToShortTimeString, "Less than 1 minute.", "3 KB"},
                        New String() {row.Text, row.SubItems(1).Text, row.SubItems(2).Text, row.SubItems(3).Text, row.SubItems(4).Text})
        ' Selecting the date node above the physician empties the list.
        _window.treeVoiceFiles.SelectedNode = PhysicianNode("101").Parent
        Assert.AreEqual(0, _window.lviewVoiceFiles.Items.Count)
    End Sub

    <Test()> Public Sub FileWrittenWhileOpen_IsRead_AndShownAfterRefreshCatalog()
        WriteCatalogFile("AB0012", "101", "V-0001")
        OpenWindow(_folder)
        WaitFor(Function() PhysicianNode("101") IsNot Nothing)
        ' Written while the window is open. The tree shows it only after MenuItem4 refreshes the
        ' catalog.
        WriteCatalogFile("AB0015", "202", "V-0004")
        Assert.IsTrue(WaitFor(Function()
                                  ' Refresh is clicked on every poll, because the new file may not
                                  ' have been read yet at the first click.
                                  _window.MenuItem4.PerformClick()
                                  Return PhysicianNode("202") IsNot Nothing
                              End Function))
        _window.treeVoiceFiles.SelectedNode = PhysicianNode("202")
        Assert.AreEqual("V-0004", _window.lviewVoiceFiles.Items(0).SubItems(1).Text)
    End Sub

    <Test()> Public Sub MalformedCatalogFile_IsLogged_NotShown()
        WriteCatalogFile("AB0012", "101", "V-0001")
        ' This line has four fields and no voice id. It must be logged and left out while the
        ' valid file still shows.
        File.WriteAllText(Path.Combine(_folder, "AB0016.txt"), "AB0016;\voices\AB0016.sollatra;Olympus4000;303" & vbCrLf)
        OpenWindow(_folder)
        Assert.IsTrue(WaitFor(Function() PhysicianNode("101") IsNot Nothing))
        Assert.IsNull(PhysicianNode("303"))
        StringAssert.Contains("ERROR Parsing Hashed File " & Path.Combine(_folder, "AB0016.txt"), LogText())
    End Sub

    <Test()> Public Sub About_ShowsServerStateAndRegistrationFromTheRegistry()
        RegistryUtil.SetValue("SOFTWARE\IxneLia\Slingshot2\Registration", "Name", "Dr. Ada Test")
        RegistryUtil.SetValue("SOFTWARE\IxneLia\Slingshot2\Registration", "Company", "Test Clinic")
        Dim shown As String = Nothing
        Try
            OpenWindow("")
            OnDialog(Sub(dialog)
                         Dim about As FormAbout = CType(dialog, FormAbout)
                         shown = about.lblServerURL.Text & "|" & about.txtRegistrationName.Text & "|" & about.txtRegistrationCompany.Text
                         about.cmdOK.PerformClick()
                     End Sub)
            ' The click blocks in the About dialog until the timer reads its fields and clicks OK,
            ' so shown is filled before the next line.
            _window.submenuAbout.PerformClick()
        Finally
            RegistryUtil.DeleteValue("SOFTWARE\IxneLia\Slingshot2\Registration", "Name", RegistryUtil.AccessType.LocalMachine)
            RegistryUtil.DeleteValue("SOFTWARE\IxneLia\Slingshot2\Registration", "Company", RegistryUtil.AccessType.LocalMachine)
        End Try
        ' The assertion runs after the Finally, so the registry values are removed whether or not
        ' the check passes.
        Assert.AreEqual("Server: Not connected.|Dr. Ada Test|Test Clinic", shown)
    End Sub

    <Test()> Public Sub ShowLogFile_StartsTheLogFile_HereEndingInTheErrorDisplay()
        ' Logging one event makes sure the log file exists before the menu tries to open it.
        Log.logEvent("ShowLogFile test")
        Assert.IsTrue(File.Exists(Log.FilePath))
        Dim shown As String = Nothing
        OpenWindow("")
        OnDialog(Sub(dialog)
                     shown = dialog.GetType.Name
                     For Each control As Control In dialog.Controls
                         shown &= "|" & control.Text
                     Next
                     dialog.Close()
                 End Sub)
        _window.submenuShowLog.PerformClick()
        ' shown joins the dialog's type name with its controls' texts. The check expects the error
        ' display with an access-denied message and a stack trace through Process.Start.
        StringAssert.StartsWith("FeedbackForm|An unexpected error has occurred while opening the log file.|Access denied|", shown)
        StringAssert.Contains("System.Diagnostics.Process.Start", shown)
    End Sub

    <Test()> Public Sub AboutRegister_WritesNameAndCompanyToTheRegistry_AndShowsThem()
        ' The registration dialog keeps its values in the settings: a file of the test's own.
        Dim settingsFile As String = Config.GetFilename()
        ' Pointing Config at a file under _root means the registration values written here go away
        ' with the test folder.
        Config.setFilename(Path.Combine(_root, "Config.ini"))
        Dim shown As String = Nothing
        Try
            OpenWindow("")
            OnDialog(Sub(dialog)
                         Dim about As FormAbout = CType(dialog, FormAbout)
                         ' Armed inside the About dialog's answer, before cmdRegister opens the
                         ' registration form, whose modal loop then dispatches this inner timer.
                         ' The type check ignores the About form, which is also modal and still
                         ' open.
                         OnDialog(Sub(registration)
                                      If Not TypeOf registration Is ProductRegistration.Form Then Return
                                      registration.Controls("txtName").Text = "Ann Example"
                                      registration.Controls("txtCompany").Text = "Example Co"
                                      ' AcceptButton stands in for the form's OK button.
                                      registration.AcceptButton.PerformClick()
                                  End Sub)
                         about.cmdRegister.PerformClick()
                         ' Read after the registration form closes: About shows the new values,
                         ' and its Register button now reads "&Edit...".
                         shown = about.txtRegistrationName.Text & "|" & about.txtRegistrationCompany.Text & "|" & about.cmdRegister.Text
                         about.cmdOK.PerformClick()
                     End Sub)
            _window.submenuAbout.PerformClick()
            Assert.AreEqual("Ann Example|Example Co|&Edit...", shown)
            ' The values must reach the registry, not only the dialog.
            Assert.AreEqual("Ann Example", RegistryUtil.GetValue("SOFTWARE\IxneLia\Slingshot2\Registration", "Name"))
            Assert.AreEqual("Example Co", RegistryUtil.GetValue("SOFTWARE\IxneLia\Slingshot2\Registration", "Company"))
        Finally
            ' The earlier Config file is restored before the registry values are removed.
            Config.setFilename(settingsFile)
            ' Empties TheClient's cache, so later reads go to the registry again.
            TheClient.RegistrationName = ""
            TheClient.RegistrationCompany = ""
            RegistryUtil.DeleteValue("SOFTWARE\IxneLia\Slingshot2\Registration", "Name", RegistryUtil.AccessType.LocalMachine)
            RegistryUtil.DeleteValue("SOFTWARE\IxneLia\Slingshot2\Registration", "Company", RegistryUtil.AccessType.LocalMachine)
        End Try
    End Sub

    <Test()> Public Sub Exit_ShowsTheClosingMessage_ClosesTheWindow_AndStopsTheCatalogReader()
        OpenWindow(_folder)
        ' Splitting the log on the folder's read message gives one more piece than there are
        ' reads, so a result above 1 means at least one read.
        Dim reads As Func(Of Integer) = Function() LogText().Split(New String() {"Reading Catalog Folder " & _folder & " "}, StringSplitOptions.None).Length
        WaitFor(Function() reads() > 1)
        ' The log length before exit lets later checks look only at text written during the exit.
        Dim logged As Integer = LogText().Length
        ' Ticks at the first message pump of the closing, once the closing message is up.
        Dim openForms As String = ""
        Dim timer As New Windows.Forms.Timer()
        timer.Interval = 1
        AddHandler timer.Tick, Sub()
                                   timer.Stop()
                                   For Each form As Form In Application.OpenForms
                                       openForms &= form.Text & "|"
                                   Next
                               End Sub
        timer.Start()
        ' The sleep lets the 1 ms interval pass before the click, so the tick is due at the first
        ' message pump of the closing.
        Threading.Thread.Sleep(20)
        _window.submenuExit.PerformClick()
        StringAssert.Contains("Closing Slingshot...|", openForms)
        ' Exit disposes the window, so TearDown skips closing it.
        Assert.IsTrue(_window.IsDisposed)
        StringAssert.Contains("All threads/handlers have stopped", LogText().Substring(logged))
        Dim readsAtExit As Integer = reads()
        ' After 2.5 seconds an unchanged count shows the folder is no longer being read.
        Threading.Thread.Sleep(2500)
        Assert.AreEqual(readsAtExit, reads())
    End Sub

End Class
