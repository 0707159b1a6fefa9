''' <summary>
''' Groups the enumerations used across the library for request sources, quote fields, grid field
''' kinds, chart styles and an on/off status, and converts a column name string into its quote
''' field. IndexNameFieldColumn is the link between text column names and NaneFields: it returns the
''' member for a known name and NaneFields._none for anything else, so callers can test for _none
''' before using the field.
''' </summary>
Public Class rEnums

    ''' <summary>
    ''' Unknown is 0, which is the default value of any enum, so a LightStatus variable that was
    ''' never assigned reads as Unknown.
    ''' </summary>
    Public Enum LightStatus
        Unknown = 0
        TurnedOn = 1
        TurnedOff = 2
    End Enum

    Public Enum TypeWebRequest
        Alphavantage = 0
        AVBatchRealTime = 1
        WebYahooServerOrderBookQuotes = 2
        WebMSNMoney = 3
        WebYahooServerFree15mDelayedQuotes = 4
        WebYahooServerSummaryQuotes = 5
    End Enum

    Public Enum NaneFields
        ''' <summary>
        ''' Only this member has an explicit value and each later one counts up by one, so
        ''' _tradetime is 10, _none is 37 and _price is 39; inserting or reordering members changes
        ''' the number of every member after the change.
        ''' </summary>
        _name = 0
        _ticker
        _ask
        _asksize
        _bid
        _bidsize
        _last
        _change
        _percentchange
        _quotekdate
        _tradetime
        _open
        _high
        _low
        _volume
        _avgvolume
        _pe
        _oneyeartargetprice
        _fivtytwoweekrange
        _marketcap
        _daysrange
        _eps
        _previousclose
        _fullname
        _exchange
        _divyield
        _systemtime
        _contractRange
        _expireDate
        _openInterest
        _strike
        _indexValue
        _prevSettlement
        _nav
        _netAssets
        _netAssetValue
        _yield
        ''' <summary>
        ''' _none is the fallback for unrecognised column names, and it sits between _yield and
        ''' _sharesOut, so it is not the highest value in the enum.
        ''' </summary>
        _none
        _sharesOut
        _price
    End Enum

    Public Enum TypeFieldDG
        TextB = 0
        CheckedB = 1
    End Enum

    Public Enum ChartStyle
        StillBlue = 0
        StillGreen = 1
        StillYellow = 2
        StillNone = 3
    End Enum

    ''' <summary>
    ''' A plain string match with one Case per known column name; the argument is only read, never
    ''' assigned, despite being passed ByRef.
    ''' </summary>
    Public Shared Function IndexNameFieldColumn(ByRef nameColumn As String) As NaneFields
        Select Case nameColumn
            Case "name"
                Return NaneFields._name
            Case "ticker"
                Return NaneFields._ticker
            ' "price" has its own member, _price, which is declared last in the enum.
            Case "price"
                Return NaneFields._price
            Case "ask"
                Return NaneFields._ask
            Case "asksize"
                Return NaneFields._asksize
            Case "bid"
                Return NaneFields._bid
            Case "bidsize"
                Return NaneFields._bidsize
            Case "last"
                Return NaneFields._last
            Case "change"
                Return NaneFields._change
            Case "percentchange"
                Return NaneFields._percentchange
            Case "quotekdate"
                Return NaneFields._quotekdate
            Case "tradetime"
                Return NaneFields._tradetime
            ' "timeStamp" is an alias: it returns the same _tradetime member as "tradetime", so
            ' both column names resolve to one field.
            Case "timeStamp"
                Return NaneFields._tradetime
            Case "open"
                Return NaneFields._open
            Case "high"
                Return NaneFields._high
            Case "low"
                Return NaneFields._low
            Case "volume"
                Return NaneFields._volume
            Case "avgvolume"
                Return NaneFields._avgvolume
            Case "pe"
                Return NaneFields._pe
            Case "oneyeartargetprice"
                Return NaneFields._oneyeartargetprice
            Case "fivtytwoweekrange"
                Return NaneFields._fivtytwoweekrange

            Case "marketcap"
                Return NaneFields._marketcap

            Case "daysrange"
                Return NaneFields._daysrange

            Case "eps"
                Return NaneFields._eps

            Case "previousclose"
                Return NaneFields._previousclose

            ' "close" is an alias for "previousclose", so both names return _previousclose.
            Case "close"
                Return NaneFields._previousclose

            Case "fullname"
                Return NaneFields._fullname

            Case "exchange"
                Return NaneFields._exchange

            Case "divyield"
                Return NaneFields._divyield

            Case "systemtime"
                Return NaneFields._systemtime

            Case "contractRange"
                Return NaneFields._contractRange

            Case "expireDate"
                Return NaneFields._expireDate

            Case "openInterest"
                Return NaneFields._openInterest

            Case "strike"
                Return NaneFields._strike
            Case "indexValue"
                Return NaneFields._indexValue
            Case "prevSettlement"
                Return NaneFields._prevSettlement
            Case "nav"
                Return NaneFields._nav
            Case "netAssets"
                Return NaneFields._netAssets
            Case "netAssetValue"
                Return NaneFields._netAssetValue
            Case "yield"
                Return NaneFields._yield
            Case "sharesOut"
                Return NaneFields._sharesOut

            ' Any name not listed above returns _none, so a misspelled column name does not raise
            ' an error.
            Case Else
                Return NaneFields._none
        End Select
    End Function
End Class
