Option Strict On
Option Explicit On

Namespace ErrorHandling

''' <summary>
''' Logs an exception and then shows either a warning box, for Word communication failures, or the
''' feedback form, for everything else.
''' </summary>
Public Class DisplayError

    ''' <summary>
    ''' hold value for person logged into app (optional; for reporting)
    ''' </summary>''' 
    ''' <remarks>
    ''' Ideally, define the value of LoggedInUser in
    ''' the Main sub of the main module.  All forms in
    ''' the application can pass this data along to ShowError
    ''' if and when there is an error.
    ''' </remarks>
    Public Shared LoggedInUser As String

    Private Class FeedbackFormArgs
        Public appTitle As String
        Public appVersion As String
        Public heading As String
        Public message As String
        Public details As String
        Public showDetails As Boolean
        Public loggedInUser As String
        Public exc As Exception

        Public parentForm As Form

    End Class
    Private Delegate Sub DisplayFeedbackFormDel(ByVal sender As Object, ByVal e As FeedbackFormArgs)

    Private Class MessageBoxArgs


        Public title As String
        Public message As String
        Public parentForm As Form

    End Class
    Private Delegate Sub DisplayMessageBoxDel(ByVal sender As Object, ByVal e As MessageBoxArgs)


    ''' <summary>
    ''' Show a generic feedback form to gather info for the error report
    ''' </summary>
    ''' <param name="appTitle">Title of the app reporting the error</param>
    ''' <param name="appVersion">Version of the app reporting the error</param>
    ''' <param name="heading">Heading for the error form (use empty string for generic message)</param>
    ''' <param name="message">Specific message to show in the error</param>
    ''' <param name="exc">The exception that caused the error</param>
    ''' <param name="parentForm">
    ''' The form that generated the error (typically where the invoking code resides);
    ''' if the error is generated from a background thread, use the main form as the parent
    ''' </param>
    ''' <remarks></remarks>
    Public Shared Sub ShowError(ByVal appTitle As String, ByVal appVersion As String, ByVal heading As String,
                                ByVal message As String, ByVal exc As Exception, ByVal parentForm As Form)

        ' VB string comparison treats Nothing as equal to "", so a Nothing heading also gets the
        ' generic text.
        If heading = "" Then
            heading = "An unexpected error has occurred."
        End If

        'log it
        Dim details As String
        ' The error is logged before any UI is shown, so it is recorded even if the display step
        ' fails. exc is dereferenced here and must not be Nothing.
        details = heading & ":: " & exc.ToString
        Log.logEvent(details)

        'response depends on the type of exception
        Dim exType As System.Type
        ' The type is matched by its full-name string, so this assembly needs no reference to
        ' WordController. The "+" marks a nested class in a .NET type name. The outer exception is
        ' checked first, so a Word exception is recognized even when it wraps another exception.
        If exc.GetType.FullName = "IxneLia.WordController2.WordController2+WordCommunicationException" Then
            exType = exc.GetType
        Else
            'there was an inner exception;
            'determine the type of exception
            If exc.InnerException Is Nothing Then
                exType = exc.GetType
            Else
                ' Only one level is unwrapped. A Word exception nested deeper falls through to the
                ' feedback form.
                exType = exc.InnerException.GetType
            End If
        End If


        'determine what type of exception was thrown (if any)
        If exType.FullName = "IxneLia.WordController2.WordController2+WordCommunicationException" Then
            'the user probably needs to kill the instance of Word
            Dim msg As MessageBoxArgs = New MessageBoxArgs()

            ' Only the message text is shown here. The heading and details reach the log only.
            msg.message = message
            msg.title = "Microsoft Word is Unresponsive"
            msg.parentForm = parentForm

            DisplayMessageBox(Threading.Thread.CurrentThread, msg)

            ' The Word case ends here, so no feedback form is shown for it.
            Return
        Else

            'generic error; display the feedback form
            Dim args As ErrorHandling.DisplayError.FeedbackFormArgs = New ErrorHandling.DisplayError.FeedbackFormArgs()
            args.appTitle = appTitle
            args.appVersion = appVersion
            ' This is read at call time and is Nothing if the application never set it.
            args.loggedInUser = DisplayError.LoggedInUser
            args.heading = heading
            args.message = message
            args.details = details
            args.showDetails = True
            args.exc = exc
            args.parentForm = parentForm

            DisplayFeedbackForm(Threading.Thread.CurrentThread, args)

        End If


    End Sub

    Public Shared Sub ShowSimpleError()
    End Sub

    Public Shared Sub ShowWebError()
    End Sub

    Public Shared Sub ShowWarning()
    End Sub

    '************************************************************************
    'private support methods and delegates
    '************************************************************************

    Private Shared Sub DisplayFeedbackForm(ByVal sender As Object,
                              ByVal e As FeedbackFormArgs)

        ' Invoke is synchronous, so a background caller blocks until the modal form is closed on
        ' the parent's UI thread. parentForm must not be Nothing.
        If e.parentForm.InvokeRequired Then
            Dim d As New DisplayFeedbackFormDel(AddressOf DisplayFeedbackForm)

            e.parentForm.Invoke(d, New Object() {sender, e})
        Else

            'the form will log the error it is logging, and additional information
            Dim form As New FeedbackForm

            ' The owner keeps the dialog above the form that reported the error.
            form.Owner = e.parentForm

            form.Text = e.appTitle & " Error"
            form.AppVersion = e.appVersion
            form.AppName = e.appTitle
            form.LoggedInUser = e.loggedInUser
            form.ErrorHeading = e.heading
            form.ErrorMessage = e.message
            form.ErrorDetails = e.details
            form.ShowDetailsBttn = e.showDetails

            form.ShowDialog()
            form.Dispose()

        End If

    End Sub

    Private Shared Sub DisplayMessageBox(ByVal sender As Object, ByVal e As MessageBoxArgs)

        ' The box is marshalled to the parent's UI thread in the same way as the feedback form.
        If e.parentForm.InvokeRequired Then
            Dim d As New DisplayMessageBoxDel(AddressOf DisplayMessageBox)
            e.parentForm.Invoke(d, New Object() {sender, e})
        Else

            MsgBox(e.message, MsgBoxStyle.Exclamation, e.title)

        End If

    End Sub


End Class
End Namespace
