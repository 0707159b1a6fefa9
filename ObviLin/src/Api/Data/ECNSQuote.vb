Namespace Api.Data
    ''' <summary>
    ''' Real-time quote with the best bid and ask and their sizes.
    ''' </summary>
    Public Class ECNSQuote
        Inherits SnapShotQuote

        Private m_Last As Decimal
        Private m_Bid As Decimal
        Private m_BidSize As Decimal
        Private m_Ask As Decimal
        Private m_AskSize As Decimal

        Public ReadOnly Property Last() As Decimal
            Get
                Return m_Last
            End Get
        End Property

        Public ReadOnly Property Bid() As Decimal
            Get
                Return m_Bid
            End Get
        End Property

        Public ReadOnly Property BidSize() As Decimal
            Get
                Return m_BidSize
            End Get
        End Property

        Public ReadOnly Property Ask() As Decimal
            Get
                Return m_Ask
            End Get
        End Property

        Public ReadOnly Property AskSize() As Decimal
            Get
                Return m_AskSize
            End Get
        End Property

        ''' <summary>
        ''' Reads the fields of one line of the quotes CSV asked for with f=snl1c1p2d1t1b3b6b2a5:
        ''' symbol, name, last, change, percent change, date, time, bid, bid size, ask, ask size. For
        ''' example "IBM","International Business Machines",190.10,"-0.40","-0.21%","4/5/2013",
        ''' "4:00pm",190.05,300,190.15,200. Fewer fields leave every property at its default.
        ''' </summary>
        Friend Sub ParseData(ByVal f As String())
            If f.Length < 11 Then Exit Sub
            Dim tradeDate As Date
            FullName = f(1)
            m_Last = Utils.ToNumber(f(2))
            Change = Utils.ToNumber(f(3))
            PercentChange = GetValue(f(4))
            If Date.TryParse(f(5) & " " & f(6), Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, tradeDate) Then TradeTime = tradeDate
            m_Bid = Utils.ToNumber(f(7))
            m_BidSize = Utils.ToNumber(f(8))
            m_Ask = Utils.ToNumber(f(9))
            m_AskSize = Utils.ToNumber(f(10))
        End Sub

    End Class
End Namespace
