Imports System.Reflection
Imports System.Windows.Forms
Imports RTQuotesXLLibrary
Imports Xunit
Imports XlApp = Microsoft.Office.Interop.Excel.Application

''' <summary>
''' Drives the manager's modal windows from a timer on the UI thread: message boxes are read and
''' answered from Answers (else OK/Yes), a file dialog gets FileName, and once the short form is
''' shown the Steps run on it one per tick.
''' </summary>
Friend Class DialogDriver
    Public ReadOnly Messages As New List(Of String)
    Public ReadOnly Answers As New Queue(Of String)
    Public ReadOnly Steps As New Queue(Of Action(Of RTQuotesXLShortForm))
    ''' <summary>The file dialog the next step opens, and the file it is given.</summary>
    Public Dialog As FileDialog
    Public FileName As String
    Public Failure As Exception
    Private depth As Integer
    Private ReadOnly started As Date = Date.Now

    ''' <summary>Runs body (which opens modal windows) with the driver's timer ticking.</summary>
    Public Sub Run(body As Action)
        Using t As New Timer With {.Interval = 40}
            AddHandler t.Tick, AddressOf Tick
            t.Start()
            body()
            t.Stop()
        End Using
        If Failure IsNot Nothing Then Throw New Exception("Step failed", Failure)
    End Sub

    Private Sub Tick(sender As Object, e As EventArgs)
        Dim forms = Application.OpenForms.Cast(Of Form)().ToList()
        Dim box = forms.FirstOrDefault(Function(f) f.GetType().Name = "MessageBoxForm")
        If box IsNot Nothing Then
            If Not box.Visible Then Return
            Messages.Add(CStr(Field(box, "msgbox_text")))
            Dim answer = If(Answers.Count > 0, Answers.Dequeue(), Nothing)
            If answer Is Nothing Then answer = If(CType(Field(box, "msgbox_buttons"), MessageBoxButtons) = MessageBoxButtons.OK, "Ok", "Yes")
            box.GetType().GetMethod(answer & "Click", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(box, {box, EventArgs.Empty})
            Return
        End If
        Dim dlg = forms.FirstOrDefault(Function(f) f.GetType().Name = "DialogForm" AndAlso f.Visible)
        If dlg IsNot Nothing Then
            CType(Field(Dialog, "fileNameComboBox"), ComboBox).Text = FileName
            GetType(FileDialog).GetMethod("OnClickOpenSaveButton", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Dialog, {Dialog, EventArgs.Empty})
            Return
        End If
        Dim form = forms.OfType(Of RTQuotesXLShortForm)().FirstOrDefault(Function(f) f.Visible)
        If form Is Nothing OrElse depth > 0 Then Return
        If (Date.Now - started).TotalSeconds > 60 OrElse (Failure IsNot Nothing) Then form.Close() : Return
        ' The step runs outside this Tick, so the timer keeps ticking while it shows a modal window.
        depth += 1
        form.BeginInvoke(New Action(Sub()
                                        Try
                                            If Steps.Count > 0 Then Steps.Dequeue()(form) Else form.Close()
                                        Catch ex As Exception
                                            Failure = ex
                                        End Try
                                        depth -= 1
                                    End Sub))
    End Sub

    Private Shared Function Field(o As Object, name As String) As Object
        Dim t = o.GetType()
        While t IsNot Nothing
            Dim f = t.GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic)
            If f IsNot Nothing Then Return f.GetValue(o)
            t = t.BaseType
        End While
        Return Nothing
    End Function
End Class

''' <summary>One dedicated UI thread for every test that opens the manager's windows.</summary>
Friend Module Ui
    Friend ReadOnly Property Settings As RTQuotesXLLibrary.My.MySettings
        Get
            Return RTQuotesXLLibrary.My.MySettings.Default
        End Get
    End Property

    Public Sub OnUiThread(work As Action)
        Dim err As Exception = Nothing
        ' The loader posts its events to the thread's WindowsFormsSynchronizationContext. Mono's
        ' posts all go to one control made by the first thread that used that context; while
        ' work runs, they go to a control of this thread.
        Dim invoker = GetType(WindowsFormsSynchronizationContext).GetField("invoke_control", BindingFlags.Static Or BindingFlags.NonPublic)
        Dim th As New Threading.Thread(Sub()
                                           Dim own As New Control()
                                           own.CreateControl()
                                           Dim previous = invoker?.GetValue(Nothing)
                                           invoker?.SetValue(Nothing, own)
                                           Try
                                               work()
                                           Catch ex As Exception
                                               err = ex
                                           Finally
                                               invoker?.SetValue(Nothing, previous)
                                               own.Dispose()
                                           End Try
                                       End Sub)
        th.SetApartmentState(Threading.ApartmentState.STA)
        th.Start()
        th.Join()
        If err IsNot Nothing Then Throw New Exception(err.Message, err)
    End Sub

    ''' <summary>First-run settings and an Excel stand-in with one empty workbook.</summary>
    Public Function FreshStart() As XlApp
        Settings.Reset()
        Dim app As New XlApp()
        app.Workbooks.Add()
        MyExcelProperties.MyExcel = app
        RTQuotesXLManager.GroupNameProduct = "RTQuotesXLPro"
        Return app
    End Function

    ''' <summary>RunManager as the ribbon calls it, the dialog driven by d.</summary>
    Public Function RunManager(d As DialogDriver) As Boolean
        Dim result As Boolean
        Dim m As New RTQuotesXLManager With {.GroupProduct = 64 + 4096}
        d.Run(Sub() result = m.RunManager())
        Return result
    End Function

    ''' <summary>A "Quotes" sheet as a user leaves it: the source's title in A1, the headers in row 2, tickers in column A.</summary>
    Public Function QuotesSheet(app As XlApp, source As rEnums.TypeWebRequest, headers As String(), ParamArray tickers As String()) As Object
        RTQuotesXLManager.LoadAllConstantLanguage()
        Dim name = {RTQuotesXLManager.textYahooServerOrderBookQuotes, RTQuotesXLManager.textMSNMoneyServer, RTQuotesXLManager.textYahooServerFree15mDelayedQuotes, RTQuotesXLManager.textYahooServerSummaryQuotes}(source - 2)
        app.ActiveWorkbook.Worksheets.Add().Name = "Quotes"
        Dim ws = app.ActiveWorkbook.Worksheets("Quotes")
        ws.Range("A1").Value = "Data source: " & name & "/ Update interval: 30 seс."
        For c = 1 To headers.Length
            ws.Cells(2, c).Value = headers(c - 1)
        Next
        For r = 1 To tickers.Length
            ws.Cells(r + 2, 1).Value = tickers(r - 1)
        Next
        Return ws
    End Function

    Public Function Tickers(f As RTQuotesXLShortForm) As List(Of String)
        Return f.DataGridViewTickers.Rows.Cast(Of DataGridViewRow)().Where(Function(r) Not r.IsNewRow).Select(Function(r) CStr(r.Cells(0).Value)).ToList()
    End Function
End Module

<Collection("RTQuotesXLUi")>
Public Class ManagerTests

    <Fact>
    Public Sub RunManagerShowsTrialThenShortFormWithFirstRunTickersAndSavesSettings()
        OnUiThread(Sub()
                       FreshStart()
                       Dim d As New DialogDriver()
                       Dim seen As List(Of String) = Nothing
                       Dim fields As Integer
                       d.Steps.Enqueue(Sub(f)
                                           seen = Tickers(f)
                                           fields = f.DataGridViewFields.RowCount
                                           f.TextBoxOutputSheetName.Text = "Prices"
                                       End Sub)
                       Assert.False(RunManager(d))
                       Assert.StartsWith("The application is running in trial mode. Days remaining: ", d.Messages(0))
                       Assert.Equal({"MSFT", "IBM"}, seen)
                       Assert.Equal(RTQuotesXLManager.ArrayAlphavantageSnapShotData.Length, fields)
                       ' Closing saved the dialog: read back from the settings file.
                       Settings.Reload()
                       Assert.Equal("Prices", Settings.OutputSheetName)
                       Assert.False(Settings.OneStartRTQuotesXL)
                       Assert.Equal(2, Settings.ArrayDataGridViev.Count)
                       Assert.StartsWith("MSFT:timeStamp" & vbTab & "1" & vbTab, CStr(Settings.ArrayDataGridViev(0)))
                   End Sub)
    End Sub

End Class
