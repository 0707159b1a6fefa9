' The host example's window: the ribbon's visible buttons (a click raises the control's Click) and the
' Language dropdown when visible, above the active workbook's sheets as editable grids. A timer re-reads
' the sheets and the ribbon, so what the add-in writes shows up; an edited cell goes into the sheet.
Imports System.Globalization
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Ribbon

Public Class HostForm
    Inherits Form

    Private ReadOnly _excel As Excel.Application
    Private ReadOnly _ribbon As RibbonBase
    Private ReadOnly _bar As New FlowLayoutPanel() With {.Dock = DockStyle.Top, .AutoSize = True, .Padding = New Padding(4)}
    Private ReadOnly _sheets As New TabControl() With {.Dock = DockStyle.Fill}
    Private ReadOnly _timer As New Timer() With {.Interval = 1000}
    ''' <summary>Each shown ribbon control and the window control standing for it.</summary>
    Private ReadOnly _shown As New Dictionary(Of RibbonControl, Control)

    Public Sub New(excelApp As Excel.Application, ribbon As RibbonBase)
        _excel = excelApp
        _ribbon = ribbon
        Me.Text = "Excel host - RTQuotesXL"
        Me.Size = New Size(1000, 650)
        Controls.Add(_sheets)
        Controls.Add(_bar)
        For Each ribbonTab In ribbon.Tabs
            For Each group In ribbonTab.Groups
                _bar.Controls.Add(New Label() With {.Text = group.Label & ":", .AutoSize = True, .Margin = New Padding(3, 8, 3, 3)})
                For Each item In group.Items
                    AddRibbonControl(item)
                Next
            Next
        Next
        ' The sheets and ribbon are re-read only on this one-second tick, so an add-in change can
        ' appear up to a second late.
        AddHandler _timer.Tick, Sub() RefreshAll()
        RefreshAll()
        _timer.Start()
    End Sub

    ''' <summary>
    ''' Only ribbon buttons and dropdowns get a window control, and a menu's items become plain
    ''' buttons on the bar; other ribbon controls, such as check boxes or toggle buttons, are not
    ''' shown, unlike the Office ribbon.
    ''' </summary>
    Private Sub AddRibbonControl(item As RibbonControl)
        If TypeOf item Is RibbonMenu Then
            For Each inner In DirectCast(item, RibbonMenu).Items
                AddRibbonControl(inner)
            Next
        ElseIf TypeOf item Is RibbonButton Then
            Dim ribbonButton = DirectCast(item, RibbonButton)
            Dim b As New Button() With {.Text = item.Label, .AutoSize = True}
            AddHandler b.Click, Sub() ribbonButton.PerformClick()
            _shown(item) = b
            _bar.Controls.Add(b)
        ElseIf TypeOf item Is RibbonDropDown Then
            Dim dropDown = DirectCast(item, RibbonDropDown)
            Dim box As New ComboBox() With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 160}
            AddHandler box.SelectionChangeCommitted, Sub() dropDown.PerformSelectionChanged(box.SelectedIndex)
            _shown(item) = box
            _bar.Controls.Add(box)
        End If
    End Sub

    Private Sub RefreshAll()
        For Each kv In _shown
            kv.Value.Visible = kv.Key.Visible
            kv.Value.Enabled = kv.Key.Enabled
            Dim box = TryCast(kv.Value, ComboBox)
            If box IsNot Nothing AndAlso Not box.DroppedDown Then
                Dim dropDown = DirectCast(kv.Key, RibbonDropDown)
                box.Items.Clear()
                For Each entry In dropDown.Items
                    box.Items.Add(entry.Label)
                Next
                If dropDown.SelectedItemIndex < box.Items.Count Then box.SelectedIndex = dropDown.SelectedItemIndex
            End If
        Next
        Dim book = _excel.ActiveWorkbook
        For i As Integer = 1 To book.Worksheets.Count
            Dim sheet = DirectCast(book.Worksheets(i), Excel.Worksheet)
            Dim page = FindPage(sheet)
            If page Is Nothing Then
                page = AddPage(sheet)
                ' A sheet added while running becomes the active one, as in Excel.
                If _timer.Enabled Then _sheets.SelectedTab = page
            End If
            page.Text = sheet.Name
            RefreshGrid(sheet, DirectCast(page.Controls(0), DataGridView))
        Next
    End Sub

    Private Function FindPage(sheet As Excel.Worksheet) As TabPage
        For Each page As TabPage In _sheets.TabPages
            If page.Tag Is sheet Then Return page
        Next
        Return Nothing
    End Function

    Private Function AddPage(sheet As Excel.Worksheet) As TabPage
        Dim page As New TabPage(sheet.Name) With {.Tag = sheet}
        Dim grid As New DataGridView() With {.Dock = DockStyle.Fill, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False, .RowHeadersWidth = 60}
        AddHandler grid.CellEndEdit, Sub(s, e) CellEdited(sheet, grid, e.RowIndex, e.ColumnIndex)
        page.Controls.Add(grid)
        _sheets.TabPages.Add(page)
        Return page
    End Function

    ''' <summary>Shows the sheet up to its last cell and a margin; A1-style headers; the fill colours set on cells.</summary>
    Private Sub RefreshGrid(sheet As Excel.Worksheet, grid As DataGridView)
        Dim last As Excel.Range = sheet.Range("A1").SpecialCells(Excel.XlCellType.xlCellTypeLastCell)
        ' Only the rows and columns up to the last used cell plus a margin (at least 30 rows and
        ' 12 columns) are shown, unlike Excel's full grid.
        Dim rows As Integer = Math.Max(last.Row + 5, 30)
        Dim cols As Integer = Math.Max(last.Column + 3, 12)
        While grid.Columns.Count < cols
            Dim c As Integer = grid.Columns.Count + 1
            grid.Columns.Add("C" & c, sheet.Cells(1, c).Address(False, False).TrimEnd("0123456789".ToCharArray()))
            grid.Columns(c - 1).SortMode = DataGridViewColumnSortMode.NotSortable
        End While
        If grid.Rows.Count < rows Then grid.Rows.Add(rows - grid.Rows.Count)
        Dim values As Object(,) = DirectCast(sheet.Range(sheet.Cells(1, 1), sheet.Cells(rows, cols)).Value, Object(,))
        For r As Integer = 1 To rows
            grid.Rows(r - 1).HeaderCell.Value = r.ToString()
            For c As Integer = 1 To cols
                Dim cell = grid.Rows(r - 1).Cells(c - 1)
                If cell.IsInEditMode Then Continue For
                Dim v As Object = values(r, c)
                Dim text As String = If(v Is Nothing, "", Convert.ToString(v, CultureInfo.CurrentCulture))
                If Not Equals(cell.Value, text) Then cell.Value = text
                Dim fill As Object = sheet.Cells(r, c).Interior.Color
                Dim back As Color = If(fill Is Nothing, Color.Empty, ColorTranslator.FromOle(CInt(fill)))
                If cell.Style.BackColor <> back Then cell.Style.BackColor = back
            Next
        Next
    End Sub

    ''' <summary>An edit goes into the cell: a number as a number, other text as text, an empty cell empties it.</summary>
    Private Sub CellEdited(sheet As Excel.Worksheet, grid As DataGridView, row As Integer, column As Integer)
        Dim text As String = Convert.ToString(grid.Rows(row).Cells(column).Value)
        Dim number As Double
        ' Anything Double.TryParse rejects is stored as text, so "=..." is not evaluated as a
        ' formula, and dates or percentages are not converted as Excel would.
        Dim value As Object = If(Double.TryParse(text, NumberStyles.Float, CultureInfo.CurrentCulture, number), CObj(number), text)
        sheet.Cells(row + 1, column + 1).Value = value
    End Sub

    Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
        _timer.Stop()
        MyBase.OnFormClosed(e)
    End Sub

End Class
