Partial Public Class Enumerations2
    ''' <summary>
    ''' Where a voice file is on its way to the server; SuperVoice turns it into the list's status
    ''' text.
    ''' </summary>
    Public Enum VoiceStatus
        NotSet = 0
        Reading
        Processing
        WaitingToSend
        Sending
        Sent
        Duplicate
        ReadError
        TransportError
    End Enum
End Class
