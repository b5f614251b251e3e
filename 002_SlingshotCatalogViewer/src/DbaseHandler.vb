''' <summary>
''' Handler for the Dbase type. It reads no file data and has no worktype.
''' </summary>
Public Class DbaseHandler
    Inherits VoiceHandler

    Public Sub New()
        MyBase.New(Enumerations2.HandlerType.Dbase)
    End Sub

    Public Overrides Function ProcessFile(ByVal srcFilePath As String) As SuperVoice
        ' Returns Nothing, so callers must check the result before using it.
        Return Nothing
    End Function

    'Subfolder name containing the worktype. srcFolder is the
    'parent folder containing worktype subfolders
    Public Overrides Function GetWorktype(ByVal srcFolder As String) As String
        ' Always empty, whatever folder is passed.
        Return ""
    End Function
    Public Overrides Sub SetWorktype(ByVal folder As String, ByVal value As String)
    End Sub
End Class
