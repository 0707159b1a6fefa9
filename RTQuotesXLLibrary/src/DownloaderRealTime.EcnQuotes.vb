' Copies ECN real-time quotes into the shared MasView grid and into per-ticker vertical output
' blocks, pushes the grid and the log queue to the Excel sheet, and picks Excel number formats per
' field kind. ModifyMasYahooEcnDataBuffer finds each ticker's row through MasFieldPosition and
' column kinds through MasField, and passes tickers that have a vertical block on to
' ModifyVerticalMasYahooEcnDataBuffer. InvokeSnapShotDataBuffer builds MasView on the first call,
' while FlagFirst is set, and fills it on every call before drawing it. It also checks
' stopProcessValue before writing the grid. All three data methods swallow exceptions.
Imports ObviLin.Api.Data
Imports ML = MlRuntime.InteropServices
Imports ObviLin.Api.Settings
Imports ObviLin
Imports RTQuotesXLLibrary.DownloaderHelper
Imports ObviLin.Enums
Imports EncryptData
Imports System.ComponentModel
Imports RTQuotesXLLibrary.rEnums

Partial Public Class DownloaderRealTime
    ''' <summary>
    ''' Tickers missing from MasFieldPosition, and null entries in the list, are skipped. The value
    ''' returned is item, which is never assigned, so callers get Nothing. An exception ends the
    ''' loop: rows already written stay, and later tickers are left untouched.
    ''' </summary>
    Private Function ModifyMasYahooEcnDataBuffer(ByRef list As ArrayList) As Object
        Dim item As System.Object = Nothing
        Dim OutputTickerName As String
        Dim j As Integer
        Dim verticalCount As Integer
        Try
            j = -1
            ' Read once before the loop, so it does not change while the list is processed.
            verticalCount = VerticalDataCollection.Count
            For Each ecnData As YahooECNRealTimeData In list
                If ecnData Is Nothing Then Continue For
                OutputTickerName = ecnData.TickerName
                Dim row As Integer = -1
                If MasFieldPosition.ContainsKey(OutputTickerName) Then
                    ' The stored position is shifted by one, so position 0 writes to MasView row 1
                    ' and row 0 is never written here.
                    row = MasFieldPosition(OutputTickerName) + 1
                End If
                If row > -1 Then
                    ' With no quote, the row keeps its previous values and the vertical block is
                    ' not updated either.
                    If ecnData.Quote Is Nothing Then Continue For
                    For j = 0 To MasField.Length - 1
                        Select Case MasField(j)
                            Case rEnums.NaneFields._ticker
                                ' Ticker and quote-date cells, and any kind not listed, keep
                                ' whatever MasView already holds in that cell.
                                Continue For
                            Case rEnums.NaneFields._quotekdate
                                Continue For
                            Case rEnums.NaneFields._name
                                MasView(row, j) = OutputTickerName
                            Case rEnums.NaneFields._ask
                                MasView(row, j) = ecnData.Quote.Ask
                            Case rEnums.NaneFields._asksize
                                MasView(row, j) = ecnData.Quote.AskSize
                            Case rEnums.NaneFields._bid
                                MasView(row, j) = ecnData.Quote.Bid
                            Case rEnums.NaneFields._bidsize
                                MasView(row, j) = ecnData.Quote.BidSize
                            Case rEnums.NaneFields._change
                                MasView(row, j) = ecnData.Quote.Change
                            Case rEnums.NaneFields._fullname
                                MasView(row, j) = ecnData.Quote.FullName
                            Case rEnums.NaneFields._last
                                MasView(row, j) = ecnData.Quote.Last
                            Case rEnums.NaneFields._percentchange
                                MasView(row, j) = ecnData.Quote.PercentChange
                            Case rEnums.NaneFields._tradetime
                                MasView(row, j) = ecnData.Quote.TradeTime
                            Case rEnums.NaneFields._systemtime
                                ' System time is the date of this ticker's request-finished log
                                ' record. It falls back to the current time when there
                                ' is no such record.
                                Dim objLog As LogInfo = _mainLoader.Manager.Log.GetRecordByTickerNameAndErrorCode(OutputTickerName, LogEvent.RequetFinished)
                                If objLog IsNot Nothing Then
                                    MasView(row, j) = objLog.RecordDate
                                Else
                                    MasView(row, j) = Date.Now
                                End If
                            Case Else
                                Continue For
                        End Select
                    Next

                    ' A zero value skips the per-ticker lookup.
                    If verticalCount > 0 AndAlso CheckKeyVerticalDataCollection(OutputTickerName) Then
                        ModifyVerticalMasYahooEcnDataBuffer(ecnData)
                    End If
                End If
            Next
        Catch Ex As Exception

        End Try
        Return item
    End Function
    ''' <summary>
    ''' Builds a fresh array for every call and replaces OutputValues as a whole. Unlike the main
    ''' grid, skipped kinds (ticker, quote date, unlisted) end up as Nothing, not as their old
    ''' value. Quote is not null-checked here; the caller checks it. A null Quote, or a
    ''' ListColumnsOutput shorter than ColumnsOutput, throws. The exception is swallowed and
    ''' OutputValues stays as it was.
    ''' </summary>
    Private Sub ModifyVerticalMasYahooEcnDataBuffer(ByRef item As YahooECNRealTimeData)
        Try
            If item Is Nothing Then Return
            Dim OutputTickerName As String = item.TickerName
            If CheckKeyVerticalDataCollection(OutputTickerName) = False Then Return
            Dim ColumnsOutput As Integer = VerticalDataCollection(OutputTickerName).ColumnsOutput
            Dim listcolumns As List(Of NaneFields) = VerticalDataCollection(OutputTickerName).ListColumnsOutput
            ' ColumnsOutput 3 gives indexes 0 to 2; ColumnsOutput 0 gives an empty array, which
            ' still replaces the old values.
            Dim outputValues(0 To ColumnsOutput - 1)
            For j = 0 To outputValues.Length - 1
                Select Case listcolumns(j)
                    Case rEnums.NaneFields._ticker
                        Continue For
                    Case rEnums.NaneFields._quotekdate
                        Continue For
                    Case rEnums.NaneFields._name
                        outputValues(j) = OutputTickerName
                    Case rEnums.NaneFields._ask
                        outputValues(j) = item.Quote.Ask
                    Case rEnums.NaneFields._asksize
                        outputValues(j) = item.Quote.AskSize
                    Case rEnums.NaneFields._bid
                        outputValues(j) = item.Quote.Bid
                    Case rEnums.NaneFields._bidsize
                        outputValues(j) = item.Quote.BidSize
                    Case rEnums.NaneFields._change
                        outputValues(j) = item.Quote.Change
                    Case rEnums.NaneFields._fullname
                        outputValues(j) = item.Quote.FullName
                    Case rEnums.NaneFields._last
                        outputValues(j) = item.Quote.Last
                    Case rEnums.NaneFields._percentchange
                        outputValues(j) = item.Quote.PercentChange
                    Case rEnums.NaneFields._tradetime
                        outputValues(j) = item.Quote.TradeTime
                    Case rEnums.NaneFields._systemtime
                        ' Uses the same rule as the main grid: the date of the request-finished
                        ' log record, or Date.Now.
                        Dim objLog As LogInfo = _mainLoader.Manager.Log.GetRecordByTickerNameAndErrorCode(OutputTickerName, LogEvent.RequetFinished)
                        If objLog IsNot Nothing Then
                            outputValues(j) = objLog.RecordDate
                        Else
                            outputValues(j) = Date.Now
                        End If
                    Case Else
                        Continue For
                End Select
            Next
            VerticalDataCollection(OutputTickerName).OutputValues = outputValues
        Catch Ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Screen updating is switched off first and switched back on at every exit, including the
    ''' stop-flag returns and the catch. Excel is therefore never left frozen by this method.
    ''' </summary>
    Private Sub InvokeSnapShotDataBuffer(ByRef list As ArrayList)
        Try
            RTQuotesXLManager.ExcelScreenUpdating(False)
            ' Checked before any sheet output, so a stop request writes neither log nor data.
            If stopProcessValue Then
                RTQuotesXLManager.ExcelScreenUpdating(True)
                Return
            End If
            Dim SourceLog As ArrayList = _mainLoader.Manager.Log.GetLogQueue
            Dim RangeTitleSource As String = MLString.ml_string(50, "Data source: ") & TitleSourceOfData
            If SourceLog IsNot Nothing Then
                ' The log queue is written even when list is Nothing.
                ViewLogDataToSheet(SourceLog)
            End If
            If list IsNot Nothing Then
                If FlagFirst Then
                    ' On the first call the grid is dropped and rebuilt with one entry per ticker
                    ' in MasFieldPosition. FlagFirst is then cleared, so later calls reuse the
                    ' same grid and only overwrite its cells.
                    MasView = Nothing
                    CreateMasViewANDMasField(MasFieldPosition.Count)
                    FlagFirst = False
                    ModifyMasYahooSnapShotDataBuffer(list)
                Else
                    ModifyMasYahooSnapShotDataBuffer(list)
                End If
                ' Checked again after filling, so a stop raised while the buffer was being filled
                ' skips drawing.
                If stopProcessValue Then
                    RTQuotesXLManager.ExcelScreenUpdating(True)
                    Return
                End If
                ViewDataToSheetExcel(OutputSheetName, MasView, addressOutput, RangeTitleSource)
                If VerticalDataCollection.Count > 0 Then
                    InvokeVerticalData()
                End If
                ' Lets pending messages be handled between refreshes.
                Application.DoEvents()
            End If
            RTQuotesXLManager.ExcelScreenUpdating(True)
        Catch Ex As Exception
            RTQuotesXLManager.ExcelScreenUpdating(True)
        End Try
    End Sub

    ''' <summary>
    ''' Maps a field kind to an Excel number-format string. Kinds not listed in the Select fall
    ''' through to the initial "General".
    ''' </summary>
    Private Function ReturnNumberFormatsField(ByRef indexField As NaneFields) As String
        ReturnNumberFormatsField = "General"
        ' For example, _DecimalPlaceFormat 2 gives "# ### ### ##0.00" and 0 gives "# ### ### ##0".
        ' A negative value makes New String throw.
        Dim fmt As String = ("# ### ### ##0." & New String("0"c, _DecimalPlaceFormat)).TrimEnd("."c)
        Select Case indexField
            Case NaneFields._name, NaneFields._fivtytwoweekrange, NaneFields._marketcap, NaneFields._daysrange, NaneFields._fullname
                ReturnNumberFormatsField = "General"
            Case NaneFields._quotekdate
                ReturnNumberFormatsField = "[$-F400]h:mm:ss AM/PM"
            ' Price-like fields use the grouped format with _DecimalPlaceFormat decimals, for
            ' example 1234.5 shown with two decimals.
            Case NaneFields._ask, NaneFields._bid, NaneFields._last, NaneFields._open, NaneFields._high, NaneFields._low, NaneFields._pe, NaneFields._oneyeartargetprice, NaneFields._previousclose
                ReturnNumberFormatsField = fmt
            Case NaneFields._divyield
                ReturnNumberFormatsField = "General"
            Case NaneFields._change,
            NaneFields._percentchange,
                NaneFields._eps
                ' Two sections joined by a semicolon. In Excel the first section applies to
                ' positive values and zero, the second to negatives. With 2 decimals, 1.5 shows as
                ' "+ 1.50" and -1.5 shows as "- 1.50".
                ReturnNumberFormatsField = "+ " & fmt & ";- " & fmt
            Case NaneFields._asksize,
                NaneFields._bidsize,
                NaneFields._volume,
                NaneFields._avgvolume
                ' Size and volume fields are always shown as whole numbers with digit grouping,
                ' whatever _DecimalPlaceFormat holds.
                ReturnNumberFormatsField = "### ### ### ### ##0"
            Case NaneFields._tradetime
                ' Trade time and system time share the quote-date time format.
                ReturnNumberFormatsField = "[$-F400]h:mm:ss AM/PM"
            Case NaneFields._systemtime
                ReturnNumberFormatsField = "[$-F400]h:mm:ss AM/PM"
        End Select
    End Function
    ''' <summary>
    ''' True only for change and percent change. EPS gets the signed format above but is not flagged
    ''' here.
    ''' </summary>
    Private Function ReturnFormatsChangeField(ByRef indexField As NaneFields) As Boolean
        ReturnFormatsChangeField = False
        Select Case indexField
            Case NaneFields._change,
                NaneFields._percentchange
                ReturnFormatsChangeField = True
            Case Else
                ReturnFormatsChangeField = False
        End Select
    End Function

End Class
