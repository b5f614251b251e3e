Imports ICSharpCode.SharpZipLib.GZip
Imports ICSharpCode.SharpZipLib.Zip
Imports NUnit.Framework

''' <summary>
''' ZipUtil on a zip the test makes itself in the temp folder.
''' </summary>
<TestFixture()> Public Class ZipUtilOwnZipTest
    Inherits TempFolderTest

    ''' <summary>
    ''' Each entry holds its own name as text.
    ''' </summary>
    Private Function MakeZip(ByVal ParamArray names() As String) As String
        Dim zipFile As String = IO.Path.Combine(TempDir, "test.zip")
        ' Disposing the ZipOutputStream finishes the archive and closes the file before the tests
        ' read it.
        Using output As New ZipOutputStream(IO.File.Create(zipFile))
            For Each name As String In names
                output.PutNextEntry(New ZipEntry(name))
                ' Passing name.Length as the byte count holds because ASCII is one byte per
                ' character.
                output.Write(System.Text.Encoding.ASCII.GetBytes(name), 0, name.Length)
            Next
        End Using
        Return zipFile
    End Function

    <Test()> Public Sub ExtractReplaceAndRead()
        Dim zipFile As String = MakeZip("1.txt", "2.txt", "3.txt")
        Dim outDir As String = IO.Directory.CreateDirectory(IO.Path.Combine(TempDir, "out")).FullName

        ' Extraction goes into an existing folder; the three entries give three files there.
        ZipUtil.extractZipFile(zipFile, outDir)
        Assert.AreEqual(3, IO.Directory.GetFiles(outDir).Length)
        Assert.AreEqual("3.txt", IO.File.ReadAllText(IO.Path.Combine(outDir, "3.txt")))

        ' The bytes 51, 51 are the ASCII text "33", replacing the entry's "2.txt".
        ZipUtil.replaceZipEntry(zipFile, "2.txt", New Byte() {51, 51})
        Assert.AreEqual(New Byte() {51, 51}, ZipUtil.getZipEntry(zipFile, "2.txt"))
        ' This overload reads the entry from the zip's bytes in memory rather than from a path.
        Assert.AreEqual(System.Text.Encoding.ASCII.GetBytes("1.txt"), ZipUtil.getZipEntry(FileUtil.ReadFile(zipFile), "1.txt"))
        ' An entry that is not in the zip gives Nothing rather than an exception.
        Assert.IsNull(ZipUtil.getZipEntry(FileUtil.ReadFile(zipFile), "4.txt"))
    End Sub

    ''' <summary>
    ''' A folder entry is passed over; the folder itself must already stand in the destination.
    ''' </summary>
    <Test()> Public Sub ExtractPassesOverFolderEntries()
        Dim zipFile As String = IO.Path.Combine(TempDir, "folders.zip")
        Using output As New ZipOutputStream(IO.File.Create(zipFile))
            ' The trailing slash makes this a folder entry with no data.
            output.PutNextEntry(New ZipEntry("sub/"))
            output.PutNextEntry(New ZipEntry("sub/1.txt"))
            output.Write(New Byte() {49}, 0, 1)
        End Using
        ' This creates out\sub and then takes its parent, so the destination "out" already
        ' contains the sub folder the file entry needs.
        Dim outDir As String = IO.Directory.CreateDirectory(IO.Path.Combine(TempDir, "out", "sub")).Parent.FullName

        ZipUtil.extractZipFile(zipFile, outDir)
        Assert.AreEqual("1", IO.File.ReadAllText(IO.Path.Combine(outDir, "sub", "1.txt")))
    End Sub

    <Test(), ExpectedException(GetType(IO.IOException))> Public Sub ExtractRefusesEntryOutsideTheFolder()
        ' "../outside.txt" would land above the "out" folder, so extraction must throw IOException
        ' instead of writing there.
        ZipUtil.extractZipFile(MakeZip("../outside.txt"), IO.Directory.CreateDirectory(IO.Path.Combine(TempDir, "out")).FullName)
    End Sub

    <Test()> Public Sub GzipCompress()
        Dim data() As Byte = System.Text.Encoding.ASCII.GetBytes(New String("a"c, 1000))
        Dim packed() As Byte = ZipUtil.compress(data)
        ' A thousand identical bytes must shrink to under 100.
        Assert.Less(packed.Length, 100)

        Dim unpacked As New IO.MemoryStream()
        ' SharpZipLib's own gzip reader unpacks the result, showing that compress writes gzip
        ' format and round-trips the data exactly.
        Using input As New GZipInputStream(New IO.MemoryStream(packed))
            input.CopyTo(unpacked)
        End Using
        Assert.AreEqual(data, unpacked.ToArray())
    End Sub

End Class
