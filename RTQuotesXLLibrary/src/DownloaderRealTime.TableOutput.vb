' Writes a two-dimensional array of quote values into a worksheet as a table that sits one row
' below a title cell. The title cell gets its text and a colour showing whether periodic updates
' are on. On the first call, the shared FlagFirstViewData flag is still False, so the area is
' cleared and the table is formatted: number formats, sign colouring, header colours, borders and
' row banding. Later calls only rewrite the title and the values. The shared stopProcessValue flag
' is checked between stages; when it is set, screen updating is turned back on and the function
' leaves at once.
Imports System.Threading
Imports System.Runtime.InteropServices
Imports System.Drawing
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class DownloaderRealTime

#Region "Get quotes data from iqfeed"
#Region "Import To Excel"
    ''' <summary>
    ''' Returns True only when every stage, including the first-call formatting, runs to the end;
    ''' each early Exit Function returns the default False. COM errors are recorded and also give
    ''' False.
    ''' </summary>
    Private Function ViewDataToSheetExcel(ByRef SheetName As String, ByRef MasData(,) As Object, ByRef addressOutput As String, ByRef strTitle As String) As Boolean
        Dim result = False
        Try
            ' Проверяем команду остановки процесса получения данных
            If stopProcessValue = True Then
                ' разрешаем обновление данных на листе книги Excel
                RTQuotesXLManager.ExcelScreenUpdating(True)
                Exit Function
            End If

            Dim Ux As Integer = 0
            Dim Uy As Integer = 0
            ' UBound plus one gives the row and column counts of a zero-based array: MasData(4, 2)
            ' gives Ux = 5 and Uy = 3.
            Ux = UBound(MasData, 1) + 1
            Uy = UBound(MasData, 2) + 1
            Dim dataAddress As String = Nothing
            Dim dataStart As String = Nothing
            Dim ii As Integer = 1
            Dim jj As Integer = 0
            Dim Col As Integer = 1
            Dim FormatValue As String = Nothing
            Dim FormatAddress As String = Nothing
            Dim TitleAddress As String = Nothing
            Dim RowAddress As String = Nothing
            Dim MasStilStr() As Object
            Dim xlContinuous As Long = 1
            Dim xlThin As Long = 2
            Dim xlColorIndexAutomatic As Long = -4105
            Dim xlLineStyleNone As Long = -4142
            Dim xlEdgeBottom As Long = 9
            Dim xlEdgeLeft As Long = 7
            Dim xlEdgeRight As Long = 10
            Dim xlEdgeTop As Long = 8
            Dim xlInsideHorizontal As Long = 12
            Dim xlInsideVertical As Long = 11
            Dim clearAddress As String
            Dim ExcelApp As Excel.Application = MyExcelProperties.MyExcel

            ' The data block starts one row below the title cell: with addressOutput "B3" and a
            ' 5x3 array, dataAddress is "B4:D8".
            dataStart = ExcelApp.Range(addressOutput).Cells(2, 1).Address(False, False)
            dataAddress = dataStart & ":" & ExcelApp.Range(dataStart).Cells(Ux, Uy).Address(False, False)
            ' The cleared area has the data's row count but is always 10 columns wide from
            ' dataStart, so "B4" with 5 rows clears "B4:K8", whatever the array width.
            clearAddress = dataStart & ":" & ExcelApp.Range(dataStart).Cells(Ux, 10).Address(False, False)

            With ExcelApp.Worksheets(SheetName)
                ' Если первая выдача данных, то очищаем лист
                If FlagFirstViewData = False Then
                    ' Clearing happens only before the first write, so later calls overwrite the
                    ' values in place and keep the formatting.
                    .Range(clearAddress).Clear()
                End If

                ' Проверяем команду остановки процесса получения данных
                If stopProcessValue = True Then
                    ' разрешаем обновление данных на листе книги Excel
                    RTQuotesXLManager.ExcelScreenUpdating(True)
                    Exit Function
                End If

                ' Пишем текст пояснения выдаваемых данных
                .Range(addressOutput).Value = strTitle

                ' Рисуем ячейку подсветки получения данных
                If _IntervalUpdate = 0 Then
                    ' An interval of zero marks updates as off; ColorTranslator.ToOle turns the
                    ' System.Drawing colour into the OLE value that Excel's Interior.Color
                    ' expects.
                    .Range(addressOutput).Interior.Color = ColorTranslator.ToOle(ColorOff)
                Else
                    .Range(addressOutput).Interior.Color = ColorTranslator.ToOle(ColorOn)
                End If

                ' Проверяем команду остановки процесса получения данных
                If stopProcessValue = True Then
                    ' разрешаем обновление данных на листе книги Excel
                    RTQuotesXLManager.ExcelScreenUpdating(True)
                    Exit Function
                End If

                ' Выдаем массив данных
                .Range(dataAddress).Value = MasData

                ' Если первая выдача данных, то запоминаем диапазон строк и столбцов
                If FlagFirstViewData = False Then
                    ' Setting the flag here makes the formatting below run once; every later call
                    ' leaves at the Exit Function that follows.
                    FlagFirstViewData = True
                Else
                    Exit Function
                End If

                ' ii and Col are the row and column counts of the written block, header row
                ' included.
                ii = .Range(dataAddress).Rows.Count    'строки
                Col = .Range(dataAddress).Columns.Count    'столбцы

                ' Перебираем форматы для изменения
                For Each FormatValue In ListNumberFormats
                    jj += 1
                    ' Cells(jj) is the jj-th cell of the block's first row, and Resize(ii) extends
                    ' it down all rows. With dataAddress "B4:D8", the second format goes to
                    ' "C4:C8", so formats map to columns in list order.
                    FormatAddress = .Range(dataAddress).Cells(jj).Resize(ii).Address(False, False)
                    .Range(FormatAddress).NumberFormat = FormatValue
                Next

                ' Перебираем список номеров столбцов, в которых при выдаче данных нужно настроить формат
                If Not ListColumnFormatChange Is Nothing Then
                    For Each columnIndex In ListColumnFormatChange
                        ' columnIndex is zero-based. The range skips the header: columnIndex 0 with dataStart
                        ' "B4" gives "B5:B8".
                        Dim ColumnRange As String = .Range(dataStart).Cells(2, columnIndex + 1).Address(False, False) & ":" & .Range(dataStart).Cells(Ux, columnIndex + 1).Address(False, False)
                        With .Range(ColumnRange)
                            .HorizontalAlignment = Excel.Constants.xlRight
                            ' Deleting the existing conditions first means the two added next are
                            ' numbered 1 and 2, which the ColorIndex lines rely on. Cells equal to
                            ' zero match neither condition.
                            .FormatConditions.Delete()
                            .FormatConditions.Add(Type:=Excel.XlFormatConditionType.xlCellValue, _
                               Operator:=Excel.XlFormatConditionOperator.xlGreater, _
                               Formula1:="0")
                            ' Condition 1 (value greater than 0) sets one font colour, and
                            ' condition 2 (value less than 0) sets another.
                            .FormatConditions(1).Font.ColorIndex = 10
                            .FormatConditions.Add(Type:=Excel.XlFormatConditionType.xlCellValue, _
                               Operator:=Excel.XlFormatConditionOperator.xlLess, _
                               Formula1:="0")
                            .FormatConditions(2).Font.ColorIndex = 3
                        End With
                    Next
                End If

                ' Форматируем зголовки столбцов в соответствии с типом таблицы
                TitleAddress = .Range(dataAddress).Cells(1, 1).Resize(1, Col).Address(False, False)

                Select Case Me.StyleTableExcel
                    Case RTQuotesXLManager.IndexTableStil.IndexTableStillGreen
                        ' Only entries 0 to 3 are read below: header font, header fill, even-row
                        ' fill and odd-row fill. The Case Else list differs from the green one
                        ' only in its seventh entry, which is not read.
                        MasStilStr = Split("2,50,2,35,7,6,36,1", ",")
                    Case RTQuotesXLManager.IndexTableStil.IndexTableStillBlue
                        MasStilStr = Split("2,23,2,19,7,6,24,1", ",")
                    Case RTQuotesXLManager.IndexTableStil.IndexTableStillYellow
                        MasStilStr = Split("2,16,2,36,14,6,27,1", ",")
                    Case Else
                        MasStilStr = Split("2,50,2,35,7,6,24,1", ",")
                End Select

                ' Проверяем команду остановки процесса получения данных
                If stopProcessValue = True Then
                    ' разрешаем обновление данных на листе книги Excel
                    RTQuotesXLManager.ExcelScreenUpdating(True)
                    Exit Function
                End If

                ' Если стиль таблицы больше Nothing, то форматируем заголовки таблицы согласно шаблона
                If StyleTableExcel <> RTQuotesXLManager.IndexTableStil.IndexTableStillNone Then
                    With .Range(TitleAddress)
                        ' MasStilStr holds strings from Split; late binding converts them to
                        ' numbers when they are assigned to ColorIndex.
                        .Font.ColorIndex = MasStilStr(0)
                        .Interior.ColorIndex = MasStilStr(1)
                    End With

                    ' Форматируем таблицу согласно шаблона
                    With .Range(dataAddress)
                        ' The border indexes and line constants are plain local numbers passed
                        ' through the late-bound Worksheets object.
                        With .Borders(xlEdgeLeft)
                            .LineStyle = xlContinuous
                            .Weight = xlThin
                            .ColorIndex = xlColorIndexAutomatic
                        End With

                        With .Borders(xlEdgeTop)
                            .LineStyle = xlContinuous
                            .Weight = xlThin
                            .ColorIndex = xlColorIndexAutomatic
                        End With

                        With .Borders(xlEdgeBottom)
                            .LineStyle = xlContinuous
                            .Weight = xlThin
                            .ColorIndex = xlColorIndexAutomatic
                        End With

                        With .Borders(xlEdgeRight)
                            .LineStyle = xlContinuous
                            .Weight = xlThin
                            .ColorIndex = xlColorIndexAutomatic
                        End With

                        With .Borders(xlInsideVertical)
                            .LineStyle = xlContinuous
                            .Weight = xlThin
                            .ColorIndex = xlColorIndexAutomatic
                        End With

                        ' Inner horizontal lines are removed.
                        .Borders(xlInsideHorizontal).LineStyle = xlLineStyleNone
                    End With

                    ' Проверяем команду остановки процесса получения данных
                    If stopProcessValue = True Then
                        ' разрешаем обновление данных на листе книги Excel
                        RTQuotesXLManager.ExcelScreenUpdating(True)
                        Exit Function
                    End If

                    'Раскрашиваем строки согласно шаблона
                    For jj = 2 To ii
                        RowAddress = .Range(dataAddress).Cells(jj, 1).resize(1, Col).Address(False, False)
                        With .Range(RowAddress)
                            ' jj / 2 is floating-point division, so it equals its integer part
                            ' only when jj is even.
                            If jj / 2 = Int(jj / 2) Then
                                .Interior.ColorIndex = MasStilStr(2)
                            Else
                                .Interior.ColorIndex = MasStilStr(3)
                            End If
                        End With
                    Next
                End If
            End With
            ' Clearing the local reference leaves the shared MyExcel object untouched.
            ExcelApp = Nothing
            result = True
        Catch ex As COMException
            AddRecordToMasException(ex.Message)
            ' The busy case has no statements, so only the second error code pauses for 100 ms.
            ' Neither case retries the write, and result stays False.
            Select Case ex.ErrorCode
                Case &H8001010A  'xlServerBusy
                Case &H800AC472  'xlServerProblem
                    Thread.Sleep(100)
            End Select
            ' Err.Clear resets the Visual Basic Err object so no error state carries into the
            ' caller.
            Err.Clear()
        End Try
        Return result
    End Function
#End Region
#End Region

End Class
