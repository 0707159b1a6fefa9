' Holds one historical candle for a currency pair. The string constructor reads a comma-separated
' row ordered time, close, high, low, open, volume from and volume to. The empty constructor lets
' the response mapper set each property itself.
Namespace Api.Data
    Public Class BtcE

        Public Property QuoteDate As DateTime
        Public Property High As Decimal

        Public Property Low As Decimal

        Public Property Close As Decimal

        Public Property Open As Decimal

        Public Property VolFrom As Decimal

        Public Property VolTo As Decimal

        Friend Sub New(ByRef dataString As String)
            If Not String.IsNullOrEmpty(dataString) Then
                Dim strArray As String() = dataString.Split(","c)
                If (strArray.Length > 0) Then
                    QuoteDate = FormatGoogleDate(strArray(0))
                    Me.Close = ToNumber(strArray(1))
                    Me.High = ToNumber(strArray(2))
                    Me.Low = ToNumber(strArray(3))
                    Me.Open = ToNumber(strArray(4))
                    Me.VolFrom = ToNumber(strArray(5))
                    Me.VolTo = ToNumber(strArray(6))
                    ' QuoteDate ends up as the first field read as seconds after the Unix epoch,
                    ' with no local-time conversion; for example, 86400 gives one day after the
                    ' epoch.
                    Dim start As New DateTime(1970, 1, 1, 0, 0, 0, 0)
                    Me.QuoteDate = start.AddSeconds(strArray(0))
                End If
            End If
        End Sub

        Friend Sub New()
        End Sub
    End Class
End Namespace
