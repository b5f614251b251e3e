' Reads, writes and deletes named values under HKEY_LOCAL_MACHINE or HKEY_CURRENT_USER, chosen by
' AccessType, with LocalMachine as the default. Each method opens the key, acts on it and closes
' it in a Finally block. Writes create a missing key first. Reads and deletes treat a missing key
' as a soft failure and return the default or False.
Imports Microsoft.Win32

Public Class RegistryUtil
    Public Enum AccessType
        CurrentUser
        LocalMachine
    End Enum

    Public Shared Sub SetValue(ByVal key As String, ByVal name As String, ByVal value As String, Optional ByVal location As AccessType = AccessType.LocalMachine)
        SetObjectValue(key, name, value, location)
    End Sub

    Public Shared Sub SetValue(ByVal key As String, ByVal name As String, ByVal value As Integer, Optional ByVal location As AccessType = AccessType.LocalMachine)
        ' Integers take the same path but are stored as numeric DWORD values rather than text.
        SetObjectValue(key, name, value, location)
    End Sub

    Public Shared Function DeleteValue(ByVal key As String, ByVal name As String, ByVal location As AccessType) As Boolean
        Dim regKey As RegistryKey = Nothing
        Select Case location
            Case AccessType.LocalMachine
                regKey = Registry.LocalMachine.OpenSubKey(key, True)
            Case AccessType.CurrentUser
                regKey = Registry.CurrentUser.OpenSubKey(key, True)
        End Select

        ' A missing key reports False. A missing value under an existing key makes
        ' RegistryKey.DeleteValue throw instead.
        If regKey Is Nothing Then Return False

        Try
            regKey.DeleteValue(name)
        Finally
            regKey.Close()
        End Try
        Return True
    End Function

    Private Shared Sub SetObjectValue(ByVal key As String, ByVal name As String, ByVal value As Object, ByVal location As AccessType)
        Dim regKey As RegistryKey = Nothing
        Select Case location
            Case AccessType.LocalMachine
                regKey = Registry.LocalMachine.OpenSubKey(key, True)
            Case AccessType.CurrentUser
                regKey = Registry.CurrentUser.OpenSubKey(key, True)
        End Select
        If regKey Is Nothing Then
            Select Case location
                Case AccessType.LocalMachine
                    ' CreateSubKey builds every missing level of the path. Its handle is closed,
                    ' and the key is then reopened writable the same way as above.
                    Registry.LocalMachine.CreateSubKey(key).Close()
                    regKey = Registry.LocalMachine.OpenSubKey(key, True)
                Case AccessType.CurrentUser
                    Registry.CurrentUser.CreateSubKey(key).Close()
                    regKey = Registry.CurrentUser.OpenSubKey(key, True)
            End Select
        End If

        Try
            ' Only a boxed Integer is stored as a DWORD. Every other type, Long and Boolean
            ' included, is stored as its ToString text.
            If value.GetType() Is GetType(Integer) Then
                Dim myInt As Integer = Convert.ToInt32(value)
                regKey.SetValue(name, myInt)
            Else
                regKey.SetValue(name, value.ToString())
            End If
        Finally
            regKey.Close()
        End Try
    End Sub

    Public Shared Function GetValue(ByVal key As String, ByVal name As String) As String
        Return GetValue(key, name, Nothing, AccessType.LocalMachine)
    End Function

    Public Shared Function GetValue(ByVal key As String, ByVal name As String, ByVal defaultValue As String, ByVal type As AccessType) As String
        Dim regKey As RegistryKey = Nothing
        Select Case type
            Case AccessType.LocalMachine
                regKey = Registry.LocalMachine.OpenSubKey(key, False)
            Case AccessType.CurrentUser
                regKey = Registry.CurrentUser.OpenSubKey(key, True)
        End Select

        If regKey Is Nothing Then Return TextUtil.NothingToBlank(defaultValue)

        Try
            ' The Object from the registry is converted implicitly, so a stored DWORD 5 comes back
            ' as "5".
            Dim retValue As String = regKey.GetValue(name)
            If retValue Is Nothing Then Return TextUtil.NothingToBlank(defaultValue)
            ' An existing but empty value returns defaultValue as given. A missing key or value
            ' instead returns it through TextUtil.NothingToBlank.
            If retValue.Length < 1 Then Return defaultValue

            Return retValue
        Finally
            regKey.Close()
        End Try
    End Function
End Class
