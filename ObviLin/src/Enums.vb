''' <summary>
''' Enums
''' </summary>
Public Class Enums

    Public Enum RealTimeRequestType
        Summary
        ECN
    End Enum

    ''' <summary>
    ''' Member values follow declaration order from 0, so inserting a member shifts every later
    ''' value; anything that stores or compares these enums as numbers depends on that order.
    ''' </summary>
    Public Enum StockExchange
        ExchangeCode
        ExchangeCBOE
        ExchangeAMEX
        ExchangePHLX
        ExchangePCX
        ExchangeBOX
        ExchangeNASDAQ
        ExchangeISE
        ExchangeCommandProvider
        ExchangeBATS
        ExchangeC2
    End Enum

    ''' <summary>
    ''' The snapshot parser sets this to record the kind of quote a page held; Stock, as member 0,
    ''' is also the default of an unset field.
    ''' </summary>
    Public Enum QuoteType
        Stock
        Currency
        Index
        Commodities
        MutalFunds
        Options
        ETF
    End Enum

    ''' <summary>
    ''' Status codes kept in each LogInfo; Log finds a record by ticker together with one of these
    ''' values.
    ''' </summary>
    Public Enum LogEvent
        RequestStarted
        RequetFinished
        RequestTimeOuted
        RequestCanceled
        RequestAborted
        DataError
        ConnectionError
        ResponseError
        NoConnection
    End Enum

    ''' <summary>
    ''' Source descriptions returned by the data classes' IData.Description.
    ''' </summary>
    Public Class DataDescription
        ''' <summary>
        ''' Const values are copied into calling code at compile time, so code in other assemblies
        ''' must be rebuilt before it sees a changed text.
        ''' </summary>
        Public Const YahooRealTimeData As String = "Yahoo! Finance (15 min delayed quotes)"
        Public Const YahooRealTimeECN As String = "Yahoo! Finance (Order Book)"
        Public Const YahooSnapShotData As String = "Yahoo! Finance (Summary)"
        Public Const YahooHistorical As String = "Yahoo! Finance (Historical Prices)"
        Public Const YahooFinancialDividend As String = "Yahoo! Finance (Dividends)"
        Public Const YahooFinancialOption As String = "Yahoo! Finance (Options)"
    End Class

    ''' <summary>
    ''' Short source names returned by the data classes' IData.Name.
    ''' </summary>
    Public Class DataNames
        Public Const YahooRealTimeData As String = "YAHOORT"
        Public Const YahooRealtimeECN As String = "YAHOOECN"
        Public Const YahooSnapShot As String = "YAHOOSNAPSHOT"
        Public Const YahooHistorical As String = "YAHOOHIST"
        Public Const YahooDividend As String = "YAHOODIV"
        Public Const YahooOptions As String = "YAHOOOPT"
    End Class

End Class
