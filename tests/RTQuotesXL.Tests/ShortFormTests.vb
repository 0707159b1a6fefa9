Imports System.IO
Imports System.Windows.Forms
Imports RTQuotesXLLibrary
Imports Xunit

''' <summary>The manager's dialog (RTQuotesXLShortForm) as RunManager opens it.</summary>
<Collection("RTQuotesXLUi")>
Public Class ShortFormTests

    ''' <summary>
    ''' The actions go into the driver's Steps queue in the order given. Facts add answers, dialogs
    ''' and file names to the driver before RunManager.
    ''' </summary>
    Private Shared Function Dialog(ParamArray steps() As Action(Of RTQuotesXLShortForm)) As DialogDriver
        Dim d As New DialogDriver()
        For Each s In steps
            d.Steps.Enqueue(s)
        Next
        Return d
    End Function

    <Fact>
    Public Sub ImportAddsTickersOfATextFileAndExportWritesThemBack()
        ' The import file has a blank line between two tickers. Only 2 records are reported added,
        ' so the blank line adds no ticker.
        Dim importFile = Path.GetTempFileName()
        ' A new name that does not exist yet, so the file read at the end can only be what Export
        ' wrote.
        Dim exportFile = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".txt")
        File.WriteAllText(importFile, "AAPL" & vbCrLf & vbCrLf & "ORCL" & vbCrLf)
        OnUiThread(Sub()
                       FreshStart()
                       Dim seen As List(Of String) = Nothing
                       Dim d As DialogDriver = Nothing
                       ' d is declared before Dialog is called so the step can tell its own driver
                       ' which file dialog to answer and with what file name.
                       d = Dialog(Sub(f)
                                      f.TabDownloader.SelectedIndex = 0
                                      d.Dialog = f.OpenFileDialog : d.FileName = importFile
                                      f.ButtonImport.PerformClick()
                                      ' Read between import and export, so this is the list that
                                      ' export writes.
                                      seen = Tickers(f)
                                      d.Dialog = f.SaveFileDialog : d.FileName = exportFile
                                      f.ButtonExport.PerformClick()
                                  End Sub)
                       RunManager(d)
                       ' Imported tickers are appended after MSFT and IBM, which FreshStart leaves
                       ' in the list.
                       Assert.Equal({"MSFT", "IBM", "AAPL", "ORCL"}, seen)
                       ' Messages(0) is the trial box. Index 1 is the import count, and index 2 is
                       ' the export confirmation that names the file.
                       Assert.Equal("2 records have been added to your tickers list.", d.Messages(1))
                       Assert.Contains(exportFile, d.Messages(2))
                   End Sub)
        ' Checked after the UI thread has finished: one ticker per line, each ending in CrLf, the
        ' last one included.
        Assert.Equal("MSFT" & vbCrLf & "IBM" & vbCrLf & "AAPL" & vbCrLf & "ORCL" & vbCrLf, File.ReadAllText(exportFile))
    End Sub

    <Fact>
    Public Sub UpDownDeleteAndDeleteAllChangeTheGrid()
        OnUiThread(Sub()
                       FreshStart()
                       Dim steps As New List(Of String)
                       Dim d = Dialog(Sub(f)
                                          f.TabDownloader.SelectedIndex = 0
                                          f.DataGridViewTickers.Rows.Add("AAPL")
                                          ' Row 1 (IBM) becomes current after AAPL has been added
                                          ' as a third row.
                                          f.DataGridViewTickers.CurrentCell = f.DataGridViewTickers.Rows(1).Cells(0)
                                          ' Trace from MSFT,IBM,AAPL. Up moves IBM above MSFT,
                                          ' giving IBM,MSFT,AAPL. Down moves it back to
                                          ' MSFT,IBM,AAPL. Delete removes it, leaving MSFT,AAPL.
                                          ' DeleteAll answered No keeps the list; answered Yes it
                                          ' empties the list, shows Total: 0 and disables Start.
                                          f.ButtonUp.PerformClick()
                                          steps.Add(String.Join(",", Tickers(f)))
                                          f.ButtonDown.PerformClick()
                                          steps.Add(String.Join(",", Tickers(f)))
                                          f.ButtonDelete.PerformClick()
                                          steps.Add(String.Join(",", Tickers(f)))
                                          f.ButtonDeleteAll.PerformClick()
                                          steps.Add(String.Join(",", Tickers(f)))
                                          f.ButtonDeleteAll.PerformClick()
                                          steps.Add(String.Join(",", Tickers(f)) & "|" & f.lblCount.Text & "|" & f.ButtonStart.Enabled)
                                      End Sub)
                       ' Answers are used in the order the boxes appear: the trial box, then the
                       ' two DeleteAll confirmations.
                       d.Answers.Enqueue("Ok") ' trial message
                       d.Answers.Enqueue("No")
                       d.Answers.Enqueue("Yes")
                       RunManager(d)
                       Assert.Equal({"IBM,MSFT,AAPL", "MSFT,IBM,AAPL", "MSFT,AAPL", "MSFT,AAPL", "|Total: 0|False"}, steps)
                       ' The first DeleteAll confirmation is the one answered No.
                       Assert.Equal("Do you really want to remove all the tickers from the list?", d.Messages(1))
                   End Sub)
    End Sub

    <Fact>
    Public Sub StartRefusesEmptyTickerDuplicatesAndBadSheetName()
        OnUiThread(Sub()
                       FreshStart()
                       Dim errorText As String = Nothing, page As Integer
                       Dim d = Dialog(Sub(f)
                                          ' With an API key set Start is enabled, so each click
                                          ' reaches the checks that follow.
                                          f.txtApiKey.Text = "demo"
                                          ' A sheet name that starts with a digit is marked
                                          ' through the error provider, with no box, and the tab
                                          ' shown afterwards is 2.
                                          f.TextBoxOutputSheetName.Text = "1Quotes"
                                          f.ButtonStart.PerformClick()
                                          errorText = f.ErrorProvider.GetError(f.TextBoxOutputSheetName)
                                          page = f.TabDownloader.SelectedIndex
                                          f.TextBoxOutputSheetName.Text = "Quotes"
                                          ' A blank ticker row makes Start show the empty-ticker
                                          ' box, answered with the second Ok.
                                          f.DataGridViewTickers.Rows.Add(" ")
                                          f.ButtonStart.PerformClick()
                                          ' Lower-case msft counts as a duplicate of MSFT, as the
                                          ' message listing MSFT shows. That box is answered No.
                                          f.DataGridViewTickers.Rows(2).Cells(0).Value = "msft"
                                          f.ButtonStart.PerformClick()
                                          ' None of the three clicks started real-time, and all
                                          ' three rows are kept.
                                          Assert.False(f.StartRealTime)
                                          Assert.Equal(3, Tickers(f).Count)
                                      End Sub)
                       d.Answers.Enqueue("Ok")
                       d.Answers.Enqueue("Ok")
                       d.Answers.Enqueue("No")
                       ' The dialog closes without a start, and RunManager gives False.
                       Assert.False(RunManager(d))
                       Assert.Equal("Not supported character 'Common sheet name:'.", errorText)
                       Assert.Equal(2, page)
                       Assert.Equal("Ticker field can not be empty!", d.Messages(1))
                       Assert.StartsWith("There are duplicates in the tickers list" & vbCrLf & "Tickers: MSFT, ", d.Messages(2))
                   End Sub)
    End Sub

    <Fact>
    Public Sub RestoreDefaultsAsksThenReloadsTheFirstRunSettings()
        OnUiThread(Sub()
                       FreshStart()
                       Dim after As String = Nothing
                       Dim d = Dialog(Sub(f)
                                          f.TextBoxOutputSheetName.Text = "Prices"
                                          f.DataGridViewTickers.Rows.Add("AAPL")
                                          f.TabDownloader.SelectedIndex = 2
                                          f.btnRestoreDefaultSettings.PerformClick()
                                          ' Read after the restore: the first-run sheet name
                                          ' Quotes and the tickers MSFT,IBM are back, and the
                                          ' changes made above are gone.
                                          after = f.TextBoxOutputSheetName.Text & "|" & String.Join(",", Tickers(f))
                                      End Sub)
                       RunManager(d)
                       Assert.Equal("Do you really want to restore default settings?", d.Messages(1))
                       Assert.Equal("Quotes|MSFT,IBM", after)
                   End Sub)
    End Sub

    <Fact>
    Public Sub AnUnsetSourceOpensOnTheFirstSourceWithTheSavedTickers()
        OnUiThread(Sub()
                       FreshStart()
                       ' -1 names no source. The dialog opens on source 0 and still shows the
                       ' saved tickers.
                       Settings.SourceOfData = -1
                       Dim seen As String = Nothing
                       RunManager(Dialog(Sub(f) seen = f.ComboBoxSourceOfData.SelectedIndex & "|" & String.Join(",", Tickers(f))))
                       Assert.Equal("0|MSFT,IBM", seen)
                   End Sub)
    End Sub

    Private Shared Function VerticalChecks(f As RTQuotesXLShortForm) As String
        ' One character per field row, from the check in column 2: 1 when checked, 0 otherwise (an
        ' empty cell converts to False). Five rows with the first and fourth checked give 10010.
        Return String.Concat(f.DataGridViewFields.Rows.Cast(Of DataGridViewRow)().Select(Function(r) If(CBool(r.Cells(2).Value), "1", "0")))
    End Function

    ''' <summary>The AV batch vertical checks load and save under their own setting, and an empty ticker row loses no ticker.</summary>
    <Fact>
    Public Sub ClosingSavesTheAVBatchVerticalChecksAndTheTickersBesideAnEmptyRow()
        OnUiThread(Sub()
                       FreshStart()
                       RTQuotesXLManager.LoadFieldsOneStartRTQuotesXL()
                       Settings.SourceOfData = 1
                       Settings.CheckBoxAddVerticalQuotes = True
                       ' One character per AV batch field row; rows 0 and 3 are checked.
                       Settings.CheckedAVBatchVertical = "10010"
                       Dim loaded As String = Nothing
                       Dim saved As ArrayList = Nothing
                       RunManager(Dialog(Sub(f)
                                             loaded = VerticalChecks(f)
                                             ' Checking row 1 turns 10010 into 11010, which
                                             ' closing the dialog stores.
                                             f.DataGridViewFields.Rows(1).Cells(2).Value = True
                                             f.DataGridViewTickers.Rows.Add("")
                                             ' The empty row is kept as a third entry, so saving
                                             ' drops none of the two tickers beside it.
                                             saved = RTQuotesXLManager.SaveDataGridViewToArrayList(f.DataGridViewTickers, rEnums.TypeWebRequest.AVBatchRealTime)
                                         End Sub))
                       Assert.Equal("10010", loaded)
                       Assert.Equal(3, saved.Count)
                       ' Reload rereads the stored settings, so the asserts see what closing wrote
                       ' and not values still held in memory.
                       Settings.Reload()
                       Assert.Equal("11010", Settings.CheckedAVBatchVertical)
                       Assert.True(Settings.CheckBoxAddVerticalQuotes)
                       ' Each stored entry starts with its ticker and a colon; only that prefix of
                       ' the first two entries is compared.
                       Assert.Equal({"MSFT:", "IBM:"}, Settings.ArrayDataGridViev.Cast(Of String)().Take(2).Select(Function(t) t.Substring(0, t.IndexOf(":") + 1)))
                   End Sub)
    End Sub

    ''' <summary>A workbook's vertical sheet marks its fields by their place in the source's list, whatever the columns shown.</summary>
    <Fact>
    Public Sub AWorkbooksVerticalSheetMarksItsFieldsInTheDialog()
        OnUiThread(Sub()
                       Dim app = FreshStart()
                       RTQuotesXLManager.LoadFieldsOneStartRTQuotesXL()
                       Settings.CheckBoxAddVerticalQuotes = True
                       ' A quotes sheet for this source, with the columns Ticker and Last Trade
                       ' and the ticker MSFT.
                       QuotesSheet(app, rEnums.TypeWebRequest.WebYahooServerFree15mDelayedQuotes, {"Ticker", "Last Trade"}, "MSFT")
                       app.ActiveWorkbook.Worksheets.Add().Name = "V(MSFT)"
                       ' The dialog reads the sheet named V(MSFT), with Last Trade in A2, as
                       ' MSFT's vertical sheet.
                       app.ActiveWorkbook.Worksheets("V(MSFT)").Range("A2").Value = "Last Trade"
                       Dim seen As String = Nothing
                       RunManager(Dialog(Sub(f) seen = VerticalChecks(f)))
                       ' Twenty field rows: the rows at places 0 and 2 are checked, and the other
                       ' eighteen are not.
                       Assert.Equal("101" & New String("0"c, 17), seen)
                   End Sub)
    End Sub

    <Fact>
    Public Sub SourceSwitchReloadsTheFieldGridAndStartWaitsForTheApiKey()
        OnUiThread(Sub()
                       FreshStart()
                       ' These become column 1 of the five AV field rows: 11101 reads as
                       ' True,True,True,False,True.
                       Settings.CheckedAVBatch = "11101"
                       Settings.SourceOfData = 1
                       Dim rows As New List(Of String)
                       Dim d = Dialog(Sub(f)
                                          ' Without an API key Start is disabled, and the dialog
                                          ' opens on tab 3.
                                          rows.Add(f.ButtonStart.Enabled & "|" & f.TabDownloader.SelectedIndex)
                                          rows.Add(String.Join(",", f.DataGridViewFields.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(0).Value) & "=" & CStr(r.Cells(1).Value))))
                                          ' Switching to source 0 reloads the field grid, which
                                          ' then has 8 rows.
                                          f.ComboBoxSourceOfData.SelectedIndex = 0
                                          rows.Add(f.DataGridViewFields.RowCount.ToString())
                                          f.txtApiKey.Text = "demo"
                                          ' Entering a key enables Start.
                                          rows.Add(f.ButtonStart.Enabled.ToString())
                                      End Sub)
                       RunManager(d)
                       Assert.Equal({"False|3", "Ticker=True,Time Stamp=True,Price=True,Volume=False,System Time=True", "8", "True"}, rows)
                   End Sub)
    End Sub

End Class
