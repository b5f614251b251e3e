' Lets the user pick a folder of sent voice files, remembers it in user settings, and shows it
' through a SentVoicesCatalog as a tree of handler, date and physician nodes, with the matching
' files listed in a list view. Handlers.InitHandlers must run before any tree is built, because
' every rebuild walks Handlers.ListOfHandlers to create the root nodes. Catalog events may come
' from other threads, so RefreshTree and RefreshPhysicianNode pass them to the UI thread through
' Invoke. The node last selected is kept in _currentNode, so a catalog file that is read for that
' node's date and physician refreshes the list. On close, the catalog is stopped and the form
' polls until its thread and handler counters reach zero.
Imports System.IO
Imports IxneLia.SharedCode2
Imports SharedCodeCS2

Public Class FormMain

#Region "Private Member Variables"
    ''' <summary>
    ''' Used only as the initial capacity of _consoleLines.
    ''' </summary>
    Private Const MAX_CONSOLE_LINES As Integer = 1000
    Private Const MIN_CONSOLE_LINES As Integer = 10
    Private _closeForm As Boolean = False
    ''' <summary>
    ''' Set on each tree selection, so CatalogFileWasRead can tell whether the list view shows the
    ''' data that just changed.
    ''' </summary>
    Private _currentNode As VoiceTreeNode = Nothing
    ''' <summary>
    ''' WithEvents, so assigning a new catalog in StartCatalog moves the Handles bindings below from
    ''' the old instance to the new one.
    ''' </summary>
    Private WithEvents _currentSentCatalog As SentVoicesCatalog
    Private _updateFoundWhileBusy As Boolean = False
    Private exitMessageForm As New FormButtonLessMsg
    Private threadCount As Integer = 0
    Private _consoleFontBold As Font
    Private _consoleFontError As Font
    Private _consoleFontItalic As Font
    Private _consoleFontRegular As Font
    Private _consoleLines As ArrayList
    Private _inetConnCheckThread As Threading.Thread
    Private _transportThread As Threading.Thread
    Private _lvwColumnSorter As ListViewColumnSorter
#End Region

#Region "Private Methods"

    Private Sub ClearGrid()
        If Me.lviewVoiceFiles Is Nothing Then Return
        Me.lviewVoiceFiles.Items.Clear()
    End Sub

    Private Sub ClearTree()
        If Me.treeVoiceFiles Is Nothing Then Return
        Me.treeVoiceFiles.Nodes.Clear()
    End Sub



    ''' <summary>
    ''' Must run before StartCatalog, since InitTree and RefreshTree list the root nodes from
    ''' Handlers.ListOfHandlers.
    ''' </summary>
    Private Sub Constructor()
        ' We want to initialize our handlers no matter what...
        ' If a catalog is loaded.
        Handlers.InitHandlers()

        StartMemSave()
    End Sub

    Private Sub FormMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Stays False during the whole load sequence and is set True only after the first catalog
        ' has been started.
        _windowLoaded = False


        Constructor()

        Me.Text = "Slingshot 3 Catalog Viewer " + Application.ProductVersion.ToString + " - IxneLia"

        Dim lastPath As String = GetLastCatalogLocation()
        ' If this version has no saved path but the previous version's saved folder still exists,
        ' Upgrade copies the previous version's settings so the old folder is reopened. Both tests
        ' are evaluated, since And does not short-circuit.
        Dim prevAppLastPath = My.Settings.GetPreviousVersion("LastCatalogPath")
        If String.IsNullOrEmpty(lastPath) And Directory.Exists(prevAppLastPath) Then
            My.Settings.Upgrade()
            lastPath = GetLastCatalogLocation()
        End If
        ' A saved path whose folder no longer exists is not opened; the text box shows a prompt
        ' instead.
        If Directory.Exists(lastPath) Then
            Me.txtCatalogFolderPath.Text = lastPath
            StartCatalog(lastPath)
        Else
            Me.txtCatalogFolderPath.Text = "No Catalog Folder is open.  Open a Catalog Folder with the Open button -->"
        End If

        lblCatalogFolderLabel.Select()

        _windowLoaded = True
    End Sub

    Private Sub MenuItem4_Click(sender As Object, e As EventArgs) Handles MenuItem4.Click
        ' Refresh Catalog
        RefreshTree()
        Refresh()
    End Sub

    Private Sub submenuAbout_Click(sender As Object, e As EventArgs) Handles submenuAbout.Click
        Dim _formAbout As New FormAbout
        _formAbout.ShowDialog()
    End Sub


    Private Sub submenuShowLog_Click(sender As Object, e As EventArgs) Handles submenuShowLog.Click
        ' Opens the log file with the system's viewer for it.
        Try
            Process.Start(Log.FilePath)
        Catch ex As Exception
            TheClient.displayError(ex.Message, ex, "An unexpected error has occurred while opening the log file.")
        End Try
    End Sub

    Private Sub submenuExit_Click(sender As Object, e As EventArgs) Handles submenuExit.Click
        CloseMainForm()
    End Sub

    Private Sub submenuOpen_Click(sender As Object, e As EventArgs) Handles submenuOpen.Click
        OpenCatalog()
    End Sub

    Private Sub submenuRefresh_Click(sender As Object, e As EventArgs)
        ' Refresh Catalog
        RefreshTree()
        Refresh()
    End Sub

    ''' <summary>
    ''' Clicking the sorted column again flips the order; clicking another column sorts it
    ''' ascending. The column then selects how values are compared, so clicking the date header
    ''' twice gives Descending with the Dates format.
    ''' </summary>
    Private Sub lviewActivity_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs)

        ' Determine whether the column is the one that is currently being sorted.

        If (e.Column = _lvwColumnSorter.SortColumn) Then

            ' Reverse the current sort direction for this column.
            If _lvwColumnSorter.Order = SortOrder.Ascending Then
                _lvwColumnSorter.Order = SortOrder.Descending
            Else
                _lvwColumnSorter.Order = SortOrder.Ascending
            End If
        Else
            ' Set the column number that is to be sorted; default to ascending.
            _lvwColumnSorter.SortColumn = e.Column
            _lvwColumnSorter.Order = SortOrder.Ascending
        End If
        Select Case _lvwColumnSorter.SortColumn
            Case colheaderDate.Index
                _lvwColumnSorter.columnFormat = Enumerations2.ColumnFormat.Dates
            Case colheaderSize.Index
                _lvwColumnSorter.columnFormat = Enumerations2.ColumnFormat.FileSize
            Case Else
                _lvwColumnSorter.columnFormat = Enumerations2.ColumnFormat.Characters
        End Select
    End Sub

    ''' <summary>
    ''' Only physician nodes fill the list view; selecting a handler or date node just clears it.
    ''' </summary>
    Private Sub treeVoiceFiles_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles treeVoiceFiles.AfterSelect
        Dim node As VoiceTreeNode = e.Node
        _currentNode = node

        If TypeOf (node) Is IHandlerVoiceTreeNode Then
            ClearGrid()
        ElseIf TypeOf (node) Is IDateTreeNode Then
            Dim handlerNode As HandlerVoiceTreeNode = CType(node, IDateTreeNode).GetParentHandlerNode()
            ClearGrid()
        ElseIf TypeOf (node) Is IPhysicianTreeNode Then
            Dim dateNode As DateVoiceTreeNode = CType(node, IPhysicianTreeNode).GetParentDateNode()
            ClearGrid()
            PopulatePhysicianNode(CType(node, PhysicianVoiceTreeNode))
        End If
    End Sub


#End Region


    Private Shared systemShutdown As Boolean = False
    Private Shared WM_QUERYENDSESSION As Integer = &H11

#Region "Public Methods"

    ''' <summary>
    ''' The sorter, settings object, location and console list are created here, before Load runs.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

        _lvwColumnSorter = New ListViewColumnSorter()
        _formsettings = New FormMainSettings()
        _lastLocation = New Point()
        _consoleLines = New ArrayList(MAX_CONSOLE_LINES)


    End Sub

#End Region

#Region "Catalog Location Settings"

    Private Function GetLastCatalogLocation() As String
        Dim lastCatalogPath As String = ""

        lastCatalogPath = My.Settings.LastCatalogPath

        Return lastCatalogPath
    End Function

    Private Sub SaveLastCatalogLocation(ByVal folderPath As String)
        My.Settings.LastCatalogPath = folderPath
        My.Settings.Save()
    End Sub

#End Region

#Region "Tree and Activity Management"

    ''' <summary>
    ''' Raised when the catalog reads a file. The list is refreshed only when a physician node is
    ''' selected and both its parent date ID and its own ID match the event. The handler is not
    ''' compared, so the same date and physician under another handler also trigger a refresh.
    ''' </summary>
    Private Sub _currentSentCatalog_CatalogFileWasRead(sender As Object, args As SentCatalogEventArgs) Handles _currentSentCatalog.CatalogFileWasRead
        Console.WriteLine("_currentSentCatalog_CatalogFileWasRead " & args.ToString)


        If _currentNode IsNot Nothing And TypeOf _currentNode Is IPhysicianTreeNode Then
            Dim physNode As IPhysicianTreeNode = CType(_currentNode, IPhysicianTreeNode)
            Dim dateNode As VoiceTreeNode = physNode.GetParentDateNode()

            If dateNode IsNot Nothing Then
                If dateNode.ID = args.Date And _currentNode.ID = args.Physician Then
                    RefreshPhysicianNode(CType(_currentNode, PhysicianVoiceTreeNode))
                End If
            End If

        End If
    End Sub

    Private Sub _currentSentCatalog_CatalogInitialized() Handles _currentSentCatalog.CatalogInitialized
        Console.WriteLine("_currentSentCatalog_CatalogInitialized ")
    End Sub

    ''' <summary>
    ''' Loading finished, so the whole tree is rebuilt from the catalog's data; RefreshTree marshals
    ''' this to the UI thread.
    ''' </summary>
    Private Sub _currentSentCatalog_CatalogLoaded() Handles _currentSentCatalog.CatalogLoaded
        Console.WriteLine("_currentSentCatalog_CatalogLoaded ")


        RefreshTree()


    End Sub

    Private Sub _currentSentCatalog_CatalogLoadingUpdate(sender As Object, args As SentCatalogLoadingProgressArgs) Handles _currentSentCatalog.CatalogLoadingUpdate
        Console.WriteLine("_currentSentCatalog_CatalogLoadingUpdate " & args.ToString)
    End Sub

    Private Sub bttnOpenCatalogFolder_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bttnOpenCatalogFolder.Click
        OpenCatalog()
    End Sub
    Private _lastPhysNodeShown As String

    ''' <summary>
    ''' The dialog always starts at My Documents, not at the saved folder. The path is saved only
    ''' after the catalog has been started on it, and only on OK.
    ''' </summary>
    Private Sub OpenCatalog()
        FolderBrowserDialogCatalog.SelectedPath = My.Computer.FileSystem.SpecialDirectories.MyDocuments
        If FolderBrowserDialogCatalog.ShowDialog = DialogResult.OK Then
            txtCatalogFolderPath.Text = FolderBrowserDialogCatalog.SelectedPath
            StartCatalog(FolderBrowserDialogCatalog.SelectedPath)
            SaveLastCatalogLocation(FolderBrowserDialogCatalog.SelectedPath)
        End If
    End Sub

    ''' <summary>
    ''' Clears the views, then stops any running catalog before replacing it so two catalogs never
    ''' run on the form at once. InitTree builds the tree from whatever data the new catalog has
    ''' right after Start; the CatalogLoaded event later rebuilds it.
    ''' </summary>
    Private Sub StartCatalog(ByVal folderPath As String)

        ClearGrid()
        ClearTree()

        If _currentSentCatalog IsNot Nothing Then
            _currentSentCatalog.Stop()
            _currentSentCatalog = Nothing
        End If

        _currentSentCatalog = New SentVoicesCatalog(folderPath)

        _currentSentCatalog.Start()


        InitTree()

    End Sub


    Private Sub StopCatalog()
        If _currentSentCatalog IsNot Nothing Then _currentSentCatalog.Stop()
    End Sub


    ''' <summary>
    ''' Inserts a date node so the handler's children stay in ascending date order, and returns
    ''' Nothing if the date is already present. Both the new and existing IDs go through
    ''' DateTime.Parse, so a string it cannot parse throws. With children dated A &lt; B &lt; C and
    ''' a new date between B and C, the loop passes A and B and stops at C, so the new node goes in
    ''' at index 2. If every child is earlier, the last one gives Count; with no children the index
    ''' stays 0.
    ''' </summary>
    Private Function AddDateNode(ByVal [date] As String, ByRef handlerNode As HandlerVoiceTreeNode) As DateVoiceTreeNode
        If handlerNode Is Nothing Then Return Nothing
        Dim newIndex As Integer
        Dim newNodeDate As New DateTime
        Dim searchDate As DateTime = DateTime.Parse([date])
        For Each dateNode As DateVoiceTreeNode In handlerNode.Nodes
            newNodeDate = DateTime.Parse(dateNode.ID)
            If Date.Compare(searchDate, newNodeDate) = 0 Then Return Nothing
            If Date.Compare(newNodeDate, searchDate) < 0 Then
                If dateNode Is handlerNode.LastNode Then
                    newIndex = dateNode.Index + 1
                    Exit For
                End If
            Else
                newIndex = dateNode.Index
                Exit For
            End If
        Next
        Dim newDateNode As New DateVoiceTreeNode
        ' The text shows the short date form, while ID keeps the catalog's raw string so later
        ' catalog lookups still match.
        newDateNode.Text = DateTime.Parse([date]).ToShortDateString
        newDateNode.ID = [date]
        newDateNode.ParentHandlerNode = handlerNode
        handlerNode.Nodes.Insert(newIndex, newDateNode)
        ' Must follow the insert, because PopulateDateNode finds the handler through the node's
        ' Parent.
        PopulateDateNode(newDateNode)
        Return newDateNode
    End Function


    ''' <summary>
    ''' Returns Nothing if a root with this ID already exists; PopulateHandlerNode then returns at
    ''' once on Nothing. Name is set to the ID so RefreshTree can find a root with Nodes.Item.
    ''' </summary>
    Private Function AddHandlerNode(ByVal handler As String) As VoiceTreeNode
        Dim newHandlerNode As HandlerVoiceTreeNode = Nothing

        If ChildNodeExists(treeVoiceFiles.Nodes, handler) = False Then
            newHandlerNode = New HandlerVoiceTreeNode
            newHandlerNode.Text = Handlers.HandlerDescription(handler)
            newHandlerNode.ID = handler
            newHandlerNode.Name = handler
            treeVoiceFiles.Nodes.Add(newHandlerNode)

            AddHandlerNode = newHandlerNode

        End If

        PopulateHandlerNode(newHandlerNode)

        Return newHandlerNode

    End Function


    ''' <summary>
    ''' The "all" node always goes first with image 3. Other IDs are sorted numerically after it,
    ''' and any ID that does not convert to a number counts as 0. Duplicates are found by that
    ''' number, so an empty ID and another non-numeric ID collide and the second is not added. With
    ''' children all, 5 and 12, adding 8 sets the index to 1 at "all", passes 5, and stops at 12, so
    ''' 8 goes in at index 2.
    ''' </summary>
    Private Function AddPhysicianNode(ByVal physID As String, ByRef dateNode As DateVoiceTreeNode) As PhysicianVoiceTreeNode
        Dim newIndex As Integer
        Dim newnodeID As Integer

        If dateNode Is Nothing Then
            Return Nothing
        Else

            Dim newPhysNode As PhysicianVoiceTreeNode = Nothing
            If physID = "all" Then
                If ChildNodeExists(dateNode.Nodes, physID) = False Then
                    newPhysNode = New PhysicianVoiceTreeNode
                    newPhysNode.ImageIndex = 3
                    newPhysNode.SelectedImageIndex = 3
                    newPhysNode.Text = "(All)"
                    newPhysNode.ID = physID
                    newPhysNode.ParentDateNode = dateNode
                    dateNode.Nodes.Insert(0, newPhysNode)
                    Return newPhysNode
                End If
            Else
                Dim x As Integer
                Try
                    x = Convert.ToInt32(physID)
                Catch ex As Exception
                    x = 0
                End Try
                For Each physNode As PhysicianVoiceTreeNode In dateNode.Nodes
                    If physNode.ID = "all" Then
                        newIndex = physNode.Index + 1
                        Continue For
                    End If
                    If IsNumeric(physNode.ID) Then
                        newnodeID = Convert.ToInt32(physNode.ID)
                    Else
                        newnodeID = 0
                    End If
                    If x = newnodeID Then
                        Return Nothing
                    ElseIf newnodeID < x Then
                        If physNode Is dateNode.LastNode Then
                            newIndex = physNode.Index + 1
                            Exit For
                        End If
                    Else
                        newIndex = physNode.Index
                        Exit For
                    End If
                Next
                newPhysNode = New PhysicianVoiceTreeNode
                ' An empty physician ID is shown as "(Unknown)", but the empty ID itself is kept
                ' for catalog lookups.
                If physID = "" Then
                    newPhysNode.Text = "(Unknown)"
                Else
                    newPhysNode.Text = physID
                End If
                newPhysNode.ImageIndex = 4
                newPhysNode.SelectedImageIndex = 4
                newPhysNode.ID = physID
                newPhysNode.ParentDateNode = dateNode
                dateNode.Nodes.Insert(newIndex, newPhysNode)
                Return newPhysNode
            End If
            ' Reached only when an "all" node already exists, so it returns Nothing.
            Return newPhysNode
        End If
    End Function

    ''' <summary>
    ''' Matches on the VoiceTreeNode ID, not the node Name or Text, and looks only at direct
    ''' children.
    ''' </summary>
    Private Function ChildNodeExists(ByVal nodes As TreeNodeCollection, ByVal id As String) As Boolean
        If nodes Is Nothing Then Return False
        For Each child As VoiceTreeNode In nodes
            If child.ID = id Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Searches only the direct children of startingNode, not deeper levels.
    ''' </summary>
    Private Function FindNode(ByVal id As String, ByVal startingNode As VoiceTreeNode) As VoiceTreeNode
        Dim childNode As VoiceTreeNode = Nothing
        For Each childNode In startingNode.Nodes
            If childNode.ID = id Then
                Return childNode
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Adds one root per registered handler, using the handler type's string as its ID. Each root
    ''' fills itself with dates, and each date fills itself with physicians.
    ''' </summary>
    Private Sub InitTree()
        For Each handlerID As String In Handlers.ListOfHandlers.Keys
            Dim vh As VoiceHandler = CType(Handlers.ListOfHandlers(handlerID), VoiceHandler)
            AddHandlerNode(vh.Type.ToString)
            treeVoiceFiles.ShowLines = True
            treeVoiceFiles.ShowPlusMinus = True
            treeVoiceFiles.ShowRootLines = True
        Next
    End Sub


    ''' <summary>
    ''' Asks the catalog for the physicians under this node's handler and date and adds a node for
    ''' each; the date node must already be attached to its handler.
    ''' </summary>
    Private Sub PopulateDateNode(ByRef dateNode As VoiceTreeNode)
        Dim handlerNode As VoiceTreeNode = CType(dateNode.Parent, VoiceTreeNode)
        Dim physNodes As ArrayList = _currentSentCatalog.GetPhysicians(CType(handlerNode, VoiceTreeNode).ID, dateNode.ID)
        For Each physID As String In physNodes
            AddPhysicianNode(physID, dateNode)
        Next
    End Sub

    Private Sub PopulateHandlerNode(ByRef handlerNode As HandlerVoiceTreeNode)
        ' Does nothing when a duplicate root was skipped or no catalog is open yet.
        If handlerNode Is Nothing OrElse _currentSentCatalog Is Nothing Then Return
        Dim dates As ArrayList = _currentSentCatalog.GetDates(handlerNode.ID)
        For Each myDate As String In dates
            AddDateNode(myDate, handlerNode)
        Next
    End Sub
    ''' <summary>
    ''' The "all" node lists every file for the handler and date; any other physician node filters
    ''' by its ID. Files are listed by hash, and a hash with no catalog entry is skipped with only a
    ''' debug message. The node's full path is kept so AfterExpand can tell whether the same node is
    ''' being shown again.
    ''' </summary>
    Private Sub PopulatePhysicianNode(ByRef physNode As PhysicianVoiceTreeNode)
        ClearGrid()
        Dim hashedFiles As ArrayList
        Dim dateNode As VoiceTreeNode = CType(physNode.Parent, VoiceTreeNode)
        Dim handlerNode As VoiceTreeNode = CType(dateNode.Parent, VoiceTreeNode)

        If physNode.NodeType = VoiceTreeNode.Type.AllPhysician Then
            hashedFiles = _currentSentCatalog.GetHashedFiles(handlerNode.ID, dateNode.ID)
        Else
            hashedFiles = _currentSentCatalog.GetHashedFiles(handlerNode.ID, dateNode.ID, physNode.ID)
        End If
        Dim hash As String
        For Each hash In hashedFiles
            Dim entry As CatalogEntry = _currentSentCatalog.GetEntry(hash)
            If entry Is Nothing Then
                Debug.WriteLine("listviewItem is null")
            Else

                Dim listViewItem As New VoiceSentListViewItem(entry.FilePath)
                listViewItem.VoiceId = entry.VoiceID
                listViewItem.FileDate = entry.Date
                listViewItem.FileSize = entry.FileSize
                listViewItem.Refresh()
                lviewVoiceFiles.Items.Add(listViewItem)

            End If

        Next

        _lastPhysNodeShown = physNode.FullPath

    End Sub

    Private Delegate Sub RefreshPhysicianNodeDel(node As PhysicianVoiceTreeNode)
    ''' <summary>
    ''' Catalog events may be raised off the UI thread. Invoke runs this method again on the UI
    ''' thread and blocks the caller until the list has been refilled.
    ''' </summary>
    Private Sub RefreshPhysicianNode(node As PhysicianVoiceTreeNode)
        If Me.InvokeRequired Then
            Dim d As New RefreshPhysicianNodeDel(AddressOf RefreshPhysicianNode)
            Me.Invoke(d, New Object() {node})
        Else
            PopulatePhysicianNode(node)

        End If
    End Sub

    Private Delegate Sub RefreshTreeDel()
    ''' <summary>
    ''' Rebuilds the whole tree from scratch, so expansion and selection from before the rebuild are
    ''' not kept.
    ''' </summary>
    Private Sub RefreshTree()

        If Me.InvokeRequired Then
            Dim d As New RefreshTreeDel(AddressOf RefreshTree)
            Me.Invoke(d, New Object() {})
        Else
            treeVoiceFiles.Nodes.Clear()

            For Each handlerID As String In Handlers.ListOfHandlers.Keys
                Dim vh As VoiceHandler = CType(Handlers.ListOfHandlers(handlerID), VoiceHandler)
                AddHandlerNode(vh.Type.ToString)
                treeVoiceFiles.ShowLines = True
                treeVoiceFiles.ShowPlusMinus = True
                treeVoiceFiles.ShowRootLines = True

            Next

            Dim nodeOlympus As TreeNode
            ' Nodes.Item looks up by node name, which AddHandlerNode sets to the handler ID. Only
            ' when such a root node exists is it populated and fully expanded.
            nodeOlympus = treeVoiceFiles.Nodes.Item("Olympus4000")
            If nodeOlympus IsNot Nothing Then
                treeVoiceFiles_AfterExpand(CType(nodeOlympus, VoiceTreeNode))
                nodeOlympus.ExpandAll()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Called directly, not as an event handler. Handler nodes only redraw the tree; date nodes
    ''' clear the list and add physician children; physician nodes refill the list. The wait cursor
    ''' is restored in Finally even when an error is shown.
    ''' </summary>
    Private Sub treeVoiceFiles_AfterExpand(ByVal node As VoiceTreeNode)
        Try

            Me.Cursor = Cursors.WaitCursor

            Select Case node.NodeType
                Case VoiceTreeNode.Type.Handler
                Case VoiceTreeNode.Type.Date
                    lviewVoiceFiles.Items.Clear()
                    PopulateDateNode(node)
                Case VoiceTreeNode.Type.Physician, VoiceTreeNode.Type.AllPhysician
                    If _lastPhysNodeShown <> node.FullPath Then
                        lviewVoiceFiles.Items.Clear()
                    End If
                    PopulatePhysicianNode(CType(node, PhysicianVoiceTreeNode))
            End Select

            treeVoiceFiles.Refresh()
        Catch ex As Exception
            TheClient.displayError(ex.Message, ex, "An unexpected error has occurred while selecting the item.")
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' The AfterExpand event is wired here but does no work; expansion logic runs only through the
    ''' overload above.
    ''' </summary>
    Private Sub treeVoiceFiles_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles treeVoiceFiles.AfterExpand
    End Sub

#End Region

    Private _windowLoaded As Boolean
    Private _lastWindowState As FormWindowState

#Region "MDiWindow Management"

    Private _restartHandlersThread As Threading.Thread
    Private _updateAppOnExit As Boolean

    ''' <summary>
    ''' Sets _closeForm, then Close raises the Closing event, which runs ExitApplication before the
    ''' form goes away.
    ''' </summary>
    Private Sub CloseMainForm()
        _closeForm = True
        Me.Close()
        Exit Sub
    End Sub

#End Region

#Region "Form Control"


    Private _lastLocation As Point
    Private _formsettings As FormMainSettings

    ''' <summary>
    ''' Builds one line per selected item. An item with a SuperVoice uses its ToString; otherwise
    ''' the line lists file, size, date and handler description. Concatenating onto Nothing acts
    ''' like an empty string in VB, so the first item needs no special case.
    ''' </summary>
    Private Sub CopySelectedToClipboard(ByVal itemcollection As ListView.SelectedListViewItemCollection)

        If itemcollection Is Nothing OrElse itemcollection.Count < 1 Then
            Debug.WriteLine("No Item Selected.")
            Return
        End If

        Dim propertiesToCopy As String = Nothing

        Try

            For Each item As VoiceListViewItem In itemcollection

                If item.SuperVoice Is Nothing Then
                    propertiesToCopy &= "File: " & item.FilePath
                    propertiesToCopy &= "; Size: " & item.FileSize
                    propertiesToCopy &= "; Date: " & item.FileDate
                    propertiesToCopy &= "; Handler: " & Handlers.HandlerDescription(item.Handler.Type)
                Else
                    propertiesToCopy &= item.SuperVoice.ToString()
                End If
                propertiesToCopy &= System.Environment.NewLine

            Next

            Clipboard.SetDataObject(propertiesToCopy)

        Catch ex As Exception
            TheClient.displayError(ex.Message, ex, "An unexpected error has occurred while copying properties to clipboard.")
        End Try

    End Sub


    ''' <summary>
    ''' Disables the form and shows a wait message; DoEvents lets it paint before StopProcesses
    ''' runs. It then checks every 500 ms, pumping messages so the window keeps repainting, until
    ''' both threadCount and Handlers.HandlersRunning are zero, and only then closes the message.
    ''' </summary>
    Private Sub ExitApplication()
        TheClient.logEssential("begin ExitApplication()... Threads Alive: " & threadCount & " Handlers Running: " & Handlers.HandlersRunning)
        Me.Enabled = False
        Dim exitingApplicationForm As New FormButtonLessMsg
        exitingApplicationForm.Title = "Closing Slingshot..."
        exitingApplicationForm.Message = "Please wait while Slingshot finishes saving data..."
        exitingApplicationForm.StartPosition = FormStartPosition.CenterScreen
        exitingApplicationForm.Show()
        Application.DoEvents()
        StopProcesses()
        While threadCount <> 0 Or Handlers.HandlersRunning <> 0
            TheClient.logEssential("Waiting for Exit... Threads Alive: " & threadCount & " Handlers Running: " & Handlers.HandlersRunning)
            Threading.Thread.Sleep(500)
            Application.DoEvents()
        End While
        TheClient.logEssential("All threads/handlers have stopped... Threads Alive: " & threadCount & " Handlers Running: " & Handlers.HandlersRunning)
        exitingApplicationForm.Close()
        Debug.WriteLine("end ExitApplication()")
    End Sub

#End Region

    ''' <summary>
    ''' e.Cancel is never set, so the form closes once ExitApplication returns.
    ''' </summary>
    Private Sub FormMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        TheClient.logEssential("App main form is closing")
        ExitApplication()
    End Sub

    Private Sub SetDefaultFormSettings()
        Me.CenterToScreen()

    End Sub

    ''' <summary>
    ''' Starts the tmrSaveMemory timer; Constructor calls it during Load.
    ''' </summary>
    Private Sub StartMemSave()
        Me.tmrSaveMemory.Enabled = True
        Me.tmrSaveMemory.Start()
    End Sub

#Region "Stopping/Exiting"

    Private Sub StartProgramCompletionCheck()
        Me.timerCheckProgramCompletion.Enabled = True
        Me.timerCheckProgramCompletion.Start()
    End Sub

    ''' <summary>
    ''' Stopping the catalog is the only shutdown step ExitApplication takes before it waits on the
    ''' counters.
    ''' </summary>
    Private Sub StopProcesses()
        StopCatalog()
    End Sub


#End Region

    Private Delegate Sub DisplayNotificationDelegate(ByVal sender As Object, args As TheClient.DisplayNotificationArgs)
    Private Delegate Sub RemoveListItemDelegate(ByVal filepath As String)
    Private Delegate Sub updateStatusInActivityListDelegate(ByVal filepath As String, ByVal status As Enumerations2.VoiceStatus, ByVal text As String)
End Class
