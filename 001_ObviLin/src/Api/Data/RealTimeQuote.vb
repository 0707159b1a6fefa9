Imports HtmlParser

Namespace Api.Data
    ''' <summary>
    ''' Quote read from a page. The setters are Protected, so values are filled only by derived
    ''' classes such as MsnSnapShotQuote, and callers get a read-only view.
    ''' </summary>
    Public Class RealTimeQuote
        Public Property Name() As String
            Get
                Return m_Name
            End Get
            Protected Set(ByVal value As String)
                m_Name = value
            End Set
        End Property
        Private m_Name As String
        Public Property Last() As Decimal
            Get
                Return m_Last
            End Get
            Protected Set(ByVal value As Decimal)
                m_Last = value
            End Set
        End Property
        ''' <summary>
        ''' Decimal fields default to 0. A value the page did not supply therefore reads the same as
        ''' a real zero.
        ''' </summary>
        Private m_Last As Decimal
        ''' <summary>
        ''' Change and PercentChange stay strings, so the page text is kept as shown rather than
        ''' parsed. They are empty when nothing was set.
        ''' </summary>
        Public Property Change() As String
            Get
                Return m_Change
            End Get
            Protected Set(ByVal value As String)
                m_Change = value
            End Set
        End Property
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
        ''' Date.Now is read each time an instance is created. QuotekDate is therefore the local
        ''' construction time, not UTC, unless a derived class sets it.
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
        ''' <summary>
        ''' The ranges, market cap and target price are kept as display strings. A range is two page
        ''' values joined by MyLiterals.vsRangeSeparator.
        ''' </summary>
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
        Public ReadOnly Property Exchange() As String
            Get
                Return m_Exchange
            End Get
        End Property
        Private m_Exchange As String = String.Empty
    End Class
End Namespace
