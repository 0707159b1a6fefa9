''' <summary>
''' Enums
''' </summary>
Public Class Enums

    ''' <summary>
    ''' These enums are nested in class Enums, so callers qualify them, for example
    ''' Enums.QuoteType.Stock.
    ''' </summary>
    Public Enum RealTimeRequestType
        Summary
        ECN
    End Enum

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
    ''' Values follow declaration order from 0, so inserting or reordering members changes any
    ''' stored numbers.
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

End Class
