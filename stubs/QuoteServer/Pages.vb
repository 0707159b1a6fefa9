' Stand-in for the Yahoo quotes CSV, the Yahoo summary page and the MSN Money quote table (part of
' the QuoteServer stand-in): each answer is written from the Snapshot of every symbol asked for.
Friend Module Pages

    Private ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture

    ''' <summary>"MSFT+IBM" or "MSFT,IBM" (the + may already read as a space).</summary>
    Friend Function Symbols(list As String) As String()
        Return list.Split(New Char() {"+"c, " "c, ","c}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    ''' <summary>The quotes CSV: one line per symbol with the fields the f tags ask for (a letter and
    ''' an optional digit each), text quoted, numbers plain, N/A for a tag it does not know.</summary>
    Friend Function QuotesCsv(symbolList As String, tags As String, now As Date) As String
        Dim codes As New List(Of String)
        For i = 0 To tags.Length - 1
            If Char.IsDigit(tags(i)) AndAlso codes.Count > 0 Then
                codes(codes.Count - 1) &= tags(i)
            Else
                codes.Add(tags(i))
            End If
        Next
        Dim sb As New StringBuilder()
        For Each symbol In Symbols(symbolList)
            Dim q As New Snapshot(symbol, now)
            Dim fields As New List(Of String)
            For Each code In codes
                fields.Add(Field(q, code))
            Next
            sb.Append(String.Join(",", fields)).Append(vbCrLf)
        Next
        Return sb.ToString()
    End Function

    Private Function Field(q As Snapshot, code As String) As String
        Select Case code
            Case "s" : Return Quote(q.Symbol)
            Case "n" : Return Quote(q.Name)
            Case "l1" : Return Snapshot.Fmt(q.Last)
            Case "d1" : Return Quote(q.Time.ToString("M/d/yyyy", Inv))
            Case "t1" : Return Quote(q.Time.ToString("h:mmtt", Inv).ToLowerInvariant())
            Case "c1" : Return Quote(Snapshot.Signed(q.Change, "0.00"))
            Case "p2" : Return Quote(q.PercentChange)
            Case "o" : Return Snapshot.Fmt(q.Open)
            Case "h" : Return Snapshot.Fmt(q.High)
            Case "g" : Return Snapshot.Fmt(q.Low)
            Case "v" : Return q.Volume.ToString(Inv)
            Case "b", "b3" : Return Snapshot.Fmt(q.Bid)
            Case "a", "b2" : Return Snapshot.Fmt(q.Ask)
            Case "b6" : Return q.BidSize.ToString(Inv)
            Case "a5" : Return q.AskSize.ToString(Inv)
            Case "r" : Return Snapshot.Fmt(q.PE)
            Case "t8" : Return Snapshot.Fmt(q.Target)
            Case "w" : Return Quote(Snapshot.Fmt(q.WeekLow52) & " - " & Snapshot.Fmt(q.WeekHigh52))
            Case "j1" : Return Quote(q.MarketCapB.ToString("0.0", Inv) & "B")
            Case "m" : Return Quote(Snapshot.Fmt(q.Low) & " - " & Snapshot.Fmt(q.High))
            Case "e" : Return Snapshot.Fmt(q.Eps)
            Case "p" : Return Snapshot.Fmt(q.PrevClose)
            Case "x" : Return Quote(q.Exchange)
            Case Else : Return "N/A"
        End Select
    End Function

    Private Function Quote(text As String) As String
        Return """" & text.Replace("""", "'") & """"
    End Function

    Private Function H(text As String) As String
        Return WebUtility.HtmlEncode(text)
    End Function

    ''' <summary>A table row: the label cell (td or th) and the value cell's inner markup.</summary>
    Private Function Row(labelTag As String, label As String, valueHtml As String) As String
        Return String.Format("<tr><{0}>{1}</{0}><td>{2}</td></tr>", labelTag, H(label), valueHtml)
    End Function

    Private Function Span(value As String, Optional cls As String = Nothing) As String
        Return If(cls Is Nothing, "<span>", "<span class=""" & cls & """>") & H(value) & "</span>"
    End Function

    ''' <summary>
    ''' The summary page of one symbol: the name, price, change and time in the page head, then two
    ''' tables (widths 55% and 45%) whose rows suit the kind of quote the symbol names: an index
    ''' (^), a future (=F), a currency pair (=X, or any other =), an option (OCC form), a mutual fund
    ''' (five letters ending in X) or else a stock.
    ''' </summary>
    Friend Function SummaryPage(symbol As String, now As Date) As String
        Dim q As New Snapshot(symbol, now)
        Dim s = q.Symbol
        Dim first As New StringBuilder(), second As New StringBuilder()
        Dim range = Span(Snapshot.Fmt(q.Low), "yfnc_tabledata1") & " - " & Span(Snapshot.Fmt(q.High), "yfnc_tabledata1")
        Dim widthRange = "<span width=""50%"">" & Snapshot.Fmt(q.Low) & "</span> - <span width=""50%"">" & Snapshot.Fmt(q.High) & "</span>"
        Dim range52 = Span(Snapshot.Fmt(q.WeekLow52)) & " - " & Span(Snapshot.Fmt(q.WeekHigh52))

        If s.StartsWith("^") Then
            first.Append(Row("th", "Prev Close:", Snapshot.Fmt(q.PrevClose))).Append(Row("th", "Open:", Snapshot.Fmt(q.Open)))
            second.Append(Row("th", "Day's Range:", widthRange)).Append(Row("th", "52 week range:", range52))
        ElseIf s.EndsWith("=F") Then
            first.Append(Row("th", "Open:", Snapshot.Fmt(q.Open))).Append(Row("th", "Prev Settlement:", Span(Snapshot.Fmt(q.PrevClose)))).
                  Append(Row("th", "Bid:", Span(Snapshot.Fmt(q.Bid)))).Append(Row("th", "Ask:", Span(Snapshot.Fmt(q.Ask))))
            second.Append(Row("th", "Day's Range:", range)).Append(Row("th", "Volume:", q.Volume.ToString(Inv))).
                   Append(Row("th", "Open Interest:", Span(q.AvgVolume.ToString(Inv)))).
                   Append(Row("th", "Expire Date:", Span(ThirdFriday(now.AddMonths(1)).ToString("MMM d, yyyy", Inv))))
        ElseIf s.Contains("=") Then
            first.Append(Row("th", "Bid:", Span(q.Bid.ToString("0.0000", Inv)))).Append(Row("th", "Ask:", Span(q.Ask.ToString("0.0000", Inv)))).
                  Append(Row("th", "Prev Close:", Snapshot.Fmt(q.PrevClose))).Append(Row("th", "Open:", Snapshot.Fmt(q.Open)))
            second.Append(Row("th", "Day's Range:", range)).Append(Row("th", "52wk Range:", range52))
        ElseIf Text.RegularExpressions.Regex.IsMatch(s, "^[A-Z]{1,6}\d{6}[CP]\d{8}$") Then
            Dim m = Text.RegularExpressions.Regex.Match(s, "^[A-Z]{1,6}(\d{6})[CP](\d{8})$")
            Dim expires = Date.ParseExact(m.Groups(1).Value, "yyMMdd", Inv)
            Dim strike = Decimal.Parse(m.Groups(2).Value, Inv) / 1000
            first.Append(Row("th", "Prev Close:", Snapshot.Fmt(q.PrevClose))).Append(Row("th", "Open:", Snapshot.Fmt(q.Open))).
                  Append(Row("th", "Bid:", Span(Snapshot.Fmt(q.Bid)))).Append(Row("th", "Ask:", Span(Snapshot.Fmt(q.Ask)))).
                  Append(Row("th", "Strike:", Snapshot.Fmt(strike))).Append(Row("th", "Expires:", expires.ToString("MMM d, yyyy", Inv)))
            second.Append(Row("th", "Day's Range:", widthRange)).
                   Append(Row("th", "Contract range:", "<span width=""50%"">" & Snapshot.Fmt(q.WeekLow52) & "</span> - <span width=""50%"">" & Snapshot.Fmt(q.WeekHigh52) & "</span>")).
                   Append(Row("th", "Volume:", Span(q.Volume.ToString(Inv)))).Append(Row("th", "Open Interest:", q.AvgVolume.ToString(Inv)))
        ElseIf Text.RegularExpressions.Regex.IsMatch(s, "^[A-Z]{4}X$") Then
            first.Append(Row("th", "Prev Close:", Snapshot.Fmt(q.PrevClose))).Append(Row("th", "Yield:", Snapshot.Fmt(q.Dividend / q.Last * 100) & "%"))
            second.Append(Row("th", "Total Assets:", q.MarketCapB.ToString("0.0", Inv) & " B")).
                   Append(Row("th", "YTD Return:", Snapshot.Signed((q.Last - q.WeekLow52) / q.WeekLow52 * 100, "0.00") & "%"))
        Else
            first.Append(Row("td", "Prev Close:", "<b>" & Snapshot.Fmt(q.PrevClose) & "</b>")).Append(Row("td", "Open:", "<b>" & Snapshot.Fmt(q.Open) & "</b>")).
                  Append(Row("td", "Bid:", Span(Snapshot.Fmt(q.Bid)) & " x " & Span(q.BidSize.ToString(Inv)))).
                  Append(Row("td", "Ask:", Span(Snapshot.Fmt(q.Ask)) & " x " & Span(q.AskSize.ToString(Inv)))).
                  Append(Row("td", "1y Target Est:", "<b>" & Snapshot.Fmt(q.Target) & "</b>")).Append(Row("td", "Beta:", "<b>" & Snapshot.Fmt(q.Beta) & "</b>"))
            second.Append(Row("td", "Day's Range:", range)).Append(Row("td", "52wk Range:", range52)).
                   Append(Row("td", "Volume:", Span(q.Volume.ToString("#,0", Inv)))).
                   Append(Row("td", "Avg Vol (3m):", "<b>" & q.AvgVolume.ToString("#,0", Inv) & "</b>")).
                   Append(Row("td", "Market Cap:", Span(q.MarketCapB.ToString("0.0", Inv) & "B"))).
                   Append(Row("td", "P/E (ttm):", "<b>" & Snapshot.Fmt(q.PE) & "</b>")).
                   Append(Row("td", "EPS (ttm):", "<b>" & Snapshot.Fmt(q.Eps) & "</b>")).
                   Append(Row("td", "Div & Yield:", "<b>" & Snapshot.Fmt(q.Dividend) & " (" & Snapshot.Fmt(q.Dividend / q.Last * 100) & "%)</b>"))
        End If

        Dim chg = If(q.Change >= 0, "ChgUp", "ChgDwn")
        ' The time shown is the server's local clock with " EST" always appended, whereas the real
        ' page gives the exchange's own time and zone.
        Return "<html><head><title>" & H(s) & " Summary</title></head><body>" &
               "<table><tr><td class=""PgName"">" & H(q.Name & " (" & s & ")") & "</td></tr></table>" &
               "<div>" & Span(Snapshot.Fmt(q.Last), "yfi_price") & " <span class=""" & chg & """><b>" & Snapshot.Signed(q.Change, "0.00") &
               "</b> <b>" & q.PercentChange & "</b></span> " & Span(q.Time.ToString("h:mmtt", Inv) & " EST", "rtq_sym") & "</div>" &
               "<table width=""55%"">" & first.ToString() & "</table>" &
               "<table width=""45%"">" & second.ToString() & "</table>" &
               "</body></html>"
    End Function

    Private Function ThirdFriday(month As Date) As Date
        Dim d = New Date(month.Year, month.Month, 1)
        While d.DayOfWeek <> DayOfWeek.Friday
            d = d.AddDays(1)
        End While
        Return d.AddDays(14)
    End Function

    ''' <summary>
    ''' The MSN quote table: a header row of th cells, then one row of 16 td cells per symbol in the
    ''' order asked: name, symbol, exchange, last, previous close, high, low, volume, change ("unch"
    ''' for none), percent change, 52-week high, 52-week low, market cap (B), EPS, P/E, shares out.
    ''' </summary>
    Friend Function MsnPage(symbolList As String, now As Date) As String
        Dim sb As New StringBuilder("<html><head><title>Quotes</title></head><body><table>")
        sb.Append("<tr>")
        For Each head In New String() {"Name", "Symbol", "Exchange", "Last", "Previous Close", "High", "Low", "Volume", "Change",
                                       "% Change", "52 Wk High", "52 Wk Low", "Market Cap", "EPS", "P/E", "Shares Out"}
            sb.Append("<th>").Append(H(head)).Append("</th>")
        Next
        sb.Append("</tr>")
        For Each symbol In Symbols(symbolList)
            Dim q As New Snapshot(symbol, now)
            Dim change = If(q.Change = 0, "unch", Snapshot.Signed(q.Change, "0.00"))
            Dim cells = New String() {"<a href=""/detail/stock_quote?symbol=" & H(q.Symbol) & """>" & H(q.Name) & "</a>", H(q.Symbol), H(q.Exchange),
                                      Snapshot.Fmt(q.Last), Snapshot.Fmt(q.PrevClose), Snapshot.Fmt(q.High), Snapshot.Fmt(q.Low),
                                      q.Volume.ToString("#,0", Inv), change, If(q.Change = 0, "unch", q.PercentChange),
                                      Snapshot.Fmt(q.WeekHigh52), Snapshot.Fmt(q.WeekLow52), q.MarketCapB.ToString("0.0", Inv) & "B",
                                      Snapshot.Fmt(q.Eps), Snapshot.Fmt(q.PE), (q.SharesOut / 1000000D).ToString("0.0", Inv)}
            sb.Append("<tr>")
            For Each c In cells
                sb.Append("<td>").Append(c).Append("</td>")
            Next
            sb.Append("</tr>")
        Next
        Return sb.Append("</table></body></html>").ToString()
    End Function

End Module
