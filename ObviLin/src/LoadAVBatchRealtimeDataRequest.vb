Imports ObviLin.Api.Requests

''' <summary>
''' Asks Alpha Vantage for the latest quote of all symbols at once, as CSV: a header line, then one
''' row symbol,price,volume,timestamp per symbol.
''' </summary>
Public Class LoadAVBatchRealtimeDataRequest
    Inherits IxdeliaRequest

    ReadOnly _apiKey As String

    Public Sub New(ByVal manager As Manager, ByVal apiKey As String, ByVal symbols As List(Of String))
        MyBase.New(manager)
        _apiKey = apiKey
        SymbolName = String.Join(",", symbols)
    End Sub

    ''' <summary>
    ''' Example: MSFT and IBM give
    ''' "/query?function=BATCH_STOCK_QUOTES&amp;symbols=MSFT,IBM&amp;datatype=csv&amp;apikey=...".
    ''' </summary>
    Public Overrides Function GetRequestUrl() As String
        Return AlphavantageServer & String.Format("/query?function=BATCH_STOCK_QUOTES&symbols={0}&datatype=csv&apikey={1}", SymbolName, _apiKey)
    End Function

    Public Overrides Sub CreateResponse()
        Response = New LoadAVBatchRealtimeDataResponse(Manager)
    End Sub

End Class
