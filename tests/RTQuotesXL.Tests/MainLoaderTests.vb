Imports System.Threading
Imports ObviLin
Imports ObviLin.Api.Data
Imports Xunit

''' <summary>
''' Runs the stand-in quote server on the tests' port while the tests of the "QuoteServer"
''' collection run; the tests of that collection run one at a time.
''' </summary>
Public Class QuoteServerFixture
    Implements IDisposable

    ''' <summary>
    ''' A single server serves the whole collection. Any test that stops it must start it again
    ''' before it ends.
    ''' </summary>
    Public ReadOnly Server As New QuoteServer.QuoteHttpServer(8643)

    Public Sub New()
        Server.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Server.Stop()
    End Sub
End Class

''' <summary>
''' xUnit creates one QuoteServerFixture for this collection name and runs the collection's classes
''' one after another, so the shared server's state is not contended.
''' </summary>
<CollectionDefinition("QuoteServer")>
Public Class QuoteServerCollection
    Implements ICollectionFixture(Of QuoteServerFixture)
End Class

<Collection("QuoteServer")>
Public Class MainLoaderTests
    Implements IDisposable

    Private ReadOnly _fixture As QuoteServerFixture
    ''' <summary>
    ''' This captures the thread's context at construction. Tests replace it, and Dispose puts it
    ''' back.
    ''' </summary>
    Private ReadOnly _context As SynchronizationContext = SynchronizationContext.Current
    Private Shared ReadOnly Tickers As New List(Of String) From {"MSFT", "IBM"}

    Public Sub New(ByVal fixture As QuoteServerFixture)
        _fixture = fixture
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        SynchronizationContext.SetSynchronizationContext(_context)
    End Sub

    ''' <summary>Runs each posted event at once, counting them.</summary>
    Private Class CountingContext
        Inherits SynchronizationContext
        Public Posts As Integer
        ''' <summary>
        ''' Post runs the callback at once on the posting thread instead of queuing it, so handlers
        ''' run without a message loop and every post is counted.
        ''' </summary>
        Public Overrides Sub Post(ByVal d As SendOrPostCallback, ByVal state As Object)
            Interlocked.Increment(Posts)
            d(state)
        End Sub
    End Class

    ''' <summary>
    ''' Polls up to 200 times at 50 ms, about 10 s, returning False on timeout.
    ''' </summary>
    Private Shared Function WaitFor(ByVal condition As Func(Of Boolean)) As Boolean
        For i As Integer = 1 To 200
            If condition() Then Return True
            Thread.Sleep(50)
        Next
        Return False
    End Function

    <Fact>
    Public Sub AlphavantageLoadsOnceWithOneResponsePerTickerThroughTheStartersContext()
        Dim context As New CountingContext()
        SynchronizationContext.SetSynchronizationContext(context)
        Dim loader As New MainLoader()
        Dim finished As Integer
        Dim loaded As New List(Of ArrayList)
        AddHandler loader.OnRequestFinished, Sub(r) Interlocked.Increment(finished)
        AddHandler loader.OnAlphavantageDataLoaded, Sub(ByRef list As ArrayList) loaded.Add(list)

        ' Intervals.none asks for a single load rather than a repeating one.
        loader.StartAlphavantageShotData(Tickers, AlphavantageRealTimeData.Intervals.none, "demo")

        Assert.True(WaitFor(Function() loaded.Count > 0))
        ' The pause gives any further load time to appear before the count of 1 is checked.
        Thread.Sleep(1500)
        Assert.Equal(1, loaded.Count)
        Assert.Equal(2, finished)
        Assert.Equal({"MSFT", "IBM"}, loaded(0).Cast(Of AlphavantageRealTimeData).Select(Function(d) d.Quote.Name))
        Assert.True(CType(loaded(0)(1), AlphavantageRealTimeData).Quote.Close > 0)
        Assert.NotNull(loader.Manager.Log.GetRecordByTickerNameAndErrorCode("IBM", Enums.LogEvent.RequetFinished))
        ' Five posts for two tickers show that the loader's events went through the context
        ' current when it was started.
        Assert.Equal(5, context.Posts)
    End Sub

    <Fact>
    Public Sub AVBatchRepeatsAtItsPeriodUntilAborted()
        ' These tests run with no synchronization context at all.
        SynchronizationContext.SetSynchronizationContext(Nothing)
        Dim loader As New MainLoader()
        Dim finished As Integer
        Dim aborted As Boolean
        AddHandler loader.OnRequestFinished, Sub(r) Interlocked.Increment(finished)
        AddHandler loader.OnRealTimeRequestsAborted, Sub() aborted = True

        loader.StartLoadAVBatchRealTimeData(Tickers, 1, "demo")

        ' The test waits for two finished requests before reading the batch list.
        Assert.True(WaitFor(Function() finished >= 2))
        Dim data As AVBatchRealTimeData = loader.GetAVBatchRealTimeList()(0)
        Assert.Equal({"MSFT", "IBM"}, data.Stocks.Select(Function(q) q.Name))
        loader.AbortAVBatchLoadRealTimeData()
        Assert.True(aborted)
        ' After the abort, the count must not grow during 2 s, so no round starts once aborted.
        Dim count As Integer = finished
        Thread.Sleep(2000)
        Assert.Equal(count, finished)
    End Sub

    <Fact>
    Public Sub ARefusedConnectionRaisesOnRequestWebException()
        SynchronizationContext.SetSynchronizationContext(Nothing)
        Dim loader As New MainLoader()
        Dim failure As Net.WebException = Nothing
        Dim finished As Integer
        AddHandler loader.OnRequestFinished, Sub(r) Interlocked.Increment(finished)
        AddHandler loader.OnRequestWebException, Sub(ex, r) failure = ex
        ' The stopped server refuses connections. The Finally block restarts it even if the wait
        ' fails.
        _fixture.Server.Stop()
        Try
            loader.StartLoadAVBatchRealTimeData(Tickers, -1, "demo")
            Assert.True(WaitFor(Function() failure IsNot Nothing))
        Finally
            _fixture.Server.Start()
        End Try
        ' A refused connection raises only the web exception, never OnRequestFinished, and logs a
        ' ConnectionError for MSFT.
        Assert.Equal(0, finished)
        Assert.NotNull(loader.Manager.Log.GetRecordByTickerNameAndErrorCode("MSFT", Enums.LogEvent.ConnectionError))
    End Sub

End Class
