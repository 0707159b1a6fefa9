Imports HtmlParser

Namespace Api.Data
    ''' <summary>
    ''' Snapshot of a currency page built from two header/value tables. Only bid, ask, previous
    ''' close, open and the two ranges are read from them.
    ''' </summary>
    Public Class SnapShotCurrency
        Inherits SnapShotQuote
        ''' <summary>
        ''' Holds a currency quote whose fields are filled during construction and then exposed only
        ''' through read-only properties. Each constructor sets FullName and walks the first table
        ''' for bid, ask, previous close and open. It then walks the second table for the day range
        ''' and the 52-week range, converting cells with the base class's GetNumberValue or
        ''' GetQuoteRangeValue. The two walks write disjoint fields, so their order does not change
        ''' the result. The seven-argument form also stores a last price, change, percent change and
        ''' trade time before either table is read.
        ''' </summary>
        Public ReadOnly Property LastTrade() As Decimal
            Get
                Return _LastTrade
            End Get
        End Property

        Private _LastTrade As Decimal
        Public ReadOnly Property Bid() As Decimal
            Get
                Return _Bid
            End Get
        End Property

        Private _Bid As Decimal
        Public ReadOnly Property Ask() As Decimal
            Get
                Return _Ask
            End Get
        End Property

        Private _Ask As Decimal
        Public ReadOnly Property PrevClose() As Decimal
            Get
                Return _PrevClose
            End Get
        End Property

        Private _PrevClose As Decimal
        Public ReadOnly Property Open() As Decimal
            Get
                Return _Open
            End Get
        End Property

        Private _Open As Decimal
        Public ReadOnly Property DaysRange() As String
            Get
                Return _DaysRange
            End Get
        End Property

        Private _DaysRange As String = String.Empty
        Public ReadOnly Property FivtyTwoWeekRange() As String
            Get
                Return _FivtyTwoWeekRange
            End Get
        End Property

        Private _FivtyTwoWeekRange As String = String.Empty
        ''' <summary>
        ''' A Nothing table is skipped, so its fields stay at 0 or empty. This form does not set
        ''' LastTrade, Change, PercentChange or TradeTime.
        ''' </summary>
        Public Sub New(ByRef cfullName As String, ByRef firstTable As HtmlElement, ByRef secondTable As HtmlElement)
            MyBase.New()
            Me.FullName = cfullName
            CreateFirstTable(firstTable)
            CreateSecondTable(secondTable)
        End Sub
        ''' <summary>
        ''' LastTrade is set only by this constructor, because no table branch fills it. The
        ''' three-argument form leaves it at 0.
        ''' </summary>
        Public Sub New(ByRef cfullName As String, ByRef cLastPrice As Decimal, ByRef cChange As Decimal, ByRef cPercentChange As String, cTradeTime As Date, ByRef firstTable As HtmlElement, ByRef secondTable As HtmlElement)
            MyBase.New()
            Me.FullName = cfullName
            _LastTrade = cLastPrice
            Me.Change = cChange
            ' The percent change string passes through the base GetValue, while Change keeps the
            ' Decimal as given. cTradeTime is taken by value, unlike the other arguments, which
            ' makes no difference because none of them is reassigned.
            Me.PercentChange = MyBase.GetValue(cPercentChange)
            Me.TradeTime = cTradeTime
            ' No table branch writes _LastTrade, FullName or the base change fields, so reading
            ' the tables after them cannot overwrite the passed-in values.
            CreateFirstTable(firstTable)
            CreateSecondTable(secondTable)
        End Sub
        ''' <summary>
        ''' Rows must be element nodes, because CType throws otherwise. The first matching label
        ''' substring wins, and a repeated label overwrites the earlier value.
        ''' </summary>
        Private Sub CreateFirstTable(ByRef s As HtmlElement)
            If s IsNot Nothing Then
                Dim i As HtmlNode
                ' Rows are walked in document order, and each row sets at most one field because
                ' the tests form an ElseIf chain.
                For Each i In s.Nodes
                    Dim data As HtmlElement = CType(CType(i, HtmlElement).Nodes.FindByName(MyLiterals.th)(0), HtmlElement)
                    If data IsNot Nothing Then
                        ' Unlike the ETF table, bid and ask need only one span here and read no
                        ' size.
                        If data.Text.Contains(MyLiterals.vsBid) And CType(i, HtmlElement).Nodes.FindByName(MyLiterals.span, True).Count > 0 Then
                            ' A bid row with several spans still reads only the first span, and
                            ' the later spans are ignored.
                            Dim node As HtmlElement = CType(CType(i, HtmlElement).Nodes.FindByName(MyLiterals.span, True)(0), HtmlElement)
                            _Bid = MyBase.GetNumberValue(node)
                        ElseIf data.Text.Contains(MyLiterals.vsAsk) And CType(i, HtmlElement).Nodes.FindByName(MyLiterals.span, True).Count > 0 Then
                            Dim node As HtmlElement = CType(CType(i, HtmlElement).Nodes.FindByName(MyLiterals.span, True)(0), HtmlElement)
                            _Ask = MyBase.GetNumberValue(node)
                        ElseIf data.Text.Contains(MyLiterals.vsPrevClose) And CType(i, HtmlElement).Nodes.FindByName(MyLiterals.td).Count > 0 Then
                            Dim node As HtmlElement = CType(CType(i, HtmlElement).Nodes.FindByName(MyLiterals.td)(0), HtmlElement)
                            _PrevClose = MyBase.GetNumberValue(node)
                        ElseIf data.Text.Contains(MyLiterals.vsOpen) And CType(i, HtmlElement).Nodes.FindByName(MyLiterals.td).Count > 0 Then
                            Dim node As HtmlElement = CType(CType(i, HtmlElement).Nodes.FindByName(MyLiterals.td)(0), HtmlElement)
                            _Open = MyBase.GetNumberValue(node)
                        End If
                    End If
                Next
            End If
        End Sub
        Private Sub CreateSecondTable(ByRef s As HtmlElement)
            ' A Nothing table leaves both range strings empty. Otherwise every direct child must
            ' be an element row, as in CreateFirstTable.
            If s IsNot Nothing Then
                Dim i As HtmlNode
                For Each i In s.Nodes
                    Dim data As HtmlElement = CType(CType(i, HtmlElement).Nodes.FindByName(MyLiterals.th)(0), HtmlElement)
                    If data IsNot Nothing Then
                        ' The day range needs two vnclass-attributed elements and the 52-week
                        ' range needs two spans. With fewer, the field stays empty.
                        If data.Text.Contains(MyLiterals.vsDayRange) And CType(i, HtmlElement).Nodes.FindByAttributeName(MyLiterals.vnclass).Count > 1 Then
                            Dim node As HtmlElement = CType(CType(i, HtmlElement).Nodes.FindByAttributeName(MyLiterals.vnclass)(0), HtmlElement)
                            Dim node1 As HtmlElement = CType(CType(i, HtmlElement).Nodes.FindByAttributeName(MyLiterals.vnclass)(1), HtmlElement)
                            Me._DaysRange = MyBase.GetQuoteRangeValue(node, node1)
                        ElseIf data.Text.Contains(MyLiterals.vs52WeekRange) And CType(i, HtmlElement).Nodes.FindByName(MyLiterals.span, True).Count > 1 Then
                            Dim node As HtmlElement = CType(CType(i, HtmlElement).Nodes.FindByName(MyLiterals.span, True)(0), HtmlElement)
                            Dim node1 As HtmlElement = CType(CType(i, HtmlElement).Nodes.FindByName(MyLiterals.span, True)(1), HtmlElement)
                            Me._FivtyTwoWeekRange = MyBase.GetQuoteRangeValue(node, node1)
                        End If
                    End If
                Next
            End If
        End Sub
    End Class
End Namespace
