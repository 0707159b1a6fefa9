' Holds one snapshot quote for a ticker behind IData, with QuoteType recording which kind of quote
' it is. Every typed Add method forwards to SetQuote, so whichever Add or SetQuote call comes last
' decides what Quote returns.
Namespace Api.Data
    Public Class YahooSnapShotData
        Implements IData

        Private ReadOnly m_TickerName As String = String.Empty
        Private m_QuoteType As Enums.QuoteType
        ''' <summary>
        ''' Typed as the base SnapShotQuote so that any snapshot kind fits. Reading stock-specific
        ''' fields needs a cast of Quote to SnapShotStock.
        ''' </summary>
        Private m_SnapShotQuote As SnapShotQuote

        Public Sub New(ByRef symbol As String)
            m_TickerName = symbol
        End Sub


        Public ReadOnly Property TickerName() As String
            Get
                Return m_TickerName.ToUpper
            End Get
        End Property

        ''' <summary>
        ''' Not set by the Add methods. It holds whatever was last assigned, or the enum's zero
        ''' value if nothing was.
        ''' </summary>
        Public Property QuoteType() As Enums.QuoteType
            Get
                Return m_QuoteType
            End Get
            Set(ByVal Value As Enums.QuoteType)
                m_QuoteType = Value
            End Set
        End Property

        Public ReadOnly Property Description() As String Implements IData.Description
            Get
                Return Enums.DataDescription.YahooSnapShotData
            End Get
        End Property

        Public ReadOnly Property Name() As String Implements IData.Name
            Get
                Return Enums.DataNames.YahooSnapShot
            End Get
        End Property

        Public ReadOnly Property Quote() As SnapShotQuote
            Get
                Return m_SnapShotQuote
            End Get
        End Property

        Friend Sub SetQuote(ByVal s As SnapShotQuote)
            m_SnapShotQuote = s
        End Sub

        ''' <summary>
        ''' The typed Add methods restrict the argument type at compile time but all store through
        ''' the same field. A second Add replaces the earlier quote rather than appending to it.
        ''' </summary>
        Friend Sub AddStock(ByVal s As SnapShotStock)
            SetQuote(s)
        End Sub

        Friend Sub AddCurrency(ByVal s As SnapShotCurrency)
            SetQuote(s)
        End Sub

        Friend Sub AddIndex(ByVal s As SnapShotIndex)
            SetQuote(s)
        End Sub

        Friend Sub AddCommodity(ByVal s As SnapShotCommodity)
            SetQuote(s)
        End Sub

        Friend Sub AddOption(ByVal s As SnapShotOption)
            SetQuote(s)
        End Sub

        Friend Sub AddETF(ByVal s As SnapShotETF)
            SetQuote(s)
        End Sub

        Friend Sub AddMutalFund(ByVal s As SnapShotMutalFund)
            SetQuote(s)
        End Sub

    End Class

End Namespace
