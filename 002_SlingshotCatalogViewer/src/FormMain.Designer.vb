Partial Class FormMain
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMain))
        Me.menuMain = New System.Windows.Forms.MainMenu(Me.components)
        Me.submenuFile = New System.Windows.Forms.MenuItem()
        Me.submenuOpen = New System.Windows.Forms.MenuItem()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.submenuExit = New System.Windows.Forms.MenuItem()
        Me.MenuItem3 = New System.Windows.Forms.MenuItem()
        Me.MenuItem4 = New System.Windows.Forms.MenuItem()
        Me.submenuHelp = New System.Windows.Forms.MenuItem()
        Me.submenuShowLog = New System.Windows.Forms.MenuItem()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.submenuAbout = New System.Windows.Forms.MenuItem()
        Me.MenuItem5 = New System.Windows.Forms.MenuItem()
        Me.treeImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.cmActivity = New System.Windows.Forms.ContextMenu()
        Me.csItemActivityCopy = New System.Windows.Forms.MenuItem()
        Me.MenuItem9 = New System.Windows.Forms.MenuItem()
        Me.csItemActivitySelectAll = New System.Windows.Forms.MenuItem()
        Me.MenuItem10 = New System.Windows.Forms.MenuItem()
        Me.csItemActivityProperties = New System.Windows.Forms.MenuItem()
        Me.imglistActivityGrid = New System.Windows.Forms.ImageList(Me.components)
        Me.imglistConsoleToolbarClose = New System.Windows.Forms.ImageList(Me.components)
        Me.imglistConsoleToolbar = New System.Windows.Forms.ImageList(Me.components)
        Me.cmConsole = New System.Windows.Forms.ContextMenu()
        Me.csItemConsoleSelectAll = New System.Windows.Forms.MenuItem()
        Me.csItemConsoleCopy = New System.Windows.Forms.MenuItem()
        Me.csItemConsoleClearAll = New System.Windows.Forms.MenuItem()
        Me.MenuItem8 = New System.Windows.Forms.MenuItem()
        Me.csItemConsoleSave = New System.Windows.Forms.MenuItem()
        Me.SaveFileDialogConsole = New System.Windows.Forms.SaveFileDialog()
        Me.tmrSaveMemory = New System.Timers.Timer()
        Me.timerCleanListView = New System.Timers.Timer()
        Me.timerCheckProgramCompletion = New System.Timers.Timer()
        Me.timerCheckInetConn = New System.Timers.Timer()
        Me.timerCheckUpdate = New System.Timers.Timer()
        Me.timerPurgeArchivedFiles = New System.Timers.Timer()
        Me.panelTop = New System.Windows.Forms.Panel()
        Me.bttnOpenCatalogFolder = New System.Windows.Forms.Button()
        Me.txtCatalogFolderPath = New System.Windows.Forms.TextBox()
        Me.lblCatalogFolderLabel = New System.Windows.Forms.Label()
        Me.panelStatusBar = New System.Windows.Forms.Panel()
        Me.sbMain = New System.Windows.Forms.StatusBar()
        Me.sbpanelStatus = New System.Windows.Forms.StatusBarPanel()
        Me.sbpanelOnline = New System.Windows.Forms.StatusBarPanel()
        Me.sbpanelDuplicates = New System.Windows.Forms.StatusBarPanel()
        Me.sbpanelErrors = New System.Windows.Forms.StatusBarPanel()
        Me.panelActivity = New System.Windows.Forms.Panel()
        Me.lviewVoiceFiles = New System.Windows.Forms.ListView()
        Me.colHeaderFilename = New System.Windows.Forms.ColumnHeader()
        Me.colheaderID = New System.Windows.Forms.ColumnHeader()
        Me.colheaderDate = New System.Windows.Forms.ColumnHeader()
        Me.colheaderAge = New System.Windows.Forms.ColumnHeader()
        Me.colheaderSize = New System.Windows.Forms.ColumnHeader()
        Me.splitterVoiceFiles = New System.Windows.Forms.Splitter()
        Me.treeVoiceFiles = New System.Windows.Forms.TreeView()
        Me.FolderBrowserDialogCatalog = New System.Windows.Forms.FolderBrowserDialog()
        CType(Me.tmrSaveMemory, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.timerCleanListView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.timerCheckProgramCompletion, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.timerCheckInetConn, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.timerCheckUpdate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.timerPurgeArchivedFiles, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelTop.SuspendLayout()
        Me.panelStatusBar.SuspendLayout()
        CType(Me.sbpanelStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbpanelOnline, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbpanelDuplicates, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbpanelErrors, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelActivity.SuspendLayout()
        Me.SuspendLayout()
        '
        'menuMain
        '
        Me.menuMain.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.submenuFile, Me.MenuItem3, Me.submenuHelp})
        '
        'submenuFile
        '
        Me.submenuFile.Index = 0
        Me.submenuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.submenuOpen, Me.MenuItem1, Me.submenuExit})
        Me.submenuFile.Text = "File"
        '
        'submenuOpen
        '
        Me.submenuOpen.Index = 0
        Me.submenuOpen.Shortcut = System.Windows.Forms.Shortcut.CtrlO
        Me.submenuOpen.Text = "Open..."
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 1
        Me.MenuItem1.Text = "-"
        '
        'submenuExit
        '
        Me.submenuExit.Index = 2
        Me.submenuExit.Text = "E&xit..."
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 1
        Me.MenuItem3.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem4})
        Me.MenuItem3.Text = "View"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 0
        Me.MenuItem4.Shortcut = System.Windows.Forms.Shortcut.F5
        Me.MenuItem4.Text = "Refresh Catalog"
        '
        'submenuHelp
        '
        Me.submenuHelp.Index = 2
        Me.submenuHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.submenuShowLog, Me.MenuItem2, Me.submenuAbout, Me.MenuItem5})
        Me.submenuHelp.Text = "Help"
        '
        'submenuShowLog
        '
        Me.submenuShowLog.Index = 0
        Me.submenuShowLog.Text = "Show Log File"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 1
        Me.MenuItem2.Text = "-"
        '
        'submenuAbout
        '
        Me.submenuAbout.Index = 2
        Me.submenuAbout.Text = "&About Slingshot"
        '
        'MenuItem5
        '
        Me.MenuItem5.Enabled = False
        Me.MenuItem5.Index = 3
        Me.MenuItem5.Text = "-"
        Me.MenuItem5.Visible = False
        '
        'treeImageList
        '
        Me.treeImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.treeImageList.ImageSize = New System.Drawing.Size(16, 16)
        Me.treeImageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'cmActivity
        '
        Me.cmActivity.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.csItemActivityCopy, Me.MenuItem9, Me.csItemActivitySelectAll, Me.MenuItem10, Me.csItemActivityProperties})
        '
        'csItemActivityCopy
        '
        Me.csItemActivityCopy.Index = 0
        Me.csItemActivityCopy.Text = "Copy"
        '
        'MenuItem9
        '
        Me.MenuItem9.Index = 1
        Me.MenuItem9.Text = "-"
        '
        'csItemActivitySelectAll
        '
        Me.csItemActivitySelectAll.Index = 2
        Me.csItemActivitySelectAll.Shortcut = System.Windows.Forms.Shortcut.CtrlA
        Me.csItemActivitySelectAll.Text = "Select All"
        '
        'MenuItem10
        '
        Me.MenuItem10.Index = 3
        Me.MenuItem10.Text = "-"
        '
        'csItemActivityProperties
        '
        Me.csItemActivityProperties.Index = 4
        Me.csItemActivityProperties.Text = "Properties"
        '
        'imglistActivityGrid
        '
        Me.imglistActivityGrid.ImageStream = CType(resources.GetObject("imglistActivityGrid.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imglistActivityGrid.TransparentColor = System.Drawing.Color.Transparent
        Me.imglistActivityGrid.Images.SetKeyName(0, "")
        Me.imglistActivityGrid.Images.SetKeyName(1, "")
        Me.imglistActivityGrid.Images.SetKeyName(2, "")
        Me.imglistActivityGrid.Images.SetKeyName(3, "")
        Me.imglistActivityGrid.Images.SetKeyName(4, "")
        Me.imglistActivityGrid.Images.SetKeyName(5, "")
        '
        'imglistConsoleToolbarClose
        '
        Me.imglistConsoleToolbarClose.ImageStream = CType(resources.GetObject("imglistConsoleToolbarClose.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imglistConsoleToolbarClose.TransparentColor = System.Drawing.Color.Transparent
        Me.imglistConsoleToolbarClose.Images.SetKeyName(0, "")
        '
        'imglistConsoleToolbar
        '
        Me.imglistConsoleToolbar.ImageStream = CType(resources.GetObject("imglistConsoleToolbar.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imglistConsoleToolbar.TransparentColor = System.Drawing.Color.Transparent
        Me.imglistConsoleToolbar.Images.SetKeyName(0, "")
        Me.imglistConsoleToolbar.Images.SetKeyName(1, "arrowup_033_16x16_72.png")
        '
        'cmConsole
        '
        Me.cmConsole.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.csItemConsoleSelectAll, Me.csItemConsoleCopy, Me.csItemConsoleClearAll, Me.MenuItem8, Me.csItemConsoleSave})
        '
        'csItemConsoleSelectAll
        '
        Me.csItemConsoleSelectAll.Index = 0
        Me.csItemConsoleSelectAll.Shortcut = System.Windows.Forms.Shortcut.CtrlA
        Me.csItemConsoleSelectAll.Text = "Select All"
        '
        'csItemConsoleCopy
        '
        Me.csItemConsoleCopy.Index = 1
        Me.csItemConsoleCopy.Shortcut = System.Windows.Forms.Shortcut.CtrlC
        Me.csItemConsoleCopy.Text = "Copy"
        '
        'csItemConsoleClearAll
        '
        Me.csItemConsoleClearAll.Index = 2
        Me.csItemConsoleClearAll.Text = "Clear All"
        '
        'MenuItem8
        '
        Me.MenuItem8.Index = 3
        Me.MenuItem8.Text = "-"
        '
        'csItemConsoleSave
        '
        Me.csItemConsoleSave.Index = 4
        Me.csItemConsoleSave.Text = "Save to Text File..."
        '
        'SaveFileDialogConsole
        '
        Me.SaveFileDialogConsole.CreatePrompt = True
        Me.SaveFileDialogConsole.DefaultExt = "*.txt"
        Me.SaveFileDialogConsole.FileName = "MDVoiceBridge Console Output"
        Me.SaveFileDialogConsole.Filter = "Text files (*.txt)|*.txt|All files (*.*)|*.*"
        Me.SaveFileDialogConsole.Title = "Save Console Output"
        '
        'tmrSaveMemory
        '
        Me.tmrSaveMemory.Enabled = True
        Me.tmrSaveMemory.Interval = 2000.0R
        Me.tmrSaveMemory.SynchronizingObject = Me
        '
        'timerCleanListView
        '
        Me.timerCleanListView.Enabled = True
        Me.timerCleanListView.Interval = 5000.0R
        Me.timerCleanListView.SynchronizingObject = Me
        '
        'timerCheckProgramCompletion
        '
        Me.timerCheckProgramCompletion.SynchronizingObject = Me
        '
        'timerCheckInetConn
        '
        Me.timerCheckInetConn.SynchronizingObject = Me
        '
        'timerCheckUpdate
        '
        Me.timerCheckUpdate.SynchronizingObject = Me
        '
        'timerPurgeArchivedFiles
        '
        Me.timerPurgeArchivedFiles.Interval = 1000.0R
        Me.timerPurgeArchivedFiles.SynchronizingObject = Me
        '
        'panelTop
        '
        Me.panelTop.Controls.Add(Me.bttnOpenCatalogFolder)
        Me.panelTop.Controls.Add(Me.txtCatalogFolderPath)
        Me.panelTop.Controls.Add(Me.lblCatalogFolderLabel)
        Me.panelTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.panelTop.Location = New System.Drawing.Point(0, 0)
        Me.panelTop.Name = "panelTop"
        Me.panelTop.Size = New System.Drawing.Size(1118, 54)
        Me.panelTop.TabIndex = 155
        '
        'bttnOpenCatalogFolder
        '
        Me.bttnOpenCatalogFolder.Location = New System.Drawing.Point(887, 11)
        Me.bttnOpenCatalogFolder.Name = "bttnOpenCatalogFolder"
        Me.bttnOpenCatalogFolder.Size = New System.Drawing.Size(87, 29)
        Me.bttnOpenCatalogFolder.TabIndex = 2
        Me.bttnOpenCatalogFolder.Text = "Open..."
        Me.bttnOpenCatalogFolder.UseVisualStyleBackColor = True
        '
        'txtCatalogFolderPath
        '
        Me.txtCatalogFolderPath.Location = New System.Drawing.Point(165, 12)
        Me.txtCatalogFolderPath.Name = "txtCatalogFolderPath"
        Me.txtCatalogFolderPath.ReadOnly = True
        Me.txtCatalogFolderPath.Size = New System.Drawing.Size(716, 31)
        Me.txtCatalogFolderPath.TabIndex = 1
        '
        'lblCatalogFolderLabel
        '
        Me.lblCatalogFolderLabel.AutoSize = True
        Me.lblCatalogFolderLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblCatalogFolderLabel.Location = New System.Drawing.Point(12, 15)
        Me.lblCatalogFolderLabel.Name = "lblCatalogFolderLabel"
        Me.lblCatalogFolderLabel.Size = New System.Drawing.Size(159, 25)
        Me.lblCatalogFolderLabel.TabIndex = 0
        Me.lblCatalogFolderLabel.Text = "Catalog Folder:"
        '
        'panelStatusBar
        '
        Me.panelStatusBar.BackColor = System.Drawing.SystemColors.Control
        Me.panelStatusBar.Controls.Add(Me.sbMain)
        Me.panelStatusBar.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panelStatusBar.Location = New System.Drawing.Point(0, 574)
        Me.panelStatusBar.Name = "panelStatusBar"
        Me.panelStatusBar.Size = New System.Drawing.Size(1118, 26)
        Me.panelStatusBar.TabIndex = 156
        '
        'sbMain
        '
        Me.sbMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sbMain.Location = New System.Drawing.Point(0, 0)
        Me.sbMain.Name = "sbMain"
        Me.sbMain.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.sbpanelStatus, Me.sbpanelOnline, Me.sbpanelDuplicates, Me.sbpanelErrors})
        Me.sbMain.ShowPanels = True
        Me.sbMain.Size = New System.Drawing.Size(1118, 26)
        Me.sbMain.TabIndex = 0
        '
        'sbpanelStatus
        '
        Me.sbpanelStatus.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.sbpanelStatus.Name = "sbpanelStatus"
        Me.sbpanelStatus.Width = 1055
        '
        'sbpanelOnline
        '
        Me.sbpanelOnline.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.sbpanelOnline.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.sbpanelOnline.Name = "sbpanelOnline"
        Me.sbpanelOnline.Width = 10
        '
        'sbpanelDuplicates
        '
        Me.sbpanelDuplicates.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.sbpanelDuplicates.Name = "sbpanelDuplicates"
        Me.sbpanelDuplicates.Width = 10
        '
        'sbpanelErrors
        '
        Me.sbpanelErrors.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.sbpanelErrors.Name = "sbpanelErrors"
        Me.sbpanelErrors.Width = 10
        '
        'panelActivity
        '
        Me.panelActivity.Controls.Add(Me.lviewVoiceFiles)
        Me.panelActivity.Controls.Add(Me.splitterVoiceFiles)
        Me.panelActivity.Controls.Add(Me.treeVoiceFiles)
        Me.panelActivity.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panelActivity.Location = New System.Drawing.Point(0, 54)
        Me.panelActivity.Name = "panelActivity"
        Me.panelActivity.Size = New System.Drawing.Size(1118, 520)
        Me.panelActivity.TabIndex = 157
        '
        'lviewVoiceFiles
        '
        Me.lviewVoiceFiles.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colHeaderFilename, Me.colheaderID, Me.colheaderDate, Me.colheaderAge, Me.colheaderSize})
        Me.lviewVoiceFiles.Cursor = System.Windows.Forms.Cursors.Default
        Me.lviewVoiceFiles.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lviewVoiceFiles.FullRowSelect = True
        Me.lviewVoiceFiles.HideSelection = False
        Me.lviewVoiceFiles.Location = New System.Drawing.Point(156, 0)
        Me.lviewVoiceFiles.Name = "lviewVoiceFiles"
        Me.lviewVoiceFiles.Size = New System.Drawing.Size(962, 520)
        Me.lviewVoiceFiles.TabIndex = 154
        Me.lviewVoiceFiles.UseCompatibleStateImageBehavior = False
        Me.lviewVoiceFiles.View = System.Windows.Forms.View.Details
        '
        'colHeaderFilename
        '
        Me.colHeaderFilename.Text = "Filename"
        Me.colHeaderFilename.Width = 314
        '
        'colheaderID
        '
        Me.colheaderID.Text = "Voice ID"
        Me.colheaderID.Width = 116
        '
        'colheaderDate
        '
        Me.colheaderDate.Text = "Date"
        Me.colheaderDate.Width = 94
        '
        'colheaderAge
        '
        Me.colheaderAge.Text = "Age"
        Me.colheaderAge.Width = 67
        '
        'colheaderSize
        '
        Me.colheaderSize.Text = "Size"
        Me.colheaderSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.colheaderSize.Width = 68
        '
        'splitterVoiceFiles
        '
        Me.splitterVoiceFiles.Location = New System.Drawing.Point(151, 0)
        Me.splitterVoiceFiles.Name = "splitterVoiceFiles"
        Me.splitterVoiceFiles.Size = New System.Drawing.Size(5, 520)
        Me.splitterVoiceFiles.TabIndex = 153
        Me.splitterVoiceFiles.TabStop = False
        '
        'treeVoiceFiles
        '
        Me.treeVoiceFiles.Dock = System.Windows.Forms.DockStyle.Left
        Me.treeVoiceFiles.HideSelection = False
        Me.treeVoiceFiles.Location = New System.Drawing.Point(0, 0)
        Me.treeVoiceFiles.Name = "treeVoiceFiles"
        Me.treeVoiceFiles.ShowLines = False
        Me.treeVoiceFiles.ShowPlusMinus = False
        Me.treeVoiceFiles.ShowRootLines = False
        Me.treeVoiceFiles.Size = New System.Drawing.Size(151, 520)
        Me.treeVoiceFiles.TabIndex = 152
        '
        'FormMain
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(1118, 600)
        Me.Controls.Add(Me.panelActivity)
        Me.Controls.Add(Me.panelStatusBar)
        Me.Controls.Add(Me.panelTop)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.menuMain
        Me.Name = "FormMain"
        Me.Text = "IxneLia Slingshot Monitor"
        CType(Me.tmrSaveMemory, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.timerCleanListView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.timerCheckProgramCompletion, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.timerCheckInetConn, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.timerCheckUpdate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.timerPurgeArchivedFiles, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelTop.ResumeLayout(False)
        Me.panelTop.PerformLayout()
        Me.panelStatusBar.ResumeLayout(False)
        CType(Me.sbpanelStatus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbpanelOnline, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbpanelDuplicates, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbpanelErrors, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelActivity.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents bttnOpenCatalogFolder As System.Windows.Forms.Button
    Friend WithEvents colheaderAge As System.Windows.Forms.ColumnHeader
    Friend WithEvents colheaderDate As System.Windows.Forms.ColumnHeader
    Friend WithEvents colHeaderFilename As System.Windows.Forms.ColumnHeader
    Friend WithEvents colheaderID As System.Windows.Forms.ColumnHeader
    Friend WithEvents colheaderSize As System.Windows.Forms.ColumnHeader
    Friend WithEvents FolderBrowserDialogCatalog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents lblCatalogFolderLabel As System.Windows.Forms.Label
    Friend WithEvents lviewVoiceFiles As System.Windows.Forms.ListView
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents panelActivity As System.Windows.Forms.Panel
    Friend WithEvents panelStatusBar As System.Windows.Forms.Panel
    Friend WithEvents panelTop As System.Windows.Forms.Panel
    Friend WithEvents sbMain As System.Windows.Forms.StatusBar
    Friend WithEvents sbpanelDuplicates As System.Windows.Forms.StatusBarPanel
    Friend WithEvents sbpanelErrors As System.Windows.Forms.StatusBarPanel
    Friend WithEvents sbpanelOnline As System.Windows.Forms.StatusBarPanel
    Friend WithEvents sbpanelStatus As System.Windows.Forms.StatusBarPanel
    Friend WithEvents splitterVoiceFiles As System.Windows.Forms.Splitter
    Friend WithEvents submenuOpen As System.Windows.Forms.MenuItem
    Friend WithEvents treeImageList As System.Windows.Forms.ImageList
    Friend WithEvents treeVoiceFiles As System.Windows.Forms.TreeView
    Friend WithEvents txtCatalogFolderPath As System.Windows.Forms.TextBox
    Friend WithEvents cmActivity As System.Windows.Forms.ContextMenu
    Friend WithEvents cmConsole As System.Windows.Forms.ContextMenu
    Friend WithEvents csItemActivityCopy As System.Windows.Forms.MenuItem
    Friend WithEvents csItemActivityProperties As System.Windows.Forms.MenuItem
    Friend WithEvents csItemActivitySelectAll As System.Windows.Forms.MenuItem
    Friend WithEvents csItemConsoleClearAll As System.Windows.Forms.MenuItem
    Friend WithEvents csItemConsoleCopy As System.Windows.Forms.MenuItem
    Friend WithEvents csItemConsoleSave As System.Windows.Forms.MenuItem
    Friend WithEvents csItemConsoleSelectAll As System.Windows.Forms.MenuItem
    Friend WithEvents imglistActivityGrid As System.Windows.Forms.ImageList
    Friend WithEvents imglistConsoleToolbar As System.Windows.Forms.ImageList
    Friend WithEvents imglistConsoleToolbarClose As System.Windows.Forms.ImageList
    Friend WithEvents MenuItem10 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents menuMain As System.Windows.Forms.MainMenu
    Friend WithEvents SaveFileDialogConsole As System.Windows.Forms.SaveFileDialog
    Friend WithEvents submenuAbout As System.Windows.Forms.MenuItem
    Friend WithEvents submenuExit As System.Windows.Forms.MenuItem
    Friend WithEvents submenuFile As System.Windows.Forms.MenuItem
    Friend WithEvents submenuHelp As System.Windows.Forms.MenuItem
    Friend WithEvents submenuShowLog As System.Windows.Forms.MenuItem
    Friend WithEvents timerCheckInetConn As System.Timers.Timer
    Friend WithEvents timerCheckProgramCompletion As System.Timers.Timer
    Friend WithEvents timerCheckUpdate As System.Timers.Timer
    Friend WithEvents timerCleanListView As System.Timers.Timer
    Friend WithEvents timerPurgeArchivedFiles As System.Timers.Timer
    Friend WithEvents tmrSaveMemory As System.Timers.Timer
End Class
