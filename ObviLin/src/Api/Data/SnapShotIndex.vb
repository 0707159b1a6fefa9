' Builds an index snapshot from a name, optional headline values and two HTML tables whose rows
' pair a header cell with value cells. Each constructor sets the name (the longer form also sets
' the index value, change, percent change and trade time), then scans the first table for previous
' close and open and the second for the day's range and 52-week range. All cell text goes through
' the base class helpers, which turn a Nothing element into 0 or an empty string.
Namespace Api.Data
Public Class SnapShotIndex
    Inherits SnapShotQuote

    ''' <summary>
    ''' Only the table-derived values are filled here, so IndexValue and Change stay 0, TradeTime
    ''' keeps DateTime's default and PercentChange stays empty.
    ''' </summary>
    Sub New(ByRef cfullName As String, ByRef firstTable As HtmlParser.HtmlElement, ByRef secondTable As HtmlParser.HtmlElement)
        Me.FullName = cfullName
        _initFirstTable(firstTable)
        _initSecondTable(secondTable)
    End Sub

    Sub New(ByRef cfullName As String, _
            ByRef cIndexValue As Decimal, _
            ByRef cChange As Decimal, _
            ByRef cPercentChange As String, _
            ByRef cTradeTime As DateTime, ByRef firstTable As HtmlParser.HtmlElement, ByRef secondTable As HtmlParser.HtmlElement)
        Me.FullName = cfullName
        _IndexValue = cIndexValue
        Me.Change = cChange
        ' This resolves to the string overload of GetValue: text containing "N/A" becomes empty
        ' and " B"/" M" suffixes are dropped, so "1.5 M" becomes "1.5"; a Nothing argument would
        ' throw on Contains.
        Me.PercentChange = getValue(cPercentChange)
        Me.TradeTime = cTradeTime
        _initFirstTable(firstTable)
        _initSecondTable(secondTable)
    End Sub

#Region "property"
    Private _IndexValue As Decimal
    Private _PrevClose As Decimal
    Private _Open As Decimal
    ''' <summary>
    ''' The ranges stay empty when their row is missing, while missing numbers read as 0.
    ''' </summary>
    Private _DaysRange As String = String.Empty
    Private _FivtyTwoWeekRange As String = String.Empty
    Public ReadOnly Property IndexValue() As Decimal
        Get
            Return _IndexValue
        End Get
    End Property

    Public ReadOnly Property PrevClose() As Decimal
        Get
            Return _PrevClose
        End Get
    End Property

    Public ReadOnly Property Open() As Decimal
        Get
            Return _Open
        End Get
    End Property

    Public ReadOnly Property DaysRange() As String
        Get
            Return _DaysRange
        End Get
    End Property

    Public ReadOnly Property FivtyTwoWeekRange() As String
        Get
            Return _FivtyTwoWeekRange
        End Get
    End Property
#End Region


#Region "private method"
    ''' <summary>
    ''' Each row's first th is the label and its first td is the value. A Nothing table leaves the
    ''' fields untouched, and a repeated label lets the later row win. Every child node must be an
    ''' HtmlElement, or CType throws InvalidCastException.
    ''' </summary>
    Private Sub _initFirstTable(ByRef s As HtmlParser.HtmlElement)
        If (s Is Nothing) Then
            Return
        End If
        For Each node As HtmlParser.HtmlNode In s.Nodes
            Dim name As HtmlParser.HtmlElement = CType(CType(node, HtmlParser.HtmlElement).Nodes.FindByName("th"), HtmlParser.HtmlElementIndexer)(0)
            If (Not name Is Nothing) Then
                ' Labels match by substring, and the td count guard keeps the index 0 lookup in
                ' range.
                If (name.Text.Contains("Prev Close:") And CType(node, HtmlParser.HtmlElement).Nodes.FindByName("td").Count > 0) Then
                    Dim eleTd As HtmlParser.HtmlElement = CType(CType(node, HtmlParser.HtmlElement).Nodes.FindByName("td"), HtmlParser.HtmlElementIndexer)(0)
                    _PrevClose = GetNumberValue(eleTd)
                ElseIf (name.Text.Contains("Open:") And CType(node, HtmlParser.HtmlElement).Nodes.FindByName("td").Count > 0) Then
                    Dim eleTd As HtmlParser.HtmlElement = CType(CType(node, HtmlParser.HtmlElement).Nodes.FindByName("td"), HtmlParser.HtmlElementIndexer)(0)
                    _Open = GetNumberValue(eleTd)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Each range row carries two value cells. Day's Range takes the first two elements with a
    ''' width attribute, and 52 week range takes the first two span elements returned by FindByName
    ''' with True. Both branches require more than one match before reading index 1.
    ''' </summary>
    Private Sub _initSecondTable(ByRef s As HtmlParser.HtmlElement)
        If (s Is Nothing) Then
            Return
        End If
        For Each node As HtmlParser.HtmlNode In s.Nodes
            Dim name As HtmlParser.HtmlElement = CType(CType(node, HtmlParser.HtmlElement).Nodes.FindByName("th"), HtmlParser.HtmlElementIndexer)(0)
            If (Not name Is Nothing) Then
                If (name.Text.Contains("Day's Range:") And CType(node, HtmlParser.HtmlElement).Nodes.FindByAttributeName("width").Count > 1) Then
                    Dim eleFirstTd As HtmlParser.HtmlElement = CType(CType(node, HtmlParser.HtmlElement).Nodes.FindByAttributeName("width"), HtmlParser.HtmlElementIndexer)(0)
                    Dim eleSecondTd As HtmlParser.HtmlElement = CType(CType(node, HtmlParser.HtmlElement).Nodes.FindByAttributeName("width"), HtmlParser.HtmlElementIndexer)(1)
                    ' For example, cells "10.5" and "11.2" give "10.5 - 11.2".
                    _DaysRange = GetQuoteRangeValue(eleFirstTd, eleSecondTd)
                ElseIf (name.Text.Contains("52 week range:") And CType(node, HtmlParser.HtmlElement).Nodes.FindByName("span", True).Count > 1) Then
                    Dim eleFirstTd As HtmlParser.HtmlElement = CType(CType(node, HtmlParser.HtmlElement).Nodes.FindByName("span", True), HtmlParser.HtmlElementIndexer)(0)
                    Dim eleSecondTd As HtmlParser.HtmlElement = CType(CType(node, HtmlParser.HtmlElement).Nodes.FindByName("span", True), HtmlParser.HtmlElementIndexer)(1)
                    _FivtyTwoWeekRange = GetQuoteRangeValue(eleFirstTd, eleSecondTd)
                End If
            End If
        Next
    End Sub
#End Region


End Class
End Namespace
