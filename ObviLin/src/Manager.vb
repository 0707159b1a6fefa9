''' <summary>
''' Manager
''' </summary>
Public Class Manager

    ''' <summary>
    ''' The log every request of this manager writes, and the downloader reads.
    ''' </summary>
    Private ReadOnly _log As Log = New Log()

    Public ReadOnly Property Log() As Log
        Get
            Return _log
        End Get
    End Property

End Class
