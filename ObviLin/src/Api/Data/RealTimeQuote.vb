' Holds one real-time quote as properties that anyone can read but only this class and derived
' classes such as MsnSnapShotQuote can set, because every setter is Protected. ParseData fills all
' fields at once from one CSV line. Prices and counts become Decimal through Utils.ToNumber, while
' change, ranges, market cap and target price keep the raw source text. Text fields start as empty
' strings, except Name, so an unfilled quote reports empty text and zero numbers. QuotekDate
' starts at the construction time.
Imports HtmlParser

Namespace Api.Data
    Public Class RealTimeQuote
        Public Property Name() As String
            Get
                Return m_Name
            End Get
            Protected Set(ByVal value As String)
                m_Name = value
            End Set
        End Property
        ''' <summary>
        ''' No initializer, unlike the other text fields, so Name is Nothing until ParseData or a
        ''' derived class sets it.
        ''' </summary>
        Private m_Name As String
        Public Property Last() As Decimal
            Get
                Return m_Last
            End Get
            Protected Set(ByVal value As Decimal)
                m_Last = value
            End Set
        End Property
        Private m_Last As Decimal
        Public Property Change() As String
            Get
                Return m_Change
            End Get
            Protected Set(ByVal value As String)
                m_Change = value
            End Set
        End Property
        ''' <summary>
        ''' Kept as text so the sign and formatting of the source, such as "+0.10", are kept.
        ''' </summary>
        Private m_Change As String = String.Empty
        Public Property PercentChange() As String
            Get
                Return m_PercentChange
            End Get
            Protected Set(ByVal value As String)
                m_PercentChange = value
            End Set
        End Property
        Private m_PercentChange As String = String.Empty
        Public Property QuotekDate() As Date
            Get
                Return m_QuotekDate
            End Get
            Protected Set(ByVal value As Date)
                m_QuotekDate = value
            End Set
        End Property
        ''' <summary>
        ''' Set to the construction time. ParseData replaces it only when the date and time parse,
        ''' and MsnSnapShotQuote.CreateQuote never sets it, so in those cases it reports when the
        ''' object was made.
        ''' </summary>
        Private m_QuotekDate As Date = Date.Now
        Public Property Open() As Decimal
            Get
                Return m_Open
            End Get
            Protected Set(ByVal value As Decimal)
                m_Open = value
            End Set
        End Property
        Private m_Open As Decimal
        Public Property High() As Decimal
            Get
                Return m_High
            End Get
            Protected Set(ByVal value As Decimal)
                m_High = value
            End Set
        End Property
        Private m_High As Decimal
        Public Property Low() As Decimal
            Get
                Return m_Low
            End Get
            Protected Set(ByVal value As Decimal)
                m_Low = value
            End Set
        End Property
        Private m_Low As Decimal
        Public Property Volume() As Decimal
            Get
                Return m_Volume
            End Get
            Protected Set(ByVal value As Decimal)
                m_Volume = value
            End Set
        End Property
        Private m_Volume As Decimal
        Public Property Bid() As Decimal
            Get
                Return m_Bid
            End Get
            Protected Set(ByVal value As Decimal)
                m_Bid = value
            End Set
        End Property
        Private m_Bid As Decimal
        Public Property Ask() As Decimal
            Get
                Return m_Ask
            End Get
            Protected Set(ByVal value As Decimal)
                m_Ask = value
            End Set
        End Property
        Private m_Ask As Decimal
        Public Property PE() As Decimal
            Get
                Return m_PE
            End Get
            Protected Set(ByVal value As Decimal)
                m_PE = value
            End Set
        End Property
        Private m_PE As Decimal
        Public Property OneYearTargetPrice() As String
            Get
                Return m_OneYearTargetPrice
            End Get
            Protected Set(ByVal value As String)
                m_OneYearTargetPrice = value
            End Set
        End Property
        Private m_OneYearTargetPrice As String = String.Empty
        Public Property FivtyTwoWeekRange() As String
            Get
                Return m_FivtyTwoWeekRange
            End Get
            Protected Set(ByVal value As String)
                m_FivtyTwoWeekRange = value
            End Set
        End Property
        Private m_FivtyTwoWeekRange As String = String.Empty
        Public Property MarketCap() As String
            Get
                Return m_MarketCap
            End Get
            Protected Set(ByVal value As String)
                m_MarketCap = value
            End Set
        End Property
        Private m_MarketCap As String = String.Empty
        Public Property DaysRange() As String
            Get
                Return m_DaysRange
            End Get
            Protected Set(ByVal value As String)
                m_DaysRange = value
            End Set
        End Property
        Private m_DaysRange As String = String.Empty
        Public Property Eps() As Decimal
            Get
                Return m_Eps
            End Get
            Protected Set(ByVal value As Decimal)
                m_Eps = value
            End Set
        End Property
        Private m_Eps As Decimal
        Public Property PreviousClose() As Decimal
            Get
                Return m_PreviousClose
            End Get
            Protected Set(ByVal value As Decimal)
                m_PreviousClose = value
            End Set
        End Property
        Private m_PreviousClose As Decimal
        Public Property FullName() As String
            Get
                Return m_FullName
            End Get
            Protected Set(ByVal value As String)
                m_FullName = value
            End Set
        End Property
        Private m_FullName As String = String.Empty
        ''' <summary>
        ''' Has no setter at all, so derived classes cannot fill it, and only ParseData writes the
        ''' field.
        ''' </summary>
        Public ReadOnly Property Exchange() As String
            Get
                Return m_Exchange
            End Get
        End Property
        Private m_Exchange As String = String.Empty

        ''' <summary>
        ''' Reads one line of the quotes CSV asked for with f=snl1d1t1c1p2ohgvbart8wj1mepx: symbol, name,
        ''' last, date, time, change, percent change, open, high, low, volume, bid, ask, P/E, 1y target,
        ''' 52-week range, market cap, day's range, EPS, previous close, exchange. For example
        ''' "MSFT","Microsoft Corporation",27.50,"4/5/2013","4:00pm","+0.10","+0.36%",27.40,27.80,27.10,
        ''' 1234567,27.49,27.51,15.20,32.00,"26.26 - 32.95","230.5B","27.10 - 27.80",1.82,27.40,"NasdaqNM".
        ''' A line with fewer fields leaves every property at its default.
        ''' </summary>
        Friend Sub ParseData(ByVal line As String)
            ' Fields are taken purely by position from what Utils.SplitCsvLine returns, so the
            ' indexes below must match the f= order in the summary.
            Dim f As String() = Utils.SplitCsvLine(line)
            ' Lines with more than 21 fields are accepted, and anything past index 20 is ignored.
            If f.Length < 21 Then Exit Sub
            Dim quoteDate As Date
            Name = f(0)
            FullName = f(1)
            ' Last, open, high, low, volume, bid, ask, P/E, EPS and previous close go through
            ' Utils.ToNumber into Decimal, and every other field is stored as raw text.
            Last = Utils.ToNumber(f(2))
            ' The date and time fields are joined with a space and read with the invariant
            ' culture, so "4/5/2013" is read month first as April 5 whatever the machine's
            ' culture. On failure QuotekDate keeps its construction-time value.
            If Date.TryParse(f(3) & " " & f(4), Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, quoteDate) Then QuotekDate = quoteDate
            Change = f(5)
            PercentChange = f(6)
            Open = Utils.ToNumber(f(7))
            High = Utils.ToNumber(f(8))
            Low = Utils.ToNumber(f(9))
            Volume = Utils.ToNumber(f(10))
            Bid = Utils.ToNumber(f(11))
            Ask = Utils.ToNumber(f(12))
            PE = Utils.ToNumber(f(13))
            ' Target price and the ranges stay text because the source gives them with units or
            ' separators, such as "230.5B" or "26.26 - 32.95".
            OneYearTargetPrice = f(14)
            FivtyTwoWeekRange = f(15)
            MarketCap = f(16)
            DaysRange = f(17)
            Eps = Utils.ToNumber(f(18))
            PreviousClose = Utils.ToNumber(f(19))
            ' Written through the field because Exchange has no setter.
            m_Exchange = f(20)
        End Sub
    End Class
End Namespace
