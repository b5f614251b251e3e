' Helpers over SharpZipLib. They extract a zip archive into a directory, rewrite one entry of an
' archive on disk, read a single entry's bytes from a byte array or a file, and gzip-compress a
' byte array. Entry data moves through StreamUtil.writeInToOut or StreamUtil.streamToByteArray.
' Each extracted path is checked by getExtractPath before its file is created.
Imports System.IO
Imports ICSharpCode.SharpZipLib.Zip
Imports System
Imports ICSharpCode.SharpZipLib.GZip

Public Class ZipUtil

   Public Shared Sub extractZipFile(ByVal zipFilename As String, ByVal destinationDirectory As String)

      Dim zipInputStream As ZipInputStream = New ZipInputStream(New FileStream(zipFilename, FileMode.Open, FileAccess.Read, FileShare.Read))
      Dim extractedFileStream As FileStream = Nothing

      Try
         Dim zipEntry As ZipEntry = zipInputStream.GetNextEntry()

         While Not zipEntry Is Nothing
            ' Directory entries produce no file. FileMode.Create overwrites an existing file at
            ' the resolved path.
            If Not zipEntry.IsDirectory Then
               extractedFileStream = New FileStream(getExtractPath(destinationDirectory, zipEntry.Name), FileMode.Create)
               StreamUtil.writeInToOut(zipInputStream, extractedFileStream)
               extractedFileStream.Close()
            End If
            zipEntry = zipInputStream.GetNextEntry()
         End While
      Finally
         ' Covers an exception thrown mid-copy, which would otherwise leave the current output
         ' file open. Closing a stream that is already closed has no effect.
         If extractedFileStream IsNot Nothing Then
            extractedFileStream.Close()
         End If
         zipInputStream.Close()
      End Try

   End Sub

   Private Shared Function getExtractPath(ByVal destinationDirectory As String, ByVal entryName As String) As String

      ' An empty destination means the current directory. Both paths are made absolute so that
      ' parts such as .. are resolved before the comparison.
      Dim baseDirectory As String = Path.GetFullPath(If(destinationDirectory.Length = 0, ".", destinationDirectory))
      Dim basePrefix As String = baseDirectory
      ' The trailing separator stops a sibling with a longer name from passing. With base C:\out,
      ' the path C:\outside\a.txt does not start with C:\out\ and is rejected.
      If Not basePrefix.EndsWith(Path.DirectorySeparatorChar.ToString()) Then
         basePrefix &= Path.DirectorySeparatorChar
      End If

      Dim fullPath As String = Path.GetFullPath(Path.Combine(baseDirectory, entryName))
      ' Entry ..\a.txt under C:\out resolves to C:\a.txt, fails this test and throws. An absolute
      ' entry name replaces the base in Path.Combine, so it passes only if it lies inside the
      ' base. Case is ignored.
      If Not fullPath.StartsWith(basePrefix, StringComparison.OrdinalIgnoreCase) Then
         Throw New IOException("Zip entry is outside the destination directory: " & entryName)
      End If

      Return fullPath

   End Function

   Public Shared Sub replaceZipEntry(ByVal zipFilename As String, ByVal entryName As String, ByVal entryBytes() As Byte)

      ' The new archive is built in memory. The file is overwritten only after its input stream
      ' has been closed, because both use the same path.
      Dim zipInputStream As ZipInputStream = New ZipInputStream(New FileStream(zipFilename, FileMode.Open))
      Dim memoryStream As New MemoryStream
      Dim zipOutputStream As New ZipOutputStream(memoryStream)

      Try
         Dim zipEntry As ZipEntry = zipInputStream.GetNextEntry()
         Dim newZipEntry As ZipEntry
         Dim seedZipEntry As ZipEntry

         While Not zipEntry Is Nothing

            ' Only an exact, case-sensitive name match gets the new bytes. Every other entry is
            ' recreated from its name alone, with its data copied unchanged. If no name matches,
            ' nothing is added.
            If zipEntry.Name.Equals(entryName) Then
               newZipEntry = New ZipEntry(entryName)
               zipOutputStream.PutNextEntry(newZipEntry)
               zipOutputStream.Write(entryBytes, 0, entryBytes.Length)
            Else
               seedZipEntry = New ZipEntry(zipEntry.Name)
               zipOutputStream.PutNextEntry(seedZipEntry)
               StreamUtil.writeInToOut(zipInputStream, zipOutputStream)
            End If
            zipEntry = zipInputStream.GetNextEntry()
         End While

         ' Closing the output stream completes the archive. ToArray still works on the closed
         ' MemoryStream.
         zipOutputStream.Close()
      Finally
         zipInputStream.Close()
      End Try

      Dim outputByteArray As Byte() = memoryStream.ToArray()
      FileUtil.WriteFile(zipFilename, outputByteArray)

   End Sub

   Public Shared Function getZipEntry(ByRef zipBytes As Byte(), ByVal entryName As String) As Byte()

      Dim zipInputStream As ZipInputStream = New ZipInputStream(New MemoryStream(zipBytes))
      Dim zipEntry As ZipEntry = zipInputStream.GetNextEntry()
      Dim keepLooping As Boolean = True
      Dim foundZipEntry As Boolean = False

      While keepLooping
         ' On a match, the stream is left at that entry's data, so streamToByteArray reads just
         ' that entry. Nothing is returned when no name matches.
         If zipEntry Is Nothing Then
            keepLooping = False
         ElseIf zipEntry.Name.Equals(entryName) Then
            keepLooping = False
            foundZipEntry = True
         Else
            zipEntry = zipInputStream.GetNextEntry()
         End If
      End While

      If Not foundZipEntry Then
         Return Nothing
      Else
         Return StreamUtil.streamToByteArray(zipInputStream)
      End If

   End Function

   Public Shared Function getZipEntry(ByVal filename As String, ByVal entryName As String) As Byte()

      Dim zipFile As New ZipFile(filename)
      ' Looks the entry up directly by name instead of scanning, and reads exactly the Size
      ' recorded for it.
      Dim zipEntry As ZipEntry = zipFile.GetEntry(entryName)

      If zipEntry Is Nothing Then
         zipFile.Close()
         Return Nothing
      End If

      Dim inputStream As Stream = zipFile.GetInputStream(zipEntry)
      Dim binaryReader As New BinaryReader(inputStream)
      Dim fileBytes As Byte() = binaryReader.ReadBytes(zipEntry.Size)
      binaryReader.Close()
      inputStream.Close()
      zipFile.Close()
      Return fileBytes

   End Function

   Public Shared Function compress(ByVal bytes As Byte()) As Byte()

      ''Do NOT use the Microsoft gzip code. It will probably work but that ugly code
      ''will mean much harder maintenance.

      Dim output As MemoryStream = New MemoryStream()
      Dim gZipStream As GZipOutputStream = New GZipOutputStream(output)
      Dim input As MemoryStream = New MemoryStream(bytes)

      StreamUtil.writeInToOut(input, gZipStream)

      ' Close completes the gzip output before the buffer is read, so ToArray returns the whole
      ' compressed result.
      gZipStream.Close()

      Return output.ToArray()

   End Function

End Class
