Namespace AutoCloseMsgBox

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents cmdYes As System.Windows.Forms.Button
    Friend WithEvents checkDontShowAgain As System.Windows.Forms.CheckBox
    Friend WithEvents cmdNo As System.Windows.Forms.Button
    Friend WithEvents panelDontShow As System.Windows.Forms.Panel
    Friend WithEvents panelYesNoButtons As System.Windows.Forms.Panel
    Friend WithEvents timerCloseForm As System.Timers.Timer
    Friend WithEvents panelOkButton As System.Windows.Forms.Panel
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents panelAutoClose As System.Windows.Forms.Panel
    Friend WithEvents panelMainText As System.Windows.Forms.Panel
    Friend WithEvents rtbMainText As System.Windows.Forms.RichTextBox
    Friend WithEvents panelTopSpacer As System.Windows.Forms.Panel
    Friend WithEvents panelImage As System.Windows.Forms.Panel
    Friend WithEvents pictureMsgType As PictureBoxEx
    Friend WithEvents lblAutoCloseMsg As System.Windows.Forms.Label
    Friend WithEvents linklblStopAutoClose As System.Windows.Forms.LinkLabel
    Friend WithEvents imagelistIcons As System.Windows.Forms.ImageList
    
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Form))
        Me.cmdYes = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.checkDontShowAgain = New System.Windows.Forms.CheckBox()
        Me.cmdNo = New System.Windows.Forms.Button()
        Me.panelDontShow = New System.Windows.Forms.Panel()
        Me.panelYesNoButtons = New System.Windows.Forms.Panel()
        Me.timerCloseForm = New System.Timers.Timer()
        Me.panelOkButton = New System.Windows.Forms.Panel()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.panelAutoClose = New System.Windows.Forms.Panel()
        Me.linklblStopAutoClose = New System.Windows.Forms.LinkLabel()
        Me.lblAutoCloseMsg = New System.Windows.Forms.Label()
        Me.panelMainText = New System.Windows.Forms.Panel()
        Me.rtbMainText = New System.Windows.Forms.RichTextBox()
        Me.panelTopSpacer = New System.Windows.Forms.Panel()
        Me.panelImage = New System.Windows.Forms.Panel()
        Me.pictureMsgType = New PictureBoxEx()
        Me.imagelistIcons = New System.Windows.Forms.ImageList(Me.components)
        Me.panelDontShow.SuspendLayout
        Me.panelYesNoButtons.SuspendLayout
        CType(Me.timerCloseForm,System.ComponentModel.ISupportInitialize).BeginInit
        Me.panelOkButton.SuspendLayout
        Me.panelAutoClose.SuspendLayout
        Me.panelMainText.SuspendLayout
        Me.panelImage.SuspendLayout
        Me.SuspendLayout
        '
        'cmdYes
        '
        Me.cmdYes.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.cmdYes.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdYes.Location = New System.Drawing.Point(122, 3)
        Me.cmdYes.Name = "cmdYes"
        Me.cmdYes.Size = New System.Drawing.Size(74, 24)
        Me.cmdYes.TabIndex = 7
        Me.cmdYes.Text = "&Yes"
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(3, 3)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(396, 2)
        Me.Label1.TabIndex = 23
        Me.Label1.Text = "Label1"
        '
        'checkDontShowAgain
        '
        Me.checkDontShowAgain.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.checkDontShowAgain.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.checkDontShowAgain.Location = New System.Drawing.Point(6, 6)
        Me.checkDontShowAgain.Name = "checkDontShowAgain"
        Me.checkDontShowAgain.Size = New System.Drawing.Size(393, 21)
        Me.checkDontShowAgain.TabIndex = 10
        Me.checkDontShowAgain.Text = "Don't display this dialog again."
        '
        'cmdNo
        '
        Me.cmdNo.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.cmdNo.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdNo.Location = New System.Drawing.Point(203, 3)
        Me.cmdNo.Name = "cmdNo"
        Me.cmdNo.Size = New System.Drawing.Size(74, 24)
        Me.cmdNo.TabIndex = 8
        Me.cmdNo.Text = "&No"
        '
        'panelDontShow
        '
        Me.panelDontShow.Controls.Add(Me.Label1)
        Me.panelDontShow.Controls.Add(Me.checkDontShowAgain)
        Me.panelDontShow.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panelDontShow.Location = New System.Drawing.Point(0, 259)
        Me.panelDontShow.Name = "panelDontShow"
        Me.panelDontShow.Size = New System.Drawing.Size(402, 30)
        Me.panelDontShow.TabIndex = 9
        '
        'panelYesNoButtons
        '
        Me.panelYesNoButtons.Controls.Add(Me.cmdYes)
        Me.panelYesNoButtons.Controls.Add(Me.cmdNo)
        Me.panelYesNoButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panelYesNoButtons.Location = New System.Drawing.Point(0, 225)
        Me.panelYesNoButtons.Name = "panelYesNoButtons"
        Me.panelYesNoButtons.Size = New System.Drawing.Size(402, 34)
        Me.panelYesNoButtons.TabIndex = 6
        '
        'timerCloseForm
        '
        Me.timerCloseForm.Interval = 1000
        Me.timerCloseForm.SynchronizingObject = Me
        '
        'panelOkButton
        '
        Me.panelOkButton.Controls.Add(Me.cmdOk)
        Me.panelOkButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panelOkButton.Location = New System.Drawing.Point(0, 191)
        Me.panelOkButton.Name = "panelOkButton"
        Me.panelOkButton.Size = New System.Drawing.Size(402, 34)
        Me.panelOkButton.TabIndex = 4
        '
        'cmdOk
        '
        Me.cmdOk.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.cmdOk.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOk.Location = New System.Drawing.Point(164, 3)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(74, 24)
        Me.cmdOk.TabIndex = 5
        Me.cmdOk.Text = "&OK"
        '
        'panelAutoClose
        '
        Me.panelAutoClose.Controls.Add(Me.linklblStopAutoClose)
        Me.panelAutoClose.Controls.Add(Me.lblAutoCloseMsg)
        Me.panelAutoClose.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panelAutoClose.Location = New System.Drawing.Point(0, 155)
        Me.panelAutoClose.Name = "panelAutoClose"
        Me.panelAutoClose.Size = New System.Drawing.Size(402, 36)
        Me.panelAutoClose.TabIndex = 10
        '
        'linklblStopAutoClose
        '
        Me.linklblStopAutoClose.Location = New System.Drawing.Point(327, 6)
        Me.linklblStopAutoClose.Name = "linklblStopAutoClose"
        Me.linklblStopAutoClose.Size = New System.Drawing.Size(66, 23)
        Me.linklblStopAutoClose.TabIndex = 1
        Me.linklblStopAutoClose.TabStop = true
        Me.linklblStopAutoClose.Text = "Stop"
        Me.linklblStopAutoClose.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblAutoCloseMsg
        '
        Me.lblAutoCloseMsg.Location = New System.Drawing.Point(57, 6)
        Me.lblAutoCloseMsg.Name = "lblAutoCloseMsg"
        Me.lblAutoCloseMsg.Size = New System.Drawing.Size(267, 23)
        Me.lblAutoCloseMsg.TabIndex = 0
        Me.lblAutoCloseMsg.Text = "This window automatically will close in XX seconds."
        Me.lblAutoCloseMsg.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'panelMainText
        '
        Me.panelMainText.Controls.Add(Me.rtbMainText)
        Me.panelMainText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panelMainText.Location = New System.Drawing.Point(57, 15)
        Me.panelMainText.Name = "panelMainText"
        Me.panelMainText.Size = New System.Drawing.Size(345, 140)
        Me.panelMainText.TabIndex = 13
        '
        'rtbMainText
        '
        Me.rtbMainText.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.rtbMainText.BackColor = System.Drawing.SystemColors.Control
        Me.rtbMainText.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtbMainText.Location = New System.Drawing.Point(0, 0)
        Me.rtbMainText.Name = "rtbMainText"
        Me.rtbMainText.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.rtbMainText.Size = New System.Drawing.Size(336, 128)
        Me.rtbMainText.TabIndex = 0
        Me.rtbMainText.TabStop = false
        Me.rtbMainText.Text = "RichTextBox1" & Global.Microsoft.VisualBasic.ChrW(10) & "fdsf" & Global.Microsoft.VisualBasic.ChrW(10) & "" & Global.Microsoft.VisualBasic.ChrW(10) & "dsf" & Global.Microsoft.VisualBasic.ChrW(10) & "ds" & Global.Microsoft.VisualBasic.ChrW(10) & "fds" & Global.Microsoft.VisualBasic.ChrW(10) & "f" & Global.Microsoft.VisualBasic.ChrW(10) & "sdf"
        '
        'panelTopSpacer
        '
        Me.panelTopSpacer.Dock = System.Windows.Forms.DockStyle.Top
        Me.panelTopSpacer.Location = New System.Drawing.Point(57, 0)
        Me.panelTopSpacer.Name = "panelTopSpacer"
        Me.panelTopSpacer.Size = New System.Drawing.Size(345, 15)
        Me.panelTopSpacer.TabIndex = 12
        '
        'panelImage
        '
        Me.panelImage.Controls.Add(Me.pictureMsgType)
        Me.panelImage.Dock = System.Windows.Forms.DockStyle.Left
        Me.panelImage.Location = New System.Drawing.Point(0, 0)
        Me.panelImage.Name = "panelImage"
        Me.panelImage.Size = New System.Drawing.Size(57, 155)
        Me.panelImage.TabIndex = 11
        '
        'pictureMsgType
        '
        Me.pictureMsgType.Icon = Nothing
        Me.pictureMsgType.Image = CType(resources.GetObject("pictureMsgType.Image"),System.Drawing.Image)
        Me.pictureMsgType.Location = New System.Drawing.Point(10, 12)
        Me.pictureMsgType.Name = "pictureMsgType"
        Me.pictureMsgType.Size = New System.Drawing.Size(32, 32)
        Me.pictureMsgType.TabIndex = 0
        Me.pictureMsgType.TabStop = false
        '
        'imagelistIcons
        '
        Me.imagelistIcons.ImageSize = New System.Drawing.Size(32, 32)
        Me.imagelistIcons.ImageStream = CType(resources.GetObject("imagelistIcons.ImageStream"),System.Windows.Forms.ImageListStreamer)
        Me.imagelistIcons.TransparentColor = System.Drawing.Color.Transparent
        '
        'Form
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(402, 289)
        Me.ControlBox = false
        Me.Controls.Add(Me.panelMainText)
        Me.Controls.Add(Me.panelTopSpacer)
        Me.Controls.Add(Me.panelImage)
        Me.Controls.Add(Me.panelAutoClose)
        Me.Controls.Add(Me.panelOkButton)
        Me.Controls.Add(Me.panelYesNoButtons)
        Me.Controls.Add(Me.panelDontShow)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = false
        Me.MinimizeBox = false
        Me.Name = "Form"
        Me.ShowInTaskbar = false
        Me.Text = "Message Box"
        Me.panelDontShow.ResumeLayout(false)
        Me.panelYesNoButtons.ResumeLayout(false)
        CType(Me.timerCloseForm,System.ComponentModel.ISupportInitialize).EndInit
        Me.panelOkButton.ResumeLayout(false)
        Me.panelAutoClose.ResumeLayout(false)
        Me.panelMainText.ResumeLayout(false)
        Me.panelImage.ResumeLayout(false)
        Me.ResumeLayout(false)

End Sub
End Class

End Namespace
