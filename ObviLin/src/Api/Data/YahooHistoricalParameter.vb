' Holds one row of historical prices: date, open, high, low, close, volume and adjusted close. The
' row is parsed from a comma-separated line in that fixed column order. The setters are Protected,
' so after construction only this class or a derived class can change the values.
Namespace Api.Data
    Public Class YahooHistoricalParameter
        Private m_QuoteDate As Date
        Private m_Open As Decimal
        Private m_High As Decimal
        Private m_Low As Decimal
        Private m_Close As Decimal
        Private m_Volume As Decimal
        Private m_AdjClose As Decimal

        Public Sub New(ByVal dataString As String)
            ' Nothing or empty input leaves every field at its default, the same result as the
            ' parameterless constructor.
            If (String.IsNullOrEmpty(dataString)) Then Exit Sub
            Dim parameters() As String = dataString.Split(","c)
            ' Indexes 0 through 6 are read, so the line must hold seven fields in this order. For
            ' example, "d,1,2,0.5,1.5,1000,1.4" gives Open 1, High 2, Low 0.5, Close 1.5, Volume
            ' 1000 and AdjClose 1.4, provided ToNumber parses them. A shorter line raises
            ' IndexOutOfRangeException after the earlier fields have been assigned.
            If (parameters.Length > 0) Then
                ' The first field goes through Utils.FormatYahooDate rather than a plain Date
                ' parse.
                m_QuoteDate = Utils.FormatYahooDate(parameters(0))
                m_Open = Utils.ToNumber(parameters(1))
                m_High = Utils.ToNumber(parameters(2))
                m_Low = Utils.ToNumber(parameters(3))
                m_Close = Utils.ToNumber(parameters(4))
                m_Volume = Utils.ToNumber(parameters(5))
                m_AdjClose = Utils.ToNumber(parameters(6))
            End If

        End Sub

        ''' <summary>
        ''' Leaves all values at their defaults so that derived classes can fill them through the
        ''' Protected setters.
        ''' </summary>
        Public Sub New()
        End Sub

        Public Property QuoteDate() As Date
            Get
                Return m_QuoteDate
            End Get
            Protected Set(ByVal value As Date)
                m_QuoteDate = value
            End Set
        End Property

        Public Property Open() As Decimal
            Get
                Return m_Open
            End Get
            Protected Set(ByVal value As Decimal)
                m_Open = value
            End Set
        End Property

        Public Property High() As Decimal
            Get
                Return m_High
            End Get
            Protected Set(ByVal value As Decimal)
                m_High = value
            End Set
        End Property

        Public Property Low() As Decimal
            Get
                Return m_Low
            End Get
            Protected Set(ByVal value As Decimal)
                m_Low = value
            End Set
        End Property

        Public Property Close() As Decimal
            Get
                Return m_Close
            End Get
            Protected Set(ByVal value As Decimal)
                m_Close = value
            End Set
        End Property

        Public Property Volume() As Decimal
            Get
                Return m_Volume
            End Get
            Protected Set(ByVal value As Decimal)
                m_Volume = value
            End Set
        End Property

        Public Property AdjClose() As Decimal
            Get
                Return m_AdjClose
            End Get
            Protected Set(ByVal value As Decimal)
                m_AdjClose = value
            End Set
        End Property
    End Class

End Namespace
