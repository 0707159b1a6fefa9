' Prepares the layout of the quote table and writes rows to worksheets through Excel interop.
' CreateMasViewANDMasField turns the "1" flags in _CheckedListBoxFieldOutputs into the shared
' arrays MasView and MasField and the parallel lists ListNumberFormats and ListColumnFormatChange,
' so column i of MasView, MasField(i) and ListNumberFormats(i) all describe the same field. Row
' labels come from MasFieldPosition, so it must be filled before that call. InvokeVerticalData
' appends one row per cVerticall item on each call, or rolls a block once a row limit is reached,
' and CreateSheetName makes sure a named sheet exists in the active workbook.
Imports System.Runtime.InteropServices
Imports EXCEL = Microsoft.Office.Interop.Excel
Imports EncryptData
Imports System.Collections.ObjectModel

Partial Public Class DownloaderRealTime
    ''' <summary>
    ''' Rebuilds the table arrays and format lists from scratch on each call. It returns no value,
    ''' and an error only shows a message box, leaving the arrays in whatever state they had
    ''' reached. With flags "10110" and four titles, positions 1, 3 and 4 are chosen, iView ends at
    ''' 2 and three columns are made.
    ''' </summary>
    Private Function CreateMasViewANDMasField(ByRef rowCount As Integer)
        Try
            Dim iView = -1
            Dim iField = -1
            Dim RowCounter = 0
            Dim l = Len(_CheckedListBoxFieldOutputs)
            For j = 1 To l
                If Mid(_CheckedListBoxFieldOutputs, j, 1) = "1" Then
                    ' Flags past the end of _ArrayColumnTitle are ignored, so a longer flag string
                    ' cannot add columns.
                    If j <= _ArrayColumnTitle.Count Then
                        iView = iView + 1
                    End If
                End If
            Next
            ' Row 0 holds the column titles and rows 1..rowCount hold the data. iView is the last
            ' selected column index, not the count.
            ReDim MasView(rowCount, iView)
            ReDim MasField(iView)
            Dim sNumberFormat As String
            ' With _DecimalPlaceFormat = 2 this gives "# ### ### ##0.00", and with 0 "# ### ### ##0".
            sNumberFormat = ("# ### ### ##0." + New String("0"c, _DecimalPlaceFormat)).TrimEnd("."c)
            ' Both lists are cleared here and rebuilt in column order. Every chosen column adds
            ' exactly one format, because Case Else covers any field not named above.
            ListNumberFormats.Clear()
            ListColumnFormatChange.Clear()
            For k = 1 To l
                If k <= _ArrayColumnTitle.Count Then
                    If Mid(_CheckedListBoxFieldOutputs, k, 1) = "1" Then
                        iField = iField + 1
                        MasView(RowCounter, iField) = _ArrayColumnTitle(k - 1)
                        MasField(iField) = IndexNameFieldColumn(_ArrayColumnFieldTitle(k - 1))
                        Select Case MasField(iField)
                            Case NaneFields._name, NaneFields._fivtytwoweekrange, NaneFields._marketcap,
                                    NaneFields._daysrange, NaneFields._fullname, NaneFields._exchange,
                                NaneFields._divyield, NaneFields._contractRange, NaneFields._netAssets,
                                  NaneFields._yield
                                ListNumberFormats.Add("General")
                            Case NaneFields._ticker, NaneFields._quotekdate, NaneFields._tradetime
                                ListNumberFormats.Add("[$-F400]h:mm:ss AM/PM")
                            Case NaneFields._expireDate
                                ListNumberFormats.Add("[$-409]dd-MMM-yyyy;@")

                            Case NaneFields._systemtime
                                ListNumberFormats.Add("[$-F400]h:mm:ss AM/PM")

                            Case NaneFields._ask, NaneFields._bid, NaneFields._last, NaneFields._open, NaneFields._high,
                                 NaneFields._low, NaneFields._pe, NaneFields._oneyeartargetprice, NaneFields._previousclose,
                                 NaneFields._openInterest, NaneFields._strike, NaneFields._indexValue, NaneFields._prevSettlement,
                                 NaneFields._nav
                                ListNumberFormats.Add(sNumberFormat)
                            Case NaneFields._change, NaneFields._percentchange, NaneFields._eps
                                ' This uses two Excel format sections: positives show "+ " and
                                ' negatives show "- " with the absolute value. Zero falls in the
                                ' first section, so it shows as "+ 0.00" when two decimals are
                                ' set.
                                ListNumberFormats.Add("+ " + sNumberFormat + ";- " + sNumberFormat)
                                ' Only change, percent change and EPS columns are listed here, by
                                ' their column index in MasView.
                                ListColumnFormatChange.Add(iField)
                            Case NaneFields._asksize, NaneFields._bidsize, NaneFields._volume, NaneFields._avgvolume, NaneFields._netAssetValue,
                                     NaneFields._sharesOut
                                ListNumberFormats.Add("### ### ### ### ##0")
                            Case Else
                                ListNumberFormats.Add("General")
                        End Select
                    End If
                End If
            Next
            Dim hsPosKey As String
            For Each de As DictionaryEntry In MasFieldPosition

                ' Each key is a row label and its value a zero-based data row; the +1 skips the
                ' title row, so position 0 lands in row 1. The order of the entries does not
                ' matter, because the row comes from the value.
                RowCounter = de.Value
                hsPosKey = de.Key
                MasView(RowCounter + 1, 0) = hsPosKey
            Next

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "RTQuotesXL")
        End Try
    End Function

    ''' <summary>
    ''' Pushes each cVerticall's OutputValues to its sheet. A limit of zero or less means rows are
    ''' appended without end.
    ''' </summary>
    Private Sub InvokeVerticalData()
        Try
            If VerticalDataCollection Is Nothing Then Exit Sub
            Dim index As Integer
            Dim indexField As Integer
            Dim m As Integer
            Dim v As Integer
            Dim MasValue
            Dim MasOutput(,) As Object
            For Each s As cVerticall In VerticalDataCollection
                If LimitNumberOfRowsTo > 0 Then

                    ' At or below the limit, one row is written at AddressOutputValue and the next
                    ' address is computed from the advanced RowOutput, so each successful write
                    ' moves down one row.
                    If s.RowOutput <= LimitNumberOfRowsTo Then
                        If OutputToSheetExcel(s.OutputSheetName, s.OutputValues, s.AddressOutputValue) = True Then
                            s.RowOutput += 1
                            s.AddressOutputValue = ReturnAddressOutputVerticallTable(s.RowOutput, s.ColumnsOutput - 1, 0)
                        Else
                            System.Windows.Forms.Application.DoEvents()
                            ' A failed write stops the whole pass, so later items in the
                            ' collection are not written this time. Pending Windows messages are
                            ' processed before leaving.
                            Exit Sub
                        End If


                    Else
                        MasValue = MyExcelProperties.MyExcel.Worksheets(s.OutputSheetName).Range(s.InputAddressRange).Value

                        ' Range.Value gives a 1-based array, while MasOutput is 0-based with one
                        ' extra row and the same column count. For a 3x4 block, MasOutput is 4x4:
                        ' rows 0 to 2 get the old cells and row 3 gets the new values.
                        ReDim MasOutput(UBound(MasValue, 1), UBound(MasValue, 2) - 1)
                        index = 0
                        For m = LBound(MasValue, 1) To UBound(MasValue, 1)
                            indexField = 0
                            For v = LBound(MasValue, 2) To UBound(MasValue, 2)
                                If (Not MasValue(m, v) Is Nothing) Then
                                    MasOutput(index, indexField) = MasValue(m, v)
                                End If
                                indexField = indexField + 1
                            Next
                            index += 1
                        Next

                        indexField = 0
                        ' OutputValues must fit within the block's column count; otherwise the
                        ' index error is caught below and logged.
                        For v = LBound(s.OutputValues) To UBound(s.OutputValues)
                            If (Not s.OutputValues(v) Is Nothing) Then
                                MasOutput(index, indexField) = s.OutputValues(v)
                            End If
                            indexField = indexField + 1
                        Next
                        If OutputRangeToSheetExcel(s.OutputSheetName, MasOutput, s.OutputAddressRange) = False Then
                            System.Windows.Forms.Application.DoEvents()
                            Exit Sub
                        End If
                    End If

                Else
                    If OutputToSheetExcel(s.OutputSheetName, s.OutputValues, s.AddressOutputValue) = True Then
                        s.RowOutput += 1
                        s.AddressOutputValue = ReturnAddressOutputVerticallTable(s.RowOutput, s.ColumnsOutput - 1, 0)
                    Else
                        System.Windows.Forms.Application.DoEvents()
                        Exit Sub
                    End If
                End If

            Next
        Catch ex As Exception
            ' Errors are recorded through AddRecordToMasException rather than shown in a dialog.
            AddRecordToMasException(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Returns SheetName unchanged when it is empty or when an error occurs, since the result is
    ''' set before the Try.
    ''' </summary>
    Private Function CreateSheetName(ByRef SheetName As String) As String
        CreateSheetName = SheetName
        Try
            Dim SheetExists As Boolean = False
            Dim WorkSheetName As String = Nothing
            If Len(SheetName) > 0 Then

                With MyExcelProperties.MyExcel.ActiveWorkbook
                    WorkSheetName = SheetName
                    SheetExists = False
                    With .Worksheets
                        For i As Integer = 1 To .Count
                            ' Sheet names compare case-insensitively, as in Excel, so "data" finds
                            ' "Data" instead of adding a clashing sheet.
                            If StrComp(.Item(i).Name.ToString(), WorkSheetName, CompareMethod.Text) = 0 Then
                                SheetExists = True
                                Exit For
                            End If
                        Next

                        If SheetExists = True Then
                            WorkSheetName = SheetName
                        Else
                            ' A sheet is added only when no case-insensitive match was found, and
                            ' it takes the requested name.
                            .Add.Name = WorkSheetName
                        End If
                    End With
                End With
                ' When a match exists, the returned name is the caller's spelling, not the
                ' existing sheet's casing.
                CreateSheetName = WorkSheetName
            End If
        Catch ex As Exception
            MsgBox("Procedure 'CreateSheetName' " + ex.Message, MsgBoxStyle.OkOnly, "RTQuotesXL")
        End Try

    End Function
End Class
