Imports ObviLin.Api.Responses

Namespace Api.Requests
    ''' <summary>
    ''' Asks the quotes CSV for the order book (best bid and ask with sizes) of all symbols at once:
    ''' one line per symbol with the fields that ECNSQuote.ParseData reads, in that order.
    ''' </summary>
    Public Class LoadYahooECNDataRequest
        Inherits IxdeliaRequest

        Public Sub New(ByVal manager As Manager, ByVal symbols As List(Of String))
            MyBase.New(manager)
            SymbolName = String.Join("+", symbols)
        End Sub

        ''' <summary>
        ''' Example: MSFT and IBM give "/d/quotes.csv?s=MSFT+IBM&amp;f=snl1c1p2d1t1b3b6b2a5".
        ''' </summary>
        Public Overrides Function GetRequestUrl() As String
            Return YahooServer & "/d/quotes.csv?s=" & SymbolName & "&f=snl1c1p2d1t1b3b6b2a5"
        End Function

        Public Overrides Sub CreateResponse()
            Response = New LoadYahooECNDataResponse(Manager)
        End Sub

    End Class
End Namespace
