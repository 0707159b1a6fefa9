Imports HtmlParser

Namespace Api.Data
    ''' <summary>
    ''' Snapshot of a commodity page built from two header/value tables. Fields whose row is missing
    ''' keep their defaults.
    ''' </summary>
    Public Class SnapShotCommodity
        Inherits SnapShotQuote
        ''' <summary>
        ''' Holds a commodity quote whose fields are filled once, during construction, and then
        ''' exposed through read-only properties that have no setters. Each constructor sets
        ''' FullName and walks the first table for open, previous settlement, bid and ask. It then
        ''' walks the second table for day range, volume, open interest and expiry. The two walks
        ''' write disjoint fields, so neither overwrites the other. Both match rows by a substring
        ''' of the row's first th cell, then convert the chosen cell with the base class's
        ''' GetNumberValue, GetQuoteRangeValue or GetQuoteExpDateValue.
        ''' </summary>
        Public ReadOnly Property LastTrade() As Decimal
            Get
                Return m_LastTrade
            End Get
        End Property
        Private m_LastTrade As Decimal
        Public ReadOnly Property PrevSettlement() As Decimal
            Get
                Return m_PrevSettlement
            End Get
        End Property
        Private m_PrevSettlement As Decimal
        Public ReadOnly Property Bid() As Decimal
            Get
                Return m_Bid
            End Get
        End Property
        Private m_Bid As Decimal
        Public ReadOnly Property Ask() As Decimal
            Get
                Return m_Ask
            End Get
        End Property
        Private m_Ask As Decimal
        Public ReadOnly Property Open() As Decimal
            Get
                Return m_Open
            End Get
        End Property
        Private m_Open As Decimal
        Public ReadOnly Property DaysRange() As String
            Get
                Return m_DaysRange
            End Get
        End Property
        Private m_DaysRange As String = String.Empty
        Public ReadOnly Property Volume() As Decimal
            Get
                Return m_Volume
            End Get
        End Property
        Private m_Volume As Decimal
        Public ReadOnly Property OpenInterest() As Decimal
            Get
                Return m_OpenInterest
            End Get
        End Property
        Private m_OpenInterest As Decimal
        Public ReadOnly Property ExpDate() As Date
            Get
                Return m_ExpDate
            End Get
        End Property
        ''' <summary>
        ''' ExpDate stays at Date's default, 1 January 0001, when no expiry row is found. Check it
        ''' before using it as a real date.
        ''' </summary>
        Private m_ExpDate As Date

        ''' <summary>
        ''' A Nothing table is skipped, leaving its four fields at 0, empty or the default date. No
        ''' ByRef argument is assigned here or in the table walks, so the caller's variables come
        ''' back unchanged.
        ''' </summary>
        Public Sub New(ByRef cfullName As String, ByRef firstTable As HtmlElement, ByRef secondTable As HtmlElement)
            MyBase.New()
            Me.FullName = cfullName
            CreateFirstTable(firstTable)
            CreateSecondTable(secondTable)
        End Sub
        ''' <summary>
        ''' LastTrade is set only here, because no table row fills it.
        ''' </summary>
        Public Sub New(ByRef cfullName As String, ByRef cLastPrice As Decimal, ByRef cChange As Decimal, ByRef cPercentChange As String, ByRef cTradeTime As Date, ByRef firstTable As HtmlElement, ByRef secondTable As HtmlElement)
            MyBase.New()
            Me.FullName = cfullName
            m_LastTrade = cLastPrice
            Me.Change = cChange
            ' PercentChange takes the caller's string through the base GetValue, while Change is
            ' assigned the Decimal as given. Both are set before the tables are read, and no table
            ' branch touches them.
            Me.PercentChange = MyBase.GetValue(cPercentChange)
            Me.TradeTime = cTradeTime
            ' The tables are read after the passed-in values. Neither walk sets FullName,
            ' LastTrade, Change, PercentChange or TradeTime, so this order does not change the
            ' result.
            CreateFirstTable(firstTable)
            CreateSecondTable(secondTable)
        End Sub
        ''' <summary>
        ''' Rows must be element nodes, because CType throws otherwise. Open and previous settlement
        ''' are tested before bid and ask, and a label that matches an earlier key never reaches the
        ''' later branches.
        ''' </summary>
        Private Sub CreateFirstTable(ByRef s As HtmlElement)
            If s IsNot Nothing Then
                Dim i As HtmlNode
                ' Rows are visited in document order, so when two rows match the same key, the
                ' later row's value is the one kept.
                For Each i In s.Nodes
                    Dim data As HtmlElement = CType(CType(i, HtmlElement).Nodes.FindByName(MyLiterals.th)(0), HtmlElement)
                    If data IsNot Nothing Then
                        ' Open is read from the row's first td. With And, the label test and the
                        ' td count both run for every row, and the Count > 0 check keeps the (0)
                        ' index from running on a row without td cells.
                        If data.Text.Contains(MyLiterals.vsOpen) And CType(i, HtmlElement).Nodes.FindByName(MyLiterals.td).Count > 0 Then
                            Dim node As HtmlElement = CType(CType(i, HtmlElement).Nodes.FindByName(MyLiterals.td)(0), HtmlElement)
                            m_Open = MyBase.GetNumberValue(node)
                        ElseIf data.Text.Contains(MyLiterals.vsPrevSettlement) And CType(i, HtmlElement).Nodes.FindByName(MyLiterals.span).Count > 0 Then
                            Dim node As HtmlElement = CType(CType(i, HtmlElement).Nodes.FindByName(MyLiterals.span, True)(0), HtmlElement)
                            m_PrevSettlement = MyBase.GetNumberValue(node)
                        ElseIf data.Text.Contains(MyLiterals.vsBid) And CType(i, HtmlElement).Nodes.FindByName(MyLiterals.span, True).Count > 0 Then
                            Dim node As HtmlElement = CType(CType(i, HtmlElement).Nodes.FindByName(MyLiterals.span, True)(0), HtmlElement)
                            ' Bid and ask are each taken from the first span returned by
                            ' FindByName with True, so any later span in the row is ignored and no
                            ' size is read.
                            m_Bid = MyBase.GetNumberValue(node)
                        ElseIf data.Text.Contains(MyLiterals.vsAsk) And CType(i, HtmlElement).Nodes.FindByName(MyLiterals.span, True).Count > 0 Then
                            Dim node As HtmlElement = CType(CType(i, HtmlElement).Nodes.FindByName(MyLiterals.span, True)(0), HtmlElement)
                            m_Ask = MyBase.GetNumberValue(node)
                        End If
                    End If
                Next
            End If
        End Sub
        ''' <summary>
        ''' Volume is read from the first td here, while open interest and expiry come from the
        ''' first span.
        ''' </summary>
        Private Sub CreateSecondTable(ByRef s As HtmlElement)
            If s IsNot Nothing Then
                Dim i As HtmlNode
                ' Each row is matched on its own, and it fills at most one field because the tests
                ' form an ElseIf chain.
                For Each i In s.Nodes
                    Dim data As HtmlElement = CType(CType(i, HtmlElement).Nodes.FindByName(MyLiterals.th)(0), HtmlElement)
                    If data IsNot Nothing Then
                        ' The day range needs at least two elements carrying vnclass. The first
                        ' and second are passed to GetQuoteRangeValue in that order, so a row with
                        ' only one such element leaves DaysRange empty.
                        If data.Text.Contains(MyLiterals.vsDayRange) And CType(i, HtmlElement).Nodes.FindByAttributeName(MyLiterals.vnclass).Count > 1 Then
                            Dim node As HtmlElement = CType(CType(i, HtmlElement).Nodes.FindByAttributeName(MyLiterals.vnclass)(0), HtmlElement)
                            Dim node1 As HtmlElement = CType(CType(i, HtmlElement).Nodes.FindByAttributeName(MyLiterals.vnclass)(1), HtmlElement)
                            m_DaysRange = MyBase.GetQuoteRangeValue(node, node1)
                        ElseIf data.Text.Contains(MyLiterals.vsVol) And CType(i, HtmlElement).Nodes.FindByName(MyLiterals.td).Count > 0 Then
                            Dim node As HtmlElement = CType(CType(i, HtmlElement).Nodes.FindByName(MyLiterals.td)(0), HtmlElement)
                            m_Volume = MyBase.GetNumberValue(node)
                        ElseIf data.Text.Contains(MyLiterals.vsOpenInterest) And CType(i, HtmlElement).Nodes.FindByName(MyLiterals.span, True).Count > 0 Then
                            Dim node As HtmlElement = CType(CType(i, HtmlElement).Nodes.FindByName(MyLiterals.span, True)(0), HtmlElement)
                            m_OpenInterest = MyBase.GetNumberValue(node)
                        ElseIf data.Text.Contains(MyLiterals.vsExpDate) And CType(i, HtmlElement).Nodes.FindByName(MyLiterals.span, True).Count > 0 Then
                            Dim node As HtmlElement = CType(CType(i, HtmlElement).Nodes.FindByName(MyLiterals.span, True)(0), HtmlElement)
                            ' Converting the expiry span is left to GetQuoteExpDateValue, and
                            ' nothing further is checked here, so whatever Date it returns becomes
                            ' ExpDate.
                            m_ExpDate = MyBase.GetQuoteExpDateValue(node)
                        End If
                    End If
                Next
            End If
        End Sub
    End Class
End Namespace
