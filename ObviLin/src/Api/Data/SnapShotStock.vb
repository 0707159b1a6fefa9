' Builds a stock snapshot from one of two sources: two HTML summary tables whose rows are matched
' by their label cell, or an XML quote document read by element name. The HTML constructors set
' FullName, and optionally the last price, change, percent change and trade time, then run
' ParseFirstTable and ParseSecondTable. Those two parsers fill separate sets of fields, so their
' relative order does not change the result. The XML constructor reads its fields one by one and
' stops at the first failure. Values are exposed through read-only properties, and fields that no
' source sets keep zero or an empty string.
Imports HtmlParser

Namespace Api.Data
    Public Class SnapShotStock
        Inherits SnapShotQuote
        Private m_Open As Decimal
        ''' <summary>
        ''' ReadOnly, so only a constructor may assign it. Only the XML constructor does so, which
        ''' means the table-based constructors leave High and Low at zero.
        ''' </summary>
        Private ReadOnly m_High As Decimal
        Private ReadOnly m_low As Decimal
        Private m_Volume As Decimal
        Private m_Bid As Decimal
        Private m_Ask As Decimal
        Private m_PE As Decimal
        ''' <summary>
        ''' String fields start empty rather than Nothing, so they read as empty when no table row
        ''' or XML element supplies them.
        ''' </summary>
        Private m_OneYearTargetPrice As String = String.Empty
        Private m_FivtyTwoWeekRange As String = String.Empty
        Private m_MarketCap As String = String.Empty
        Private m_DaysRange As String = String.Empty
        Private m_Eps As Decimal
        Private m_PreviousClose As Decimal
        Private m_BidSize As Decimal
        Private m_AskSize As Decimal
        Private m_AvgVolume As Decimal
        Private m_DivYield As String = String.Empty
        Private m_Last As Decimal
        Private m_Beta As Decimal


        ''' <summary>
        ''' Table-only constructor: Last, Change, PercentChange and TradeTime are not set here and
        ''' keep their defaults. Either table may be Nothing, and its fields then stay unset because
        ''' the parser exits at once.
        ''' </summary>
        Public Sub New(ByRef symbolFullName As String, ByRef firstTable As HtmlElement, ByRef secondTable As HtmlElement)
            FullName = symbolFullName
            ParseFirstTable(firstTable)
            ParseSecondTable(secondTable)
        End Sub

        ''' <summary>
        ''' Works like the table-only constructor but first stores quote values the caller already
        ''' has. The percent change text passes through GetValue before it is stored.
        ''' </summary>
        Public Sub New(ByRef symbolFullName As String, ByRef cLastPrice As Decimal, ByRef cChange As Decimal, ByRef cPercentChange As String, ByRef cTradeTime As Date, ByRef firstTable As HtmlElement, ByRef secondTable As HtmlElement)
            FullName = symbolFullName
            m_Last = cLastPrice
            Change = cChange
            PercentChange = GetValue(cPercentChange)
            TradeTime = cTradeTime
            ParseFirstTable(firstTable)
            ParseSecondTable(secondTable)
        End Sub

        ''' <summary>
        ''' Reads each field by element name through GetData, with all assignments inside one Try.
        ''' If any read or ToNumber call throws, the fields before it keep their values and the rest
        ''' stay at their defaults. For example, a failure on DaysHigh leaves FullName and Last set
        ''' but High, Low, Volume and all later fields zero or empty. No exception escapes the
        ''' constructor.
        ''' </summary>
        Public Sub New(ByRef doc As System.Xml.Linq.XDocument)


            Try

                FullName = GetData(doc, Title)
                m_Last = ToNumber(GetData(doc, LastTradePriceOnly))
                m_High = ToNumber(GetData(doc, DaysHigh))
                m_low = ToNumber(GetData(doc, DaysLow))
                m_Volume = ToNumber(GetData(doc, XmlVolume))
                m_AvgVolume = ToNumber(GetData(doc, AverageDailyVolume))
                m_MarketCap = GetData(doc, MarketCapitalization)

                m_Open = ToNumber(GetData(doc, XmlOpen))

                m_PreviousClose = ToNumber(GetData(doc, XmlPreviousClose))
                Change = GetData(doc, "change")
                ' The date and time elements are combined by FromGoogleDate, and the result is
                ' shifted to local time.
                TradeTime = FromGoogleDate(GetData(doc, LastTradeDate), GetData(doc, LastTradeTime)).ToLocalTime()

            Catch ex As Exception

            End Try

        End Sub

        ''' <summary>
        ''' Scans each row of the first table. A row's first td is its label, and the value sits in
        ''' a b or span element of the same row. Labels are matched with Contains, and only the
        ''' first ElseIf branch whose label matches and whose value element exists is applied.
        ''' </summary>
        Private Sub ParseFirstTable(ByRef s As HtmlElement)
            If s Is Nothing Then Exit Sub

            For Each element As HtmlNode In s.Nodes
                Dim firstElement As HtmlElement = CType(CType(element, HtmlElement).Nodes.FindByName(HtmlElements.td)(0), HtmlElement)
                If (Not (firstElement) Is Nothing) Then

                    ' If the label matches but the row has no b element, control falls through to
                    ' the later label tests instead of stopping. A row therefore sets a field only
                    ' when both the label test and the element test pass.
                    If (firstElement.Text.Contains(GmPreviousClose) And CType(element, HtmlElement).Nodes.FindByName(HtmlElements.b).Count > 0) Then ' if it has a child b meaning it has a value
                        Dim el As HtmlElement = CType(CType(element, HtmlElement).Nodes.FindByName(HtmlElements.b)(0), HtmlElement)
                        m_PreviousClose = GetNumberValue(el)
                    ElseIf (firstElement.Text.Contains(GmOpen) And CType(element, HtmlElement).Nodes.FindByName(HtmlElements.b).Count > 0) Then ' if it has a child b meaning it has a value
                        Dim el As HtmlElement = CType(CType(element, HtmlElement).Nodes.FindByName(HtmlElements.b)(0), HtmlElement)
                        m_Open = GetNumberValue(el)
                    ElseIf (firstElement.Text.Contains(GmBid) And CType(element, HtmlElement).Nodes.FindByName(HtmlElements.span, True).Count > 1) Then
                        Dim el1 As HtmlElement = CType(CType(element, HtmlElement).Nodes.FindByName(HtmlElements.span, True)(0), HtmlElement)
                        Dim el2 As HtmlElement = CType(CType(element, HtmlElement).Nodes.FindByName(HtmlElements.span, True)(1), HtmlElement)
                        m_Bid = GetNumberValue(el1)
                        m_BidSize = GetNumberValue(el2)
                    ElseIf (firstElement.Text.Contains(GmAsk) And CType(element, HtmlElement).Nodes.FindByName(HtmlElements.span, True).Count > 1) Then
                        Dim el1 As HtmlElement = CType(CType(element, HtmlElement).Nodes.FindByName(HtmlElements.span, True)(0), HtmlElement)
                        Dim el2 As HtmlElement = CType(CType(element, HtmlElement).Nodes.FindByName(HtmlElements.span, True)(1), HtmlElement)
                        m_Ask = GetNumberValue(el1)
                        m_AskSize = GetNumberValue(el2)
                    ElseIf (firstElement.Text.Contains(GmOneYearTargetPrice) And CType(element, HtmlElement).Nodes.FindByName(HtmlElements.b).Count > 0) Then
                        Dim el1 As HtmlElement = CType(CType(element, HtmlElement).Nodes.FindByName(HtmlElements.b)(0), HtmlElement)
                        ' Kept as text through GetValue rather than converted to a number.
                        m_OneYearTargetPrice = GetValue(el1)
                    ElseIf (firstElement.Text.Contains(GmBeta) And CType(element, HtmlElement).Nodes.FindByName(HtmlElements.b).Count > 0) Then
                        Dim el1 As HtmlElement = CType(CType(element, HtmlElement).Nodes.FindByName(HtmlElements.b)(0), HtmlElement)
                        m_Beta = GetNumberValue(el1)
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Walks the rows of the second table using the same first-cell label matching as
        ''' ParseFirstTable. The first matching label wins.
        ''' </summary>
        Private Sub ParseSecondTable(ByRef s As HtmlElement)
            If s Is Nothing Then Exit Sub

            For Each element As HtmlNode In s.Nodes
                Dim firstElement As HtmlElement = CType(CType(element, HtmlElement).Nodes.FindByName(HtmlElements.td)(0), HtmlElement)
                If (Not (firstElement) Is Nothing) Then
                    ' Day's Range row: the first two elements that carry a class attribute are the
                    ' two ends of the range, joined into one string by GetQuoteRangeValue.
                    If (firstElement.Text.Contains(GmDayRange) And CType(element, HtmlElement).Nodes.FindByAttributeName(HtmlAttributes.class).Count > 1) Then
                        Dim el1 As HtmlElement = CType(CType(element, HtmlElement).Nodes.FindByAttributeName(HtmlAttributes.class)(0), HtmlElement)
                        Dim el2 As HtmlElement = CType(CType(element, HtmlElement).Nodes.FindByAttributeName(HtmlAttributes.class)(1), HtmlElement)
                        m_DaysRange = GetQuoteRangeValue(el1, el2)
                    ElseIf (firstElement.Text.Contains(GM52WeekRange) And CType(element, HtmlElement).Nodes.FindByName(HtmlElements.span, True).Count > 1) Then
                        Dim el1 As HtmlElement = CType(CType(element, HtmlElement).Nodes.FindByName(HtmlElements.span, True)(0), HtmlElement)
                        Dim el2 As HtmlElement = CType(CType(element, HtmlElement).Nodes.FindByName(HtmlElements.span, True)(1), HtmlElement)
                        m_FivtyTwoWeekRange = GetQuoteRangeValue(el1, el2)
                    ElseIf (firstElement.Text.Contains(GmVolume) And CType(element, HtmlElement).Nodes.FindByName(HtmlElements.span, True).Count > 0) Then
                        Dim el1 As HtmlElement = CType(CType(element, HtmlElement).Nodes.FindByName(HtmlElements.span, True)(0), HtmlElement)
                        m_Volume = GetNumberValue(el1)
                    ElseIf (firstElement.Text.Contains(AvgVol) And CType(element, HtmlElement).Nodes.FindByName(HtmlElements.b).Count > 0) Then
                        Dim el1 As HtmlElement = CType(CType(element, HtmlElement).Nodes.FindByName(HtmlElements.b)(0), HtmlElement)
                        m_AvgVolume = GetNumberValue(el1)
                    ElseIf (firstElement.Text.Contains(GmMarketCap) And CType(element, HtmlElement).Nodes.FindByName(HtmlElements.span).Count > 0) Then
                        Dim el1 As HtmlElement = CType(CType(element, HtmlElement).Nodes.FindByName(HtmlElements.span)(0), HtmlElement)
                        m_MarketCap = GetValue(el1)
                    ElseIf (firstElement.Text.Contains(GmPe) And CType(element, HtmlElement).Nodes.FindByName(HtmlElements.b).Count > 0) Then
                        Dim el1 As HtmlElement = CType(CType(element, HtmlElement).Nodes.FindByName(HtmlElements.b)(0), HtmlElement)
                        m_PE = GetNumberValue(el1)
                    ElseIf (firstElement.Text.Contains(GmEps) And CType(element, HtmlElement).Nodes.FindByName(HtmlElements.b).Count > 0) Then
                        Dim el1 As HtmlElement = CType(CType(element, HtmlElement).Nodes.FindByName(HtmlElements.b)(0), HtmlElement)
                        m_Eps = GetNumberValue(el1)
                    ElseIf (firstElement.Text.Contains(DividendYield) And CType(element, HtmlElement).Nodes.FindByName(HtmlElements.b).Count > 0) Then
                        Dim el1 As HtmlElement = CType(CType(element, HtmlElement).Nodes.FindByName(HtmlElements.b)(0), HtmlElement)
                        m_DivYield = GetValue(el1)
                    End If
                End If
            Next
        End Sub

        Public ReadOnly Property Open() As Decimal
            Get
                Return m_Open
            End Get
        End Property

        ''' <summary>
        ''' Zero unless the XML constructor set it.
        ''' </summary>
        Public ReadOnly Property High() As Decimal
            Get
                Return m_High
            End Get
        End Property

        Public ReadOnly Property Low() As Decimal
            Get
                Return m_low
            End Get
        End Property

        Public ReadOnly Property Volume() As Decimal
            Get
                Return m_Volume
            End Get
        End Property

        Public ReadOnly Property Bid() As Decimal
            Get
                Return m_Bid
            End Get
        End Property

        Public ReadOnly Property Ask() As Decimal
            Get
                Return m_Ask
            End Get
        End Property

        Public ReadOnly Property PE() As Decimal
            Get
                Return m_PE
            End Get
        End Property

        Public ReadOnly Property OneYearTargetPrice() As String
            Get
                Return m_OneYearTargetPrice
            End Get
        End Property

        Public ReadOnly Property FivtyTwoWeekRange() As String
            Get
                Return m_FivtyTwoWeekRange
            End Get
        End Property

        Public ReadOnly Property MarketCap() As String
            Get
                Return m_MarketCap
            End Get
        End Property

        Public ReadOnly Property DaysRange() As String
            Get
                Return m_DaysRange
            End Get
        End Property

        Public ReadOnly Property Eps() As Decimal
            Get
                Return m_Eps
            End Get
        End Property

        Public ReadOnly Property PreviousClose() As Decimal
            Get
                Return m_PreviousClose
            End Get
        End Property

        Public ReadOnly Property BidSize() As Decimal
            Get
                Return m_BidSize
            End Get
        End Property

        Public ReadOnly Property AskSize() As Decimal
            Get
                Return m_AskSize
            End Get
        End Property

        Public ReadOnly Property AvgVolume() As Decimal
            Get
                Return m_AvgVolume
            End Get
        End Property

        Public ReadOnly Property DivYield() As String
            Get
                Return m_DivYield
            End Get
        End Property

        ''' <summary>
        ''' Zero when the table-only constructor was used, because only the other two constructors
        ''' assign it.
        ''' </summary>
        Public ReadOnly Property Last() As Decimal
            Get
                Return m_Last
            End Get
        End Property

        Public ReadOnly Property Beta() As Decimal
            Get
                Return m_Beta
            End Get
        End Property

#Region "names"
        ' Element names read by the XML constructor.
        Private Const Title As String = "Name"
        Private Const LastTradePriceOnly As String = "LastTradePriceOnly"
        Private Const DaysHigh As String = "DaysHigh"
        Private Const DaysLow As String = "DaysLow"
        Private Const AverageDailyVolume As String = "AverageDailyVolume"
        Private Const MarketCapitalization As String = "MarketCapitalization"
        Private Const LastTradeDate As String = "LastTradeDate"
        Private Const LastTradeTime As String = "LastTradeTime"
        Private Const XmlVolume As String = "Volume"
        Private Const XmlOpen As String = "Open"
        Private Const XmlPreviousClose As String = "PreviousClose"

        ' Row labels of the two summary tables.
        Private Const GmPreviousClose As String = "Prev Close:"
        Private Const GmOpen As String = "Open:"
        Private Const GmBid As String = "Bid:"
        Private Const GmAsk As String = "Ask:"
        Private Const GmOneYearTargetPrice As String = "1y Target Est:"
        Private Const GmBeta As String = "Beta:"
        Private Const GmDayRange As String = "Day's Range:"
        Private Const GM52WeekRange As String = "52wk Range:"
        Private Const GmVolume As String = "Volume:"
        Private Const AvgVol As String = "Avg Vol"
        Private Const GmMarketCap As String = "Market Cap:"
        ''' <summary>
        ''' P/E, EPS and Avg Vol have no colon, so they match any first cell that contains them as a
        ''' substring.
        ''' </summary>
        Private Const GmPe As String = "P/E"
        Private Const GmEps As String = "EPS"
        Private Const DividendYield As String = "Div & Yield:"

        ''' <summary>
        ''' Tag names passed to FindByName when picking label and value cells.
        ''' </summary>
        Private Class HtmlElements
            Public Const td As String = "td"
            Public Const b As String = "b"
            Public Const span As String = "span"
        End Class

        Private Class HtmlAttributes
            ''' <summary>
            ''' Brackets escape the Class keyword so the constant can be named class.
            ''' </summary>
            Public Const [class] As String = "class"
        End Class
#End Region

    End Class


End Namespace
