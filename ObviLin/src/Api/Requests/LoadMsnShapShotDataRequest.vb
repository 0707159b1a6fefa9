Imports ObviLin.Api.Responses

Namespace Api.Requests
    ''' <summary>
    ''' Asks MSN for the quote table of all symbols at once, one row of 16 cells per symbol.
    ''' </summary>
    Public Class LoadMsnShapShotDataRequest
        Inherits IxdeliaRequest

        Private ReadOnly _symbols As List(Of String)

        Public Sub New(ByVal manager As Manager, ByVal symbols As List(Of String))
            MyBase.New(manager)
            _symbols = symbols
            SymbolName = String.Join(",", symbols)
        End Sub

        ''' <summary>
        ''' Example: MSFT and IBM give "/detail/stock_quote?symbol=MSFT,IBM".
        ''' </summary>
        Public Overrides Function GetRequestUrl() As String
            Return MsnServer & "/detail/stock_quote?symbol=" & SymbolName
        End Function

        Public Overrides Sub CreateResponse()
            Response = New LoadMsnShapShotDataResponse(Manager, _symbols)
        End Sub

    End Class
End Namespace
