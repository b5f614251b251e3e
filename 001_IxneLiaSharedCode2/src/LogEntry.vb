''' <summary>
''' Collects one log message and times it. The constructor records the target LogFile and the start
''' time, and Append adds text. Flush appends any final text, measures the time elapsed since
''' construction and logs the message with that duration in brackets, at Verbose unless LogLevel was
''' changed. Example: Flush 1.5 s after construction logs "text [00:00:01.5000000]".
''' </summary>
Public Class LogEntry
    Dim _text As String
    Dim _startTime As DateTime
    Dim _endTime As DateTime
    Dim _timeSpan As TimeSpan
    Dim _logLevel As LogFile.LogLevel = LogFile.LogLevel.Verbose

    Dim _logObject As LogFile

    Public Property Text() As String
        Get
            Return _text
        End Get
        Set(ByVal value As String)
            _text = value
        End Set
    End Property

    Public Property LogLevel() As LogFile.LogLevel
        Get
            Return _logLevel
        End Get
        Set(ByVal value As LogFile.LogLevel)
            _logLevel = value
        End Set
    End Property

    Sub New(ByRef logObject As LogFile, Optional ByVal text As String = "")
        _logObject = logObject
        _text = text

        _startTime = Now
    End Sub

    Public Sub Append(ByVal text As String)
        _text &= text
    End Sub

    Public Sub Flush(Optional ByVal text As String = "")
        _endTime = Now
        _timeSpan = _endTime.Subtract(_startTime)
        _text &= text

        _logObject.logEvent(_text + " [" + _timeSpan.Duration().ToString + "]", _logLevel)
    End Sub
End Class
