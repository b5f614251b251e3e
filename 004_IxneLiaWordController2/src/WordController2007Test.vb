' Reruns the inherited Word controller tests with the version string "12.0", and adds tests for
' reopening files and downgrading documents. Each test uses the inherited controller wc on a file
' in myTempDir. It creates, saves and closes that file before checking its state. Downgrade tests
' call SharedCode2.WordUtil.IsWord2007 on the closed file, so they check the saved format on disk.
Imports NUnit.Framework

<TestFixture()> Public Class WordController2007Test
    Inherits WordController2003Test

    Protected Overrides Function GetWordApplicationVersion() As String
        Return "12.0"
    End Function

    <Test()> Public Sub OpenCall()
        Dim normalDocTemp As String = myTempDir & "1.doc"

        wc.newDocument(testRoot & "WordControllerTest-2.doc", normalDocTemp)
        wc.closeDocument(normalDocTemp)
        Assert.IsFalse(wc.documentOpen(normalDocTemp))

        ' Closing first makes this a real reopen of a saved file, not a check on a document still
        ' held open.
        wc.openDocument(normalDocTemp)
        Assert.IsTrue(wc.documentOpen(normalDocTemp))

        wc.closeDocument(normalDocTemp)
        Assert.IsFalse(wc.documentOpen(normalDocTemp))
    End Sub

    <Test()> Public Sub DowngradeDocument_IsOpen()
        Dim myDoc As String = myTempDir & "1.doc"
        wc.newDocument("", myDoc)
        wc.saveDocument(myDoc)
        wc.closeDocument(myDoc)

        Assert.IsTrue(SharedCode2.WordUtil.IsWord2007(myDoc), "Should be Word2007 before we downgrade it")
        wc.openDocument(myDoc)
        ' Downgrading keeps the open state: this open document stays open, and the closed one in
        ' the next test stays closed.
        wc.downgradeDocument(myDoc)
        Assert.IsTrue(wc.documentOpen(myDoc), "Should be open after we downgrade it")
        wc.closeDocument(myDoc)
        Assert.IsFalse(SharedCode2.WordUtil.IsWord2007(myDoc), "Should NOT be Word2007 after we downgrade it")
    End Sub

    <Test()> Public Sub DowngradeDocument_IsClosed()
        Dim myDoc As String = myTempDir & "1.doc"
        wc.newDocument("", myDoc)
        wc.saveDocument(myDoc)
        wc.closeDocument(myDoc)

        Assert.IsTrue(SharedCode2.WordUtil.IsWord2007(myDoc), "Should be Word2007 before we downgrade it")
        Assert.IsFalse(wc.documentOpen(myDoc), "Should NOT be open before we downgrade it")
        wc.downgradeDocument(myDoc)
        Assert.IsFalse(wc.documentOpen(myDoc), "Should NOT be open after we downgrade it")
        Assert.IsFalse(SharedCode2.WordUtil.IsWord2007(myDoc), "Should NOT be Word2007 after we downgrade it")
    End Sub
End Class
