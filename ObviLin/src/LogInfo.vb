''' <summary>
''' LogInfo
''' </summary>
Public Class LogInfo

    ''' <summary>
    ''' The three values are set only here and exposed through read-only properties, so a record
    ''' reached through Log's copied lists cannot be changed by whoever reads it.
    ''' </summary>
    Public Sub New(ByRef logDate As DateTime, ByRef tickerName As String, ByRef logEvent As Enums.LogEvent)

        _logDate = logDate
        _tickerName = tickerName
        _logEvent = logEvent

    End Sub


    Private ReadOnly _logDate As DateTime
    Public ReadOnly Property RecordDate() As DateTime
        Get
            Return _logDate
        End Get
    End Property

    Private ReadOnly _tickerName As String
    Public ReadOnly Property TickerName() As String
        Get
            Return _tickerName
        End Get
    End Property

    Private ReadOnly _logEvent As Enums.LogEvent
    Public ReadOnly Property LogEvent() As Enums.LogEvent
        Get
            Return _logEvent
        End Get
    End Property

End Class
