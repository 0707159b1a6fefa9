' Copies a batch of snapshot quotes into the two-dimensional grid MasView, with one row for each
' known ticker and one column for each entry of MasField. For each non-null item, the ticker name
' is looked up in MasFieldPosition to find its row, and unknown tickers are skipped. The item's
' QuoteType decides which snapshot class the Quote object is cast to and which of its properties
' fill each column. Fields that a quote type does not supply are left untouched. After the row is
' written, the same item is passed on to ModifyVerticalMasYahooSnapShotDataBuffer when
' VerticalDataCollection held entries at the start of the call and CheckKeyVerticalDataCollection
' accepts the ticker.
#Region "Imports"

Imports System.Runtime.InteropServices
Imports AboutLibrary.AboutLibClass

#End Region

Partial Public Class DownloaderRealTime

#Region "Const,Variables"


#End Region

    ''' <summary>
    ''' Returns Nothing on every path, because the value exists only to satisfy the Function form
    ''' and the real output is the change to MasView. The list is passed ByRef but is only read and
    ''' never reassigned. MasView, MasField, MasFieldPosition and VerticalDataCollection are members
    ''' of DownloaderRealTime that this method reads or writes but does not create, so they must be
    ''' built before a batch arrives. A Nothing list makes For Each throw, the Catch absorbs that,
    ''' and the grid is left as it was.
    ''' </summary>
    Private Function ModifyMasYahooSnapShotDataBuffer(ByRef list As ArrayList)
        ' Any exception inside the loop leaves the whole batch early, for example an item of the
        ' wrong type, a Quote whose class does not match its QuoteType, or a column index outside
        ' MasView. Rows already written before the failure keep their new values. Items after it
        ' are not applied, and the caller gets no sign of the failure because the Catch is empty
        ' and the return is Nothing either way.
        Try
            Dim TickerName As String
            ' The row index is declared once outside the loop, but it is set again for every
            ' non-null item, so a value left over from one ticker never carries into the next.
            Dim index As Integer = -1
            Dim i As Integer
            Dim VerticalCount As Integer
            ' The vertical-collection size is read only once, before the loop. If
            ' VerticalDataCollection gains or loses entries while the batch runs, the test before
            ' each vertical update still uses this starting count.
            VerticalCount = VerticalDataCollection.Count
            ' The For Each variable has a fixed type, so each ArrayList element is converted to
            ' YahooSnapShotData as it is read. An element of another type throws
            ' InvalidCastException and ends the batch through the Catch. Nothing elements pass
            ' through the conversion and are filtered on the next line. The list must not change
            ' during the loop, because ArrayList's enumerator throws when its collection is
            ' modified.
            For Each mydata As ObviLin.Api.Data.YahooSnapShotData In list
                ' Null entries are skipped entirely: no row is written and no vertical update runs
                ' for them.
                If mydata IsNot Nothing Then
                    ' The ticker name plays three roles here. It is the key for the row lookup,
                    ' the value written into the name column, and the key for the log lookup that
                    ' fills the system-time column.
                    TickerName = mydata.TickerName
                    With MasFieldPosition
                        ' ContainsKey is checked before Item so that an unknown ticker yields -1
                        ' instead of a missing-key exception. Whether the lookup ignores letter
                        ' case depends on the comparer of the collection behind MasFieldPosition.
                        If .ContainsKey(TickerName) Then
                            ' The grid row is one past the stored position. A ticker stored at
                            ' position 0 writes row 1, and one stored at 4 writes row 5, so the
                            ' first dimension of MasView must reach at least the largest stored
                            ' position plus one.
                            index = .Item(TickerName) + 1
                        Else
                            ' An unknown ticker gets -1 here so that the test below skips it.
                            ' Without this reset, the row of the previous item would be
                            ' overwritten with this item's values.
                            index = -1
                        End If
                    End With
                    ' Only tickers with a known row go further. An unknown ticker gets neither a
                    ' grid write nor a vertical update, even if the vertical collection holds it.
                    If index > -1 Then
                        ' The QuoteType chain picks one of seven snapshot classes: stock,
                        ' currency, option, index, commodity, ETF or mutual fund. A QuoteType
                        ' matching none of them writes nothing to the row. It still reaches the
                        ' vertical update below, because that step sits after the whole chain.
                        If mydata.QuoteType = ObviLin.Enums.QuoteType.Stock Then
                            ' A matched stock with no Quote object writes nothing, so its row
                            ' keeps whatever an earlier batch put there. The vertical update below
                            ' still runs for it.
                            If mydata.Quote IsNot Nothing Then
                                ' The loop index i has two jobs. It is the position read from
                                ' MasField and also the column written in MasView, so the second
                                ' dimension of MasView must cover the same index range as
                                ' MasField. If MasField has entries 0 to 24, columns 0 to 24 of
                                ' the row are visited.
                                For i = LBound(MasField) To UBound(MasField)
                                    ' VB Select Case never falls through, so only the one matching
                                    ' Case runs. A field value with no Case in this branch leaves
                                    ' its cell unchanged, which keeps the value from the last
                                    ' batch that did set it.
                                    Select Case MasField(i)
                                        ' The name column is filled from the ticker key itself,
                                        ' not from any quote property. It therefore shows the
                                        ' symbol exactly as it appears in MasFieldPosition.
                                        Case rEnums.NaneFields._name
                                            'ME(.Name) As String                       'Colum1
                                            MasView(index, i) = TickerName
                                        ' Each stock column converts Quote to SnapShotStock with
                                        ' its own CType. If the Quote object is some other class
                                        ' despite the Stock QuoteType, the first such conversion
                                        ' throws, and the rest of the batch stops through the
                                        ' Catch.
                                        Case rEnums.NaneFields._ask
                                            'ME(.Ask) As String                       'Colum2
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotStock).Ask
                                        ' Ask size is filled for stocks and ETFs only. The
                                        ' currency, option, index, commodity and mutual-fund
                                        ' branches leave this column unchanged.
                                        Case rEnums.NaneFields._asksize
                                            'ME(.AskSize) As String                       'Colum3
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotStock).AskSize
                                        ' Average volume comes from AvgVolume. Like ask size, it
                                        ' is set only in the stock and ETF branches.
                                        Case rEnums.NaneFields._avgvolume
                                            'ME(.AverageDailyVolume) As String                       'Colum4
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotStock).AvgVolume
                                        ' Bid is filled by the stock, currency, option, commodity
                                        ' and ETF branches. Index and mutual-fund rows leave it
                                        ' untouched.
                                        Case rEnums.NaneFields._bid
                                            'ME(.Bid) As String                       'Colum5
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotStock).Bid
                                        ' Bid size, like ask size, is written only for stocks and
                                        ' ETFs.
                                        Case rEnums.NaneFields._bidsize
                                            'ME(.BidSize) As String                       'Colum6
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotStock).BidSize
                                        ' Change is the one column, apart from name, full name,
                                        ' percent change, trade time and system time, that every
                                        ' one of the seven branches fills.
                                        Case rEnums.NaneFields._change
                                            'ME(.Change) As String                       'Colum7
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotStock).Change
                                        ' Days range is filled for every type except mutual funds,
                                        ' whose branch has an empty Case for it.
                                        Case rEnums.NaneFields._daysrange
                                            'ME(.DaysRange) As String                       'Colum8
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotStock).DaysRange
                                        ' Dividend yield is written only here, in the stock
                                        ' branch. Every other branch either has an empty Case for
                                        ' it or no Case at all.
                                        Case rEnums.NaneFields._divyield
                                            'ME(.DividendYield) As String                       'Colum9
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotStock).DivYield
                                        ' Earnings per share is likewise written only for stocks.
                                        ' The other branches leave the column as it was.
                                        Case rEnums.NaneFields._eps
                                            'ME(.EarningsPerShare) As String                       'Colum10
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotStock).Eps
                                        ' The 52-week range comes from FivtyTwoWeekRange, spelled
                                        ' the same way in the stock, currency, index and ETF
                                        ' classes. Option, commodity and mutual-fund rows leave it
                                        ' unchanged.
                                        Case rEnums.NaneFields._fivtytwoweekrange
                                            'ME(.FivtyTwoWeekRange) As String                       'Colum11
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotStock).FivtyTwoWeekRange
                                        ' Full name differs from the name column: name holds the
                                        ' ticker key, while this column takes the FullName
                                        ' property of the quote object.
                                        Case rEnums.NaneFields._fullname
                                            'ME(.FullName) As String                       'Colum12
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotStock).FullName
                                        ' High is written only for stocks. The option branch puts
                                        ' ContractRange in this column, and the other branches
                                        ' leave it empty.
                                        Case rEnums.NaneFields._high
                                            'ME(.HighToday) As String                       'Colum13
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotStock).High
                                        ' The last column reads a different property per quote
                                        ' type: Last for stocks, options and ETFs, LastTrade for
                                        ' currencies and commodities, IndexValue for indexes and
                                        ' NetAssetValue for mutual funds. A change to what this
                                        ' column shows has to cover all seven branches.
                                        Case rEnums.NaneFields._last
                                            'ME(.LastTrade) As String                       'Colum14
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotStock).Last
                                        ' Low is set only for stocks. Every other branch has an
                                        ' empty Case for it or none at all.
                                        Case rEnums.NaneFields._low
                                            'ME(.LowToday) As String                       'Colum15
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotStock).Low
                                        ' Market capitalisation is written only by the stock
                                        ' branch.
                                        Case rEnums.NaneFields._marketcap
                                            'ME(.MarketCapitalization) As String           'Colm16
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotStock).MarketCap
                                        ' The one-year target price appears only for stocks.
                                        ' Options, commodities, ETFs, indexes and mutual funds
                                        ' list the field with an empty body.
                                        Case rEnums.NaneFields._oneyeartargetprice
                                            'ME(.OneYeatTargetPrice) As String                       'Colum17
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotStock).OneYearTargetPrice
                                        ' Open is filled by every branch except mutual funds,
                                        ' whose Case for it is empty.
                                        Case rEnums.NaneFields._open
                                            'ME(.Open) As String                       'Colum18
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotStock).Open
                                        ' PE is written for stocks and ETFs. The option, index,
                                        ' commodity and mutual-fund branches list it without a
                                        ' body.
                                        Case rEnums.NaneFields._pe
                                            'ME(.PERatio) As String                       'Colum19
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotStock).PE
                                        ' Percent change is filled in all seven branches, each
                                        ' reading its own class's PercentChange property.
                                        Case rEnums.NaneFields._percentchange
                                            'ME(.PercentChange) As String                       'Colum20
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotStock).PercentChange
                                        ' The stock, option and ETF classes expose PreviousClose,
                                        ' while currency, index and mutual-fund classes expose
                                        ' PrevClose for the same column. Commodities leave it
                                        ' empty and fill prevSettlement instead.
                                        Case rEnums.NaneFields._previousclose
                                            'ME(.PreviousClose) As String                       'Colum21
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotStock).PreviousClose
                                        ' Trade time comes from the quote itself and can differ
                                        ' from the system-time column, which records when the
                                        ' request finished or when this row was written.
                                        Case rEnums.NaneFields._tradetime
                                            'ME(.QuoteRealTime) As String                       'Colum22
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotStock).TradeTime
                                        Case rEnums.NaneFields._volume
                                            'ME(.Volume) As String                       'Colum23
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotStock).Volume
                                        ' The system-time column takes the record date of the
                                        ' request-finished log entry for this ticker. When the log returns
                                        ' nothing, it uses the local clock, so this column is
                                        ' always filled for a matched ticker.
                                        Case rEnums.NaneFields._systemtime
                                            'Me.str(.) As String                       'Colum23-end
                                            Dim objLog As ObviLin.LogInfo = Me._mainLoader.Manager.Log.GetRecordByTickerNameAndErrorCode(TickerName, ObviLin.Enums.LogEvent.RequetFinished)
                                            ' With no request-finished record for this ticker, the cell
                                            ' shows the local time of this update instead.
                                            If objLog IsNot Nothing Then
                                                ' The cell takes the log record's RecordDate exactly
                                                ' as stored. The lookup depends only on the ticker
                                                ' name and the request-finished event, so it
                                                ' reflects the latest stored request for that
                                                ' ticker, whatever that is.
                                                MasView(index, i) = objLog.RecordDate
                                            Else
                                                ' Date.Now is read at the moment each cell is
                                                ' written. Two tickers in the same batch that both
                                                ' lack a log record can therefore show times a few
                                                ' moments apart.
                                                MasView(index, i) = Date.Now
                                            End If

                                    End Select
                                Next
                            End If
                        ElseIf mydata.QuoteType = ObviLin.Enums.QuoteType.Currency Then
                            ' A currency item with no Quote object writes nothing to its row. It
                            ' still reaches the vertical-update step after the chain.
                            If mydata.Quote IsNot Nothing Then
                                ' Same column walk as the stock branch: i indexes MasField and
                                ' MasView together.
                                For i = LBound(MasField) To UBound(MasField)
                                    Select Case MasField(i)
                                        ' The ticker field has its own empty Case. Because VB does
                                        ' not fall through, currency rows leave the ticker column
                                        ' unchanged, and only the name column below receives the
                                        ' symbol.
                                        Case rEnums.NaneFields._ticker
                                        ' The name column gets the ticker key, as in every other
                                        ' branch.
                                        Case rEnums.NaneFields._name
                                            'ME(.Ticker) As String                       'Colum1
                                            MasView(index, i) = TickerName
                                        ' Ask size has an empty body for currencies, so the cell
                                        ' keeps its earlier value. The comment lines that follow
                                        ' belong to the ask Case written just below.
                                        Case rEnums.NaneFields._asksize
                                            'ME(.AskSize) As String                       'Colum3
                                        Case rEnums.NaneFields._ask
                                            'ME(.Ask) As String                       'Colum2
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotCurrency).Ask
                                        ' Average volume, bid size and the quote-date field are
                                        ' all listed for currencies with empty bodies, so those
                                        ' cells are never set for a currency row.
                                        Case rEnums.NaneFields._avgvolume
                                            'ME(.AverageDailyVolume) As String                       'Colum4
                                        Case rEnums.NaneFields._bidsize
                                            'ME(.BidSize) As String                       'Colum6
                                        Case rEnums.NaneFields._quotekdate
                                        ' Bid and ask are both read from SnapShotCurrency. A
                                        ' currency-typed item whose Quote is another class throws
                                        ' here or at ask and stops the batch.
                                        Case rEnums.NaneFields._bid
                                            'ME(.Bid) As String                       'Colum5
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotCurrency).Bid
                                        ' Change is read from the currency class's own Change
                                        ' property.
                                        Case rEnums.NaneFields._change
                                            'ME(.Change) As String                       'Colum7
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotCurrency).Change
                                        ' The currency class supplies a days range, unlike mutual
                                        ' funds.
                                        Case rEnums.NaneFields._daysrange
                                            'ME(.DaysRange) As String                       'Colum8
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotCurrency).DaysRange
                                        ' Dividend yield, EPS and exchange have empty bodies for
                                        ' currencies, so those cells stay as they were.
                                        Case rEnums.NaneFields._divyield
                                            'ME(.DividendYield) As String                       'Colum9
                                        Case rEnums.NaneFields._eps
                                            'ME(.EarningsPerShare) As String                       'Colum10
                                        Case rEnums.NaneFields._exchange
                                            'ME(.) As String
                                        Case rEnums.NaneFields._fivtytwoweekrange
                                            'ME(.FivtyTwoWeekRange) As String                       'Colum11
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotCurrency).FivtyTwoWeekRange
                                        ' Full name comes from SnapShotCurrency.FullName, the same
                                        ' property name used by the other snapshot classes.
                                        Case rEnums.NaneFields._fullname
                                            'ME(.FullName) As String                       'Colum12
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotCurrency).FullName
                                        ' High and low share one Case with no body. Currency rows
                                        ' therefore never change these two columns, unlike stock
                                        ' rows.
                                        Case rEnums.NaneFields._high, rEnums.NaneFields._low
                                        ' For currencies the last column reads LastTrade, where
                                        ' the stock class uses Last.
                                        Case rEnums.NaneFields._last
                                            'ME(.LastTrade) As String                       'Colum14
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotCurrency).LastTrade
                                        ' Market cap has an empty body. Open, just below, is
                                        ' filled from the currency class.
                                        Case rEnums.NaneFields._marketcap
                                            'ME(.MarketCapitalization) As String           'Colm16
                                        Case rEnums.NaneFields._open
                                            'ME(.) As String                       'Colum18
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotCurrency).Open
                                        ' The currency class names its previous close PrevClose,
                                        ' not PreviousClose as stocks do.
                                        Case rEnums.NaneFields._previousclose
                                            'ME(.PreviousClose) As String                       'Colum21
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotCurrency).PrevClose
                                        ' Percent change is filled from the currency quote.
                                        Case rEnums.NaneFields._percentchange
                                            'ME(.PercentChange) As String                       'Colum20
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotCurrency).PercentChange
                                        ' Trade time is taken from the quote. System time below
                                        ' comes from the log or the clock instead.
                                        Case rEnums.NaneFields._tradetime
                                            'ME(.QuoteRealTime) As String                       'Colum22
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotCurrency).TradeTime
                                        ' Volume is listed with no body, so the volume column is
                                        ' not touched for currencies.
                                        Case rEnums.NaneFields._volume
                                        ' The system-time lookup is written out again in each of
                                        ' the seven branches, so a change to how this column is
                                        ' derived has to be made in all of them.
                                        Case rEnums.NaneFields._systemtime
                                            'Me.str(.) As String                       'Colum23-end
                                            Dim objLog As ObviLin.LogInfo = Me._mainLoader.Manager.Log.GetRecordByTickerNameAndErrorCode(TickerName, ObviLin.Enums.LogEvent.RequetFinished)
                                            ' A request-finished record for this ticker supplies
                                            ' the time. Otherwise the local clock is used, exactly
                                            ' as in the stock branch.
                                            If objLog IsNot Nothing Then
                                                ' The log record's date goes into the cell
                                                ' unchanged.
                                                MasView(index, i) = objLog.RecordDate
                                            Else
                                                ' Falls back to the current local time when the log
                                                ' has no matching record.
                                                MasView(index, i) = Date.Now
                                            End If
                                    End Select
                                Next
                            End If
                        ElseIf mydata.QuoteType = ObviLin.Enums.QuoteType.Options Then
                            ' An option item with no Quote object leaves its row untouched but
                            ' still takes part in the vertical update.
                            If mydata.Quote IsNot Nothing Then
                                ' Column walk over MasField, with the same index used for the
                                ' MasView column.
                                For i = LBound(MasField) To UBound(MasField)
                                    Select Case MasField(i)
                                        ' The option row's name column shows the ticker key.
                                        Case rEnums.NaneFields._name
                                            'ME(.Name) As String                       'Colum1
                                            MasView(index, i) = TickerName
                                        ' Ask is read from SnapShotOption. A mismatched Quote
                                        ' class throws here and ends the batch.
                                        Case rEnums.NaneFields._ask
                                            'ME(.Ask) As String                       'Colum2
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotOption).Ask
                                        ' Ask size and average volume have empty bodies for
                                        ' options, so those cells stay as they were.
                                        Case rEnums.NaneFields._asksize
                                            'ME(.AskSize) As String                       'Colum3

                                        Case rEnums.NaneFields._avgvolume
                                            'ME(.AverageDailyVolume) As String                       'Colum4

                                        Case rEnums.NaneFields._bid
                                            'ME(.Bid) As String                       'Colum5
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotOption).Bid
                                        ' Bid size has no body for options. Change below is
                                        ' filled.
                                        Case rEnums.NaneFields._bidsize
                                            'ME(.BidSize) As String                       'Colum6

                                        Case rEnums.NaneFields._change
                                            'ME(.Change) As String                       'Colum7
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotOption).Change
                                        ' For options, the high column is filled with
                                        ' ContractRange rather than a day high. Anything that
                                        ' reads this column for options gets the contract range
                                        ' value.
                                        Case rEnums.NaneFields._high
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotOption).ContractRange
                                        ' The days range for options is read from the option
                                        ' class.
                                        Case rEnums.NaneFields._daysrange
                                            'ME(.DaysRange) As String                       'Colum8
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotOption).DaysRange
                                        ' Dividend yield has no body for options.
                                        Case rEnums.NaneFields._divyield

                                        ' EPS has no body for options.
                                        Case rEnums.NaneFields._eps

                                        ' Expiry date is filled for options from ExpireDate. The
                                        ' commodity class supplies the same column from a property
                                        ' named ExpDate.
                                        Case rEnums.NaneFields._expireDate
                                            'ME(.) As String                       'Colum9
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotOption).ExpireDate
                                        ' The 52-week range is not set for options.
                                        Case rEnums.NaneFields._fivtytwoweekrange

                                        ' Full name is read from the option class.
                                        Case rEnums.NaneFields._fullname
                                            'ME(.FullName) As String                       'Colum12
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotOption).FullName

                                        ' Options use the Last property for the last column, as
                                        ' stocks and ETFs do.
                                        Case rEnums.NaneFields._last
                                            'ME(.LastTrade) As String                       'Colum14
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotOption).Last
                                        ' Low has no body for options.
                                        Case rEnums.NaneFields._low

                                        ' Market cap has no body for options.
                                        Case rEnums.NaneFields._marketcap

                                        ' Open is read from the option class.
                                        Case rEnums.NaneFields._open
                                            'ME(.Open) As String                       'Colum18
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotOption).Open
                                        ' Open interest is filled only by the option branch and
                                        ' the commodity branch.
                                        Case rEnums.NaneFields._openInterest
                                            'ME(.) As String                       'Colum9
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotOption).OpenInterest
                                        ' The one-year target price has no body for options.
                                        Case rEnums.NaneFields._oneyeartargetprice

                                        ' PE has no body for options.
                                        Case rEnums.NaneFields._pe

                                        ' Percent change is read from the option class.
                                        Case rEnums.NaneFields._percentchange
                                            'ME(.PercentChange) As String                       'Colum20
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotOption).PercentChange
                                        ' Options expose PreviousClose, like stocks and ETFs.
                                        Case rEnums.NaneFields._previousclose
                                            'ME(.PreviousClose) As String                       'Colum21
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotOption).PreviousClose
                                        ' Strike is written only in the option branch. No other
                                        ' quote type has a Case for it, so its cell stays
                                        ' unchanged on non-option rows.
                                        Case rEnums.NaneFields._strike
                                            'ME(.) As String                       'Colum20
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotOption).Strike
                                        ' Trade time is read from the option quote.
                                        Case rEnums.NaneFields._tradetime
                                            'ME(.QuoteRealTime) As String                       'Colum22
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotOption).TradeTime
                                        ' Volume is filled for options, as for stocks, commodities
                                        ' and ETFs.
                                        Case rEnums.NaneFields._volume
                                            'ME(.Volume) As String                       'Colum23
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotOption).Volume
                                        ' The system-time rule here is the same log-or-clock
                                        ' choice as in the other branches.
                                        Case rEnums.NaneFields._systemtime
                                            'Me.str(.) As String                       'Colum23-end
                                            Dim objLog As ObviLin.LogInfo = Me._mainLoader.Manager.Log.GetRecordByTickerNameAndErrorCode(TickerName, ObviLin.Enums.LogEvent.RequetFinished)
                                            ' A finished-request log entry for this ticker
                                            ' supplies the time when one exists.
                                            If objLog IsNot Nothing Then
                                                ' The log record's date is stored as is.
                                                MasView(index, i) = objLog.RecordDate
                                            Else
                                                ' With no log entry, the current local time is used.
                                                MasView(index, i) = Date.Now
                                            End If

                                    End Select
                                Next
                            End If
                        ElseIf mydata.QuoteType = ObviLin.Enums.QuoteType.Index Then
                            ' An index item with no Quote object writes nothing to its row.
                            If mydata.Quote IsNot Nothing Then
                                ' Column walk shared by MasField and MasView.
                                For i = LBound(MasField) To UBound(MasField)
                                    Select Case MasField(i)
                                        ' The index row's name column gets the ticker key.
                                        Case rEnums.NaneFields._name
                                            'ME(.Name) As String                       'Colum1
                                            MasView(index, i) = TickerName
                                        ' Ask, ask size, average volume, bid and bid size all have
                                        ' empty bodies for indexes, so none of those five cells is
                                        ' ever set on an index row.
                                        Case rEnums.NaneFields._ask
                                            'ME(.Ask) As String                       'Colum2

                                        Case rEnums.NaneFields._asksize
                                            'ME(.AskSize) As String                       'Colum3

                                        Case rEnums.NaneFields._avgvolume
                                            'ME(.AverageDailyVolume) As String                       'Colum4

                                        Case rEnums.NaneFields._bid
                                            'ME(.Bid) As String                       'Colum5

                                        Case rEnums.NaneFields._bidsize
                                            'ME(.BidSize) As String                       'Colum6

                                        Case rEnums.NaneFields._change
                                            'ME(.Change) As String                       'Colum7
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotIndex).Change
                                        ' The days range is read from SnapShotIndex.
                                        Case rEnums.NaneFields._daysrange
                                            'ME(.DaysRange) As String                       'Colum8
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotIndex).DaysRange
                                        ' Dividend yield, EPS, exchange, quote date and expiry
                                        ' date all have empty bodies for indexes.
                                        Case rEnums.NaneFields._divyield

                                        ' EPS has no body for indexes.
                                        Case rEnums.NaneFields._eps

                                        ' Exchange has no body for indexes.
                                        Case rEnums.NaneFields._exchange

                                        ' Quote date has no body for indexes.
                                        Case rEnums.NaneFields._quotekdate

                                        ' Expiry date has no body for indexes.
                                        Case rEnums.NaneFields._expireDate

                                        ' The 52-week range is filled from the index class.
                                        Case rEnums.NaneFields._fivtytwoweekrange
                                            'ME(.FivtyTwoWeekRange) As String                       'Colum11
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotIndex).FivtyTwoWeekRange
                                        ' Full name is read from SnapShotIndex.
                                        Case rEnums.NaneFields._fullname
                                            'ME(.FullName) As String                       'Colum12
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotIndex).FullName
                                        ' High has no body for indexes. The last column that
                                        ' follows is filled from IndexValue, because the index
                                        ' class has no last-trade property among those used here.
                                        Case rEnums.NaneFields._high
                                            'ME(.HighToday) As String                       'Colum13

                                        Case rEnums.NaneFields._last
                                            'ME(.LastTrade) As String                       'Colum14
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotIndex).IndexValue
                                        ' Low and market cap have empty bodies for indexes.
                                        Case rEnums.NaneFields._low
                                            'ME(.LowToday) As String                       'Colum15

                                        Case rEnums.NaneFields._marketcap
                                            'ME(.MarketCapitalization) As String           'Colm16

                                        Case rEnums.NaneFields._oneyeartargetprice

                                        ' Open is read from the index class.
                                        Case rEnums.NaneFields._open
                                            'ME(.Open) As String                       'Colum18
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotIndex).Open
                                        ' PE has no body for indexes.
                                        Case rEnums.NaneFields._pe

                                        ' Percent change is filled from the index quote.
                                        Case rEnums.NaneFields._percentchange
                                            'ME(.PercentChange) As String                       'Colum20
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotIndex).PercentChange
                                        ' Indexes, like currencies and mutual funds, use PrevClose
                                        ' for the previous close.
                                        Case rEnums.NaneFields._previousclose
                                            'ME(.PreviousClose) As String                       'Colum21
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotIndex).PrevClose
                                        ' Trade time is read from SnapShotIndex.
                                        Case rEnums.NaneFields._tradetime
                                            'ME(.QuoteRealTime) As String                       'Colum22
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotIndex).TradeTime
                                        ' Volume has no body for indexes. The system-time Case
                                        ' that follows uses the same log-or-clock rule as the
                                        ' other branches.
                                        Case rEnums.NaneFields._volume
                                            'ME(.Volume) As String                       'Colum23
                                        Case rEnums.NaneFields._systemtime
                                            'Me.str(.) As String                       'Colum23-end
                                            Dim objLog As ObviLin.LogInfo = Me._mainLoader.Manager.Log.GetRecordByTickerNameAndErrorCode(TickerName, ObviLin.Enums.LogEvent.RequetFinished)
                                            ' A request-finished log entry for this ticker
                                            ' supplies the time when one is found.
                                            If objLog IsNot Nothing Then
                                                ' The log record's date goes into the cell.
                                                MasView(index, i) = objLog.RecordDate
                                            Else
                                                ' Falls back to local time when the log has nothing
                                                ' for the ticker.
                                                MasView(index, i) = Date.Now
                                            End If
                                    End Select
                                Next
                            End If
                        ElseIf mydata.QuoteType = ObviLin.Enums.QuoteType.Commodities Then
                            ' A commodity item with no Quote object leaves its row as it was.
                            If mydata.Quote IsNot Nothing Then
                                ' Same column walk as the other branches.
                                For i = LBound(MasField) To UBound(MasField)
                                    Select Case MasField(i)
                                        ' The name column of a commodity row gets the ticker key.
                                        Case rEnums.NaneFields._name
                                            'ME(.Name) As String                       'Colum1
                                            MasView(index, i) = TickerName
                                        ' Ask is read from SnapShotCommodity.
                                        Case rEnums.NaneFields._ask
                                            'ME(.Ask) As String                       'Colum2
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotCommodity).Ask
                                        ' Ask size has no body for commodities.
                                        Case rEnums.NaneFields._asksize
                                            'ME(.AskSize) As String                       'Colum3

                                        Case rEnums.NaneFields._avgvolume
                                            'ME(.AverageDailyVolume) As String                       'Colum4

                                        Case rEnums.NaneFields._bid
                                            'ME(.Bid) As String                       'Colum5
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotCommodity).Bid
                                        ' Bid size has no body for commodities.
                                        Case rEnums.NaneFields._bidsize
                                            'ME(.BidSize) As String                       'Colum6

                                        Case rEnums.NaneFields._change
                                            'ME(.Change) As String                       'Colum7
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotCommodity).Change
                                        ' The days range is read from the commodity class.
                                        Case rEnums.NaneFields._daysrange
                                            'ME(.DaysRange) As String                       'Colum8
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotCommodity).DaysRange
                                        ' Dividend yield has no body for commodities.
                                        Case rEnums.NaneFields._divyield

                                        ' EPS has no body for commodities.
                                        Case rEnums.NaneFields._eps

                                        ' Exchange has no body. The expiry-date Case after it
                                        ' reads ExpDate, the commodity class's name for what the
                                        ' option class calls ExpireDate.
                                        Case rEnums.NaneFields._exchange
                                            'ME(.) As String
                                        Case rEnums.NaneFields._expireDate
                                            'ME(.) As String                       'Colum20
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotCommodity).ExpDate
                                        ' The 52-week range is not filled for commodities.
                                        Case rEnums.NaneFields._fivtytwoweekrange

                                        ' Full name is read from SnapShotCommodity.
                                        Case rEnums.NaneFields._fullname
                                            'ME(.FullName) As String                       'Colum12
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotCommodity).FullName

                                        ' High has no body for commodities. Because VB does not
                                        ' fall through, this empty Case does not pass on to the
                                        ' last column below.
                                        Case rEnums.NaneFields._high
                                        ' Commodities use LastTrade for the last column, as
                                        ' currencies do.
                                        Case rEnums.NaneFields._last
                                            'ME(.LastTrade) As String                       'Colum14
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotCommodity).LastTrade
                                        ' Low has no body for commodities.
                                        Case rEnums.NaneFields._low

                                        ' Market cap has no body for commodities.
                                        Case rEnums.NaneFields._marketcap

                                        ' Open is read from the commodity class.
                                        Case rEnums.NaneFields._open
                                            'ME(.Open) As String                       'Colum18
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotCommodity).Open
                                        ' Open interest is filled for commodities as well as
                                        ' options.
                                        Case rEnums.NaneFields._openInterest
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotCommodity).OpenInterest
                                        ' The one-year target price has no body for commodities.
                                        Case rEnums.NaneFields._oneyeartargetprice

                                        ' PE has no body for commodities.
                                        Case rEnums.NaneFields._pe

                                        ' Percent change is read from the commodity quote.
                                        Case rEnums.NaneFields._percentchange
                                            'ME(.PercentChange) As String                       'Colum20
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotCommodity).PercentChange
                                        ' Previous close has no body for commodities, so that cell
                                        ' keeps its old value. The prevSettlement column below is
                                        ' filled instead.
                                        Case rEnums.NaneFields._previousclose

                                        ' prevSettlement is written only in the commodity branch.
                                        ' It is the only field unique to this branch.
                                        Case rEnums.NaneFields._prevSettlement
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotCommodity).PrevSettlement
                                        ' Trade time is read from SnapShotCommodity.
                                        Case rEnums.NaneFields._tradetime
                                            'ME(.QuoteRealTime) As String                       'Colum22
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotCommodity).TradeTime
                                        ' Volume is filled for commodities.
                                        Case rEnums.NaneFields._volume
                                            'ME(.Volume) As String                       'Colum23
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotCommodity).Volume
                                        ' The system time uses the same log lookup as every other
                                        ' branch.
                                        Case rEnums.NaneFields._systemtime
                                            'Me.str(.) As String                       'Colum23-end
                                            Dim objLog As ObviLin.LogInfo = Me._mainLoader.Manager.Log.GetRecordByTickerNameAndErrorCode(TickerName, ObviLin.Enums.LogEvent.RequetFinished)
                                            ' A matching finished-request record supplies the
                                            ' time.
                                            If objLog IsNot Nothing Then
                                                ' The log record's date is stored.
                                                MasView(index, i) = objLog.RecordDate
                                            Else
                                                ' Without a record, the local time of this update is
                                                ' stored.
                                                MasView(index, i) = Date.Now
                                            End If
                                    End Select
                                Next
                            End If
                        ElseIf mydata.QuoteType = ObviLin.Enums.QuoteType.ETF Then
                            ' An ETF item with no Quote object writes nothing to its row.
                            If mydata.Quote IsNot Nothing Then
                                ' Column walk over MasField and MasView together.
                                For i = LBound(MasField) To UBound(MasField)
                                    Select Case MasField(i)
                                        ' The ETF row's name column gets the ticker key.
                                        Case rEnums.NaneFields._name
                                            'ME(.Name) As String                       'Colum1
                                            MasView(index, i) = TickerName
                                        ' The ETF branch fills nearly the same columns as the
                                        ' stock branch, starting with ask from SnapShotETF.
                                        Case rEnums.NaneFields._ask
                                            'ME(.Ask) As String                       'Colum2
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotETF).Ask
                                        ' Ask size is filled for ETFs, as for stocks.
                                        Case rEnums.NaneFields._asksize
                                            'ME(.AskSize) As String                       'Colum3
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotETF).AskSize
                                        ' Average volume is filled for ETFs from AvgVolume.
                                        Case rEnums.NaneFields._avgvolume
                                            'ME(.AverageDailyVolume) As String                       'Colum4
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotETF).AvgVolume
                                        ' Bid is read from the ETF class.
                                        Case rEnums.NaneFields._bid
                                            'ME(.Bid) As String                       'Colum5
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotETF).Bid
                                        ' Bid size is filled for ETFs, the only type besides
                                        ' stocks that sets it.
                                        Case rEnums.NaneFields._bidsize
                                            'ME(.BidSize) As String                       'Colum6
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotETF).BidSize
                                        ' Change is read from SnapShotETF.
                                        Case rEnums.NaneFields._change
                                            'ME(.Change) As String                       'Colum7
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotETF).Change
                                        ' The days range is read from the ETF class.
                                        Case rEnums.NaneFields._daysrange
                                            'ME(.DaysRange) As String                       'Colum8
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotETF).DaysRange
                                        ' Dividend yield and EPS are listed with empty bodies for
                                        ' ETFs, so unlike stock rows those cells are not updated.
                                        Case rEnums.NaneFields._divyield
                                            'ME(.DividendYield) As String                       'Colum9

                                        Case rEnums.NaneFields._eps
                                            'ME(.EarningsPerShare) As String                       'Colum10

                                        Case rEnums.NaneFields._fivtytwoweekrange
                                            'ME(.FivtyTwoWeekRange) As String                       'Colum11
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotETF).FivtyTwoWeekRange
                                        ' Full name is read from SnapShotETF.
                                        Case rEnums.NaneFields._fullname
                                            'ME(.FullName) As String                       'Colum12
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotETF).FullName
                                        ' High, low and market cap have empty bodies for ETFs.
                                        Case rEnums.NaneFields._high
                                            'ME(.HighToday) As String                       'Colum13

                                        Case rEnums.NaneFields._last
                                            'ME(.LastTrade) As String                       'Colum14
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotETF).Last
                                        ' Low has no body for ETFs.
                                        Case rEnums.NaneFields._low
                                            'ME(.LowToday) As String                       'Colum15

                                        Case rEnums.NaneFields._marketcap
                                            'ME(.MarketCapitalization) As String           'Colm16

                                        Case rEnums.NaneFields._nav
                                            ' NAV is written only by the ETF branch.
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotETF).Nav
                                        Case rEnums.NaneFields._netAssets
                                            ' Net assets is filled by the ETF branch and the
                                            ' mutual-fund branch, each from its own class.
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotETF).NetAssets
                                        ' The one-year target price has no body for ETFs.
                                        Case rEnums.NaneFields._oneyeartargetprice

                                        ' Open is read from SnapShotETF.
                                        Case rEnums.NaneFields._open
                                            'ME(.Open) As String                       'Colum18
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotETF).Open
                                        ' PE is filled for ETFs, as for stocks.
                                        Case rEnums.NaneFields._pe
                                            'ME(.PERatio) As String                       'Colum19
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotETF).PE
                                        ' Percent change is read from the ETF quote.
                                        Case rEnums.NaneFields._percentchange
                                            'ME(.PercentChange) As String                       'Colum20
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotETF).PercentChange
                                        ' ETFs expose PreviousClose, like stocks and options.
                                        Case rEnums.NaneFields._previousclose
                                            'ME(.PreviousClose) As String                       'Colum21
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotETF).PreviousClose
                                        ' Trade time is read from SnapShotETF.
                                        Case rEnums.NaneFields._tradetime
                                            'ME(.QuoteRealTime) As String                       'Colum22
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotETF).TradeTime
                                        ' Volume is filled for ETFs.
                                        Case rEnums.NaneFields._volume
                                            'ME(.Volume) As String                       'Colum23
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotETF).Volume
                                        ' The system time follows the same log-or-clock rule.
                                        Case rEnums.NaneFields._systemtime
                                            'Me.str(.) As String                       'Colum23-end
                                            Dim objLog As ObviLin.LogInfo = Me._mainLoader.Manager.Log.GetRecordByTickerNameAndErrorCode(TickerName, ObviLin.Enums.LogEvent.RequetFinished)
                                            ' Uses the finished-request log entry when one exists
                                            ' for this ticker.
                                            If objLog IsNot Nothing Then
                                                ' The log record's date goes into the cell.
                                                MasView(index, i) = objLog.RecordDate
                                            Else
                                                ' Otherwise the current local time is used.
                                                MasView(index, i) = Date.Now
                                            End If
                                    End Select
                                Next
                            End If
                        ElseIf mydata.QuoteType = ObviLin.Enums.QuoteType.MutalFunds Then
                            ' A mutual-fund item with no Quote object leaves its row unchanged.
                            If mydata.Quote IsNot Nothing Then
                                ' Same column walk as the other branches.
                                For i = LBound(MasField) To UBound(MasField)
                                    Select Case MasField(i)
                                        ' The mutual-fund row's name column gets the ticker key.
                                        Case rEnums.NaneFields._name
                                            'ME(.Name) As String                       'Colum1
                                            MasView(index, i) = TickerName

                                        ' Ask has no body for mutual funds.
                                        Case rEnums.NaneFields._ask
                                        ' Ask size has no body for mutual funds.
                                        Case rEnums.NaneFields._asksize
                                        ' Average volume has no body for mutual funds.
                                        Case rEnums.NaneFields._avgvolume
                                        ' Bid has no body for mutual funds.
                                        Case rEnums.NaneFields._bid
                                        ' Bid size has no body for mutual funds.
                                        Case rEnums.NaneFields._bidsize
                                        ' Change is the first quote property this branch writes.
                                        Case rEnums.NaneFields._change
                                            'ME(.Change) As String                       'Colum7
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotMutalFund).Change
                                        ' Days range has no body here, unlike every other quote
                                        ' type.
                                        Case rEnums.NaneFields._daysrange
                                        ' Dividend yield has no body for mutual funds.
                                        Case rEnums.NaneFields._divyield
                                        ' EPS has no body for mutual funds.
                                        Case rEnums.NaneFields._eps
                                        ' The 52-week range has no body for mutual funds.
                                        Case rEnums.NaneFields._fivtytwoweekrange
                                        ' Full name is read from SnapShotMutalFund.
                                        Case rEnums.NaneFields._fullname
                                            'ME(.FullName) As String                       'Colum12
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotMutalFund).FullName
                                        ' High has no body for mutual funds.
                                        Case rEnums.NaneFields._high
                                        ' For mutual funds the last column is filled from
                                        ' NetAssetValue, so that column shows the fund's NAV.
                                        Case rEnums.NaneFields._last
                                            'ME(.LastTrade) As String                       'Colum14
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotMutalFund).NetAssetValue
                                        ' Net assets is filled for mutual funds, as for ETFs.
                                        Case rEnums.NaneFields._netAssets
                                            'ME(.) As String
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotMutalFund).NetAssets
                                        ' Low has no body for mutual funds.
                                        Case rEnums.NaneFields._low
                                        ' Market cap has no body for mutual funds.
                                        Case rEnums.NaneFields._marketcap
                                        ' Open has no body here, the only branch where open is not
                                        ' filled.
                                        Case rEnums.NaneFields._open
                                        ' Open interest has no body for mutual funds.
                                        Case rEnums.NaneFields._openInterest
                                        ' The one-year target price has no body for mutual funds.
                                        Case rEnums.NaneFields._oneyeartargetprice
                                        ' PE has no body for mutual funds.
                                        Case rEnums.NaneFields._pe
                                        ' Percent change is read from the mutual-fund quote.
                                        Case rEnums.NaneFields._percentchange
                                            'ME(.PercentChange) As String                       'Colum20
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotMutalFund).PercentChange
                                        ' Mutual funds use PrevClose for the previous close.
                                        Case rEnums.NaneFields._previousclose
                                            'ME(.PreviousClose) As String                       'Colum21
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotMutalFund).PrevClose
                                        ' Trade time is read from SnapShotMutalFund.
                                        Case rEnums.NaneFields._tradetime
                                            'ME(.QuoteRealTime) As String                       'Colum22
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotMutalFund).TradeTime
                                        ' Volume has no body. The yield Case that follows is the
                                        ' only place the yield column is written.
                                        Case rEnums.NaneFields._volume
                                            'ME(.Volume) As String                       'Colum23

                                        Case rEnums.NaneFields._yield
                                            'ME(.Time) As String                       'Colum23
                                            MasView(index, i) = CType(mydata.Quote, ObviLin.Api.Data.SnapShotMutalFund).Yield
                                        ' The system time follows the same log-or-clock rule as
                                        ' the other six branches.
                                        Case rEnums.NaneFields._systemtime
                                            'Me.str(.) As String                       'Colum23-end
                                            Dim objLog As ObviLin.LogInfo = Me._mainLoader.Manager.Log.GetRecordByTickerNameAndErrorCode(TickerName, ObviLin.Enums.LogEvent.RequetFinished)
                                            ' A request-finished record for this ticker supplies
                                            ' the time when present.
                                            If objLog IsNot Nothing Then
                                                ' The log record's date is stored.
                                                MasView(index, i) = objLog.RecordDate
                                            Else
                                                ' Otherwise the local time of this update is stored.
                                                MasView(index, i) = Date.Now
                                            End If
                                    End Select
                                Next
                            End If
                        End If
                        ' The vertical update runs only when the collection was non-empty at the
                        ' start of the call. It comes after the row write, and it runs for any
                        ' matched ticker, including one whose Quote was Nothing or whose QuoteType
                        ' matched no branch.
                        If VerticalCount > 0 Then
                            ' The whole snapshot item, not the row just written, is passed on, and
                            ' only for tickers that CheckKeyVerticalDataCollection accepts. An
                            ' exception raised inside that call also lands in the Catch and stops
                            ' the remaining items.
                            If CheckKeyVerticalDataCollection(TickerName) Then ModifyVerticalMasYahooSnapShotDataBuffer(mydata)
                        End If
                    End If
                End If
            Next
        Catch ex As Exception

        End Try
        ' Nothing is returned whether the batch finished or stopped early, so callers cannot tell
        ' from the result which case happened.
        Return Nothing
    End Function

End Class
