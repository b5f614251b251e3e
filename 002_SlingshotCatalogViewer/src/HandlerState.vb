' Lists the four lifecycle states that VoiceHandler records in its State property.
Partial Public Class Enumerations2
    Public Enum HandlerState
        Started = 0
        Stopped = 1
        Starting = 2
        Stopping = 3
    End Enum
End Class
