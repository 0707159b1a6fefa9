''' <summary>
''' Skips the header line, then reads each non-empty row with AVBatchQuote.Parse.
''' </summary>
Public Class LoadAVBatchRealtimeDataResponse
    Inherits Api.Responses.IxdeliaWebResponse

    Private ReadOnly _realTimeData As New AVBatchRealTimeData()

    Public Sub New(ByVal manager As Manager)
        MyBase.New(manager)
    End Sub

    Public ReadOnly Property RealTimeData() As AVBatchRealTimeData
        Get
            Return _realTimeData
        End Get
    End Property

    Public Overrides Sub Parse(ByRef dataStream As IO.StreamReader)
        Try
            ' This drops the header row; on an empty answer it returns Nothing and the loop never
            ' runs.
            dataStream.ReadLine()
            While Not dataStream.EndOfStream
                Dim row As String = dataStream.ReadLine()
                ' Blank lines, such as a trailing one, are passed over so that only rows reach
                ' AVBatchQuote.Parse.
                If row.Length = 0 Then Continue While
                Dim quote As New AVBatchQuote()
                quote.Parse(row)
                _realTimeData.Stocks.Add(quote)
            End While
        Finally
            ' Closed in Finally so the stream is freed when a row fails; Execute then logs
            ' DataError.
            dataStream.Close()
        End Try
    End Sub

End Class
