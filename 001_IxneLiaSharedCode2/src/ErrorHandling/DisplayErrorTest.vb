Imports NUnit.Framework

Namespace ErrorHandling

''' <summary>
''' The Word branch (a WordCommunicationException of 004 shows "Microsoft Word is Unresponsive")
''' needs 004's exception, so 004's tests cover it.
''' </summary>
<TestFixture()> Public Class DisplayErrorTest
    Inherits TempFolderTest

    ''' <summary>
    ''' Any other error is logged and then shown in the feedback form.
    ''' </summary>
    <Test()> Public Sub ShowErrorLogsAndShowsFeedbackForm()
        Dim shown As System.Windows.Forms.Form = Nothing
        EveryTick(Sub(forms)
                      For Each f As System.Windows.Forms.Form In forms
                          If TypeOf f Is FeedbackForm Then
                              shown = f
                              f.Close()
                          End If
                      Next
                  End Sub)

        DisplayError.ShowError("Sample", "1.0", "Saving failed", "Could not save.", New IO.IOException("disk full"), New System.Windows.Forms.Form())
        Assert.IsNotNull(shown)
        Assert.AreEqual("Sample Error", shown.Text)
        StringAssert.Contains("Saving failed:: System.IO.IOException: disk full", IO.File.ReadAllText(LogPath))
    End Sub

End Class

End Namespace
