Imports NUnit.Framework

''' <summary>
''' FileUtil's file jobs in the temp folder.
''' </summary>
<TestFixture()> Public Class FileUtilTempFolderTest
    Inherits TempFolderTest

    ''' <summary>
    ''' GenerateTempFilename only builds a name: the file does not exist until WriteFile creates it
    ''' with three bytes.
    ''' </summary>
    <Test()> Public Sub TempNamesHashesAndSizes()
        Dim file As String = FileUtil.GenerateTempFilename(TempDir, "report", "txt")
        ' The name is the given folder plus the prefix, then something, then the extension.
        StringAssert.StartsWith(IO.Path.Combine(TempDir, "report"), file)
        StringAssert.EndsWith(".txt", file)
        Assert.IsFalse(IO.File.Exists(file))
        Assert.IsTrue(IO.Directory.Exists(FileUtil.GenerateTempDirectory(TempDir)))

        FileUtil.WriteFile(file, System.Text.Encoding.ASCII.GetBytes("abc"))
        ' These are the standard SHA-1 and MD5 digests of "abc", written as uppercase hex with no
        ' separators.
        Assert.AreEqual("A9993E364706816ABA3E25717850C26C9CD0D89D", FileUtil.GetFileHash(file))
        Assert.AreEqual("900150983CD24FB0D6963F7D28E17F72", FileUtil.GetFileHashMD5(file))
        Assert.AreEqual(3, FileUtil.FileSize(file))
        ' A missing file gives size 0 rather than an exception.
        Assert.AreEqual(0, FileUtil.GetFileSize(file & ".missing"))
        ' 2048 bytes shown as "2 KB" means the unit is 1024 bytes.
        Assert.AreEqual("2 KB", FileUtil.FormatFileSize(2048))
    End Sub

    ''' <summary>
    ''' EmptyDirectory deletes the folder's own files, all or those matching a pattern, and leaves
    ''' its subfolders alone.
    ''' </summary>
    <Test()> Public Sub EmptyingAFolder()
        Dim subFile As String = IO.Path.Combine(IO.Directory.CreateDirectory(IO.Path.Combine(TempDir, "sub")).FullName, "c.txt")
        For Each file As String In New String() {IO.Path.Combine(TempDir, "a.txt"), IO.Path.Combine(TempDir, "b.log"), subFile}
            IO.File.WriteAllText(file, "x")
        Next

        ' The pattern removes a.txt only. b.log stays, and sub\c.txt is untouched because only the
        ' folder's own files are matched.
        FileUtil.EmptyDirectory(TempDir, "*.txt")
        Assert.AreEqual(New String() {IO.Path.Combine(TempDir, "b.log")}, IO.Directory.GetFiles(TempDir))
        ' With no pattern every remaining top-level file goes, but the subfolder's file survives.
        FileUtil.EmptyDirectory(TempDir)
        Assert.AreEqual(0, IO.Directory.GetFiles(TempDir).Length)
        Assert.IsTrue(IO.File.Exists(subFile))
    End Sub

End Class
