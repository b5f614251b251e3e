Imports System.Text

''' <summary>
''' Utility class for working with initialization files.
''' </summary>
''' <remarks></remarks>
Public Class IniFile
    ''' <summary>
    ''' These are the ANSI entry points, so text outside the system code page does not round-trip.
    ''' A section, key or value that may be Nothing is passed as a plain ANSI string, which Mono can
    ''' marshal as a null pointer.
    ''' </summary>
    Private Declare Function GetPrivateProfileString Lib "KERNEL32.DLL" Alias "GetPrivateProfileStringA" (<MarshalAs(UnmanagedType.LPStr)> ByVal lpAppName As String, _
        <MarshalAs(UnmanagedType.LPStr)> ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As StringBuilder, _
        ByVal nSize As Integer, ByVal lpFileName As String) As Integer

    Private Declare Function WritePrivateProfileString Lib "KERNEL32.DLL" Alias "WritePrivateProfileStringA" (<MarshalAs(UnmanagedType.LPStr)> ByVal lpAppName As String, _
            <MarshalAs(UnmanagedType.LPStr)> ByVal lpKeyName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpString As String, ByVal lpFileName As String) As Boolean

    Private Declare Function GetPrivateProfileSection Lib "kernel32.dll" Alias "GetPrivateProfileSectionA" (ByVal lpAppName As String, ByVal lpReturnedString() As Byte, ByVal nSize As Integer, ByVal lpFileName As String) As Integer

    'Set a whole ini section (See GetINISection)
    Public Function SetINISection(ByVal section As String, ByVal ht As Hashtable) As Hashtable
        Dim item As DictionaryEntry
        For Each item In ht
            With item
                setIniParameter(section, CStr(.Key), CStr(.Value))
            End With
        Next
        Return ht
    End Function

    'Get a whole section of an ini file Eg: 
    'ShellExecute
    '  uses=rundll32.exe
    '  command=
    'Returns a Hashtable 
    Public Function GetINISection(ByVal section As String) As Hashtable
        Dim ht As New Hashtable()
        Dim listPointer As Integer
        ' The bounds are 0 to 32768, so the buffer holds 32769 bytes and 32768 is passed as its
        ' size.
        Dim sList(1024 * 32) As Byte
        Dim nSize As Integer

        ' The result is null-separated "key=value" entries. The count excludes the final
        ' terminating null.
        nSize = GetPrivateProfileSection(section, sList, sList.GetUpperBound(0), fileLoc)

        If nSize > 0 Then
            Dim sb As New StringBuilder()

            ' The bytes are decoded with the system ANSI code page; nulls stay as separators.
            Dim text As String = Encoding.Default.GetString(sList, 0, nSize)

            For listPointer = 0 To (text.Length - 1)
                If Not text(listPointer) = ChrW(0) Then
                    sb.Append(text(listPointer))
                Else
                    'split this key=value pair into separate things, then add to hash table
                    If sb.Length > 0 AndAlso sb.ToString.IndexOf("=") < 0 Then
                        ' An entry without "=" is skipped.
                        sb = New StringBuilder
                    ElseIf sb.Length > 0 Then
                        Dim key As String = sb.ToString.Substring(0, sb.ToString.IndexOf("="))
                        ' The split is at the first "=", so "a=b=c" yields key "a" and value
                        ' "b=c".
                        Dim value As String = sb.ToString.Substring(sb.ToString.IndexOf("=") + 1)

                        ' For a duplicate key the first occurrence is kept.
                        If Not ht.ContainsKey(key) Then ht.Add(key, value)

                        sb = New StringBuilder
                    End If
                End If
            Next
        End If

        Return ht

    End Function


    ''' <summary>
    ''' With no full path, Windows resolves the file name against the Windows directory.
    ''' </summary>
    Private fileLoc As String
    Public Sub New(ByVal filePath As String)
        fileLoc = filePath

    End Sub

    Public Sub New()
        fileLoc = ""

    End Sub

    Public Property filePath() As String
        Get
            Return fileLoc
        End Get
        Set(ByVal value As String)
            fileLoc = value
        End Set
    End Property

    Public Function getIniParameter(ByVal section As String, ByVal parameter As String) As String
        Return getIniParameter(section, parameter, Nothing)
    End Function

    Public Function getIniParameter(ByVal section As String, ByVal parameter As String, ByVal defaultValue As String) As String
        ' Values longer than 255 characters come back truncated.
        Dim sb As StringBuilder = New StringBuilder(256)
        Dim temp As String = ""
        ' The default passed is "", so a missing key and a present but empty value both copy 0
        ' characters and return defaultValue.
        If GetPrivateProfileString(section, parameter, temp, sb, sb.Capacity, fileLoc) <> 0 Then
            Return sb.ToString
        Else
            Return defaultValue
        End If
    End Function

    ''' <summary>
    ''' Per the Win32 API, a Nothing newValue deletes the key and a Nothing parameter deletes the
    ''' whole section.
    ''' </summary>
    Public Function setIniParameter(ByVal section As String, ByVal parameter As String, ByVal newValue As String) As Boolean
        Return WritePrivateProfileString(section, parameter, newValue, fileLoc)
    End Function

End Class
