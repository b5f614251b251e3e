''' <summary>
''' The application's settings, kept as sections and keys of one INI file (through IniFile).
''' Until setFilename is called the file is Config.ini in the application's folder under the
''' common application data folder.
''' </summary>
Public Class Config

    Public Enum YesNoOption
        Undefined = 0
        Yes
        No
    End Enum

    Private Shared _settings As New IniFile(System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & AppPathName & "\Config.ini")

    ''' <summary>
    ''' The application's folder below a common folder, starting with a backslash.
    ''' </summary>
    Public Shared ReadOnly Property AppPathName() As String
        Get
            Return "\IxneLia\" & System.Windows.Forms.Application.ProductName.Trim()
        End Get
    End Property

    Public Shared ReadOnly Property AppPathNameForLog() As String
        Get
            Return AppPathName
        End Get
    End Property

    Public Shared Sub setFilename(ByVal filename As String)
        _settings = New IniFile(filename)
    End Sub

    Public Shared Function GetFilename() As String
        Return _settings.filePath
    End Function

    Public Shared Function getSetting(ByVal section As String, ByVal key As String, Optional ByVal defaultValue As String = Nothing) As String
        Return _settings.getIniParameter(section, key, defaultValue)
    End Function

    ''' <summary>
    ''' A Nothing value deletes the key.
    ''' </summary>
    Public Shared Sub SetSetting(ByVal section As String, ByVal key As String, ByVal value As String)
        _settings.setIniParameter(section, key, value)
    End Sub

    Public Shared Function getIntegerSetting(ByVal section As String, ByVal key As String, ByVal defaultValue As Integer) As Integer
        Dim value As Integer
        If Integer.TryParse(getSetting(section, key), value) Then Return value
        Return defaultValue
    End Function

    Public Shared Function getBooleanSetting(ByVal section As String, ByVal key As String, ByVal defaultValue As Boolean) As Boolean
        Dim value As Boolean
        If Boolean.TryParse(getSetting(section, key), value) Then Return value
        Return defaultValue
    End Function

    ''' <summary>
    ''' The stored text is the enum member's name; a missing or unknown name gives the default.
    ''' </summary>
    Public Shared Function getEnumSetting(ByVal section As String, ByVal key As String, ByVal enumType As Type, ByVal defaultValue As Object) As Object
        Dim value As String = getSetting(section, key)
        If value IsNot Nothing AndAlso [Enum].IsDefined(enumType, value) Then Return [Enum].Parse(enumType, value)
        Return defaultValue
    End Function

    Public Shared Function getYesNoSetting(ByVal section As String, ByVal key As String, ByVal defaultValue As YesNoOption) As YesNoOption
        Return CType(getEnumSetting(section, key, GetType(YesNoOption), defaultValue), YesNoOption)
    End Function

    Public Shared Function YesNoOptionToBoolean(ByVal value As YesNoOption) As Boolean
        Return value = YesNoOption.Yes
    End Function

    Public Shared Function BooleanToYesNoOption(ByVal value As Boolean) As YesNoOption
        If value Then Return YesNoOption.Yes
        Return YesNoOption.No
    End Function

End Class
