' Applies Excel conditional formatting to the quote output columns, writes error text and log rows
' to worksheets, and checks whether the sheet accepts writes. RunFormatConditionsVerticalSheet
' walks the output field list, works out each field's column range, and hands price columns to the
' data-bar helper and change columns to the icon-set helper. ViewLogDataToSheet skips records
' already handed over in its previous call, which it remembers in LogRecordsWritten. It passes
' each new record to ViewOneRecordLogToSheet, which appends it below the last filled row. Failures
' are caught inside each method and end in a message box, a False result or nothing.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel

Partial Public Class DownloaderRealTime

    ''' <summary>
    ''' Callback signatures for the loaders; the response objects and the list pass ByRef.
    ''' </summary>
    Private Delegate Sub OnAVBatchRealTimeDataBufferLoad()
    Private Delegate Sub OnAVBatchRealTimeDataLoad(ByRef response As ObviLin.LoadAVBatchRealtimeDataResponse)
    Private Delegate Sub OnMsnSnapShotDataLoad(ByRef response As ObviLin.Api.Responses.LoadMsnShapShotDataResponse)
    Private Delegate Sub OnRealTimeDataLoad(ByRef response As ObviLin.Api.Responses.LoadYahooRealTimeDataResponse)
    Private Delegate Sub OnYahooEcnBufferLoad(ByRef list As ArrayList)
    Private Delegate Sub OnYahooRealTimeDataBufferLoad()

#Region " Formatting Data "
    ''' <summary>
    ''' Replaces every conditional format on the range with one gradient data bar scaled from the
    ''' range's lowest to highest value. FormatConditionsColor is used for both the fill and the
    ''' border, negative values are drawn in red and the axis in black.
    ''' </summary>
    Private Sub FormatConditionsColorRange(ByRef SheetName As String, ByRef AddressFormatConditionsColor As String, ByRef FormatConditionsColor As Int32)

        Try
            With CType(MyExcelProperties.MyExcel.Worksheets(SheetName).Range(AddressFormatConditionsColor), Range)

                ' Set up data bar conditional formatting for the range of values.
                Dim cf As Int32 = 0
                ' Deleting first leaves the new data bar as the only condition, so cf is 1 and the
                ' hard-coded index 1 used below refers to the same bar.
                .FormatConditions.Delete()
                .FormatConditions.AddDatabar()
                cf = .FormatConditions.Count

                ' Set up data bar conditional formatting for the range of values.
                .FormatConditions(cf).ShowValue = True
                .FormatConditions(cf).SetFirstPriority()

                ' Set the type of the minimum and maximum values.
                With .FormatConditions(1)
                    ' Min and max follow the current lowest and highest cell values, so bar
                    ' lengths rescale whenever the quotes change.
                    .MinPoint.Modify(newtype:=XlConditionValueTypes.xlConditionValueLowestValue)
                    .MaxPoint.Modify(newtype:=XlConditionValueTypes.xlConditionValueHighestValue)
                End With

                With .FormatConditions(1).BarColor
                    .Color = FormatConditionsColor
                    .TintAndShade = 0
                End With

                ' Set the properties of the data bars such as gradient, direction and color. 
                .FormatConditions(cf).BarFillType = XlDataBarFillType.xlDataBarFillGradient
                ' xlContext makes the bar direction follow the sheet's reading direction.
                .FormatConditions(cf).Direction = Excel.Constants.xlContext

                ' Set the color used for negative data values in the data bars. 
                .FormatConditions(cf).NegativeBarFormat.ColorType = XlDataBarNegativeColorType.xlDataBarColor

                ' Set the border properties of data bars including color.
                .FormatConditions(cf).BarBorder.Type = XlDataBarBorderType.xlDataBarBorderSolid
                .FormatConditions(cf).NegativeBarFormat.BorderColorType = XlDataBarNegativeColorType.xlDataBarColor
                With .FormatConditions(cf).BarBorder.Color
                    .Color = FormatConditionsColor
                    .TintAndShade = 0
                End With

                ' Set the axis point in the data bar. 
                .FormatConditions(cf).AxisPosition = XlDataBarAxisPosition.xlDataBarAxisAutomatic

                ' Set the axis color of the data bar.
                With .FormatConditions(1).AxisColor
                    ' Excel packs colors as R + 256*G + 65536*B, so 0 is black.
                    .Color = 0
                    .TintAndShade = 0
                End With

                ' Set the color used to identify negative data values in the data bars.
                With .FormatConditions(cf).NegativeBarFormat.Color
                    ' 255 in that packing is pure red.
                    .Color = 255
                    .TintAndShade = 0
                End With

                ' Set the color used for the border of negative values in data bars.
                With .FormatConditions(cf).NegativeBarFormat.BorderColor
                    .Color = 255
                    .TintAndShade = 0
                End With

            End With
        Catch ex As Exception
            ' A failure is reported to the user, but the caller carries on with its next column.
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "RTQuotesXL")
        End Try

    End Sub
    ''' <summary>
    ''' Adds a five-arrow icon set without removing existing conditions, so repeated calls stack
    ''' icon sets on the same range. Criteria 2 to 5 take effect at 20, 40, 60 and 80 percent of the
    ''' range's spread. For example, with values from 0 to 100, a cell holding 50 is at least 40 but
    ''' below 60 and gets the third icon, while anything under 20 gets the first.
    ''' </summary>
    Private Sub FormatConditionsIconColorRange(ByRef SheetName As String, ByRef AddressFormatConditionsColor As String)

        ' Unlike the data-bar helper, errors here are dropped silently.
        Try
            With CType(MyExcelProperties.MyExcel.Worksheets(SheetName).Range(AddressFormatConditionsColor), Range)

                ' Add an IconSetCondition condition. 
                Dim iconSet5 As IconSetCondition = .FormatConditions.AddIconSetCondition()

                ' Set the icon set.
                iconSet5.IconSet = MyExcelProperties.MyExcel.ActiveWorkbook.IconSets(XlIconSet.xl5Arrows)

                ' Show all the icons.
                iconSet5.ReverseOrder = False
                iconSet5.ShowIconOnly = False

                ' Set the icon criteria for each icon in the set.
                Dim icon2 As IconCriterion = iconSet5.IconCriteria(2)
                icon2.Type = XlConditionValueTypes.xlConditionValuePercent
                icon2.Value = 20
                icon2.Operator = XlFormatConditionOperator.xlGreaterEqual
                Dim icon3 As IconCriterion = iconSet5.IconCriteria(3)
                icon3.Type = XlConditionValueTypes.xlConditionValuePercent
                icon3.Value = 40
                icon3.Operator = XlFormatConditionOperator.xlGreaterEqual
                Dim icon4 As IconCriterion = iconSet5.IconCriteria(4)
                icon4.Type = XlConditionValueTypes.xlConditionValuePercent
                icon4.Value = 60
                icon4.Operator = XlFormatConditionOperator.xlGreaterEqual
                Dim icon5 As IconCriterion = iconSet5.IconCriteria(5)
                icon5.Type = XlConditionValueTypes.xlConditionValuePercent
                icon5.Value = 80
                icon5.Operator = XlFormatConditionOperator.xlGreaterEqual

            End With
        Catch ex As Exception
        End Try

    End Sub
#End Region

#Region " Error Format "
    ''' <summary>
    ''' Writes strTitle into one cell. It returns True only when the write succeeds; otherwise it
    ''' shows the error and returns False.
    ''' </summary>
    Private Function ViewErrorToSheetExcel(ByRef SheetName As String, ByRef addressOutput As String, ByRef strTitle As String) As Boolean

        Dim boolSuccessful As Boolean = False
        Try
            With MyExcelProperties.MyExcel.Worksheets(SheetName).Range(addressOutput)
                .Value = strTitle
            End With
            boolSuccessful = True
        Catch ex As Exception
            MsgBox("Procedure 'ViewErrorToSheetExcel' " & ex.Message, MsgBoxStyle.OkOnly, "RTQuotesXL")
        End Try

        Return boolSuccessful
    End Function
#End Region

#Region " LogData View "
    ''' <summary>
    ''' Holds only the records handed over in the previous call. Contains relies on LogInfo's own
    ''' equality through the default comparer.
    ''' </summary>
    Private LogRecordsWritten As New HashSet(Of Object)
    ''' <summary>
    ''' Appends the records of the loader's log that the last call did not hand over already (the
    ''' loader starts a new log each round).
    ''' </summary>
    Private Sub ViewLogDataToSheet(ByRef logData As ArrayList)
        Try
            ' The typed loop variable casts each element, so a non-LogInfo entry throws. The rest
            ' of the list and the set update below are then skipped.
            For Each info As ObviLin.LogInfo In logData
                If Not LogRecordsWritten.Contains(info) Then
                    ViewOneRecordLogToSheet(RTQuotesXLManager.DecodeLogEven(info.LogEvent), info.TickerName, info.RecordDate)
                End If
            Next
            ' The set is replaced, not merged, so only the latest batch is remembered. For
            ' example, {a,b} writes a and b, then {b,c} writes only c, then {a} writes a again.
            LogRecordsWritten = New HashSet(Of Object)(logData.Cast(Of Object)())
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' When logging is on (RadioButtonFull), appends one row "Date and Time", "Description",
    ''' "Ticker(s)" below the last record of the log sheet, which is created with these headers.
    ''' </summary>
    Private Function ViewOneRecordLogToSheet(ByRef strRecord As String, Optional ByVal strTickers As String = Nothing, Optional ByVal recordDate As Date = Nothing) As Boolean
        ' With full logging off, nothing is written and the result is False.
        If Not My.Settings.RadioButtonFull Then Return False
        Try
            Dim logSheetName As String = CreateSheetName(My.Settings.LogSheetName)
            ' An omitted Date parameter arrives as Date.MinValue, which equals Nothing. Both that
            ' and an explicit MinValue are replaced by the current time.
            If recordDate = Nothing Then recordDate = Date.Now
            With MyExcelProperties.MyExcel.Worksheets(logSheetName)
                ' The header test reads the cell at addressOutput, while the headers themselves
                ' always go to A1:C1.
                If String.IsNullOrEmpty(CStr(.Range(addressOutput).Value)) Then
                    .Range("A1:C1").Value = New Object() {"Date and Time", MLString.ml_string(52, "Description"), MLString.ml_string(53, "Ticker(s)")}
                End If
                Dim iRow As Integer = 2
                ' Rescans column A from row 2 on every call, so the cost grows with the log. The
                ' new row lands at the first empty date cell, which may be a gap rather than the
                ' end.
                While Not String.IsNullOrEmpty(CStr(.Cells(iRow, 1).Value))
                    iRow += 1
                End While
                .Range("A" & iRow & ":C" & iRow).Value = New Object() {recordDate, strRecord, strTickers}
                ' Entry i of NumberFormatLogFields formats column i+1 of the new row only; entry 0
                ' formats the date in column A.
                For iField As Integer = 0 To NumberFormatLogFields.Count - 1
                    .Cells(iRow, iField + 1).NumberFormat = NumberFormatLogFields(iField)
                Next
            End With
            Return True
        Catch ex As Exception
            ' Any failure, such as a missing log sheet, yields False instead of an error.
            Return False
        End Try
    End Function
#End Region

#Region " Methods "

    ''' <summary>
    ''' Probes writability by putting a lone apostrophe, Excel's text prefix, into addressOutput on
    ''' the first worksheet. This overwrites whatever that cell held. It returns True only if the
    ''' write raised no exception.
    ''' </summary>
    Private Function CheckWriteToExcelRange() As Boolean
        Dim boolNoError As Boolean = False

        Try
            MyExcelProperties.MyExcel.Worksheets(1).Range(addressOutput) = "'"
            boolNoError = True
        Catch ex As Exception
            ' Resets the VB Err object, which the Catch block fills in.
            Err.Clear()
            boolNoError = False
        End Try

        Return boolNoError
    End Function


    ''' <summary>
    ''' Builds an entry from an apostrophe, the current date-time, a line break and the exception
    ''' text, then adds it to ListException.
    ''' </summary>
    Private Sub AddRecordToMasException(ByVal strException As String)
        Try

            Dim str As String = "'" & Date.Now.ToString & vbNewLine
            str &= strException

            ListException.Add(str)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Formats the columns of the output range that hold ask, bid, last, change or percent change.
    ''' Each column's range runs from the range's first row down LimitNumberOfRowsTo rows.
    ''' </summary>
    Private Sub RunFormatConditionsVerticalSheet(ByRef SheetName As String, ByRef addressOutputRange As String, ByRef ListColumsOutputs As List(Of rEnums.NaneFields), ByRef LimitNumberOfRowsTo As Int32)

        Try
            Dim columnOffset As Int32 = 0
            Dim barColor As Int32 = 13012579
            Dim AddressCellFormatConditions As String = Nothing

            With MyExcelProperties.MyExcel.Worksheets(SheetName)

                ' Field Columns to display Actual
                If Not ListColumsOutputs Is Nothing Then
                    columnOffset = 0
                    ' Every field advances columnOffset by one column, formatted or not, so the list
                    ' order must match the column order on the sheet. For example, {symbol,
                    ' name, ask} puts ask at offset 2.
                    For Each field As rEnums.NaneFields In ListColumsOutputs
                        Select Case field
                            Case rEnums.NaneFields._ask
                            Case rEnums.NaneFields._bid
                            Case rEnums.NaneFields._last
                            Case rEnums.NaneFields._change
                            Case rEnums.NaneFields._percentchange
                            Case Else
                                columnOffset += 1
                                Continue For
                        End Select

                        ' Cells is relative to the range's top-left cell and may reach past the
                        ' range. For example, with "B5", offset 2 and a limit of 10, the result is
                        ' the relative address "D5:D14".
                        AddressCellFormatConditions = .Range(addressOutputRange).Cells(1, columnOffset + 1).Address(False, False) & ":" & .Range(addressOutputRange).Cells(LimitNumberOfRowsTo, columnOffset + 1).Address(False, False)

                        Select Case field
                            Case rEnums.NaneFields._ask
                                barColor = 2668287
                                FormatConditionsColorRange(SheetName, AddressCellFormatConditions, barColor)

                            Case rEnums.NaneFields._bid
                                barColor = 8061142
                                FormatConditionsColorRange(SheetName, AddressCellFormatConditions, barColor)

                            Case rEnums.NaneFields._last
                                barColor = 15698432
                                FormatConditionsColorRange(SheetName, AddressCellFormatConditions, barColor)

                            ' Change columns get arrows rather than bars, since their sign and
                            ' size matter more than length.
                            Case rEnums.NaneFields._change, rEnums.NaneFields._percentchange
                                FormatConditionsIconColorRange(SheetName, AddressCellFormatConditions)

                            Case Else
                                barColor = 8700771
                                FormatConditionsColorRange(SheetName, AddressCellFormatConditions, barColor)

                        End Select

                        ' Keeps the offset in step with the sheet column after a formatted field,
                        ' matching the skip branch above.
                        columnOffset += 1
                    Next
                End If

            End With

        Catch ex As System.Runtime.InteropServices.COMException

            ' Because the loop sits inside the Try, any COM error abandons formatting for the
            ' remaining columns. For the first code nothing more happens; for the second the
            ' thread pauses 100 ms before returning, with no retry.
            Select Case ex.ErrorCode

                Case -2147417846

                Case -2146777998
                    System.Threading.Thread.Sleep(100)

            End Select

            Err.Clear()
        End Try

    End Sub


#End Region

End Class
