''' <summary>
''' Holds one quote read from a comma-separated row. Every setter is protected or private, so
''' outside the class the values change only through Parse, which is Friend and so reachable only
''' inside this assembly. Parse reads the fields as symbol, price, volume and timestamp, and also
''' copies the symbol into FullName.
''' </summary>
Public Class AVBatchQuote
    Private _name As String
    Private _timeStamp As DateTime
    Private _volume As Decimal
    Private _price As Decimal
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

    Public Property Volume As Decimal
        Get
            Return _volume
        End Get
        Protected Set(value As Decimal)
            _volume = value
        End Set
    End Property

    Public Property Price As Decimal
        Get
            Return _price
        End Get
        Protected Set(value As Decimal)
            _price = value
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

    Friend Sub Parse(ByRef str As String)

        If Not String.IsNullOrEmpty(str) Then
            ' Fields are taken by position. For "XYZ,12.5,300,<time>", Name and FullName become
            ' XYZ, Price 12.5 and Volume 300 via ToNumber, and TimeStamp comes from
            ' DateTime.Parse. An empty or Nothing string changes nothing.
            Dim strArray As String() = str.Split(","c)
            If (strArray.Length > 0) Then
                Me.Name = strArray(0)
                Me.FullName = Me.Name
                Me.TimeStamp = DateTime.Parse(strArray(3))
                Me.Price = ToNumber(strArray(1))
                Me.Volume = ToNumber(strArray(2))

            End If
        End If
    End Sub
End Class
