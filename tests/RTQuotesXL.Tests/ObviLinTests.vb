Imports ObviLin
Imports ObviLin.Api.Data
Imports ObviLin.Api.Responses
Imports Xunit

''' <summary>
''' The parse rules the quote sources rest on, each fed an answer made here.
''' </summary>
Public Class ObviLinTests

    ''' <summary>
    ''' Joins the lines with LF and wraps their UTF-8 bytes as a reader, the way a response body
    ''' reaches Parse.
    ''' </summary>
    Private Shared Function Answer(ByVal ParamArray lines As String()) As IO.StreamReader
        Return New IO.StreamReader(New IO.MemoryStream(Text.Encoding.UTF8.GetBytes(String.Join(vbLf, lines))))
    End Function

    <Fact>
    Public Sub AlphavantageReadsOnlyTheFirstRowUnderTheHeader()
        ' The ticker is given in lower case; the quote's Name comes back upper-cased.
        Dim response As New LoadAlphavantageRealTimeDataResponse(New Manager(), "msft")
        ' Only the row right under the header becomes the quote. The older 15:58 row of ones is
        ' not used.
        response.Parse(Answer("timestamp,open,high,low,close,volume", "2024-01-02 15:59:00,27.1,27.9,27.0,27.5,1200", "2024-01-02 15:58:00,1,1,1,1,1"))
        Dim q As AlphavantageQuote = response.SnapShotData.Quote
        Assert.Equal("MSFT", q.Name)
        Assert.Equal(New Date(2024, 1, 2, 15, 59, 0), q.TimeStamp)
        Assert.Equal(27.1D, q.Open)
        Assert.Equal(27.5D, q.Close)
        Assert.Equal(1200D, q.Volume)
    End Sub

    <Fact>
    Public Sub AVBatchReadsEachRowUnderTheHeader()
        Dim response As New LoadAVBatchRealtimeDataResponse(New Manager())
        ' The blank line between the rows is skipped, so two quotes result, not three.
        response.Parse(Answer("symbol,price,volume,timestamp", "MSFT,27.5000,1200,2024-01-02 15:59:00", "", "IBM,190.1,300,2024-01-02 15:59:01"))
        Dim stocks As List(Of AVBatchQuote) = response.RealTimeData.Stocks
        Assert.Equal(2, stocks.Count)
        Assert.Equal("MSFT", stocks(0).Name)
        ' "27.5000" and 27.5D compare equal because Decimal equality ignores trailing zeros.
        Assert.Equal(27.5D, stocks(0).Price)
        Assert.Equal(1200D, stocks(0).Volume)
        Assert.Equal(New Date(2024, 1, 2, 15, 59, 1), stocks(1).TimeStamp)
    End Sub

    <Fact>
    Public Sub YahooQuoteLineDropsTheStatusMarkupAndKeepsQuotedCommas()
        Dim response As New LoadYahooRealTimeDataResponse(New Manager(), "MSFT")
        ' The line holds quoted fields, a comma inside the quoted name, and <b> markup around the
        ' last price, all of which parsing must survive.
        response.Parse(Answer("""MSFT"",""Microsoft, Inc."",<b>27.50</b>,""4/5/2013"",""4:00pm"",""+0.10"",""+0.36%"",27.40,27.80,27.10,1234567,27.49,27.51,15.20,32.00,""26.26 - 32.95"",""230.5B"",""27.10 - 27.80"",1.82,27.40,""NasdaqNM"""))
        Dim q As RealTimeQuote = response.RealTimeData.Stocks.Single()
        Assert.Equal("MSFT", q.Name)
        Assert.Equal("Microsoft, Inc.", q.FullName)
        Assert.Equal(27.5D, q.Last)
        ' "4/5/2013" with "4:00pm" is read month first and on a 24-hour clock: 5 April 2013,
        ' 16:00.
        Assert.Equal(New Date(2013, 4, 5, 16, 0, 0), q.QuotekDate)
        ' Change stays the text "+0.10", and the 52-week range stays "26.26 - 32.95".
        Assert.Equal("+0.10", q.Change)
        Assert.Equal(1234567D, q.Volume)
        Assert.Equal("26.26 - 32.95", q.FivtyTwoWeekRange)
        Assert.Equal(27.4D, q.PreviousClose)
        Assert.Equal("NasdaqNM", q.Exchange)
    End Sub

    <Fact>
    Public Sub OrderBookLineGivesBidAndAskWithSizes()
        Dim response As New LoadYahooECNDataResponse(New Manager())
        ' The lower-case ticker comes back upper-cased. Fields after the time are bid 190.05 with
        ' size 300, then ask 190.15 with size 200.
        response.Parse(Answer("""ibm"",""International Business Machines"",190.10,""-0.40"",""-0.21%"",""4/5/2013"",""4:00pm"",190.05,300,190.15,200"))
        Dim data As YahooECNRealTimeData = response.RealTimeData.Single()
        Assert.Equal("IBM", data.TickerName)
        Assert.Equal(190.1D, data.Quote.Last)
        Assert.Equal(-0.4D, data.Quote.Change)
        Assert.Equal(190.05D, data.Quote.Bid)
        Assert.Equal(300D, data.Quote.BidSize)
        Assert.Equal(190.15D, data.Quote.Ask)
        Assert.Equal(200D, data.Quote.AskSize)
    End Sub

    Private Shared Function MsnRow(ByVal cells As Integer, ByVal name As String, ByVal last As String) As String
        ' Builds a table row from the first `cells` of sixteen values. The first cell is a link
        ' holding the name.
        Dim values As String() = {"<a href=""#"">" & name & "</a>", "x", "x", last, "27.40", "27.80", "27.10", "1,234,567", "unch", "+0.36%", "35.40", "20.10", "230.5B", "1.82", "15.2", "8,400"}
        Return "<tr>" & String.Concat(values.Take(cells).Select(Function(v) "<td>" & v & "</td>")) & "</tr>"
    End Function

    <Fact>
    Public Sub MsnReadsOnlyRowsOf16CellsInTheOrderAsked()
        Dim response As New LoadMsnShapShotDataResponse(New Manager(), New List(Of String) From {"MSFT", "IBM"})
        ' The header row uses th cells, and the 15-cell "Nobody" row is skipped. The two 16-cell
        ' rows take the asked tickers' names in order: MSFT, then IBM.
        response.Parse(Answer("<html><body><table><tr><th>Name</th><th>Last</th></tr>", MsnRow(16, "Microsoft Corp", "27.50"), MsnRow(15, "Nobody", "1"), MsnRow(16, "IBM Corp", "190.10"), "</table></body></html>"))
        Dim stocks As List(Of MsnSnapShotQuote) = response.RealTimeData.Stocks
        Assert.Equal(2, stocks.Count)
        Assert.Equal("MSFT", stocks(0).Name)
        Assert.Equal("Microsoft Corp", stocks(0).FullName)
        Assert.Equal(27.5D, stocks(0).Last)
        Assert.Equal(1234567D, stocks(0).Volume)
        ' "unch" becomes an empty Change.
        Assert.Equal(String.Empty, stocks(0).Change)
        ' The range joins the low cell 20.10 and the high cell 35.40 as "20.10 - 35.40", although
        ' the high comes first in the row.
        Assert.Equal("20.10 - 35.40", stocks(0).FivtyTwoWeekRange)
        ' "230.5B" loses its suffix, giving "230.5", and "8,400" becomes 8400.
        Assert.Equal("230.5", stocks(0).MarketCap)
        Assert.Equal(8400D, stocks(0).SharesOut)
        Assert.Equal("IBM", stocks(1).Name)
        Assert.Equal(190.1D, stocks(1).Last)
    End Sub

    ''' <summary>
    ''' Builds a page with the name in the PgName h2, the price in yfi_price, the change in ChgUp
    ''' spans and the time in rtq_sym, then two tables of label and value rows.
    ''' </summary>
    Private Shared Function SummaryPage(ByVal firstTable As String, ByVal secondTable As String) As IO.StreamReader
        Return Answer("<html><body><table><tr><td class=""PgName""><h2>Microsoft Corporation (MSFT)</h2></td></tr></table>",
                      "<span class=""yfi_price""><span>27.50</span></span>",
                      "<span class=""ChgUp""><span>+0.10</span><span>(+0.36%)</span></span>",
                      "<span class=""rtq_sym""><span>4:00PM EDT</span></span>",
                      "<table width=""55%"">" & firstTable & "</table>", "<table width=""45%"">" & secondTable & "</table></body></html>")
    End Function

    <Fact>
    Public Sub SummaryPageOfAStockFillsItsRowsByLabel()
        Dim response As New LoadYahooSnapShotDataResponse(New Manager(), "msft")
        ' Labels sit in td cells here. "27.49 x 100" gives a BidSize of 100.
        response.Parse(SummaryPage("<tr><td>Prev Close:</td><td><b>27.40</b></td></tr><tr><td>Open:</td><td><b>27.45</b></td></tr>" &
                                   "<tr><td>Bid:</td><td><span>27.49</span> x <span>100</span></td></tr><tr><td>1y Target Est:</td><td><b>32.00</b></td></tr>",
                                   "<tr><td>Volume:</td><td><span>1,234,567</span></td></tr><tr><td>Market Cap:</td><td><span>230.5 B</span></td></tr>"))
        Assert.Equal(Enums.QuoteType.Stock, response.SnapShotData.QuoteType)
        Assert.Equal("MSFT", response.SnapShotData.TickerName)
        Dim stock As SnapShotStock = response.SnapShotData.Quote
        Assert.Equal("Microsoft Corporation (MSFT)", stock.FullName)
        Assert.Equal(27.5D, stock.Last)
        Assert.Equal(0.1D, stock.Change)
        Assert.Equal("(+0.36%)", stock.PercentChange)
        ' "4:00PM EDT" gives hour 16.
        Assert.Equal(16, stock.TradeTime.Hour)
        Assert.Equal(27.4D, stock.PreviousClose)
        Assert.Equal(27.45D, stock.Open)
        Assert.Equal(100D, stock.BidSize)
        Assert.Equal("32.00", stock.OneYearTargetPrice)
        Assert.Equal(1234567D, stock.Volume)
        ' "230.5 B" gives "230.5", its space and suffix dropped.
        Assert.Equal("230.5", stock.MarketCap)
    End Sub

    <Fact>
    Public Sub SummaryPageOfACaretSymbolIsAnIndex()
        ' With the leading caret the quote is an Index. Its labels sit in th cells and its values
        ' carry thousands separators, so "1,200.50" becomes 1200.5.
        Dim response As New LoadYahooSnapShotDataResponse(New Manager(), "^DJI")
        response.Parse(SummaryPage("<tr><th>Prev Close:</th><td>1,200.50</td></tr><tr><th>1y Target Est:</th><td>1</td></tr>",
                                   "<tr><th>Day's Range:</th><td><span width=""1"">1,190.00</span> - <span width=""1"">1,210.00</span></td></tr>"))
        Assert.Equal(Enums.QuoteType.Index, response.SnapShotData.QuoteType)
        Dim index As SnapShotIndex = response.SnapShotData.Quote
        ' IndexValue is read from the yfi_price span, 27.50.
        Assert.Equal(27.5D, index.IndexValue)
        Assert.Equal(1200.5D, index.PrevClose)
        ' The day's range joins the two span texts with " - ", keeping their commas.
        Assert.Equal("1,190.00 - 1,210.00", index.DaysRange)
    End Sub

    <Fact>
    Public Sub SummaryPageOfAFundKeepsYieldAndYearToDateReturnApart()
        Dim response As New LoadYahooSnapShotDataResponse(New Manager(), "VFIAX")
        ' The Yield and YTD Return labels fill separate members, each kept as text.
        response.Parse(SummaryPage("<tr><th>Yield:</th><td>1.50%</td></tr>", "<tr><th>YTD Return:</th><td>+8.20%</td></tr>"))
        Dim fund As SnapShotMutalFund = response.SnapShotData.Quote
        Assert.Equal("1.50%", fund.Yield)
        Assert.Equal("+8.20%", fund.YtdReturn)
    End Sub

    <Fact>
    Public Sub StockDocumentFillsEveryNamedElement()
        ' Every value is read from the element's content attribute.
        Dim doc = Xml.Linq.XDocument.Parse("<query><results><Name content=""Microsoft""/><LastTradePriceOnly content=""27.50""/><DaysHigh content=""27.80""/>" &
                                           "<DaysLow content=""27.10""/><Volume content=""1200""/><AverageDailyVolume content=""900""/><MarketCapitalization content=""230.5B""/>" &
                                           "<Open content=""27.45""/><PreviousClose content=""27.40""/><change content=""+0.10""/><LastTradeDate content=""4/5/2013""/><LastTradeTime content=""4:00pm""/></results></query>")
        Dim stock As New SnapShotStock(doc)
        Assert.Equal(1200D, stock.Volume)
        Assert.Equal(27.45D, stock.Open)
        Assert.Equal(27.4D, stock.PreviousClose)
        ' The date and time, 5 April 2013 16:00, are taken as UTC and then converted to local
        ' time.
        Assert.Equal(New Date(2013, 4, 5, 16, 0, 0, DateTimeKind.Utc).ToLocalTime(), stock.TradeTime)
    End Sub

    <Fact>
    Public Sub DividendLineWithoutAnAmountGivesNone()
        ' An empty line gives 0. "date,amount" gives the amount, here 0.23.
        Assert.Equal(0D, New YahooDividend("").Dividend)
        Assert.Equal(0.23D, New YahooDividend("2013-04-05,0.23").Dividend)
    End Sub

End Class
