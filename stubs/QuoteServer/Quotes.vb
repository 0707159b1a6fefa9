' Stand-in for the quote services' data (part of the QuoteServer stand-in): every value is computed from
' the symbol and the time, so each symbol has its own price level that moves through the day.
Friend Module Quotes

    Private ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
    Private ReadOnly Epoch As New Date(2000, 1, 1)

    ''' <summary>A stable number per symbol (any case).</summary>
    Friend Function Seed(symbol As String) As Integer
        Dim h As Integer = 17
        For Each c In symbol.ToUpperInvariant()
            h = (h * 31 + AscW(c)) And &HFFFFFF
        Next
        Return h
    End Function

    ''' <summary>The price of a symbol at a time: a level from 10 to 500 with a slow and a quick swing.</summary>
    Friend Function Price(symbol As String, t As Date) As Decimal
        Dim s = Seed(symbol)
        Dim level = 10 + (s Mod 4901) / 10.0
        If symbol.ToUpperInvariant().EndsWith("=X") Then level /= 250 ' a currency pair trades near 1
        Dim minutes = (t - Epoch).TotalMinutes
        Dim phase = (s Mod 360) * Math.PI / 180
        Return Math.Round(CDec(level * (1 + 0.03 * Math.Sin(minutes / 600 + phase) + 0.004 * Math.Sin(minutes / 7 + 3 * phase))), 4)
    End Function

    ''' <summary>Shares traded in the minute starting at t.</summary>
    Friend Function MinuteVolume(symbol As String, t As Date) As Long
        Dim s = Seed(symbol)
        Dim minutes = Math.Floor((t - Epoch).TotalMinutes)
        Return 500 + (s Mod 5000) + CLng(2000 * (1 + Math.Sin(minutes / 13 + s)))
    End Function

    ''' <summary>Shares traded from 9:30 to t.</summary>
    Friend Function DayVolume(symbol As String, t As Date) As Long
        Dim minutes = Math.Max(1, CLng((t - t.Date.AddHours(9.5)).TotalMinutes) Mod 1440)
        Return minutes * MinuteVolume(symbol, t)
    End Function

    Friend Function Num(value As Decimal) As String
        Return value.ToString("0.0000", Inv)
    End Function

    Friend Function Stamp(t As Date) As String
        Return t.ToString("yyyy-MM-dd HH:mm:ss", Inv)
    End Function

    ''' <summary>Alpha Vantage's /query: TIME_SERIES_INTRADAY and BATCH_STOCK_QUOTES as CSV; errors as JSON.</summary>
    Friend Function AlphaVantage(q As Dictionary(Of String, String), now As Date, ByRef contentType As String) As String
        ' Alpha Vantage answers in JSON unless datatype=csv is asked for. This stub never reads
        ' datatype or outputsize, so both functions always answer as CSV, and intraday always
        ' gives 100 bars.
        Dim func = Value(q, "function")
        If Value(q, "apikey").Length = 0 Then
            Return JsonError("the parameter apikey is invalid or missing. Please claim your free API key.", contentType)
        End If
        Select Case func.ToUpperInvariant()
            Case "TIME_SERIES_INTRADAY"
                Dim symbol = Value(q, "symbol")
                Dim interval = Value(q, "interval")
                Dim minutes As Integer
                If symbol.Length = 0 OrElse Not interval.EndsWith("min") OrElse
                   Not Integer.TryParse(interval.Replace("min", ""), minutes) OrElse
                   Array.IndexOf(New Integer() {1, 5, 15, 30, 60}, minutes) < 0 Then
                    Return JsonError("Invalid API call. Please retry or visit the documentation for TIME_SERIES_INTRADAY.", contentType)
                End If
                contentType = "application/x-download"
                Return Intraday(symbol, minutes, now)
            Case "BATCH_STOCK_QUOTES"
                Dim symbols = Value(q, "symbols")
                If symbols.Length = 0 Then
                    Return JsonError("Invalid API call. Please retry or visit the documentation for BATCH_STOCK_QUOTES.", contentType)
                End If
                contentType = "application/x-download"
                Return Batch(symbols.Split(","c), now)
            Case Else
                Return JsonError("This API function (" & func & ") does not exist.", contentType)
        End Select
    End Function

    ''' <summary>100 bars of the given minutes, newest first; the newest bar runs up to now.</summary>
    Friend Function Intraday(symbol As String, minutes As Integer, now As Date) As String
        Dim sb As New StringBuilder("timestamp,open,high,low,close,volume" & vbCrLf)
        Dim start = now.Date.AddMinutes(Math.Floor(now.TimeOfDay.TotalMinutes / minutes) * minutes)
        For i = 0 To 99
            Dim t = start.AddMinutes(-minutes * i)
            Dim t2 = If(i = 0, now, t.AddMinutes(minutes))
            Dim o = Price(symbol, t), c = Price(symbol, t2), m = Price(symbol, t.AddTicks((t2 - t).Ticks \ 2))
            Dim high = Math.Max(Math.Max(o, c), m), low = Math.Min(Math.Min(o, c), m)
            Dim volume As Long = 0
            For k = 0 To CInt(Math.Max(0, Math.Ceiling((t2 - t).TotalMinutes) - 1))
                volume += MinuteVolume(symbol, t.AddMinutes(k))
            Next
            sb.Append(Stamp(t)).Append(","c).Append(Num(o)).Append(","c).Append(Num(high)).Append(","c).
               Append(Num(low)).Append(","c).Append(Num(c)).Append(","c).Append(volume.ToString(Inv)).Append(vbCrLf)
        Next
        Return sb.ToString()
    End Function

    ''' <summary>One row per symbol: symbol,price,volume,timestamp.</summary>
    Friend Function Batch(symbols As IEnumerable(Of String), now As Date) As String
        Dim sb As New StringBuilder("symbol,price,volume,timestamp" & vbCrLf)
        For Each symbol In symbols
            If symbol.Trim().Length = 0 Then Continue For
            sb.Append(symbol.Trim()).Append(","c).Append(Num(Price(symbol.Trim(), now))).Append(","c).
               Append(DayVolume(symbol.Trim(), now).ToString(Inv)).Append(","c).Append(Stamp(now)).Append(vbCrLf)
        Next
        Return sb.ToString()
    End Function

    Private Function JsonError(message As String, ByRef contentType As String) As String
        contentType = "application/json"
        Return "{" & vbLf & "    ""Error Message"": """ & message & """" & vbLf & "}"
    End Function

    Friend Function Value(q As Dictionary(Of String, String), name As String) As String
        Dim v As String = Nothing
        If q.TryGetValue(name, v) Then Return v.Trim()
        Return String.Empty
    End Function

End Module
