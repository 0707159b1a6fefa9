Imports AboutLibrary
Imports RTQuotesXLLibrary
Imports Xunit

''' <summary>
''' "Check for new version" and the silent check after Stop / Update Once, through
''' RTQuotesXLManager.RunAutoupdate against the stand-in server (the App.config's defaultProxy sends
''' the update addresses to it). AutoUpdate.ShowMessage answers for the user and keeps each message.
''' </summary>
<Collection("QuoteServer")>
Public Class AutoUpdateTests
    Implements IDisposable

    Private ReadOnly _server As QuoteServer.QuoteHttpServer
    Private ReadOnly _savedVersion As String
    ''' <summary>
    ''' This initializer runs before the constructor body, so it captures the hook as it was before
    ''' this class replaced it, and Dispose can restore it for later tests.
    ''' </summary>
    Private ReadOnly _savedShowMessage As Func(Of String, MsgBoxStyle, String, MsgBoxResult) = AutoUpdate.ShowMessage
    Private ReadOnly _messages As New List(Of String)
    ''' <summary>
    ''' This is the version of the library under test; each test sets the server's advertised
    ''' version relative to it.
    ''' </summary>
    Private ReadOnly _installed As Version = GetType(RTQuotesXLManager).Assembly.GetName().Version

    Public Sub New(ByVal fixture As QuoteServerFixture)
        _server = fixture.Server
        _savedVersion = _server.Version
        ' The hook records each message as "<buttons>: <prompt>", for example "YesNoCancel: …",
        ' and answers Cancel to every one, so no real dialog opens.
        AutoUpdate.ShowMessage = Function(prompt, buttons, title)
                                     SyncLock _messages
                                         _messages.Add(buttons.ToString() & ": " & prompt)
                                     End SyncLock
                                     Return MsgBoxResult.Cancel
                                 End Function
        RTQuotesXLManager.GroupNameProduct = "RTQuotesXLPro"
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _server.Version = _savedVersion
        AutoUpdate.ShowMessage = _savedShowMessage
    End Sub

    ''' <summary>
    ''' This clears earlier messages, runs one check, and returns a copy taken under the lock. shown
    ''' True is the asked check; False is the silent check after Stop or Update Once.
    ''' </summary>
    Private Function Check(ByVal shown As Boolean) As List(Of String)
        SyncLock _messages
            _messages.Clear()
        End SyncLock
        Dim manager As New RTQuotesXLManager()
        manager.RunAutoupdate(shown)
        SyncLock _messages
            Return New List(Of String)(_messages)
        End SyncLock
    End Function

    <Fact>
    Public Sub NewerVersionIsOfferedWhenAskedAndAfterStop()
        _server.Version = New Version(_installed.Major + 1, 0, 0, 0).ToString()

        Dim asked = Check(True)
        Dim msg = Assert.Single(asked)
        Assert.Contains("YesNoCancel", msg)
        Assert.Contains(_server.Version, msg)
        Assert.Contains("http://www.quotes-updates.example/products", msg)
        Assert.Contains("http://www.quotes-updates.example/news/", msg)

        ' When a newer version exists, the silent check still shows exactly one message naming it.
        Assert.Contains(_server.Version, Assert.Single(Check(False)))
    End Sub

    <Fact>
    Public Sub EqualVersionIsCurrentWhenAskedAndSilentAfterStop()
        _server.Version = _installed.ToString()

        Assert.Contains("is current", Assert.Single(Check(True)))
        ' When the versions are equal, only the asked check speaks; the silent check shows nothing
        ' at all.
        Assert.Empty(Check(False))
    End Sub

    <Fact>
    Public Sub UnreachableAddressGivesItsErrorMessageWithoutACrash()
        _server.Version = New Version(_installed.Major + 1, 0).ToString()
        ' The stopped server refuses the connection. The asked check must give one Critical
        ' message and no offer, and the silent one must give nothing.
        _server.Stop()
        Try
            Dim msg = Assert.Single(Check(True))
            Assert.Contains("Critical", msg)
            Assert.DoesNotContain("new version", msg)
            Assert.Empty(Check(False))
        Finally
            ' The server is shared by the whole collection, so it must run again even when an
            ' assertion fails.
            _server.Start()
        End Try
    End Sub

End Class
