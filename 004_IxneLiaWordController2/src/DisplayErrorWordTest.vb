Imports System.Windows.Forms
Imports IxneLia.SharedCode2.ErrorHandling
Imports NUnit.Framework

''' <summary>
''' 001's error display answers this part's Word failures with its own message box.
''' </summary>
<TestFixture()> Public Class DisplayErrorWordTest

    ''' <summary>
    ''' The timeout fails the test if the box is never closed and ShowError stays blocked.
    ''' </summary>
    <Test(), Timeout(20000)> Public Sub WordFailureShowsUnresponsiveBox()
        Dim title As String = Nothing
        Dim closer As New Timer With {.Interval = 200}
        AddHandler closer.Tick, Sub()
                                    ' Keeps the title of the first open form and closes it. The
                                    ' owner form passed below is never shown, so only the message
                                    ' box is found.
                                    For Each f As Form In Application.OpenForms
                                        title = f.Text
                                        f.Close()
                                        Exit For
                                    Next
                                End Sub
        closer.Start()
        ' Passing a WordCommunicationException leads ShowError to the Word-specific box.
        DisplayError.ShowError("App", "1.0", "", "Word stopped answering.", New WordController2.WordCommunicationException("no answer"), New Form())
        closer.Dispose()
        Assert.AreEqual("Microsoft Word is Unresponsive", title)
    End Sub

End Class
