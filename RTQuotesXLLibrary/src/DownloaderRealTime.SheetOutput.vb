Imports System.Threading
Imports ObviLin
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop

Partial Public Class DownloaderRealTime

#Region "анализвозможностинаправленияразработчикам"

#End Region

#Region "Properties"

#End Region

#Region "Функции для работы с листами Excel"

    'функция выводит заголовок таблицы
    Private Function ViewTitleToSheetExcel(ByRef SheetName As String, ByRef MasData() As Object, ByRef addressOutput As String, ByRef strTitle As String) As Boolean

        ' Puts strTitle in the addressOutput cell and the MasData headers one row below it,
        ' starting in the same column with one cell per array element. The result stays False if a
        ' stop check interrupts or any exception occurs, because the Catch takes every exception
        ' type.
        ViewTitleToSheetExcel = False

        Try

            If stopProcessValue = True Then
                Call RTQuotesXLManager.ExcelScreenUpdating(True) 'включаем обновление экрана
                Exit Function
            End If

            Dim numberOfColumns As Integer = 0
            ' The column count is the array length whatever its lower bound; an array indexed 0 to
            ' 3 gives 4.
            numberOfColumns = UBound(MasData) - LBound(MasData) + 1

            Dim headerStart As String = Nothing 'первая ячейка заголовков
            Dim headerAddress As String = Nothing 'диапазон заголовков

            Dim MasParam() As Object 'вспомогательный массив для форматирования

            Dim lineStyleContinuous As Long = 1 'сплошная линия
            Dim weightThin As Long = 2 'тонкая линия
            Dim colorAutomatic As Long = -4105 'цвет по умолчанию
            Dim edgeBottom As Long = 9
            Dim edgeLeft As Long = 7
            Dim edgeRight As Long = 10
            Dim edgeTop As Long = 8
            Dim insideVertical As Long = 11

            With MyExcelProperties.MyExcel
                ' Addresses are built only as relative text, so the header range follows from
                ' addressOutput alone. For "B3" the header starts at "B4", and with four columns
                ' Cells(1, 4) of B4 is E4, giving "B4:E4".
                headerStart = .Range(addressOutput).Cells(2, 1).Address(False, False)
                headerAddress = headerStart & ":" & .Range(headerStart).Cells(1, numberOfColumns).Address(False, False)
                With .Worksheets(SheetName)

                    ' Stop checks are repeated between steps. A stop can therefore leave the title
                    ' written without headers, or the headers written without formatting; the
                    ' function then returns False.
                    If stopProcessValue = True Then
                        Call RTQuotesXLManager.ExcelScreenUpdating(True) 'включаем обновление экрана
                        Exit Function
                    End If

                    .Range(addressOutput).Value = strTitle

                    If stopProcessValue = True Then
                        Call RTQuotesXLManager.ExcelScreenUpdating(True) 'включаем обновление экрана
                        Exit Function
                    End If

                    .Range(headerAddress).Value = MasData 'выводим данные

                    ' Split yields strings, which the COM colour properties convert to numbers.
                    ' The first entry becomes the header font colour index and the second the fill
                    ' colour index; for the green style these are 2 and 50.
                    Select Case StyleTableExcel
                        Case RTQuotesXLManager.IndexTableStil.IndexTableStillGreen
                            MasParam = Split("2,50,2,35,7,6,36,1", ",")
                        Case RTQuotesXLManager.IndexTableStil.IndexTableStillBlue
                            MasParam = Split("2,23,2,19,7,6,24,1", ",")
                        Case RTQuotesXLManager.IndexTableStil.IndexTableStillYellow
                            MasParam = Split("2,16,2,36,14,6,27,1", ",")
                        Case Else
                            MasParam = Split("2,50,2,35,7,6,24,1", ",")
                    End Select

                    If stopProcessValue = True Then
                        Call RTQuotesXLManager.ExcelScreenUpdating(True) 'включаем обновление экрана
                        Exit Function
                    End If

                    ' With the None style the title and header values are still written, but the
                    ' header keeps the sheet's existing font, fill and borders.
                    If StyleTableExcel <> RTQuotesXLManager.IndexTableStil.IndexTableStillNone Then
                        With .Range(headerAddress)
                            'форматируем заголовки
                            With .Font
                                .ColorIndex = MasParam(0)
                            End With

                            'форматируем заметку
                            With .Interior
                                .ColorIndex = MasParam(1)
                            End With
                        End With

                        'настраиваем границы выделенного диапазона
                        With .Range(headerAddress)
                            With .Borders(edgeLeft) 'слева
                                .LineStyle = lineStyleContinuous
                                .Weight = weightThin
                                .ColorIndex = colorAutomatic
                            End With
                            With .Borders(edgeTop) 'сверху
                                .LineStyle = lineStyleContinuous
                                .Weight = weightThin
                                .ColorIndex = colorAutomatic
                            End With
                            With .Borders(edgeBottom) 'снизу
                                .LineStyle = lineStyleContinuous
                                .Weight = weightThin
                                .ColorIndex = colorAutomatic
                            End With
                            With .Borders(edgeRight) 'справа
                                .LineStyle = lineStyleContinuous
                                .Weight = weightThin
                                .ColorIndex = colorAutomatic
                            End With
                            With .Borders(insideVertical) 'внутренние вертикальные
                                .LineStyle = lineStyleContinuous
                                .Weight = weightThin
                                .ColorIndex = colorAutomatic
                            End With
                        End With

                        If stopProcessValue = True Then
                            Call RTQuotesXLManager.ExcelScreenUpdating(True) 'включаем обновление экрана
                            Exit Function
                        End If
                    End If

                End With
            End With
            ' Reached only when no stop request interrupted the sequence.
            ViewTitleToSheetExcel = True

        Catch ex As Exception
            ' Clearing Err leaves the result False and the exception is not rethrown, so callers
            ' see failure only through the return value.
            Call [Err].Clear() 'сбрасываем ошибку
        End Try

    End Function

    'функция выводит значение в лист Excel
    Private Function OutputToSheetExcel(ByRef SheetName As String, ByRef MasData() As Object, ByRef addressOutput As String) As Boolean

        ' Writes MasData to the range at addressOutput in one assignment; Excel lays a
        ' one-dimensional array out across columns, as a row.
        OutputToSheetExcel = False

        Try

            If stopProcessValue = True Then
                Call RTQuotesXLManager.ExcelScreenUpdating(True) 'включаем обновление экрана
                Exit Function
            End If

            With MyExcelProperties.MyExcel
                With .Worksheets(SheetName)
                    .Range(addressOutput).Value = MasData 'выводим данный в Excel
                End With
            End With

            OutputToSheetExcel = True

        Catch ex As COMException

            ' Only COM errors are caught here; other exception types reach the caller. For the
            ' second listed code the thread pauses 100 ms before returning False, giving Excel
            ' time before the caller's next call. The busy code and every other code return False
            ' at once.
            Select Case ex.ErrorCode
                Case -2147417846 'процесс Excel занят
                Case -2146777998  'Вызов метода OLE-объекта "Exec" завершился неудачей
                    Thread.Sleep(100)
                Case Else

            End Select

            OutputToSheetExcel = False
        End Try

    End Function

    'функция выводит значение в лист Excel
    Private Function OutputRangeToSheetExcel(ByRef SheetName As String, ByRef MasData(,) As Object, ByRef addressOutput As String) As Boolean

        ' Same write as OutputToSheetExcel but for a two-dimensional block: the first index maps
        ' to rows and the second to columns of the range at addressOutput.
        OutputRangeToSheetExcel = False

        Try
            If stopProcessValue = True Then
                Call RTQuotesXLManager.ExcelScreenUpdating(True) 'включаем обновление экрана
                Exit Function
            End If

            With MyExcelProperties.MyExcel
                With .Worksheets(SheetName)
                    .Range(addressOutput).Value = MasData 'выводим данный в Excel
                End With
            End With

            OutputRangeToSheetExcel = True

        Catch ex As COMException
            ' Every COM error code ends in the same False result; non-COM exceptions are not
            ' caught here.
            Select Case ex.ErrorCode

                Case Else

            End Select

            OutputRangeToSheetExcel = False
        End Try

    End Function

    '--- Функция автоподбора ширины столбцов в Excel
    Private Function AutoFitRangeToSheetExcel(ByRef SheetName As String, ByRef addressOutput As String) As Boolean

        ' Resizes every whole column the range touches to fit its contents, including cells in
        ' those columns outside the range.
        AutoFitRangeToSheetExcel = False

        Try

            If stopProcessValue = True Then
                Call RTQuotesXLManager.ExcelScreenUpdating(True) 'включаем обновление экрана
                Exit Function
            End If

            With MyExcelProperties.MyExcel
                With .Worksheets(SheetName)
                    .Range(addressOutput).EntireColumn.AutoFit()
                End With
            End With

            AutoFitRangeToSheetExcel = True

        Catch ex As COMException
            Select Case ex.ErrorCode

                Case Else

            End Select

            AutoFitRangeToSheetExcel = False
        End Try

    End Function

    '--- Функция определяет формат числового значения при выводе в столбцах
    'Входные параметры:
    '       SheetName           - название листа Excel для вывода
    '       numberFormats   - список форматов у колонок
    '       addressOutputRange  - адрес вывода таблицы
    'Возвращаемое значение:    True, если все прошло успешное 
    Private Function RunNumberFormatVerticalSheet(ByRef SheetName As String, ByRef numberFormats As List(Of String), ByRef addressOutputRange As String, ByRef ListColumnFormatChangeVertical As List(Of Integer)) As Boolean

        ' Unlike the other helpers, this one does not check the stop flag. It applies the x-th
        ' format down the full height of the x-th table column, and an empty string leaves that
        ' column's format unchanged. Then, for each zero-based index in
        ' ListColumnFormatChangeVertical, it right-aligns the column and colours positive values
        ' with font colour index 10 and negative values with index 3; zeros get no condition.
        RunNumberFormatVerticalSheet = False

        Try
            Dim x As Integer = 0
            Dim addresValue As String
            Dim numberOfRowsTable As Integer

            With MyExcelProperties.MyExcel
                With .Worksheets(SheetName)
                    ' This is the row count of the whole output range; every column formatted
                    ' below is sized to it.
                    numberOfRowsTable = .Range(addressOutputRange).Rows.Count

                    For Each itemFormat As String In numberFormats
                        x = x + 1
                        If Len(itemFormat) > 0 Then
                            ' Cells with a single index counts across the first row before moving
                            ' down. For "B2:D10" with nine rows, the second format uses Cells(2) =
                            ' C2, and Resize(9) extends it to "C2:C10". More formats than columns
                            ' would wrap onto later rows.
                            With .Range(addressOutputRange).Cells(x)
                                With .Resize(numberOfRowsTable)
                                    addresValue = .Address(False, False)
                                End With
                            End With
                            With .Range(addresValue)
                                .NumberFormat = itemFormat
                            End With
                        End If
                    Next

                    If ListColumnFormatChangeVertical IsNot Nothing Then
                        For Each column As Integer In ListColumnFormatChangeVertical
                            ' Indexes in the list are zero-based, hence column + 1: index 0 in the
                            ' "B2:D10" table gives "B2:B10".
                            Dim columnAddress As String = .Range(addressOutputRange).Cells(1, column + 1).Address(False, False) & ":" & .Range(addressOutputRange).Cells(numberOfRowsTable, column + 1).Address(False, False)

                            With .Range(columnAddress)
                                .HorizontalAlignment = Excel.Constants.xlRight 'выравнивание по праваму краю
                                ' Existing conditions are deleted first so the two added next are
                                ' FormatConditions(1) and (2). Without the delete, those indexes
                                ' could point at older conditions and recolour them instead.
                                .FormatConditions.Delete
                                .FormatConditions.Add(Type:=Excel.XlFormatConditionType.xlCellValue, Operator:=Excel.XlFormatConditionOperator.xlGreater, Formula1:="0")
                                .FormatConditions(1).Font.ColorIndex = 10

                                .FormatConditions.Add(Type:=Excel.XlFormatConditionType.xlCellValue, Operator:=Excel.XlFormatConditionOperator.xlLess, Formula1:="0")
                                .FormatConditions(2).Font.ColorIndex = 3
                            End With
                        Next
                    End If
                End With
            End With

            ' Reached only when every format was applied; a COM error part-way leaves earlier
            ' columns formatted and the result False.
            RunNumberFormatVerticalSheet = True

        Catch ex As COMException
            ' Same code handling as OutputToSheetExcel: only the second listed code pauses 100 ms.
            Select Case ex.ErrorCode
                Case -2147417846 'процесс Excel занят
                Case -2146777998  'Вызов метода OLE-объекта "Exec" завершился неудачей
                    Thread.Sleep(100)
                Case Else
            End Select

            ' Err is cleared and the result stays False; exceptions other than COMException are
            ' not caught.
            Call [Err].Clear() 'сбрасываем ошибку
        End Try
    End Function

#End Region

End Class
