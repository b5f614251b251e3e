Option Strict On
Option Explicit On

Namespace ErrorHandling

''' <summary>
''' The error report shown by DisplayError: heading, message and, behind the Details button, the
''' details. It logs the report with the application, version and user when it is shown.
''' </summary>
Public Class FeedbackForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These are only read by FeedbackForm_Load for its log line, so they must be set before the
    ''' form is shown.
    ''' </summary>
    Public AppVersion As String
    Public AppName As String
    Public LoggedInUser As String

    Private lblHeading As New Label()
    Private lblMessage As New Label()
    Private txtDetails As New TextBox()
    Private WithEvents cmdDetails As New Button()
    Private WithEvents cmdClose As New Button()

    Public Sub New()
        ClientSize = New Size(420, 260)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        lblHeading.SetBounds(12, 12, 396, 20)
        lblHeading.Font = New Font(Font, FontStyle.Bold)
        lblMessage.SetBounds(12, 36, 396, 48)
        txtDetails.SetBounds(12, 88, 396, 130)
        txtDetails.Multiline = True
        txtDetails.ReadOnly = True
        txtDetails.ScrollBars = ScrollBars.Both
        ' The details stay hidden until the Details button toggles them.
        txtDetails.Visible = False
        cmdDetails.SetBounds(252, 226, 75, 23)
        cmdDetails.Text = "Details"
        ' The button stays hidden unless ShowDetailsBttn is set True, and then the details cannot
        ' be opened at all.
        cmdDetails.Visible = False
        cmdClose.SetBounds(333, 226, 75, 23)
        cmdClose.Text = "Close"
        ' Close is both the accept and cancel button, so Enter and Esc both close the form.
        AcceptButton = cmdClose
        CancelButton = cmdClose
        Controls.AddRange(New Control() {lblHeading, lblMessage, txtDetails, cmdDetails, cmdClose})
    End Sub

    ''' <summary>
    ''' These write-only setters go straight into the controls. Heading and message reach the log
    ''' only if they are set before Load fires.
    ''' </summary>
    Public WriteOnly Property ErrorHeading() As String
        Set(ByVal value As String)
            lblHeading.Text = value
        End Set
    End Property

    Public WriteOnly Property ErrorMessage() As String
        Set(ByVal value As String)
            lblMessage.Text = value
        End Set
    End Property

    Public WriteOnly Property ErrorDetails() As String
        Set(ByVal value As String)
            txtDetails.Text = value
        End Set
    End Property

    Public WriteOnly Property ShowDetailsBttn() As Boolean
        Set(ByVal value As Boolean)
            cmdDetails.Visible = value
        End Set
    End Property

    Private Sub FeedbackForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The line is built from the label texts at load time, so ErrorDetails is not logged.
        Log.logEvent("Error report: " & AppName & " " & AppVersion & ", user " & LoggedInUser & ": " & lblHeading.Text & " " & lblMessage.Text)
    End Sub

    Private Sub cmdDetails_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDetails.Click
        ' The button toggles, so a second click hides the details again.
        txtDetails.Visible = Not txtDetails.Visible
    End Sub

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Close()
    End Sub

End Class
End Namespace
