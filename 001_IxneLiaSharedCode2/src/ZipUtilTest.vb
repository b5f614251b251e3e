' NUnit tests for ZipUtil. Before each test, SetUp points at the fixture's sample data and creates
' an empty temporary folder. One test extracts the sample archive into that folder. The other
' copies the archive there, replaces one entry, and reads that entry back.
Imports System.IO
Imports NUnit.Framework

<TestFixture()> Public Class ZipUtilTest
    Inherits IxneLiaTest

    Private myTestDirectory As String = Nothing
    Private myTempDirectory As String = Nothing

    <Test()> Public Sub ExtractZipFile()

        Dim file As String = IO.Path.Combine(myTestDirectory, "zipTest.zip")

        ZipUtil.extractZipFile(file, myTempDirectory)

        ' GetFiles counts only the top level, so the archive must yield exactly three files there.
        Assert.AreEqual(3, Directory.GetFiles(myTempDirectory).Length)
    End Sub

    <Test()> Public Sub ReplaceZipEntry()

        Dim sourceFile As String = IO.Path.Combine(myTestDirectory, "zipTest.zip")
        Dim zipLocation As String = IO.Path.Combine(myTempDirectory, "zipTest.zip")

        Dim entry As String = "2.txt"

        ' The test works on a copy so the sample archive stays unchanged.
        File.Copy(sourceFile, zipLocation)

        Dim zipFileContents() As Byte = FileUtil.ReadFile(zipLocation)

        Dim fileContents() As Byte = {51, 51}

        ZipUtil.replaceZipEntry(zipLocation, entry, fileContents)
        Dim zipEntry() As Byte

        Dim newZipFileContents() As Byte = FileUtil.ReadFile(zipLocation)

        zipEntry = ZipUtil.getZipEntry(newZipFileContents, entry)

        Assert.AreEqual(CType(fileContents, Array), CType(zipEntry, Array))

    End Sub

    <SetUp()> Public Sub SetUp()
        myTestDirectory = IO.Path.Combine(TestDataDirectory, "SharedCode2\ZipUtil")

        myTempDirectory = IO.Path.Combine(TemporaryDirectory, "SharedCode2\ZipUtil")
        System.IO.Directory.CreateDirectory(myTempDirectory)
        ' The folder persists between tests, so leftovers would skew the file count and make
        ' File.Copy fail on an existing zipTest.zip.
        IxneLia.SharedCode2.FileUtil.EmptyDirectory(myTempDirectory)
    End Sub
End Class
