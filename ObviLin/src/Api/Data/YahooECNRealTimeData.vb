' Wraps a ticker symbol and one ECNSQuote behind IData. The quote stays Nothing until
' assembly-internal code calls SetQuote, and Quote returns whatever was last set.
Namespace Api.Data
    Public Class YahooECNRealTimeData
        Implements IData

        Private ReadOnly m_TickerName As String = String.Empty

        Private m_ECNSQuote As ECNSQuote

        Public Sub New(ByRef symbol As String)
            m_TickerName = symbol
        End Sub

        Public ReadOnly Property TickerName() As String
            Get
                ' Upper-cased on every read; the stored symbol is unchanged.
                Return m_TickerName.ToUpper
            End Get
        End Property

        Public ReadOnly Property Description() As String Implements IData.Description
            Get
                Return Enums.DataDescription.YahooRealTimeECN
            End Get
        End Property

        Public ReadOnly Property Name() As String Implements IData.Name
            Get
                Return Enums.DataNames.YahooRealtimeECN
            End Get
        End Property

        Public ReadOnly Property Quote() As ECNSQuote
            Get
                Return m_ECNSQuote
            End Get
        End Property

        ''' <summary>
        ''' Friend, so only code in this assembly can replace the quote, and each call overwrites
        ''' the previous one.
        ''' </summary>
        Friend Sub SetQuote(ByVal s As ECNSQuote)
            m_ECNSQuote = s
        End Sub

    End Class

End Namespace
