' Drives a settings dialog for real-time quote output: a ticker list grid, a grid of output fields
' with "common sheet" and "vertical tapes" check columns, sheet names, an update interval, a row
' limit, indicator colors and an API key. On Shown, LoadAppSettings fills the controls from values
' handed in through the public properties when CheckedField is not Nothing, and from My.Settings
' otherwise. FormClosing writes them back through SaveAppSettings on every close.
' FlagLoadItemCheck stays False during the load so the guarded change handlers ignore values set
' in code. Start runs a chain of checks on sheet names and tickers and, when they pass, sets
' StartRealTime and closes the form; most grid and list work is delegated to RTQuotesXLManager.
Imports System.IO
Imports System.Reflection

Public Class RTQuotesXLShortForm

    ''' <summary>
    ''' Column positions in the fields grid. Column 0 holds the field name, which is compared with
    ''' textTicker and textSystemTime. Columns 1 and 2 hold the common-sheet and vertical-tape
    ''' checks.
    ''' </summary>
    Private IndexColumnTicker As Integer = 0
    Private IndexColumnCommonSheet As Integer = 1
    Private IndexColumnVerticalTapes As Integer = 2

    ''' <summary>
    ''' The next check state that a header click applies in the fields grid. Each click applies the
    ''' current value and then flips it, so the first click clears and the second one sets.
    ''' </summary>
    Private FlColumn As Boolean = False
    Private FlRow As Boolean = False
    Private APIKeyTabPage As TabPage = Nothing
    ''' <summary>
    ''' False while LoadAppSettings sets controls. The source combo and row-limit handlers do
    ''' nothing until it turns True.
    ''' </summary>
    Private FlagLoadItemCheck As Boolean = False
    ''' <summary>
    ''' Backing field for StartRealTime. LoadAppSettings resets it to False, and only
    ''' ButtonStart_Click sets it True, right before closing the form.
    ''' </summary>
    Private StartRealTimeValue As Boolean
    ''' <summary>
    ''' Values handed in by the code that opens the form. They are read only when _CheckedField is
    ''' not Nothing, and an _IntervalUpdate of 0 means the interval comes from My.Settings instead.
    ''' </summary>
    Private _DataGrid As ArrayList
    Private _SourceType As rEnums.TypeWebRequest
    Private _CheckedField As String
    Private _CheckedFieldVertical As String
    Private _IntervalUpdate As Integer

    Public Property StartRealTime() As Boolean
        Get
            Return StartRealTimeValue
        End Get
        Set(ByVal value As Boolean)
            StartRealTimeValue = value
        End Set
    End Property

    Public Property DataGrid() As ArrayList
        Get
            Return _DataGrid
        End Get
        Set(ByVal value As ArrayList)
            _DataGrid = value
        End Set
    End Property

    Public Property SourceType() As rEnums.TypeWebRequest
        Get
            Return _SourceType
        End Get
        Set(ByVal value As rEnums.TypeWebRequest)
            _SourceType = value
        End Set
    End Property

    ''' <summary>
    ''' Setting this to a non-Nothing value before the form is shown makes LoadAppSettings use
    ''' DataGrid, SourceType, the checked-field strings and IntervalUpdate instead of
    ''' My.Settings.
    ''' </summary>
    Public Property CheckedField() As String
        Get
            Return _CheckedField
        End Get
        Set(ByVal value As String)
            _CheckedField = value
        End Set
    End Property

    Public Property CheckedFieldVertical() As String
        Get
            Return _CheckedFieldVertical
        End Get
        Set(ByVal value As String)
            _CheckedFieldVertical = value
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

#Region "Load x Save x Finish app"

    'Load settings
    Private Sub LoadAppSettings()
        ' Any exception stops the rest of the load and is shown. Controls already set keep their
        ' new values, and the remaining ones keep their earlier values.
        Try
            ' Cleared on every load, including the reload after restoring defaults, so
            ' StartRealTime reads True only after Start has closed the form.
            StartRealTimeValue = False
            Dim AppSet As My.MySettings = My.Settings
            FlagLoadItemCheck = False
            NumericUpDownPredictionDecimalPlaces.Value = AppSet.DownloadDecimalPlaces
            Location = AppSet.ShortFormPostion
            Size = AppSet.ShortFormSize
            ' This fires CheckBoxAddVerticalQuotes_CheckedChanged, which has no FlagLoadItemCheck
            ' guard. The fields grid is not filled yet at this point, and the same two calls run
            ' again at the end of this method, the second only without vertical tapes.
            CheckBoxAddVerticalQuotes.Checked = AppSet.CheckBoxAddVerticalQuotes
            ' The CheckedChanged handler of this box is guarded by FlagLoadItemCheck, so
            ' EnableLimitRows does not run here. EnableAddVerticallQuotes near the end of the load
            ' sets the enabled states instead.
            CheckBoxLimitNumberOfRowsTo.Checked = AppSet.CheckBoxLimitNumberOfRowsTo
            ' A stored value below Minimum is raised to Minimum, because assigning an out-of-range
            ' Value throws. This covers the 0 that SaveAppSettings writes when the limit box is
            ' unchecked.
            If AppSet.NumericUpDownLimitRows < NumericUpDownLimitRows.Minimum Then
                NumericUpDownLimitRows.Value = NumericUpDownLimitRows.Minimum
            Else
                NumericUpDownLimitRows.Value = AppSet.NumericUpDownLimitRows
            End If
            ButtonOn.BackColor = AppSet.BackColorOn
            ButtonOff.BackColor = AppSet.BackColorOff
            ' Fills the table style combo from ArrayTableStill and selects the saved index.
            RTQuotesXLManager.LoadComboBox(ComboBoxTableStyle, RTQuotesXLManager.ArrayTableStill, AppSet.TableStyleIndex)

            TextBoxOutputSheetName.Text = AppSet.OutputSheetName
            TextBoxVerticalOutputSheetName.Text = AppSet.VerticalOutputSheetName
            ' The source list must exist before a SelectedIndex is assigned. The handler fired by
            ' that assignment stays inactive because FlagLoadItemCheck is still False.
            CreateListSourseOfDate()
            ' A negative saved index falls back to the first listed source.
            If AppSet.SourceOfData < 0 Then
                ComboBoxSourceOfData.SelectedIndex = 0
            Else
                ComboBoxSourceOfData.SelectedIndex = AppSet.SourceOfData
            End If

            LoadToolTip()
            ' Runs after the source index is set because, without passed-in fields, it picks the
            ' settings entries by ComboBoxSourceOfData.SelectedIndex.
            LoadCheckListBoxFieldsOutput()

            ' Settings keep logging as two flags. RadioButtonFull True means logging is on, while
            ' RadioButtonShort or neither means off. SaveAppSettings always writes the two as
            ' opposite values.
            If AppSet.RadioButtonFull Then
                CheckBoxEnableLogging.Checked = True
            ElseIf AppSet.RadioButtonShort Then
                CheckBoxEnableLogging.Checked = False
            Else
                CheckBoxEnableLogging.Checked = False
            End If
            CheckBoxFormatConditions.Checked = AppSet.FormatConditions

            ' Reopened before the API key text is assigned, so the source combo and row-limit
            ' handlers react from this point on.
            FlagLoadItemCheck = True
            txtApiKey.Text = AppSet.ApiKey
            ' Default selection, kept when the stored interval is not one of 1, 5, 15, 30 or 60.
            NumericUpDownUpdate.SelectedIndex = 0


            ' Passed-in path: the ticker grid is filled from DataGrid using SourceType. The
            ' interval comes from IntervalUpdate when it is not 0 and from settings otherwise.
            If _CheckedField IsNot Nothing Then
                RTQuotesXLManager.LoadArrayToDataGridViewShort(DataGridViewTickers, _DataGrid, lblCount, _SourceType)
                If _IntervalUpdate = 0 Then
                    ' Interval minutes map to combo positions: 1 to 0, 5 to 1, 15 to 2, 30 to 3
                    ' and 60 to 4. For example, a stored 15 selects index 2. SaveAppSettings
                    ' applies the reverse mapping.
                    Select Case AppSet.NumericUpDownUpdate
                        Case 1
                            NumericUpDownUpdate.SelectedIndex = 0
                        Case 5
                            NumericUpDownUpdate.SelectedIndex = 1
                        Case 15
                            NumericUpDownUpdate.SelectedIndex = 2
                        Case 30
                            NumericUpDownUpdate.SelectedIndex = 3
                        Case 60
                            NumericUpDownUpdate.SelectedIndex = 4
                    End Select
                Else
                    Select Case _IntervalUpdate
                        Case 1
                            NumericUpDownUpdate.SelectedIndex = 0
                        Case 5
                            NumericUpDownUpdate.SelectedIndex = 1
                        Case 15
                            NumericUpDownUpdate.SelectedIndex = 2
                        Case 30
                            NumericUpDownUpdate.SelectedIndex = 3
                        Case 60
                            NumericUpDownUpdate.SelectedIndex = 4
                    End Select
                End If
            Else
                ' Settings path: tickers come from the saved ArrayDataGridViev, read with the
                ' source combo's index.
                RTQuotesXLManager.LoadArrayToDataGridViewShort(DataGridViewTickers, AppSet.ArrayDataGridViev, lblCount, ComboBoxSourceOfData.SelectedIndex)
                Select Case AppSet.NumericUpDownUpdate
                    Case 1
                        NumericUpDownUpdate.SelectedIndex = 0
                    Case 5
                        NumericUpDownUpdate.SelectedIndex = 1
                    Case 15
                        NumericUpDownUpdate.SelectedIndex = 2
                    Case 30
                        NumericUpDownUpdate.SelectedIndex = 3
                    Case 60
                        NumericUpDownUpdate.SelectedIndex = 4
                End Select

            End If
            ' Sets the ticker buttons, the count label and the Start state from the rows just
            ' loaded.
            RTQuotesXLManager.EnableGrourButtomDataGridView(DataGridViewTickers, ButtonUp, ButtonDown, ButtonDelete, ButtonDeleteAll)
            RTQuotesXLManager.DataGridCount(DataGridViewTickers, lblCount)
            EnableButtonFinish()
            EnableAddVerticallQuotes()
            ' This runs after the fields grid is filled. Without vertical tapes it clears every
            ' vertical-tape check; with them, the vertical selections loaded from settings stay.
            If Not CheckBoxAddVerticalQuotes.Checked Then CreateColumnsDataGridViewTickers()

            AppSet = Nothing
        Catch ex As Exception
            ' Reopens the guard so the change handlers still work after a failed load.
            FlagLoadItemCheck = True
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "RTQuotesXL")
        End Try
    End Sub

    ''' <summary>
    ''' Picks the pair of settings entries (common and vertical) that belong to the selected source
    ''' and passes them, with the fields grid, to StrCkeckedShortOutputFields. SaveAppSettings calls
    ''' it before AppSet.Save, so whatever it stores is saved with the rest.
    ''' </summary>
    Private Sub SaveFieldOutputParameters()
        Dim AppSet As My.MySettings = My.Settings
        ' SelectedIndex is matched directly against TypeWebRequest values, so the item order in
        ' CreateListSourseOfDate has to follow the enum numbers. An index with no matching case
        ' stores nothing.
        Select Case ComboBoxSourceOfData.SelectedIndex
            Case rEnums.TypeWebRequest.WebYahooServerFree15mDelayedQuotes
                RTQuotesXLManager.StrCkeckedShortOutputFields(DataGridViewFields, AppSet.CheckedYahoo15M, AppSet.CheckedYahoo15MVertical)
            Case rEnums.TypeWebRequest.WebYahooServerSummaryQuotes
                RTQuotesXLManager.StrCkeckedShortOutputFields(DataGridViewFields, AppSet.CheckedYahooSummaryQuotes, AppSet.CheckedYahooSummaryQuotesVertical)
            Case rEnums.TypeWebRequest.WebYahooServerOrderBookQuotes
                RTQuotesXLManager.StrCkeckedShortOutputFields(DataGridViewFields, AppSet.CheckedYahooOrderBookQuotes, AppSet.CheckedYahooOrderBookQuotesVertical)
            Case rEnums.TypeWebRequest.WebMSNMoney
                RTQuotesXLManager.StrCkeckedShortOutputFields(DataGridViewFields, AppSet.CheckedMSNMoney, AppSet.CheckedMSNMoneyVertical)
            Case rEnums.TypeWebRequest.Alphavantage
                RTQuotesXLManager.StrCkeckedShortOutputFields(DataGridViewFields, AppSet.CheckedAlphavantage, AppSet.CheckedAlphavantageVertical)
            Case rEnums.TypeWebRequest.AVBatchRealTime
                RTQuotesXLManager.StrCkeckedShortOutputFields(DataGridViewFields, AppSet.CheckedAVBatch, AppSet.CheckedAVBatchVertical)
        End Select
        AppSet = Nothing
    End Sub

    ''' <summary>
    ''' Only two sources are listed. Their positions are the indexes that every Select Case on the
    ''' source compares with TypeWebRequest values.
    ''' </summary>
    Private Sub CreateListSourseOfDate()
        With ComboBoxSourceOfData
            .Items.Clear()
            .Items.Add(RTQuotesXLManager.textAlphavantageServer)
            .Items.Add(RTQuotesXLManager.textAVBatchQuotes)
        End With
    End Sub

    ''' <summary>
    ''' Fills the fields grid with one source's field list and its checked strings. With passed-in
    ''' values, _SourceType chooses the source; otherwise the combo index picks both the field list
    ''' and the settings entries.
    ''' </summary>
    Private Sub LoadCheckListBoxFieldsOutput()

        If _CheckedField IsNot Nothing Then
            Select Case _SourceType
                Case rEnums.TypeWebRequest.WebYahooServerFree15mDelayedQuotes
                    RTQuotesXLManager.LoadCollectionShortOutputFields(DataGridViewFields, RTQuotesXLManager.ArrayYahoo15M, _CheckedField, _CheckedFieldVertical)
                Case rEnums.TypeWebRequest.WebYahooServerSummaryQuotes
                    RTQuotesXLManager.LoadCollectionShortOutputFields(DataGridViewFields, RTQuotesXLManager.ArrayYahooSummaryQuotes, _CheckedField, _CheckedFieldVertical)
                Case rEnums.TypeWebRequest.WebYahooServerOrderBookQuotes
                    RTQuotesXLManager.LoadCollectionShortOutputFields(DataGridViewFields, RTQuotesXLManager.ArrayYahooOrderBookQuotes, _CheckedField, _CheckedFieldVertical)
                Case rEnums.TypeWebRequest.WebMSNMoney
                    RTQuotesXLManager.LoadCollectionShortOutputFields(DataGridViewFields, RTQuotesXLManager.ArrayMSNMoneySnapShotData, _CheckedField, _CheckedFieldVertical)
                Case rEnums.TypeWebRequest.Alphavantage
                    RTQuotesXLManager.LoadCollectionShortOutputFields(DataGridViewFields, RTQuotesXLManager.ArrayAlphavantageSnapShotData, _CheckedField, _CheckedFieldVertical)
                Case rEnums.TypeWebRequest.AVBatchRealTime
                    RTQuotesXLManager.LoadCollectionShortOutputFields(DataGridViewFields, RTQuotesXLManager.ArrayAVBatchRealTimeData, _CheckedField, _CheckedFieldVertical)
            End Select
        Else
            Dim AppSet As My.MySettings = My.Settings
            Select Case ComboBoxSourceOfData.SelectedIndex
                Case rEnums.TypeWebRequest.WebYahooServerFree15mDelayedQuotes
                    RTQuotesXLManager.LoadCollectionShortOutputFields(DataGridViewFields, RTQuotesXLManager.ArrayYahoo15M, AppSet.CheckedYahoo15M, AppSet.CheckedYahoo15MVertical)
                Case rEnums.TypeWebRequest.WebYahooServerSummaryQuotes
                    RTQuotesXLManager.LoadCollectionShortOutputFields(DataGridViewFields, RTQuotesXLManager.ArrayYahooSummaryQuotes, AppSet.CheckedYahooSummaryQuotes, AppSet.CheckedYahooSummaryQuotesVertical)
                Case rEnums.TypeWebRequest.WebYahooServerOrderBookQuotes
                    RTQuotesXLManager.LoadCollectionShortOutputFields(DataGridViewFields, RTQuotesXLManager.ArrayYahooOrderBookQuotes, AppSet.CheckedYahooOrderBookQuotes, AppSet.CheckedYahooOrderBookQuotesVertical)
                Case rEnums.TypeWebRequest.WebMSNMoney
                    RTQuotesXLManager.LoadCollectionShortOutputFields(DataGridViewFields, RTQuotesXLManager.ArrayMSNMoneySnapShotData, AppSet.CheckedMSNMoney, AppSet.CheckedMSNMoneyVertical)
                Case rEnums.TypeWebRequest.Alphavantage
                    RTQuotesXLManager.LoadCollectionShortOutputFields(DataGridViewFields, RTQuotesXLManager.ArrayAlphavantageSnapShotData, AppSet.CheckedAlphavantage, AppSet.CheckedAlphavantageVertical)
                Case rEnums.TypeWebRequest.AVBatchRealTime
                    RTQuotesXLManager.LoadCollectionShortOutputFields(DataGridViewFields, RTQuotesXLManager.ArrayAVBatchRealTimeData, AppSet.CheckedAVBatch, AppSet.CheckedAVBatchVertical)
            End Select
            AppSet = Nothing
        End If

        ' The explanation label is looked up by combo index on both paths, including the one where
        ' _SourceType chose the fields.
        LabelCommentDataSource.Text = RTQuotesXLManager.ArrayCommentForTypeWebRequest(ComboBoxSourceOfData.SelectedIndex)

    End Sub

    ''' <summary>
    ''' Tooltips for the ticker list buttons, each text fetched through ml_string with an id and
    ''' English text.
    ''' </summary>
    Private Sub LoadToolTip()
        ToolTip.SetToolTip(ButtonUp, ml_string(156, "Move up"))
        ToolTip.SetToolTip(ButtonDown, ml_string(157, "Move down"))
        ToolTip.SetToolTip(ButtonDelete, ml_string(158, "Delete"))
        ToolTip.SetToolTip(ButtonDeleteAll, ml_string(159, "Delete all"))
        ToolTip.SetToolTip(ButtonImport, ml_string(160, "Import tickers list from file"))
    End Sub

    ''' <summary>
    ''' Writes every control back to My.Settings and persists them with Save. FormClosing calls it
    ''' on each close, whether Start or any other action closes the form.
    ''' </summary>
    Private Sub SaveAppSettings()
        Dim AppSet As My.MySettings = My.Settings
        AppSet.DownloadDecimalPlaces = NumericUpDownPredictionDecimalPlaces.Value
        AppSet.ShortFormSize = Size
        AppSet.ShortFormPostion = Location
        SaveFieldOutputParameters()
        ' The ticker grid is stored together with the source index and the fields grid.
        ' LoadAppSettings reads this same entry back when no values are passed in.
        AppSet.ArrayDataGridViev = RTQuotesXLManager.SaveShortDataGridViewToArrayList(DataGridViewTickers, ComboBoxSourceOfData.SelectedIndex, DataGridViewFields)
        AppSet.OutputSheetName = TextBoxOutputSheetName.Text
        AppSet.VerticalOutputSheetName = TextBoxVerticalOutputSheetName.Text
        AppSet.SourceOfData = ComboBoxSourceOfData.SelectedIndex
        AppSet.TableStyleIndex = ComboBoxTableStyle.SelectedIndex
        ' Reverse of the load mapping: combo index 0 to 4 becomes 1, 5, 15, 30 or 60 minutes, so
        ' index 3 stores 30. With nothing selected, the previously stored value remains.
        Select Case NumericUpDownUpdate.SelectedIndex
            Case 0
                AppSet.NumericUpDownUpdate = 1
            Case 1
                AppSet.NumericUpDownUpdate = 5
            Case 2
                AppSet.NumericUpDownUpdate = 15
            Case 3
                AppSet.NumericUpDownUpdate = 30
            Case 4
                AppSet.NumericUpDownUpdate = 60
        End Select

        AppSet.CheckBoxAddVerticalQuotes = CheckBoxAddVerticalQuotes.Checked
        AppSet.CheckBoxLimitNumberOfRowsTo = CheckBoxLimitNumberOfRowsTo.Checked
        ' 0 marks an unchecked limit, and the next load raises it to the control's Minimum.
        If CheckBoxLimitNumberOfRowsTo.Checked Then
            AppSet.NumericUpDownLimitRows = NumericUpDownLimitRows.Value
        Else
            AppSet.NumericUpDownLimitRows = 0
        End If
        If CheckBoxEnableLogging.Checked Then
            AppSet.RadioButtonFull = True
            AppSet.RadioButtonShort = False
        Else
            AppSet.RadioButtonFull = False
            AppSet.RadioButtonShort = True
        End If

        AppSet.FormatConditions = CheckBoxFormatConditions.Checked

        AppSet.BackColorOn = ButtonOn.BackColor
        AppSet.BackColorOff = ButtonOff.BackColor
        ' Stored trimmed, so spaces typed around the key are dropped.
        AppSet.ApiKey = txtApiKey.Text.Trim()
        AppSet.Save()
        AppSet = Nothing
    End Sub

    ''' <summary>
    ''' After confirmation, My.Settings is reset, LoadFieldsOneStartRTQuotesXL runs and the form
    ''' reloads. When values were passed in through CheckedField, the reload still uses them for
    ''' fields and tickers, because the reset does not touch those fields.
    ''' </summary>
    Private Sub RestoreDefaultSettings()
        If MsgBox(ml_string(58, "Do you really want to restore default settings?"), MsgBoxStyle.YesNo, "RTQuotesXL") = MsgBoxResult.Yes Then
            My.Settings.Reset()
            RTQuotesXLManager.LoadFieldsOneStartRTQuotesXL()
            LoadAppSettings()
        End If
    End Sub

    ''' <summary>
    ''' Saves whatever the controls hold on every close, including the close that Start triggers.
    ''' </summary>
    Private Sub DownloaderXLForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        SaveAppSettings()
    End Sub

    Private Sub DownloaderXLForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' LoadAppSettings sets Start through EnableButtonFinish first. The Alpha Vantage checks
        ' below then turn it off while no API key is saved. The Load handler is empty, so the
        ' controls hold their designer values until this runs.
        LoadAppSettings()

        'Open API tab and disable Start button if an Alpha Vantage source is selected and APIKey is not there.
        If ComboBoxSourceOfData.SelectedIndex > -1 And (My.Settings.ApiKey = "" Or My.Settings.ApiKey = Nothing) Then
            TabDownloader.SelectedTab = Me.TabDownloader.TabPages("TabPage3") ' Make API tab active
            ButtonStart.Enabled = False  ' Disable Start button until APIKey is inserted
        ElseIf ComboBoxSourceOfData.SelectedIndex > -1 And (Not String.IsNullOrEmpty(My.Settings.ApiKey) And My.Settings.ApiKey <> Nothing) And ButtonStart.Enabled = False Then
            EnableButtonFinish()   ' APIKey is already filled in: Start follows the tickers list
        End If
    End Sub

#End Region

#Region "Events Gorizontal Quotes"

    Private Sub DeleteColumnsDataGridViewTicker()
        Try
            ' Every row of the fields grid gets False in the vertical-tapes column. The
            ' ticker grid is not touched, and exceptions are ignored.
            For Each row As DataGridViewRow In DataGridViewFields.Rows
                row.Cells.Item(IndexColumnVerticalTapes).Value = False
            Next
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Shows the open dialog, appends the file's tickers and reports the count through
    ''' textImportListTickers, with 'TEXTREPLICATE' replaced by the number.
    ''' </summary>
    Private Sub ButtonImport_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonImport.Click
        Dim CountTickers As Integer
        Try
            If OpenFileDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                CountTickers = ImportFileToDataGrid(OpenFileDialog.FileName)
                ' A count of 0 shows no message. A read error is shown inside ImportFileToDataGrid.
                If CountTickers > 0 Then
                    MsgBox(Replace(RTQuotesXLManager.textImportListTickers, "'TEXTREPLICATE'", CountTickers.ToString, 1, -1, CompareMethod.Binary), MsgBoxStyle.Information, "RTQuotesXL")
                    EnableGroupButtonGorizontal()
                End If

            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "RTQuotesXL")
        End Try

    End Sub

    ''' <summary>
    ''' Reads the whole file, splits it on CR LF pairs and appends each non-empty line as a new row.
    ''' Rows are added rather than replaced, and lines are neither trimmed nor deduplicated. For
    ''' example, AAPL CRLF CRLF MSFT CRLF splits into "AAPL", "", "MSFT" and "", so 2 rows are added
    ''' and 2 is returned. Duplicates are caught later by CheckDublicateTickers when Start is
    ''' pressed.
    ''' </summary>
    Private Function ImportFileToDataGrid(ByRef FullFileName As String) As Integer
        Dim DataText As String
        Dim mData As Object
        Dim a As Integer
        Dim XLine As String

        ImportFileToDataGrid = 0
        Try
            Dim CountFillRow = 0
            'Чтение файла в try-catch
            Using mFileStream As New FileStream(FullFileName, FileMode.Open, FileAccess.Read)
                Using mStream As New StreamReader(mFileStream)
                    DataText = mStream.ReadToEnd
                    mStream.Close()
                    mFileStream.Close()
                End Using
            End Using

            mData = Split(DataText, vbCrLf)
            For a = LBound(mData) To UBound(mData)
                XLine = mData(a)
                If Len(XLine) > 0 Then
                    ' Rows.Add with one value fills only the first column, which the checks and
                    ' the export read.
                    DataGridViewTickers.Rows.Add(XLine)
                    CountFillRow = CountFillRow + 1
                End If
            Next

            ' A read error is shown and the function returns 0.
            ImportFileToDataGrid = CountFillRow
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "RTQuotesXL")
        End Try
    End Function

    ''' <summary>
    ''' Writes the ticker list to the chosen file and reports the path through
    ''' textExportListTickers.
    ''' </summary>
    Private Sub ButtonExport_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonExport.Click
        'Open dialog seve list tickers

        Try
            If SaveFileDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                If ExportFileFromDataGrid(SaveFileDialog.FileName) = True Then
                    'Save complete
                    MsgBox(Replace(RTQuotesXLManager.textExportListTickers, "'TEXTREPLICATE'", SaveFileDialog.FileName, 1, -1, CompareMethod.Binary), MsgBoxStyle.Information, "RTQuotesXL")
                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "RTQuotesXL")
        End Try
    End Sub

    ''' <summary>
    ''' Joins every non-empty first-column value, each followed by CR LF, and overwrites the file
    ''' with FileMode.Create. The result is the format ImportFileToDataGrid reads back. Returns True
    ''' only when the write finishes; an error is shown and gives False.
    ''' </summary>
    Private Function ExportFileFromDataGrid(ByRef FullFileName As String) As Boolean
        Dim mDataText As String = Nothing
        Dim mText As String = Nothing

        ExportFileFromDataGrid = False
        Try
            'Создание списка тикеров
            With DataGridViewTickers
                Dim i As Integer
                ' Visits every row including the last one, whose empty value is skipped by the
                ' IsNullOrEmpty test.
                For i = 1 To .Rows.Count
                    mText = .Item(0, i - 1).Value
                    If (Not String.IsNullOrEmpty(mText)) Then
                        mDataText = mDataText + mText + vbCrLf
                    End If
                Next i
            End With
            'Запись файла в try-catch
            Using mFileStream As New FileStream(FullFileName, FileMode.Create, FileAccess.Write)
                Using mStreamWriter As New StreamWriter(mFileStream)
                    ' With no tickers, mDataText is still Nothing, which writes nothing and leaves
                    ' an empty file.
                    mStreamWriter.Write(mDataText)
                    mStreamWriter.Close()
                    mFileStream.Close()
                End Using
            End Using
            ExportFileFromDataGrid = True

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "RTQuotesXL")
        End Try
    End Function

    ''' <summary>
    ''' Clicking, adding, deleting or validating a ticker row refreshes the move and delete buttons,
    ''' the count label and Start.
    ''' </summary>
    Private Sub DataGridViewTickers_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewTickers.CellClick
        EnableGroupButtonGorizontal()
    End Sub

    Private Sub DataGridViewTickers_UserAddedRow(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowEventArgs) Handles DataGridViewTickers.UserAddedRow
        EnableGroupButtonGorizontal()
    End Sub

    Private Sub DataGridViewTickers_UserDeletedRow(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowEventArgs) Handles DataGridViewTickers.UserDeletedRow
        EnableGroupButtonGorizontal()
    End Sub

    Private Sub DataGridViewTickers_RowValidated(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewTickers.RowValidated
        EnableGroupButtonGorizontal()
    End Sub

    Private Sub ButtonUpGorizontal_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonUp.Click
        RTQuotesXLManager.DataGridViewUp(DataGridViewTickers)
        EnableGroupButtonGorizontal()
    End Sub

    Private Sub ButtonDownGorizontal_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonDown.Click
        RTQuotesXLManager.DataGridViewDown(DataGridViewTickers)
        EnableGroupButtonGorizontal()
    End Sub

    Private Sub ButtonDelGorizontal_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonDelete.Click
        RTQuotesXLManager.DataGridViewDel(DataGridViewTickers)
        EnableGroupButtonGorizontal()
    End Sub

    Private Sub ButtonDelAllGorizontal_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonDeleteAll.Click
        'Predupreditеlnoe soobwenie
        If MessageBox.Show(ml_string(161, "Do you really want to remove all the tickers from the list?"), "RTQuotesXL", MessageBoxButtons.YesNo) = DialogResult.Yes Then
            RTQuotesXLManager.DataGridViewDelAll(DataGridViewTickers)
            EnableGroupButtonGorizontal()
        End If
    End Sub

    ''' <summary>
    ''' Shared refresh after any ticker list change: button states, count label and the Start
    ''' button, in that order.
    ''' </summary>
    Private Sub EnableGroupButtonGorizontal()
        RTQuotesXLManager.EnableGrourButtomDataGridView(DataGridViewTickers, ButtonUp, ButtonDown, ButtonDelete, ButtonDeleteAll)
        RTQuotesXLManager.DataGridCount(DataGridViewTickers, lblCount)
        EnableButtonFinish()
    End Sub

    ''' <summary>
    ''' The code treats the last ticker row as the empty new-entry row, since its loops stop at
    ''' Rows.Count - 1. So more than one row means at least one ticker: 1 row disables Start and 2
    ''' rows enable it. The ticker text itself is checked only when Start is pressed.
    ''' </summary>
    Private Sub EnableButtonFinish()
        If DataGridViewTickers.Rows.Count > 1 Then
            ButtonStart.Enabled = True
        Else
            ButtonStart.Enabled = False
        End If

    End Sub


#End Region

#Region "ComboBox"

    ''' <summary>
    ''' Ignored while loading. After a user change, _CheckedField is cleared, so the new source's
    ''' fields come from My.Settings. The passed-in values are then no longer used, including on a
    ''' later restore of defaults.
    ''' </summary>
    Private Sub ComboBoxSourceOfData_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxSourceOfData.SelectedIndexChanged

        'Depending on source of data parameters selection
        If FlagLoadItemCheck = True Then
            _CheckedField = Nothing
            LoadCheckListBoxFieldsOutput()
            'Open API tab if an Alpha Vantage source is selected and APIKey is not there.
            If ComboBoxSourceOfData.SelectedIndex > -1 And (My.Settings.ApiKey = "" Or My.Settings.ApiKey = Nothing) Then
                TabDownloader.SelectedTab = Me.TabDownloader.TabPages("TabPage3") ' Make API tab active
            End If
        End If

    End Sub

    ''' <summary>
    ''' Applies the row-limit box to its related controls. Unchecked disables the count, resets it
    ''' to 20, and unchecks and disables conditional formatting. Checked enables both and leaves
    ''' conditional formatting as it was.
    ''' </summary>
    Private Sub EnableLimitRows()
        Dim flStatus As Boolean

        flStatus = CheckBoxLimitNumberOfRowsTo.Checked
        NumericUpDownLimitRows.Enabled = flStatus
        If flStatus = False Then
            NumericUpDownLimitRows.Value = 20
        End If

        With CheckBoxFormatConditions
            If flStatus = False Then
                .Checked = False
            End If
            .Enabled = flStatus
        End With
    End Sub

#End Region

#Region "CheckUnCheck"

    ''' <summary>
    ''' Returns True when the box has text. Otherwise it switches to tab index 2 and sets an
    ''' ErrorProvider message that names the label, built by replacing TEXTREPLICATE in
    ''' TextErrorField. A later passing check clears the error.
    ''' </summary>
    Private Function CheckTextBox(ByRef FieldTextBox As TextBox, ByRef FielfLabel As Label) As Boolean
        CheckTextBox = False
        If String.IsNullOrEmpty(FieldTextBox.Text) Then
            TabDownloader.SelectedIndex = 2
            ErrorProvider.SetError(FieldTextBox, Replace(RTQuotesXLManager.TextErrorField, "TEXTREPLICATE", FielfLabel.Text, 1, -1, CompareMethod.Binary))
        Else
            ErrorProvider.SetError(FieldTextBox, String.Empty)
            CheckTextBox = True
        End If
    End Function

    ''' <summary>
    ''' Rejects a name whose first character is a digit, or any name containing a character from
    ''' NameSymbols; the error is shown on tab index 2 as in CheckTextBox. ButtonStart_Click calls
    ''' it only after CheckTextBox has passed. For example, "1Quotes" fails on its first character,
    ''' "Quotes-1" fails on the hyphen and "Quotes" passes.
    ''' </summary>
    Private Function CheckFirstSymbolSheetName(ByRef FieldTextBox As TextBox, ByRef FielfLabel As Label) As Boolean
        CheckFirstSymbolSheetName = False

        Dim FirstSymbols As String = "1234567890"
        Dim NameSymbols As String = "*\|{};:.,<>?/!@#%^&*+-='"""
        Dim CheckSymbol As String = Mid(FieldTextBox.Text, 1, 1)
        Dim FlagChracterSymbol As Boolean = False
        Dim a As Integer

        'Check first simbol
        If InStr(FirstSymbols, CheckSymbol, CompareMethod.Text) > 0 Then
            FlagChracterSymbol = True
            'Check Sheet Name
        Else
            For a = 1 To Len(FieldTextBox.Text)
                CheckSymbol = Mid(FieldTextBox.Text, a, 1)
                If InStr(NameSymbols, CheckSymbol, CompareMethod.Text) > 0 Then
                    FlagChracterSymbol = True
                    Exit For
                End If
            Next
        End If

        'Result error
        If FlagChracterSymbol Then
            TabDownloader.SelectedIndex = 2
            ErrorProvider.SetError(FieldTextBox, Replace(RTQuotesXLManager.TextErrorSymbolInName, "TEXTREPLICATE", FielfLabel.Text, 1, -1, CompareMethod.Binary))
        Else
            ErrorProvider.SetError(FieldTextBox, String.Empty)
            CheckFirstSymbolSheetName = True
        End If
    End Function

    ''' <summary>
    ''' Checks grid rows 0 to Rows.Count - 2, leaving out the last new-entry row. The first blank or
    ''' whitespace-only ticker switches to tab 0, shows TextErrorTickerIsEmpty and returns False. An
    ''' exception also gives False, without a message.
    ''' </summary>
    Private Function CheckTickerIsNullOrEmpty(ByRef myDataGridView As DataGridView) As Boolean
        'Procedure check if ticker is not empty
        Dim Row As Integer
        Dim mTicker As String = Nothing

        CheckTickerIsNullOrEmpty = False
        Try
            With myDataGridView
                For Row = 1 To .Rows.Count - 1
                    mTicker = .Item(0, Row - 1).Value
                    If String.IsNullOrEmpty(mTicker) Or Len(Trim(mTicker)) = 0 Then
                        'Error, show message

                        TabDownloader.SelectedIndex = 0

                        MsgBox(RTQuotesXLManager.TextErrorTickerIsEmpty, MsgBoxStyle.Critical, "RTQuotesXL")
                        Exit Function
                    End If
                Next Row
            End With
            CheckTickerIsNullOrEmpty = True

        Catch ex As Exception
            CheckTickerIsNullOrEmpty = False
        End Try
    End Function

    ''' <summary>
    ''' Counts non-blank tickers and, among them, the rows where any cell after column 0 equals
    ''' TurnedOn; Exit For counts each row at most once. Both ByRef counts are reset first, and the
    ''' result is False only on an exception. For example, rows "AAPL" with a TurnedOn cell, "" and
    ''' "MSFT" give 2 tickers and 1 vertical sheet.
    ''' </summary>
    Private Function FieldStatistick(ByRef myDataGridView As DataGridView, ByRef CountTickers As Integer, ByRef CountVerticalSheet As Integer) As Boolean
        'Procedure get statistick for start of prebilling
        Dim Row As Integer
        Dim Column As Integer
        Dim mTicker As String = Nothing

        Try
            CountTickers = 0
            CountVerticalSheet = 0
            FieldStatistick = False

            With myDataGridView
                For Row = 1 To .Rows.Count - 1

                    mTicker = .Item(0, Row - 1).Value
                    If Not (String.IsNullOrEmpty(mTicker) Or Len(Trim(mTicker)) = 0) Then
                        'Get count tickers
                        CountTickers = CountTickers + 1

                        For Column = 1 To .ColumnCount - 1
                            If .Item(Column, Row - 1).Value = rEnums.LightStatus.TurnedOn Then
                                'Get count vertical sheets
                                CountVerticalSheet = CountVerticalSheet + 1
                                Exit For
                            End If
                        Next
                    End If
                Next Row
            End With
            FieldStatistick = True
        Catch ex As Exception
            FieldStatistick = False
        End Try
    End Function

    ''' <summary>
    ''' Finds duplicates by adding each upper-cased, non-blank ticker to a Hashtable as a key.
    ''' Hashtable.Add throws on an existing key, and On Error sends that to L0, which records the
    ''' row and ticker and resumes the loop. For example, "msft", "AAPL", "MSFT" gives keys MSFT and
    ''' AAPL, then grid index 2 goes to ArrayRowsIndex and mTxt becomes "MSFT, ". The first
    ''' occurrence of each ticker is kept and later ones are listed.
    ''' </summary>
    Private Function CheckDublicateTickers(ByRef myDataGridView As DataGridView) As Boolean
        Dim ArrayRowsIndex As New List(Of Integer)
        Dim Row As Integer
        Dim mTicker As String = Nothing
        Dim mTxt As String = Nothing

        CheckDublicateTickers = False
        Dim HS As New Hashtable

        ' Ошибка бежит мимо
        On Error GoTo L0
        ArrayRowsIndex.Clear()

        With myDataGridView
            For Row = 1 To .Rows.Count - 1
                mTicker = UCase(.Item(0, Row - 1).Value)
                If (String.IsNullOrEmpty(mTicker) Or Len(Trim(mTicker)) = 0) Then Continue For
                HS.Add(mTicker, Row)
            Next Row

        End With
        ' Yes removes the listed rows through DataGridDelDublicateRecord and lets Start continue.
        ' No and Cancel both return False, so Start stops either way.
        If ArrayRowsIndex.Count > 0 Then
            Dim mMessage As String
            Dim ReturnValue As MsgBoxResult

            mMessage = Replace(RTQuotesXLManager.textDublicateTickersInList, "'TEXTREPLICATE'", mTxt, 1, -1, CompareMethod.Binary)
            ReturnValue = MsgBox(mMessage, MsgBoxStyle.Critical + MsgBoxStyle.YesNoCancel, "RTQuotesXL")

            If ReturnValue = MsgBoxResult.Yes Then
                'Delete dublicate
                RTQuotesXLManager.DataGridDelDublicateRecord(myDataGridView, ArrayRowsIndex)
                CheckDublicateTickers = True
                Exit Function
            ElseIf ReturnValue = MsgBoxResult.No Then
                'No delete dublicate
                CheckDublicateTickers = False
                Exit Function
            Else
                'Stop process
                CheckDublicateTickers = False
                Exit Function
            End If
        End If
        CheckDublicateTickers = True
        ' Keeps normal flow from falling into the error handler below.
        Exit Function
L0:

        Err.Clear()

        ' Row is still the 1-based loop counter of the failed Add, so Row - 1 is the grid index of
        ' the duplicate row.
        ArrayRowsIndex.Add(Row - 1)
        mTxt = mTxt + mTicker + ", "

        ' Resume Next continues after the failed HS.Add, at the end of that loop pass, and leaves
        ' the handler active for further duplicates.
        Resume Next

    End Function

#End Region

#Region "Button"

    ''' <summary>
    ''' Runs the checks in order: common sheet name present and valid, vertical prefix present and
    ''' valid, no blank ticker, duplicates resolved. The first failure stops the chain with its own
    ''' message. When all pass, StartRealTime is set and the form closes, which runs SaveAppSettings
    ''' through FormClosing.
    ''' </summary>
    Private Sub ButtonStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonStart.Click
        Dim CountTickers As Integer
        Dim CountVerticalSheet As Integer
        Dim mMessage As String
        'Check all settings parameters for prebuilding
        'Check common shhet
        If CheckTextBox(TextBoxOutputSheetName, LabelOutputSheetName) = True Then
            If CheckFirstSymbolSheetName(TextBoxOutputSheetName, LabelOutputSheetName) = True Then
                'Check vertical sheet
                If CheckTextBox(TextBoxVerticalOutputSheetName, LabelVerticalOutputSheetName) = True Then
                    If CheckFirstSymbolSheetName(TextBoxVerticalOutputSheetName, LabelVerticalOutputSheetName) = True Then
                        'Check ticker
                        If CheckTickerIsNullOrEmpty(DataGridViewTickers) = True Then
                            'Check dublicate tickers
                            If CheckDublicateTickers(DataGridViewTickers) = True Then
                                'Get info for start prebuilding
                                mMessage = RTQuotesXLManager.textStatistick
                                If FieldStatistick(DataGridViewTickers, CountTickers, CountVerticalSheet) = True Then

                                    ' Fills the three placeholders of textStatistick with the
                                    ' ticker count, the vertical sheet count and the selected
                                    ' interval item.
                                    mMessage = Replace(mMessage, "'TEXTREPLICATE1'", CountTickers, 1, -1, CompareMethod.Binary)
                                    mMessage = Replace(mMessage, "'TEXTREPLICATE2'", CountVerticalSheet, 1, -1, CompareMethod.Binary)
                                    mMessage = Replace(mMessage, "'TEXTREPLICATE3'", NumericUpDownUpdate.SelectedItem, 1, -1, CompareMethod.Binary)

                                    'Start prebuilding
                                    Select Case ComboBoxSourceOfData.SelectedIndex
                                        Case rEnums.TypeWebRequest.WebYahooServerFree15mDelayedQuotes

                                        Case rEnums.TypeWebRequest.WebYahooServerSummaryQuotes

                                        Case rEnums.TypeWebRequest.WebYahooServerOrderBookQuotes

                                        Case rEnums.TypeWebRequest.WebMSNMoney

                                        Case rEnums.TypeWebRequest.Alphavantage

                                        Case rEnums.TypeWebRequest.AVBatchRealTime

                                    End Select
                                End If

                                ' Reached once the duplicate check passes, whatever
                                ' FieldStatistick returned.
                                StartRealTimeValue = True
                                Close()
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the shared color dialog preset to the button's current color. Only OK replaces the
    ''' color, which SaveAppSettings stores as BackColorOn.
    ''' </summary>
    Private Sub ButtonOn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOn.Click
        CD1.Color = ButtonOn.BackColor
        CD1.FullOpen = False
        If CD1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ButtonOn.BackColor = CD1.Color
        End If
    End Sub

    ''' <summary>
    ''' Same flow as the On button; the chosen color is stored as BackColorOff.
    ''' </summary>
    Private Sub ButtonOff_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonOff.Click
        CD1.Color = ButtonOff.BackColor
        CD1.FullOpen = False
        If CD1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ButtonOff.BackColor = CD1.Color
        End If
    End Sub

#End Region

#Region "DataGridView"

    ''' <summary>
    ''' Keeps the rule that a vertical-tape check implies a common-sheet check. Clearing common also
    ''' clears vertical in that row, and setting vertical also sets common. For example, a row with
    ''' both checked ends with both cleared when common is unchecked.
    ''' </summary>
    Private Sub DataGridViewFields_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewFields.CellEndEdit
        'Проверка правильного заполнения таблицы
        With DataGridViewFields
            Select Case e.ColumnIndex
                Case IndexColumnCommonSheet
                    If .Item(IndexColumnCommonSheet, e.RowIndex).Value = False Then
                        .Item(IndexColumnVerticalTapes, e.RowIndex).Value = False
                    End If
                Case IndexColumnVerticalTapes
                    If .Item(IndexColumnVerticalTapes, e.RowIndex).Value = True Then
                        If .Item(IndexColumnCommonSheet, e.RowIndex).Value = False Then
                            .Item(IndexColumnCommonSheet, e.RowIndex).Value = True
                        End If
                    End If
            End Select
        End With
    End Sub

    ''' <summary>
    ''' A click on the header of column 1 or 2 sets the whole column to FlColumn and then flips it;
    ''' column 0, the field names, is excluded. The CellEndEdit rule holds here too: setting
    ''' vertical also sets common, and clearing common also clears vertical. Both headers share
    ''' FlColumn, so clicking one header after the other alternates the state.
    ''' </summary>
    Private Sub DataGridViewFields_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridViewFields.ColumnHeaderMouseClick
        'For column header
        If e.RowIndex = -1 And e.ColumnIndex > 0 Then
            CheckColumnsDataGridViewFields(e.ColumnIndex, FlColumn)
            If e.ColumnIndex = IndexColumnVerticalTapes Then
                If FlColumn Then
                    CheckColumnsDataGridViewFields(IndexColumnCommonSheet, FlColumn)
                End If
            Else
                If e.ColumnIndex = IndexColumnCommonSheet Then
                    If FlColumn = False Then
                        CheckColumnsDataGridViewFields(IndexColumnVerticalTapes, FlColumn)
                    End If
                End If
            End If

            If FlColumn Then
                FlColumn = False
            Else
                FlColumn = True
            End If

        End If
    End Sub

    ''' <summary>
    ''' A row header click sets every check in that row, or in all selected rows, to FlRow and then
    ''' flips FlRow. FlRow is independent of FlColumn.
    ''' </summary>
    Private Sub DataGridViewFields_RowHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridViewFields.RowHeaderMouseClick
        If e.RowIndex > -1 And e.ColumnIndex = -1 Then
            'not last row
            If e.RowIndex <> DataGridViewFields.RowCount Then
                CheckRowsDataGridViewFields(e.RowIndex, FlRow)

                If FlRow Then
                    FlRow = False
                Else
                    FlRow = True
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Sets cells to mStatus, either in every selected column or, when no column is selected, in
    ''' indexColumn alone. In the common-sheet column, rows named textTicker or textSystemTime are
    ''' always set True, so those two fields cannot be turned off. The loop variable named Column
    ''' walks rows.
    ''' </summary>
    Private Sub CheckColumnsDataGridViewFields(ByRef indexColumn As Integer, ByVal mStatus As Boolean)
        'Processing click by name column
        With DataGridViewFields


            Dim CountRows As Integer
            Dim Column As Integer


            CountRows = .RowCount

            If .SelectedColumns.Count > 0 Then
                'if select fragment 
                For Column = 0 To CountRows - 1
                    For Each c As DataGridViewColumn In DataGridViewFields.SelectedColumns
                        'do not allow turn off the ticker and date
                        If IndexColumnCommonSheet = c.Index Then
                            If .Item(IndexColumnTicker, Column).Value = RTQuotesXLManager.textTicker Then
                                .Item(c.Index, Column).Value = True
                            ElseIf .Item(IndexColumnTicker, Column).Value = RTQuotesXLManager.textSystemTime Then
                                .Item(c.Index, Column).Value = True
                            Else
                                .Item(c.Index, Column).Value = mStatus
                            End If
                        Else
                            .Item(c.Index, Column).Value = mStatus
                        End If

                    Next
                Next Column

            Else
                'if select full column
                For Column = 0 To CountRows - 1
                    If IndexColumnCommonSheet = indexColumn Then
                        If .Item(IndexColumnTicker, Column).Value = RTQuotesXLManager.textTicker Then
                            .Item(indexColumn, Column).Value = True
                        ElseIf .Item(IndexColumnTicker, Column).Value = RTQuotesXLManager.textSystemTime Then
                            .Item(indexColumn, Column).Value = True
                        Else
                            .Item(indexColumn, Column).Value = mStatus
                        End If
                    Else
                        .Item(indexColumn, Column).Value = mStatus
                    End If
                Next Column
            End If
            'Restore on of button header
            .Item(IndexColumnCommonSheet, 0).Value = rEnums.LightStatus.TurnedOn
        End With
    End Sub

    ''' <summary>
    ''' Row counterpart of CheckColumnsDataGridViewFields. Columns 1 onward of the selected rows, or
    ''' of indexRow alone when no row is selected, get mStatus. The textTicker and textSystemTime
    ''' rows get the same protection in the common column.
    ''' </summary>
    Private Sub CheckRowsDataGridViewFields(ByRef indexRow As Integer, ByVal mStatus As Boolean)
        'Processing click by name row
        With DataGridViewFields

            Dim CountColumn As Integer
            Dim Column As Integer
            CountColumn = .ColumnCount

            If .SelectedRows.Count > 0 Then
                'if select fragment rows
                For Column = 1 To CountColumn - 1
                    For Each r As DataGridViewRow In DataGridViewFields.SelectedRows
                        'do not allow turn off the ticker and date
                        If IndexColumnCommonSheet = Column Then
                            If .Item(IndexColumnTicker, r.Index).Value = RTQuotesXLManager.textTicker Then
                                .Item(Column, r.Index).Value = True
                            ElseIf .Item(IndexColumnTicker, r.Index).Value = RTQuotesXLManager.textSystemTime Then
                                .Item(Column, r.Index).Value = True
                            Else
                                .Item(Column, r.Index).Value = mStatus
                            End If
                        Else
                            .Item(Column, r.Index).Value = mStatus
                        End If
                    Next
                Next Column
            Else
                'if select full rows
                For Column = 1 To CountColumn - 1
                    If IndexColumnCommonSheet = Column Then
                        If .Item(IndexColumnTicker, indexRow).Value = RTQuotesXLManager.textTicker Then
                            .Item(Column, indexRow).Value = True
                        ElseIf .Item(IndexColumnTicker, indexRow).Value = RTQuotesXLManager.textSystemTime Then
                            .Item(Column, indexRow).Value = True
                        Else
                            .Item(Column, indexRow).Value = mStatus
                        End If
                    Else
                        .Item(Column, indexRow).Value = mStatus
                    End If
                Next Column
            End If
        End With
    End Sub

#End Region

#Region "Control events"

    ''' <summary>
    ''' Guarded by FlagLoadItemCheck, so checking this box in code during load leaves the related
    ''' controls to EnableAddVerticallQuotes.
    ''' </summary>
    Private Sub CheckBoxLimitNumberOfRowsTo_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CheckBoxLimitNumberOfRowsTo.CheckedChanged
        If FlagLoadItemCheck Then
            EnableLimitRows()
        End If
    End Sub

    Private Sub btnRestoreDefaultSettings_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRestoreDefaultSettings.Click
        RestoreDefaultSettings()
    End Sub

#End Region

#Region "MultiLanguage"

    ''' <summary>
    ''' Sets every caption from ml_string with an id and English text. It also overwrites the common
    ''' sheet name box with the localized default, so running it after LoadAppSettings would replace
    ''' the saved name.
    ''' </summary>
    Protected Overridable Sub ml_UpdateControls()
        'Localize all visible strings
        btnRestoreDefaultSettings.Text = ml_string(148, "Restore default settings")
        btnSymbolLookup.Text = ml_string(113, "Get API key")
        ButtonDeleteAll.Text = ml_string(127, "Clear all")
        ButtonExport.Text = ml_string(112, "Export")
        ButtonImport.Text = ml_string(124, "Import")
        ButtonOff.Text = ml_string(143, "Off")
        ButtonOn.Text = ml_string(144, "On")
        ButtonStart.Text = ml_string(118, "Start")
        CheckBoxAddVerticalQuotes.Text = ml_string(139, "Add sheets with vertical tapes")
        CheckBoxEnableLogging.Text = ml_string(133, "Enable logging")
        CheckBoxFormatConditions.Text = ml_string(137, "Use conditional formatting")
        CheckBoxLimitNumberOfRowsTo.Text = ml_string(138, "Limit number of rows to")
        Column1.HeaderText = ml_string(115, "Output fields")
        Column2.HeaderText = ml_string(130, "Common sheet")
        Column3.HeaderText = ml_string(131, "Vertical tapes")
        Column4.HeaderText = ml_string(125, "Tickers list:")
        GroupBoxVerticalTapes.Text = ml_string(131, "Vertical tapes")
        LabelOutputData.Text = ml_string(129, "Output data:")
        LabelOutputSheetName.Text = ml_string(147, "Common sheet name:")
        LabelQuotesIndicatorColor.Text = ml_string(145, "Update indicator color:")
        LabelSeconds.Text = ml_string(140, " min.")
        LabelSourceOfData.Text = ml_string(123, "Data source:")
        LabelTableStyle.Text = ml_string(150, "Table style:")
        LabelUpdateSeconds.Text = ml_string(141, "Update interval:")
        LabelVerticalOutputSheetName.Text = ml_string(136, "Sheet name prefix:")
        lblCount.Text = ml_string(126, "Total: ")
        lblDecimalPlaces.Text = ml_string(149, "Decimal places:")
        TabPage1.Text = ml_string(119, "Tickers")
        TabPage2.Text = ml_string(128, "Parameters")
        TabPage4.Text = ml_string(132, "Preferences")
        TextBoxOutputSheetName.Lines(0) = ml_string(146, "Quotes")
        TextBoxOutputSheetName.Text = ml_string(146, "Quotes")
    End Sub

#End Region

    ''' <summary>
    ''' Opens RTQuotesXL.chm from the executing assembly's folder at a topic chosen by the current
    ''' tab. Tab 0 gives Tickers, 1 Parameters, 2 Preferences, and anything else Introduction.
    ''' </summary>
    Private Sub ButtonHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonHelp.Click
        Dim strHelpFile As String = "HTMLs/Introduction.htm"
        If Me.TabDownloader.SelectedIndex = 0 Then
            strHelpFile = "HTMLs/Tickers.htm"
        ElseIf Me.TabDownloader.SelectedIndex = 1 Then
            strHelpFile = "HTMLs/Parameters.htm"
        ElseIf Me.TabDownloader.SelectedIndex = 2 Then
            strHelpFile = "HTMLs/Preferences.htm"
        End If
        ' CodeBase is a URI, so it is converted to a local path before the directory is taken.
        Dim helpPath As String = Path.Combine(Path.GetDirectoryName(New Uri(Assembly.GetExecutingAssembly().GetName().CodeBase).LocalPath), "RTQuotesXL.chm")
        Help.ShowHelp(Me, helpPath, HelpNavigator.Topic, strHelpFile)

    End Sub

    ''' <summary>
    ''' Opens the link for the selected source from ArrayLinkForWebRequest. An index outside the
    ''' array's bounds, such as -1 with nothing selected, opens nothing.
    ''' </summary>
    Private Sub btnSymbolLookup_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles btnSymbolLookup.LinkClicked
        Dim x As Integer = ComboBoxSourceOfData.SelectedIndex
        If LBound(RTQuotesXLManager.ArrayLinkForWebRequest) <= x And x <= UBound(RTQuotesXLManager.ArrayLinkForWebRequest) Then System.Diagnostics.Process.Start(RTQuotesXLManager.ArrayLinkForWebRequest(x))
    End Sub

    ''' <summary>
    ''' Acts only while no key is saved. An empty box disables Start, and any text lets Start follow
    ''' the ticker count. Once a key is saved, typing here does not change Start.
    ''' </summary>
    Private Sub txtApiKey_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtApiKey.TextChanged
        If ComboBoxSourceOfData.SelectedIndex > -1 And (My.Settings.ApiKey = "" Or My.Settings.ApiKey = Nothing) Then
            If String.IsNullOrEmpty(txtApiKey.Text) Then
                ButtonStart.Enabled = False
            Else
                EnableButtonFinish()
            End If
        End If
    End Sub

    Private Sub RTQuotesXLShortForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Opens the Alpha Vantage support page with the shell's default handler.
    ''' </summary>
    Private Sub lnkAlphaVantage_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles lnkAlphaVantage.LinkClicked
        System.Diagnostics.Process.Start("https://www.alphavantage.co/support/")
    End Sub

    ''' <summary>
    ''' Runs on every change, including during load, and rewrites the vertical-tape column of the
    ''' fields grid: checked sets every row and unchecked clears every row.
    ''' </summary>
    Private Sub CheckBoxAddVerticalQuotes_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CheckBoxAddVerticalQuotes.CheckedChanged
        EnableAddVerticallQuotes()
        CreateColumnsDataGridViewTickers()
    End Sub

    ''' <summary>
    ''' With vertical tapes off, the row-limit box, the count and conditional formatting are
    ''' disabled, and formatting is unchecked. With them on, the limit box is enabled and
    ''' EnableLimitRows sets the rest from it. The limit box keeps its checked state either way.
    ''' </summary>
    Private Sub EnableAddVerticallQuotes()

        Dim AddTape As Boolean = CheckBoxAddVerticalQuotes.Checked
        CheckBoxLimitNumberOfRowsTo.Enabled = AddTape

        If AddTape = False Then
            NumericUpDownLimitRows.Enabled = AddTape
            CheckBoxFormatConditions.Checked = AddTape
            CheckBoxFormatConditions.Enabled = AddTape
        Else
            EnableLimitRows()
        End If

    End Sub

    ''' <summary>
    ''' Chooses between clearing and setting the vertical-tape column according to the vertical
    ''' tapes box.
    ''' </summary>
    Private Sub CreateColumnsDataGridViewTickers()
        If Not CheckBoxAddVerticalQuotes.Checked Then
            DeleteColumnsDataGridViewTicker()
        Else
            AddColumnsDataGridViewTicker()
        End If
    End Sub

    ''' <summary>
    ''' Sets True in the vertical-tape column of every fields row and leaves the common column as it
    ''' is. Exceptions are ignored.
    ''' </summary>
    Private Sub AddColumnsDataGridViewTicker()
        Try
            For Each row As DataGridViewRow In DataGridViewFields.Rows
                row.Cells.Item(IndexColumnVerticalTapes).Value = True
            Next


        Catch ex As Exception

        End Try
    End Sub


End Class
