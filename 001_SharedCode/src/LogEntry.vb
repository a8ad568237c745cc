''' <summary>
''' Builds one timed log message. Construction records the start time, and Append adds text. Flush
''' adds any final text, then passes the whole text to the owning LogFile at this entry's level,
''' which is Verbose unless changed; the elapsed time since construction follows in square brackets.
''' Each Flush measures from the same start and resends everything appended so far.
''' </summary>
Public Class LogEntry
    Private _text As String
    Private _startTime As DateTime
    Private _endTime As DateTime
    Private _timeSpan As TimeSpan
    Private _logLevel As LogFile.LogLevel = LogFile.LogLevel.Verbose
    Private _logObject As LogFile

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

    Public Sub New(ByRef logObject As LogFile, Optional ByVal text As String = "")
        _logObject = logObject
        _text = text
        _startTime = Now()
    End Sub

    Public Sub Append(ByVal text As String)
        _text = _text & text
    End Sub

    Public Sub Flush(Optional ByVal text As String = "")
        _endTime = Now()
        _timeSpan = _endTime.Subtract(_startTime)
        _text = _text & text
        _logObject.logEvent(_text & "[" & _timeSpan.Duration.ToString() & "]", _logLevel)
    End Sub


End Class
