' Runs a real-time quote download into Excel. Start parses the ticker lines into a row map and
' per-ticker vertical sheets, writes a fresh grid, and asks the loader to begin fetching from the
' chosen source. Each Alphavantage batch that arrives goes through InvokeAlphavantageDataBuffer,
' which copies quote fields into the shared MasView array at the row given by MasFieldPosition. It
' then pushes the grid, the log and the vertical data to the sheets. Aborted sets
' stopProcessValue, which the batch handler checks before and after filling the array, and tells
' the loader to stop the same source.
Imports ObviLin
Imports ObviLin.Api.Data
Imports ObviLin.Enums
Imports MlRuntime

Partial Public Class DownloaderRealTime
#Region "Declaration Variables"

#End Region

#Region "Properties"
#End Region

#Region "Functions download data"

    ''' <summary>
    ''' Fills MasView from one batch. Each quote's name is looked up in MasFieldPosition, and its
    ''' stored position plus one gives the row, so a ticker at position 0 writes to row 1. Names not
    ''' in the map are skipped. Every column in MasField is filled from the quote according to its
    ''' field kind, and exchange and dividend-yield columns are left as they were. Any exception
    ''' ends the fill silently and keeps the rows already written.
    ''' </summary>
    Private Function ModifyAlphavantageDataBuffer(ByRef list As ArrayList) As Object
        Dim name As String
        Dim iRow, iField, verticalCount As Integer
        Dim xField As rEnums.NaneFields
        Try
            iRow = -1
            ' The count is read once before the loop, so vertical writes for the whole batch
            ' depend on whether the collection was non-empty when the batch started.
            verticalCount = VerticalDataCollection.Count
            For Each info As AlphavantageRealTimeData In list
                If info IsNot Nothing Then
                    name = info.Quote.Name
                    With MasFieldPosition
                        If .ContainsKey(name) Then
                            iRow = CInt(.Item(name) + 1)
                        Else
                            iRow = -1
                        End If
                    End With
                    If iRow > -1 Then
                        For iField = LBound(MasField) To UBound(MasField)
                            Dim result As LogInfo
                            xField = MasField(iField)
                            Select Case xField
                                Case rEnums.NaneFields._exchange
                                Case rEnums.NaneFields._divyield  'not used
                                Case rEnums.NaneFields._name
                                    MasView(iRow, iField) = name
                                Case rEnums.NaneFields._tradetime
                                    MasView(iRow, iField) = info.Quote.TimeStamp
                                Case rEnums.NaneFields._previousclose
                                    MasView(iRow, iField) = info.Quote.Close
                                Case rEnums.NaneFields._fullname
                                    MasView(iRow, iField) = info.Description
                                Case rEnums.NaneFields._high
                                    MasView(iRow, iField) = info.Quote.High
                                Case rEnums.NaneFields._low
                                    MasView(iRow, iField) = info.Quote.Low
                                Case rEnums.NaneFields._open
                                    MasView(iRow, iField) = info.Quote.Open
                                Case rEnums.NaneFields._volume
                                    MasView(iRow, iField) = info.Quote.Volume
                                Case rEnums.NaneFields._systemtime
                                    ' System time is the date of the logged request-finished
                                    ' record for this ticker when one exists; otherwise the
                                    ' current time is written.
                                    result = _mainLoader.Manager.Log.GetRecordByTickerNameAndErrorCode(name, LogEvent.RequetFinished)
                                    If result IsNot Nothing Then
                                        MasView(iRow, iField) = result.RecordDate
                                    Else
                                        MasView(iRow, iField) = Date.Now
                                    End If
                            End Select
                        Next
                        'Vertical data writing
                        If verticalCount > 0 Then
                            ' Only tickers that TickerArrayToList registered with vertical fields
                            ' have an entry under their name, so other tickers get only their grid
                            ' row.
                            If CheckKeyVerticalDataCollection(name) Then
                                ModifyVerticalAlphavantageDataBuffer(info)
                            End If
                        End If
                    End If
                End If
            Next

        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Handles one downloaded batch: writes pending log entries, fills MasView, draws it on the
    ''' output sheet and then appends vertical data. Screen updating is switched off at entry, and
    ''' every exit path turns it back on, including both early returns and the catch.
    ''' </summary>
    Private Sub InvokeAlphavantageDataBuffer(ByRef list As ArrayList)
        Try
            RTQuotesXLManager.ExcelScreenUpdating(False)
            ' A stop requested through Aborted discards the batch before anything is written.
            If (stopProcessValue) Then
                RTQuotesXLManager.ExcelScreenUpdating(True)
                Return
            End If

            Dim listLog = _mainLoader.Manager.Log.GetLogQueue 'Error log
            Dim TitleSourceData = MLString.ml_string(50, "Data source: ") & TitleSourceOfData
            'Logwrite
            If listLog IsNot Nothing Then
                ViewLogDataToSheet(listLog)
            End If
            If list IsNot Nothing Then
                ' On the first batch the grid is rebuilt, sized by the number of mapped tickers,
                ' and FlagFirst is cleared so later batches overwrite the same array in place.
                If FlagFirst Then
                    MasView = Nothing
                    CreateMasViewANDMasField(MasFieldPosition.Count)
                    FlagFirst = False
                    'Секция перевода из буфера в массив
                    ModifyAlphavantageDataBuffer(list)
                Else
                    'Секция перевода из буфера в массив
                    ModifyAlphavantageDataBuffer(list)
                End If
                ' Checked again because Aborted may have run while the array was being filled; in
                ' that case the sheet is left untouched.
                If (stopProcessValue) Then
                    RTQuotesXLManager.ExcelScreenUpdating(True)
                    Return
                End If
                ViewDataToSheetExcel(OutputSheetName, MasView, addressOutput, TitleSourceData)
                'Write the vertical data
                If VerticalDataCollection.Count > 0 Then
                    InvokeVerticalData()
                End If
                ' Pumps pending Windows messages so the host keeps handling input while batches
                ' keep arriving.
                System.Windows.Forms.Application.DoEvents()
            End If
            RTQuotesXLManager.ExcelScreenUpdating(True)

        Catch ex As Exception
            RTQuotesXLManager.ExcelScreenUpdating(True)
        End Try
    End Sub

    ''' <summary>
    ''' Begins a download. It clears the stop flag and parses the ticker lines, which also builds
    ''' the row map and the vertical sheets. It then logs an update or start message, writes the
    ''' freshly created grid and starts the loader for the selected source. If parsing returns
    ''' Nothing, nothing is started. Errors are shown in a message box after screen updating is
    ''' restored.
    ''' </summary>
    Public Sub Start()
        Dim listTickersString As List(Of String)
        Try
            stopProcessValue = False
            listTickersString = TickerArrayToList(WebRequest)
            If listTickersString Is Nothing Then
                RTQuotesXLManager.ExcelScreenUpdating(True)
                Return
            End If
            ' An interval of zero is logged as a one-time update; any other value is logged as a
            ' started process.
            If _IntervalUpdate = 0 Then
                ViewOneRecordLogToSheet(RTQuotesXLManager.textUpdateProcess)
            Else
                ViewOneRecordLogToSheet(RTQuotesXLManager.textStartProcess)
            End If
            MasView = Nothing
            CreateMasViewANDMasField(MasFieldPosition.Count)
            Dim TitleSourceData = MLString.ml_string(50, "Data source: ") & TitleSourceOfData
            ViewDataToSheetExcel(OutputSheetName, MasView, addressOutput, TitleSourceData)
            Dim interval As AlphavantageRealTimeData.Intervals = AlphavantageRealTimeData.Intervals.none
            Dim intervalSeconds As Integer = 60
            ' 1, 5, 15, 30 and 60 select the matching minute interval, and intervalSeconds holds the
            ' same span in seconds, e.g. 15 gives 900. Any other value, including 0, selects daily
            ' with intervalSeconds -1.
            Select Case IntervalUpdate
                Case 1
                    interval = AlphavantageRealTimeData.Intervals.min1
                    intervalSeconds = 60
                Case 5
                    interval = AlphavantageRealTimeData.Intervals.min5
                    intervalSeconds = 300
                Case 15
                    interval = AlphavantageRealTimeData.Intervals.min15
                    intervalSeconds = 900
                Case 30
                    interval = AlphavantageRealTimeData.Intervals.min30
                    intervalSeconds = 1800
                Case 60
                    interval = AlphavantageRealTimeData.Intervals.min60
                    intervalSeconds = 3600
                Case Else
                    interval = AlphavantageRealTimeData.Intervals.none
                    intervalSeconds = -1
            End Select
            ' Only the two Alphavantage sources use interval, intervalSeconds and the API key. The
            ' others get IntervalUpdate unchanged, and an unlisted source starts nothing.
            Select Case WebRequest
                Case rEnums.TypeWebRequest.WebYahooServerFree15mDelayedQuotes
                    _mainLoader.StartLoadYahooRealTimeData(listTickersString, IntervalUpdate)
                Case rEnums.TypeWebRequest.WebYahooServerSummaryQuotes
                    _mainLoader.StartYahooSnapShotData(listTickersString, IntervalUpdate)
                Case rEnums.TypeWebRequest.WebYahooServerOrderBookQuotes
                    _mainLoader.StartYahooECNDataLoad(listTickersString, IntervalUpdate)
                Case rEnums.TypeWebRequest.WebMSNMoney
                    _mainLoader.StartLoadMsnSnapShotData(listTickersString, IntervalUpdate)
                Case rEnums.TypeWebRequest.Alphavantage
                    _mainLoader.StartAlphavantageShotData(listTickersString, interval, My.Settings.ApiKey)
                Case rEnums.TypeWebRequest.AVBatchRealTime
                    _mainLoader.StartLoadAVBatchRealTimeData(listTickersString, intervalSeconds, My.Settings.ApiKey)
            End Select
        Catch ex As Exception
            RTQuotesXLManager.ExcelScreenUpdating(True)
            MsgBox("Procedure 'Start' " & ex.Message, , "RTQuotesXL")
        End Try
    End Sub
#End Region

#Region "ListBox--tickers -----> ListTickerString"

    ''' <summary>
    ''' Tickers string array for input
    ''' </summary>
    ''' <param name="SourceType">Type of source data</param>
    ''' <returns>System.List(Of System.String).</returns>
    ''' <remarks></remarks>
    Private Function TickerArrayToList(ByRef SourceType As rEnums.TypeWebRequest) As List(Of String)
        ' Parses each non-empty TickerArray line of the form ticker:fields, where fields are
        ' entries separated by ';' and each entry has tab-separated parts. An entry with exactly
        ' three parts whose third part is 1 is a vertical column, and its first part names the
        ' field. Each line takes the next position, so the third non-empty line maps to 2 even if
        ' an earlier line repeated a ticker. A repeated name keeps its first position but is still
        ' added to the returned list. Returns Nothing when TickerArray is Nothing or any step
        ' throws.
        Dim result As List(Of String) = Nothing
        Try
            Dim listTickerResult As New List(Of String)
            Dim tickerPosition As Integer = -1

            Dim NameSheetList As String
            Dim columnTitles() As String = Nothing
            Dim verticalSheet As cVerticall = Nothing
            If TickerArray IsNot Nothing Then
                RTQuotesXLManager.ExcelScreenUpdating(False)
                For Each line As String In TickerArray
                    If Not String.IsNullOrEmpty(line) Then
                        'Get ticker name
                        Dim arrayLineTickersAndFields() As String = Split(line, ":")
                        Dim partIndex As Integer = 0
                        Dim NameTicker As String = Nothing
                        Dim listFields As New List(Of rEnums.NaneFields)
                        Dim listNameColumnExcel As New List(Of String)
                        Dim listNumberFormatColumnExcel As New List(Of String)
                        Dim listColumnChange As New List(Of Integer)
                        Dim numberColumnIter As Integer = -1
                        For Each FieldString As String In arrayLineTickersAndFields
                            'Really FieldString is ticker name
                            If partIndex = 0 Then
                                If Not String.IsNullOrEmpty(FieldString) Then
                                    NameTicker = FieldString
                                End If
                            Else
                                For Each subfield As String In FieldString.Split(";".ToCharArray(), StringSplitOptions.RemoveEmptyEntries)
                                    Dim field = subfield.Split(vbTab.ToCharArray(), StringSplitOptions.RemoveEmptyEntries)
                                    ' A third part that is not numeric throws here, and the whole
                                    ' parse then returns Nothing.
                                    If field.Count = 3 AndAlso CInt(field(2)) = 1 Then 'Vertical data
                                        ' One cVerticall is built per ticker and reset to Nothing
                                        ' after use, so the next line starts a fresh one.
                                        If verticalSheet Is Nothing Then
                                            verticalSheet = New cVerticall
                                        End If
                                        numberColumnIter += 1
                                        Dim xField As rEnums.NaneFields = rEnums.IndexNameFieldColumn(field(0))
                                        listFields.Add(xField)
                                        listNameColumnExcel.Add(RTQuotesXLManager.ReturnNameColumnField(field(0), SourceType))
                                        listNumberFormatColumnExcel.Add(ReturnNumberFormatsField(xField))
                                        ' listColumnChange holds the zero-based index, counted
                                        ' among vertical fields only, of each field that gets
                                        ' change formatting.
                                        If ReturnFormatsChangeField(xField) Then
                                            listColumnChange.Add(numberColumnIter)
                                        End If
                                    End If
                                Next
                            End If
                            partIndex += 1
                        Next
                        tickerPosition += 1
                        'Add hashtable for fast search row in data table method FillTickerArray
                        If Not MasFieldPosition.ContainsKey(NameTicker) Then
                            MasFieldPosition.Add(Key:=NameTicker, Value:=tickerPosition)
                        End If
                        listTickerResult.Add(NameTicker)

                        'Creating VerticalData if not crated
                        If listFields.Count > 0 Then
                            '#Sheet name
                            Dim nameVerticalSheet As String = VerticalOutputSheetName & "(" & NameTicker & ")"
                            CreateSheetName(nameVerticalSheet)
                            With verticalSheet
                                .OutputSheetName = nameVerticalSheet
                                .OutputValues = Nothing
                                '# determining the number of rows output to the beginning
                                Dim lastCellAddress As String = RTQuotesXLManager.GotoLastCell(nameVerticalSheet, addressOutput)
                                Dim iRowOutput = CInt(MyExcelProperties.MyExcel.Worksheets(nameVerticalSheet).Range(lastCellAddress).row)
                                ' With a row limit, appending resumes just below the existing data
                                ' but never past the limit. If the last row is 7, there are 5 data
                                ' rows, so RowOutput is 6 when the limit is 100 and 5 when the
                                ' limit is 5. Without a limit, or with fewer than three rows,
                                ' writing starts at table row 1.
                                If iRowOutput >= 3 Then
                                    If LimitNumberOfRowsTo > 0 Then
                                        If (iRowOutput - 2) < LimitNumberOfRowsTo Then
                                            .RowOutput = (iRowOutput - 2) + 1
                                        Else
                                            .RowOutput = LimitNumberOfRowsTo
                                        End If
                                    Else
                                        .RowOutput = 1
                                    End If
                                Else
                                    .RowOutput = 1
                                End If
                                .ColumnsOutput = listFields.Count

                                'Set Output address
                                .ListColumnsOutput = listFields
                                ' Without a row count this is a single-row range from column A
                                ' across ColumnsOutput columns; for example, RowOutput 6 with
                                ' three fields gives A8:C8.
                                .AddressOutputValue = ReturnAddressOutputVerticallTable(.RowOutput, .ColumnsOutput - 1)
                                .LimitNumberOfRowsTo = LimitNumberOfRowsTo
                                .NumberFormatOutputFields = listNumberFormatColumnExcel
                                .ListColumnFormatChangeVertical = listColumnChange

                                .NameTicker = NameTicker
                                'For limit number any rows of sheet
                                If LimitNumberOfRowsTo > 0 Then
                                    .InputAddressRange = ReturnAddressOutputVerticallTable(2, .ColumnsOutput - 1, LimitNumberOfRowsTo - 1)
                                    .OutputAddressRange = ReturnAddressOutputVerticallTable(1, .ColumnsOutput - 1, LimitNumberOfRowsTo)
                                Else
                                    .InputAddressRange = Nothing
                                    .OutputAddressRange = Nothing
                                End If
                                ' A title whose column name came back Nothing stays Nothing in the
                                ' array.
                                ReDim columnTitles(listFields.Count - 1)
                                For i As Integer = 0 To listFields.Count - 1
                                    If listNameColumnExcel(i) IsNot Nothing Then
                                        columnTitles(i) = listNameColumnExcel(i).ToString
                                    End If
                                Next
                                ViewTitleToSheetExcel(nameVerticalSheet, columnTitles, addressOutput, NameTicker)
                                ' With a limit only the fixed window is formatted, plus
                                ' conditional formats when _flagFormatConditions is set. Without a
                                ' limit, formatting covers ConstMaxRowNumberFormat rows starting
                                ' at the current output row.
                                If LimitNumberOfRowsTo > 0 Then
                                    RunNumberFormatVerticalSheet(.OutputSheetName, .NumberFormatOutputFields, .OutputAddressRange, .ListColumnFormatChangeVertical)
                                    If _flagFormatConditions Then
                                        RunFormatConditionsVerticalSheet(.OutputSheetName, .OutputAddressRange, .ListColumnsOutput, .LimitNumberOfRowsTo)
                                    End If
                                Else
                                    RunNumberFormatVerticalSheet(.OutputSheetName, .NumberFormatOutputFields, ReturnAddressOutputVerticallTable(.RowOutput, .ColumnsOutput - 1, ConstMaxRowNumberFormat), .ListColumnFormatChangeVertical)
                                End If
                            End With
                            ' If the ticker is already in the collection, its sheet is still
                            ' prepared, but the earlier entry is kept and the new cVerticall is
                            ' not stored.
                            If Not CheckKeyVerticalDataCollection(NameTicker) Then
                                VerticalDataCollection.Add(verticalSheet, NameTicker)
                            End If
                            verticalSheet = Nothing
                        End If
                        'End Vertical
                    End If
                Next

                ' The main output sheet is created only after all vertical sheets have been
                ' prepared.
                NameSheetList = OutputSheetName
                CreateSheetName(NameSheetList)
                OutputSheetName = NameSheetList
                result = listTickerResult
                RTQuotesXLManager.ExcelScreenUpdating(True)
            End If
        Catch ex As Exception
            RTQuotesXLManager.ExcelScreenUpdating(True)
        End Try
        Return result
    End Function

#End Region

#Region "Checking Collection of verticall data"

    ''' <summary>
    ''' Checks the key vertical data collection.
    ''' </summary>
    ''' <param name="KeyCollection">The key collection.</param>
    ''' <returns></returns>
    Private Function CheckKeyVerticalDataCollection(ByRef KeyCollection As String) As Boolean
        ' Keyed membership test on VerticalDataCollection; any exception from the lookup gives
        ' False instead of propagating.
        Dim result As Boolean = False
        Try
            If VerticalDataCollection.Contains(KeyCollection) Then result = True
        Catch ex As Exception
        End Try
        Return result
    End Function

#End Region


#Region "Vertical Data Export"

    ''' <summary>
    ''' Return address output verticall table
    ''' </summary>
    ''' <param name="iRow">The i row.</param>
    ''' <param name="ColumnsOutput">The columns output.</param>
    ''' <returns></returns>
    Private Function ReturnAddressOutputVerticallTable(ByRef iRow As Integer, ByRef ColumnsOutput As Integer, Optional ByVal iRows As Integer = 0) As String
        ' Builds an A1-style address relative to A3, so table row 1 is sheet row 3 and
        ' ColumnsOutput is the last zero-based column index. An iRows of 0 gives one row, a
        ' positive iRows gives that many rows from iRow, and a negative value gives only the last
        ' cell of row iRow. Example: iRow 2, ColumnsOutput 2 and iRows 9 give A4:C12. On error the
        ' result is Nothing.
        Dim result As String = Nothing
        Try
            With MyExcelProperties.MyExcel
                Dim NameColumn As String = .Range("A3").Cells(iRow, 1).Address(False, False)
                If iRows = 0 Then
                    result = NameColumn & ":" & .Range(NameColumn).Cells(1, ColumnsOutput + 1).Address(False, False)
                ElseIf iRows > 0 Then
                    result = NameColumn & ":" & .Range(NameColumn).Cells(iRows, ColumnsOutput + 1).Address(False, False)
                Else
                    result = .Range("A3").Cells(iRow, ColumnsOutput + 1).Address(False, False)
                End If
            End With
        Catch ex As Exception
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Gives the range that an array the size of MasOutput would fill. It starts at addressOutput,
    ''' offset by one row more than StartAddress's row number. For MasOutput(0 To 4, 0 To 2),
    ''' StartAddress A1 and addressOutput B2, RowStart is 2, the first cell is B3 and the result is
    ''' B3:D7. On error StartAddress is returned unchanged.
    ''' </summary>
    Private Function ReturnAddressOutputMas(ByRef MasOutput(,) As [Object], ByRef StartAddress As String) As String
        Dim result As String = StartAddress
        Try
            Dim RowNum As Integer = UBound(MasOutput, 1) - LBound(MasOutput, 1)
            Dim ColumnNum As Integer = UBound(MasOutput, 2) - LBound(MasOutput, 2)
            With MyExcelProperties.MyExcel
                Dim RowStart As Integer = .Range(StartAddress).Row + 1
                Dim nameColumn As String = .Range(addressOutput).Cells(RowStart, 1).Address(False, False)
                result = nameColumn & ":" & .Range(nameColumn).Cells(RowNum + 1, ColumnNum + 1).Address(False, False)
            End With
        Catch ex As Exception
        End Try
        Return result
    End Function

#End Region

    ''' <summary>
    ''' Stops a running download: it logs the stop, sets stopProcessValue so that
    ''' InvokeAlphavantageDataBuffer discards later batches, and calls the loader's abort method
    ''' that matches WebRequest. A source not listed gets no abort call, and errors are swallowed.
    ''' </summary>
    Public Sub Aborted()
        Try
            ViewOneRecordLogToSheet(RTQuotesXLManager.textStopProcess)
            stopProcessValue = True
            Select Case WebRequest
                Case rEnums.TypeWebRequest.WebYahooServerFree15mDelayedQuotes
                    _mainLoader.AbortLoadRealTimeData()
                Case rEnums.TypeWebRequest.WebYahooServerSummaryQuotes
                    _mainLoader.AbortSnapShotData()
                Case rEnums.TypeWebRequest.WebYahooServerOrderBookQuotes
                    _mainLoader.AbortEcnData()
                Case rEnums.TypeWebRequest.WebMSNMoney
                    _mainLoader.AbortMsnSnapShotData()
                Case rEnums.TypeWebRequest.Alphavantage
                    _mainLoader.AbortAlphavantageData()
                Case rEnums.TypeWebRequest.AVBatchRealTime
                    _mainLoader.AbortAVBatchLoadRealTimeData()
            End Select
        Catch ex As Exception
        End Try
    End Sub

End Class
