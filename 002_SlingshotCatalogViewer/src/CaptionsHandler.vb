''' <summary>
''' Handler for caption files. Captions carry no worktype, so the worktype members do nothing.
''' </summary>
Public Class CaptionsHandler
    Inherits VoiceHandler

    Public Sub New()
        MyBase.New(Enumerations2.HandlerType.Captions)
    End Sub

    '# Read the file and extract information that is to be imported into slingshot
    Public Overrides Function ProcessFile(ByVal srcFilePath As String) As SuperVoice
        ' Always returns a new SuperVoice, never Nothing. Callers need no null check here.
        Dim retVal As New SuperVoice
        Return retVal
    End Function

    Public Overrides Sub SetWorktype(ByVal folder As String, ByVal value As String)

    End Sub

    'captions don't have worktype. so only
    'checks for dictation and report worktype.
    Public Overrides Function GetWorktype(ByVal srcFolder As String) As String
        ' Always empty, whatever folder is passed.
        Return ""
    End Function
End Class
