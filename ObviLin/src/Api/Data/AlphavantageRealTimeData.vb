' Wraps one AlphavantageQuote under a fixed IData name and description. Quote can be assigned only
' inside this assembly.
Namespace Api.Data
    Public Class AlphavantageRealTimeData
        Implements IData

        Private _quote As AlphavantageQuote

        Public Property Quote As AlphavantageQuote
            Get
                Return _quote
            End Get
            Friend Set(value As AlphavantageQuote)
                _quote = value
            End Set
        End Property

        ''' <summary>
        ''' Intraday interval choices. The request class turns min1 through min60 into "1min"
        ''' through "60min", and none falls through to "1min".
        ''' </summary>
        Public Enum Intervals
            min1
            min5
            min15
            min30
            min60
            none
        End Enum

        Const CDescription As String = "Alpha Vantage (Stock Time Series Data)"
        Const CName As String = "Alpha Vantage"

        Public ReadOnly Property Description As String Implements IData.Description
            Get
                Return CDescription
            End Get
        End Property

        Public ReadOnly Property Name As String Implements IData.Name
            Get
                Return CName
            End Get
        End Property

    End Class
End Namespace
