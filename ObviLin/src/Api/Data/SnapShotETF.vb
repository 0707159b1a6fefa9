' Builds an ETF snapshot from two HTML summary tables. Each table row is scanned, and the text of
' its th header is matched against known labels to decide which td or span cells hold the value. A
' constructor sets the name, and optionally the caller's last price, change, percent change and
' trade time, then runs CreateFirstTable and CreateSecondTable. Cell contents become numbers or
' text through the base SnapShotQuote helpers GetNumberValue, GetValue and GetQuoteRangeValue.
' Each field here is read-only to callers and is written only during construction.
Imports HtmlParser

Namespace Api.Data
    Public Class SnapShotETF
        Inherits SnapShotQuote
        Public ReadOnly Property Open() As Decimal
            Get
                Return m_Open
            End Get
        End Property
        Private m_Open As Decimal
        Public ReadOnly Property Volume() As Decimal
            Get
                Return m_Volume
            End Get
        End Property
        Private m_Volume As Decimal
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
        Public ReadOnly Property DaysRange() As String
            Get
                Return m_DaysRange
            End Get
        End Property
        Private m_DaysRange As String = String.Empty
        Public ReadOnly Property PreviousClose() As Decimal
            Get
                Return m_PreviousClose
            End Get
        End Property
        Private m_PreviousClose As Decimal
        Public ReadOnly Property BidSize() As Decimal
            Get
                Return m_BidSize
            End Get
        End Property
        Private m_BidSize As Decimal
        Public ReadOnly Property AskSize() As Decimal
            Get
                Return m_AskSize
            End Get
        End Property
        Private m_AskSize As Decimal
        Public ReadOnly Property AvgVolume() As Decimal
            Get
                Return m_AvgVolume
            End Get
        End Property
        Private m_AvgVolume As Decimal
        Public ReadOnly Property Last() As Decimal
            Get
                Return m_Last
            End Get
        End Property
        ''' <summary>
        ''' Set only by the second constructor, and the first constructor leaves Last at 0.
        ''' </summary>
        Private m_Last As Decimal
        Public ReadOnly Property Nav() As Decimal
            Get
                Return m_Nav
            End Get
        End Property
        Private m_Nav As Decimal
        Public ReadOnly Property YTDReturn() As String
            Get
                Return m_YTDReturn
            End Get
        End Property
        Private m_YTDReturn As String = String.Empty
        Public ReadOnly Property NetAssets() As String
            Get
                Return m_NetAssets
            End Get
        End Property
        Private m_NetAssets As String = String.Empty
        Public ReadOnly Property PE() As Decimal
            Get
                Return m_PE
            End Get
        End Property
        Private m_PE As Decimal
        Public ReadOnly Property Yield() As String
            Get
                Return m_Yield
            End Get
        End Property
        Private m_Yield As String = String.Empty
        Public ReadOnly Property FivtyTwoWeekRange() As String
            Get
                Return m_FivtyTwoWeekRange
            End Get
        End Property
        Private m_FivtyTwoWeekRange As String = String.Empty

        ''' <summary>
        ''' Takes only the name, so Last, Change, PercentChange and TradeTime are not set here, and
        ''' the two tables fill the rest.
        ''' </summary>
        Public Sub New(ByRef cfullName As String, ByRef firstTable As HtmlElement, ByRef secondTable As HtmlElement)
            MyBase.New()
            Me.FullName = cfullName
            ' The two tables fill disjoint fields, so calling order does not change the result,
            ' and a label found in the other table is ignored.
            CreateFirstTable(firstTable)
            CreateSecondTable(secondTable)
        End Sub
        ''' <summary>
        ''' The caller supplies the live price figures, and m_Last is written directly because Last
        ''' has no setter in this class.
        ''' </summary>
        Public Sub New(ByRef cfullName As String, ByRef cLastPrice As Decimal, ByRef cChange As Decimal, ByRef cPercentChange As String, ByRef cTradeTime As Date, ByRef firstTable As HtmlElement, ByRef secondTable As HtmlElement)
            MyBase.New()
            Me.FullName = cfullName
            m_Last = cLastPrice
            Me.Change = cChange
            ' The percent change text passes through the base GetValue before it is stored.
            Me.PercentChange = MyBase.GetValue(cPercentChange)
            Me.TradeTime = cTradeTime
            CreateFirstTable(firstTable)
            CreateSecondTable(secondTable)
        End Sub
        ''' <summary>
        ''' A Nothing table leaves every field unchanged. Each direct child of the table is cast to
        ''' HtmlElement and treated as one row, and the row's first th gives the label text.
        ''' </summary>
        Private Sub CreateFirstTable(ByRef s As HtmlElement)
            If s IsNot Nothing Then
                Dim i As HtmlNode
                ' A label seen in more than one row ends up with the value from the last such row,
                ' since each match overwrites the field.
                For Each i In s.Nodes
                    Dim data As HtmlElement = CType(CType(i, HtmlElement).Nodes.FindByName(MyLiterals.th)(0), HtmlElement)
                    If data IsNot Nothing Then
                        ' The If/ElseIf chain is checked from top to bottom using Contains, so the
                        ' first label found in the header wins. The cell count is part of each
                        ' test, so a matching row with too few cells falls through to the later
                        ' labels and is skipped if none of them match.
                        If data.Text.Contains(MyLiterals.vsPrevClose) And CType(i, HtmlElement).Nodes.FindByName(MyLiterals.td).Count > 0 Then
                            Dim node As HtmlElement = CType(CType(i, HtmlElement).Nodes.FindByName(MyLiterals.td)(0), HtmlElement)
                            m_PreviousClose = MyBase.GetNumberValue(node)
                        ElseIf data.Text.Contains(MyLiterals.vsOpen) And CType(i, HtmlElement).Nodes.FindByName(MyLiterals.td).Count > 0 Then
                            Dim node As HtmlElement = CType(CType(i, HtmlElement).Nodes.FindByName(MyLiterals.td)(0), HtmlElement)
                            m_Open = MyBase.GetNumberValue(node)
                        ElseIf data.Text.Contains(MyLiterals.vsBid) And CType(i, HtmlElement).Nodes.FindByName(MyLiterals.span, True).Count > 1 Then
                            Dim node As HtmlElement = CType(CType(i, HtmlElement).Nodes.FindByName(MyLiterals.span, True)(0), HtmlElement)
                            Dim node2 As HtmlElement = CType(CType(i, HtmlElement).Nodes.FindByName(MyLiterals.span, True)(1), HtmlElement)
                            m_Bid = MyBase.GetNumberValue(node)
                            m_BidSize = MyBase.GetNumberValue(node2)
                        ElseIf data.Text.Contains(MyLiterals.vsAsk) And CType(i, HtmlElement).Nodes.FindByName(MyLiterals.span, True).Count > 1 Then
                            Dim node As HtmlElement = CType(CType(i, HtmlElement).Nodes.FindByName(MyLiterals.span, True)(0), HtmlElement)
                            Dim node2 As HtmlElement = CType(CType(i, HtmlElement).Nodes.FindByName(MyLiterals.span, True)(1), HtmlElement)
                            m_Ask = MyBase.GetNumberValue(node)
                            m_AskSize = MyBase.GetNumberValue(node2)
                        ElseIf data.Text.Contains(MyLiterals.vsNav) And CType(i, HtmlElement).Nodes.FindByName(MyLiterals.td).Count > 0 Then
                            Dim node As HtmlElement = CType(CType(i, HtmlElement).Nodes.FindByName(MyLiterals.td)(0), HtmlElement)
                            m_Nav = MyBase.GetNumberValue(node)
                        ElseIf data.Text.Contains(MyLiterals.vsNetAssets) And CType(i, HtmlElement).Nodes.FindByName(MyLiterals.td).Count > 0 Then
                            Dim node As HtmlElement = CType(CType(i, HtmlElement).Nodes.FindByName(MyLiterals.td)(0), HtmlElement)
                            m_NetAssets = MyBase.GetValue(node)
                        ElseIf data.Text.Contains(MyLiterals.vsYtdReturn) And CType(i, HtmlElement).Nodes.FindByName(MyLiterals.td).Count > 0 Then
                            Dim node As HtmlElement = CType(CType(i, HtmlElement).Nodes.FindByName(MyLiterals.td)(0), HtmlElement)
                            m_YTDReturn = MyBase.GetValue(node)
                        End If
                    End If
                Next
            End If
        End Sub
        ''' <summary>
        ''' Walks the second table the same way as CreateFirstTable, with the same first-match,
        ''' fall-through and last-row-wins rules.
        ''' </summary>
        Private Sub CreateSecondTable(ByRef s As HtmlElement)
            If s IsNot Nothing Then
                Dim i As HtmlNode
                For Each i In s.Nodes
                    Dim data As HtmlElement = CType(CType(i, HtmlElement).Nodes.FindByName(MyLiterals.th)(0), HtmlElement)
                    If data IsNot Nothing Then
                        ' The day's range takes the first two nodes matched by
                        ' FindByAttributeName(MyLiterals.vnclass) and passes them to
                        ' GetQuoteRangeValue in document order as its two ends.
                        If data.Text.Contains(MyLiterals.vsDayRange) And CType(i, HtmlElement).Nodes.FindByAttributeName(MyLiterals.vnclass).Count > 1 Then
                            Dim node As HtmlElement = CType(CType(i, HtmlElement).Nodes.FindByAttributeName(MyLiterals.vnclass)(0), HtmlElement)
                            Dim node1 As HtmlElement = CType(CType(i, HtmlElement).Nodes.FindByAttributeName(MyLiterals.vnclass)(1), HtmlElement)
                            m_DaysRange = MyBase.GetQuoteRangeValue(node, node1)
                        ElseIf data.Text.Contains(MyLiterals.vs52WeekRange) And CType(i, HtmlElement).Nodes.FindByName(MyLiterals.span, True).Count > 1 Then
                            Dim node As HtmlElement = CType(CType(i, HtmlElement).Nodes.FindByName(MyLiterals.span, True)(0), HtmlElement)
                            Dim node1 As HtmlElement = CType(CType(i, HtmlElement).Nodes.FindByName(MyLiterals.span, True)(1), HtmlElement)
                            m_FivtyTwoWeekRange = MyBase.GetQuoteRangeValue(node, node1)
                        ElseIf data.Text.Contains(MyLiterals.vsVol) And CType(i, HtmlElement).Nodes.FindByName(MyLiterals.span, True).Count > 0 Then
                            Dim node As HtmlElement = CType(CType(i, HtmlElement).Nodes.FindByName(MyLiterals.span, True)(0), HtmlElement)
                            m_Volume = MyBase.GetNumberValue(node)
                        ElseIf data.Text.Contains(MyLiterals.vsAvgVol) And CType(i, HtmlElement).Nodes.FindByName(MyLiterals.td).Count > 0 Then
                            Dim node As HtmlElement = CType(CType(i, HtmlElement).Nodes.FindByName(MyLiterals.td)(0), HtmlElement)
                            m_AvgVolume = MyBase.GetNumberValue(node)
                        ElseIf data.Text.Contains(MyLiterals.vsPE) And CType(i, HtmlElement).Nodes.FindByName(MyLiterals.td).Count > 0 Then
                            Dim node As HtmlElement = CType(CType(i, HtmlElement).Nodes.FindByName(MyLiterals.td)(0), HtmlElement)
                            m_PE = MyBase.GetNumberValue(node)
                        ElseIf data.Text.Contains(MyLiterals.vsYield) And CType(i, HtmlElement).Nodes.FindByName(MyLiterals.vnYieldCell).Count > 0 Then
                            Dim node As HtmlElement = CType(CType(i, HtmlElement).Nodes.FindByName(MyLiterals.vnYieldCell)(0), HtmlElement)
                            m_Yield = MyBase.GetValue(node)
                        End If
                    End If
                Next
            End If
        End Sub
    End Class
End Namespace
