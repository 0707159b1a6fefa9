Imports ObviLin.Api.Responses

Namespace Api.Requests
    ''' <summary>
    ''' Base of every request: the address to ask, the response that reads the answer, and the
    ''' server addresses. Each address is the appSettings value of the same name in the program's
    ''' .config file, else the real host.
    ''' </summary>
    Public MustInherit Class IxdeliaRequest

        Private ReadOnly _manager As Manager

        Public Sub New(ByVal manager As Manager)
            _manager = manager
        End Sub

        Public ReadOnly Property Manager() As Manager
            Get
                Return _manager
            End Get
        End Property

        Public Property SymbolName() As String

        ''' <summary>
        ''' Set by CreateResponse; its Parse reads the answer.
        ''' </summary>
        Public Property Response() As IxdeliaWebResponse

        ''' <summary>
        ''' The error that ended the request, or Nothing.
        ''' </summary>
        Public Property Exception() As System.Exception

        Public MustOverride Function GetRequestUrl() As String

        Public MustOverride Sub CreateResponse()

        Public ReadOnly Property AlphavantageServer() As String
            Get
                Return Server("AlphavantageServer", "https://www.alphavantage.co")
            End Get
        End Property

        ''' <summary>
        ''' The quotes CSV (15-minute and order book quotes).
        ''' </summary>
        Public ReadOnly Property YahooServer() As String
            Get
                Return Server("YahooServer", "http://download.finance.yahoo.com")
            End Get
        End Property

        ''' <summary>
        ''' The summary pages.
        ''' </summary>
        Public ReadOnly Property YahooFinanceServer() As String
            Get
                Return Server("YahooFinanceServer", "https://finance.yahoo.com")
            End Get
        End Property

        Public ReadOnly Property MsnServer() As String
            Get
                Return Server("MsnServer", "http://moneycentral.msn.com")
            End Get
        End Property

        Private Shared Function Server(ByVal key As String, ByVal realHost As String) As String
            Dim address As String = System.Configuration.ConfigurationManager.AppSettings(key)
            If String.IsNullOrEmpty(address) Then Return realHost
            Return address.TrimEnd("/"c)
        End Function

    End Class
End Namespace
