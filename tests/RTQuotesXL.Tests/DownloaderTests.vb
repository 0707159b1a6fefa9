Imports System.Drawing
Imports System.Threading
Imports System.Windows.Forms
Imports RTQuotesXLLibrary
Imports Xunit

''' <summary>
''' Quotes reach the workbook of the Excel stand-in through RTQuotesXLManager, from the stand-in
''' server (the App.config points every address at it).
''' </summary>
<Collection("QuoteServer")>
Public Class DownloaderTests

    Public Sub New(fixture As QuoteServerFixture)
    End Sub

    Private Shared Function Sheet(app As Microsoft.Office.Interop.Excel.Application, name As String) As Object
        Return app.ActiveWorkbook.Worksheets(name)
    End Function

    ''' <summary>
    ''' An empty cell gives Nothing or an empty string, which is why callers test with
    ''' IsNullOrEmpty.
    ''' </summary>
    Private Shared Function Cell(app As Microsoft.Office.Interop.Excel.Application, name As String, address As String) As String
        Return CStr(Sheet(app, name).Range(address).Value)
    End Function

    ''' <summary>Runs the UI thread's messages (the loader's events) until done holds, 20 s at most.</summary>
    Private Shared Sub Pump(done As Func(Of Boolean))
        ' The test owns this UI thread, so DoEvents is what lets the loader's posted events run.
        ' After 20 s the loop returns silently and the next assertion reports the failure.
        Dim until = Date.Now.AddSeconds(20)
        While Not done() AndAlso Date.Now < until
            Application.DoEvents()
            Thread.Sleep(20)
        End While
    End Sub

    ''' <summary>
    ''' Reads the Log sheet from row 2 down to the first empty B cell, giving "B|C" per row, for
    ''' example "Request completed|MSFT" or "Update process started|".
    ''' </summary>
    Private Shared Function LogDescriptions(app As Microsoft.Office.Interop.Excel.Application) As List(Of String)
        Dim list As New List(Of String)
        Dim r = 2
        While Not String.IsNullOrEmpty(Cell(app, "Log", "B" & r))
            list.Add(Cell(app, "Log", "B" & r) & "|" & Cell(app, "Log", "C" & r))
            r += 1
        End While
        Return list
    End Function

    ''' <summary>The dialog's Start with an API key, the given source and vertical tapes on.</summary>
    Private Shared Function StartFromDialog(source As Integer, limitRows As Integer) As RTQuotesXLManager
        ' This is the same GroupProduct value that the Ui module's RunManager uses.
        Dim m As New RTQuotesXLManager With {.GroupProduct = 64 + 4096}
        Dim d As New DialogDriver()
        ' The single step fills the shown short form, then clicks Start. After Start no step
        ' remains, so a later tick only closes a form that is still shown.
        d.Steps.Enqueue(Sub(f)
                            f.txtApiKey.Text = "demo"
                            f.ComboBoxSourceOfData.SelectedIndex = source
                            f.CheckBoxAddVerticalQuotes.Checked = True
                            f.NumericUpDownLimitRows.Value = limitRows
                            f.ButtonStart.PerformClick()
                        End Sub)
        ' Run keeps the driver's timer ticking while RunManager shows its modal windows.
        ' RunManager must report success.
        d.Run(Sub() Assert.True(m.RunManager()))
        Return m
    End Function

    <Fact>
    Public Sub AlphaVantageStartFillsTheSheetsUntilStop()
        OnUiThread(Sub()
                       Dim app = FreshStart()
                       Dim m = StartFromDialog(0, 5)
                       ' B4 is IBM's Time Stamp cell (row 2 holds headers, row 3 MSFT, row 4 IBM),
                       ' so waiting for it means both ticker rows have been written.
                       Pump(Function() Not String.IsNullOrEmpty(Cell(app, "Quotes", "B4")))
                       Assert.Equal("Data source: Alpha Vantage (Stock Time Series Data)/ Update interval: 1 seс.", Cell(app, "Quotes", "A1"))
                       ' A1 is light green while updating; after StopRealTime it turns to
                       ' 255,128,128.
                       Assert.Equal(ColorTranslator.ToOle(Color.FromArgb(192, 255, 192)), CInt(Sheet(app, "Quotes").Range("A1").Interior.Color))
                       Assert.Equal({"Ticker", "Time Stamp", "Open", "High", "Low", "Close", "Volume", "System Time"},
                                    Enumerable.Range(1, 8).Select(Function(c) CStr(Sheet(app, "Quotes").Cells(2, c).Value)))
                       Assert.Equal("MSFT", Cell(app, "Quotes", "A3"))
                       Assert.Equal("IBM", Cell(app, "Quotes", "A4"))
                       ' On failure, the message shows row 3's eight cells and the log lines.
                       Assert.True(CDbl(Sheet(app, "Quotes").Range("C3").Value) > 0, String.Join(";", Enumerable.Range(1, 8).Select(Function(c) CStr(Sheet(app, "Quotes").Cells(3, c).Value))) & String.Join(vbLf, LogDescriptions(app)))
                       ' Vertical tapes put one sheet per ticker, named "V(<ticker>)", with
                       ' headers in row 2 and data from row 3.
                       Assert.Equal("Time Stamp", Cell(app, "V(IBM)", "A2"))
                       Assert.False(String.IsNullOrEmpty(Cell(app, "V(IBM)", "A3")))
                       Dim d As New DialogDriver()
                       ' StopRealTime runs under a driver so that any message box it shows is
                       ' answered.
                       d.Run(Sub() m.StopRealTime())
                       Assert.Equal(ColorTranslator.ToOle(Color.FromArgb(255, 128, 128)), CInt(Sheet(app, "Quotes").Range("A1").Interior.Color))
                       Dim log = LogDescriptions(app)
                       Assert.Equal("Update process started|", log.First())
                       Assert.Contains("Request completed|MSFT", log)
                       Assert.Equal("Update process stopped|", log.Last())
                   End Sub)
    End Sub

    <Fact>
    Public Sub AVBatchStartProcessAndUpdateOnceAddVerticalRowsUpToTheLimit()
        OnUiThread(Sub()
                       Dim app = FreshStart()
                       Dim m = StartFromDialog(1, 5)
                       ' Each finished round adds one "Request completed|MSFT" log row, so the
                       ' count of those rows is the number of rounds.
                       Dim rounds = Function() LogDescriptions(app).Where(Function(l) l = "Request completed|MSFT").Count()
                       Pump(Function() rounds() = 1)
                       Dim d As New DialogDriver()
                       d.Run(Sub() m.StopRealTime())
                       Assert.Equal("Data source: Alpha Vantage (US stock quotes during US market hour)/ Update interval: 1 seс.", Cell(app, "Quotes", "A1"))
                       Assert.Equal({"Ticker", "Time Stamp", "Price", "Volume", "System Time"},
                                    Enumerable.Range(1, 5).Select(Function(c) CStr(Sheet(app, "Quotes").Cells(2, c).Value)))
                       ' Starting again after Stop, with no dialog, must succeed and add a second
                       ' round while A1 turns green again.
                       Assert.True(m.RunStartProcess())
                       Pump(Function() rounds() = 2)
                       Assert.Equal(ColorTranslator.ToOle(Color.FromArgb(192, 255, 192)), CInt(Sheet(app, "Quotes").Range("A1").Interior.Color))
                       d.Run(Sub() m.StopRealTime())
                       ' Four Update Once calls take the rounds from 3 to 6. n is a per-iteration
                       ' copy of i for the lambda.
                       For i = 3 To 6
                           Dim n = i
                           d.Run(Sub() Assert.True(m.RunUpdateOnce()))
                           Pump(Function() rounds() = n)
                       Next
                       Assert.Equal(6, rounds())
                       ' The row limit is 5 and data starts in row 3, so only rows 3 to 7 of
                       ' V(MSFT) are filled. Row 8 stays empty although six rounds ran.
                       Assert.False(String.IsNullOrEmpty(Cell(app, "V(MSFT)", "B7")))
                       Assert.True(String.IsNullOrEmpty(Cell(app, "V(MSFT)", "B8")))
                   End Sub)
    End Sub

    ''' <summary>A "Quotes" sheet as a user leaves it: the source's title in A1, its headers, tickers.</summary>
    <Theory>
    <InlineData(rEnums.TypeWebRequest.WebYahooServerFree15mDelayedQuotes)>
    <InlineData(rEnums.TypeWebRequest.WebYahooServerSummaryQuotes)>
    <InlineData(rEnums.TypeWebRequest.WebYahooServerOrderBookQuotes)>
    <InlineData(rEnums.TypeWebRequest.WebMSNMoney)>
    Public Sub UpdateOnceFillsTheTickerRowsOfAWorkbookSource(source As rEnums.TypeWebRequest)
        OnUiThread(Sub()
                       Dim app = FreshStart()
                       Dim m As New RTQuotesXLManager()
                       ' Indexing with source - 2 maps the four enum values, in the order
                       ' OrderBook, MSN, Free15m, Summary, to array positions 0 to 3. For example,
                       ' WebMSNMoney must be 3 to pick ArrayMSNMoneySnapShotData.
                       Dim title = {RTQuotesXLManager.ArrayYahooOrderBookQuotes, RTQuotesXLManager.ArrayMSNMoneySnapShotData, RTQuotesXLManager.ArrayYahoo15M, RTQuotesXLManager.ArrayYahooSummaryQuotes}(source - 2)
                       Dim ws = QuotesSheet(app, source, title, "MSFT", "IBM")
                       ' With logging off, the workbook keeps only its first sheet plus Quotes,
                       ' which the count of 2 checks below.
                       Settings.RadioButtonFull = False ' logging off: no log sheet
                       Dim d As New DialogDriver()
                       d.Run(Sub() Assert.True(m.RunUpdateOnce()))
                       ' C4 is IBM's third column, so once it is filled both rows are done.
                       Pump(Function() Not String.IsNullOrEmpty(Cell(app, "Quotes", "C4")))
                       Assert.Equal("IBM", Cell(app, "Quotes", "A4"))
                       Assert.True(CDbl(ws.Range("C3").Value) > 0, Cell(app, "Quotes", "C3"))
                       ' The stand-in server names each ticker "<ticker> Inc." (the summary page adds " (<ticker>)").
                       Dim fullName = Function(t As String) t & " Inc." & If(source = rEnums.TypeWebRequest.WebYahooServerSummaryQuotes, " (" & t & ")", "")
                       Assert.Equal({fullName("MSFT"), fullName("IBM")},
                                    {Cell(app, "Quotes", "B3"), Cell(app, "Quotes", "B4")})
                       ' After a single update, A1 shows the stopped color, not the running green.
                       Assert.Equal(ColorTranslator.ToOle(Color.FromArgb(255, 128, 128)), CInt(ws.Range("A1").Interior.Color))
                       Assert.Equal(2, app.ActiveWorkbook.Worksheets.Count)
                   End Sub)
    End Sub

    <Fact>
    Public Sub UpdateOnceShowsAFuturesExpiryAsADate()
        OnUiThread(Sub()
                       Dim app = FreshStart()
                       ' "CL=F" is a futures ticker; only its expiry column is asked for.
                       Dim ws = QuotesSheet(app, rEnums.TypeWebRequest.WebYahooServerSummaryQuotes, {"Ticker", "Expire Date"}, "CL=F")
                       Settings.RadioButtonFull = False
                       Dim d As New DialogDriver()
                       d.Run(Sub() Assert.True(New RTQuotesXLManager().RunUpdateOnce()))
                       Pump(Function() Not String.IsNullOrEmpty(Cell(app, "Quotes", "B3")))
                       ' The expiry must come out as a real date falling on a Friday, with the US
                       ' dd-MMM-yyyy number format.
                       Assert.Equal(DayOfWeek.Friday, CDate(ws.Range("B3").Value).DayOfWeek)
                       Assert.Equal("[$-409]dd-MMM-yyyy;@", CStr(ws.Range("B3").NumberFormat))
                   End Sub)
    End Sub

    <Fact>
    Public Sub StartProcessWithoutAnOutputSheetStartsNothing()
        OnUiThread(Sub()
                       Dim app = FreshStart()
                       ' Without a Quotes sheet there is nothing to fill. RunStartProcess returns
                       ' False and adds no sheet, so the count stays 1.
                       Assert.False(New RTQuotesXLManager().RunStartProcess())
                       Assert.Equal(1, app.ActiveWorkbook.Worksheets.Count)
                   End Sub)
    End Sub

End Class
