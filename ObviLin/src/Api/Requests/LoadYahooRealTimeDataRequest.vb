Imports ObviLin.Api.Responses

Namespace Api.Requests
    ''' <summary>
    ''' Asks the quotes CSV for all symbols at once: one line per symbol with the fields that
    ''' RealTimeQuote.ParseData reads, in that order.
    ''' </summary>
    Public Class LoadYahooRealTimeDataRequest
        Inherits IxdeliaRequest

        Public Sub New(ByVal manager As Manager, ByVal symbols As List(Of String))
            MyBase.New(manager)
            SymbolName = String.Join("+", symbols)
        End Sub

        ''' <summary>
        ''' Example: MSFT and IBM give "/d/quotes.csv?s=MSFT+IBM&amp;f=snl1d1t1c1p2ohgvbart8wj1mepx".
        ''' </summary>
        Public Overrides Function GetRequestUrl() As String
            Return YahooServer & "/d/quotes.csv?s=" & SymbolName & "&f=snl1d1t1c1p2ohgvbart8wj1mepx"
        End Function

        Public Overrides Sub CreateResponse()
            Response = New LoadYahooRealTimeDataResponse(Manager, SymbolName)
        End Sub

    End Class
End Namespace
