' Stand-in web server for the add-in's web services (see QuoteHttpServer.vb), run as a console program:
' QuoteServer [port] [version]. Without a version argument the version is read from "version.txt" beside
' the program; without that it is 1.0.0.0.
Module Program

    Sub Main(args As String())
        Dim port As Integer = 8642
        If args.Length > 0 Then port = Integer.Parse(args(0), CultureInfo.InvariantCulture)
        Dim server As New QuoteHttpServer(port)
        Dim versionFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "version.txt")
        If args.Length > 1 Then
            server.Version = args(1)
        ElseIf File.Exists(versionFile) Then
            server.Version = File.ReadAllText(versionFile).Trim()
        End If
        server.Log = Console.Out
        server.Start()
        Console.WriteLine("QuoteServer on http://127.0.0.1:{0}/ offers version {1}. Stop it with Ctrl+C.", port, server.Version)
        Thread.Sleep(Timeout.Infinite)
    End Sub

End Module
