' A message box form shows text, an icon and either Yes/No or Ok buttons, stores the user's choice
' in the public Result field, and can close itself after a countdown. Callers set the write-only
' properties before showing it; setting DialogType picks the visible buttons and the focus target,
' and it also turns auto-close on. On Load the form centres itself, restarts the countdown from
' AutoCloseStartAt and focuses the default button. Each timer Elapsed event lowers the counter,
' and once it drops below zero the form records an AutoClose result and closes. Two VisibleChanged
' handlers grow or shrink the client height as the optional panels appear or disappear.
Imports System.ComponentModel
Imports System.Threading

Namespace AutoCloseMsgBox

Partial Public Class Form
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set by the button clicks or by the countdown. It is not assigned if the form closes any
    ''' other way.
    ''' </summary>
    Public Result As Result

    Private _dialogType As DialogType
    ''' <summary>
    ''' Tracks whether panelAutoClose's height is currently counted in ClientSize, so the height
    ''' changes only when visibility really flips.
    ''' </summary>
    Private _lastPanelCloseVisible As Boolean
    ''' <summary>
    ''' The same bookkeeping for panelDontShow. It starts False, so the panel's height is treated as
    ''' not yet added.
    ''' </summary>
    Private _lastPanelIgnoreVisible As Boolean
    Private _defaultBttn As DefaultBttn
    ''' <summary>
    ''' Number of timer events counted before auto close. The label calls them seconds.
    ''' </summary>
    Private _autoCloseStartAt As Integer = 30
    Private _autoCloseCounter As Integer
    Private _focusOnClose As FocusOnClose = AutoCloseMsgBox.FocusOnClose.Default
    ''' <summary>
    ''' Filled by FocusedControl when the stop link is pressed, so focus can be handed back after
    ''' the click.
    ''' </summary>
    Private _lastFocusOn As Control
    
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        panelAutoClose.Visible = timerCloseForm.Enabled
        _autoCloseCounter = _autoCloseStartAt
        ' Taken after the visibility assignment, so the current layout becomes the baseline for
        ' panelAutoClose_VisibleChanged.
        _lastPanelCloseVisible = panelAutoClose.Visible
    End Sub

    Public WriteOnly Property DialogType() As DialogType
        Set(ByVal value As DialogType)
            _dialogType = value

            Select Case value
                ' Escape maps to No, and the countdown will highlight No before closing.
                Case AutoCloseMsgBox.DialogType.Question
                    panelOkButton.Visible = False
                    Buttons = AutoCloseMsgBox.Buttons.YesNo

                    FocusOnClose = AutoCloseMsgBox.FocusOnClose.NoBttn
                    FutureIgnoreText = "Do not ask me this question again."
                    CancelButton = cmdNo

                ' Reuses the Yes/No buttons with new captions, so pressing "Ok" still yields
                ' Result.Yes and "Cancel" yields Result.No.
                Case AutoCloseMsgBox.DialogType.OkCancel
                    panelOkButton.Visible = False
                    Buttons = AutoCloseMsgBox.Buttons.YesNo
                    FocusOnClose = AutoCloseMsgBox.FocusOnClose.NoBttn

                    FutureIgnoreText = "Do not show this dialog again."
                    CancelButton = cmdNo
                    cmdNo.Text = "Cancel"
                    cmdYes.Text = "Ok"

                ' Enter clicks Ok. FormCustomMsgBox_Load still sets CancelButton to cmdNo, which
                ' is hidden here.
                Case AutoCloseMsgBox.DialogType.OkOnly
                    panelYesNoButtons.Visible = False
                    Buttons = AutoCloseMsgBox.Buttons.Ok
                    FocusOnClose = AutoCloseMsgBox.FocusOnClose.OkBttn

                    FutureIgnoreText = "Do not show this dialog again."
                    AcceptButton = cmdOk
            End Select

            ' Any DialogType assignment turns auto-close on, so EnableAutoClose = False must be
            ' set after DialogType to keep the form open.
            EnableAutoClose = True
        End Set
    End Property

    Public WriteOnly Property Buttons() As Buttons
        Set(ByVal value As Buttons)
            ' Only disables the unused panel. Hiding it is left to the DialogType setter.
            Select Case value
                Case AutoCloseMsgBox.Buttons.Ok
                    panelYesNoButtons.Enabled = False
                Case AutoCloseMsgBox.Buttons.YesNo
                    panelOkButton.Enabled = False
                Case Else

            End Select
        End Set
    End Property

    Public WriteOnly Property IconType() As IconType
        Set(ByVal value As IconType)
            Select Case value
                Case AutoCloseMsgBox.IconType.Critical
                    pictureMsgType.Icon = iconutil.msgboxcritical
                Case AutoCloseMsgBox.IconType.Exclamation
                    pictureMsgType.Icon = iconutil.msgboxexclamation
                Case AutoCloseMsgBox.IconType.Info
                    pictureMsgType.Icon = iconutil.msgboxinfo
                Case AutoCloseMsgBox.IconType.Question
                    pictureMsgType.Icon = iconutil.msgboxquestion
                ' UpdateAgent leaves whatever icon the picture box already has.
                Case AutoCloseMsgBox.IconType.UpdateAgent

                Case Else
                    pictureMsgType.Icon = iconutil.msgboxinfo
            End Select
            pictureMsgType.Refresh()
        End Set
    End Property

    Public WriteOnly Property DefaultBttn() As DefaultBttn
        Set(ByVal value As DefaultBttn)
            _defaultBttn = value
        End Set
    End Property

    Public WriteOnly Property FocusOnClose() As FocusOnClose
        Set(ByVal value As FocusOnClose)
            _focusOnClose = value
        End Set
    End Property

    Private Sub FormCustomMsgBox_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Runs after every property setter, so it replaces any CancelButton chosen through
        ' DialogType.
        CancelButton = cmdNo
        
        ' Centres on the owner only if one exists and is not minimized; otherwise the form centres
        ' on the screen.
        If Not Owner Is Nothing AndAlso Owner.WindowState <> FormWindowState.Minimized Then
            CenterToParent()
        Else
            CenterToScreen()
        End If

        'start the autoclose timer
        If EnableAutoClose = True Then
            ' Reset here so that an AutoCloseStartAt value set after construction takes effect.
            ' For example, 10 makes the label read "close in 10 seconds".
            _autoCloseCounter = _autoCloseStartAt
            timerCloseForm.Enabled = True
            timerCloseForm.Start()

            UpdateAutoCloseMsg(_autoCloseStartAt)
        End If

        'set focus to which button
        Select Case _defaultBttn
            Case AutoCloseMsgBox.DefaultBttn.No
                cmdNo.Select()
                cmdNo.Focus()
            Case AutoCloseMsgBox.DefaultBttn.Yes
                cmdYes.Select()
                cmdYes.Focus()
            Case AutoCloseMsgBox.DefaultBttn.Ok
                cmdOk.Select()
                cmdOk.Focus()
            Case Else
                'Nothing
        End Select
    End Sub

    Private Sub cmdYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdYes.Click
        ' The checkbox state is folded into the same Result value rather than stored separately.
        If checkDontShowAgain.Checked = True Then
            Result = Result.YesAndFutureIgnore
        Else
            Result = Result.Yes
        End If

        Close()
    End Sub

    Private Sub cmdNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNo.Click
        If checkDontShowAgain.Checked = True Then
            Result = Result.NoAndFutureIgnore
        Else
            Result = Result.No
        End If

        Close()
    End Sub

    ''' <summary>
    ''' The text is built from _autoCloseCounter, not from timeleft, so the counter must already
    ''' hold the value to display.
    ''' </summary>
    Private Sub UpdateAutoCloseMsg(ByVal timeleft As Integer)
        lblAutoCloseMsg.Text = "This window will automatically close in " & _autoCloseCounter & " seconds."
    End Sub

    Private Sub panelAutoClose_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles panelAutoClose.VisibleChanged
        'update the form's height as needed

        'if the panel is visible and has not been put in for the user, put it in for the user
        If panelAutoClose.Visible = True Then
            If _lastPanelCloseVisible = False Then
                ClientSize = New Size(ClientSize.Width, ClientSize.Height + panelAutoClose.Height)
            End If
        Else
            If _lastPanelCloseVisible = True Then
                ClientSize = New Size(ClientSize.Width, ClientSize.Height - panelAutoClose.Height)
            End If
        End If

        _lastPanelCloseVisible = panelAutoClose.Visible
    End Sub

    Private Sub timerCloseForm_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles timerCloseForm.Elapsed
        _autoCloseCounter -= 1

        ' Starting from 30, events 1 to 30 take the counter from 29 down to 0. The 31st event
        ' makes it -1 and closes the form.
        If _autoCloseCounter < 0 Then
            timerCloseForm.Stop()

            If checkDontShowAgain.Checked = True Then
                Result = Result.AutoCloseAndFutureIgnore
            Else
                Result = Result.AutoClose
            End If

            'set focus to which button
            Select Case _focusOnClose
                Case AutoCloseMsgBox.FocusOnClose.NoBttn
                    cmdNo.Focus()
                Case AutoCloseMsgBox.FocusOnClose.OkBttn
                    cmdOk.Focus()
                Case AutoCloseMsgBox.FocusOnClose.YesBttn
                    cmdYes.Focus()
                Case Else
                    'nothing
            End Select

            ' Lets the focus change paint, then pauses half a second so the user can see which
            ' button the automatic close stands for.
            Application.DoEvents()

            Thread.Sleep(500)

            Close()
        End If

        UpdateAutoCloseMsg(_autoCloseCounter)
    End Sub

    ''' <summary>
    ''' Walks the control tree depth first, recursing into each child before testing its Focused
    ''' flag. At each level it stops at the first focused child and stores it in _lastFocusOn. The
    ''' return value is the last recursive result, and the only caller ignores it.
    ''' </summary>
    Private Function FocusedControl(ByVal cntrl As Control) As Control
        Dim contl As Control = Nothing
        Dim contrlrtn As Control = Nothing
        For Each contlEnumra As Control In cntrl.Controls

            contl = contlEnumra
            Debug.WriteLine(contl.Name & " - " & CStr(contl.Focused))
            contrlrtn = FocusedControl(contl)

            If contl.Focused = True Then
                _lastFocusOn = contl
                Exit For
            End If
        Next

        Return contrlrtn
    End Function

    Private Sub linklblStopAutoClose_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linklblStopAutoClose.LinkClicked
        ' Hiding the panel shrinks the form through panelAutoClose_VisibleChanged. Clicking the
        ' link moves focus away, so focus is restored below.
        timerCloseForm.Enabled = False
        panelAutoClose.Visible = False
        If Not _lastFocusOn Is Nothing Then
            _lastFocusOn.Focus()
        End If
    End Sub

    Private Sub linklblStopAutoClose_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles linklblStopAutoClose.MouseDown
        ' MouseDown fires before the link takes focus, so the walk still finds the control that
        ' had focus before the click.
        FocusedControl(Me)
    End Sub

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        If checkDontShowAgain.Checked = True Then
            Result = Result.OkAndFutureIgnore
        Else
            Result = Result.Ok
        End If

        Close()
    End Sub

    Private Sub Form_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' Stops the countdown so no Elapsed event runs after the form has closed.
        timerCloseForm.Stop()
    End Sub

    Private Sub Form_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        timerCloseForm.Dispose()
    End Sub

    Public WriteOnly Property FormTitle() As String
        Set(ByVal value As String)
            Text = value
        End Set
    End Property

    Public WriteOnly Property QuestionText() As String
        Set(ByVal value As String)
            rtbMainText.Text = value
        End Set
    End Property

    Public WriteOnly Property FutureIgnoreText() As String
        Set(ByVal value As String)
            checkDontShowAgain.Text = value
        End Set
    End Property

    Public WriteOnly Property ShowFutureIgnorePanel() As Boolean
        Set(ByVal Value As Boolean)
            panelDontShow.Visible = Value
        End Set
    End Property

    Public WriteOnly Property AutoCloseStartAt() As Integer
        Set(ByVal value As Integer)
            _autoCloseStartAt = value
        End Set
    End Property

    ''' <summary>
    ''' The getter reads the timer itself, so it reports the live state. A stopped countdown reads
    ''' False.
    ''' </summary>
    Public Property EnableAutoClose() As Boolean
        Get
            Return timerCloseForm.Enabled
        End Get
        Set(ByVal Value As Boolean)
            ' The timer is stopped before re-enabling, and panel visibility follows it, which
            ' triggers the height adjustment.
            timerCloseForm.Stop()
            timerCloseForm.Enabled = Value
            panelAutoClose.Visible = timerCloseForm.Enabled
        End Set
    End Property

    ''' <summary>
    ''' Mirrors panelAutoClose_VisibleChanged, using _lastPanelIgnoreVisible to avoid adding or
    ''' removing the checkbox panel's height twice.
    ''' </summary>
    Private Sub panelDontShow_VisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles panelDontShow.VisibleChanged
        If panelDontShow.Visible = True Then
            If _lastPanelIgnoreVisible = False Then
                ClientSize = New Size(ClientSize.Width, ClientSize.Height + panelDontShow.Height)
            End If
        Else
            If _lastPanelIgnoreVisible = True Then
                ClientSize = New Size(ClientSize.Width, ClientSize.Height - panelDontShow.Height)
            End If
        End If

        _lastPanelIgnoreVisible = panelDontShow.Visible
    End Sub
End Class


End Namespace
