''' <summary>
''' Voice handler of the Delimited type that includes root files; GetWorktype returns Nothing,
''' SetWorktype does nothing, and ProcessFile returns a new SuperVoice for any path.
''' </summary>
Public Class HandlerDelimited
    Inherits VoiceHandler

    Sub New()
        MyBase.New(Enumerations2.HandlerType.Delimited)

        IncludeRootFiles = True
    End Sub

    Public Overrides Function GetWorktype(ByVal folder As String) As String
        Return Nothing
    End Function

    Public Overrides Function ProcessFile(filepath As String) As SuperVoice
        Dim sv As New SuperVoice
        Return sv
    End Function

    Public Overrides Sub SetWorktype(ByVal folder As String, ByVal value As String)

    End Sub

End Class
