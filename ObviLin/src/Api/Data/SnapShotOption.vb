Namespace Api.Data
''' <summary>
''' Snapshot of an option quote. Numbers missing from the page read as 0 and ranges as empty.
''' ExpireDate stays Date.MinValue when no "Expires" row is found.
''' </summary>
Public Class SnapShotOption
    Inherits SnapShotQuote

    ''' <summary>
    ''' With this overload Last, Change and TradeTime keep their type defaults. Only FullName and
    ''' the table values are set.
    ''' </summary>
    Sub New(ByRef cfullName As String, ByRef firstTable As HtmlParser.HtmlElement, ByRef secondTable As HtmlParser.HtmlElement)
        ' Each table helper returns at once on a Nothing table, so passing Nothing for both gives
        ' a snapshot with only FullName set and ExpireDate still at Date.MinValue.
        Me.FullName = cfullName
        _initFirstTable(firstTable)
        _initSecondTable(secondTable)
    End Sub

    Sub New(ByRef cfullName As String, _
           ByRef cLastPrice As Decimal, _
           ByRef cChange As Decimal, _
           ByRef cPercentChange As String, _
           ByRef cTradeTime As DateTime, ByRef firstTable As HtmlParser.HtmlElement, ByRef secondTable As HtmlParser.HtmlElement)
        Me.FullName = cfullName
        ' _Last is written only here. No row in either table sets it.
        _Last = cLastPrice
        Me.Change = cChange
        ' Text containing "N/A" becomes empty, and " B" and " M" are stripped from the rest.
        Me.PercentChange = GetValue(cPercentChange)
        ' TradeTime is kept as given, because neither table helper writes it.
        Me.TradeTime = cTradeTime
        _initFirstTable(firstTable)
        _initSecondTable(secondTable)
    End Sub


#Region "property"
    ''' <summary>
    ''' Decimal fields default to 0 and the two range strings to empty, so an absent row cannot be
    ''' told apart from a real zero. Open, Bid, Ask, PreviousClose, Strike and ExpireDate come from
    ''' the first table, and Volume, OpenInterest and both ranges come from the second.
    ''' </summary>
    Private _Open As Decimal
    Private _Volume As Decimal
    Private _Bid As Decimal
    Private _Ask As Decimal
    Private _DaysRange As String = String.Empty
    Private _PreviousClose As Decimal
    Private _Last As Decimal
    Private _ContractRange As String = String.Empty
    Private _OpenInterest As Decimal
    Private _Strike As Decimal
    Private _ExpireDate As Date

    Public ReadOnly Property Open() As Decimal
        Get
            Return _Open
        End Get
    End Property

    Public ReadOnly Property Volume() As Decimal
        Get
            Return _Volume
        End Get
    End Property

    Public ReadOnly Property Bid() As Decimal
        Get
            Return _Bid
        End Get
    End Property

    Public ReadOnly Property Ask() As Decimal
        Get
            Return _Ask
        End Get
    End Property

    Public ReadOnly Property DaysRange() As String
        Get
            Return _DaysRange
        End Get
    End Property

    Public ReadOnly Property PreviousClose() As Decimal
        Get
            Return _PreviousClose
        End Get
    End Property

    Public ReadOnly Property Last() As Decimal
        Get
            Return _Last
        End Get
    End Property

    Public ReadOnly Property ContractRange() As String
        Get
            Return _ContractRange
        End Get
    End Property

    Public ReadOnly Property OpenInterest() As Decimal
        Get
            Return _OpenInterest
        End Get
    End Property

    Public ReadOnly Property Strike() As Decimal
        Get
            Return _Strike
        End Get
    End Property

    Public ReadOnly Property ExpireDate() As Date
        Get
            Return _ExpireDate
        End Get
    End Property
#End Region


#Region "private method"
    ''' <summary>
    ''' This runs before _initSecondTable, but the two write disjoint fields, so swapping the calls
    ''' would not change the result.
    ''' </summary>
    Private Sub _initFirstTable(ByRef s As HtmlParser.HtmlElement)
        If (s Is Nothing) Then
            Return
        End If
        ' Branches are tried in order, and only the first matching label in a row is used. Across
        ' rows, the last match for a label wins. Each child must be an HtmlElement, or the cast
        ' throws.
        For Each node As HtmlParser.HtmlNode In s.Nodes
            ' Only the first th of the row serves as the label. Rows for which this lookup gives
            ' Nothing are skipped by the test below.
            Dim name As HtmlParser.HtmlElement = CType(CType(node, HtmlParser.HtmlElement).Nodes.FindByName("th"), HtmlParser.HtmlElementIndexer)(0)
            If (Not name Is Nothing) Then
                ' Each Count test guards the index 0 lookup that follows it. A labelled row
                ' without the expected cell leaves its field unchanged instead of throwing.
                If (name.Text.Contains("Prev Close:") And CType(node, HtmlParser.HtmlElement).Nodes.FindByName("td").Count > 0) Then
                    Dim eleTd As HtmlParser.HtmlElement = CType(CType(node, HtmlParser.HtmlElement).Nodes.FindByName("td"), HtmlParser.HtmlElementIndexer)(0)
                    _PreviousClose = GetNumberValue(eleTd)
                ElseIf (name.Text.Contains("Open:") And CType(node, HtmlParser.HtmlElement).Nodes.FindByName("td").Count > 0) Then
                    Dim eleTd As HtmlParser.HtmlElement = CType(CType(node, HtmlParser.HtmlElement).Nodes.FindByName("td"), HtmlParser.HtmlElementIndexer)(0)
                    _Open = GetNumberValue(eleTd)
                ElseIf (name.Text.Contains("Bid:") And CType(node, HtmlParser.HtmlElement).Nodes.FindByName("span", True).Count > 0) Then
                    Dim eleTd As HtmlParser.HtmlElement = CType(CType(node, HtmlParser.HtmlElement).Nodes.FindByName("span", True), HtmlParser.HtmlElementIndexer)(0)
                    _Bid = GetNumberValue(eleTd)
                ElseIf (name.Text.Contains("Ask:") And CType(node, HtmlParser.HtmlElement).Nodes.FindByName("span", True).Count > 0) Then
                    Dim eleTd As HtmlParser.HtmlElement = CType(CType(node, HtmlParser.HtmlElement).Nodes.FindByName("span", True), HtmlParser.HtmlElementIndexer)(0)
                    _Ask = GetNumberValue(eleTd)
                ElseIf (name.Text.Contains("Strike") And CType(node, HtmlParser.HtmlElement).Nodes.FindByName("td").Count > 0) Then
                    Dim eleTd As HtmlParser.HtmlElement = CType(CType(node, HtmlParser.HtmlElement).Nodes.FindByName("td"), HtmlParser.HtmlElementIndexer)(0)
                    _Strike = GetNumberValue(eleTd)
                ElseIf (name.Text.Contains("Expires") And CType(node, HtmlParser.HtmlElement).Nodes.FindByName("td").Count > 0) Then
                    Dim eleTd As HtmlParser.HtmlElement = CType(CType(node, HtmlParser.HtmlElement).Nodes.FindByName("td"), HtmlParser.HtmlElementIndexer)(0)
                    ' A present cell is parsed by Utils.FormatYahooDate. Only a missing cell gives
                    ' the current time.
                    _ExpireDate = GetQuoteExpDateValue(eleTd)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' This reads only the two ranges, Volume and OpenInterest. Labels handled by the first table
    ''' are ignored if they appear here.
    ''' </summary>
    Private Sub _initSecondTable(ByRef s As HtmlParser.HtmlElement)
        If (s Is Nothing) Then
            Return
        End If
        For Each node As HtmlParser.HtmlNode In s.Nodes
            Dim name As HtmlParser.HtmlElement = CType(CType(node, HtmlParser.HtmlElement).Nodes.FindByName("th"), HtmlParser.HtmlElementIndexer)(0)
            If (Not name Is Nothing) Then
                ' Both range rows take the first two cells with a width attribute as the two ends.
                ' With fewer than two such cells the field stays empty.
                If (name.Text.Contains("Day's Range:") And CType(node, HtmlParser.HtmlElement).Nodes.FindByAttributeName("width").Count > 1) Then
                    ' The width lookup is repeated for each index, and the Count > 1 test above
                    ' ensures index 1 exists. For example, cells "0.85" and "1.20" give "0.85 -
                    ' 1.20".
                    Dim eleFirstTd As HtmlParser.HtmlElement = CType(CType(node, HtmlParser.HtmlElement).Nodes.FindByAttributeName("width"), HtmlParser.HtmlElementIndexer)(0)
                    Dim eleSecondTd As HtmlParser.HtmlElement = CType(CType(node, HtmlParser.HtmlElement).Nodes.FindByAttributeName("width"), HtmlParser.HtmlElementIndexer)(1)
                    _DaysRange = GetQuoteRangeValue(eleFirstTd, eleSecondTd)
                ElseIf (name.Text.Contains("Contract range:") And CType(node, HtmlParser.HtmlElement).Nodes.FindByAttributeName("width").Count > 1) Then
                    Dim eleFirstTd As HtmlParser.HtmlElement = CType(CType(node, HtmlParser.HtmlElement).Nodes.FindByAttributeName("width"), HtmlParser.HtmlElementIndexer)(0)
                    Dim eleSecondTd As HtmlParser.HtmlElement = CType(CType(node, HtmlParser.HtmlElement).Nodes.FindByAttributeName("width"), HtmlParser.HtmlElementIndexer)(1)
                    _ContractRange = GetQuoteRangeValue(eleFirstTd, eleSecondTd)
                ElseIf (name.Text.Contains("Volume:") And CType(node, HtmlParser.HtmlElement).Nodes.FindByName("span", True).Count > 0) Then
                    Dim element As HtmlParser.HtmlElement = CType(CType(node, HtmlParser.HtmlElement).Nodes.FindByName("span", True), HtmlParser.HtmlElementIndexer)(0)
                    ' GetNumberValue returns 0 only for a Nothing element. Otherwise the cell text
                    ' goes to Utils.ToNumber.
                    _Volume = GetNumberValue(element)
                ElseIf (name.Text.Contains("Open Interest:") And CType(node, HtmlParser.HtmlElement).Nodes.FindByName("td").Count > 0) Then
                    Dim element As HtmlParser.HtmlElement = CType(CType(node, HtmlParser.HtmlElement).Nodes.FindByName("td"), HtmlParser.HtmlElementIndexer)(0)
                    ' Open Interest is tested after "Volume:", so a header containing both labels
                    ' sets only _Volume.
                    _OpenInterest = GetNumberValue(element)
                End If
            End If
        Next
    End Sub
#End Region
End Class
End Namespace
