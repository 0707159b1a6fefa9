''' <summary>
''' Log
''' </summary>
Public Class Log

    Public Sub New()

    End Sub


    ''' <summary>
    ''' Holds LogInfo records in insertion order; every read and write takes the list's SyncRoot
    ''' lock, so calls from several threads do not interleave.
    ''' </summary>
    Private ReadOnly _logQueue As ArrayList = New ArrayList()

    Friend Sub LogEvent(ByRef logDate As DateTime, ByRef tickerName As String, ByRef logEventStatusCode As Enums.LogEvent)

        SyncLock (_logQueue.SyncRoot)
            _logQueue.Add(New LogInfo(logDate, tickerName, logEventStatusCode))
        End SyncLock

    End Sub
    Friend Sub LogClear()

        SyncLock (_logQueue.SyncRoot)
            _logQueue.Clear()
        End SyncLock

    End Sub
    ''' <summary>
    ''' Copies the list under the lock, so logging done later does not change the returned array.
    ''' </summary>
    Public Function GetLogQueueArray() As Object()

        Dim arr As Object()

        SyncLock (_logQueue.SyncRoot)
            Dim clonedQueue As ArrayList = CType(_logQueue.Clone(), ArrayList)
            arr = clonedQueue.ToArray()
        End SyncLock

        Return arr

    End Function

    Public Function GetLogQueue() As ArrayList

        Dim clonedQueue As ArrayList

        SyncLock (_logQueue.SyncRoot)
            clonedQueue = CType(_logQueue.Clone(), ArrayList)
        End SyncLock

        Return clonedQueue

    End Function

    ''' <summary>
    ''' Returns the first record in logging order whose ticker and event both match, or Nothing;
    ''' leaving the loop through Return still releases the lock.
    ''' </summary>
    Public Function GetRecordByTickerNameAndErrorCode(ByRef ticker As String, ByRef statusCode As Enums.LogEvent) As LogInfo

        SyncLock (_logQueue.SyncRoot)
        For Each l As LogInfo In _logQueue

            If (l.TickerName = ticker) And (l.LogEvent = statusCode) Then Return l
        Next
        End SyncLock


        Return Nothing

    End Function

End Class
