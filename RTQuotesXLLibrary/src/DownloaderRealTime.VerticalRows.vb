' Builds one output row per ticker for the vertical layout from an incoming quote, and stores it
' in the shared VerticalDataCollection under the ticker's key. Each method reads that entry's
' column count and ordered field list, fills an object array slot by slot, and then replaces the
' entry's OutputValues with it. The snapshot method picks a quote type from QuoteType, while the
' Alphavantage method reads a single quote shape. Both fill the system-time column from the finish
' record in the log of _mainLoader.Manager. Exceptions are swallowed, so a failed update leaves
' the stored row as it was.
Imports ObviLin
Imports ObviLin.Api.Data
Imports ObviLin.Api.Requests
Imports ObviLin.Api.Responses
Imports ObviLin.Enums
Imports ObviLin.Log
Imports System.Data.SqlClient
Imports System.Collections.Generic

Imports XLLibrary
Imports rEnums
Imports rDictionaries
Imports EncryptData


Partial Public Class DownloaderRealTime


	''' <summary>
	''' Turns a snapshot quote into the row for its ticker. The key is the item's TickerName, and
	''' the row is written only if that key already has an entry in VerticalDataCollection. The
	''' field list of that entry decides which property fills each slot. Which snapshot type the
	''' quote is cast to depends on QuoteType. A field that the chosen branch does not handle leaves
	''' its slot Nothing, which gives a blank cell rather than an error.
	''' </summary>
	Private Sub ModifyVerticalMasYahooSnapShotDataBuffer(ByRef item As YahooSnapShotData)
		Try

			Dim key As String = item.TickerName

			' Tickers without an entry are ignored entirely, so an entry must exist before any
			' data for that ticker arrives, or the quote is dropped.
			If CheckKeyVerticalDataCollection(key) Then

				Dim ColumnsOutput As Integer = VerticalDataCollection(key).ColumnsOutput
				Dim ListColumnsOutput As List(Of NaneFields) = VerticalDataCollection(key).ListColumnsOutput
				' The row has ColumnsOutput slots, indexed in step with ListColumnsOutput, so
				' the list needs at least that many entries. When ColumnsOutput is 0 the array
				' is empty and the loop does not run. For example, columns _name, _last and
				' _systemtime give {key, Last, request finished or now}.
				Dim outputvalues((ColumnsOutput - 1)) As Object
				' If the quote is Nothing or its QuoteType matches none of the branches below, the
				' array stays all Nothing and is still stored at the end, so the row is blanked
				' rather than kept.
				If item IsNot Nothing Then


					' Every access in this branch casts Quote to SnapShotStock, so Quote must
					' really be that type when QuoteType is Stock. A mismatch throws
					' InvalidCastException, which is caught below before the row is stored, so the
					' previous values remain.
					If item.QuoteType = QuoteType.Stock Then

						If item.Quote IsNot Nothing Then

							For i As Integer = 0 To ColumnsOutput - 1

								' The slot index follows the column order of the entry, not a
								' fixed layout. For example, the list [_volume, _name] gives
								' {Volume, key}. A field with no Case here, such as _expireDate,
								' stays Nothing.
								Select Case ListColumnsOutput(i)

									Case NaneFields._name
										outputvalues(i) = key
									Case NaneFields._ask
										outputvalues(i) = CType(item.Quote, SnapShotStock).Ask
									Case NaneFields._asksize
										outputvalues(i) = CType(item.Quote, SnapShotStock).AskSize
									Case NaneFields._avgvolume
										outputvalues(i) = CType(item.Quote, SnapShotStock).AvgVolume
									Case NaneFields._bid
										outputvalues(i) = CType(item.Quote, SnapShotStock).Bid
									Case NaneFields._bidsize
										outputvalues(i) = CType(item.Quote, SnapShotStock).BidSize
									Case NaneFields._change
										outputvalues(i) = CType(item.Quote, SnapShotStock).Change

									Case NaneFields._daysrange
										outputvalues(i) = CType(item.Quote, SnapShotStock).DaysRange
									Case NaneFields._divyield
										outputvalues(i) = CType(item.Quote, SnapShotStock).DivYield
									Case NaneFields._eps
										outputvalues(i) = CType(item.Quote, SnapShotStock).Eps
									Case NaneFields._fivtytwoweekrange
										outputvalues(i) = CType(item.Quote, SnapShotStock).FivtyTwoWeekRange
									Case NaneFields._fullname
										outputvalues(i) = CType(item.Quote, SnapShotStock).FullName
									Case NaneFields._high
										outputvalues(i) = CType(item.Quote, SnapShotStock).High
									Case NaneFields._last
										outputvalues(i) = CType(item.Quote, SnapShotStock).Last
									Case NaneFields._low
										outputvalues(i) = CType(item.Quote, SnapShotStock).Low
									Case NaneFields._marketcap
										outputvalues(i) = CType(item.Quote, SnapShotStock).MarketCap

									Case NaneFields._oneyeartargetprice
										outputvalues(i) = CType(item.Quote, SnapShotStock).OneYearTargetPrice
									Case NaneFields._open
										outputvalues(i) = CType(item.Quote, SnapShotStock).Open
									Case NaneFields._pe
										outputvalues(i) = CType(item.Quote, SnapShotStock).PE
									Case NaneFields._percentchange
										outputvalues(i) = CType(item.Quote, SnapShotStock).PercentChange
									Case NaneFields._previousclose
										outputvalues(i) = CType(item.Quote, SnapShotStock).PreviousClose
									Case NaneFields._tradetime
										outputvalues(i) = CType(item.Quote, SnapShotStock).TradeTime

									Case NaneFields._volume
										outputvalues(i) = CType(item.Quote, SnapShotStock).Volume
									Case NaneFields._systemtime

										' The system-time column shows the logged finish of
										' this ticker's request. With no such record it falls
										' back to the current time, which then changes on
										' every refresh.
										Dim lg As LogInfo = _mainLoader.Manager.Log.GetRecordByTickerNameAndErrorCode(key, LogEvent.RequetFinished)

										If lg IsNot Nothing Then
											outputvalues(i) = lg.RecordDate
										Else
											outputvalues(i) = DateTime.Now
										End If

								End Select

							Next

						End If


					ElseIf item.QuoteType = QuoteType.Currency Then

						' Currency quotes have no last or previous-close properties under those
						' names, so _last reads LastTrade and _previousclose reads PrevClose.
						If item.Quote IsNot Nothing Then

							For i As Integer = 0 To ColumnsOutput - 1

								Select Case ListColumnsOutput(i)

									' These empty Cases give the same result as an unlisted field:
									' _ticker, the size fields, _quotekdate, _marketcap, _eps,
									' _exchange and _divyield all stay Nothing for currencies.
									Case NaneFields._ticker

									Case NaneFields._asksize

									Case NaneFields._bidsize

									Case NaneFields._quotekdate

									Case NaneFields._marketcap

									Case NaneFields._eps

									Case NaneFields._exchange

									Case NaneFields._divyield

									Case NaneFields._name
										outputvalues(i) = key
									Case NaneFields._ask
										outputvalues(i) = CType(item.Quote, SnapShotCurrency).Ask
									Case NaneFields._bid
										outputvalues(i) = CType(item.Quote, SnapShotCurrency).Bid
									Case NaneFields._change
										outputvalues(i) = CType(item.Quote, SnapShotCurrency).Change

									Case NaneFields._daysrange
										outputvalues(i) = CType(item.Quote, SnapShotCurrency).DaysRange

									Case NaneFields._fivtytwoweekrange
										outputvalues(i) = CType(item.Quote, SnapShotCurrency).FivtyTwoWeekRange
									Case NaneFields._fullname
										outputvalues(i) = CType(item.Quote, SnapShotCurrency).FullName
									Case NaneFields._last
										outputvalues(i) = CType(item.Quote, SnapShotCurrency).LastTrade
									Case NaneFields._open
										outputvalues(i) = CType(item.Quote, SnapShotCurrency).Open
									Case NaneFields._previousclose
										outputvalues(i) = CType(item.Quote, SnapShotCurrency).PrevClose
									Case NaneFields._percentchange
										outputvalues(i) = CType(item.Quote, SnapShotCurrency).PercentChange
									Case NaneFields._tradetime
										outputvalues(i) = CType(item.Quote, SnapShotCurrency).TradeTime
									Case NaneFields._systemtime
										' This uses the same request-finished lookup and
										' current-time fallback as the stock branch.
										Dim lg As LogInfo = _mainLoader.Manager.Log.GetRecordByTickerNameAndErrorCode(key, LogEvent.RequetFinished)

										If lg IsNot Nothing Then
											outputvalues(i) = lg.RecordDate
										Else
											outputvalues(i) = DateTime.Now
										End If

								End Select

							Next

						End If

					ElseIf item.QuoteType = QuoteType.Options Then

						' Options have no _low Case. Only _high is filled, and it shows the
						' contract range.
						If item.Quote IsNot Nothing Then

							For i As Integer = 0 To ColumnsOutput - 1

								Select Case ListColumnsOutput(i)

									Case NaneFields._name
										outputvalues(i) = key
									Case NaneFields._ask
										outputvalues(i) = CType(item.Quote, SnapShotOption).Ask
									Case NaneFields._bid
										outputvalues(i) = CType(item.Quote, SnapShotOption).Bid
									Case NaneFields._change
										outputvalues(i) = CType(item.Quote, SnapShotOption).Change
									Case NaneFields._high
										' For options, the _high column is filled from
										' ContractRange, so a sheet column labelled high shows the
										' contract range for option tickers.
										outputvalues(i) = CType(item.Quote, SnapShotOption).ContractRange

									Case NaneFields._daysrange
										outputvalues(i) = CType(item.Quote, SnapShotOption).DaysRange
									Case NaneFields._expireDate
										outputvalues(i) = CType(item.Quote, SnapShotOption).ExpireDate
									Case NaneFields._fullname
										outputvalues(i) = CType(item.Quote, SnapShotOption).FullName
									Case NaneFields._last
										outputvalues(i) = CType(item.Quote, SnapShotOption).Last
									Case NaneFields._open
										outputvalues(i) = CType(item.Quote, SnapShotOption).Open
									Case NaneFields._openInterest
										outputvalues(i) = CType(item.Quote, SnapShotOption).OpenInterest
									Case NaneFields._percentchange
										outputvalues(i) = CType(item.Quote, SnapShotOption).PercentChange
									Case NaneFields._previousclose
										outputvalues(i) = CType(item.Quote, SnapShotOption).PreviousClose
									Case NaneFields._strike
										outputvalues(i) = CType(item.Quote, SnapShotOption).Strike
									Case NaneFields._tradetime
										outputvalues(i) = CType(item.Quote, SnapShotOption).TradeTime
									Case NaneFields._volume
										outputvalues(i) = CType(item.Quote, SnapShotOption).Volume
									Case NaneFields._systemtime
										Dim lg As LogInfo = _mainLoader.Manager.Log.GetRecordByTickerNameAndErrorCode(key, LogEvent.RequetFinished)

										If lg IsNot Nothing Then
											outputvalues(i) = lg.RecordDate
										Else
											outputvalues(i) = DateTime.Now
										End If

								End Select

							Next

						End If

					ElseIf item.QuoteType = QuoteType.Index Then

						' Indexes have no _last, _ask or _bid mapping. The level appears only
						' under _indexValue. For example, the list [_name, _indexValue, _last]
						' gives {key, IndexValue, Nothing}.
						If item.Quote IsNot Nothing Then

							For i As Integer = 0 To ColumnsOutput - 1

								Select Case ListColumnsOutput(i)

									Case NaneFields._name
										outputvalues(i) = key

									Case NaneFields._change
										outputvalues(i) = CType(item.Quote, SnapShotIndex).Change

									Case NaneFields._daysrange
										outputvalues(i) = CType(item.Quote, SnapShotIndex).DaysRange

									Case NaneFields._fivtytwoweekrange
										outputvalues(i) = CType(item.Quote, SnapShotIndex).FivtyTwoWeekRange
									Case NaneFields._fullname
										outputvalues(i) = CType(item.Quote, SnapShotIndex).FullName
									Case NaneFields._indexValue
										outputvalues(i) = CType(item.Quote, SnapShotIndex).IndexValue

									Case NaneFields._open
										outputvalues(i) = CType(item.Quote, SnapShotIndex).Open
									Case NaneFields._percentchange
										outputvalues(i) = CType(item.Quote, SnapShotIndex).PercentChange
									Case NaneFields._previousclose
										outputvalues(i) = CType(item.Quote, SnapShotIndex).PrevClose
									Case NaneFields._tradetime
										outputvalues(i) = CType(item.Quote, SnapShotIndex).TradeTime
									Case NaneFields._systemtime

										Dim lg As LogInfo = _mainLoader.Manager.Log.GetRecordByTickerNameAndErrorCode(key, LogEvent.RequetFinished)

										If lg IsNot Nothing Then
											outputvalues(i) = lg.RecordDate
										Else
											outputvalues(i) = DateTime.Now
										End If

								End Select

							Next

						End If


					ElseIf item.QuoteType = QuoteType.Commodities Then

						' Commodities have no _previousclose Case. The prior reference price is
						' available only as _prevSettlement, so a previous-close column is blank
						' for commodity tickers.
						If item.Quote IsNot Nothing Then

							For i As Integer = 0 To ColumnsOutput - 1

								Select Case ListColumnsOutput(i)

									Case NaneFields._name
										outputvalues(i) = key
									Case NaneFields._ask
										outputvalues(i) = CType(item.Quote, SnapShotCommodity).Ask
									Case NaneFields._bid
										outputvalues(i) = CType(item.Quote, SnapShotCommodity).Bid
									Case NaneFields._change
										outputvalues(i) = CType(item.Quote, SnapShotCommodity).Change

									Case NaneFields._daysrange
										outputvalues(i) = CType(item.Quote, SnapShotCommodity).DaysRange

									Case NaneFields._expireDate

										' The _expireDate field reads ExpDate here, while the
										' options branch reads ExpireDate for the same column.
										outputvalues(i) = CType(item.Quote, SnapShotCommodity).ExpDate


									Case NaneFields._fullname
										outputvalues(i) = CType(item.Quote, SnapShotCommodity).FullName
									Case NaneFields._last
										outputvalues(i) = CType(item.Quote, SnapShotCommodity).LastTrade
									Case NaneFields._open
										outputvalues(i) = CType(item.Quote, SnapShotCommodity).Open
									Case NaneFields._openInterest
										outputvalues(i) = CType(item.Quote, SnapShotCommodity).OpenInterest
									Case NaneFields._percentchange
										outputvalues(i) = CType(item.Quote, SnapShotCommodity).PercentChange
									Case NaneFields._prevSettlement
										outputvalues(i) = CType(item.Quote, SnapShotCommodity).PrevSettlement
									Case NaneFields._tradetime
										outputvalues(i) = CType(item.Quote, SnapShotCommodity).TradeTime
									Case NaneFields._volume
										outputvalues(i) = CType(item.Quote, SnapShotCommodity).Volume
									Case NaneFields._systemtime

										Dim lg As LogInfo = _mainLoader.Manager.Log.GetRecordByTickerNameAndErrorCode(key, LogEvent.RequetFinished)

										If lg IsNot Nothing Then
											outputvalues(i) = lg.RecordDate
										Else
											outputvalues(i) = DateTime.Now
										End If

								End Select

							Next

						End If


					ElseIf item.QuoteType = QuoteType.ETF Then

						' ETFs share the stock mapping for prices and sizes and add _nav and
						' _netAssets. The _high, _low, _marketcap, _eps and _divyield columns stay
						' Nothing.
						If item.Quote IsNot Nothing Then

							For i As Integer = 0 To ColumnsOutput - 1

								Select Case ListColumnsOutput(i)

									Case NaneFields._name
										outputvalues(i) = key
									Case NaneFields._ask
										outputvalues(i) = CType(item.Quote, SnapShotETF).Ask
									Case NaneFields._asksize
										outputvalues(i) = CType(item.Quote, SnapShotETF).AskSize
									Case NaneFields._avgvolume
										outputvalues(i) = CType(item.Quote, SnapShotETF).AvgVolume
									Case NaneFields._bid
										outputvalues(i) = CType(item.Quote, SnapShotETF).Bid
									Case NaneFields._bidsize
										outputvalues(i) = CType(item.Quote, SnapShotETF).BidSize
									Case NaneFields._change
										outputvalues(i) = CType(item.Quote, SnapShotETF).Change

									Case NaneFields._daysrange
										outputvalues(i) = CType(item.Quote, SnapShotETF).DaysRange

									Case NaneFields._fivtytwoweekrange
										outputvalues(i) = CType(item.Quote, SnapShotETF).FivtyTwoWeekRange
									Case NaneFields._fullname
										outputvalues(i) = CType(item.Quote, SnapShotETF).FullName
									Case NaneFields._last
										outputvalues(i) = CType(item.Quote, SnapShotETF).Last
									Case NaneFields._nav

										outputvalues(i) = CType(item.Quote, SnapShotETF).Nav

									Case NaneFields._netAssets

										outputvalues(i) = CType(item.Quote, SnapShotETF).NetAssets

									Case NaneFields._open
										outputvalues(i) = CType(item.Quote, SnapShotETF).Open
									Case NaneFields._pe
										outputvalues(i) = CType(item.Quote, SnapShotETF).PE
									Case NaneFields._percentchange
										outputvalues(i) = CType(item.Quote, SnapShotETF).PercentChange
									Case NaneFields._previousclose
										outputvalues(i) = CType(item.Quote, SnapShotETF).PreviousClose
									Case NaneFields._tradetime
										outputvalues(i) = CType(item.Quote, SnapShotETF).TradeTime
									Case NaneFields._volume
										outputvalues(i) = CType(item.Quote, SnapShotETF).Volume
									Case NaneFields._systemtime

										Dim lg As LogInfo = _mainLoader.Manager.Log.GetRecordByTickerNameAndErrorCode(key, LogEvent.RequetFinished)

										If lg IsNot Nothing Then
											outputvalues(i) = lg.RecordDate
										Else
											outputvalues(i) = DateTime.Now
										End If

								End Select

							Next

						End If

					ElseIf item.QuoteType = QuoteType.MutalFunds Then

						' Mutual funds fill only the name, change, fund-value, yield and time
						' columns. Bid, ask, last and volume stay Nothing.
						If item.Quote IsNot Nothing Then

							For i As Integer = 0 To ColumnsOutput - 1

								Select Case ListColumnsOutput(i)

									Case NaneFields._name
										outputvalues(i) = key

									Case NaneFields._change
										outputvalues(i) = CType(item.Quote, SnapShotMutalFund).Change

									Case NaneFields._fullname
										outputvalues(i) = CType(item.Quote, SnapShotMutalFund).FullName

									Case NaneFields._netAssets
										outputvalues(i) = CType(item.Quote, SnapShotMutalFund).NetAssets

									Case NaneFields._netAssetValue
										outputvalues(i) = CType(item.Quote, SnapShotMutalFund).NetAssetValue

									Case NaneFields._percentchange
										outputvalues(i) = CType(item.Quote, SnapShotMutalFund).PercentChange
									Case NaneFields._previousclose
										outputvalues(i) = CType(item.Quote, SnapShotMutalFund).PrevClose
									Case NaneFields._tradetime
										outputvalues(i) = CType(item.Quote, SnapShotMutalFund).TradeTime
									Case NaneFields._yield

										outputvalues(i) = CType(item.Quote, SnapShotMutalFund).Yield

									Case NaneFields._systemtime

										' This uses the same request-finished lookup as the other
										' branches. A missing record yields DateTime.Now at the
										' moment the row is built.
										Dim lg As LogInfo = _mainLoader.Manager.Log.GetRecordByTickerNameAndErrorCode(key, LogEvent.RequetFinished)

										If lg IsNot Nothing Then
											outputvalues(i) = lg.RecordDate
										Else
											outputvalues(i) = DateTime.Now
										End If
								End Select

							Next

						End If

					End If
				End If

				' The whole array replaces the stored one. Nothing from the previous row is
				' merged, so a field not filled this time turns blank. This line runs only after
				' the loop has finished, so an exception inside the loop skips it and keeps the
				' old row.
				VerticalDataCollection(key).OutputValues = outputvalues
			End If

		Catch ex As Exception

		End Try

	End Sub


	''' <summary>
	''' Builds the row for an Alphavantage quote, using the same entry lookup, column loop and
	''' replacement as the snapshot method. There is one quote shape only, so there is no dispatch
	''' on quote type, and only the name, high, low, open, previous-close, trade-time, volume and
	''' system-time columns are filled.
	''' </summary>
	Private Sub ModifyVerticalAlphavantageDataBuffer(ByRef item As AlphavantageRealTimeData)
		Try

			' The key comes from the quote's own Name rather than a ticker field on the item. It
			' must therefore match the key under which the entry in VerticalDataCollection was
			' created.
			Dim key As String = item.Quote.Name

			If CheckKeyVerticalDataCollection(key) Then

				Dim ColumnsOutput As Integer = VerticalDataCollection(key).ColumnsOutput
				Dim ListColumnsOutput As List(Of NaneFields) = VerticalDataCollection(key).ListColumnsOutput
				Dim outputvalues((ColumnsOutput - 1)) As Object
				' When the quote is missing, the loop is skipped and an all-Nothing row of the
				' configured width is still stored below.
				If item IsNot Nothing AndAlso item.Quote IsNot Nothing Then

					For i As Integer = 0 To ColumnsOutput - 1

						Select Case ListColumnsOutput(i)

							Case NaneFields._name
								outputvalues(i) = key

							Case NaneFields._high
								outputvalues(i) = item.Quote.High

							Case NaneFields._low
								outputvalues(i) = item.Quote.Low

							Case NaneFields._open
								outputvalues(i) = item.Quote.Open

							' The previous-close column shows the quote's Close value.
							Case NaneFields._previousclose
								outputvalues(i) = item.Quote.Close

							' The trade-time column shows the quote's TimeStamp as returned, with
							' no conversion.
							Case NaneFields._tradetime
								outputvalues(i) = item.Quote.TimeStamp

							Case NaneFields._volume
								outputvalues(i) = item.Quote.Volume
							Case NaneFields._systemtime

								' The same request-finished lookup is used as for snapshot
								' quotes, falling back to the current time.
								Dim lg As LogInfo = _mainLoader.Manager.Log.GetRecordByTickerNameAndErrorCode(key, LogEvent.RequetFinished)

								' A finish record in the log wins. Otherwise the current time is
								' shown, and it moves forward on each update.
								If lg IsNot Nothing Then
									outputvalues(i) = lg.RecordDate
								Else
									outputvalues(i) = DateTime.Now
								End If

						End Select

					Next

				End If

				' As in the snapshot method, the row is replaced whole, and only when the loop
				' above completes without throwing.
				VerticalDataCollection(key).OutputValues = outputvalues
			End If

		Catch ex As Exception

		End Try

	End Sub

End Class
