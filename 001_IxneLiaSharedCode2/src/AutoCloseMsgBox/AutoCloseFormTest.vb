Imports NUnit.Framework

Namespace AutoCloseMsgBox

<TestFixture()> Public Class AutoCloseFormTest
    Inherits TempFolderTest

    ''' <summary>
    ''' Started at 1, the box shows 1 and then 0 seconds left, closes itself and reports
    ''' AutoClose, with the FutureIgnore variant when "do not ask again" is ticked.
    ''' </summary>
    <Test()> Public Sub CountsDownAndClosesItself()
        Dim box As New Form()
        box.DialogType = DialogType.Question
        box.IconType = IconType.Question
        box.QuestionText = "Update now?"
        box.AutoCloseStartAt = 1
        box.checkDontShowAgain.Checked = True
        Dim shown As New List(Of String)
        AddHandler box.lblAutoCloseMsg.TextChanged, Sub() shown.Add(box.lblAutoCloseMsg.Text)
        ' Nothing to drive: only the safety net that closes the box after 20 seconds.
        EveryTick(Sub(forms)
                  End Sub)

        box.ShowDialog()
        Assert.AreEqual(Result.AutoCloseAndFutureIgnore, box.Result)
        Assert.AreEqual("This window will automatically close in 1 seconds.", shown(0))
        Assert.AreEqual("This window will automatically close in 0 seconds.", shown(1))
    End Sub

End Class

End Namespace
