' Stand-in for the quote services' data (part of the QuoteServer stand-in): the whole quote of one
' symbol at one time (last, day's range, 52-week range, bid/ask, valuation), computed from the symbol
' and the time with the price model of Quotes.vb.
Friend Class Snapshot

    Public ReadOnly Symbol As String
    Public ReadOnly Name As String
    Public ReadOnly Time As Date
    Public ReadOnly Last, PrevClose, Open, High, Low, Bid, Ask, Eps, Target, Beta, Dividend As Decimal
    Public ReadOnly Volume, AvgVolume, BidSize, AskSize, SharesOut As Long
    Public ReadOnly WeekLow52, WeekHigh52 As Decimal
    Public ReadOnly Exchange As String

    Public Sub New(symbol As String, now As Date)
        Me.Symbol = symbol.ToUpperInvariant()
        Dim s = Quotes.Seed(Me.Symbol)
        ' The name is built from the symbol plus " Corporation" or " Inc." chosen by the seed's
        ' parity, so it is never the issuer's real name as a live quote service would return it.
        Name = Me.Symbol.TrimStart("^"c).Split("="c)(0) & If(s Mod 2 = 0, " Corporation", " Inc.")
        Time = now
        Dim opening = now.Date.AddHours(9.5)
        Last = Quotes.Price(Me.Symbol, now)
        PrevClose = Quotes.Price(Me.Symbol, now.Date.AddHours(-8))
        Open = Quotes.Price(Me.Symbol, opening)
        High = Math.Max(Last, Open)
        Low = Math.Min(Last, Open)
        Dim t = opening
        While t < now
            Dim p = Quotes.Price(Me.Symbol, t)
            High = Math.Max(High, p)
            Low = Math.Min(Low, p)
            t = t.AddMinutes(5)
        End While
        WeekLow52 = Low
        WeekHigh52 = High
        For d = 1 To 365
            Dim p = Quotes.Price(Me.Symbol, now.Date.AddDays(-d).AddHours(16))
            WeekLow52 = Math.Min(WeekLow52, p)
            WeekHigh52 = Math.Max(WeekHigh52, p)
        Next
        Volume = Quotes.DayVolume(Me.Symbol, now)
        AvgVolume = 390L * (500 + (s Mod 5000) + 2000)
        Dim spread = Math.Max(0.01D, Math.Round(Last * 0.0002D, 2))
        Bid = Last - spread
        Ask = Last + spread
        Dim minute = CLng(Math.Floor(now.TimeOfDay.TotalMinutes))
        BidSize = 100 * (1 + (s + minute) Mod 9)
        AskSize = 100 * (1 + (s + 3 * minute) Mod 9)
        Eps = Math.Round(Quotes.Price(Me.Symbol, opening) / (12 + s Mod 10), 2)
        Target = Math.Round(Last * 1.1D, 2)
        Beta = Math.Round(0.5D + (s Mod 150) / 100D, 2)
        Dividend = Math.Round(Last * (s Mod 40) / 1000D, 2)
        SharesOut = 10000000L * (10 + s Mod 900)
        Exchange = If(s Mod 2 = 0, "NasdaqNM", "NYSE")
    End Sub

    Public ReadOnly Property Change As Decimal
        Get
            Return Last - PrevClose
        End Get
    End Property

    ''' <summary>"+0.36%" or "-1.20%".</summary>
    Public ReadOnly Property PercentChange As String
        Get
            Dim p = If(PrevClose = 0, 0D, Change / PrevClose * 100)
            Return Signed(p, "0.00") & "%"
        End Get
    End Property

    Public ReadOnly Property PE As Decimal
        Get
            Return If(Eps = 0, 0D, Math.Round(Last / Eps, 2))
        End Get
    End Property

    ''' <summary>Market capitalisation in billions.</summary>
    Public ReadOnly Property MarketCapB As Decimal
        Get
            Return Math.Round(Last * SharesOut / 1000000000D, 1)
        End Get
    End Property

    Public Shared Function Signed(value As Decimal, format As String) As String
        Return If(value >= 0, "+", "") & value.ToString(format, CultureInfo.InvariantCulture)
    End Function

    Public Shared Function Fmt(value As Decimal) As String
        Return value.ToString("0.00", CultureInfo.InvariantCulture)
    End Function

End Class
