Imports System.Net
Imports System.Threading
Imports ObviLin.Api.Requests
Imports ObviLin.Api.Responses

''' <summary>
''' Loads the quotes of each source on a background thread, once or again every period, until
''' its Abort method is called. Events reach the subscriber on the thread that called Start: they
''' are posted to that thread's SynchronizationContext, or raised directly when it has none.
''' Each round clears the log, then every request logs its start and its end for each ticker.
''' </summary>
Public Class MainLoader

    Public Event OnRequestStart(ByVal request As IxdeliaRequest)
    Public Event OnRequestFinished(ByVal request As IxdeliaRequest)
    Public Event OnRequestTimeOut(ByVal request As IxdeliaRequest)
    Public Event OnRequestWebException(ByVal exception As WebException, ByVal request As IxdeliaRequest)
    Public Event OnRealTimeRequestsAborted()
    Public Event OnYahooRealTimeDataLoaded(ByRef list As ArrayList, ByRef requestType As Enums.RealTimeRequestType)
    Public Event OnAlphavantageDataLoaded(ByRef list As ArrayList)

    Private ReadOnly _manager As Manager = New Manager()

    ' The data of the last answered request of each one-request source.
    Private _yahooRealTimeList As New ArrayList()
    Private _avBatchRealTimeList As New ArrayList()
    Private _msnSnapShotDataList As New ArrayList()

    Private _realTimeJob As LoadJob
    Private _snapShotJob As LoadJob
    Private _ecnJob As LoadJob
    Private _msnJob As LoadJob
    Private _alphavantageJob As LoadJob
    Private _avBatchJob As LoadJob

    Public ReadOnly Property Manager() As Manager
        Get
            Return _manager
        End Get
    End Property

    Public Function GetYahooRealTimeList() As ArrayList
        Return _yahooRealTimeList
    End Function

    Public Function GetAVBatchRealTimeList() As ArrayList
        Return _avBatchRealTimeList
    End Function

    Public Function GetMsnSnapShotDataList() As ArrayList
        Return _msnSnapShotDataList
    End Function

#Region " Start "

    ''' <summary>
    ''' One request for all tickers every interval seconds (once for 0 or less); OnRequestFinished
    ''' carries it, and GetYahooRealTimeList keeps its YahooRealTimeData.
    ''' </summary>
    Public Sub StartLoadYahooRealTimeData(ByVal tickers As List(Of String), ByVal interval As Integer)
        _realTimeJob = StartJob(_realTimeJob, interval,
            Sub(job) LoadAll(job, tickers, New LoadYahooRealTimeDataRequest(_manager, tickers),
                Sub(r) _yahooRealTimeList = New ArrayList From {CType(r, LoadYahooRealTimeDataResponse).RealTimeData}))
    End Sub

    ''' <summary>
    ''' One summary page per ticker; then OnYahooRealTimeDataLoaded with their YahooSnapShotData
    ''' and the Summary request type.
    ''' </summary>
    Public Sub StartYahooSnapShotData(ByVal tickers As List(Of String), ByVal interval As Integer)
        _snapShotJob = StartJob(_snapShotJob, interval,
            Sub(job)
                Dim list As ArrayList = LoadEach(job, tickers,
                    Function(t) New LoadYahooSnapShotDataRequest(_manager, t),
                    Function(r) CType(r, LoadYahooSnapShotDataResponse).SnapShotData)
                Raise(job, Sub() RaiseEvent OnYahooRealTimeDataLoaded(list, Enums.RealTimeRequestType.Summary))
            End Sub)
    End Sub

    ''' <summary>
    ''' One order-book request for all tickers; OnYahooRealTimeDataLoaded with its
    ''' YahooECNRealTimeData and the ECN request type, then OnRequestFinished.
    ''' </summary>
    Public Sub StartYahooECNDataLoad(ByVal tickers As List(Of String), ByVal interval As Integer)
        _ecnJob = StartJob(_ecnJob, interval,
            Sub(job) LoadAll(job, tickers, New LoadYahooECNDataRequest(_manager, tickers),
                Sub(r)
                    Dim list As New ArrayList(CType(r, LoadYahooECNDataResponse).RealTimeData)
                    Raise(job, Sub() RaiseEvent OnYahooRealTimeDataLoaded(list, Enums.RealTimeRequestType.ECN))
                End Sub))
    End Sub

    ''' <summary>
    ''' One request for all tickers; OnRequestFinished carries it, and GetMsnSnapShotDataList
    ''' keeps its MsnSnapShotData.
    ''' </summary>
    Public Sub StartLoadMsnSnapShotData(ByVal tickers As List(Of String), ByVal interval As Integer)
        _msnJob = StartJob(_msnJob, interval,
            Sub(job) LoadAll(job, tickers, New LoadMsnShapShotDataRequest(_manager, tickers),
                Sub(r) _msnSnapShotDataList = New ArrayList From {CType(r, LoadMsnShapShotDataResponse).RealTimeData}))
    End Sub

    ''' <summary>
    ''' One intraday request per ticker, repeated at the interval's length (once for none); when
    ''' all have answered, OnAlphavantageDataLoaded with their AlphavantageRealTimeData.
    ''' </summary>
    Public Sub StartAlphavantageShotData(ByVal tickers As List(Of String), ByVal interval As AlphavantageRealTimeData.Intervals, ByVal apiKey As String)
        _alphavantageJob = StartJob(_alphavantageJob, IntervalSeconds(interval),
            Sub(job)
                Dim list As ArrayList = LoadEach(job, tickers,
                    Function(t) New LoadAlphavantageRealTimeDataRequest(_manager, apiKey, t, interval),
                    Function(r) CType(r, LoadAlphavantageRealTimeDataResponse).SnapShotData)
                Raise(job, Sub() RaiseEvent OnAlphavantageDataLoaded(list))
            End Sub)
    End Sub

    ''' <summary>
    ''' One batch request for all tickers every interval seconds (once for 0 or -1);
    ''' OnRequestFinished carries it, and GetAVBatchRealTimeList keeps its AVBatchRealTimeData.
    ''' </summary>
    Public Sub StartLoadAVBatchRealTimeData(ByVal tickers As List(Of String), ByVal interval As Integer, ByVal apiKey As String)
        _avBatchJob = StartJob(_avBatchJob, interval,
            Sub(job) LoadAll(job, tickers, New LoadAVBatchRealtimeDataRequest(_manager, apiKey, tickers),
                Sub(r) _avBatchRealTimeList = New ArrayList From {CType(r, LoadAVBatchRealtimeDataResponse).RealTimeData}))
    End Sub

    Private Shared Function IntervalSeconds(ByVal interval As AlphavantageRealTimeData.Intervals) As Integer
        Select Case interval
            Case AlphavantageRealTimeData.Intervals.min1
                Return 60
            Case AlphavantageRealTimeData.Intervals.min5
                Return 300
            Case AlphavantageRealTimeData.Intervals.min15
                Return 900
            Case AlphavantageRealTimeData.Intervals.min30
                Return 1800
            Case AlphavantageRealTimeData.Intervals.min60
                Return 3600
            Case Else
                Return 0
        End Select
    End Function

#End Region

#Region " Abort "

    Public Sub AbortLoadRealTimeData()
        AbortJob(_realTimeJob)
    End Sub

    Public Sub AbortSnapShotData()
        AbortJob(_snapShotJob)
    End Sub

    Public Sub AbortEcnData()
        AbortJob(_ecnJob)
    End Sub

    Public Sub AbortMsnSnapShotData()
        AbortJob(_msnJob)
    End Sub

    Public Sub AbortAlphavantageData()
        AbortJob(_alphavantageJob)
    End Sub

    Public Sub AbortAVBatchLoadRealTimeData()
        AbortJob(_avBatchJob)
    End Sub

    ''' <summary>
    ''' Ends the repeats; events of the job not yet delivered are dropped.
    ''' </summary>
    Private Sub AbortJob(ByVal job As LoadJob)
        If job IsNot Nothing Then job.Aborted.Set()
        RaiseEvent OnRealTimeRequestsAborted()
    End Sub

#End Region

#Region " Requests "

    ''' <summary>
    ''' One source's loading: the context of the thread that started it, and the abort signal.
    ''' </summary>
    Private Class LoadJob
        Public ReadOnly Context As SynchronizationContext = SynchronizationContext.Current
        Public ReadOnly Aborted As New ManualResetEvent(False)
    End Class

    ''' <summary>
    ''' Runs round on a background thread now and then every periodSeconds from the start of the
    ''' last round, until aborted; once when periodSeconds is 0 or less. A job it replaces stops.
    ''' </summary>
    Private Function StartJob(ByVal previous As LoadJob, ByVal periodSeconds As Integer, ByVal round As Action(Of LoadJob)) As LoadJob
        If previous IsNot Nothing Then previous.Aborted.Set()
        Dim job As New LoadJob()
        Dim worker As New Thread(
            Sub()
                Do
                    Dim started As Date = Date.Now
                    _manager.Log.LogClear()
                    round(job)
                    If periodSeconds <= 0 Then Exit Do
                    Dim wait As Double = (started.AddSeconds(periodSeconds) - Date.Now).TotalMilliseconds
                    If job.Aborted.WaitOne(CInt(Math.Max(0, wait))) Then Exit Do
                Loop
            End Sub)
        worker.IsBackground = True
        worker.Start()
        Return job
    End Function

    ''' <summary>
    ''' One request per ticker, in order; the data of each answered one, then OnRequestFinished.
    ''' </summary>
    Private Function LoadEach(ByVal job As LoadJob, ByVal tickers As List(Of String), ByVal newRequest As Func(Of String, IxdeliaRequest), ByVal dataOf As Func(Of IxdeliaWebResponse, Object)) As ArrayList
        Dim list As New ArrayList()
        For Each ticker As String In tickers
            If job.Aborted.WaitOne(0) Then Exit For
            Dim request As IxdeliaRequest = newRequest(ticker)
            If Execute(job, request, {ticker}) Then
                list.Add(dataOf(request.Response))
                Raise(job, Sub() RaiseEvent OnRequestFinished(request))
            End If
        Next
        Return list
    End Function

    ''' <summary>
    ''' One request for all tickers; when answered, keep gets its response, then OnRequestFinished.
    ''' </summary>
    Private Sub LoadAll(ByVal job As LoadJob, ByVal tickers As List(Of String), ByVal request As IxdeliaRequest, ByVal keep As Action(Of IxdeliaWebResponse))
        If Execute(job, request, tickers) Then
            keep(request.Response)
            Raise(job, Sub() RaiseEvent OnRequestFinished(request))
        End If
    End Sub

    ''' <summary>
    ''' Sends the request and parses the answer into request.Response; true when that succeeded.
    ''' Raises OnRequestStart, and OnRequestTimeOut or OnRequestWebException when it fails; logs
    ''' RequestStarted, then RequetFinished or the failure, for each ticker.
    ''' </summary>
    Private Function Execute(ByVal job As LoadJob, ByVal request As IxdeliaRequest, ByVal tickers As IEnumerable(Of String)) As Boolean
        Raise(job, Sub() RaiseEvent OnRequestStart(request))
        WriteLog(tickers, Enums.LogEvent.RequestStarted)
        Try
            Dim web As WebRequest = WebRequest.Create(request.GetRequestUrl())
            Using answer As WebResponse = web.GetResponse()
                request.CreateResponse()
                request.Response.Parse(New IO.StreamReader(answer.GetResponseStream()))
            End Using
            request.Response.Title = String.Join(",", tickers)
            WriteLog(tickers, Enums.LogEvent.RequetFinished)
            Return True
        Catch ex As WebException When ex.Status = WebExceptionStatus.Timeout
            request.Exception = ex
            WriteLog(tickers, Enums.LogEvent.RequestTimeOuted)
            Raise(job, Sub() RaiseEvent OnRequestTimeOut(request))
        Catch ex As WebException
            request.Exception = ex
            WriteLog(tickers, If(ex.Status = WebExceptionStatus.ProtocolError, Enums.LogEvent.ResponseError, Enums.LogEvent.ConnectionError))
            Raise(job, Sub() RaiseEvent OnRequestWebException(ex, request))
        Catch ex As Exception
            request.Exception = ex
            WriteLog(tickers, Enums.LogEvent.DataError)
        End Try
        Return False
    End Function

    Private Sub WriteLog(ByVal tickers As IEnumerable(Of String), ByVal code As Enums.LogEvent)
        For Each ticker As String In tickers
            _manager.Log.LogEvent(Date.Now, ticker, code)
        Next
    End Sub

    ''' <summary>
    ''' Calls handler on the job's context, unless the job has been aborted by then.
    ''' </summary>
    Private Shared Sub Raise(ByVal job As LoadJob, ByVal handler As Action)
        Dim guarded As SendOrPostCallback = Sub(state)
                                                If Not job.Aborted.WaitOne(0) Then handler()
                                            End Sub
        If job.Context Is Nothing Then
            guarded(Nothing)
        Else
            job.Context.Post(guarded, Nothing)
        End If
    End Sub

#End Region

End Class
