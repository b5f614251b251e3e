''' <summary>
''' Shows a question or message box whose caller sets write-only properties (type, icon, text,
''' placement, auto-close) and whose answer ends up in the Friend DialogResult field. The DialogType
''' setter hides the button panel that is not needed and picks the accept and cancel buttons. Load
''' then places the form, seeds a default answer and starts the countdown timer when auto-close is
''' on. Each button click, and the timer's last tick, sets a Result and closes the form, using the
''' FutureIgnore variant when the don't-show-again box is ticked. The two optional panels grow or
''' shrink the client height as their visibility changes.
''' </summary>
Public Class FormCustomQuestionMsgBox
    ''' <summary>
    ''' Previous visibility of each optional panel, so its VisibleChanged handler changes ClientSize
    ''' only on a real change between hidden and shown, never twice for the same state.
    ''' </summary>
    Private _lastPanelCloseVisible As Boolean
    Private _lastPanelIgnoreVisible As Boolean
    ''' <summary>
    ''' Countdown length in timer ticks, 5 unless AutoCloseStartAt sets it; Load copies it into
    ''' _autoCloseCounter.
    ''' </summary>
    Private _autoCloseStartAt As Integer
    Private _autoCloseCounter As Integer
    ''' <summary>
    ''' Control that held focus when the stop link was pressed, given focus again after the
    ''' countdown is cancelled.
    ''' </summary>
    Private _lastFocusOn As Control
    Private _relativeLocation As RelativeLocationType
    ''' <summary>
    ''' Inside this class the name refers to this field, so the handlers set a Result here. Load
    ''' sets it to the answer of the cancel button, until a button or the timer sets it.
    ''' </summary>
    Friend DialogResult As Result
    Private _dialogType As DiagType
    Private _focusOnClose As FocusOnCloseType = FocusOnCloseType.Default

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        panelAutoClose.Visible = timerCloseForm.Enabled
        _autoCloseStartAt = 5
        _autoCloseCounter = _autoCloseStartAt
        ' Seeds the tracker with the starting visibility so the first VisibleChanged compares
        ' against the real initial state.
        _lastPanelCloseVisible = panelAutoClose.Visible
    End Sub


    Friend WriteOnly Property DialogType As DiagType
        Set(value As DiagType)
            _dialogType = value
            ' Question and OkCancel both hide only the OK panel; Load later makes cmdNo the cancel
            ' button for them.
            Select Case value
                Case DiagType.Question
                    panelOkButton.Visible = False
                Case DiagType.OkCancel
                    panelOkButton.Visible = False
                Case DiagType.OkOnly
                    panelYesNoButtons.Visible = False
                    AcceptButton = cmdOk
                    CancelButton = cmdOk
                Case DiagType.CancelOnly
                    panelYesNoButtons.Visible = False
                    ' CancelOnly reuses cmdOk under a new caption, so pressing it still gives
                    ' Result.Ok or OkAndFutureIgnore.
                    cmdOk.Text = "Cancel"
                    CancelButton = cmdOk
            End Select
        End Set
    End Property

    Friend WriteOnly Property MessageIcon As IconType
        Set(value As IconType)
            ' A value not listed leaves the current icon as it is; Refresh redraws the picture at
            ' once.
            Select Case value
                Case IconType.Critical
                    pictureMsgType.Icon = Icons.MsgboxCritical
                Case IconType.Exclamation
                    pictureMsgType.Icon = Icons.MsgboxExclamation
                Case IconType.Info
                    pictureMsgType.Icon = Icons.MsgboxInfo
                Case IconType.Question
                    pictureMsgType.Icon = Icons.MsgboxQuestion
            End Select
            pictureMsgType.Refresh()
        End Set
    End Property

    Friend WriteOnly Property RelativeLocation As RelativeLocationType
        Set(value As RelativeLocationType)
            _relativeLocation = value
        End Set
    End Property

    Friend WriteOnly Property FocusOnClose As FocusOnCloseType
        Set(value As FocusOnCloseType)
            _focusOnClose = value
        End Set
    End Property

    Friend WriteOnly Property QuestionText As String
        Set(value As String)
            rtbMainText.Text = value
        End Set
    End Property

    Friend WriteOnly Property FutureIgnoreText As String
        Set(value As String)
            checkDontShowAgain.Text = value
        End Set
    End Property

    Friend WriteOnly Property ShowFutureIgnorePanel As Boolean
        Set(value As Boolean)
            panelDontShow.Visible = value
        End Set
    End Property

    Friend WriteOnly Property AutoCloseStartAt As Integer
        Set(value As Integer)
            _autoCloseStartAt = value
        End Set
    End Property

    Friend Property EnableAutoClose As Boolean
        Get
            Return timerCloseForm.Enabled
        End Get
        Set(value As Boolean)
            ' Stopping first restarts a running timer from a fresh interval; the panel then
            ' follows the timer's state, and its VisibleChanged handler resizes the form.
            timerCloseForm.Stop()
            timerCloseForm.Enabled = value
            panelAutoClose.Visible = timerCloseForm.Enabled

        End Set
    End Property

    Private Sub FormCustomMsgBox_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Select Case _relativeLocation
            Case RelativeLocationType.CenterToParent
                CenterToParent()
            Case RelativeLocationType.CenterToScreen
                CenterToScreen()
            ' Any other value falls back to centering on the screen.
            Case Else
                CenterToScreen()
        End Select

        ' Seeds the answer kept when the form closes without a button or timer: Ok for the
        ' single-button types, otherwise No, with cmdNo answering the Escape key.
        If _dialogType = DiagType.OkOnly OrElse _dialogType = DiagType.CancelOnly Then
            DialogResult = Result.Ok
        Else
            CancelButton = cmdNo
            DialogResult = Result.No
        End If

        If EnableAutoClose Then
            ' The counter is reset here, so a start value set through AutoCloseStartAt after
            ' construction is the one used.
            _autoCloseCounter = _autoCloseStartAt
            timerCloseForm.Enabled = True
            timerCloseForm.Start()
            UpdateAutoCloseMsg(_autoCloseStartAt)
        End If

    End Sub

    Private Sub cmdYes_Click(sender As Object, e As EventArgs) Handles cmdYes.Click
        If checkDontShowAgain.Checked Then
            DialogResult = Result.YesAndFutureIgnore
        Else
            DialogResult = Result.Yes
        End If
        Close()
    End Sub

    Private Sub cmdNo_Click(sender As Object, e As EventArgs) Handles cmdNo.Click
        If checkDontShowAgain.Checked Then
            DialogResult = Result.NoAndFutureIgnore
        Else
            DialogResult = Result.No
        End If
        Close()
    End Sub

    Private Sub UpdateAutoCloseMsg(timeleft As Integer)
        ' The text is built from _autoCloseCounter as it stands at the time of the call.
        lblAutoCloseMsg.Text = "This window will automatically close in " & _autoCloseCounter & " seconds."
    End Sub

    Private Sub panelAutoClose_VisibleChanged(sender As Object, e As EventArgs) Handles panelAutoClose.VisibleChanged
        ' Example: with the panel 30 high and the client area 150 high, showing the panel from
        ' hidden makes it 180, and hiding it brings it back to 150.
        If panelAutoClose.Visible Then
            If Not _lastPanelCloseVisible Then
                ClientSize = New Size(ClientSize.Width, ClientSize.Height + panelAutoClose.Height)
            End If
        Else
            If _lastPanelCloseVisible Then
                ClientSize = New Size(ClientSize.Width, ClientSize.Height - panelAutoClose.Height)
            End If
        End If
        _lastPanelCloseVisible = panelAutoClose.Visible
    End Sub

    Private Sub timerCloseForm_Elapsed(sender As Object, e As Timers.ElapsedEventArgs) Handles timerCloseForm.Elapsed
        ' Each tick takes one off; with a start of 5 the label reads 4, 3, 2, 1, 0, and the sixth
        ' tick reaches -1 and closes the form.
        _autoCloseCounter -= 1

        If _autoCloseCounter < 0 Then
            If checkDontShowAgain.Checked Then
                DialogResult = Result.AutoCloseAndFutureIgnore
            Else
                DialogResult = Result.AutoClose
            End If

            ' The chosen button gets focus, DoEvents lets it repaint, and a half-second pause
            ' shows which answer the timeout stands for before Close; Default focuses nothing.
            Select Case _focusOnClose
                Case FocusOnCloseType.NoBttn
                    cmdNo.Focus()
                Case FocusOnCloseType.OkBttn
                    cmdOk.Focus()
                Case FocusOnCloseType.YesBttn
                    cmdYes.Focus()
            End Select
            Application.DoEvents()
            Threading.Thread.Sleep(500)

            Close()
        End If

        ' Also runs on the closing tick, writing the count -1 into the label.
        UpdateAutoCloseMsg(_autoCloseCounter)
    End Sub

    ''' <summary>
    ''' Depth-first walk over the child controls of cntrl that stores a focused control in
    ''' _lastFocusOn; it descends before testing each control, and Exit For ends only the current
    ''' level. It always returns Nothing, so the result is read from the field.
    ''' </summary>
    Private Function FocusedControl(cntrl As Control) As Control
        Dim c As Control
        For Each c In cntrl.Controls
            Debug.WriteLine(c.Name & " - " & c.Focused)
            Dim b As Control = FocusedControl(c)
            If c.Focused Then
                _lastFocusOn = c
                Exit For
            End If
        Next
        Return Nothing
    End Function

    Private Sub linklblStopAutoClose_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles linklblStopAutoClose.LinkClicked
        timerCloseForm.Enabled = False
        ' Hiding the panel shrinks the form through its VisibleChanged handler.
        panelAutoClose.Visible = False

        If _lastFocusOn IsNot Nothing Then
            _lastFocusOn.Focus()
        End If

    End Sub

    Private Sub linklblStopAutoClose_MouseDown(sender As Object, e As MouseEventArgs) Handles linklblStopAutoClose.MouseDown
        ' MouseDown fires before the link label takes focus, so the walk still finds the control
        ' that held it.
        FocusedControl(Me)
    End Sub

    Private Sub cmdOk_Click(sender As Object, e As EventArgs) Handles cmdOk.Click
        If checkDontShowAgain.Checked Then
            DialogResult = Result.OkAndFutureIgnore
        Else
            DialogResult = Result.Ok
        End If
        Close()
    End Sub

    Private Sub FormCustomQuestionMsgBox_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        ' Stops the timer so no tick reaches the form after it has closed.
        timerCloseForm.Stop()
    End Sub

    Private Sub panelDontShow_VisibleChanged(sender As Object, e As EventArgs) Handles panelDontShow.VisibleChanged
        If panelDontShow.Visible Then
            If Not _lastPanelIgnoreVisible Then
                ClientSize = New Size(ClientSize.Width, ClientSize.Height + panelDontShow.Height)
            End If
        Else
            If _lastPanelIgnoreVisible Then
                ClientSize = New Size(ClientSize.Width, ClientSize.Height - panelDontShow.Height)
            End If
        End If
        _lastPanelIgnoreVisible = panelDontShow.Visible
    End Sub

    Public Enum FocusOnCloseType
        YesBttn
        NoBttn
        OkBttn
        ''' <summary>
        ''' Default focuses no button before an auto-close.
        ''' </summary>
        [Default]
    End Enum

    ''' <summary>
    ''' The FutureIgnore variants are chosen when checkDontShowAgain is ticked at the moment of the
    ''' answer; AutoClose ones come only from the timer.
    ''' </summary>
    Public Enum Result
        Yes
        No
        YesAndFutureIgnore
        NoAndFutureIgnore
        Ok
        OkAndFutureIgnore
        AutoClose
        AutoCloseAndFutureIgnore
    End Enum

    Public Enum RelativeLocationType
        CenterToScreen
        CenterToParent
    End Enum

    Public Enum DiagType
        Question
        OkOnly
        OkCancel
        CancelOnly
    End Enum

    Public Enum IconType
        Info
        Exclamation
        Critical
        Question
    End Enum

End Class
