' Stand-in for Excel's Range: a block of cells of one worksheet (rows Row..LastRow, columns Column..LastColumn).
' It reads and writes the worksheet's stored cells, computes addresses, and draws nothing.

Public Class Range

    Private ReadOnly _sheet As Worksheet
    Private ReadOnly _row1, _col1, _row2, _col2 As Integer
    ''' <summary>What Count counts: 0 cells, 1 rows (the Rows property), 2 columns (the Columns property).</summary>
    Private ReadOnly _countBy As Integer

    Friend Sub New(sheet As Worksheet, row1 As Integer, col1 As Integer, row2 As Integer, col2 As Integer, Optional countBy As Integer = 0)
        If row1 < 1 OrElse col1 < 1 OrElse row2 > Worksheet.MaxRows OrElse col2 > Worksheet.MaxColumns Then
            Throw New COMException("Exception from HRESULT: 0x800A03EC", &H800A03EC)
        End If
        _sheet = sheet : _row1 = row1 : _col1 = col1 : _row2 = row2 : _col2 = col2 : _countBy = countBy
    End Sub

    Public ReadOnly Property Row As Integer
        Get
            Return _row1
        End Get
    End Property

    Public ReadOnly Property Column As Integer
        Get
            Return _col1
        End Get
    End Property

    Friend ReadOnly Property LastRow As Integer
        Get
            Return _row2
        End Get
    End Property

    Friend ReadOnly Property LastColumn As Integer
        Get
            Return _col2
        End Get
    End Property

    Public ReadOnly Property Count As Integer
        Get
            Select Case _countBy
                Case 1 : Return _row2 - _row1 + 1
                Case 2 : Return _col2 - _col1 + 1
                Case Else : Return (_row2 - _row1 + 1) * (_col2 - _col1 + 1)
            End Select
        End Get
    End Property

    Public ReadOnly Property Rows As Range
        Get
            Return New Range(_sheet, _row1, _col1, _row2, _col2, 1)
        End Get
    End Property

    Public ReadOnly Property Columns As Range
        Get
            Return New Range(_sheet, _row1, _col1, _row2, _col2, 2)
        End Get
    End Property

    ''' <summary>The range itself, so that Cells(r, c) and Cells(n) pick cells relative to its top-left cell.</summary>
    Public ReadOnly Property Cells As Range
        Get
            Return New Range(_sheet, _row1, _col1, _row2, _col2)
        End Get
    End Property

    ''' <summary>
    ''' Cells(row, column) relative to the top-left cell (may lie outside the range); Cells(n) is the n-th cell
    ''' counted along the rows of the range.
    ''' </summary>
    Default Public ReadOnly Property Item(RowIndex As Object, Optional ColumnIndex As Object = Nothing) As Object
        Get
            Dim r, c As Integer
            If ColumnIndex Is Nothing Then
                Dim width As Integer = _col2 - _col1 + 1
                r = _row1 + (CInt(RowIndex) - 1) \ width
                c = _col1 + (CInt(RowIndex) - 1) Mod width
            Else
                r = _row1 + CInt(RowIndex) - 1
                c = _col1 + CInt(ColumnIndex) - 1
            End If
            Return New Range(_sheet, r, c, r, c)
        End Get
    End Property

    ''' <summary>"B4" or "B4:D8" (A1 style), with "$" where absolute.</summary>
    Public ReadOnly Property Address(Optional RowAbsolute As Object = True, Optional ColumnAbsolute As Object = True, Optional ReferenceStyle As XlReferenceStyle = XlReferenceStyle.xlA1, Optional External As Object = False, Optional RelativeTo As Object = Nothing) As String
        Get
            Dim first As String = CellName(_row1, _col1, CBool(RowAbsolute), CBool(ColumnAbsolute))
            If _row1 = _row2 AndAlso _col1 = _col2 Then Return first
            Return first & ":" & CellName(_row2, _col2, CBool(RowAbsolute), CBool(ColumnAbsolute))
        End Get
    End Property

    Private Shared Function CellName(row As Integer, column As Integer, rowAbsolute As Boolean, columnAbsolute As Boolean) As String
        Dim letters As String = ""
        Dim n As Integer = column
        While n > 0
            letters = ChrW(AscW("A"c) + (n - 1) Mod 26) & letters
            n = (n - 1) \ 26
        End While
        Return If(columnAbsolute, "$", "") & letters & If(rowAbsolute, "$", "") & row
    End Function

    Public ReadOnly Property Resize(Optional RowSize As Object = Nothing, Optional ColumnSize As Object = Nothing) As Range
        Get
            Dim rows As Integer = If(RowSize Is Nothing, _row2 - _row1 + 1, CInt(RowSize))
            Dim cols As Integer = If(ColumnSize Is Nothing, _col2 - _col1 + 1, CInt(ColumnSize))
            Return New Range(_sheet, _row1, _col1, _row1 + rows - 1, _col1 + cols - 1)
        End Get
    End Property

    ''' <summary>
    ''' One cell: its value (Nothing when empty). Several cells: a 1-based 2-D array. Setting a scalar fills every
    ''' cell; setting an array (2-D of any bounds, or 1-D as one row) fills the cells from its first element, a
    ''' single row or column repeating and cells beyond the array getting "#N/A", as Excel does.
    ''' </summary>
    Public Property Value As Object
        Get
            SyncLock _sheet.CellMap
                If _row1 = _row2 AndAlso _col1 = _col2 Then Return CellValue(_row1, _col1)
                Dim block As Array = Array.CreateInstance(GetType(Object), New Integer() {_row2 - _row1 + 1, _col2 - _col1 + 1}, New Integer() {1, 1})
                For r As Integer = _row1 To _row2
                    For c As Integer = _col1 To _col2
                        block.SetValue(CellValue(r, c), r - _row1 + 1, c - _col1 + 1)
                    Next
                Next
                Return block
            End SyncLock
        End Get
        Set(value As Object)
            SyncLock _sheet.CellMap
                Dim arr As Array = TryCast(value, Array)
                For r As Integer = _row1 To _row2
                    For c As Integer = _col1 To _col2
                        If arr Is Nothing Then
                            SetCellValue(r, c, value)
                        ElseIf arr.Rank = 1 Then
                            Dim j As Integer = c - _col1
                            SetCellValue(r, c, If(j < arr.Length, arr.GetValue(arr.GetLowerBound(0) + j), "#N/A"))
                        Else
                            Dim i As Integer = If(arr.GetLength(0) = 1, 0, r - _row1)
                            Dim j As Integer = If(arr.GetLength(1) = 1, 0, c - _col1)
                            SetCellValue(r, c, If(i < arr.GetLength(0) AndAlso j < arr.GetLength(1), arr.GetValue(arr.GetLowerBound(0) + i, arr.GetLowerBound(1) + j), "#N/A"))
                        End If
                    Next
                Next
            End SyncLock
        End Set
    End Property

    Private Function CellValue(row As Integer, column As Integer) As Object
        Dim cell As Worksheet.Cell = Nothing
        If _sheet.CellMap.TryGetValue(Worksheet.CellKey(row, column), cell) Then Return cell.Value
        Return Nothing
    End Function

    ''' <summary>Nothing or "" empties the cell, as in Excel.</summary>
    Private Sub SetCellValue(row As Integer, column As Integer, value As Object)
        If TypeOf value Is String AndAlso CStr(value).Length = 0 Then value = Nothing
        GetCell(row, column, value IsNot Nothing).Value = value
    End Sub

    Private Function GetCell(row As Integer, column As Integer, create As Boolean) As Worksheet.Cell
        Dim key As Long = Worksheet.CellKey(row, column)
        Dim cell As Worksheet.Cell = Nothing
        If Not _sheet.CellMap.TryGetValue(key, cell) Then
            cell = New Worksheet.Cell()
            If create Then _sheet.CellMap(key) = cell
        End If
        Return cell
    End Function

    ''' <summary>A format of the top-left cell (Nothing when never set).</summary>
    Friend Function GetFormat(name As String) As Object
        SyncLock _sheet.CellMap
            Dim result As Object = Nothing
            GetCell(_row1, _col1, False).Formats.TryGetValue(name, result)
            Return result
        End SyncLock
    End Function

    ''' <summary>Stores a format on every cell of the range.</summary>
    Friend Sub SetFormat(name As String, value As Object)
        SyncLock _sheet.CellMap
            For r As Integer = _row1 To _row2
                For c As Integer = _col1 To _col2
                    GetCell(r, c, True).Formats(name) = value
                Next
            Next
        End SyncLock
    End Sub

    Public Property NumberFormat As Object
        Get
            Return GetFormat("NumberFormat")
        End Get
        Set(value As Object)
            SetFormat("NumberFormat", value)
        End Set
    End Property

    Public Property HorizontalAlignment As Object
        Get
            Return GetFormat("HorizontalAlignment")
        End Get
        Set(value As Object)
            SetFormat("HorizontalAlignment", value)
        End Set
    End Property

    Public ReadOnly Property Interior As Interior
        Get
            Return New Interior(New FormatStore(Me, "Interior."))
        End Get
    End Property

    Public ReadOnly Property Font As Font
        Get
            Return New Font(New FormatStore(Me, "Font."))
        End Get
    End Property

    Public ReadOnly Property Borders As Borders
        Get
            Return New Borders(Me)
        End Get
    End Property

    Public ReadOnly Property FormatConditions As FormatConditions
        Get
            Dim key As String = Address(False, False)
            SyncLock _sheet.CellMap
                Dim result As FormatConditions = Nothing
                If Not _sheet.Conditions.TryGetValue(key, result) Then
                    result = New FormatConditions()
                    _sheet.Conditions(key) = result
                End If
                Return result
            End SyncLock
        End Get
    End Property

    ''' <summary>Empties the cells: values, formats and the conditional formats that touch the range.</summary>
    Public Function Clear() As Object
        SyncLock _sheet.CellMap
            For r As Integer = _row1 To _row2
                For c As Integer = _col1 To _col2
                    _sheet.CellMap.Remove(Worksheet.CellKey(r, c))
                Next
            Next
            For Each key In New List(Of String)(_sheet.Conditions.Keys)
                Dim other As Range = _sheet.Range(key)
                If other.Row <= _row2 AndAlso other.LastRow >= _row1 AndAlso other.Column <= _col2 AndAlso other.LastColumn >= _col1 Then
                    _sheet.Conditions.Remove(key)
                End If
            Next
        End SyncLock
        Return True
    End Function

    ''' <summary>SpecialCells(xlCellTypeLastCell): the sheet's last row and column holding a value, A1 when empty.</summary>
    Public Function SpecialCells(Type As XlCellType, Optional Value As Object = Nothing) As Range
        If Type <> XlCellType.xlCellTypeLastCell Then Throw New NotSupportedException("Only xlCellTypeLastCell is kept by this stand-in.")
        Dim r, c As Integer
        _sheet.LastCell(r, c)
        Return New Range(_sheet, r, c, r, c)
    End Function

    ''' <summary>
    ''' The cell found by searching the range backwards (xlPrevious, the only direction the add-in asks for) from
    ''' After, its first cell, for text like What (wildcards * and ?, part of the text, any case): so the search
    ''' wraps round to the last matching cell in SearchOrder. Nothing when none matches.
    ''' </summary>
    Public Function Find(What As Object, Optional After As Object = Nothing, Optional LookIn As Object = Nothing, Optional LookAt As Object = Nothing, Optional SearchOrder As Object = Nothing, Optional SearchDirection As Object = Nothing, Optional MatchCase As Object = Nothing, Optional MatchByte As Object = Nothing, Optional SearchFormat As Object = Nothing) As Range
        Dim byColumns As Boolean = SearchOrder IsNot Nothing AndAlso CInt(SearchOrder) = XlSearchOrder.xlByColumns
        Dim pattern As String = ("*" & CStr(What).Replace("[", "[[]").Replace("#", "[#]") & "*").ToLowerInvariant()
        Dim orderOf = Function(r As Integer, c As Integer) If(byColumns, CLng(c) * (Worksheet.MaxRows + 1) + r, CLng(r) * (Worksheet.MaxColumns + 1) + c)
        Dim last As Range = Nothing
        Dim lastOrder As Long = -1
        SyncLock _sheet.CellMap
            For Each kv In _sheet.CellMap
                If kv.Value.Value Is Nothing Then Continue For
                Dim r As Integer = CInt(kv.Key \ (Worksheet.MaxColumns + 1))
                Dim c As Integer = CInt(kv.Key Mod (Worksheet.MaxColumns + 1))
                If r < _row1 OrElse r > _row2 OrElse c < _col1 OrElse c > _col2 Then Continue For
                If CStr(kv.Value.Value).ToLowerInvariant() Like pattern AndAlso orderOf(r, c) > lastOrder Then
                    lastOrder = orderOf(r, c)
                    last = New Range(_sheet, r, c, r, c)
                End If
            Next
        End SyncLock
        Return last
    End Function

End Class
