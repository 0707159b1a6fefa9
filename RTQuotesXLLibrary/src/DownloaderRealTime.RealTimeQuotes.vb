Imports ObviLin
Imports ObviLin.Api.Data
Imports MlRuntime

Partial Public Class DownloaderRealTime

#Region "Output RealTime data"

    ''' <summary>
    ''' Handles one Yahoo response: writes queued log entries, merges the quotes into MasView, then
    ''' writes the grid and the per-symbol rows. Screen updating is off for the whole pass and must
    ''' be turned back on along every exit path, including the Catch, or it stays off.
    ''' </summary>
    Private Sub InvokeRealTimeData(ByRef response As Api.Responses.LoadYahooRealTimeDataResponse)
        ' Screen updating is switched off before the Try block. Each later exit from the method
        ' (the stop checks, the normal end and the Catch) passes through one of the
        ' ExcelScreenUpdating(True) calls below.
        ExcelScreenUpdating(False)
        Try
            ' The log queue is read before the first stop check. Its entries are written to the
            ' sheet only when no stop is pending.
            Dim logBuffer As ArrayList = _mainLoader.Manager.Log.GetLogQueue()
            ' Only the payload of the response is used. The response object itself is not read
            ' again, and it is not reassigned even though it is passed ByRef.
            Dim realTimeBuffer As YahooRealTimeData = response.RealTimeData
            Dim title As String

            ' The same title string goes to ViewDataToSheetExcel together with the grid. It is
            ' built on every call, so a changed TitleSourceOfData shows up on the next response.
            title = textSourceOfData + TitleSourceOfData
            ' A stop requested before this call skips the log write as well as the data.
            If stopProcessValue Then
                ExcelScreenUpdating(True)
                Exit Sub
            End If

            ' A Nothing queue means there is nothing to flush. The log is written before the merge
            ' and the grid, so its entries reach the sheet even if a later step stops the pass.
            If Not logBuffer Is Nothing Then ViewLogDataToSheet(logBuffer)

            ' The arrays are sized once, from the number of entries in MasFieldPosition. Later
            ' responses only overwrite cells.
            If FlagFirst Then
                ' The old MasView reference is dropped first. CreateMasViewANDMasField then builds
                ' the grid for the current number of symbols in MasFieldPosition.
                MasView = Nothing
                CreateMasViewANDMasField(MasFieldPosition.Count)
                ' FlagFirst is cleared straight after sizing, so later responses reuse the same
                ' arrays. A change to MasFieldPosition is picked up only after FlagFirst is set
                ' back to True.
                FlagFirst = False
                ' Both branches run the same merge. The first-call branch only adds the array
                ' creation before it.
                ModifyMasYahoo15MData(realTimeBuffer)
            Else
                ' Later responses only overwrite cells for the symbols and fields present in this
                ' response. Every other cell keeps its previous value.
                ModifyMasYahoo15MData(realTimeBuffer)
            End If
            ' Checked again after merging, so a stop requested while merging leaves the sheet
            ' unwritten even though MasView already holds the new values.
            If stopProcessValue Then
                ExcelScreenUpdating(True)
                Exit Sub
            End If

            ' The whole MasView is written, not just the rows touched by this response. A symbol
            ' missing from the response therefore shows its last known values again.
            ViewDataToSheetExcel(OutputSheetName, MasView, addressOutput, title)

            ' Per-symbol rows are written only after the main grid.
            If VerticalDataCollection.Count > 0 Then InvokeVerticalData()

            ' Processes pending window messages so user input is handled between responses.
            Application.DoEvents()
            ' Screen updating is restored only after DoEvents, so pending messages are handled
            ' while it is still off.
            ExcelScreenUpdating(True)
        Catch ex As Exception
            ' The exception is neither logged nor rethrown. The pass ends with screen updating on,
            ' and whatever the merge already put into MasView appears on the next successful
            ' write.
            ExcelScreenUpdating(True)
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as InvokeRealTimeData for batch quotes, which supply fewer fields.
    ''' </summary>
    Private Sub InvokeAVBatchRealTimeData(ByRef response As LoadAVBatchRealtimeDataResponse)
        ' Same order of steps as InvokeRealTimeData: screen updating off, stop check, log flush,
        ' merge, second stop check, grid write, per-symbol rows, then screen updating on.
        ExcelScreenUpdating(False)
        Try
            Dim logBuffer As ArrayList = _mainLoader.Manager.Log.GetLogQueue()
            ' The batch payload carries AVBatchQuote items. Those hold fewer fields than the Yahoo
            ' RealTimeQuote.
            Dim realTimeBuffer As AVBatchRealTimeData = response.RealTimeData
            Dim title As String

            title = textSourceOfData + TitleSourceOfData
            ' As in the Yahoo handler, a stop requested before this point skips both the log flush
            ' and the data.
            If stopProcessValue Then
                ExcelScreenUpdating(True)
                Exit Sub
            End If

            If Not logBuffer Is Nothing Then ViewLogDataToSheet(logBuffer)

            ' FlagFirst and MasView are shared with the Yahoo and ECN handlers. Whichever handler
            ' runs first sizes the arrays, and the others then write into the same grid.
            If FlagFirst Then
                MasView = Nothing
                CreateMasViewANDMasField(MasFieldPosition.Count)
                FlagFirst = False
                ModifyMasAVBatchData(realTimeBuffer)
            Else
                ModifyMasAVBatchData(realTimeBuffer)
            End If
            ' A stop requested during the merge leaves the new values in MasView but off the sheet
            ' until a later pass writes the grid.
            If stopProcessValue Then
                ExcelScreenUpdating(True)
                Exit Sub
            End If

            ' Columns this source does not fill still hold whatever they held before, from array
            ' creation or from an earlier pass by another handler.
            ViewDataToSheetExcel(OutputSheetName, MasView, addressOutput, title)

            If VerticalDataCollection.Count > 0 Then InvokeVerticalData()

            Application.DoEvents()
            ' Restored after DoEvents, matching the Yahoo handler.
            ExcelScreenUpdating(True)
        Catch ex As Exception
            ' The failure is swallowed, and the only action is restoring screen updating.
            ExcelScreenUpdating(True)
        End Try
    End Sub

    ''' <summary>
    ''' Buffered variant: merges every response in the loader's Yahoo list in one pass, so a single
    ''' sheet write covers them all.
    ''' </summary>
    Private Sub InvokeRealTimeDataBuffer()
        ' Screen updating goes off before the Try, exactly as in the single-response handlers.
        ExcelScreenUpdating(False)
        Try
            Dim logBuffer As ArrayList = _mainLoader.Manager.Log.GetLogQueue()
            ' The loader's list is expected to hold YahooRealTimeData items. Nothing entries are
            ' skipped by the merge. A Nothing list makes the For Each inside the merge throw,
            ' which its own Try catches, so MasView stays unchanged and the old grid is written
            ' again.
            Dim realTimeBuffer As ArrayList = _mainLoader.GetYahooRealTimeList()
            Dim title As String

            ' Built the same way as in the single-response handlers, so all sources share one
            ' title format except ECN.
            title = textSourceOfData + TitleSourceOfData
            If stopProcessValue Then
                ExcelScreenUpdating(True)
                Exit Sub
            End If

            ' Log entries are flushed once per buffered pass, not once per buffered response.
            If Not logBuffer Is Nothing Then ViewLogDataToSheet(logBuffer)

            If FlagFirst Then
                MasView = Nothing
                CreateMasViewANDMasField(MasFieldPosition.Count)
                FlagFirst = False
                ' One merge call walks every buffered response. With several responses, a symbol's
                ' cells end up holding the values from the last response that contains it.
                ModifyMasYahoo15MDataBuffer(realTimeBuffer)
            Else
                ModifyMasYahoo15MDataBuffer(realTimeBuffer)
            End If
            ' The second stop check works as in the single-response path. A stop during the
            ' buffered merge leaves MasView updated but the sheet unwritten.
            If stopProcessValue Then
                ExcelScreenUpdating(True)
                Exit Sub
            End If

            ' A single sheet write covers all merged responses. This keeps the number of Excel
            ' writes at one per pass, however many responses were buffered.
            ViewDataToSheetExcel(OutputSheetName, MasView, addressOutput, title)

            If VerticalDataCollection.Count > 0 Then InvokeVerticalData()

            Application.DoEvents()
            ' Restored after the buffered pass and after DoEvents.
            ExcelScreenUpdating(True)
        Catch ex As Exception
            ' As in the other handlers, the exception ends the pass with screen updating restored
            ' and no further action.
            ExcelScreenUpdating(True)
        End Try
    End Sub

    ''' <summary>
    ''' Buffered variant for batch quotes, with the same order of checks and writes as
    ''' InvokeRealTimeDataBuffer.
    ''' </summary>
    Private Sub InvokeAVBatchRealTimeDataBuffer()
        ' Screen updating goes off before the Try, following the same exit rules as the other
        ' handlers.
        ExcelScreenUpdating(False)
        Try
            Dim logBuffer As ArrayList = _mainLoader.Manager.Log.GetLogQueue()
            ' The list should contain AVBatchRealTimeData items. An element of another type makes
            ' the typed For Each in the merge throw, which ends the merge at that point.
            Dim realTimeBuffer As ArrayList = _mainLoader.GetAVBatchRealTimeList()
            Dim title As String

            title = textSourceOfData + TitleSourceOfData
            If stopProcessValue Then
                ExcelScreenUpdating(True)
                Exit Sub
            End If

            ' Flushed once per pass, before any data is merged.
            If Not logBuffer Is Nothing Then ViewLogDataToSheet(logBuffer)

            If FlagFirst Then
                MasView = Nothing
                CreateMasViewANDMasField(MasFieldPosition.Count)
                FlagFirst = False
                ' Both branches use the same buffered merge. Only the first call sizes the shared
                ' arrays before it.
                ModifyMasAVbatchDataBuffer(realTimeBuffer)
            Else
                ModifyMasAVbatchDataBuffer(realTimeBuffer)
            End If
            ' Checked again so a stop during the merge does not reach the sheet.
            If stopProcessValue Then
                ExcelScreenUpdating(True)
                Exit Sub
            End If

            ' One write for all buffered batch responses.
            ViewDataToSheetExcel(OutputSheetName, MasView, addressOutput, title)

            If VerticalDataCollection.Count > 0 Then InvokeVerticalData()

            Application.DoEvents()
            ' Restored only after DoEvents.
            ExcelScreenUpdating(True)
        Catch ex As Exception
            ' The failure is swallowed here as in the other handlers.
            ExcelScreenUpdating(True)
        End Try
    End Sub

    ''' <summary>
    ''' Merges the buffered responses into MasView in list order. When a symbol appears in several
    ''' responses the last one wins, both in the grid and in its per-symbol row.
    ''' </summary>
    Private Function ModifyMasYahoo15MDataBuffer(ByRef dataBuffer As ArrayList)
        ' An exception stops the merge where it happened. Rows already merged keep the new values,
        ' the rest keep old ones, and the caller still writes the grid.
        Try
            ' Reset to -1 only once, but every quote assigns it again from MasFieldPosition before
            ' use.
            Dim rowNumber As Integer = -1
            Dim cycleCounter As Integer
            Dim nameSymbol As String
            ' Read once, so the per-symbol step is skipped for the whole pass when no per-symbol
            ' rows exist.
            Dim countVerticalDataCollection As Integer = VerticalDataCollection.Count

            'works with buffer
            For Each data As YahooRealTimeData In dataBuffer
                ' Buffered entries that are Nothing are skipped, and the remaining responses are
                ' still merged.
                If Not data Is Nothing Then
                    For Each quote As RealTimeQuote In data.Stocks
                        ' Nothing quotes inside a response are skipped without affecting the
                        ' others.
                        If Not quote Is Nothing Then
                            nameSymbol = quote.Name
                            With MasFieldPosition
                                ' Symbols missing from MasFieldPosition get -1 and are ignored. A
                                ' symbol stored at position 2 goes to row 3.
                                rowNumber = If(.ContainsKey(nameSymbol), CInt(.Item(nameSymbol) + 1), -1)
                            End With

                            ' Example: MasFieldPosition holds "ABC" at 0, so rowNumber is 1. A
                            ' quote for "XYZ" that is not in the map gets -1 and touches no cell.
                            If rowNumber > -1 Then
                                ' Columns follow MasField. Example: MasField = {_name, _last,
                                ' _systemtime} and rowNumber 3 give MasView(3,0)=Name,
                                ' MasView(3,1)=Last and MasView(3,2)=DateTime.Now. A field listed
                                ' twice fills both columns, and a field with no Case leaves its
                                ' cell as it was.
                                For cycleCounter = LBound(MasField) To UBound(MasField)
                                    ' _price and _tradetime have no Case in the Yahoo merges.
                                    ' Those columns stay unchanged during Yahoo passes and are
                                    ' filled only by the batch merges.
                                    Select Case MasField(cycleCounter)
                                        Case rEnums.NaneFields._name
                                            MasView(rowNumber, cycleCounter) = quote.Name
                                        Case rEnums.NaneFields._last
                                            MasView(rowNumber, cycleCounter) = quote.Last
                                        Case rEnums.NaneFields._change
                                            MasView(rowNumber, cycleCounter) = quote.Change
                                        Case rEnums.NaneFields._percentchange
                                            MasView(rowNumber, cycleCounter) = quote.PercentChange
                                        Case rEnums.NaneFields._quotekdate
                                            MasView(rowNumber, cycleCounter) = quote.QuotekDate
                                        Case rEnums.NaneFields._open
                                            MasView(rowNumber, cycleCounter) = quote.Open
                                        Case rEnums.NaneFields._high
                                            MasView(rowNumber, cycleCounter) = quote.High
                                        Case rEnums.NaneFields._low
                                            MasView(rowNumber, cycleCounter) = quote.Low
                                        Case rEnums.NaneFields._volume
                                            MasView(rowNumber, cycleCounter) = quote.Volume
                                        Case rEnums.NaneFields._bid
                                            MasView(rowNumber, cycleCounter) = quote.Bid
                                        Case rEnums.NaneFields._ask
                                            MasView(rowNumber, cycleCounter) = quote.Ask
                                        Case rEnums.NaneFields._pe
                                            MasView(rowNumber, cycleCounter) = quote.PE
                                        Case rEnums.NaneFields._oneyeartargetprice
                                            MasView(rowNumber, cycleCounter) = quote.OneYearTargetPrice
                                        Case rEnums.NaneFields._fivtytwoweekrange
                                            MasView(rowNumber, cycleCounter) = quote.FivtyTwoWeekRange
                                        Case rEnums.NaneFields._marketcap
                                            MasView(rowNumber, cycleCounter) = quote.MarketCap
                                        Case rEnums.NaneFields._daysrange
                                            MasView(rowNumber, cycleCounter) = quote.DaysRange
                                        Case rEnums.NaneFields._eps
                                            MasView(rowNumber, cycleCounter) = quote.Eps
                                        Case rEnums.NaneFields._previousclose
                                            MasView(rowNumber, cycleCounter) = quote.PreviousClose
                                        Case rEnums.NaneFields._fullname
                                            MasView(rowNumber, cycleCounter) = quote.FullName
                                        Case rEnums.NaneFields._exchange
                                            MasView(rowNumber, cycleCounter) = quote.Exchange
                                        Case rEnums.NaneFields._systemtime
                                            ' Time of processing on this machine, not a time
                                            ' reported by the source.
                                            MasView(rowNumber, cycleCounter) = DateTime.Now
                                    End Select
                                Next

                                ' Uses the count read before the loop, so a per-symbol row added
                                ' during the pass is not updated until the next pass.
                                If countVerticalDataCollection > 0 Then
                                    nameSymbol = quote.Name
                                    ' CheckKeyVerticalDataCollection runs here and again inside
                                    ' ModifyVerticalMasYahoo15MData. Only symbols that have a
                                    ' per-symbol row get their row rebuilt.
                                    If CheckKeyVerticalDataCollection(nameSymbol) Then ModifyVerticalMasYahoo15MData(quote)
                                End If
                            End If
                        End If
                    Next
                End If
            Next
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Fills only the name, price, trade time, volume and system time columns. Every other column
    ''' keeps its earlier contents.
    ''' </summary>
    Private Function ModifyMasAVbatchDataBuffer(ByRef dataBuffer As ArrayList)
        ' The error handling is the same as in the Yahoo buffered merge: an exception stops the
        ' merge where it happened, and rows merged before it keep their new values.
        Try
            Dim rowNumber As Integer = -1
            Dim cycleCounter As Integer
            Dim nameSymbol As String
            ' The per-symbol count is read once for the whole buffered pass.
            Dim countVerticalDataCollection As Integer = VerticalDataCollection.Count

            'works with buffer
            For Each AVbatchData As AVBatchRealTimeData In dataBuffer
                ' Nothing responses in the buffer are skipped.
                If Not AVbatchData Is Nothing Then
                    For Each quote As AVBatchQuote In AVbatchData.Stocks
                        If Not quote Is Nothing Then
                            nameSymbol = quote.Name
                            With MasFieldPosition
                                ' Uses the same position-plus-one mapping as the Yahoo merges, so
                                ' both sources write a symbol to the same row.
                                rowNumber = If(.ContainsKey(nameSymbol), CInt(.Item(nameSymbol) + 1), -1)
                            End With

                            If rowNumber > -1 Then
                                For cycleCounter = LBound(MasField) To UBound(MasField)
                                    ' Only five fields are matched. Yahoo-only columns such as
                                    ' _last or _bid keep the values from the last Yahoo pass, if
                                    ' there was one.
                                    Select Case MasField(cycleCounter)
                                        Case rEnums.NaneFields._name
                                            MasView(rowNumber, cycleCounter) = quote.Name
                                        Case rEnums.NaneFields._price
                                            MasView(rowNumber, cycleCounter) = quote.Price
                                        Case rEnums.NaneFields._tradetime
                                            ' The quote's TimeStamp goes into the _tradetime
                                            ' column, which the Yahoo merges never fill.
                                            MasView(rowNumber, cycleCounter) = quote.TimeStamp
                                        Case rEnums.NaneFields._volume
                                            MasView(rowNumber, cycleCounter) = quote.Volume
                                        Case rEnums.NaneFields._systemtime
                                            MasView(rowNumber, cycleCounter) = DateTime.Now
                                    End Select
                                Next

                                ' The per-symbol update runs only when the collection was
                                ' non-empty at the start of the pass.
                                If countVerticalDataCollection > 0 Then
                                    nameSymbol = quote.Name
                                    ' The batch quote rebuilds only per-symbol rows whose key
                                    ' matches its Name.
                                    If CheckKeyVerticalDataCollection(nameSymbol) Then ModifyVerticalMasAVBatchData(quote)
                                End If
                            End If
                        End If
                    Next
                End If
            Next
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Single-response merge. If data is Nothing, reading Stocks throws inside the Try and MasView
    ''' is left unchanged.
    ''' </summary>
    Private Function ModifyMasYahoo15MData(ByRef data As YahooRealTimeData)
        ' A failure part-way through stops the merge. Quotes already handled keep their new values
        ' and later ones are not merged.
        Try
            Dim rowNumber As Integer = -1
            Dim cycleCounter As Integer
            Dim nameSymbol As String
            ' Read once per response, so the per-symbol step is skipped for the whole response
            ' when the collection is empty.
            Dim countVerticalDataCollection As Integer = VerticalDataCollection.Count
            ' There is no outer buffer loop, so duplicates of a symbol within this one response
            ' follow list order and the last one wins.
            For Each item As RealTimeQuote In data.Stocks
                If Not item Is Nothing Then
                    nameSymbol = item.Name
                    With MasFieldPosition
                        ' Unknown symbols map to -1, and positions map to the row one below them.
                        rowNumber = If(.ContainsKey(nameSymbol), CInt(.Item(nameSymbol) + 1), -1)
                    End With

                    If rowNumber > -1 Then
                        ' Columns are walked from LBound to UBound of MasField, so every
                        ' configured column is checked for every quote.
                        For cycleCounter = LBound(MasField) To UBound(MasField)
                            Select Case MasField(cycleCounter)
                                Case rEnums.NaneFields._name
                                    MasView(rowNumber, cycleCounter) = item.Name
                                Case rEnums.NaneFields._last
                                    MasView(rowNumber, cycleCounter) = item.Last
                                Case rEnums.NaneFields._change
                                    MasView(rowNumber, cycleCounter) = item.Change
                                Case rEnums.NaneFields._percentchange
                                    MasView(rowNumber, cycleCounter) = item.PercentChange
                                Case rEnums.NaneFields._quotekdate
                                    MasView(rowNumber, cycleCounter) = item.QuotekDate
                                Case rEnums.NaneFields._open
                                    MasView(rowNumber, cycleCounter) = item.Open
                                Case rEnums.NaneFields._high
                                    MasView(rowNumber, cycleCounter) = item.High
                                Case rEnums.NaneFields._low
                                    MasView(rowNumber, cycleCounter) = item.Low
                                Case rEnums.NaneFields._volume
                                    MasView(rowNumber, cycleCounter) = item.Volume
                                Case rEnums.NaneFields._bid
                                    MasView(rowNumber, cycleCounter) = item.Bid
                                Case rEnums.NaneFields._ask
                                    MasView(rowNumber, cycleCounter) = item.Ask
                                Case rEnums.NaneFields._pe
                                    MasView(rowNumber, cycleCounter) = item.PE
                                Case rEnums.NaneFields._oneyeartargetprice
                                    MasView(rowNumber, cycleCounter) = item.OneYearTargetPrice
                                Case rEnums.NaneFields._fivtytwoweekrange
                                    MasView(rowNumber, cycleCounter) = item.FivtyTwoWeekRange
                                Case rEnums.NaneFields._marketcap
                                    MasView(rowNumber, cycleCounter) = item.MarketCap
                                Case rEnums.NaneFields._daysrange
                                    MasView(rowNumber, cycleCounter) = item.DaysRange
                                Case rEnums.NaneFields._eps
                                    MasView(rowNumber, cycleCounter) = item.Eps
                                Case rEnums.NaneFields._previousclose
                                    MasView(rowNumber, cycleCounter) = item.PreviousClose
                                Case rEnums.NaneFields._fullname
                                    MasView(rowNumber, cycleCounter) = item.FullName
                                Case rEnums.NaneFields._exchange
                                    MasView(rowNumber, cycleCounter) = item.Exchange
                                Case rEnums.NaneFields._systemtime
                                    MasView(rowNumber, cycleCounter) = DateTime.Now
                            End Select
                        Next
                        ' Per-symbol rows are rebuilt right after the grid row, inside the same
                        ' loop.
                        If countVerticalDataCollection > 0 Then
                            nameSymbol = item.Name
                            ' The per-symbol row is rebuilt from this same quote, so it matches
                            ' the grid row just written.
                            If CheckKeyVerticalDataCollection(nameSymbol) Then ModifyVerticalMasYahoo15MData(item)
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Batch counterpart of ModifyMasYahoo15MData, filling the same five fields as
    ''' ModifyMasAVbatchDataBuffer.
    ''' </summary>
    Private Function ModifyMasAVBatchData(ByRef data As AVBatchRealTimeData)
        ' If data is Nothing, reading Stocks throws inside the Try and MasView stays unchanged.
        Try
            Dim rowNumber As Integer = -1
            Dim cycleCounter As Integer
            Dim nameSymbol As String
            ' The per-symbol count is read once per response.
            Dim countVerticalDataCollection As Integer = VerticalDataCollection.Count
            For Each item As AVBatchQuote In data.Stocks
                If Not item Is Nothing Then
                    nameSymbol = item.Name
                    With MasFieldPosition
                        ' Uses the same row mapping as every other merge in this class.
                        rowNumber = If(.ContainsKey(nameSymbol), CInt(.Item(nameSymbol) + 1), -1)
                    End With

                    If rowNumber > -1 Then
                        ' The Case order differs from ModifyMasAVbatchDataBuffer, but the
                        ' field-to-property mapping is the same, so both batch paths fill cells
                        ' identically.
                        For cycleCounter = LBound(MasField) To UBound(MasField)
                            Select Case MasField(cycleCounter)
                                Case rEnums.NaneFields._name
                                    MasView(rowNumber, cycleCounter) = item.Name
                                Case rEnums.NaneFields._price
                                    MasView(rowNumber, cycleCounter) = item.Price
                                Case rEnums.NaneFields._volume
                                    MasView(rowNumber, cycleCounter) = item.Volume
                                Case rEnums.NaneFields._tradetime
                                    MasView(rowNumber, cycleCounter) = item.TimeStamp
                                Case rEnums.NaneFields._systemtime
                                    MasView(rowNumber, cycleCounter) = DateTime.Now
                            End Select
                        Next
                        ' The per-symbol rebuild is skipped when no per-symbol rows existed at the
                        ' start.
                        If countVerticalDataCollection > 0 Then
                            nameSymbol = item.Name
                            If CheckKeyVerticalDataCollection(nameSymbol) Then ModifyVerticalMasAVBatchData(item)
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds one symbol's output row as a new array, in the order of its ListColumnsOutput. The
    ''' previous OutputValues is replaced, not updated in place.
    ''' </summary>
    Private Sub ModifyVerticalMasYahoo15MData(ByRef parameter As Api.Data.RealTimeQuote)
        ' Every failure is swallowed. VerticalDataCollection is written only by the final
        ' assignment, so a failure leaves the previous row as it was.
        Try
            Dim nameSymbol As String
            Dim countOutputColumn As Integer

            ' A Nothing parameter throws here and is caught, so no row changes.
            nameSymbol = parameter.Name
            ' The key is checked again even though the callers already checked it, so an unknown
            ' symbol returns without changing anything.
            If CheckKeyVerticalDataCollection(nameSymbol) Then
                ' ColumnsOutput sets the row length and ListColumnsOutput sets the field order.
                ' Example: ColumnsOutput 2 with {_last, _systemtime} gives {Last, RecordDate or
                ' Now}.
                countOutputColumn = VerticalDataCollection.Item(nameSymbol).ColumnsOutput
                Dim listColumns As List(Of rEnums.NaneFields) = VerticalDataCollection.Item(nameSymbol).ListColumnsOutput
                Dim cycleCounter As Integer
                ' A ColumnsOutput of 0 gives an empty array and clears the row. If
                ' ListColumnsOutput holds fewer entries than ColumnsOutput, the index fails, the
                ' error is swallowed, and the old OutputValues stays.
                Dim tmpOutput(countOutputColumn - 1) As Object
                Dim field As rEnums.NaneFields
                ' ListColumnsOutput entries beyond ColumnsOutput are never read.
                For cycleCounter = 0 To countOutputColumn - 1
                    field = listColumns(cycleCounter)
                    ' Fields with no Case here, such as _price or _tradetime, leave Nothing in
                    ' their slot of the new row.
                    Select Case field
                        Case rEnums.NaneFields._name
                            tmpOutput(cycleCounter) = parameter.Name
                        Case rEnums.NaneFields._ask
                            tmpOutput(cycleCounter) = parameter.Ask
                        Case rEnums.NaneFields._bid
                            tmpOutput(cycleCounter) = parameter.Bid
                        Case rEnums.NaneFields._change
                            tmpOutput(cycleCounter) = parameter.Change
                        Case rEnums.NaneFields._daysrange
                            tmpOutput(cycleCounter) = parameter.DaysRange
                        Case rEnums.NaneFields._eps
                            tmpOutput(cycleCounter) = parameter.Eps
                        Case rEnums.NaneFields._exchange
                            tmpOutput(cycleCounter) = parameter.Exchange
                        Case rEnums.NaneFields._fivtytwoweekrange
                            tmpOutput(cycleCounter) = parameter.FivtyTwoWeekRange
                        Case rEnums.NaneFields._fullname
                            tmpOutput(cycleCounter) = parameter.FullName
                        Case rEnums.NaneFields._high
                            tmpOutput(cycleCounter) = parameter.High
                        Case rEnums.NaneFields._last
                            tmpOutput(cycleCounter) = parameter.Last
                        Case rEnums.NaneFields._low
                            tmpOutput(cycleCounter) = parameter.Low
                        Case rEnums.NaneFields._marketcap
                            tmpOutput(cycleCounter) = parameter.MarketCap
                        Case rEnums.NaneFields._oneyeartargetprice
                            tmpOutput(cycleCounter) = parameter.OneYearTargetPrice
                        Case rEnums.NaneFields._open
                            tmpOutput(cycleCounter) = parameter.Open
                        Case rEnums.NaneFields._pe
                            tmpOutput(cycleCounter) = parameter.PE
                        Case rEnums.NaneFields._percentchange
                            tmpOutput(cycleCounter) = parameter.PercentChange
                        Case rEnums.NaneFields._previousclose
                            tmpOutput(cycleCounter) = parameter.PreviousClose
                        Case rEnums.NaneFields._quotekdate
                            tmpOutput(cycleCounter) = parameter.QuotekDate
                        Case rEnums.NaneFields._volume
                            tmpOutput(cycleCounter) = parameter.Volume
                        Case rEnums.NaneFields._systemtime
                            ' Here the system time is the date of the symbol's request-finished
                            ' log record when one exists. It can therefore differ from the
                            ' DateTime.Now used for the same field in the main grid.
                            Dim logOutput As LogInfo = _mainLoader.Manager.Log.GetRecordByTickerNameAndErrorCode(nameSymbol, Enums.LogEvent.RequetFinished)
                            ' The log lookup runs once for each _systemtime column, so a row
                            ' listing that field twice performs two lookups.
                            If Not logOutput Is Nothing Then
                                tmpOutput(cycleCounter) = logOutput.RecordDate
                            Else
                                tmpOutput(cycleCounter) = DateTime.Now
                            End If
                    End Select
                Next
                ' The assignment comes only after every column is filled, so readers never see a
                ' half-built row.
                VerticalDataCollection.Item(nameSymbol).OutputValues = tmpOutput
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Batch counterpart of ModifyVerticalMasYahoo15MData. Only name, price, volume, trade time and
    ''' system time get values; other listed fields stay Nothing in the new row.
    ''' </summary>
    Private Sub ModifyVerticalMasAVBatchData(ByRef parameter As AVBatchQuote)
        ' Errors are swallowed as in the Yahoo version, and the old OutputValues stays when
        ' anything fails before the final assignment.
        Try
            Dim nameSymbol As String
            Dim countOutputColumn As Integer

            ' A Nothing parameter throws here and the row is left unchanged.
            nameSymbol = parameter.Name
            If CheckKeyVerticalDataCollection(nameSymbol) Then
                countOutputColumn = VerticalDataCollection.Item(nameSymbol).ColumnsOutput
                Dim listColumns As List(Of rEnums.NaneFields) = VerticalDataCollection.Item(nameSymbol).ListColumnsOutput
                Dim cycleCounter As Integer
                ' As in the Yahoo version, a ColumnsOutput of 0 produces an empty row.
                Dim tmpOutput(countOutputColumn - 1) As Object
                Dim field As rEnums.NaneFields
                For cycleCounter = 0 To countOutputColumn - 1
                    field = listColumns(cycleCounter)
                    ' Yahoo-only fields such as _last get no Case, so they stay Nothing in the
                    ' rebuilt row rather than keeping older values.
                    Select Case field
                        Case rEnums.NaneFields._name
                            tmpOutput(cycleCounter) = parameter.Name
                        Case rEnums.NaneFields._price
                            tmpOutput(cycleCounter) = parameter.Price
                        Case rEnums.NaneFields._volume
                            tmpOutput(cycleCounter) = parameter.Volume
                        Case rEnums.NaneFields._tradetime
                            tmpOutput(cycleCounter) = parameter.TimeStamp
                        Case rEnums.NaneFields._systemtime
                            ' Uses the same log-based time as the Yahoo version, so both sources
                            ' report per-symbol system time the same way.
                            Dim logOutput As LogInfo = _mainLoader.Manager.Log.GetRecordByTickerNameAndErrorCode(nameSymbol, Enums.LogEvent.RequetFinished)
                            If Not logOutput Is Nothing Then
                                tmpOutput(cycleCounter) = logOutput.RecordDate
                            Else
                                tmpOutput(cycleCounter) = DateTime.Now
                            End If
                    End Select
                Next
                ' The row is replaced in one assignment after the loop has finished.
                VerticalDataCollection.Item(nameSymbol).OutputValues = tmpOutput
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Output ECN data"

    ''' <summary>
    ''' ECN handler. The stop check comes before the log flush, and queued log entries are still
    ''' written when list is Nothing.
    ''' </summary>
    Private Sub InvokeEcnDataBuffer(ByRef list As ArrayList)
        ' Unlike the other handlers, screen updating is switched off inside the Try, so a failure
        ' in that call is also caught and followed by a restore.
        Try
            ExcelScreenUpdating(False)
            If stopProcessValue Then
                ExcelScreenUpdating(True)
                Exit Sub
            End If

            ' Read only after the stop check, so a stopped pass leaves the queue unread.
            Dim logBuffer As ArrayList = _mainLoader.Manager.Log.GetLogQueue()
            Dim title As String
            ' The title prefix comes from MLString here, not from textSourceOfData as in the other
            ' handlers.
            title = MLString.ml_string(50, "Data source: ") + TitleSourceOfData
            ' Flushed before the Nothing check on list, so log-only calls still reach the sheet.
            If Not logBuffer Is Nothing Then ViewLogDataToSheet(logBuffer)
            ' Leaves after the log flush so log entries are not lost when there is no data; screen
            ' updating must still be restored.
            If list Is Nothing Then
                ExcelScreenUpdating(True)
                Exit Sub
            End If

            ' Sizing is shared with the Yahoo and batch handlers through FlagFirst and MasView.
            If FlagFirst Then
                MasView = Nothing
                CreateMasViewANDMasField(MasFieldPosition.Count)
                FlagFirst = False
                ModifyMasYahooEcnDataBuffer(list)
            Else
                ModifyMasYahooEcnDataBuffer(list)
            End If
            ' A stop requested during the ECN merge keeps the merged values out of the sheet for
            ' this pass.
            If stopProcessValue Then
                ExcelScreenUpdating(True)
                Exit Sub
            End If

            ' Writes the full grid under the MLString-based title.
            ViewDataToSheetExcel(OutputSheetName, MasView, addressOutput, title)

            ' Per-symbol rows are written after the grid, as in the other handlers.
            If VerticalDataCollection.Count > 0 Then InvokeVerticalData()

            ' Pending messages are processed before screen updating comes back on.
            Application.DoEvents()
            ExcelScreenUpdating(True)
        Catch ex As Exception
            ' Swallows the failure and restores screen updating, matching the other handlers.
            ExcelScreenUpdating(True)
        End Try
    End Sub

#End Region

End Class
