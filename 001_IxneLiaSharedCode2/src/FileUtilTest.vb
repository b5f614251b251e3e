Imports System.IO
Imports NUnit.Framework

''' <summary>
''' Tests the functions in the FileUtil class.
''' </summary>
<TestFixture()> _
Public Class FileUtilTest

    ''' <summary>
    ''' Every path below is built from this folder, and setUp creates it and deletes the files
    ''' directly inside it before each test, so files left by earlier tests do not carry over.
    ''' </summary>
    Dim tempDir As String = "d:\temp\Tests\FileUtil\".ToCharArray
    ''' <summary>
    ''' Eleven bytes, 0 to 10, are written to testFilename in setUp, so the file-size check expects
    ''' 11 and ReadFile must return exactly these values.
    ''' </summary>
    Dim testArray() As Byte = {0, 1, 2, 3, 4, 5, 6, 7, 8, 9, 10}
    Dim bigTestArray() As Byte
    ''' <summary>
    ''' testFilename gets its eleven-byte content from setUp and bigTestFilename gets its large
    ''' content there too; teardown deletes both after each test.
    ''' </summary>
    Dim testFilename As String = (tempDir & "TestFile").ToCharArray
    Dim bigTestFilename As String = (tempDir & "TestFile-big").ToCharArray

    ''' <summary>
    ''' Fill value for the ReplaceByte tests, and each of them checks that the replaced range now
    ''' holds only this value.
    ''' </summary>
    Dim replacedValue As Byte = 100
    ''' <summary>
    ''' Shared between the ReplaceByte tests; each one sets it before calling ReplaceByte, so its
    ''' value from a previous test never matters.
    ''' </summary>
    Dim indexToReplace As Int16

    <Test()> Public Sub GenerateTempFilename()
        ' With a folder, an empty middle part and "rcf", the generated name must point to a file
        ' that does not exist yet.
        Dim filename As String = FileUtil.GenerateTempFilename(tempDir, "", "rcf")
        Assert.IsFalse(File.Exists(filename))
    End Sub

    <Test()> Public Sub GenerateTempDirectory()
        Dim path As String = IO.Path.Combine(tempDir, "generateTempDirectory")
        ' The returned path, not the one passed in, is checked and deleted.
        path = FileUtil.GenerateTempDirectory(path)
        Assert.IsTrue(Directory.Exists(path))
        Directory.Delete(path)
    End Sub

    <Test()> Public Sub MakeTestFile()
        Dim filename As String = tempDir & "testMakeTestFile"
        ' The size is given in megabytes, so 50 must produce 50 * 1024 * 1024 = 52,428,800 bytes.
        FileUtil.MakeTestFile(filename, 50)
        Assert.IsTrue(File.Exists(filename))
        Assert.AreEqual(50 * 1024 * 1024, FileUtil.FileSize(filename))
    End Sub

    ''' <summary>
    ''' Shows that emptying a directory deletes only the files directly in it and leaves subfolders
    ''' and the files inside them in place.
    ''' </summary>
    <Test()> Public Sub EmtpyDirectory()
        FileUtil.EmtpyDirectory(tempDir)
        Assert.AreEqual(0, Directory.GetFiles(tempDir).Length)

        FileUtil.WriteFile(testFilename, testArray)
        Assert.AreEqual(1, Directory.GetFiles(tempDir).Length)
        FileUtil.EmtpyDirectory(tempDir)

        Assert.AreEqual(0, Directory.GetFiles(tempDir).Length)

        Dim tdir As String = tempDir & "testdir"
        Dim testdirTestFile As String = tempDir & "testdir\testfile"
        Directory.CreateDirectory(tempDir & "testdir")
        ' An empty subfolder must survive the call.
        FileUtil.EmtpyDirectory(tempDir)
        Assert.IsTrue(Directory.Exists(tempDir & "testdir"))

        Directory.CreateDirectory(tdir)
        FileUtil.WriteFile(testdirTestFile, testArray)
        ' A subfolder that holds a file must also survive with its file, so the deletion does not
        ' go into subfolders.
        FileUtil.EmtpyDirectory(tempDir)

        Assert.IsTrue(Directory.Exists(tdir))
        Assert.IsTrue(File.Exists(testdirTestFile))

        'teardown for this test
        File.Delete(testdirTestFile)
        Directory.Delete(tdir)
    End Sub

    ''' <summary>
    ''' Repeats the previous test through the overload that takes a search pattern; "*.*" has to
    ''' give the same non-recursive result.
    ''' </summary>
    <Test()> Public Sub EmtpyDirectory_withSearchPattern()
        FileUtil.EmtpyDirectory(tempDir)
        Assert.AreEqual(0, Directory.GetFiles(tempDir).Length)

        FileUtil.WriteFile(testFilename, testArray)
        Assert.AreEqual(1, Directory.GetFiles(tempDir).Length)
        FileUtil.EmptyDirectory(tempDir, "*.*")

        Assert.AreEqual(0, Directory.GetFiles(tempDir).Length)

        Dim tdir As String = tempDir & "testdir"
        Dim testdirTestFile As String = tempDir & "testdir\testfile"
        Directory.CreateDirectory(tempDir & "testdir")
        FileUtil.EmptyDirectory(tempDir, "*.*")
        Assert.IsTrue(Directory.Exists(tempDir & "testdir"))

        Directory.CreateDirectory(tdir)
        FileUtil.WriteFile(testdirTestFile, testArray)
        FileUtil.EmptyDirectory(tempDir, "*.*")

        Assert.IsTrue(Directory.Exists(tdir))
        Assert.IsTrue(File.Exists(testdirTestFile))

        'teardown for this test
        File.Delete(testdirTestFile)
        Directory.Delete(tdir)
    End Sub

    ''' <summary>
    ''' Passes only if an IOException escapes, either from copying onto a ".copy" file or from
    ''' hashing while the copy is held open.
    ''' </summary>
    <Test(), ExpectedException(GetType(IOException))> Public Sub GetFileHash_FileReadOnly()
        Dim filename As String = testFilename & ".copy"
        File.Copy(testFilename, filename)

        Dim fileStream As FileStream = Nothing
        Try
            ' The copy stays open with read access and FileShare.Read while both hash functions
            ' run on it.
            fileStream = New FileStream(filename, FileMode.Open, FileAccess.Read, FileShare.Read)
            ' The expected values are the 32-digit and 40-digit hex digests of the eleven-byte
            ' file written in setUp, in upper case.
            Assert.AreEqual(FileUtil.GetFileHashMD5(filename), "5B86FA8AD8F4357EA417214182177BE8")
            Assert.AreEqual(FileUtil.GetFileHash(filename), "2C7E7C384F7829694282B1E3A6216DEF8082D055")
        Finally
            fileStream.Close()
        End Try
    End Sub

    <Test()> Public Sub testGetFileHash()

        Assert.AreEqual(FileUtil.GetFileHashMD5(testFilename), "5B86FA8AD8F4357EA417214182177BE8")
        Assert.AreEqual(FileUtil.GetFileHash(testFilename), "2C7E7C384F7829694282B1E3A6216DEF8082D055")
    End Sub


    ''' <summary>
    ''' Checks numBytesReplaced bytes starting at startIndex. For example, startIndex 6 and count 2
    ''' check bytes 6 and 7.
    ''' </summary>
    Private Sub assertBytesEquals(ByVal replacedBytes() As Byte, ByVal startIndex As Int16, ByVal numBytesReplaced As Int16)
        Dim i As Int16
        For i = 0 To CShort(numBytesReplaced - 1)
            ' Both sides are converted to Integer so the values are compared as numbers of the
            ' same type.
            Assert.AreEqual(CInt(replacedValue), CInt(replacedBytes(startIndex + i)))
        Next
    End Sub

    <Test()> Public Sub ReplaceByte_Beginning()
        indexToReplace = 0
        ' Replaces two bytes starting at offset 0 of the large file, so bytes 0 and 1 must read
        ' back as 100.
        FileUtil.ReplaceByte(bigTestFilename, indexToReplace, replacedValue, 2)
        Dim replacedBytes() As Byte = FileUtil.ReadFile(bigTestFilename)
        assertBytesEquals(replacedBytes, indexToReplace, 2)
    End Sub
    <Test()> Public Sub ReplaceByte_Middle()
        ' The offset comes from the eleven-byte testArray, not from the large file: 11 / 2 = 5.5,
        ' and CShort rounds half to even, giving 6.
        indexToReplace = CShort(testArray.Length / 2)
        FileUtil.ReplaceByte(bigTestFilename, indexToReplace, replacedValue, 2)
        Dim replacedBytes() As Byte = FileUtil.ReadFile(bigTestFilename)
        assertBytesEquals(replacedBytes, indexToReplace, 2)
    End Sub
    <Test()> Public Sub ReplaceByte_End()
        ' 11 - 1 = 10, so bytes 10 and 11 of the large file are replaced, well inside its length.
        indexToReplace = CShort(testArray.Length - 1)
        FileUtil.ReplaceByte(bigTestFilename, indexToReplace, replacedValue, 2)
        Dim replacedBytes() As Byte = FileUtil.ReadFile(bigTestFilename)
        assertBytesEquals(replacedBytes, indexToReplace, 2)
    End Sub

    <Test()> Public Sub ReadFile()
        Dim actualBytes() As Byte = FileUtil.ReadFile(testFilename)
        ' A byte-by-byte comparison, because comparing the arrays directly with = would not check
        ' their contents.
        Assert.IsTrue(areArraysTheSame(actualBytes, testArray))
    End Sub

    <Test(), ExpectedException(GetType(IO.FileNotFoundException))> Public Sub ReadFile_FileNotFound()
        FileUtil.ReadFile(testFilename + "does not exist")
    End Sub


    <Test()> Public Sub WriteFile()
        System.IO.File.Delete(testFilename)
        Assert.IsFalse(File.Exists(testFilename))
        FileUtil.WriteFile(testFilename, testArray)

        ' The length from FileInfo, 11 here, sets how many bytes the BinaryReader reads back,
        ' independent of FileUtil.ReadFile.
        Dim size As Int16 = CShort(New FileInfo(testFilename).Length)

        Dim fstream As New FileStream(testFilename, FileMode.Open)
        Dim reader As New BinaryReader(fstream)
        Dim actualBytes() As Byte = reader.ReadBytes(size)
        fstream.Close()

        Assert.IsTrue(areArraysTheSame(actualBytes, testArray))

        ' Setting byte 0 to 255 makes the file differ from testArray, whose first byte is 0, so
        ' the rewrite below is shown to restore it.
        FileUtil.ReplaceByte(testFilename, 0, 255, 1)
        actualBytes = FileUtil.ReadFile(testFilename)
        Assert.IsFalse(areArraysTheSame(actualBytes, testArray))

        'Test overwriting a newfile; turns out File.create handles this.
        FileUtil.WriteFile(testFilename, testArray)
        actualBytes = FileUtil.ReadFile(testFilename)
        Assert.IsTrue(areArraysTheSame(actualBytes, testArray))
        File.Delete(testFilename)
    End Sub

    <Test()> Public Sub FileSize()
        ' Expects 11, the length of testArray that setUp wrote.
        Assert.AreEqual(FileUtil.FileSize(testFilename), testArray.Length)
    End Sub

    <Test(), ExpectedException(GetType(IO.FileNotFoundException))> Public Sub FileSize_FileNotFound()
        FileUtil.FileSize(testFilename + "does not exist ")
    End Sub

    ''' <summary>
    ''' Any exception inside the Try, including a failed assertion, is turned into the same failure
    ''' message by the Catch.
    ''' </summary>
    <Test()> Public Sub IsLocked()
        Dim fileStream As FileStream = Nothing
        Try
            Assert.IsFalse(FileUtil.IsLocked(testFilename))
            ' Opening in Append mode with FileShare.None keeps other handles out, which IsLocked
            ' must detect until the stream is closed.
            fileStream = File.Open(testFilename, FileMode.Append, FileAccess.Write, FileShare.None)
            Assert.IsTrue(FileUtil.IsLocked(testFilename))
        Catch ex As Exception
            Assert.Fail("Cannot determine is file is locked: " + testFilename)
        Finally
            If fileStream IsNot Nothing Then fileStream.Close()
            ' This runs in Finally after the stream is closed, so the file must read as unlocked
            ' again.
            Assert.IsFalse(FileUtil.IsLocked(testFilename))
        End Try
    End Sub


    ''' <summary>
    ''' A missing file must raise FileNotFoundException rather than return False.
    ''' </summary>
    <Test(), ExpectedException(GetType(IO.FileNotFoundException))> Public Sub IsLocked_FileNotFound()
        FileUtil.IsLocked(testFilename + "does not exist ")
    End Sub

    <Test()> Public Sub FileExists()
        Assert.IsTrue(FileUtil.FileExists(testFilename))
        ' A directory path is not counted as a file. Empty and Nothing give False instead of
        ' throwing.
        Assert.IsFalse(FileUtil.FileExists(tempDir))
        Assert.IsFalse(FileUtil.FileExists(""))
        Assert.IsFalse(FileUtil.FileExists(Nothing))
    End Sub

    <Test()> Public Sub FolderExists()
        ' The reverse check: an existing file path is not a folder, and empty or Nothing input
        ' gives False.
        Assert.IsFalse(FileUtil.FolderExists(testFilename))
        Assert.IsFalse(FileUtil.FolderExists(tempDir + "does not exist"))
        Assert.IsTrue(FileUtil.FolderExists(tempDir))
        Assert.IsFalse(FileUtil.FolderExists(""))
        Assert.IsFalse(FileUtil.FolderExists(Nothing))
    End Sub


    <Test()> Public Sub RemoveExtension()
        ' Nothing and "" both give "", and only the final extension is removed, with the rest of
        ' the path kept.
        Assert.AreEqual(FileUtil.RemoveExtension(Nothing), "")
        Assert.AreEqual(FileUtil.RemoveExtension(""), "")
        Assert.AreEqual(FileUtil.RemoveExtension("filename.txt"), "filename")
        Assert.AreEqual(FileUtil.RemoveExtension("d:\filename.txt"), "d:\filename")
        Assert.AreEqual(FileUtil.RemoveExtension("d:\program files\filename.txt"), "d:\program files\filename")
    End Sub

    <Test()> Public Sub GetExtension()
        Assert.AreEqual(FileUtil.GetExtension(Nothing), "")
        Assert.AreEqual(FileUtil.GetExtension(""), "")
        Assert.AreEqual(FileUtil.GetExtension("filename.txt"), ".txt")
        ' A name ending in a dot gives "." instead of "", so the dot is part of the returned
        ' extension.
        Assert.AreEqual(FileUtil.GetExtension("filename."), ".")
        Assert.AreEqual(FileUtil.GetExtension("d:\filename.txt"), ".txt")
        Assert.AreEqual(FileUtil.GetExtension("d:\program files\filename.txt"), ".txt")
    End Sub

    ''' <summary>
    ''' Tests the FileUtil.GetFileName function.
    ''' </summary>
    <Test()> Public Sub GetFileName()
        ' Only the last path segment is returned, and Nothing gives "" instead of throwing.
        Assert.AreEqual(FileUtil.GetFileName(Nothing), "")
        Assert.AreEqual(FileUtil.GetFileName(""), "")
        Assert.AreEqual(FileUtil.GetFileName("filename.txt"), "filename.txt")
        Assert.AreEqual(FileUtil.GetFileName("d:\filename.txt"), "filename.txt")
        Assert.AreEqual(FileUtil.GetFileName("d:\program files\filename.txt"), "filename.txt")
    End Sub

    ''' <summary>
    ''' Tests the GetFilePath function.
    ''' </summary>
    <Test()> Public Sub GetFilePath()
        Assert.AreEqual(FileUtil.GetFilePath(Nothing), "")
        Assert.AreEqual(FileUtil.GetFilePath(""), "")
        Assert.AreEqual(FileUtil.GetFilePath("filename.txt"), "")
        ' The returned folder has no trailing backslash, so "d:\filename.txt" gives "d:", and a
        ' path starting with a backslash gives "".
        Assert.AreEqual(FileUtil.GetFilePath("d:\filename.txt"), "d:")
        Assert.AreEqual(FileUtil.GetFilePath("d:\program files\filename.txt"), "d:\program files")
        Assert.AreEqual(FileUtil.GetFilePath("\filename.txt"), "")
    End Sub

    <Test()> Public Sub GetParentFolder()
        ' Compared in upper case so a difference in letter case does not fail the test. A file
        ' directly under a drive gives "d:\", while a nested file gives only the name of its
        ' folder.
        Assert.AreEqual("d:\".ToUpper(), FileUtil.GetParentFolder("d:\filename.txt").ToUpper())
        Assert.AreEqual("program files".ToUpper(), FileUtil.GetParentFolder("d:\program files\filename.txt").ToUpper())
        Assert.AreEqual("d:\".ToUpper(), FileUtil.GetParentFolder("\filename.txt").ToUpper())
    End Sub

    <Test()> _
    Public Sub testTrimFolderPath()

    End Sub

    '''<summary>
    '''See if the lengths are equal.  If not bad.
    '''Next also see if the bytes in the arrays are all the same.
    '''</summary>
    Private Function areArraysTheSame(ByVal bytes1() As Byte, ByVal bytes2() As Byte) As Boolean
        ' The function name works as the result variable. It starts as True and is set to False on
        ' a length mismatch or on any differing byte.
        areArraysTheSame = True
        If bytes1.Length <> bytes2.Length Then
            areArraysTheSame = False
            Exit Function
        End If
        ' The loop goes on after a mismatch, but the result stays False once set.
        For i As Int32 = 0 To bytes1.Length - 1
            If bytes1(i) <> bytes2(i) Then
                areArraysTheSame = False
            End If
        Next
    End Function

    <SetUp()> Public Sub setUp()
        Directory.CreateDirectory(tempDir)

        ' Must run after CreateDirectory so the folder exists. It deletes the files directly in
        ' the folder, including ones a failed test left behind, before fresh copies are written.
        FileUtil.EmtpyDirectory(tempDir)
        Assert.AreEqual(0, Directory.GetFiles(tempDir).Length)

        ' File.Delete does nothing when the file is missing, so these calls do not fail on the
        ' first run.
        File.Delete(testFilename)

        File.Delete(bigTestFilename)
        ' An upper bound of 1024000 gives 1,024,001 elements. The values repeat 0 to 254 because i
        ' Mod 255 wraps, for example i = 255 gives 0.
        Dim bigTestArray(1024000) As Byte
        For i As Int32 = 0 To bigTestArray.Length - 1
            bigTestArray(i) = CByte(i Mod 255)
        Next

        Assert.IsFalse(File.Exists(testFilename))
        Assert.IsFalse(File.Exists(bigTestFilename))
        ' Both files are written only after the asserts confirm they are gone, so every test
        ' starts from freshly written content.
        FileUtil.WriteFile(testFilename, testArray)
        Assert.IsTrue(File.Exists(testFilename))
        FileUtil.WriteFile(bigTestFilename, bigTestArray)
        Assert.IsTrue(File.Exists(bigTestFilename))
    End Sub
    <TearDown()> Public Sub teardown()

        ' Removes both files so later tests and setUp start without them.
        File.Delete(testFilename)

        File.Delete(bigTestFilename)
    End Sub

End Class
