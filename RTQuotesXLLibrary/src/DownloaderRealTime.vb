' Turns the events of an ObviLin.MainLoader into worksheet output for real-time quotes. The
' constructor subscribes seven loader events, and mainLoader_RemoveHandler detaches the same
' seven. The data-loaded handlers are serialized by the mLock flag, and request-finished events
' are dispatched by the concrete request type. For MSN snapshots, the rows of the shared grid
' MasView are filled per ticker, using MasFieldPosition for the row and MasField for the column.
' The grid is then written to OutputSheetName at A1, and per-ticker vertical outputs in
' VerticalDataCollection are refreshed. FlagFirst forces a grid rebuild on the first pass, and
' stopProcessValue stops work before anything is written.
Imports ObviLin.Api
Imports ObviLin.Api.Data
Imports ObviLin.Api.Requests
Imports ObviLin.Api.Responses
Imports ObviLin.lib.Extensions
Imports ILog = ObviLin.ILog
Imports LogInfo = ObviLin.LogInfo

Partial Public Class DownloaderRealTime

    ''' <summary>
    ''' Owned by this instance and created in the constructor, which also wires its events; every
    ''' data path below reads from it, either through its responses or through its buffered lists
    ''' and log queue.
    ''' </summary>
    Private ReadOnly _mainLoader As ObviLin.MainLoader

#Region "DeclarationVariables"

    Private Const ConstMaxRowNumberFormat As Integer = 2000

    ''' <summary>
    ''' The constructor clears this list and then adds three entries in order: a date-time format
    ''' with a locale tag, followed by two General formats.
    ''' </summary>
    Private NumberFormatLogFields As List(Of String) = New List(Of String)()

    ''' <summary>
    ''' Maps a ticker name to a zero-based position. The MSN modify methods add 1 to get the MasView
    ''' row, so they never write row 0. A ticker missing from this table is skipped entirely.
    ''' </summary>
    Private MasFieldPosition As Hashtable = New Hashtable()
    Private FlagFirstViewData As Boolean = False

    Private ListException As New List(Of String)

    Private _TickerArray As ArrayList

    Private _WebRequest As rEnums.TypeWebRequest
    Private _OutputSheetName As String
    Private _VerticalOutputSheetName As String
    Private _FieldsOutputToSheet As ArrayList

    Private _DecimalPlaceFormat As Integer

    Private _StyleTableExcel As RTQuotesXLManager.IndexTableStil
    Private _TitleSourceOfData As String

    Private _IntervalUpdate As Integer
    Private _ColorOn As System.Drawing.Color
    Private _ColorOff As System.Drawing.Color
    Private _LimitNumberOfRowsTo As Integer

    Private _ArrayColumnTitle As List(Of String)
    Private _ArrayColumnFieldTitle As List(Of String)

    Private _CheckedListBoxFieldOutputs As String
    Private _flagFormatConditions As Boolean

    ''' <summary>
    ''' Backing field of mLock. It is a plain Boolean, not a synchronization primitive: the
    ''' data-loaded handlers return early while it is True, so a callback that arrives during
    ''' processing is dropped rather than queued.
    ''' </summary>
    Private _mLock As Boolean
    ''' <summary>
    ''' Checked twice in each MSN invoke path: before the log is written, and again after the grid
    ''' is modified. A True value exits without writing the grid to the sheet.
    ''' </summary>
    Private stopProcessValue As Boolean

    Private ListNumberFormats As ArrayList = New ArrayList()

    ''' <summary>
    ''' Top-left cell passed to ViewDataToSheetExcel, so the horizontal grid is always placed
    ''' starting at A1 of OutputSheetName.
    ''' </summary>
    Private Const addressOutput As String = "A1"

    Private ListColumnFormatChange As List(Of Integer) = New List(Of Integer)()
    ''' <summary>
    ''' Starts True. The first MSN pass sets MasView to Nothing, calls CreateMasViewANDMasField with
    ''' the ticker count, then clears this flag, so later passes update the existing grid in place.
    ''' </summary>
    Private FlagFirst As Boolean = True
    ''' <summary>
    ''' Two-dimensional grid indexed (row, column). The row is the MasFieldPosition value plus 1,
    ''' and the column is the index of the field in MasField. Cells the MSN code does not assign
    ''' keep their earlier contents between passes.
    ''' </summary>
    Private MasView As Object(,)
    ''' <summary>
    ''' Column map for MasView. The Select Case blocks read MasField(j) to decide which quote
    ''' property goes into column j, so reordering this array reorders the output columns.
    ''' </summary>
    Private MasField As rEnums.NaneFields()
    ''' <summary>
    ''' Keyed by ticker name. Items are read late-bound through ColumnsOutput, ListColumnsOutput and
    ''' OutputValues, because a Collection returns Object. When it is empty, the vertical refresh is
    ''' skipped entirely.
    ''' </summary>
    Private VerticalDataCollection As Collection = New Collection()

#End Region

#Region "properties"

    Public Property TickerArray() As ArrayList
        Get
            Return _TickerArray
        End Get
        Set(value As ArrayList)
            _TickerArray = value
        End Set
    End Property

    Public Property WebRequest() As rEnums.TypeWebRequest
        Get
            Return _WebRequest
        End Get
        Set(ByVal value As rEnums.TypeWebRequest)
            _WebRequest = value
        End Set
    End Property

    Public Property OutputSheetName() As String
        Get
            Return _OutputSheetName
        End Get
        Set(ByVal value As String)
            _OutputSheetName = value
        End Set
    End Property

    Public Property VerticalOutputSheetName() As String
        Get
            Return _VerticalOutputSheetName
        End Get
        Set(ByVal value As String)
            _VerticalOutputSheetName = value
        End Set
    End Property

    Public Property FieldsOutputToSheet() As ArrayList
        Get
            Return _FieldsOutputToSheet
        End Get
        Set(ByVal value As ArrayList)
            _FieldsOutputToSheet = value
        End Set
    End Property

    Public Property DecimalPlaceFormat() As Integer
        Get
            Return _DecimalPlaceFormat
        End Get
        Set(ByVal value As Integer)
            _DecimalPlaceFormat = value
        End Set
    End Property

    Public Property StyleTableExcel() As RTQuotesXLManager.IndexTableStil
        Get
            Return _StyleTableExcel
        End Get
        Set(ByVal value As RTQuotesXLManager.IndexTableStil)
            _StyleTableExcel = value
        End Set
    End Property

    Public Property TitleSourceOfData() As String
        Get
            Return _TitleSourceOfData
        End Get
        Set(ByVal value As String)
            _TitleSourceOfData = value
        End Set
    End Property


    Public Property IntervalUpdate() As Integer
        Get
            Return _IntervalUpdate
        End Get
        Set(ByVal value As Integer)
            _IntervalUpdate = value
        End Set
    End Property

    Public Property ColorOn() As System.Drawing.Color
        Get
            Return _ColorOn
        End Get
        Set(ByVal value As System.Drawing.Color)
            _ColorOn = value
        End Set
    End Property

    Public Property ColorOff() As System.Drawing.Color
        Get
            Return _ColorOff
        End Get
        Set(ByVal value As System.Drawing.Color)
            _ColorOff = value
        End Set
    End Property

    Public Property LimitNumberOfRowsTo() As Integer
        Get
            Return _LimitNumberOfRowsTo
        End Get
        Set(ByVal value As Integer)
            _LimitNumberOfRowsTo = value
        End Set
    End Property

    Public Property ArrayColumnTitle() As List(Of String)
        Get
            Return _ArrayColumnTitle
        End Get
        Set(ByVal value As List(Of String))
            _ArrayColumnTitle = value
        End Set
    End Property

    Public Property ArrayColumnFieldTitle() As List(Of String)
        Get
            Return _ArrayColumnFieldTitle
        End Get
        Set(ByVal value As List(Of String))
            _ArrayColumnFieldTitle = value
        End Set
    End Property

    Public Property CheckedListBoxFieldOutputs() As String
        Get
            Return _CheckedListBoxFieldOutputs
        End Get
        Set(ByVal value As String)
            _CheckedListBoxFieldOutputs = value
        End Set
    End Property

    Public Property flagFormatConditions() As Boolean
        Get
            Return _flagFormatConditions
        End Get
        Set(ByVal value As Boolean)
            _flagFormatConditions = value
        End Set
    End Property

    ''' <summary>
    ''' No access modifier, so it is Public by default. This is the flag that the data-loaded
    ''' handlers test and set around their work.
    ''' </summary>
    Property mLock() As Boolean
        Get
            Return _mLock
        End Get
        Set(ByVal value As Boolean)
            _mLock = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' The seven AddHandler calls here must stay in step with the RemoveHandler calls in
    ''' mainLoader_RemoveHandler. A handler added here but not removed there keeps receiving loader
    ''' events after detaching.
    ''' </summary>
    Sub New()
        _mainLoader = New ObviLin.MainLoader()
        AddHandler _mainLoader.OnRequestFinished, AddressOf _mainLoader_OnRequestFinishedEvent
        AddHandler _mainLoader.OnRequestStart, AddressOf _mainLoader_OnRequestStartEvent
        AddHandler _mainLoader.OnRequestTimeOut, AddressOf _mainLoader_OnTimedOutEvent
        AddHandler _mainLoader.OnRequestWebException, AddressOf _mainLoader_OnWebExceptionEvent
        AddHandler _mainLoader.OnRealTimeRequestsAborted, AddressOf _mainloader_OnRealTimeRequestsAborted
        AddHandler _mainLoader.OnYahooRealTimeDataLoaded, AddressOf _mainloader_OnYahooSnapShotDataLoaded
        AddHandler _mainLoader.OnAlphavantageDataLoaded, AddressOf _mainloader_OnAlphavantageDataLoaded
        ' Clear runs before the Adds, so the list always ends up with exactly these three entries
        ' in this order.
        NumberFormatLogFields.Clear()
        NumberFormatLogFields.Add("[$-409]dd-MMM-yyyy h:mm:ss;@")
        NumberFormatLogFields.Add("General")
        NumberFormatLogFields.Add("General")
        FlagFirstViewData = False
        ' Starts unlocked, so the first data-loaded callback is processed.
        mLock = False
    End Sub


    ''' <summary>
    ''' Removes the delegates added in the constructor; RemoveHandler with the same AddressOf target
    ''' matches the delegate that AddHandler created. Call this before dropping the instance, so the
    ''' loader stops raising events into it.
    ''' </summary>
    Public Sub mainLoader_RemoveHandler()
        RemoveHandler _mainLoader.OnRequestFinished, AddressOf _mainLoader_OnRequestFinishedEvent
        RemoveHandler _mainLoader.OnRequestStart, AddressOf _mainLoader_OnRequestStartEvent
        RemoveHandler _mainLoader.OnRequestTimeOut, AddressOf _mainLoader_OnTimedOutEvent
        RemoveHandler _mainLoader.OnRequestWebException, AddressOf _mainLoader_OnWebExceptionEvent
        RemoveHandler _mainLoader.OnRealTimeRequestsAborted, AddressOf _mainloader_OnRealTimeRequestsAborted
        RemoveHandler _mainLoader.OnYahooRealTimeDataLoaded, AddressOf _mainloader_OnYahooSnapShotDataLoaded
        RemoveHandler _mainLoader.OnAlphavantageDataLoaded, AddressOf _mainloader_OnAlphavantageDataLoaded
    End Sub

    ''' <summary>
    ''' Routes a Yahoo real-time batch by request type: Summary goes to InvokeSnapShotDataBuffer and
    ''' ECN goes to InvokeEcnDataBuffer. Any other request type does nothing, but it still takes and
    ''' releases the lock.
    ''' </summary>
    Private Sub _mainloader_OnYahooSnapShotDataLoaded(ByRef list As ArrayList, ByRef requestType As ObviLin.Enums.RealTimeRequestType)
        Try
            ' A callback that arrives while another data-loaded handler holds the flag is
            ' discarded, so its list is never shown.
            If mLock Then
                Return
            End If
            mLock = True
            If requestType = ObviLin.Enums.RealTimeRequestType.Summary Then
                InvokeSnapShotDataBuffer(list)
            ElseIf requestType = ObviLin.Enums.RealTimeRequestType.ECN Then
                InvokeEcnDataBuffer(list)
            End If
            mLock = False
        Catch ex As Exception
            ' Releases the flag on failure too. Without this, one exception would leave mLock
            ' True, and every later data-loaded callback would return at the first check.
            mLock = False
        End Try
    End Sub

    Private Sub _mainloader_OnRealTimeRequestsAborted()

    End Sub

    ''' <summary>
    ''' Shows the web exception text as a single log record on the sheet, then pumps the Windows
    ''' message queue so Excel stays responsive between requests.
    ''' </summary>
    Private Sub _mainLoader_OnWebExceptionEvent(ByVal exception As System.Net.WebException, ByVal request As ObviLin.Api.Requests.IxdeliaRequest)
        ViewOneRecordLogToSheet(exception.Message)
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Only pumps pending messages. A timeout produces no sheet output here.
    ''' </summary>
    Private Sub _mainLoader_OnTimedOutEvent(ByVal request As ObviLin.Api.Requests.IxdeliaRequest)
        Application.DoEvents()
    End Sub

    Private Sub _mainLoader_OnRequestStartEvent(ByVal request As ObviLin.Api.Requests.IxdeliaRequest)
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Uses the same drop-while-busy pattern as the Yahoo handler, and it shares the same mLock. A
    ''' Yahoo callback in progress therefore also causes Alpha Vantage data to be dropped, and the
    ''' reverse.
    ''' </summary>
    Private Sub _mainloader_OnAlphavantageDataLoaded(ByRef list As ArrayList)
        Try
            If mLock Then
                Return
            End If
            mLock = True
            InvokeAlphavantageDataBuffer(list)
            mLock = False
        Catch ex As Exception
            mLock = False
        End Try
    End Sub

    ''' <summary>
    ''' Dispatches on the concrete request type. For Yahoo and Alpha Vantage batch requests, a
    ''' present response is shown directly; otherwise the loader's buffered data is used. For MSN,
    ''' the Nothing check is deferred to InvokeMsnSnapShotData. Any exception is swallowed, so one
    ''' bad response does not stop the loader's event flow.
    ''' </summary>
    Private Sub _mainLoader_OnRequestFinishedEvent(ByVal request As ObviLin.Api.Requests.IxdeliaRequest)
        Try
            If TypeOf (request) Is LoadYahooRealTimeDataRequest Then
                Dim resp As LoadYahooRealTimeDataResponse = request.Response
                If resp IsNot Nothing Then
                    InvokeRealTimeData(resp)
                Else
                    InvokeRealTimeDataBuffer()
                End If

            ElseIf TypeOf (request) Is ObviLin.LoadAVBatchRealtimeDataRequest Then
                Dim resp As ObviLin.LoadAVBatchRealtimeDataResponse = request.Response
                If resp IsNot Nothing Then
                    InvokeAVBatchRealTimeData(resp)
                Else
                    InvokeAVBatchRealTimeDataBuffer()
                End If
            ElseIf TypeOf (request) Is LoadMsnShapShotDataRequest Then
                Dim resp As LoadMsnShapShotDataResponse = request.Response
                InvokeMsnSnapShotData(resp)
            End If
        Catch ex As Exception
        End Try
        Return
    End Sub

    ''' <summary>
    ''' A non-Nothing response goes to the single-snapshot path. Nothing goes to the buffer path,
    ''' which ignores the response and reads the loader's accumulated list instead.
    ''' </summary>
    Private Sub InvokeMsnSnapShotData(ByRef response As LoadMsnShapShotDataResponse)
        If response IsNot Nothing Then
            InvokeMsnMoney(response)
        Else
            InvokeMsnMoneyBuffer(response)
        End If
    End Sub

    ''' <summary>
    ''' Buffer variant of InvokeMsnMoney. The data comes from _mainLoader.GetMsnSnapShotDataList,
    ''' not from the response, which is Nothing on this path. Screen updating is turned off first,
    ''' and each return and the Catch turn it back on, so Excel is not left frozen.
    ''' </summary>
    Private Sub InvokeMsnMoneyBuffer(ByRef response As LoadMsnShapShotDataResponse)
        RTQuotesXLManager.ExcelScreenUpdating(False)
        Try
            Dim logbuffer As ArrayList = _mainLoader.Manager.Log.GetLogQueue
            Dim dataBuffer As ArrayList = _mainLoader.GetMsnSnapShotDataList
            Dim title = RTQuotesXLManager.textSourceOfData & TitleSourceOfData
            ' The stop check comes before any sheet write, so a stopped run does not even output
            ' the pending log queue.
            If stopProcessValue Then
                RTQuotesXLManager.ExcelScreenUpdating(True)
                Return
            End If
            ' The log records are written before the data grid, so log output still appears if the
            ' grid update later fails.
            If logbuffer IsNot Nothing Then
                ViewLogDataToSheet(logbuffer)
            End If
            ' On the first pass the grid is rebuilt, sized from the number of tracked tickers.
            ' Both branches then run the same modify call, so only the rebuild differs between
            ' them.
            If FlagFirst = True Then
                MasView = Nothing
                CreateMasViewANDMasField(MasFieldPosition.Count)
                FlagFirst = False
                ModifyMasMSNMoneyDataBuffer(dataBuffer)
            Else
                ModifyMasMSNMoneyDataBuffer(dataBuffer)
            End If
            ' The second check runs after MasView has been modified. A stop here keeps the
            ' in-memory changes but skips writing them to the sheet and refreshing the vertical
            ' outputs.
            If stopProcessValue Then
                RTQuotesXLManager.ExcelScreenUpdating(True)
                Return
            End If
            ViewDataToSheetExcel(OutputSheetName, MasView, addressOutput, title)
            ' The vertical outputs are refreshed only after the horizontal grid has been written,
            ' and only when at least one ticker has a vertical entry.
            If VerticalDataCollection.Count > 0 Then
                InvokeVerticalData()
            End If
            Application.DoEvents()
            RTQuotesXLManager.ExcelScreenUpdating(True)
        Catch ex As Exception
            RTQuotesXLManager.ExcelScreenUpdating(True)
        End Try
    End Sub

    ''' <summary>
    ''' Same sequence as InvokeMsnMoneyBuffer, but it reads the single snapshot in
    ''' response.RealTimeData. It relies on the caller having checked that the response is not
    ''' Nothing; otherwise the Catch restores screen updating and nothing is shown.
    ''' </summary>
    Private Sub InvokeMsnMoney(ByRef response As LoadMsnShapShotDataResponse)
        RTQuotesXLManager.ExcelScreenUpdating(False)
        Try
            Dim logbuffer As ArrayList = _mainLoader.Manager.Log.GetLogQueue
            Dim data As MsnSnapShotData = response.RealTimeData
            Dim title = RTQuotesXLManager.textSourceOfData & TitleSourceOfData
            If stopProcessValue Then
                RTQuotesXLManager.ExcelScreenUpdating(True)
                Return
            End If
            If logbuffer IsNot Nothing Then
                ViewLogDataToSheet(logbuffer)
            End If
            If FlagFirst = True Then
                MasView = Nothing
                CreateMasViewANDMasField(MasFieldPosition.Count)
                FlagFirst = False
                ModifyMasMSNMoneyData(data)
            Else
                ModifyMasMSNMoneyData(data)
            End If
            If stopProcessValue Then
                RTQuotesXLManager.ExcelScreenUpdating(True)
                Return
            End If

            ViewDataToSheetExcel(OutputSheetName, MasView, addressOutput, title)
            If VerticalDataCollection.Count > 0 Then
                InvokeVerticalData()
            End If
            Application.DoEvents()
            RTQuotesXLManager.ExcelScreenUpdating(True)
        Catch ex As Exception
            RTQuotesXLManager.ExcelScreenUpdating(True)
        End Try
    End Sub

    ''' <summary>
    ''' Copies every quote of every buffered snapshot into its MasView row. Nothing snapshots and
    ''' Nothing quotes are skipped. The result is the never-assigned local value, which is Nothing,
    ''' and the callers discard it.
    ''' </summary>
    Private Function ModifyMasMSNMoneyDataBuffer(ByRef dataBuffer As ArrayList)
        Dim value
        Try
            Dim i As Integer = -1
            Dim j As Integer
            Dim verticalCount As Integer = VerticalDataCollection.Count
            Dim ticker As String
            For Each data As MsnSnapShotData In dataBuffer
                If Not data Is Nothing Then
                    For Each quote As MsnSnapShotQuote In data.Stocks
                        If Not quote Is Nothing Then
                            ticker = quote.Name
                            Dim c As Integer = -1
                            ' Example: if MasFieldPosition("MSFT") is 0 and MasField is {_name,
                            ' _last, _systemtime}, then c is 1 and the loop sets MasView(1,0) to
                            ' the name, MasView(1,1) to Last, and MasView(1,2) to the current
                            ' time. An unknown ticker leaves c at -1 and is skipped.
                            If MasFieldPosition.ContainsKey(ticker) Then c = MasFieldPosition(ticker) + 1
                            If c > -1 Then
                                ' Visits every column, whatever its field. Only the fields with an
                                ' assignment below change a cell.
                                For j = LBound(MasField) To UBound(MasField)
                                    Select Case MasField(j)

                                        ' These field cases have no body, so an MSN quote leaves
                                        ' those columns unchanged; the cell keeps whatever it held
                                        ' before.
                                        Case rEnums.NaneFields._ticker

                                        Case rEnums.NaneFields._ask

                                        Case rEnums.NaneFields._asksize

                                        Case rEnums.NaneFields._bid

                                        Case rEnums.NaneFields._bidsize

                                        Case rEnums.NaneFields._quotekdate

                                        Case rEnums.NaneFields._tradetime

                                        Case rEnums.NaneFields._open

                                        Case rEnums.NaneFields._avgvolume

                                        Case rEnums.NaneFields._oneyeartargetprice

                                        Case rEnums.NaneFields._daysrange

                                        Case rEnums.NaneFields._exchange

                                        Case rEnums.NaneFields._divyield

                                        Case rEnums.NaneFields._name
                                            MasView(c, j) = quote.Name

                                        Case rEnums.NaneFields._last
                                            MasView(c, j) = quote.Last

                                        Case rEnums.NaneFields._previousclose
                                            MasView(c, j) = quote.PreviousClose

                                        Case rEnums.NaneFields._high
                                            MasView(c, j) = quote.High

                                        Case rEnums.NaneFields._low
                                            MasView(c, j) = quote.Low

                                        Case rEnums.NaneFields._volume
                                            MasView(c, j) = quote.Volume

                                        Case rEnums.NaneFields._change
                                            MasView(c, j) = quote.Change

                                        Case rEnums.NaneFields._percentchange
                                            MasView(c, j) = quote.PercentChange

                                        Case rEnums.NaneFields._fivtytwoweekrange
                                            MasView(c, j) = quote.FivtyTwoWeekRange

                                        Case rEnums.NaneFields._marketcap
                                            MasView(c, j) = quote.MarketCap

                                        Case rEnums.NaneFields._eps
                                            MasView(c, j) = quote.Eps

                                        Case rEnums.NaneFields._pe
                                            MasView(c, j) = quote.PE

                                        Case rEnums.NaneFields._sharesOut
                                            MasView(c, j) = quote.SharesOut

                                        Case rEnums.NaneFields._fullname
                                            MasView(c, j) = quote.FullName

                                        ' Stamped with the local clock when the row is processed,
                                        ' not with a time carried by the quote.
                                        Case rEnums.NaneFields._systemtime
                                            MasView(c, j) = DateTime.Now

                                    End Select
                                Next
                                ' verticalCount is read once before the loops, so it reflects the
                                ' collection as it was when the call began.
                                If verticalCount > 0 Then
                                    ticker = quote.Name
                                    ' Only tickers with an entry in VerticalDataCollection get a
                                    ' vertical row. ModifyVerticalMasMSNMoneyData repeats this
                                    ' check itself.
                                    If CheckKeyVerticalDataCollection(ticker) Then
                                        ModifyVerticalMasMSNMoneyData(quote)
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If
            Next
        Catch ex As Exception

        End Try
        Return value
    End Function

    ''' <summary>
    ''' Single-snapshot twin of ModifyMasMSNMoneyDataBuffer, with the same row lookup and column
    ''' mapping. If data is Nothing, the loop throws and the Catch swallows it, leaving MasView
    ''' unchanged. Any exception stops the remaining quotes, but rows already written stay written.
    ''' </summary>
    Private Function ModifyMasMSNMoneyData(ByRef data As MsnSnapShotData)
        Dim value
        Try
            Dim i As Integer = -1
            Dim j As Integer
            Dim verticalCount As Integer = VerticalDataCollection.Count
            Dim ticker As String
            For Each quote As MsnSnapShotQuote In data.Stocks
                If Not quote Is Nothing Then
                    ticker = quote.Name
                    Dim c As Integer = -1
                    If MasFieldPosition.ContainsKey(ticker) Then c = MasFieldPosition(ticker) + 1
                    If c > -1 Then
                        For j = LBound(MasField) To UBound(MasField)
                            Select Case MasField(j)

                                Case rEnums.NaneFields._ticker

                                Case rEnums.NaneFields._ask

                                Case rEnums.NaneFields._asksize

                                Case rEnums.NaneFields._bid

                                Case rEnums.NaneFields._bidsize

                                Case rEnums.NaneFields._quotekdate

                                Case rEnums.NaneFields._tradetime

                                Case rEnums.NaneFields._open

                                Case rEnums.NaneFields._avgvolume

                                Case rEnums.NaneFields._oneyeartargetprice

                                Case rEnums.NaneFields._daysrange

                                Case rEnums.NaneFields._exchange

                                Case rEnums.NaneFields._divyield

                                Case rEnums.NaneFields._name
                                    MasView(c, j) = quote.Name

                                Case rEnums.NaneFields._last
                                    MasView(c, j) = quote.Last

                                Case rEnums.NaneFields._previousclose
                                    MasView(c, j) = quote.PreviousClose

                                Case rEnums.NaneFields._high
                                    MasView(c, j) = quote.High

                                Case rEnums.NaneFields._low
                                    MasView(c, j) = quote.Low

                                Case rEnums.NaneFields._volume
                                    MasView(c, j) = quote.Volume

                                Case rEnums.NaneFields._change
                                    MasView(c, j) = quote.Change

                                Case rEnums.NaneFields._percentchange
                                    MasView(c, j) = quote.PercentChange

                                Case rEnums.NaneFields._fivtytwoweekrange
                                    MasView(c, j) = quote.FivtyTwoWeekRange

                                Case rEnums.NaneFields._marketcap
                                    MasView(c, j) = quote.MarketCap

                                Case rEnums.NaneFields._eps
                                    MasView(c, j) = quote.Eps

                                Case rEnums.NaneFields._pe
                                    MasView(c, j) = quote.PE

                                Case rEnums.NaneFields._sharesOut
                                    MasView(c, j) = quote.SharesOut

                                Case rEnums.NaneFields._fullname
                                    MasView(c, j) = quote.FullName

                                ' Like the buffer variant, this uses the processing time. The
                                ' vertical output instead prefers the time of the ticker's log
                                ' record.
                                Case rEnums.NaneFields._systemtime
                                    MasView(c, j) = DateTime.Now

                            End Select
                        Next
                        If verticalCount > 0 Then
                            ticker = quote.Name
                            If CheckKeyVerticalDataCollection(ticker) Then
                                ModifyVerticalMasMSNMoneyData(quote)
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
        Return value
    End Function

    ''' <summary>
    ''' Builds a fresh array with one slot per vertical column, filled in the order of
    ''' ListColumnsOutput. The whole array replaces OutputValues. Because the array is new, fields
    ''' with no assignment end up as Nothing here, whereas in MasView they keep their old value.
    ''' </summary>
    Private Sub ModifyVerticalMasMSNMoneyData(ByRef parameter As MsnSnapShotQuote)
        Try
            Dim ticker As String = parameter.Name
            If CheckKeyVerticalDataCollection(ticker) Then
                Dim newcolumnCounts As Integer = VerticalDataCollection(ticker).ColumnsOutput
                Dim newlistColumns As List(Of rEnums.NaneFields) = VerticalDataCollection(ticker).ListColumnsOutput
                ' A VB array declared with upper bound count-1 has length count. With zero columns
                ' it is empty and the loop runs no iterations.
                Dim NewoutputFields(newcolumnCounts - 1) As Object
                Dim i As Integer
                For i = 0 To newcolumnCounts - 1
                    Dim CompareField = newlistColumns(i)
                    Select Case CompareField
                        Case rEnums.NaneFields._ticker

                        Case rEnums.NaneFields._ask

                        Case rEnums.NaneFields._asksize

                        Case rEnums.NaneFields._bid

                        Case rEnums.NaneFields._bidsize

                        Case rEnums.NaneFields._quotekdate

                        Case rEnums.NaneFields._tradetime

                        Case rEnums.NaneFields._open

                        Case rEnums.NaneFields._avgvolume

                        Case rEnums.NaneFields._oneyeartargetprice

                        Case rEnums.NaneFields._daysrange

                        Case rEnums.NaneFields._exchange

                        Case rEnums.NaneFields._divyield

                        Case rEnums.NaneFields._name
                            NewoutputFields(i) = parameter.Name

                        Case rEnums.NaneFields._last
                            NewoutputFields(i) = parameter.Last

                        Case rEnums.NaneFields._previousclose
                            NewoutputFields(i) = parameter.PreviousClose

                        Case rEnums.NaneFields._high
                            NewoutputFields(i) = parameter.High

                        Case rEnums.NaneFields._low
                            NewoutputFields(i) = parameter.Low

                        Case rEnums.NaneFields._volume
                            NewoutputFields(i) = parameter.Volume

                        Case rEnums.NaneFields._change
                            NewoutputFields(i) = parameter.Change

                        Case rEnums.NaneFields._percentchange
                            NewoutputFields(i) = parameter.PercentChange

                        Case rEnums.NaneFields._fivtytwoweekrange
                            NewoutputFields(i) = parameter.FivtyTwoWeekRange

                        Case rEnums.NaneFields._marketcap
                            NewoutputFields(i) = parameter.MarketCap

                        Case rEnums.NaneFields._eps
                            NewoutputFields(i) = parameter.Eps

                        Case rEnums.NaneFields._pe
                            NewoutputFields(i) = parameter.PE

                        Case rEnums.NaneFields._sharesOut
                            NewoutputFields(i) = parameter.SharesOut

                        Case rEnums.NaneFields._fullname
                            NewoutputFields(i) = parameter.FullName

                        Case rEnums.NaneFields._systemtime
                            ' Uses the date of the loader's RequetFinished log record for this
                            ' ticker when one exists, and falls back to the current time
                            ' otherwise.
                            Dim logrec As LogInfo = _mainLoader.Manager.Log.GetRecordByTickerNameAndErrorCode(ticker, ObviLin.Enums.LogEvent.RequetFinished)
                            If logrec IsNot Nothing Then
                                NewoutputFields(i) = logrec.RecordDate
                            Else
                                NewoutputFields(i) = DateTime.Now
                            End If
                    End Select
                Next
                ' The whole OutputValues array is replaced in one assignment, so readers never see
                ' a half-filled array. If an exception occurs before this line, the previous
                ' values are kept.
                VerticalDataCollection(ticker).OutputValues = NewoutputFields
            End If
        Catch ex As Exception

        End Try
    End Sub

#Region "Helper functions"

    ''' <summary>
    ''' Shows one log record for a request: the response title when a response exists, otherwise the
    ''' exception message. A Nothing request, or one with neither a response nor an exception,
    ''' writes nothing.
    ''' </summary>
    Private Sub InvokeLogData(ByVal request As ObviLin.Api.Requests.IxdeliaRequest)
        If request IsNot Nothing AndAlso request.Response IsNot Nothing Then
            ViewOneRecordLogToSheet(request.Response.Title)
        ElseIf request IsNot Nothing AndAlso request.Exception IsNot Nothing Then
            ViewOneRecordLogToSheet(request.Exception.Message)
        End If
    End Sub

#End Region

End Class
