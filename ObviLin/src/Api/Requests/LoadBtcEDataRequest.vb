' Requests historical candles for a currency pair written as two symbols joined by an underscore.
' The URL always uses the pair given at construction, while the response uses SymbolName once that
' is set.
Imports ObviLin.Api.Responses

Namespace Api.Requests

    Public Class LoadBtcEDataRequest
        Inherits IxdeliaRequest

        ''FORMAT = <CURR_1>_<CURR_2> e.g btc_usd
        Private ReadOnly _pair As String
        Private ReadOnly _e As String

        Public Sub New(ByRef manager As Manager, ByRef pair As String, ByRef e As String)
            MyBase.New(manager)
            _pair = pair
            _e = e
        End Sub

        Public Overrides Sub CreateResponse()
            ' SymbolName falls back to the constructor pair. Whichever is used needs an
            ' underscore, because reading index 1 of the split throws when there is none.
            If String.IsNullOrEmpty(SymbolName) Then
                SymbolName = _pair
            End If
            'In case the symbol was changed
            Dim fsymF As String = SymbolName.Split("_"c).ToList()(0)
            Dim tsymF As String = SymbolName.Split("_"c).ToList()(1)
            Response = New LoadBtcEDataResponse(Manager, fsymF, tsymF)
        End Sub

        Public Overrides Function GetRequestUrl() As String
            Dim sb As New System.Text.StringBuilder()
            Dim fsym As String = _pair.Split("_"c).ToList()(0)
            Dim tsym As String = _pair.Split("_"c).ToList()(1)

            ' For pair btc_usd, this yields CryptoServer followed by
            ' /data/histoday?fsym=BTC&tsym=USD&limit=60&aggregate=3&e= and then _e unchanged.
            sb.Append(CryptoServer).Append("/data/histoday?").Append("fsym=" & fsym.ToUpper()).Append("&tsym=" & tsym.ToUpper()).Append("&limit=60").Append("&aggregate=3").Append("&e=" & _e)
            Return sb.ToString()
        End Function
    End Class
End Namespace
