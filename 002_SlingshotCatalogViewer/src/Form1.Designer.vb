<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.panelConsole = New System.Windows.Forms.Panel
        Me.panelConsoleTitle = New System.Windows.Forms.Panel
        Me.panelConsoleToolbarClose = New System.Windows.Forms.Panel
        Me.toolbarConsoleClose = New System.Windows.Forms.ToolBar
        Me.toolbarBttnConsoleClose = New System.Windows.Forms.ToolBarButton
        Me.panelConsoleToolbar = New System.Windows.Forms.Panel
        Me.toolbarConsole = New System.Windows.Forms.ToolBar
        Me.toolbarBttnConsoleCopy = New System.Windows.Forms.ToolBarButton
        Me.toolbarBttnConsoleSave = New System.Windows.Forms.ToolBarButton
        Me.Label1 = New System.Windows.Forms.Label
        Me.rtbConsole = New System.Windows.Forms.RichTextBox
        Me.panelActivity = New System.Windows.Forms.Panel
        Me.lviewVoiceFiles = New System.Windows.Forms.ListView
        Me.colHeaderFilename = New System.Windows.Forms.ColumnHeader
        Me.colheaderID = New System.Windows.Forms.ColumnHeader
        Me.colheaderDate = New System.Windows.Forms.ColumnHeader
        Me.colheaderAge = New System.Windows.Forms.ColumnHeader
        Me.colheaderSize = New System.Windows.Forms.ColumnHeader
        Me.splitterVoiceFiles = New System.Windows.Forms.Splitter
        Me.treeVoiceFiles = New System.Windows.Forms.TreeView
        Me.panelStatusBar = New System.Windows.Forms.Panel
        Me.sbMain = New System.Windows.Forms.StatusBar
        Me.sbpanelStatus = New System.Windows.Forms.StatusBarPanel
        Me.sbpanelOnline = New System.Windows.Forms.StatusBarPanel
        Me.sbpanelDuplicates = New System.Windows.Forms.StatusBarPanel
        Me.sbpanelErrors = New System.Windows.Forms.StatusBarPanel
        Me.panelConsole.SuspendLayout()
        Me.panelConsoleTitle.SuspendLayout()
        Me.panelConsoleToolbarClose.SuspendLayout()
        Me.panelConsoleToolbar.SuspendLayout()
        Me.panelActivity.SuspendLayout()
        Me.panelStatusBar.SuspendLayout()
        CType(Me.sbpanelStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbpanelOnline, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbpanelDuplicates, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbpanelErrors, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'panelConsole
        '
        Me.panelConsole.Controls.Add(Me.panelConsoleTitle)
        Me.panelConsole.Controls.Add(Me.rtbConsole)
        Me.panelConsole.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panelConsole.Location = New System.Drawing.Point(0, 620)
        Me.panelConsole.Name = "panelConsole"
        Me.panelConsole.Size = New System.Drawing.Size(1401, 103)
        Me.panelConsole.TabIndex = 2
        Me.panelConsole.Visible = False
        '
        'panelConsoleTitle
        '
        Me.panelConsoleTitle.Controls.Add(Me.panelConsoleToolbarClose)
        Me.panelConsoleTitle.Controls.Add(Me.panelConsoleToolbar)
        Me.panelConsoleTitle.Controls.Add(Me.Label1)
        Me.panelConsoleTitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.panelConsoleTitle.Location = New System.Drawing.Point(0, 0)
        Me.panelConsoleTitle.Name = "panelConsoleTitle"
        Me.panelConsoleTitle.Size = New System.Drawing.Size(1401, 23)
        Me.panelConsoleTitle.TabIndex = 1
        '
        'panelConsoleToolbarClose
        '
        Me.panelConsoleToolbarClose.Controls.Add(Me.toolbarConsoleClose)
        Me.panelConsoleToolbarClose.Dock = System.Windows.Forms.DockStyle.Right
        Me.panelConsoleToolbarClose.Location = New System.Drawing.Point(1378, 0)
        Me.panelConsoleToolbarClose.Name = "panelConsoleToolbarClose"
        Me.panelConsoleToolbarClose.Size = New System.Drawing.Size(23, 23)
        Me.panelConsoleToolbarClose.TabIndex = 8
        '
        'toolbarConsoleClose
        '
        Me.toolbarConsoleClose.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.toolbarConsoleClose.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.toolbarBttnConsoleClose})
        Me.toolbarConsoleClose.ButtonSize = New System.Drawing.Size(16, 16)
        Me.toolbarConsoleClose.Divider = False
        Me.toolbarConsoleClose.Dock = System.Windows.Forms.DockStyle.Fill
        Me.toolbarConsoleClose.DropDownArrows = True
        Me.toolbarConsoleClose.Location = New System.Drawing.Point(0, 0)
        Me.toolbarConsoleClose.Name = "toolbarConsoleClose"
        Me.toolbarConsoleClose.ShowToolTips = True
        Me.toolbarConsoleClose.Size = New System.Drawing.Size(23, 26)
        Me.toolbarConsoleClose.TabIndex = 0
        '
        'toolbarBttnConsoleClose
        '
        Me.toolbarBttnConsoleClose.ImageIndex = 0
        Me.toolbarBttnConsoleClose.Name = "toolbarBttnConsoleClose"
        Me.toolbarBttnConsoleClose.ToolTipText = "Hide Console"
        '
        'panelConsoleToolbar
        '
        Me.panelConsoleToolbar.Controls.Add(Me.toolbarConsole)
        Me.panelConsoleToolbar.Location = New System.Drawing.Point(63, 0)
        Me.panelConsoleToolbar.Name = "panelConsoleToolbar"
        Me.panelConsoleToolbar.Size = New System.Drawing.Size(60, 23)
        Me.panelConsoleToolbar.TabIndex = 7
        '
        'toolbarConsole
        '
        Me.toolbarConsole.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.toolbarConsole.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.toolbarBttnConsoleCopy, Me.toolbarBttnConsoleSave})
        Me.toolbarConsole.ButtonSize = New System.Drawing.Size(16, 16)
        Me.toolbarConsole.Divider = False
        Me.toolbarConsole.Dock = System.Windows.Forms.DockStyle.Fill
        Me.toolbarConsole.DropDownArrows = True
        Me.toolbarConsole.Location = New System.Drawing.Point(0, 0)
        Me.toolbarConsole.Name = "toolbarConsole"
        Me.toolbarConsole.ShowToolTips = True
        Me.toolbarConsole.Size = New System.Drawing.Size(60, 26)
        Me.toolbarConsole.TabIndex = 0
        '
        'toolbarBttnConsoleCopy
        '
        Me.toolbarBttnConsoleCopy.ImageIndex = 0
        Me.toolbarBttnConsoleCopy.Name = "toolbarBttnConsoleCopy"
        Me.toolbarBttnConsoleCopy.Tag = "copy"
        Me.toolbarBttnConsoleCopy.ToolTipText = "Copy to Clipboard"
        '
        'toolbarBttnConsoleSave
        '
        Me.toolbarBttnConsoleSave.ImageIndex = 1
        Me.toolbarBttnConsoleSave.Name = "toolbarBttnConsoleSave"
        Me.toolbarBttnConsoleSave.Tag = "save"
        Me.toolbarBttnConsoleSave.ToolTipText = "Save Console Contents"
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(60, 23)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Console:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'rtbConsole
        '
        Me.rtbConsole.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rtbConsole.HideSelection = False
        Me.rtbConsole.Location = New System.Drawing.Point(0, 24)
        Me.rtbConsole.Name = "rtbConsole"
        Me.rtbConsole.ReadOnly = True
        Me.rtbConsole.Size = New System.Drawing.Size(1401, 96)
        Me.rtbConsole.TabIndex = 0
        Me.rtbConsole.Text = ""
        Me.rtbConsole.WordWrap = False
        '
        'panelActivity
        '
        Me.panelActivity.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.panelActivity.Controls.Add(Me.lviewVoiceFiles)
        Me.panelActivity.Controls.Add(Me.splitterVoiceFiles)
        Me.panelActivity.Controls.Add(Me.treeVoiceFiles)
        Me.panelActivity.Location = New System.Drawing.Point(3, 100)
        Me.panelActivity.Name = "panelActivity"
        Me.panelActivity.Size = New System.Drawing.Size(1394, 523)
        Me.panelActivity.TabIndex = 3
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
        Me.lviewVoiceFiles.Size = New System.Drawing.Size(1238, 523)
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
        Me.splitterVoiceFiles.Size = New System.Drawing.Size(5, 523)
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
        Me.treeVoiceFiles.Size = New System.Drawing.Size(151, 523)
        Me.treeVoiceFiles.TabIndex = 152
        '
        'panelStatusBar
        '
        Me.panelStatusBar.BackColor = System.Drawing.SystemColors.Control
        Me.panelStatusBar.Controls.Add(Me.sbMain)
        Me.panelStatusBar.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panelStatusBar.Location = New System.Drawing.Point(0, 594)
        Me.panelStatusBar.Name = "panelStatusBar"
        Me.panelStatusBar.Size = New System.Drawing.Size(1401, 26)
        Me.panelStatusBar.TabIndex = 4
        '
        'sbMain
        '
        Me.sbMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sbMain.Location = New System.Drawing.Point(0, 0)
        Me.sbMain.Name = "sbMain"
        Me.sbMain.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.sbpanelStatus, Me.sbpanelOnline, Me.sbpanelDuplicates, Me.sbpanelErrors})
        Me.sbMain.ShowPanels = True
        Me.sbMain.Size = New System.Drawing.Size(1401, 26)
        Me.sbMain.TabIndex = 0
        '
        'sbpanelStatus
        '
        Me.sbpanelStatus.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.sbpanelStatus.Name = "sbpanelStatus"
        Me.sbpanelStatus.Width = 1338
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
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(12.0!, 25.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1401, 723)
        Me.Controls.Add(Me.panelStatusBar)
        Me.Controls.Add(Me.panelActivity)
        Me.Controls.Add(Me.panelConsole)
        Me.Name = "Form1"
        Me.Text = "Form1"
        Me.panelConsole.ResumeLayout(False)
        Me.panelConsoleTitle.ResumeLayout(False)
        Me.panelConsoleToolbarClose.ResumeLayout(False)
        Me.panelConsoleToolbarClose.PerformLayout()
        Me.panelConsoleToolbar.ResumeLayout(False)
        Me.panelConsoleToolbar.PerformLayout()
        Me.panelActivity.ResumeLayout(False)
        Me.panelStatusBar.ResumeLayout(False)
        CType(Me.sbpanelStatus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbpanelOnline, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbpanelDuplicates, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbpanelErrors, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents panelConsole As System.Windows.Forms.Panel
    Friend WithEvents panelConsoleTitle As System.Windows.Forms.Panel
    Friend WithEvents panelConsoleToolbarClose As System.Windows.Forms.Panel
    Friend WithEvents toolbarConsoleClose As System.Windows.Forms.ToolBar
    Friend WithEvents toolbarBttnConsoleClose As System.Windows.Forms.ToolBarButton
    Friend WithEvents panelConsoleToolbar As System.Windows.Forms.Panel
    Friend WithEvents toolbarConsole As System.Windows.Forms.ToolBar
    Friend WithEvents toolbarBttnConsoleCopy As System.Windows.Forms.ToolBarButton
    Friend WithEvents toolbarBttnConsoleSave As System.Windows.Forms.ToolBarButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents rtbConsole As System.Windows.Forms.RichTextBox
    Friend WithEvents panelActivity As System.Windows.Forms.Panel
    Friend WithEvents lviewVoiceFiles As System.Windows.Forms.ListView
    Friend WithEvents colHeaderFilename As System.Windows.Forms.ColumnHeader
    Friend WithEvents colheaderID As System.Windows.Forms.ColumnHeader
    Friend WithEvents colheaderDate As System.Windows.Forms.ColumnHeader
    Friend WithEvents colheaderAge As System.Windows.Forms.ColumnHeader
    Friend WithEvents colheaderSize As System.Windows.Forms.ColumnHeader
    Friend WithEvents splitterVoiceFiles As System.Windows.Forms.Splitter
    Friend WithEvents treeVoiceFiles As System.Windows.Forms.TreeView
    Friend WithEvents panelStatusBar As System.Windows.Forms.Panel
    Friend WithEvents sbMain As System.Windows.Forms.StatusBar
    Friend WithEvents sbpanelStatus As System.Windows.Forms.StatusBarPanel
    Friend WithEvents sbpanelOnline As System.Windows.Forms.StatusBarPanel
    Friend WithEvents sbpanelDuplicates As System.Windows.Forms.StatusBarPanel
    Friend WithEvents sbpanelErrors As System.Windows.Forms.StatusBarPanel
End Class
