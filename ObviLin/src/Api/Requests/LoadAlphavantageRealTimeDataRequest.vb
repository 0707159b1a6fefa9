' Builds the URL for an intraday stock time series in CSV form and creates the response object
' that reads it. The symbol, API key and interval are fixed at construction. GetRequestUrl inserts
' all three into the query string, and CreateResponse passes the symbol on to the response.
Imports ObviLin.Api.Data
Imports ObviLin.Api.Responses

Namespace Api.Requests
    Public Class LoadAlphavantageRealTimeDataRequest
        Inherits IxdeliaRequest
        ReadOnly _symbol As String
        ReadOnly _apiKey As String
        ReadOnly _interval As AlphavantageRealTimeData.Intervals

        Sub New(ByRef manager As Manager, apiKey As String, symbol As String, interval As AlphavantageRealTimeData.Intervals)
            MyBase.New(manager)
            _apiKey = apiKey
            _symbol = symbol
            _interval = interval
        End Sub

        Public Overrides Function GetRequestUrl() As String
            Dim sb As New System.Text.StringBuilder()
            ' For symbol XYZ, interval min5 and key K, this appends
            ' /query?function=TIME_SERIES_INTRADAY&symbol=XYZ&interval=5min&datatype=csv&apikey=K
            ' to AlphavantageServer. The values are inserted without URL escaping.
            sb.Append(AlphavantageServer).AppendFormat("/query?function=TIME_SERIES_INTRADAY&symbol={0}&interval={1}&datatype=csv&apikey={2}", _symbol, GetInterval(), _apiKey)
            Return sb.ToString()
        End Function

        Public Overrides Sub CreateResponse()
            Response = New LoadAlphavantageRealTimeDataResponse(Manager, _symbol)
        End Sub


        Private Function GetInterval() As String
            Select Case _interval
                Case AlphavantageRealTimeData.Intervals.min1
                    Return "1min"
                Case AlphavantageRealTimeData.Intervals.min5
                    Return "5min"
                Case AlphavantageRealTimeData.Intervals.min15
                    Return "15min"
                Case AlphavantageRealTimeData.Intervals.min30
                    Return "30min"
                Case AlphavantageRealTimeData.Intervals.min60
                    Return "60min"

                Case Else
                    Return "1min"

            End Select
        End Function

    End Class
End Namespace
