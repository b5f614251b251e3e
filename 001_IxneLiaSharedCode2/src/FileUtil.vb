Imports System.IO
Imports System.Net
Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' WHen implementing a series of methods on files, save all edits to each file at once,
''' so that you aren't opening the file multiple times.  This causes delays and sometimes failures.
''' Unless deemed impossible
''' </summary>
''' <remarks></remarks>
Public Class FileUtil

    Public Shared getFilesInFolderLock As New Object()


    ''' <summary>
    ''' Generates a directory that starts with the current time.  Useful for creating temp directories
    ''' Name should be unique.
    ''' </summary>
    Public Shared Function GenerateTempDirectory(path As String) As String
        path = IO.Path.Combine(path, DateTime.Now.Ticks & "")
        Directory.CreateDirectory(path)
        Return path
    End Function


    ''' <summary>
    ''' Helper method generates a temp filename using the current time. Attemps 10 times and sleeps in between attempts
    ''' so a different timestamp is used
    ''' </summary>
    ''' <param name="prefix">The value to put at the start of the returned file name</param>
    ''' <param name="extension">The extension for the file. given "zip", returns a file ending in .zip</param>
    Public Shared Function GenerateTempFilename(path As String, prefix As String, extension As String) As String
        Dim filename As String = Nothing
        Dim count As Int16

        Do While filename Is Nothing And count < 10
            Dim candidate As String = IO.Path.Combine(path, prefix & DateTime.Now.Ticks & "." & extension)
            If Not File.Exists(candidate) Then
                filename = candidate
            Else
                count += 1
                Threading.Thread.Sleep(100)
            End If
        Loop

        If filename Is Nothing Then
            Throw New Exception("Could not calculate a unique filename for " & path)
        End If

        Return filename
    End Function

    ''' <summary>
    ''' Makes a file of the given number of megabytes filled with a pattern of increasing bytes.
    ''' </summary>
    Public Shared Sub MakeTestFile(ByVal filename As String, ByVal megabytes As Int16)
        Dim bytes(megabytes * 1024 * 1024 - 1) As Byte

        For i As Int32 = 0 To bytes.Length - 1
            bytes(i) = CByte(i Mod 255)
        Next

        WriteFile(filename, bytes)
    End Sub

    Public Shared Sub EmtpyDirectory(ByVal directoryName As String)
        EmptyDirectory(directoryName)
    End Sub
    ''' <summary>
    ''' Removed all files from the the directory specified
    ''' </summary>
    Public Shared Sub EmptyDirectory(ByVal directoryName As String)
        If Not Directory.Exists(directoryName) Then
            Throw New Exception("Directory does not exist: " & directoryName)
        End If

        Dim files As String() = Directory.GetFiles(directoryName)

        For Each filePath As String In files
            File.Delete(filePath)
        Next
    End Sub

    ''' <summary>
    ''' Removes the files matching the search pattern from the directory specified
    ''' </summary>
    ''' <param name="directoryName"></param>
    ''' <param name="searchPattern"> WildCards are accepted</param>
    ''' <remarks></remarks>
    Public Shared Sub EmptyDirectory(ByVal directoryName As String, ByVal searchPattern As String)
        If Not Directory.Exists(directoryName) Then
            Throw New Exception("Directory does not exist: " & directoryName)
        End If

        Dim files As String() = Directory.GetFiles(directoryName, searchPattern)

        For Each filePath As String In files
            File.Delete(filePath)
        Next
    End Sub

    'Convert the byte array to a hex formmated string
    Private Shared Function ByteArrayToString(ByVal arrInput() As Byte) As String
        Dim i As Integer
        Dim sOutput As New StringBuilder(arrInput.Length)
        For i = 0 To arrInput.Length - 1
            sOutput.Append(arrInput(i).ToString("X2"))
        Next

        Return sOutput.ToString()
    End Function

    Public Shared Function GetFileHash(ByVal filename As String) As String
        Return GetFileHash(filename, New SHA1CryptoServiceProvider())
    End Function
    Public Shared Function GetFileHashMD5(ByVal filename As String) As String
        Return GetFileHash(filename, New MD5CryptoServiceProvider())
    End Function

    Private Shared Function GetFileHash(ByVal filename As String, algorithm As HashAlgorithm) As String
        Dim hashArray() As Byte
        Dim fs As FileStream = Nothing

        Try
            fs = New FileStream(filename, FileMode.Open, FileAccess.Read, FileShare.Read)
            hashArray = algorithm.ComputeHash(fs)
        Finally
            Try
                fs.Close()
            Catch ex As Exception
                ' Do nothing
            End Try
        End Try

        ' Convert the byte array back to a string, then return the string.
        Return ByteArrayToString(hashArray)
    End Function

    ''' <summary>
    ''' Replaces a number of bytes in the given file, starting at the given index, with the given value.
    ''' Nothing is changed if the range goes past the end of the file.
    ''' </summary>
    ''' <param name="filename">The path to the file</param>
    ''' <param name="index">The index of the first byte to replace</param>
    ''' <param name="newValue">The number you want to insert at that location</param>
    ''' <param name="numBytesToReplace">The number of bytes to replace</param>
    Public Shared Sub ReplaceByte(filename As String, index As Int16, newValue As Int16, numBytesToReplace As Int16)
        Dim bytes() As Byte = ReadFile(filename)
        If CShort(index + numBytesToReplace) > bytes.Length Then
            Return
        End If

        For i As Int16 = 0 To numBytesToReplace - 1
            bytes(index + i) = CByte(newValue)
        Next

        WriteFile(filename, bytes)
    End Sub

    ''' <summary>
    ''' Loads a file into a byte array.
    ''' </summary>
    ''' <param name="filename">The name of the file to read.</param>
    ''' <returns>A byte array of the file that was just read.</returns>
    ''' <remarks></remarks>
    Public Shared Function ReadFile(ByVal filename As String) As Byte()
        Dim filestream As FileStream = File.OpenRead(filename)
        Dim binaryReader As BinaryReader = New BinaryReader(filestream)
        Dim bytes() As Byte = binaryReader.ReadBytes(CInt(filestream.Length))

        binaryReader.Close()
        filestream.Close()
        Return bytes
    End Function

    ''' <summary>
    ''' Writes the given bytes to the each file.  All existing data is
    ''' overwritten.
    ''' </summary>
    ''' <param name="filename">The destination file to which to write the data.</param>
    ''' <param name="bytes">Bytes to write.</param>
    ''' <remarks>An existing file is overwritten.</remarks>
    Public Shared Sub WriteFile(ByRef filename As String, ByRef bytes() As Byte)
        If File.Exists(filename) Then
            File.SetAttributes(filename, FileAttributes.Archive)
        End If

        Dim fileStream As FileStream = File.Create(filename)
        Dim binaryWriter As BinaryWriter = New BinaryWriter(fileStream)
        binaryWriter.Write(bytes)
        binaryWriter.Close()
    End Sub

    ''' <summary>
    ''' Returns the size in bytes for the specific file.
    ''' </summary>
    ''' <param name="Name"></param>
    ''' <remarks>Returns a file not found exception if the file does not exist.</remarks>
    Public Shared Function FileSize(ByVal Name As String) As Int32
        Dim file As FileInfo = New FileInfo(Name)
        Return CInt(file.Length)
    End Function

    ''' <summary>
    ''' Return true if the file is locked.  Files that are locked cannot be modified.  Throws FileNotFoundException
    ''' if the file does not exist
    ''' </summary>
    ''' <param name="filepath">The path to an existing file.</param>
    ''' <remarks></remarks>
    Public Shared Function IsLocked(ByVal filepath As String) As Boolean
        If Not FileExists(filepath) Then
            Throw New FileNotFoundException("Cannot call isLocked when a file does not exist: " & filepath)
        End If

        Try
            Dim fileStream As FileStream = File.Open(filepath, FileMode.Append, FileAccess.Write, FileShare.None)
            fileStream.Close()
            Return False
        Catch fnfEx As FileNotFoundException
            Throw New FileNotFoundException("Unable to check whether file " & filepath & " is locked because it does not exist.", fnfEx)
        Catch ex As Exception
            Return True
        End Try
    End Function

    ''' <summary>
    ''' Returns true if a file exists.
    ''' </summary>
    ''' <param name="FileFullPath"></param>
    ''' <remarks>Returns false if the specified path represents a directory. 
    ''' No exception is thrown when a file does Not exist.</remarks>
    Public Shared Function FileExists(ByVal FileFullPath As String) As Boolean
        If FileFullPath = "" Then
            Return False
        End If

        Return File.Exists(FileFullPath)
    End Function

    ''' <summary>
    ''' Returns true if a folder exists.
    ''' </summary>
    ''' <param name="FolderPath"></param>
    ''' <remarks>A lot of times when we're dealing with files, we want to check is a folder exists
    ''' before deleting it.  </remarks>
    Public Shared Function FolderExists(ByVal FolderPath As String) As Boolean
        If FolderPath = "" Then
            Return False
        End If

        Return Directory.Exists(FolderPath)
    End Function

    ''' <summary>
    ''' Returns the filename without the extension.  Returns "" if the filename is "".
    ''' </summary>
    ''' <param name="fileName">The filename to modify.  If you call 
    ''' this with a path but without a file name, what is returned will not make sense.</param>
    ''' <returns>A string containing the name of the file.</returns>
    ''' <remarks></remarks>
    Public Shared Function RemoveExtension(ByVal fileName As String) As String
        If fileName = "" Then
            Return ""
        End If

        If fileName.LastIndexOf(".") < 0 Then
            Return fileName
        End If

        Return fileName.Substring(0, fileName.LastIndexOf("."))
    End Function

    ''' <summary>
    ''' Returns the file extension for the specified filepath.
    ''' Given c:\temp\foo.doc, will return ".doc".
    ''' Given c:\temp\foo returns "" (empty string).
    ''' Given empty string, returns empty string.
    ''' Given nothing, returns empty string.
    ''' </summary>
    ''' <param name="filepath"></param>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Public Shared Function GetExtension(ByVal filepath As String) As String
        If filepath = Nothing Then
            Return ""
        End If

        Dim dotIndex As Integer = filepath.LastIndexOf(".")
        If dotIndex < 0 OrElse dotIndex < filepath.LastIndexOfAny(New Char() {"\"c, "/"c}) Then
            Return ""
        End If

        Return filepath.Substring(dotIndex)
    End Function


    '''<summary>Takes a filename and replaces all forward slashes with backslashes so that it's a valid Windows
    ''' filename.
    ''' </summary>
    Public Shared Function ScrubFileName(ByVal documentFileName As String) As String
        Dim value As String = documentFileName
        value = value.Replace("//", "\")
        If value.StartsWith("\\") Then
            value = "\" & value.Substring(1).Replace("\\", "\")
        Else
            value = value.Replace("\\", "\")
        End If
        value = value.Replace("/", "\")

        Return value
    End Function

    ''' <summary>
    ''' Gets the file name from a full filename path.  Given c:\windows\file.txt, returns 
    ''' file.txt.
    ''' </summary>
    ''' <param name="pathFileName">The path and filename.</param>
    ''' <returns>Just the filename.</returns>
    ''' <remarks></remarks>
    Public Shared Function GetFileName(ByVal PathFileName As String) As String
        If PathFileName = "" Then
            Return ""
        End If

        Dim LastSlash As Integer = PathFileName.LastIndexOfAny(New Char() {"\"c, "/"c})
        If LastSlash > 0 Then
            Return PathFileName.Substring(LastSlash + 1)
        Else : Return PathFileName
        End If
    End Function

    ''' <summary>
    ''' Gets the path for the given pathFileName.  
    ''' Given c:\windows\file.txt returns c:\windows.
    ''' </summary>
    ''' <param name="PathFileName">The path and filename.</param>
    ''' <returns>Just the path.</returns>
    ''' <remarks>Just the path.</remarks>
    Public Shared Function GetFilePath(ByVal PathFileName As String) As String
        If PathFileName = "" Then
            Return ""
        End If

        PathFileName = ScrubFileName(PathFileName)

        Dim LastSlash As Integer = PathFileName.LastIndexOf("\")
        If LastSlash > 0 Then
            Return PathFileName.Substring(0, LastSlash)
        End If

        Return ""
    End Function

    Public Shared Function GetParentFolder(ByVal filepath As String) As String
        Try
            Dim fileInfo As New FileInfo(filepath)
            Return fileInfo.Directory.Name
        Catch ex As FileNotFoundException
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Used to display folder paths in the UI.  This will trim folder path to be below the 
    ''' maxlengeth.  Trimming follows these conditions.
    ''' 1.  Don't trim the path if the formatted folderpath is less than maxlength
    ''' 2.  If the last folder in the path can fit in the maxlength, show ..\<lastfolderInPath>
    ''' 3.  Otherwise show ..\ and the partial last folder name that can fit in the remaining space.
    ''' </summary>
    Public Shared Function TrimFolderPath(ByVal folderpath As String, maxlength As Integer) As String
        If folderpath.Length <= maxlength Then
            Return folderpath
        Else
            If folderpath.EndsWith("\") Then
                folderpath = folderpath.Substring(0, folderpath.Length - 1)
            End If

            Dim lastFolderInPath As String = folderpath.Substring(folderpath.LastIndexOf("\") + 1)
            Debug.WriteLine("lastFolderInPath = " & lastFolderInPath)

            If lastFolderInPath.Length <= maxlength Then
                Return "...\" & lastFolderInPath
            Else
                Return "..." & folderpath.Substring(folderpath.Length - maxlength)
            End If
        End If
    End Function

    '''<summary>
    ''' Returns the size of a file in bytes.  Returns 0 if the name is ""
    ''' </summary>
    ''' <remarks>Remember this is a 32bit int.</remarks>
    Public Shared Function GetFileSize(ByVal Name As String) As Int32
        If Name = "" Then
            Return 0
        End If

        Try
            Dim file As FileInfo = New FileInfo(Name)
            Return CInt(file.Length)
        Catch ex As FileNotFoundException
            Return 0
        End Try
    End Function

    '''<summary>
    ''' Returns the creation date of the supplied file.
    '''
    ''' Returns the current time if the file is not found.
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function GetFileDate(ByVal Name As String) As Date
        Try
            Dim file As FileInfo = New FileInfo(Name)
            If Not file.Exists Then
                Return Now
            End If
            Return file.CreationTime
        Catch ex As FileNotFoundException
            Return Now
        End Try
    End Function

    '''<summary>
    ''' Recursively returns all files within the given folder and its subfolders.  It aggregates the
    ''' ignorefilepaths into a single list and ignores files in the ignore file paths
    ''' Only returns files with unique full paths; no duplicates are allowed!
    ''' </summary>
    Public Shared Function GetFilesInFolder(ByVal folder As String, ByVal ignoreFilePaths As Hashtable, ByVal includeRootFiles As Boolean) As ArrayList
        SyncLock getFilesInFolderLock
            Dim files As ArrayList = New ArrayList
            If Not Directory.Exists(folder) Then
                Return files
            End If
            Dim subfolders As String() = Directory.GetDirectories(folder, "*", SearchOption.AllDirectories)
            For Each subfolder As String In subfolders
                Dim myfiles As String() = Directory.GetFiles(subfolder)
                For Each fil As String In myfiles
                    If ignoreFilePaths Is Nothing Then
                        files.Add(fil)
                    Else
                        If Not ignoreFilePaths.Contains(fil) Then
                            files.Add(fil)
                            ignoreFilePaths.Add(fil, Nothing)
                        End If
                    End If
                Next
            Next

            If includeRootFiles Then
                Dim myfiles2 As String() = Directory.GetFiles(folder)
                For Each fil2 As String In myfiles2
                    If ignoreFilePaths Is Nothing Then
                        files.Add(fil2)
                    Else
                        If Not ignoreFilePaths.Contains(fil2) Then
                            files.Add(fil2)
                            ignoreFilePaths.Add(fil2, Nothing)
                        End If
                    End If
                Next
            End If

            Return files
        End SyncLock
    End Function

    ''' <summary>
    ''' Returns a nicely formatted file size.  Rounds to the nearest KB, then outputs the file size in KB.
    ''' </summary>
    Public Shared Function FormatFileSize(ByVal size As Integer) As String
        If size < 1024 Then
            Return "1 KB"
        End If

        size = CInt(size / 1024)

        Return Format(size, "#,##0") & " KB"
    End Function

    ''' <summary>
    ''' Downloads a file from a web server and returns its bytes.
    ''' Throws an exception if the server does not mark the file as valid.
    ''' </summary>
    ''' <param name="filename">The full path of the file to retrieve.</param>
    ''' <returns>The bytes of the file.</returns>
    Public Shared Function GetFileFromWeb(ByVal filename As String, Optional ByVal timeout As Int32 = 30000) As Byte()
        Dim uriAddress As Uri = New Uri(filename)

        Dim request As WebRequest = WebRequest.Create(uriAddress)
        request.Timeout = timeout

        Dim webProxy As WebProxy = Nothing
        webProxy = ProxyUtil.GetReplacementProxy()

        If webProxy Is Nothing Then

        Else
            request.Proxy = webProxy
        End If

        Using response As WebResponse = request.GetResponse
            Using stream As Stream = response.GetResponseStream

                If response.Headers.Get("valid") Is Nothing Then
                    Throw New Exception("Unable to retrieve file: " & filename)
                End If

                Return StreamUtil.streamToByteArray(stream)
            End Using
        End Using
    End Function

    '' added this function to set the access control for dowlnoading the and extracting files. 12/13/2012
    ''  needed to set the access control since the folder is getting inserted with access denied.
    Public Overloads Shared Sub setAccessControlToFolderorFile(ByVal filePath As String)
        If (Not String.IsNullOrEmpty(filePath) AndAlso Directory.Exists(filePath)) Then
            Dim dSecurity As System.Security.AccessControl.DirectorySecurity = Directory.GetAccessControl(filePath)
            Log.logEvent("Setting Modify access control for the machine's users to folder" & filePath)
            Dim usersGroup As System.Security.Principal.SecurityIdentifier = New System.Security.Principal.SecurityIdentifier(System.Security.Principal.WellKnownSidType.BuiltinUsersSid, Nothing)

            ' Create Access Rule And adding Modify
            Dim ars As System.Security.AccessControl.FileSystemAccessRule = New System.Security.AccessControl.FileSystemAccessRule(
                      usersGroup,
                      System.Security.AccessControl.FileSystemRights.Modify,
                      System.Security.AccessControl.InheritanceFlags.ContainerInherit Or System.Security.AccessControl.InheritanceFlags.ObjectInherit,
                      System.Security.AccessControl.PropagationFlags.None,
                      System.Security.AccessControl.AccessControlType.Allow)

            ' Adding ACE
            dSecurity.AddAccessRule(ars)

            'Setting Access Control 
            Dim dInfo As IO.DirectoryInfo = New IO.DirectoryInfo(filePath)
            dInfo.SetAccessControl(dSecurity)
        End If
    End Sub


End Class
