Imports ObviLin.Api.Responses

Namespace Api.Requests
    ''' <summary>
    ''' Asks for the summary page of one symbol, which LoadYahooSnapShotDataResponse reads.
    ''' </summary>
    Public Class LoadYahooSnapShotDataRequest
        Inherits IxdeliaRequest

        Public Sub New(ByVal manager As Manager, ByVal symbol As String)
            MyBase.New(manager)
            SymbolName = symbol
        End Sub

        ''' <summary>
        ''' Example: MSFT gives "/q?s=MSFT".
        ''' </summary>
        Public Overrides Function GetRequestUrl() As String
            Return YahooFinanceServer & "/q?s=" & SymbolName
        End Function

        Public Overrides Sub CreateResponse()
            Response = New LoadYahooSnapShotDataResponse(Manager, SymbolName)
        End Sub

    End Class
End Namespace
