' Settings dialog that collects a ticker list, the quote fields to show, sheet names and refresh
' options, and tells the caller through StartRealTime whether the user pressed Start. On Shown,
' LoadAppSettings fills the controls from My.Settings, or from a ticker list and field lists a
' caller placed in the public properties. While it runs, FlagLoadItemCheck holds off the change
' handlers until the grids exist. DataGridViewFields lists the fields with Common sheet and
' Vertical tapes check columns. While vertical quotes are on, fields ticked for Vertical tapes
' become LightStatus check columns in DataGridViewTickers after its ticker text column.
' ButtonStart_Click runs the sheet name and ticker checks in a fixed order before closing, and
' FormClosing writes the controls back to My.Settings on every close.
Imports System
Imports System.IO
Imports System.Windows.Forms
Imports AboutLibrary.AboutBoxCode
Imports Microsoft.VisualBasic
Imports MlRuntime

Public Class RTQuotesXLForm
    ''' <summary>
    ''' Next state applied by a column header click. DataGridViewTickers and DataGridViewFields
    ''' share it, and it flips after each click, so from the initial TurnedOff the first click
    ''' clears a column and the next ticks one, whichever grid was clicked before.
    ''' </summary>
    Private FlColumn As rEnums.LightStatus = rEnums.LightStatus.TurnedOff
    ''' <summary>
    ''' The same alternating state for row header clicks, also shared by both grids.
    ''' </summary>
    Private FlRow As rEnums.LightStatus = rEnums.LightStatus.TurnedOff
    ''' <summary>
    ''' Column positions that the Fields grid code reads: 0 for the field name, 1 for Common sheet
    ''' and 2 for Vertical tapes.
    ''' </summary>
    Private IndexColumnTicker As Integer = 0
    Private IndexColumnCommonSheet As Integer = 1
    Private IndexColumnVerticalTapes As Integer = 2
    ''' <summary>
    ''' False while LoadAppSettings assigns controls, so the CheckedChanged and SelectedIndexChanged
    ''' handlers that test it skip their grid rebuilds against half-loaded state.
    ''' </summary>
    Dim FlagLoadItemCheck As Boolean = False
    ''' <summary>
    ''' Backing value for StartRealTime.
    ''' </summary>
    Dim StartRealTimeValue As Boolean
    ''' <summary>
    ''' _DataGrid, _SourceType, _CheckedField, _CheckedFieldVertical and _IntervalUpdate are
    ''' caller-supplied. While _CheckedField is not Nothing, LoadAppSettings and
    ''' LoadCheckListBoxFieldsOutput use them instead of My.Settings.
    ''' </summary>
    Private _DataGrid As Collections.ArrayList
    Private _SourceType As rEnums.TypeWebRequest
    Private _CheckedField As String
    Private _CheckedFieldVertical As String
    Private _IntervalUpdate As Integer

    ''' <summary>
    ''' True only after ButtonStart_Click passes every check and closes the form. LoadAppSettings
    ''' resets it to False, so closing the form any other way leaves it False for the caller.
    ''' </summary>
    Public Property StartRealTime As Boolean
        Get
            Return StartRealTimeValue
        End Get
        Set(value As Boolean)
            StartRealTimeValue = value
        End Set
    End Property

    Public Property DataGrid As Collections.ArrayList
        Get
            Return _DataGrid
        End Get
        Set(value As Collections.ArrayList)
            _DataGrid = value
        End Set
    End Property

    Public Property SourceType As rEnums.TypeWebRequest
        Get
            Return _SourceType
        End Get
        Set(value As rEnums.TypeWebRequest)
            _SourceType = value
        End Set
    End Property

    ''' <summary>
    ''' Setting this to a non-Nothing value makes the next load take the ticker grid, source type,
    ''' field lists and update interval from these properties.
    ''' </summary>
    Public Property CheckedField As String
        Get
            Return _CheckedField
        End Get
        Set(value As String)
            _CheckedField = value
        End Set
    End Property

    Public Property CheckedFieldVertical As String
        Get
            Return _CheckedFieldVertical
        End Get
        Set(value As String)
            _CheckedFieldVertical = value
        End Set
    End Property

    Public Property IntervalUpdate As Integer
        Get
            Return _IntervalUpdate
        End Get
        Set(value As Integer)
            _IntervalUpdate = value
        End Set
    End Property


    ''' <summary>
    ''' Конструктор класса
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        ' Вызов процедуры инициализации компонентов.
        InitializeComponent()

        ' Добавьте код инициализации после вызова InitializeComponent().
        AddHandler MlRuntime.MlRuntime.LanguageChanged, AddressOf ml_UpdateControls

    End Sub

    ''' <summary>
    ''' Процедура чтения настроек приложения
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadAppSettings()

        ' Any exception ends loading and is shown. Controls after the failing step keep their
        ' designer values, and FlagLoadItemCheck is set True so the checkbox handlers work.
        Try
            ' Init Variables
            StartRealTimeValue = False
            ' Объявляем объект хранения настроек проекта
            With My.Settings
                ' Cleared first so that control assignments below, such as
                ' CheckBoxAddVerticalQuotes.Checked or ComboBoxSourceOfData.SelectedIndex, raise
                ' their events without running the handlers' grid rebuilds.
                FlagLoadItemCheck = False

                ' Загрузки настроек вывода данных пользователя программы
                NumericUpDownPredictionDecimalPlaces.Value = .DownloadDecimalPlaces
                Location = .MainFormPostion
                Size = .MainFormSize

                ' Loading dinamic visualization quotes table on Tabs
                CheckBoxAddVerticalQuotes.Checked = .CheckBoxAddVerticalQuotes

                ' Loading limit maximum rows for table
                CheckBoxLimitNumberOfRowsTo.Checked = .CheckBoxLimitNumberOfRowsTo
                ' SaveAppSettings stores 0 when the row limit is off. A stored value below the
                ' control's Minimum is therefore raised to Minimum here, because assigning an
                ' out-of-range Value to a NumericUpDown throws.
                If .NumericUpDownLimitRows < NumericUpDownLimitRows.Minimum Then
                    NumericUpDownLimitRows.Value = NumericUpDownLimitRows.Minimum
                Else
                    NumericUpDownLimitRows.Value = .NumericUpDownLimitRows
                End If

                ButtonOn.BackColor = .BackColorOn
                ButtonOff.BackColor = .BackColorOff

                ' The check columns must exist before LoadCheckListBoxFieldsOutput fills rows
                ' whose cells are read at indexes 1 and 2.
                CreateColumnCheckBoxDataGridView()

                LoadComboBox(ComboBoxTableStyle, ArrayTableStill, .TableStyleIndex)

                CheckBoxTableStyle.Checked = .CheckBoxTableStyle

                TextBoxOutputSheetName.Text = .OutputSheetName
                TextBoxVerticalOutputSheetName.Text = .VerticalOutputSheetName
                TextBoxLogSheetName.Text = .LogSheetName
                ' Refreshes the vertical sheet preview label from the name just loaded.
                ViewLabelVSymbol()

                ' The source list is rebuilt before its index is set and before the field list is
                ' loaded, which reads SelectedIndex.
                CreateListSourseOfDate()

                ' CreateListSourseOfDate leaves exactly one item, so only a stored SourceOfData of
                ' 0 passes this range test; any other stored value selects item 0.
                If .SourceOfData < 0 OrElse .SourceOfData >= ComboBoxSourceOfData.Items.Count Then
                    ComboBoxSourceOfData.SelectedIndex = 0
                Else
                    ComboBoxSourceOfData.SelectedIndex = .SourceOfData
                End If
                LoadToolTip()
                ' Resets the check-all toggle caption, so the first click on that button turns the
                ' checks on.
                ButtonCheckedAllToDataGrid.Text = TextCheckedListAll
                ' Fills the field rows for the chosen source. CreateColumnsDataGridViewTickers
                ' below reads these rows to decide which ticker columns to add, so this call has
                ' to come first.
                LoadCheckListBoxFieldsOutput()
                
                RadioButtonFull.Checked = .RadioButtonFull
                RadioButtonShort.Checked = .RadioButtonShort
                CheckBoxFormatConditions.Checked = .FormatConditions
                ' From here on, user changes to the check boxes and the source combo run their
                ' handlers.
                FlagLoadItemCheck = True
                CreateColumnsDataGridViewTickers()
                ' Freezing column 0 keeps the ticker column in view when many check columns scroll
                ' sideways.
                DataGridViewTickers.Columns.Item(0).Frozen = True
                ' A non-Nothing _CheckedField means the caller set CheckedField, DataGrid,
                ' SourceType and IntervalUpdate before showing the form. Those values then
                ' take precedence over My.Settings.
                If Not _CheckedField Is Nothing Then
                    LoadArrayToDataGridView(DataGridViewTickers, _DataGrid, lblCount, _SourceType)
                    NumericUpDownUpdate.Value = _IntervalUpdate
                Else
                    ' The stored grid is read with the current combo index as its source type, the
                    ' same value SaveAppSettings pairs it with.
                    LoadArrayToDataGridView(DataGridViewTickers, .ArrayDataGridViev, lblCount, ComboBoxSourceOfData.SelectedIndex)
                    NumericUpDownUpdate.Value = .NumericUpDownUpdate
                End If

                ' After the rows are in place, this refreshes the move and delete buttons, the
                ' count label and the Start button, as EnableGroupButtonGorizontal does.
                EnableGrourButtomDataGridView(DataGridViewTickers, ButtonUp, ButtonDown, ButtonDelete, ButtonDeleteAll)
                DataGridCount(DataGridViewTickers, lblCount)
                EnableButtonFinish()

                ' These run last because the dependent controls' enabled states were not updated
                ' while FlagLoadItemCheck was off, so they are applied once here.
                EnableAddVerticallQuotes()
                EnableTableStyle()

            End With

        Catch ex As Exception
            FlagLoadItemCheck = True
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "RTQuotesXL")
        End Try

    End Sub

    Private Sub CreateColumnCheckBoxDataGridView()
        Dim NameColumn As String = Nothing

        ' Adds the Common sheet and Vertical tapes check columns, 50 wide each. The
        ' duplicate-header test lets a second load, such as the one after RestoreDefaultSettings,
        ' run without adding them twice.
        With DataGridViewFields
            NameColumn = "Common sheet"
            If CheckDublicatNameColumnHeader(DataGridViewFields, NameColumn) = -1 Then
                .Columns.Add(CreateCheckBoxColumn(NameColumn))
                .Columns(.Columns.Count - 1).Width = 50

            End If
            NameColumn = "Vertical tapes"
            If CheckDublicatNameColumnHeader(DataGridViewFields, NameColumn) = -1 Then
                .Columns.Add(CreateCheckBoxColumn(NameColumn))
                .Columns(.Columns.Count - 1).Width = 50
            End If

        End With
    End Sub


    Private Sub CreateListSourseOfDate()
        ' Clears whatever the combo held and leaves one entry, so afterwards SelectedIndex can
        ' only be 0 or -1.
        With ComboBoxSourceOfData
            .Items.Clear()
            .Items.Add(textAlphavantageServer)
        End With
    End Sub

    ''' <summary>
    ''' Загружаем перечень полей для отображения в вкладке Output quotes fields
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadCheckListBoxFieldsOutput()

        ' Caller-supplied field lists win over My.Settings. The Select Case picks the field table
        ' for the source type, and a type that matches none of the four cases leaves the Fields
        ' grid as it was.
        If Not _CheckedField Is Nothing Then

            Select Case _SourceType
                Case rEnums.TypeWebRequest.WebYahooServerFree15mDelayedQuotes

                    LoadCollectionOutputFields(DataGridViewFields, ArrayYahoo15M, _CheckedField, _CheckedFieldVertical)

                Case rEnums.TypeWebRequest.WebYahooServerSummaryQuotes

                    LoadCollectionOutputFields(DataGridViewFields, ArrayYahooSummaryQuotes, _CheckedField, _CheckedFieldVertical)

                Case rEnums.TypeWebRequest.WebYahooServerOrderBookQuotes

                    LoadCollectionOutputFields(DataGridViewFields, ArrayYahooOrderBookQuotes, _CheckedField, _CheckedFieldVertical)

                Case rEnums.TypeWebRequest.WebMSNMoney

                    LoadCollectionOutputFields(DataGridViewFields, ArrayMSNMoneySnapShotData, _CheckedField, _CheckedFieldVertical)

            End Select

        Else

            With My.Settings
                ' Each source keeps its own pair of stored strings, one for the common sheet and
                ' one for vertical tapes. SelectedIndex is compared against TypeWebRequest values,
                ' so combo positions have to line up with that enum for a list to load.
                Select Case ComboBoxSourceOfData.SelectedIndex

                    Case rEnums.TypeWebRequest.WebYahooServerFree15mDelayedQuotes

                        LoadCollectionOutputFields(DataGridViewFields, ArrayYahoo15M, .CheckedYahoo15M, .CheckedYahoo15MVertical)

                    Case rEnums.TypeWebRequest.WebYahooServerSummaryQuotes

                        LoadCollectionOutputFields(DataGridViewFields, ArrayYahooSummaryQuotes, .CheckedYahooSummaryQuotes, .CheckedYahooSummaryQuotesVertical)

                    Case rEnums.TypeWebRequest.WebYahooServerOrderBookQuotes

                        LoadCollectionOutputFields(DataGridViewFields, ArrayYahooOrderBookQuotes, .CheckedYahooOrderBookQuotes, .CheckedYahooOrderBookQuotesVertical)

                    Case rEnums.TypeWebRequest.WebMSNMoney

                        LoadCollectionOutputFields(DataGridViewFields, ArrayMSNMoneySnapShotData, .CheckedMSNMoney, .CheckedMSNMoneyVertical)

                End Select
            End With

        End If

        ' Отображаем информацию о назначении поля Source of data
        LabelCommentDataSource.Text = ArrayCommentForTypeWebRequest(ComboBoxSourceOfData.SelectedIndex)

    End Sub

    Private Sub LoadToolTip()
        ' Tooltips for the icon buttons that act on the ticker grid.
        ToolTip.SetToolTip(ButtonUp, "Move up")
        ToolTip.SetToolTip(ButtonDown, "Move down")
        ToolTip.SetToolTip(ButtonDelete, "Delete")
        ToolTip.SetToolTip(ButtonDeleteAll, "Delete all")
        ToolTip.SetToolTip(ButtonImport, "Import list of tickers from file")
    End Sub

    ''' <summary>
    ''' Сохраняем настройки приложения
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SaveAppSettings()

        ' Объявляем объект хранения настроек проекта
        With My.Settings

            ' Runs on every FormClosing, so whatever the controls hold at close, after Start or
            ' not, becomes the state of the next load.
            .DownloadDecimalPlaces = NumericUpDownPredictionDecimalPlaces.Value

            .MainFormSize = Me.Size
            .MainFormPostion = Me.Location

            ' Stores the checked fields only under the settings pair of the currently selected
            ' source; lists stored for the other sources stay as they were last saved.
            SaveFieldOutputParameters()

            ' The ticker grid is stored together with the source index; LoadAppSettings reads it
            ' back through LoadArrayToDataGridView.
            .ArrayDataGridViev = SaveDataGridViewToArrayList(DataGridViewTickers, ComboBoxSourceOfData.SelectedIndex)

            .OutputSheetName = TextBoxOutputSheetName.Text
            .VerticalOutputSheetName = TextBoxVerticalOutputSheetName.Text
            .LogSheetName = TextBoxLogSheetName.Text


            .SourceOfData = ComboBoxSourceOfData.SelectedIndex
            .TableStyleIndex = ComboBoxTableStyle.SelectedIndex

            .NumericUpDownUpdate = NumericUpDownUpdate.Value

            .CheckBoxAddVerticalQuotes = CheckBoxAddVerticalQuotes.Checked
            .CheckBoxLimitNumberOfRowsTo = CheckBoxLimitNumberOfRowsTo.Checked
            ' With the limit off, 0 is stored, which LoadAppSettings later raises to the control's
            ' Minimum.
            If Not CheckBoxLimitNumberOfRowsTo.Checked Then
                .NumericUpDownLimitRows = 0
            Else
                .NumericUpDownLimitRows = NumericUpDownLimitRows.Value
            End If

            .RadioButtonFull = RadioButtonFull.Checked
            .RadioButtonShort = RadioButtonShort.Checked
            .FormatConditions = CheckBoxFormatConditions.Checked

            .BackColorOn = ButtonOn.BackColor
            .BackColorOff = ButtonOff.BackColor

            .CheckBoxTableStyle = CheckBoxTableStyle.Checked

            ' Writes all values assigned above to the settings store in one step.
            .Save()


        End With

    End Sub

    Private Sub SaveFieldOutputParameters()
        With My.Settings
            Select Case ComboBoxSourceOfData.SelectedIndex

                Case rEnums.TypeWebRequest.WebYahooServerFree15mDelayedQuotes

                    StrCkeckedOutputFields(DataGridViewFields, .CheckedYahoo15M, .CheckedYahoo15MVertical)

                Case rEnums.TypeWebRequest.WebYahooServerSummaryQuotes

                    StrCkeckedOutputFields(DataGridViewFields, .CheckedYahooSummaryQuotes, .CheckedYahooSummaryQuotesVertical)

                Case rEnums.TypeWebRequest.WebYahooServerOrderBookQuotes

                    StrCkeckedOutputFields(DataGridViewFields, .CheckedYahooOrderBookQuotes, .CheckedYahooOrderBookQuotesVertical)

                Case rEnums.TypeWebRequest.WebMSNMoney

                    StrCkeckedOutputFields(DataGridViewFields, .CheckedMSNMoney, .CheckedMSNMoneyVertical)

            End Select
        End With
    End Sub


    ''' <summary>
    ''' Процедура сохранения настроек приложения по дефолту
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RestoreDefaultSettings()
        ' Reset runs before the reload so that LoadAppSettings reads the defaults. A CheckedField
        ' set by the caller still takes precedence over them for the ticker grid and field lists.
        If MsgBox("Do you want to restore all values used in RTQuotesXL, which are set to default?", vbYesNo, "RTQuotesXL") = vbYes Then

            'Сбрасываем установки
            My.Settings.Reset()
            LoadFieldsOneStartRTQuotesXL()
            LoadAppSettings()
        End If

    End Sub

    ''' <summary>
    ''' Процедура закрытия события окна
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub DownloaderXLForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Save Application Seting
        SaveAppSettings()

    End Sub

    ''' <summary>
    ''' Процедура заполнения формы настройками приложения
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub DownloaderXLForm_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown

        ' Settings are applied each time the form is shown, after InitializeComponent has created
        ' every control they touch.
        LoadAppSettings()

    End Sub

    ''' <summary>
    ''' Each of the four grid buttons runs its helper on DataGridViewTickers, then refreshes the
    ''' button states, the count label and Start.
    ''' </summary>
    Private Sub ButtonUpGorizontal_Click(sender As Object, e As EventArgs) Handles ButtonUp.Click
        DataGridViewUp(DataGridViewTickers)
        EnableGroupButtonGorizontal()
    End Sub

    Private Sub ButtonDownGorizontal_Click(sender As Object, e As EventArgs) Handles ButtonDown.Click
        DataGridViewDown(DataGridViewTickers)
        EnableGroupButtonGorizontal()
    End Sub

    Private Sub ButtonDelGorizontal_Click(sender As Object, e As EventArgs) Handles ButtonDelete.Click
        DataGridViewDel(DataGridViewTickers)
        EnableGroupButtonGorizontal()
    End Sub

    Private Sub ButtonDelAllGorizontal_Click(sender As Object, e As EventArgs) Handles ButtonDeleteAll.Click
        DataGridViewDelAll(DataGridViewTickers)
        EnableGroupButtonGorizontal()
    End Sub

    ''' <summary>
    ''' Single refresh point after any change to the ticker rows: it enables the move and delete
    ''' buttons for the current grid, updates lblCount and recomputes the Start button.
    ''' </summary>
    Private Sub EnableGroupButtonGorizontal()
        EnableGrourButtomDataGridView(DataGridViewTickers, ButtonUp, ButtonDown, ButtonDelete, ButtonDeleteAll)
        DataGridCount(DataGridViewTickers, lblCount)
        EnableButtonFinish()
    End Sub

    Private Sub EnableButtonFinish()
        ' More than one row is needed because the ticker checks and the statistics leave the
        ' grid's last row out; with a single row Start stays disabled.
        If DataGridViewTickers.Rows.Count > 1 Then
            ButtonStart.Enabled = True
        Else
            ButtonStart.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' This and the next three grid events all funnel into the same refresh.
    ''' </summary>
    Private Sub DataGridViewTickers_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridViewTickers.CellClick
        EnableGroupButtonGorizontal()
    End Sub

    Private Sub DataGridViewTickers_UserAddedRow(sender As Object, e As DataGridViewRowEventArgs) Handles DataGridViewTickers.UserAddedRow
        EnableGroupButtonGorizontal()
    End Sub

    Private Sub DataGridViewTickers_UserDeletedRow(sender As Object, e As DataGridViewRowEventArgs) Handles DataGridViewTickers.UserDeletedRow
        EnableGroupButtonGorizontal()
    End Sub

    Private Sub DataGridViewTickers_RowValidated(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridViewTickers.RowValidated
        EnableGroupButtonGorizontal()
    End Sub

    Private Sub ComboBoxSourceOfData_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxSourceOfData.SelectedIndexChanged
        
        ' Skipped while loading. After loading, a source change drops caller-supplied fields,
        ' reloads the field list and then rebuilds the ticker check columns from it.
        If FlagLoadItemCheck Then
            ' Если у пользователя имелся список выбранных полей для обновления цен, то 
            ' отменяем выбранный файл и переходим на сохраненную настройку пользователя по умолчанию
            _CheckedField = Nothing

            ' The field list must be reloaded before the ticker columns are rebuilt, because
            ' CreateColumnsDataGridViewTickers reads it.
            LoadCheckListBoxFieldsOutput()
            ' Удаляем все поля из DataGridViewTickers
            DeleteColumnsDataGridViewTicker()

            EnableAddVerticallQuotes()

            CreateColumnsDataGridViewTickers()

            ' The rebuilt columns start unset, so with vertical quotes on the helper sets the
            ' ticker checks to TurnedOn.
            If CheckBoxAddVerticalQuotes.Checked Then
                CheckedUncheckedAllToDataGridView(DataGridViewTickers, rEnums.LightStatus.TurnedOn)

            End If
        End If


    End Sub

    Private Sub EnableLimitRows()

        ' The row limit spin box follows its checkbox. Turning the limit off resets the spin box
        ' to 20 and forces Format Conditions off and disabled, so Format Conditions is only
        ' offered together with a row limit.
        Dim Status As Boolean = CheckBoxLimitNumberOfRowsTo.Checked

        NumericUpDownLimitRows.Enabled = Status
        If Not Status Then NumericUpDownLimitRows.Value = 20
        With CheckBoxFormatConditions
            If Not Status Then .Checked = False
            .Enabled = Status
        End With

    End Sub

    Private Sub TextBoxVerticalOutputSheetName_TextChanged(sender As Object, e As EventArgs) Handles TextBoxVerticalOutputSheetName.TextChanged
        ViewLabelVSymbol()
    End Sub

    Private Sub ViewLabelVSymbol()
        ' Preview of the vertical sheet name: with the text box holding "V" and LabelSymbol
        ' "(Symbol)", the label reads "V(Symbol)".
        LabelVSymbol.Text = TextBoxVerticalOutputSheetName.Text + LabelSymbol.Text
    End Sub

    Private Sub CheckBoxAddVerticalQuotes_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxAddVerticalQuotes.CheckedChanged
        ' Outside loading, toggling vertical quotes updates the dependent controls and adds or
        ' strips the ticker check columns.
        If FlagLoadItemCheck Then
            EnableAddVerticallQuotes()
            CreateColumnsDataGridViewTickers()
        End If
    End Sub

    Private Sub EnableAddVerticallQuotes()
        ' With vertical quotes off, the row limit spin box and Format Conditions are disabled and
        ' Format Conditions is unchecked, while the limit checkbox keeps its own state. With them
        ' on, EnableLimitRows applies that checkbox's state.
        Dim Status As Boolean = CheckBoxAddVerticalQuotes.Checked
        CheckBoxLimitNumberOfRowsTo.Enabled = Status
        ButtonCheckedAllToDataGrid.Visible = Status

        If Not Status Then
            NumericUpDownLimitRows.Enabled = Status

            With CheckBoxFormatConditions
                .Checked = Status
                .Enabled = Status
            End With

        Else

            EnableLimitRows()

        End If

    End Sub

    Private Sub CheckBoxLimitNumberOfRowsTo_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxLimitNumberOfRowsTo.CheckedChanged
        ' During loading, EnableLimitRows is reached once through EnableAddVerticallQuotes at the
        ' end of LoadAppSettings.
        If FlagLoadItemCheck Then EnableLimitRows()
    End Sub

    Private Sub btnRestoreDefaultSettings_Click(sender As Object, e As EventArgs) Handles btnRestoreDefaultSettings.Click
        RestoreDefaultSettings()
    End Sub

    Private Function CheckBoxColumnDataGridView(NameColumn As String) As DataGridViewCheckBoxColumn
        ' Builds the same LightStatus three-state column as CreateCheckBoxColumn, but without
        ' header text or a name.
        Return New DataGridViewCheckBoxColumn() With {.TrueValue = rEnums.LightStatus.TurnedOn, .FalseValue = rEnums.LightStatus.TurnedOff, .IndeterminateValue = rEnums.LightStatus.TurnedOff, .ThreeState = True, .ValueType = GetType(rEnums.LightStatus)}
    End Function

    Private Function CreateCheckBoxColumn(NameColumn As String) As DataGridViewCheckBoxColumn
        ' Cells of these columns hold LightStatus values: checked maps to TurnedOn, and unchecked
        ' and indeterminate both map to TurnedOff. The rest of the form therefore compares cell
        ' values with LightStatus members. Name equals HeaderText, so Columns.Remove by name in
        ' DeleteNameColumnHeader can find the column.
        Return New DataGridViewCheckBoxColumn() With {.HeaderText = NameColumn, .TrueValue = rEnums.LightStatus.TurnedOn, .FalseValue = rEnums.LightStatus.TurnedOff, .IndeterminateValue = rEnums.LightStatus.TurnedOff, .ThreeState = True, .ValueType = GetType(rEnums.LightStatus), .Name = NameColumn}
    End Function

    Private Sub CreateColumnsDataGridViewTickers()


        ' The ticker text column is requested first, and AddNameColumnHeader skips it when it
        ' already exists, so repeated rebuilds never add a second one.
        AddNameColumnHeader(textTicker, rEnums.TypeFieldDG.TextB)

        ' With vertical quotes off, every column but the ticker one is stripped. With them on, one
        ' check column is added per field ticked for vertical tapes, skipping those already
        ' present; columns are only added here, so callers delete first when ticks may have been
        ' removed.
        If Not CheckBoxAddVerticalQuotes.Checked Then
            DeleteColumnsDataGridViewTicker()

        Else
            AddColumnsDataGridViewTicker()
        End If

    End Sub

    Private Sub DeleteColumnsDataGridViewTicker()

        Try


            With DataGridViewTickers
                ' Delete all columns
                If .Columns.Count > -1 Then
                    ' Walking from the last index down keeps RemoveAt from shifting columns not
                    ' yet visited. The ticker column is kept by a case-insensitive header match,
                    ' and any failure is ignored.
                    For CountR = .Columns.Count() - 1 To 0 Step -1
                        If StrComp(.Columns(CountR).HeaderText.ToString(), textTicker, CompareMethod.Text) <> 0 Then .Columns.RemoveAt(CountR)
                    Next
                End If

            End With

        Catch ex As Exception

        End Try
    End Sub

    Private Sub AddColumnsDataGridViewTicker()
        Dim NameColumn As String = Nothing

        With DataGridViewFields
            ' For each Fields row, column 0 gives the header name and column 2 says whether it is
            ' a vertical tape; the row named textTicker is never turned into a check column.
            For Count = 0 To .RowCount - 1
                NameColumn = .Item(IndexColumnTicker, Count).Value.ToString()
                If StrComp(NameColumn, textTicker, CompareMethod.Text) <> 0 _
                    AndAlso CheckBoxAddVerticalQuotes.Checked _
                    AndAlso .Item(IndexColumnVerticalTapes, Count).Value = rEnums.LightStatus.TurnedOn Then

                    AddNameColumnHeader(NameColumn, rEnums.TypeFieldDG.CheckedB)
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' Добавление столбца в DataGridViewTickers
    ''' </summary>
    ''' <param name="NameColumnHeader">Имя новой пременной в наборе</param>
    ''' <remarks></remarks>
    Private Sub AddNameColumnHeader(ByRef NameColumnHeader As String, ByRef TypeAddField As rEnums.TypeFieldDG, Optional ByVal IndexPosition As Integer = -1)

        ' Nothing happens for an empty name or for a header already in the grid; the code treats a
        ' -1 result from CheckDublicatNameColumnHeader as absent. A text column gets the same name
        ' and header. A check column is inserted at IndexPosition when that is 0 or more,
        ' otherwise appended, and in both cases sized by ReturnColumnWidth.
        If Not String.IsNullOrEmpty(NameColumnHeader) AndAlso CheckDublicatNameColumnHeader(DataGridViewTickers, NameColumnHeader) = -1 Then

            With DataGridViewTickers
                Select Case TypeAddField
                    Case rEnums.TypeFieldDG.TextB

                        ' Добавим текстовую колонку
                        .Columns.Add(NameColumnHeader, NameColumnHeader)

                    Case rEnums.TypeFieldDG.CheckedB

                        ' Добавим поле с чекбоксами в таблицу DataGridView
                        If IndexPosition > -1 Then

                            .Columns.Insert(IndexPosition, CreateCheckBoxColumn(NameColumnHeader))
                            .Columns(IndexPosition).Width = ReturnColumnWidth(NameColumnHeader)

                        Else
                            .Columns.Add(CreateCheckBoxColumn(NameColumnHeader))
                            .Columns(.Columns.Count - 1).Width = ReturnColumnWidth(NameColumnHeader)

                        End If


                End Select

            End With

        End If

    End Sub

    Private Function ReturnColumnWidth(ByRef NameColumnHeader As String) As Double

        Dim Width As Double
        ' Select Case takes the first Case that matches, so a header listed more than once gets
        ' its first width: "Div yield" gets 40, "Market Cap" 52, "Exchange" 55, and "52 week
        ' Range" and "Previous Close" 60. Any header not listed gets 80.
        Select Case NameColumnHeader
            Case "Bid", "Ask", "Low", "Eps", "EPS", "PE", "P/E", "Nav"
                Width = 30
            Case "Last", "Last Trade", "Trade Time", "Div yield", "High", "Open", "Yield", "Strike"
                Width = 40
            Case "Day's Range", "52wk Range"
                Width = 45
            Case "Bid size", "Ask size", "Change", "Div yield", "Open Interest", "Contract Range", "Market Cap", "Volume"
                Width = 52
            Case "Change%", "Div yield", "Market Cap", "Exchange", textSystemTime
                Width = 55
            Case "Change %", "52 week Range", "Previous Close", "1y Target Price", "Shares Out"
                Width = 60
            Case "Exchange", "52 week Range", "Market Cap", "Previous Close"
                Width = 65
            Case "Full Name", "Full name"
                Width = 40
            Case "Prev Close", "Avg Volume", "Expire Date", "Index Value", "Net Assets"
                Width = 50
            Case "Net Asset Value", "1 yr Target Price"
                Width = 70
            Case Else
                Width = 80
        End Select

        Return Width

    End Function

    ''' <summary>
    ''' Удаление столбца в DataGridViewTickers 
    ''' </summary>
    ''' <param name="NameColumnHeader">Имя удаляемой пременной столбца</param>
    ''' <remarks></remarks>
    Private Sub DeleteNameColumnHeader(ByRef NameColumnHeader As String)

        ' Removes a ticker grid column by name, but only when the header check reports that it
        ' exists.
        If Not String.IsNullOrEmpty(NameColumnHeader) AndAlso CheckDublicatNameColumnHeader(DataGridViewTickers, NameColumnHeader) > -1 Then

            ' Удаляем поле из DataGridView
            DataGridViewTickers.Columns.Remove(NameColumnHeader)

        End If

    End Sub

    Private Sub DataGridViewTickers_ColumnHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridViewTickers.ColumnHeaderMouseClick
        ' Only real header clicks (row -1) on columns after the ticker column apply the shared
        ' FlColumn state, which then flips for the next click in either grid.
        If e.RowIndex = -1 And e.ColumnIndex > 0 Then

            CheckColumns(e.ColumnIndex, FlColumn)

            If FlColumn = rEnums.LightStatus.TurnedOn Then
                FlColumn = rEnums.LightStatus.TurnedOff
            Else
                FlColumn = rEnums.LightStatus.TurnedOn
            End If

        End If
    End Sub

    Private Sub CheckColumns(ByRef indexColumn As Integer, mStatus As rEnums.LightStatus)
        Dim RowCount As Integer
        With DataGridViewTickers

            RowCount = .RowCount
            ' With columns selected, every selected column is set instead of the clicked one. Rows
            ' run only to RowCount - 2, so the grid's last row is left unset; for example, 4 rows
            ' set rows 0 to 2.
            If .SelectedColumns.Count > 0 Then

                ' Читаем таблицу
                For Count = 0 To RowCount - 1 - 1
                    For Each col As DataGridViewColumn In .SelectedColumns
                        .Item(col.Index, Count).Value = mStatus
                    Next
                Next
            Else

                For Count = 0 To RowCount - 1 - 1
                    .Item(indexColumn, Count).Value = mStatus
                Next

            End If
        End With
    End Sub

    Private Sub DataGridViewTickers_RowHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridViewTickers.RowHeaderMouseClick
        ' A row header click sets that row's check cells to FlRow and then flips it for the next
        ' click.
        If e.RowIndex > -1 And e.ColumnIndex = -1 Then
            If e.RowIndex <> DataGridViewTickers.RowCount Then
                CheckRows(e.RowIndex, FlRow)

                If FlRow = rEnums.LightStatus.TurnedOn Then
                    FlRow = rEnums.LightStatus.TurnedOff
                Else
                    FlRow = rEnums.LightStatus.TurnedOn
                End If

            End If
        End If
    End Sub


    Private Sub CheckRows(ByRef indexRow As Integer, mStatus As rEnums.LightStatus)
        Dim ColumnCount As Integer
        With DataGridViewTickers

            ColumnCount = .ColumnCount
            ' Columns start at 1 so the ticker text in column 0 is never overwritten; when rows
            ' are selected, they are set instead of the clicked row.
            If .SelectedRows.Count > 0 Then
                For Count = 1 To ColumnCount - 1
                    For Each row As DataGridViewRow In .SelectedRows
                        .Item(Count, row.Index).Value = mStatus
                    Next
                Next
            Else

                For Count = 1 To ColumnCount - 1
                    .Item(Count, indexRow).Value = mStatus
                Next

            End If
        End With
    End Sub

    ''' <summary>
    ''' Загрузка информации из файла в datagridview
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ButtonImport_Click(sender As Object, e As EventArgs) Handles ButtonImport.Click
        Dim Count As Integer
        Try
            ' A count of 0 shows no message. A read failure inside ImportFileToDataGrid is
            ' shown there and also returns 0.
            If OpenFileDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Count = ImportFileToDataGrid(OpenFileDialog.FileName)
                If Count > 0 Then
                    MsgBox(Replace(textImportListTickers, "'TEXTREPLICATE'", Count.ToString()), MsgBoxStyle.Information, "RTQuotesXL")
                    EnableGroupButtonGorizontal()
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "RTQuotesXL")
        End Try
    End Sub

    Private Function ImportFileToDataGrid(ByRef FullFileName As String) As Integer
        ' Reads the whole file, splits it on CRLF and adds one row per non-empty line, with the
        ' line as the first cell. For example, "AAPL", CRLF, "MSFT", CRLF splits into three parts,
        ' the last empty, so two rows are added and 2 is returned. Lines are neither trimmed nor
        ' checked for duplicates here; CheckDublicateTickers does that at Start.
        ImportFileToDataGrid = 0
        Dim DataString As String
        Dim Array As Object
        Dim Index As Integer
        Dim Item As String
        Dim Count As Integer = 0

        Try
            Using fs As New IO.FileStream(FullFileName, IO.FileMode.Open, IO.FileAccess.Read)
                Using sr As New IO.StreamReader(fs)
                    DataString = sr.ReadToEnd()
                    sr.Close()
                    fs.Close()
                End Using
            End Using
            Array = Split(DataString, vbCrLf)

            For Index = LBound(Array) To UBound(Array)
                Item = CStr(Array(Index))
                If Len(Item) > 0 Then
                    DataGridViewTickers.Rows.Add(Item)
                    Count += 1
                End If
            Next

            ' Count is returned only when the whole file was read. After an exception, which is
            ' shown, the function returns 0, even though rows added before the failure stay in the
            ' grid.
            ImportFileToDataGrid = Count

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "RTQuotesXL")
        End Try
    End Function

    Private Sub ButtonExport_Click(sender As Object, e As EventArgs) Handles ButtonExport.Click
        Try
            If SaveFileDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                If ExportFileFromDataGrid(SaveFileDialog.FileName) Then
                    MsgBox(Replace(textExportListTickers, "'TEXTREPLICATE'", SaveFileDialog.FileName), MsgBoxStyle.Information, "RTQuotesXL")
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "RTQuotesXL")
        End Try
    End Sub

    Private Function ExportFileFromDataGrid(ByRef FullFileName As String) As Boolean
        ' Writes each non-empty first-column value followed by CRLF, the format
        ' ImportFileToDataGrid splits on. FileMode.Create replaces an existing file, and with no
        ' tickers an empty file is written. An error is shown here and leaves the result False, so
        ' ButtonExport_Click then shows no success message.
        ExportFileFromDataGrid = False

        Dim DataString As String = Nothing
        Dim ItemString As String = Nothing
        Dim Index As Integer
        Dim NumberOfRecords As Integer


        Try

            With DataGridViewTickers
                NumberOfRecords = .Rows.Count
                ' Прочитаем все записи
                For Index = 1 To NumberOfRecords
                    ItemString = CStr(.Item(0, Index - 1).Value)
                    If Not String.IsNullOrEmpty(ItemString) Then DataString += ItemString & vbCrLf
                Next

            End With

            Using fs As New IO.FileStream(FullFileName, IO.FileMode.Create, IO.FileAccess.Write)
                Using sr As New IO.StreamWriter(fs)
                    sr.Write(DataString)
                    sr.Close()
                    fs.Close()
                End Using
            End Using
            ExportFileFromDataGrid = True

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "RTQuotesXL")
        End Try

    End Function


    Private Function CheckTextBox(ByRef FieldTextBox As TextBox, ByRef FielfLabel As Label) As Boolean
        ' An empty text box switches TabDownloader to index 2, flags the box through ErrorProvider
        ' with the label text put into the message, and returns False. A filled box clears its
        ' error and returns True.
        CheckTextBox = False

        If String.IsNullOrEmpty(FieldTextBox.Text) Then
            TabDownloader.SelectedIndex = 2
            ErrorProvider.SetError(FieldTextBox, Replace(TextErrorField, "TEXTREPLICATE", FielfLabel.Text))
        Else
            ErrorProvider.SetError(FieldTextBox, String.Empty)
            CheckTextBox = True
        End If

    End Function

    Private Function CheckFirstSymbolSheetName(ByRef FieldTextBox As TextBox, ByRef FielfLabel As Label) As Boolean
        ' Fails when the first character is a digit; otherwise it scans every character for one
        ' from NameSymbols. For example, "1Quotes" fails on the first test, "Quo:tes" fails during
        ' the scan, and "Quotes" passes. ButtonStart_Click runs CheckTextBox first, so an empty
        ' name never reaches this check there.
        CheckFirstSymbolSheetName = False
        Dim PositionX As Integer
        Dim FirstSymbols As String = "1234567890"
        Dim NameSymbols As String = "*\|{};:.,<>?/!@#%^&*+-='""" ' Нельзя вводить в название

        Dim CheckSymbol As String = Mid(FieldTextBox.Text, 1, 1)

        Dim FlagChracterSymbol As Boolean = False
        If InStr(FirstSymbols, CheckSymbol, CompareMethod.Text) > 0 Then
            FlagChracterSymbol = True
        Else
            For PositionX = 1 To Len(FieldTextBox.Text)
                CheckSymbol = Mid(FieldTextBox.Text, PositionX, 1)
                If InStr(NameSymbols, CheckSymbol, CompareMethod.Text) > 0 Then
                    FlagChracterSymbol = True
                    Exit For
                End If
            Next
        End If

        If FlagChracterSymbol = True Then
            TabDownloader.SelectedIndex = 2
            ErrorProvider.SetError(FieldTextBox, Replace(TextErrorSymbolInName, "TEXTREPLICATE", FielfLabel.Text))
        Else
            ErrorProvider.SetError(FieldTextBox, String.Empty)
            CheckFirstSymbolSheetName = True
        End If

    End Function

    ''' <summary>
    ''' Проверяем на пустоту или на пробелы или нули в имени поля Symbol
    ''' </summary>
    ''' <param name="myDataGridView"></param>
    ''' <returns>True если прошли проверку</returns>
    ''' <remarks></remarks>
    Private Function CheckTickerIsNullOrEmpty(ByRef myDataGridView As DataGridView) As Boolean
        Try
            'Проверяем на пустоту поля Symbol
            Dim arDG As New ArrayList
            Dim NumberOfRecords As Integer
            Dim ItemSymbol As String = Nothing

            ' Checks rows 0 to Rows.Count - 2. The first blank or all-space ticker switches to tab
            ' index 0, shows the error and returns False. An exception also returns False, but
            ' without a message.
            CheckTickerIsNullOrEmpty = False
            With myDataGridView
                NumberOfRecords = .Rows.Count() - 1
                ' Читаем таблицу
                For Count = 1 To NumberOfRecords
                    ItemSymbol = CStr(.Item(0, Count - 1).Value)

                    If String.IsNullOrEmpty(ItemSymbol) Or Len(Trim(ItemSymbol)) = 0 Then
                        TabDownloader.SelectedIndex = 0
                        MsgBox(TextErrorTickerIsEmpty, vbCritical, "RTQuotesXL")
                        Exit Function
                    End If

                Next
            End With

            CheckTickerIsNullOrEmpty = True
        Catch ex As Exception
            CheckTickerIsNullOrEmpty = False
        End Try
    End Function

    ''' <summary>
    ''' Общее количество строк содержит таблица, отфильтрованных по переменным Symbol. Также возвращаем количество переменных, установленных галочек на отображение вертикальной таблицы
    ''' </summary>
    ''' <param name="myDataGridView"></param>
    ''' <param name="CountTickers"></param>
    ''' <param name="CountVerticalSheet"></param>
    ''' <returns>True если прошли проверку</returns>
    ''' <remarks></remarks>
    Private Function FieldStatistick(ByRef myDataGridView As DataGridView, ByRef CountTickers As Integer, ByRef CountVerticalSheet As Integer) As Boolean
        Try
            'Проверяем на пустоту поля Symbol
            Dim NumberOfRecords As Integer
            Dim ItemSymbol As String = Nothing

            ' Counts the non-blank tickers among rows 0 to Rows.Count - 2, and among those the
            ' rows with at least one TurnedOn cell from column 1 on; Exit For keeps a row from
            ' counting twice. For example, AAPL with two boxes on, MSFT with none and IBM with one
            ' give CountTickers 3 and CountVerticalSheet 2.
            CountTickers = 0
            CountVerticalSheet = 0
            FieldStatistick = False
            With myDataGridView
                NumberOfRecords = .Rows.Count() - 1
                ' Читаем таблицу
                For Count = 1 To NumberOfRecords
                    ItemSymbol = CStr(.Item(0, Count - 1).Value)

                    If Not (String.IsNullOrEmpty(ItemSymbol) Or Len(Trim(ItemSymbol)) = 0) Then

                        CountTickers += 1
                        For Column = 1 To .ColumnCount - 1

                            If .Item(Column, Count - 1).Value = rEnums.LightStatus.TurnedOn Then
                                CountVerticalSheet += 1
                                Exit For
                            End If
                        Next

                    End If
                Next
            End With

            FieldStatistick = True
        Catch ex As Exception
            FieldStatistick = False
        End Try

    End Function

    ''' <summary>
    ''' Проверяем список на повторяющиеся тикеры
    ''' </summary>
    ''' <param name="myDataGridView"></param>
    ''' <returns>True если прошли проверку</returns>
    ''' <remarks></remarks>
    Private Function CheckDublicateTickers(ByRef myDataGridView As DataGridView) As Boolean
        Dim NumberOfRecords As Integer
        Dim ItemSymbol As String = Nothing
        Dim ListUpSymbol As String = Nothing
        Dim ArrayRowsIndex As New List(Of Integer)
        Dim Count As Integer
        CheckDublicateTickers = False

        ' Hashtable keys must be unique, so Add raises an error on a repeated ticker and On Error
        ' sends control to Err. UCase$ makes the match case-insensitive, blank tickers are
        ' skipped, the first occurrence stays and later ones are collected.
        Dim dic As New Collections.Hashtable
        On Error GoTo Err
        ArrayRowsIndex.Clear()

        With myDataGridView
            NumberOfRecords = .Rows.Count() - 1
            ' Читаем таблицу
            For Count = 1 To NumberOfRecords
                ItemSymbol = UCase$(.Item(0, Count - 1).Value)

                If String.IsNullOrEmpty(ItemSymbol) Or Len(Trim(ItemSymbol)) = 0 Then Continue For
                
                dic.Add(ItemSymbol, Count)

            Next
        End With

        ' All duplicates are listed in one message. Yes passes the collected row indexes to
        ' DataGridDelDublicateRecord and lets Start go on; No or Cancel return False and keep the
        ' form open.
        If ArrayRowsIndex.Count > 0 Then
            Dim LText As String = Replace(textDublicateTickersInList, "'TEXTREPLICATE'", ListUpSymbol)
            Dim Answer As MsgBoxResult = MsgBox(LText, vbYesNoCancel + vbCritical, "RTQuotesXL")

            If Answer = MsgBoxResult.Yes Then
                DataGridDelDublicateRecord(myDataGridView, ArrayRowsIndex)
                CheckDublicateTickers = True
            Else
                CheckDublicateTickers = False
            End If
        Else
            CheckDublicateTickers = True
        End If
        Exit Function

' This runs once for each failed dic.Add. Count - 1 turns the one-based loop counter into the
' zero-based row index, and Resume Next carries on with the next row. Example: rows "aapl",
' "MSFT", "AAPL" give ArrayRowsIndex {2} and ListUpSymbol "AAPL, ".
Err:
        Err.Clear()
        ArrayRowsIndex.Add(Count - 1)
        ListUpSymbol = ListUpSymbol & ItemSymbol & ", "
        Resume Next

    End Function

    Private Sub ButtonStart_Click(sender As Object, e As EventArgs) Handles ButtonStart.Click
        Dim CountTickers As Integer
        Dim CountVerticalSheet As Integer

        ' The checks run in this fixed order and stop at the first failure, each one showing its
        ' own error: the output, vertical and log sheet names (first non-empty, then allowed
        ' characters), then blank tickers, then duplicate tickers.
        If CheckTextBox(TextBoxOutputSheetName, LabelOutputSheetName) Then
            If CheckFirstSymbolSheetName(TextBoxOutputSheetName, LabelOutputSheetName) Then
                If CheckTextBox(TextBoxVerticalOutputSheetName, LabelVerticalOutputSheetName) Then
                    If CheckFirstSymbolSheetName(TextBoxVerticalOutputSheetName, LabelVerticalOutputSheetName) Then
                        If CheckTextBox(TextBoxLogSheetName, LabelLogSheetName) Then
                            If CheckFirstSymbolSheetName(TextBoxLogSheetName, LabelLogSheetName) Then
                                ' Проверяем на пустоту
                                If CheckTickerIsNullOrEmpty(DataGridViewTickers) Then

                                    If CheckDublicateTickers(DataGridViewTickers) Then

                                        Dim Text As String = textStatistick

                                        If FieldStatistick(DataGridViewTickers, CountTickers, CountVerticalSheet) Then

                                            ' Fills the three placeholders of the confirmation
                                            ' text with the ticker count, the number of rows with
                                            ' vertical tapes and the update interval.
                                            Text = Replace(Text, "'TEXTREPLICATE1'", CountTickers)
                                            Text = Replace(Text, "'TEXTREPLICATE2'", CountVerticalSheet)
                                            Text = Replace(Text, "'TEXTREPLICATE3'", NumericUpDownUpdate.Value)

                                            Select Case ComboBoxSourceOfData.SelectedIndex

                                                Case rEnums.TypeWebRequest.WebYahooServerFree15mDelayedQuotes
                                                    ' Many vertical rows at a short interval ask for
                                                    ' confirmation, and No keeps the form open. For
                                                    ' example, 35 rows at 20 seconds meets the second
                                                    ' test (over 30, under 25) and asks, 35 rows at 30
                                                    ' seconds does not, and more than 50 always asks.
                                                    ' AndAlso shows the message only when a test holds.
                                                    If ((CountVerticalSheet > 40 And NumericUpDownUpdate.Value < 45) _
                                                        Or (CountVerticalSheet > 30 And NumericUpDownUpdate.Value < 25) _
                                                        Or (CountVerticalSheet > 20 And NumericUpDownUpdate.Value < 5) _
                                                        Or CountVerticalSheet > 50) _
                                                        AndAlso MsgBox(Text, vbYesNo + vbInformation, "RTQuotesXL") = vbNo Then
                                                        Exit Sub
                                                    End If
                                                Case rEnums.TypeWebRequest.WebYahooServerOrderBookQuotes, rEnums.TypeWebRequest.WebYahooServerSummaryQuotes
                                                    ' The order book and summary sources use longer
                                                    ' interval limits of 55, 35 and 15 seconds. For
                                                    ' example, 25 vertical rows at 10 seconds asks and
                                                    ' 25 at 20 seconds does not; any other source shows
                                                    ' no warning.
                                                    If (CountVerticalSheet > 40 And NumericUpDownUpdate.Value < 55) Or (CountVerticalSheet > 30 And NumericUpDownUpdate.Value < 35) Or (CountVerticalSheet > 20 And NumericUpDownUpdate.Value < 15) Or CountVerticalSheet > 50 Then
                                                        If MsgBox(Text, vbYesNo + vbInformation, "RTQuotesXL") = vbNo Then Exit Sub
                                                    End If
                                            End Select

                                        End If

                                        ' Also reached when FieldStatistick fails, and then
                                        ' without a warning. Closing raises FormClosing, which
                                        ' saves the settings before the caller reads
                                        ' StartRealTime.
                                        StartRealTimeValue = True
                                        Me.Close()
                                    End If

                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If


    End Sub


    Private Sub ButtonOn_Click(sender As Object, e As EventArgs) Handles ButtonOn.Click
        ' The picked color is stored as BackColorOn by SaveAppSettings when the form closes;
        ' cancelling the dialog keeps the old color.
        CD1.Color = ButtonOn.BackColor
        CD1.FullOpen = False ' True = Shows the full custom color area.
        ' The custom color area is a simple user interface that the user can
        ' use to create additional colors.
        If CD1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ButtonOn.BackColor = CD1.Color
        End If
    End Sub

    Private Sub ButtonOff_Click(sender As Object, e As EventArgs) Handles ButtonOff.Click
        ' Same as ButtonOn_Click, but for the off color, stored as BackColorOff.
        CD1.Color = ButtonOff.BackColor
        CD1.FullOpen = False ' True = Shows the full custom color area.
        ' The custom color area is a simple user interface that the user can
        ' use to create additional colors.
        If CD1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ButtonOff.BackColor = CD1.Color
        End If
    End Sub

    Private Sub CheckBoxTableStyle_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxTableStyle.CheckedChanged
        ' During loading, EnableTableStyle runs once at the end of LoadAppSettings instead.
        If FlagLoadItemCheck Then EnableTableStyle()
    End Sub

    Private Sub EnableTableStyle()
        ' The style list, its label and both color buttons can be used only while Table Style is
        ' ticked.
        Dim Status As Boolean = CheckBoxTableStyle.Checked

        If Not Status Then
            ' With table style turned off, the style index is fixed at None and the style controls
            ' are disabled.
            ComboBoxTableStyle.SelectedIndex = IndexTableStil.IndexTableStillNone
        End If
        ComboBoxTableStyle.Enabled = Status
        LabelQuotesIndicatorColor.Enabled = Status
        ButtonOn.Enabled = Status
        ButtonOff.Enabled = Status

    End Sub


    Protected Overridable Sub ml_UpdateControls()
        ' Runs on each MlRuntime.LanguageChanged and sets every listed text from
        ' MLString.ml_string, passing the shown English text as the second argument. The three
        ' sheet name boxes are assigned too, so names the user typed are replaced.
        Me.btnRestoreDefaultSettings.Text = MLString.ml_string(45, "Restore default settings")
        Me.btnSymbolLookup.Text = MLString.ml_string(113, "Symbol lookup")
        Me.ButtonCheckedAllToDataGrid.Text = MLString.ml_string(80, "Check All")
        Me.ButtonDeleteAll.Text = MLString.ml_string(111, "All")
        Me.ButtonExport.Text = MLString.ml_string(112, "Export")
        Me.ButtonImport.Text = MLString.ml_string(3, "Import")
        Me.ButtonOff.Text = MLString.ml_string(32, "Off")
        Me.ButtonOn.Text = MLString.ml_string(33, "On")
        Me.ButtonStart.Text = MLString.ml_string(48, "Start")
        Me.CheckBoxAddVerticalQuotes.Text = MLString.ml_string(7, "Add vertical quotes table")
        Me.CheckBoxFormatConditions.Text = MLString.ml_string(110, "Format Conditions")
        Me.CheckBoxLimitNumberOfRowsTo.Text = MLString.ml_string(6, "Limit number of rows to")
        Me.CheckBoxTableStyle.Text = MLString.ml_string(41, "Table Style")
        Me.Column1.HeaderText = MLString.ml_string(115, "Output fields")
        ' Only the designer's three Yahoo items are renamed; the list that CreateListSourseOfDate
        ' fills holds the Alpha Vantage item alone and keeps its name.
        If Me.ComboBoxSourceOfData.Items.Count > 2 Then
            Me.ComboBoxSourceOfData.Items(0) = MLString.ml_string(14, "Yahoo! Finance (Free 15-m.delayed quotes)")
            Me.ComboBoxSourceOfData.Items(1) = MLString.ml_string(15, "Yahoo! Finance (Summary quotes)")
            Me.ComboBoxSourceOfData.Items(2) = MLString.ml_string(16, "Yahoo! Finance (Order Book quotes)")
        End If
        Me.GroupBoxLogFile.Text = MLString.ml_string(26, "Log file")
        Me.Label1.Text = MLString.ml_string(36, "=>")
        Me.Label2.Text = MLString.ml_string(5, "Simbols loatding")
        ' The comment label shows this generic text until LoadCheckListBoxFieldsOutput sets the
        ' comment for the chosen source again.
        Me.LabelCommentDataSource.Text = MLString.ml_string(114, "Коментарий к полю data source в зависимости от выбранного источника")
        Me.LabelLogSheetName.Text = MLString.ml_string(31, "Sheet name:")
        Me.LabelOutputSheetName.Text = MLString.ml_string(44, "Output sheet name:")
        Me.LabelQuotesIndicatorColor.Text = MLString.ml_string(34, "Quotes indicator color:")
        Me.LabelSourceOfData.Text = MLString.ml_string(17, "Source of data:")
        Me.LabelSymbol.Text = MLString.ml_string(37, "(Symbol)")
        Me.LabelUpdateSeconds.Text = MLString.ml_string(12, "Update (seconds)")
        Me.LabelVerticalOutputSheetName.Text = MLString.ml_string(40, "Vertical sheet name:")
        Me.LabelVSymbol.Text = MLString.ml_string(35, "V(Symbol)")
        Me.lblCount.Text = MLString.ml_string(8, "Count: ")
        Me.lblDecimalPlaces.Text = MLString.ml_string(47, "Data's Decimal places:")
        Me.lblLanguage.Text = MLString.ml_string(46, "Language:")
        Me.RadioButtonFull.Text = MLString.ml_string(27, "Full")
        Me.RadioButtonShort.Text = MLString.ml_string(28, "Short")
        Me.SaveFileDialog.Filter = MLString.ml_string(116, "Text files|*.txt")
        Me.TabPage1.Text = MLString.ml_string(2, "Download")
        Me.TabPage2.Text = MLString.ml_string(10, "Parameter")
        Me.TabPage4.Text = MLString.ml_string(25, "Settings")
        Me.TextBoxLogSheetName.Lines(0) = MLString.ml_string(30, "Log")
        Me.TextBoxLogSheetName.Text = MLString.ml_string(29, "Log")
        Me.TextBoxOutputSheetName.Lines(0) = MLString.ml_string(43, "Quotes")
        Me.TextBoxOutputSheetName.Text = MLString.ml_string(42, "Quotes")
        Me.TextBoxVerticalOutputSheetName.Lines(0) = MLString.ml_string(39, "V")
        ' Setting this text raises TextChanged, which rebuilds LabelVSymbol from the new text and
        ' the LabelSymbol text set above. That replaces the value given to LabelVSymbol earlier in
        ' this method.
        Me.TextBoxVerticalOutputSheetName.Text = MLString.ml_string(38, "V")

    End Sub

    Private Sub RTQuotesXLForm_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        ' LanguageChanged is raised on the type, not on an instance, so without removing the
        ' handler the event would keep this form reachable and call ml_UpdateControls after
        ' disposal.
        RemoveHandler MlRuntime.MlRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub

    Private Sub DataGridViewFields_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridViewFields.CellEndEdit

        With DataGridViewFields

            ' Keeps each field row consistent, so that Vertical tapes on implies Common sheet on.
            ' Clearing Common sheet clears Vertical tapes, and ticking Vertical tapes on a row
            ' without Common sheet also ticks Common sheet.
            Select Case e.ColumnIndex

                Case IndexColumnCommonSheet

                    If .Item(IndexColumnCommonSheet, e.RowIndex).Value = rEnums.LightStatus.TurnedOff Then
                        .Item(IndexColumnVerticalTapes, e.RowIndex).Value = rEnums.LightStatus.TurnedOff
                    End If

                Case IndexColumnVerticalTapes

                    If .Item(IndexColumnVerticalTapes, e.RowIndex).Value = rEnums.LightStatus.TurnedOn AndAlso .Item(IndexColumnCommonSheet, e.RowIndex).Value = rEnums.LightStatus.TurnedOff Then
                        .Item(IndexColumnCommonSheet, e.RowIndex).Value = rEnums.LightStatus.TurnedOn
                    End If
            End Select

        End With
    End Sub

    Private Sub DataGridViewFields_ColumnHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridViewFields.ColumnHeaderMouseClick
        ' Applies the same rule to whole columns: a click that turns Vertical tapes on also turns
        ' Common sheet on, and one that turns Common sheet off also clears Vertical tapes.
        ' FlColumn then flips and is shared with the ticker grid.
        If e.RowIndex = -1 And e.ColumnIndex > 0 Then

            CheckColumnsDataGridViewFields(e.ColumnIndex, FlColumn)
            If e.ColumnIndex = IndexColumnVerticalTapes Then
                If FlColumn = rEnums.LightStatus.TurnedOn Then
                    CheckColumnsDataGridViewFields(IndexColumnCommonSheet, FlColumn)
                End If
            ElseIf e.ColumnIndex = IndexColumnCommonSheet Then
                If FlColumn = rEnums.LightStatus.TurnedOff Then
                    CheckColumnsDataGridViewFields(IndexColumnVerticalTapes, FlColumn)
                End If

            End If

            If FlColumn = rEnums.LightStatus.TurnedOn Then
                FlColumn = rEnums.LightStatus.TurnedOff
            Else
                FlColumn = rEnums.LightStatus.TurnedOn
            End If

        End If
    End Sub

    Private Sub DataGridViewFields_LostFocus(sender As Object, e As EventArgs) Handles DataGridViewFields.LostFocus
        ' Leaving the field list rebuilds the ticker check columns from the current Vertical tapes
        ' ticks, deleting first because CreateColumnsDataGridViewTickers only adds. It then has
        ' the helper set the ticker checks to TurnedOn.
        DeleteColumnsDataGridViewTicker()
        CreateColumnsDataGridViewTickers()
        CheckedUncheckedAllToDataGridView(DataGridViewTickers, rEnums.LightStatus.TurnedOn)
    End Sub

    Private Sub DataGridViewFields_RowHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridViewFields.RowHeaderMouseClick
        If e.RowIndex > -1 And e.ColumnIndex = -1 Then
            If e.RowIndex <> DataGridViewFields.RowCount Then
                CheckRowsDataGridViewFields(e.RowIndex, FlRow)

                If FlRow = rEnums.LightStatus.TurnedOn Then
                    FlRow = rEnums.LightStatus.TurnedOff
                Else
                    FlRow = rEnums.LightStatus.TurnedOn
                End If

            End If
        End If
    End Sub


    Private Sub CheckColumnsDataGridViewFields(ByRef indexColumn As Integer, mStatus As rEnums.LightStatus)
        Dim RowCount As Integer
        With DataGridViewFields

            RowCount = .RowCount
            ' Unlike the ticker grid, every row is set here. In the Common sheet column, rows
            ' named textTicker or textSystemTime are turned on whatever mStatus is, and row 0's
            ' Common sheet cell is forced on at the end, so a column click cannot drop those rows
            ' from the common sheet.
            If .SelectedColumns.Count > 0 Then

                ' Читаем таблицу
                For Count = 0 To RowCount - 1
                    For Each col As DataGridViewColumn In .SelectedColumns

                        If IndexColumnCommonSheet = col.Index Then
                            If .Item(IndexColumnTicker, Count).Value = textTicker Then
                                .Item(col.Index, Count).Value = rEnums.LightStatus.TurnedOn

                            ElseIf .Item(IndexColumnTicker, Count).Value = textSystemTime Then
                                .Item(col.Index, Count).Value = rEnums.LightStatus.TurnedOn
                            Else
                                .Item(col.Index, Count).Value = mStatus
                            End If
                        Else
                            .Item(col.Index, Count).Value = mStatus
                        End If
                    Next
                Next
            Else

                For Count = 0 To RowCount - 1
                    If IndexColumnCommonSheet = indexColumn Then
                        If .Item(IndexColumnTicker, Count).Value = textTicker Then
                            .Item(indexColumn, Count).Value = rEnums.LightStatus.TurnedOn

                        ElseIf .Item(IndexColumnTicker, Count).Value = textSystemTime Then
                            .Item(indexColumn, Count).Value = rEnums.LightStatus.TurnedOn
                        Else
                            .Item(indexColumn, Count).Value = mStatus
                        End If
                    Else
                        .Item(indexColumn, Count).Value = mStatus
                    End If
                Next

            End If

            .Item(IndexColumnCommonSheet, 0).Value = rEnums.LightStatus.TurnedOn
        End With
    End Sub


    Private Sub CheckRowsDataGridViewFields(ByRef indexRow As Integer, mStatus As rEnums.LightStatus)
        Dim ColumnCount As Integer
        With DataGridViewFields

            ColumnCount = .ColumnCount
            ' Row version of the same rule: column 0 is skipped, and on a ticker or system time
            ' row Common sheet stays on while the other check columns take mStatus.
            If .SelectedRows.Count > 0 Then
                For Count = 1 To ColumnCount - 1
                    For Each row As DataGridViewRow In .SelectedRows
                        If IndexColumnCommonSheet = Count Then
                            If .Item(IndexColumnTicker, row.Index).Value = textTicker Then
                                .Item(Count, row.Index).Value = rEnums.LightStatus.TurnedOn

                            ElseIf .Item(IndexColumnTicker, row.Index).Value = textSystemTime Then
                                .Item(Count, row.Index).Value = rEnums.LightStatus.TurnedOn
                            Else
                                .Item(Count, row.Index).Value = mStatus
                            End If
                        Else
                            .Item(Count, row.Index).Value = mStatus
                        End If
                    Next
                Next
            Else

                For Count = 1 To ColumnCount - 1
                    If IndexColumnCommonSheet = Count Then
                        If .Item(IndexColumnTicker, indexRow).Value = textTicker Then
                            .Item(Count, indexRow).Value = rEnums.LightStatus.TurnedOn

                        ElseIf .Item(IndexColumnTicker, indexRow).Value = textSystemTime Then
                            .Item(Count, indexRow).Value = rEnums.LightStatus.TurnedOn
                        Else
                            .Item(Count, indexRow).Value = mStatus
                        End If
                    Else
                        .Item(Count, indexRow).Value = mStatus
                    End If
                Next
            End If
        End With
    End Sub

    Private Sub ButtonCheckedAllToDataGrid_Click(sender As Object, e As EventArgs) Handles ButtonCheckedAllToDataGrid.Click
        ' The button caption doubles as the toggle state: while it reads TextCheckedListAll, a
        ' click turns the ticker checks on and switches the caption; otherwise it turns them off
        ' and switches it back.
        If ButtonCheckedAllToDataGrid.Text = TextCheckedListAll Then
            CheckedUncheckedAllToDataGridView(DataGridViewTickers, rEnums.LightStatus.TurnedOn)
            ButtonCheckedAllToDataGrid.Text = TextUnCheckedListAll
        Else
            CheckedUncheckedAllToDataGridView(DataGridViewTickers, rEnums.LightStatus.TurnedOff)
            ButtonCheckedAllToDataGrid.Text = TextCheckedListAll
        End If

    End Sub

    Private Sub btnSymbolLookup_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles btnSymbolLookup.LinkClicked
        Dim Index As Integer = ComboBoxSourceOfData.SelectedIndex

        ' Opens the lookup link for the selected source only when the index lies within
        ' ArrayLinkForWebRequest, so with no selection (-1) nothing opens.
        If LBound(ArrayLinkForWebRequest) <= Index And Index <= UBound(ArrayLinkForWebRequest) Then
            Process.Start(ArrayLinkForWebRequest(Index))
        End If
    End Sub

    Private Sub DataGridViewFields_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridViewFields.CellContentClick

    End Sub
End Class
