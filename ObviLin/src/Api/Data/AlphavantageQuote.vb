' Holds one time-series bar for a single symbol: open, high, low, close and volume. Parse fills it
' from one comma-separated row. The symbol is not part of the row, so the caller passes it
' separately, and it becomes both Name and FullName. Every setter is protected or private, so
' outside the class the values change only through Parse, which is Friend and so reachable only
' inside this assembly.
Namespace Api.Data
    Public Class AlphavantageQuote
        Private _name As String
        Private _timeStamp As DateTime
        Private _open As Decimal
        Private _high As Decimal
        Private _low As Decimal
        Private _volume As Decimal
        Private _close As Decimal
        Private _fullName As String = String.Empty

        Public Property Name As String
            Get
                Return _name
            End Get
            Protected Set(value As String)
                _name = value
            End Set
        End Property

        Public Property TimeStamp As DateTime
            Get
                Return _timeStamp
            End Get
            Private Set(value As DateTime)
                _timeStamp = value
            End Set
        End Property

        Public Property [Open] As Decimal
            Get
                Return _open
            End Get
            Protected Set(value As Decimal)
                _open = value
            End Set
        End Property

        Public Property High As Decimal
            Get
                Return _high
            End Get
            Protected Set(value As Decimal)
                _high = value
            End Set
        End Property

        Public Property Low As Decimal
            Get
                Return _low
            End Get
            Protected Set(value As Decimal)
                _low = value
            End Set
        End Property

        Public Property Volume As Decimal
            Get
                Return _volume
            End Get
            Protected Set(value As Decimal)
                _volume = value
            End Set
        End Property

        Public Property [Close] As Decimal
            Get
                Return _close
            End Get
            Protected Set(value As Decimal)
                _close = value
            End Set
        End Property


        Public Property FullName As String
            Get
                Return _fullName
            End Get
            Protected Set(value As String)
                _fullName = value
            End Set
        End Property

        Friend Sub Parse(ByRef str As String, ByRef symbol As String)
            If Not String.IsNullOrEmpty(str) Then
                ' Name and FullName are set before the row is split, so they hold the symbol even
                ' when a later field fails to parse.
                Me.Name = symbol
                Me.FullName = symbol

                Dim strArray As String() = str.Split(","c)
                If (strArray.Length > 0) Then
                    ' Column order is timestamp, open, high, low, close, volume. For
                    ' "<time>,10.5,11,10,10.8,1200", Open becomes 10.5, High 11, Low 10, Close
                    ' 10.8 and Volume 1200 via ToNumber. DateTime.Parse throws FormatException
                    ' when the first field is not a date.
                    Me.TimeStamp = DateTime.Parse(strArray(0))
                    Me.Open = ToNumber(strArray(1))
                    Me.High = ToNumber(strArray(2))
                    Me.Low = ToNumber(strArray(3))
                    Me.Close = ToNumber(strArray(4))
                    Me.Volume = ToNumber(strArray(5))
                End If
            End If
        End Sub
    End Class
End Namespace
