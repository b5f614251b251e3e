Imports NUnit.Framework

<TestFixture()> Public Class FormSimpleMsgTest
    Inherits TempFolderTest

    ''' <summary>
    ''' Shown over an owner, the titled message box opens centred on it.
    ''' </summary>
    <Test()> Public Sub ShownCentredOnOwner()
        ' Manual placement puts the owner exactly at 100,100 with size 600x400, so its centre is
        ' (400, 300).
        Dim owner As New Form With {.StartPosition = FormStartPosition.Manual, .Bounds = New Rectangle(100, 100, 600, 400)}
        owner.Show()
        Dim box As New FormSimpleMsg With {.Title = "Please wait", .Message = "Saving the catalog..."}
        Dim title As String = Nothing
        Dim centre As Point
        EveryTick(Sub(forms)
                      ' Ticks can come before the dialog is up, so nothing is recorded until it is
                      ' visible.
                      If Not box.Visible Then Return
                      title = box.Text
                      centre = New Point(box.Left + box.Width \ 2, box.Top + box.Height \ 2)
                      box.Close()
                  End Sub)

        box.ShowDialog(owner)
        owner.Close()
        Assert.AreEqual("Please wait", title)
        ' The tolerance of 1 allows for integer halving of odd widths and heights.
        Assert.AreEqual(400, centre.X, 1)
        Assert.AreEqual(300, centre.Y, 1)
    End Sub

End Class
