' Stand-in for Excel's Application object: holds the open workbooks in memory; draws nothing.

Public Class Application

    Public ReadOnly Property Workbooks As New Workbooks()

    ''' <summary>The workbook added last.</summary>
    Public ReadOnly Property ActiveWorkbook As Workbook
        Get
            Return Workbooks.Active
        End Get
    End Property

    ''' <summary>The active workbook's worksheets.</summary>
    Public ReadOnly Property Worksheets As Sheets
        Get
            Return ActiveWorkbook.Worksheets
        End Get
    End Property

    ''' <summary>A range of the active sheet, e.g. Range("B3") or Range("A1", "C5").</summary>
    Public ReadOnly Property Range(Cell1 As Object, Optional Cell2 As Object = Nothing) As Range
        Get
            Return ActiveWorkbook.ActiveSheet.Range(Cell1, Cell2)
        End Get
    End Property

    Public Property ScreenUpdating As Boolean = True
    Public Property Interactive As Boolean = True
    Public Property Cursor As XlMousePointer = XlMousePointer.xlDefault

End Class

Public Class Workbooks

    Private ReadOnly _books As New List(Of Workbook)

    ''' <summary>Adds a workbook with one sheet ("Sheet1") and makes it the active one.</summary>
    Public Function Add(Optional Template As Object = Nothing) As Workbook
        Dim book As New Workbook()
        _books.Add(book)
        Return book
    End Function

    Friend ReadOnly Property Active As Workbook
        Get
            If _books.Count = 0 Then Return Nothing
            Return _books(_books.Count - 1)
        End Get
    End Property

End Class

Public Class Workbook

    Public ReadOnly Property Worksheets As Sheets
    Public ReadOnly Property IconSets As New IconSets()

    Friend Sub New()
        Worksheets = New Sheets()
        Worksheets.Add()
    End Sub

    Friend ReadOnly Property ActiveSheet As Worksheet
        Get
            Return Worksheets.Active
        End Get
    End Property

End Class

''' <summary>The worksheets of a workbook, by 1-based index or by name (any case), as Excel's Sheets.</summary>
Public Class Sheets

    Private ReadOnly _sheets As New List(Of Worksheet)
    Friend Active As Worksheet

    Public ReadOnly Property Count As Integer
        Get
            SyncLock _sheets
                Return _sheets.Count
            End SyncLock
        End Get
    End Property

    Default Public ReadOnly Property Item(Index As Object) As Object
        Get
            SyncLock _sheets
                If TypeOf Index Is String Then
                    For Each sheet In _sheets
                        If String.Compare(sheet.Name, CStr(Index), StringComparison.OrdinalIgnoreCase) = 0 Then Return sheet
                    Next
                Else
                    Dim i As Integer = CInt(Index)
                    If i >= 1 AndAlso i <= _sheets.Count Then Return _sheets(i - 1)
                End If
            End SyncLock
            ' Excel answers an unknown sheet with "Invalid index" (DISP_E_BADINDEX).
            Throw New COMException("Invalid index.", &H8002000B)
        End Get
    End Property

    ''' <summary>Adds a sheet named "SheetN" before the active sheet and makes it active, as Excel does.</summary>
    Public Function Add(Optional Before As Object = Nothing, Optional After As Object = Nothing, Optional Count As Object = Nothing, Optional Type As Object = Nothing) As Object
        SyncLock _sheets
            Dim n As Integer = _sheets.Count + 1
            Dim name As String
            Do
                name = "Sheet" & n
                n += 1
            Loop While _sheets.Exists(Function(s) String.Compare(s.Name, name, StringComparison.OrdinalIgnoreCase) = 0)
            Dim sheet As New Worksheet(name)
            Dim at As Integer = If(Active Is Nothing, 0, _sheets.IndexOf(Active))
            _sheets.Insert(at, sheet)
            Active = sheet
            Return sheet
        End SyncLock
    End Function

End Class
