' Stand-in for Excel's Worksheet: the cells of one sheet in memory (values and the formats set on them).

Public Class Worksheet

    Friend Const MaxRows As Integer = 1048576
    Friend Const MaxColumns As Integer = 16384

    ''' <summary>One cell: its value and the formats set on it, by name ("NumberFormat", "Interior.Color", ...).</summary>
    Friend Class Cell
        Public Value As Object
        Public ReadOnly Formats As New Dictionary(Of String, Object)
    End Class

    ''' <summary>Cells by CellKey(row, column); guarded by SyncLock on itself (the add-in writes from its update thread).</summary>
    Friend ReadOnly CellMap As New Dictionary(Of Long, Cell)
    ''' <summary>Conditional formats by the address they were added to.</summary>
    Friend ReadOnly Conditions As New Dictionary(Of String, FormatConditions)

    Public Property Name As String

    Friend Sub New(sheetName As String)
        Name = sheetName
    End Sub

    ''' <summary>Range("B3"), Range("A1:C5"), Range("A1", "C5") or Range(range1, range2).</summary>
    Public ReadOnly Property Range(Cell1 As Object, Optional Cell2 As Object = Nothing) As Range
        Get
            Dim a As Range = ToRange(Cell1)
            If Cell2 Is Nothing Then Return a
            Dim b As Range = ToRange(Cell2)
            Return New Range(Me, Math.Min(a.Row, b.Row), Math.Min(a.Column, b.Column), Math.Max(a.LastRow, b.LastRow), Math.Max(a.LastColumn, b.LastColumn))
        End Get
    End Property

    ''' <summary>All cells of the sheet; Cells(r, c) is one cell.</summary>
    Public ReadOnly Property Cells As Range
        Get
            Return New Range(Me, 1, 1, MaxRows, MaxColumns)
        End Get
    End Property

    Private Function ToRange(cell As Object) As Range
        If TypeOf cell Is Range Then Return DirectCast(cell, Range)
        Dim parts() As String = CStr(cell).Replace("$", "").Split(":"c)
        Dim r1, c1, r2, c2 As Integer
        ParseCell(parts(0), r1, c1)
        If parts.Length > 1 Then ParseCell(parts(1), r2, c2) Else r2 = r1 : c2 = c1
        Return New Range(Me, Math.Min(r1, r2), Math.Min(c1, c2), Math.Max(r1, r2), Math.Max(c1, c2))
    End Function

    Private Shared Sub ParseCell(text As String, ByRef row As Integer, ByRef column As Integer)
        text = text.Trim().ToUpperInvariant()
        Dim i As Integer = 0
        column = 0
        While i < text.Length AndAlso text(i) >= "A"c AndAlso text(i) <= "Z"c
            column = column * 26 + (AscW(text(i)) - AscW("A"c) + 1)
            i += 1
        End While
        If column = 0 OrElse i = text.Length OrElse Not Integer.TryParse(text.Substring(i), row) OrElse row < 1 OrElse row > MaxRows OrElse column > MaxColumns Then
            Throw New COMException("Exception from HRESULT: 0x800A03EC", &H800A03EC)
        End If
    End Sub

    Friend Shared Function CellKey(row As Integer, column As Integer) As Long
        Return CLng(row) * (MaxColumns + 1) + column
    End Function

    ''' <summary>The cell at the last row and last column that hold a value (A1 on an empty sheet).</summary>
    Friend Sub LastCell(ByRef row As Integer, ByRef column As Integer)
        row = 1 : column = 1
        SyncLock CellMap
            For Each kv In CellMap
                If kv.Value.Value Is Nothing Then Continue For
                row = Math.Max(row, CInt(kv.Key \ (MaxColumns + 1)))
                column = Math.Max(column, CInt(kv.Key Mod (MaxColumns + 1)))
            Next
        End SyncLock
    End Sub

End Class
