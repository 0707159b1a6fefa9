' Stand-in for the web services the add-in reads (Alpha Vantage's query service, the quote pages and the
' maker's update address): a minimal HTTP/1.1 server on 127.0.0.1. It takes origin-form request lines
' ("GET /path?q HTTP/1.1") and, as a proxy, absolute-form ones ("GET http://host/path?q HTTP/1.1").
' Every quote is computed from its symbol and the time; nothing is canned.
Public Class QuoteHttpServer

    Private ReadOnly _port As Integer
    Private _listener As TcpListener

    ''' <summary>The text of every "*.version" file (the newest version on offer).</summary>
    Public Property Version As String = "1.0.0.0"

    ''' <summary>Where each request is written as it is answered (Nothing: nowhere).</summary>
    Public Property Log As TextWriter

    Public Sub New(port As Integer)
        _port = port
    End Sub

    Public Sub Start()
        _listener = New TcpListener(IPAddress.Loopback, _port)
        _listener.Server.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
        _listener.Start()
        Dim accept As New Thread(AddressOf AcceptLoop) With {.IsBackground = True, .Name = "QuoteServer " & _port}
        accept.Start(_listener)
    End Sub

    Public Sub [Stop]()
        If _listener IsNot Nothing Then
            _listener.Stop()
            _listener = Nothing
        End If
    End Sub

    Private Sub AcceptLoop(state As Object)
        Dim listener = DirectCast(state, TcpListener)
        Try
            Do
                Dim client = listener.AcceptTcpClient()
                ThreadPool.QueueUserWorkItem(AddressOf Serve, client)
            Loop
        Catch ex As SocketException
        Catch ex As ObjectDisposedException
        Catch ex As InvalidOperationException
        End Try
    End Sub

    ''' <summary>One request per connection: read the request line and headers, answer, close.</summary>
    Private Sub Serve(state As Object)
        Using client = DirectCast(state, TcpClient)
            Try
                Dim stream = client.GetStream()
                stream.ReadTimeout = 15000
                Dim reader As New StreamReader(stream, Encoding.ASCII)
                Dim requestLine = reader.ReadLine()
                If String.IsNullOrEmpty(requestLine) Then Return
                Do
                    Dim header = reader.ReadLine()
                    If String.IsNullOrEmpty(header) Then Exit Do
                Loop

                Dim parts = requestLine.Split(" "c)
                Dim status As Integer = 200
                Dim contentType As String = "text/plain"
                Dim body As String
                If parts.Length < 3 OrElse Not parts(2).StartsWith("HTTP/") Then
                    status = 400
                    body = "Bad request"
                ElseIf parts(0) <> "GET" Then
                    status = 405
                    body = "Method not allowed"
                Else
                    body = Answer(parts(1), status, contentType)
                End If

                Dim bytes = Encoding.UTF8.GetBytes(body)
                Dim head = String.Format(CultureInfo.InvariantCulture,
                                         "HTTP/1.1 {0} {1}" & vbCrLf & "Content-Type: {2}; charset=utf-8" & vbCrLf &
                                         "Content-Length: {3}" & vbCrLf & "Connection: close" & vbCrLf & vbCrLf,
                                         status, Reason(status), contentType, bytes.Length)
                Dim headBytes = Encoding.ASCII.GetBytes(head)
                stream.Write(headBytes, 0, headBytes.Length)
                stream.Write(bytes, 0, bytes.Length)
                stream.Flush()
                If Log IsNot Nothing Then Log.WriteLine("{0:HH:mm:ss} {1} -> {2}", Date.Now, requestLine, status)
            Catch ex As IOException
            Catch ex As SocketException
            End Try
        End Using
    End Sub

    Private Shared Function Reason(status As Integer) As String
        Select Case status
            Case 200 : Return "OK"
            Case 400 : Return "Bad Request"
            Case 404 : Return "Not Found"
            Case 405 : Return "Method Not Allowed"
            Case Else : Return "Error"
        End Select
    End Function

    ''' <summary>Routes a request target (origin or absolute form) by its path and query.</summary>
    Private Function Answer(target As String, ByRef status As Integer, ByRef contentType As String) As String
        Dim path As String = target
        Dim query As String = String.Empty
        ' The host of an absolute-form target is dropped, and the request headers (Host among
        ' them) are read and ignored. One port therefore answers for every real service by path
        ' alone: a path two of those hosts share gets the same answer whichever host was named.
        If target.StartsWith("http://", StringComparison.OrdinalIgnoreCase) Then
            Dim u As New Uri(target)
            path = u.AbsolutePath
            query = u.Query.TrimStart("?"c)
        ElseIf target.Contains("?") Then
            path = target.Substring(0, target.IndexOf("?"c))
            query = target.Substring(target.IndexOf("?"c) + 1)
        End If
        Dim q = ParseQuery(query)
        Dim now = Date.Now

        If path.EndsWith(".version", StringComparison.OrdinalIgnoreCase) Then
            Return Version
        ElseIf path.Equals("/query", StringComparison.OrdinalIgnoreCase) Then
            Return Quotes.AlphaVantage(q, now, contentType)
        ElseIf path.Equals("/d/quotes.csv", StringComparison.OrdinalIgnoreCase) Then
            contentType = "application/octet-stream"
            Return Pages.QuotesCsv(Quotes.Value(q, "s"), Quotes.Value(q, "f"), now)
        ElseIf path.Equals("/q", StringComparison.OrdinalIgnoreCase) AndAlso Quotes.Value(q, "s").Length > 0 Then
            contentType = "text/html"
            Return Pages.SummaryPage(Quotes.Value(q, "s"), now)
        ElseIf path.Equals("/detail/stock_quote", StringComparison.OrdinalIgnoreCase) Then
            contentType = "text/html"
            Return Pages.MsnPage(Quotes.Value(q, "symbol"), now)
        ElseIf path.StartsWith("/products", StringComparison.OrdinalIgnoreCase) OrElse
               path.StartsWith("/news", StringComparison.OrdinalIgnoreCase) Then
            contentType = "text/html"
            Dim title = If(path.StartsWith("/news", StringComparison.OrdinalIgnoreCase), "News", "Download")
            Return String.Format("<html><head><title>{0}</title></head><body><h1>{0}</h1><p>Version {1} is on offer.</p></body></html>",
                                 title, WebUtility.HtmlEncode(Version))
        End If
        status = 404
        Return "Not found: " & path
    End Function

    ''' <summary>Query parameters by name (any case), values unescaped.</summary>
    Private Shared Function ParseQuery(query As String) As Dictionary(Of String, String)
        Dim result As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each pair In query.Split("&"c)
            If pair.Length = 0 Then Continue For
            Dim eq = pair.IndexOf("="c)
            Dim name = If(eq < 0, pair, pair.Substring(0, eq))
            Dim value = If(eq < 0, String.Empty, pair.Substring(eq + 1))
            result(Uri.UnescapeDataString(name.Replace("+", " "))) = Uri.UnescapeDataString(value.Replace("+", " "))
        Next
        Return result
    End Function

End Class
