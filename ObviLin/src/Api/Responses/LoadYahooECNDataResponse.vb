Imports ObviLin.Api.Data

Namespace Api.Responses
    ''' <summary>
    ''' One YahooECNRealTimeData per line of the answer, in the answer's order; the first field of
    ''' a line is its symbol.
    ''' </summary>
    Public Class LoadYahooECNDataResponse
        Inherits IxdeliaWebResponse

        ''' <summary>
        ''' Filled only by Parse, one entry per answer line; MainLoader's ECN round copies it into
        ''' the ArrayList its event carries.
        ''' </summary>
        Private ReadOnly _realTimeData As New List(Of YahooECNRealTimeData)

        Public Sub New(ByVal manager As Manager)
            MyBase.New(manager)
        End Sub

        Public ReadOnly Property RealTimeData() As List(Of YahooECNRealTimeData)
            Get
                Return _realTimeData
            End Get
        End Property

        Public Overrides Sub Parse(ByRef dataStream As IO.StreamReader)
            Try
                While Not dataStream.EndOfStream
                    ' SplitCsvLine returns at least one field, so fields(0) exists for any line; a
                    ' line of fewer than 11 fields still adds an entry, with the quote at its
                    ' defaults.
                    Dim fields As String() = Utils.SplitCsvLine(dataStream.ReadLine())
                    Dim quote As New ECNSQuote()
                    quote.ParseData(fields)
                    Dim data As New YahooECNRealTimeData(fields(0))
                    data.SetQuote(quote)
                    _realTimeData.Add(data)
                End While
            Finally
                ' Closing in Finally frees the stream when a line fails; Execute then logs
                ' DataError.
                dataStream.Close()
            End Try
        End Sub

    End Class
End Namespace
