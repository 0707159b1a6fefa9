' Drives an Excel quotes add-in: checks registration or trial state, rebuilds a download
' configuration from the active workbook's output sheet, shows a settings form and hands the
' result to a DownloaderRealTime that fills the sheets. Shared parallel arrays pair each data
' source's column headers with its field keys, and most helpers translate between three forms of
' the same settings: grid views, strings of "1"/"0" flags (one per header), and ticker records
' shaped "TICKER:key<TAB>column<TAB>state;…". LoadAllConstantLanguage must run before anything
' that reads the text fields, because they start as Nothing and the workbook parsing compares
' sheet text against them. One downloader is held per manager, and StartRealTime aborts the old
' one before creating the next.
Imports System.Collections
Imports Microsoft.Win32
Imports System.Drawing
Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports ObviLin.Enums
Imports AboutLibrary
Imports Microsoft.VisualBasic.FileIO
Imports RTQuotesXLLibrary.rEnums
Imports Excel = Microsoft.Office.Interop.Excel


Public Class RTQuotesXLManager

    ''' <summary>
    ''' Filled by LoadAllConstantLanguage with the four localized table-style names, in the same
    ''' order as the IndexTableStil values, so an enum value can index it directly.
    ''' </summary>
    Public Shared ArrayTableStill() As String

    Public Const TitleProject As String = "RTQuotesXL"

    ''' <summary>
    ''' Shared across all instances, so constructing a manager with a culture changes the language
    ''' seen by every other instance too.
    ''' </summary>
    Private Shared globalLanguageValue As System.Globalization.CultureInfo
    ''' <summary>
    ''' Handed, together with GroupNameProduct, to the cReg registration checker and to both
    ''' registration forms in RunRegistration.
    ''' </summary>
    Private secredIDstring As String = "<REGISTRATION_SECRET>"

    Public Shared Property GlobalLanguage As System.Globalization.CultureInfo
        Get
            Return globalLanguageValue
        End Get
        Set(value As System.Globalization.CultureInfo)
            globalLanguageValue = value
        End Set
    End Property

    ''' <summary>
    ''' Header text of the ticker column; the first entry of every header array. LoadCheckedListBox
    ''' always checks it, and SaveShortDataGridViewToArrayList leaves it out of the saved field
    ''' list.
    ''' </summary>
    Public Shared textTicker As String = "Ticker"
    ''' <summary>
    ''' Field key of the ticker column; the first entry of every field-key array, paired with
    ''' textTicker.
    ''' </summary>
    Public Shared FieldTicker As String = "name"
    ''' <summary>
    ''' Header of the last column in every header array; LoadCheckedListBox always checks it, like
    ''' textTicker.
    ''' </summary>
    Public Shared textSystemTime As String = "System Time"
    Public Shared FieldSystemTime As String = "systemtime"

    ''' <summary>
    ''' Headers for the 15-minute source, 20 entries. ReturnNameField and ReturnNameColumnField
    ''' translate between this array and ArrayYahoo15MFields by shared index, and the flag strings
    ''' for this source have one character per entry, so both arrays must keep the same length and
    ''' order.
    ''' </summary>
    Public Shared ArrayYahoo15M() As String = New String() {textTicker, "Full Name", "Last Trade", "Bid", "Ask", "High", _
                                                            "Low", "Eps", "Change", "Change%", "Exchange", "52 week Range", _
                                                            "Market Cap", "1 yr Target Price", "Open", "PE", "Previous Close", _
                                                            "Volume", "Trade Time", textSystemTime}
    ''' <summary>
    ''' Field keys that ticker records store for the 15-minute source; entry i is the key for header
    ''' i of ArrayYahoo15M.
    ''' </summary>
    Public Shared ArrayYahoo15MFields() As String = New String() {FieldTicker, "fullname", "last", "bid", "ask", _
                                                                  "high", "low", "eps", "change", "percentchange", _
                                                                  "exchange", "fivtytwoweekrange", "marketcap", "oneyeartargetprice", _
                                                                  "open", "pe", "previousclose", "volume", "quotekdate", FieldSystemTime}
    ''' <summary>
    ''' Summary-source headers, 33 entries, index-aligned with ArrayYahooSummaryQuotesFields.
    ''' </summary>
    Public Shared ArrayYahooSummaryQuotes() As String = New String() {textTicker, "Full name", "Last", "Bid", "Bid size", "Ask", _
                                                                      "Ask size", "Change", "Change%", "Prev Close", "Open", _
                                                                      "High", "Low", "Volume", "Avg Volume", "1y Target Price", _
                                                                      "Day's Range", "52wk Range", "Market Cap", "P/E", "EPS", _
                                                                      "Div yield", "Contract Range", "Expire Date", "Open Interest", _
                                                                      "Strike", "Index Value", "Nav", "Net Assets", _
                                                                      "Net Asset Value", "Yield", "Trade Time", textSystemTime}
    ''' <summary>
    ''' Field keys for the summary source, in the same order as its headers.
    ''' </summary>
    Public Shared ArrayYahooSummaryQuotesFields() As String = New String() {FieldTicker, "fullname", "last", "bid", "bidsize", "ask", _
                                                                            "asksize", "change", "percentchange", "previousclose", "open", _
                                                                            "high", "low", "volume", "avgvolume", "oneyeartargetprice", _
                                                                             "daysrange", "fivtytwoweekrange", "marketcap", "pe", "eps", _
                                                                            "divyield", "contractRange", "expireDate", "openInterest", "strike", _
                                                                            "indexValue", "nav", "netAssets", "netAssetValue", "yield", _
                                                                            "tradetime", FieldSystemTime}

    ''' <summary>
    ''' Order-book headers, 11 entries, index-aligned with ArrayYahooOrderBookQuotesFields.
    ''' </summary>
    Public Shared ArrayYahooOrderBookQuotes() As String = New String() {textTicker, "Full name", "Last", "Bid", "Bid size", "Ask", _
                                                                            "Ask size", "Change", "Change%", "Trade Time", textSystemTime}
    ''' <summary>
    ''' Field keys for the order-book source.
    ''' </summary>
    Public Shared ArrayYahooOrderBookQuotesFields() As String = New String() {FieldTicker, "fullname", "last", "bid", "bidsize", "ask", _
                                                                              "asksize", "change", "percentchange", "tradetime", FieldSystemTime}

    ''' <summary>
    ''' MSN Money headers, 15 entries, index-aligned with ArrayMSNMoneySnapShotDataFields.
    ''' </summary>
    Public Shared ArrayMSNMoneySnapShotData() As String = New String() {textTicker, "Full name", "Last", "Previous Close", "High", _
                                                                        "Low", "Volume", "Change", "Change%", "52wk Range", _
                                                                        "Market Cap", "EPS", "P/E", "Shares Out", textSystemTime}

    ''' <summary>
    ''' Field keys for the MSN Money source.
    ''' </summary>
    Public Shared ArrayMSNMoneySnapShotDataFields() As String = New String() {FieldTicker, "fullname", "last", "previousclose", "high", _
                                                                              "low", "volume", "change", "percentchange", "fivtytwoweekrange", _
                                                                              "marketcap", "eps", "pe", "sharesOut", FieldSystemTime}

    ''' <summary>
    ''' Alpha Vantage time-series headers, 8 entries, index-aligned with
    ''' ArrayAlphavantageSnapShotDataFields.
    ''' </summary>
    Public Shared ArrayAlphavantageSnapShotData() As String = New String() {textTicker, "Time Stamp", "Open", "High", "Low", "Close", _
                                                                          "Volume", textSystemTime}
    ''' <summary>
    ''' Field keys for the Alpha Vantage time-series source.
    ''' </summary>
    Public Shared ArrayAlphavantageSnapShotDataFields() As String = New String() {FieldTicker, "timeStamp", "open", "high", "low", "close", _
                                                                                  "volume", FieldSystemTime}

    ''' <summary>
    ''' Batch real-time headers, 5 entries, index-aligned with ArrayAVBatchRealTimeDataFields.
    ''' </summary>
    Public Shared ArrayAVBatchRealTimeData() As String = New String() {textTicker, "Time Stamp", "Price", "Volume", textSystemTime}
    ''' <summary>
    ''' Field keys for the batch real-time source.
    ''' </summary>
    Public Shared ArrayAVBatchRealTimeDataFields() As String = New String() {FieldTicker, "timeStamp", "price", "volume", FieldSystemTime}

    ''' <summary>
    ''' Declared without a type, so these four hold Object; LoadAllConstantLanguage stores the
    ''' localized style names here and copies them into ArrayTableStill.
    ''' </summary>
    Public Shared TableStillBlue = Nothing
    Public Shared TableStillGreen = Nothing
    Public Shared TableStillYellow = Nothing
    Public Shared TableStillNone = Nothing
    ''' <summary>
    ''' The text fields from here down stay Nothing until LoadAllConstantLanguage runs. Several
    ''' carry a 'TEXTREPLICATE' token marking where a value goes.
    ''' </summary>
    Public Shared TextCheckedListAll As String
    Public Shared TextUnCheckedListAll As String
    Public Shared TextErrorField As String = Nothing
    Public Shared TextRegistrationsuccessfull As String = Nothing
    Public Shared TextRegistrationError As String = Nothing
    Public Shared TextRegisteredTo As String = Nothing
    Public Shared TextRegisteredEMail As String = Nothing
    Public Shared TextFileNotFound As String = Nothing
    Public Shared TextTrialExpired As String = Nothing
    Public Shared TextTrialPeriod As String = Nothing
    Public Shared TextCount As String = Nothing
    Public Shared TextNotFieldView As String = Nothing
    Public Shared TextErrorSymbolInName As String = Nothing
    Public Shared TextErrorTickerIsEmpty As String = Nothing
    Public Shared TextLogData As String = Nothing
    Public Shared textRequestStarted As String = Nothing
    Public Shared textRequetFinished As String = Nothing
    Public Shared textRequestTimeOuted As String = Nothing
    Public Shared textRequestCanceled As String = Nothing
    Public Shared textRequestAborted As String = Nothing
    Public Shared textDataError As String = Nothing
    Public Shared textConnectionError As String = Nothing
    Public Shared textResponseError As String = Nothing
    Public Shared textNoConnection As String = Nothing
    Public Shared textSourceOfData As String = Nothing
    Public Shared textYahooServerFree15mDelayedQuotes As String = Nothing
    Public Shared textYahooServerSummaryQuotes As String = Nothing
    Public Shared textYahooServerOrderBookQuotes As String = Nothing
    Public Shared textMSNMoneyServer As String = Nothing
    Public Shared textAlphavantageServer As String = Nothing
    Public Shared textUpdate As String = Nothing
    Public Shared textSek As String = Nothing
    Public Shared textStartProcess As String = Nothing
    Public Shared textStopProcess As String = Nothing
    Public Shared textUpdateProcess As String = Nothing
    Public Shared textDublicateTickersInList As String = Nothing
    Public Shared textImportListTickers As String = Nothing
    Public Shared textStatistick As String = Nothing
    Public Shared textExcelBlokirovka As String = Nothing
    Public Shared textExportListTickers As String = Nothing
    ''' <summary>
    ''' Set by LoadAllConstantLanguage to two descriptions and, below, one support link.
    ''' </summary>
    Public Shared ArrayCommentForTypeWebRequest() As String
    Public Shared ArrayLinkForWebRequest() As String = Nothing
    Public Shared textAlphavantageQuotes As String = Nothing
    Public Shared textAVBatchQuotes As String = Nothing


    ''' <summary>
    ''' Shared product name. It selects the registration data in cReg, names the version file in
    ''' RunAutoupdate and forms the registry key read by PathToFolderAllFiles.
    ''' </summary>
    Private Shared GroupNameProductValue As String

    ''' <summary>
    ''' Per-instance product group; RunRegistration copies it onto cReg and the registration forms,
    ''' but RunManager does not.
    ''' </summary>
    Private GroupProductValue As Long

    Public Shared Property GroupNameProduct As String
        Get
            Return GroupNameProductValue
        End Get
        Set(value As String)
            GroupNameProductValue = value
        End Set
    End Property

    Property GroupProduct As Long
        Get
            Return GroupProductValue
        End Get
        Set(value As Long)
            GroupProductValue = value
        End Set
    End Property

    ''' <summary>
    ''' True after a download has been launched through this manager; cleared when a form closes
    ''' without a start, when parsing fails or on StopRealTime.
    ''' </summary>
    Private StartProcessValue As Boolean

    Property StartProcess() As Boolean
        Get
            Return StartProcessValue
        End Get
        Set(value As Boolean)
            StartProcessValue = value
        End Set
    End Property

    ''' <summary>
    ''' The running downloader, if any. StartRealTime always aborts and releases the previous one
    ''' first, so a manager never drives two at once.
    ''' </summary>
    Private _mDownloaderRealTime As DownloaderRealTime
    Public Property mDownloaderRealTime As DownloaderRealTime
        Get
            Return _mDownloaderRealTime
        End Get
        Set(value As DownloaderRealTime)
            _mDownloaderRealTime = value
        End Set
    End Property


    ''' <summary>
    ''' Positions of the style names in ArrayTableStill; the two must keep the same order.
    ''' </summary>
    Public Enum IndexTableStil
        IndexTableStillBlue = 0
        IndexTableStillGreen = 1
        IndexTableStillYellow = 2
        IndexTableStillNone = 3
    End Enum

    ''' <summary>
    ''' Leaves the shared language untouched, so a culture set earlier stays in effect.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Writes the shared field, so the culture passed here applies to every manager instance, not
    ''' only this one.
    ''' </summary>
    Public Sub New(ByRef myGlobalLanguage As System.Globalization.CultureInfo)
        globalLanguageValue = myGlobalLanguage
    End Sub

    ''' <summary>
    ''' Fills every localized text from MLString.ml_string, each call giving a numeric id and an
    ''' English text; a few names, such as the data-source titles, stay fixed English. Callers run
    ''' it first because later code compares workbook text with these values, and the interval words
    ''' textUpdate and textSek are localized, so a title written under one language is read back
    ''' only with that language's texts.
    ''' </summary>
    Public Shared Sub LoadAllConstantLanguage()

        TextFileNotFound = "File not found:"
        TextErrorField = MLString.ml_string(162, "'TEXTREPLICATE' field is mandatory ")
        TextRegistrationsuccessfull = MLString.ml_string(61, "Thank you for registering our software!")
        TextRegistrationError = MLString.ml_string(62, "Sorry, your registration information is not valid!")
        TextRegisteredTo = MLString.ml_string(63, "Registered to:")
        TextRegisteredEMail = "EMail:"
        TextTrialExpired = MLString.ml_string(65, "Your trial period is expired! Please, register your copy product.")
        TextTrialPeriod = MLString.ml_string(66, "The application is running in trial mode. Days remaining:")
        TextCount = MLString.ml_string(126, "Total: ")

        TextNotFieldView = MLString.ml_string(68, "Please select output fields!")
        TextErrorSymbolInName = MLString.ml_string(163, "Not supported character 'TEXTREPLICATE'.")
        TextErrorTickerIsEmpty = MLString.ml_string(69, "Ticker field can not be empty!")
        TableStillBlue = MLString.ml_string(70, "Blue")
        TableStillGreen = MLString.ml_string(71, "Green")
        TableStillYellow = MLString.ml_string(72, "Yellow")
        TableStillNone = MLString.ml_string(59, "None")
        ' Rebuilt on each call, so the array follows the most recent language.
        ArrayTableStill = New String() {TableStillBlue, TableStillGreen, TableStillYellow, TableStillNone}
        TextCheckedListAll = MLString.ml_string(80, "Check All")
        TextUnCheckedListAll = MLString.ml_string(81, "UnCheck All")
        TextLogData = MLString.ml_string(82, "Activity log")

        textRequestStarted = MLString.ml_string(83, "Request started")
        textRequetFinished = MLString.ml_string(84, "Request completed")
        textRequestTimeOuted = MLString.ml_string(85, "Request delayed due to time-out")
        textRequestCanceled = MLString.ml_string(86, "Request canceled")
        textRequestAborted = MLString.ml_string(87, "Request interrupted! Please increase update interval or reduce tickers list!")
        textDataError = MLString.ml_string(88, "Error occured while recieving ticker(s) data  ")
        textConnectionError = MLString.ml_string(89, "Connection error")
        textResponseError = MLString.ml_string(90, "Error occured while recieving response from the server")
        textNoConnection = MLString.ml_string(91, "No Connection")


        textSourceOfData = MLString.ml_string(50, "Data source: ")
        ' The source titles are fixed rather than localized; ObrabotkaTitleRTQSheetName finds the
        ' source in cell A1 by these exact texts, so changing one stops older sheets from being
        ' recognised.
        textYahooServerFree15mDelayedQuotes = "Yahoo! Finance (default)"
        textAlphavantageQuotes = "Alpha Vantage (Stock Time Series Data)"
        textAVBatchQuotes = "Alpha Vantage (US stock quotes during US market hour)"
        textYahooServerSummaryQuotes = "Yahoo! Finance (Summary)"
        textYahooServerOrderBookQuotes = "Yahoo! Finance (Order Book)"
        textMSNMoneyServer = "MSN Money"
        textAlphavantageServer = "Alpha Vantage"
        textUpdate = MLString.ml_string(92, "/ Update interval: ")
        textSek = MLString.ml_string(93, " seс.")
        textStartProcess = MLString.ml_string(94, "Update process started")
        textStopProcess = MLString.ml_string(95, "Update process stopped")
        textUpdateProcess = MLString.ml_string(96, "Updated once")

        ' Joins three localized lines, with a blank line before the question, into one message.
        textDublicateTickersInList = MLString.ml_string(97, "There are duplicates in the tickers list") + vbNewLine + MLString.ml_string(98, "Tickers: 'TEXTREPLICATE'") + vbNewLine + vbNewLine + MLString.ml_string(99, "Do you really want to remove the ticker from the list?")
        textImportListTickers = MLString.ml_string(100, "'TEXTREPLICATE' records have been added to your tickers list.")
        textExportListTickers = MLString.ml_string(155, "The tickers list has been saved to the file: ") + vbNewLine + "'TEXTREPLICATE'"

        ' A six-line confirmation with three numbered tokens: ticker count, vertical sheet and
        ' update interval.
        textStatistick = MLString.ml_string(101, "You have created a download request with the following params:") + vbNewLine + _
        MLString.ml_string(102, "Tickers: 'TEXTREPLICATE1'") + vbNewLine + _
        MLString.ml_string(103, "Vertical sheet: 'TEXTREPLICATE2'") + vbNewLine + _
        MLString.ml_string(105, "Update interval: 'TEXTREPLICATE3'") + MLString.ml_string(93, " seс.") + vbNewLine + _
        MLString.ml_string(107, "Your download request may cause a significant delay!") + vbNewLine + vbNewLine + _
        MLString.ml_string(108, "Do you really want to fulfill the request anyway?")

        textExcelBlokirovka = MLString.ml_string(109, "You have locked Excel to output data! ")

        ArrayCommentForTypeWebRequest = New String() {"Intraday time series from www.alphavantage.co",
                                                    "US stock quotes during US market hours from www.alphavantage.co"}

        ArrayLinkForWebRequest = New String() {"https://www.alphavantage.co/support/"}
    End Sub

    ''' <summary>
    ''' Shows the registration dialog when cReg reports the product as unregistered, otherwise an
    ''' information dialog with the registered name, e-mail and included modules. Both dialogs are
    ''' modal, so the method returns only after the user closes them.
    ''' </summary>
    Public Sub RunRegistration()
        ' Texts must be loaded first because they are copied into the form properties below.
        LoadAllConstantLanguage()
        Dim myRegManager As New EncryptData.cReg(GroupNameProduct, secredIDstring)
        ' The group must be set before IsRegistered is read, since the checker is built only from
        ' the name and ID string.
        myRegManager.GroupProduct = GroupProduct
        If Not myRegManager.IsRegistered Then
            Dim f As New RegistrationForm.RegistrationForm With {.GroupNameProduct = GroupNameProduct, _
                                .GroupProduct = GroupProduct, _
                                .secredIDstring = secredIDstring, _
                                .TextErrorField = TextErrorField, _
                                .TextRegistrationError = TextRegistrationError, _
                                .TextRegistrationSuccessfull = TextRegistrationsuccessfull, _
                                .TextTitleProject = TitleProject}
            f.ShowDialog()
        Else
            Dim f As New RegistrationForm.RegistrationInfoForm With {.GroupNameProduct = GroupNameProduct, _
                                .GroupProduct = GroupProduct, _
                                .secredIDstring = secredIDstring, _
                                .TextErrorField = TextErrorField, _
                                .TextRegistrationError = TextRegistrationError, _
                                .TextRegistrationSuccessfull = TextRegistrationsuccessfull, _
                                .TextTitleProject = TitleProject, _
                                .TextRegisteredTo = TextRegisteredTo & " " & myRegManager.RegisteredName, _
                                .TextEmail = TextRegisteredEMail & " " & myRegManager.RegisteredEmail,
                                .TextIncludedModules = myRegManager.ShowRegistrationInformationGroupProduct()}
            f.ShowDialog()
        End If
        ' Releases the checker; no state from it is kept on the manager.
        myRegManager = Nothing
    End Sub
    'Start further work
    Public Function RunManager() As Boolean
        ' The result stays False on an expired trial, on any exception and whenever the user
        ' closes the form without starting.
        RunManager = False

        Try
            LoadAllConstantLanguage()
            ' Unlike RunRegistration, this checker gets no GroupProduct before its properties are
            ' read.
            Dim myRegManager As New EncryptData.cReg(GroupNameProduct, secredIDstring)
            'Trial mode
            If myRegManager.IsTrial Then
                If myRegManager.RestDays <= 0 Then
                    MsgBox(TextTrialExpired, MsgBoxStyle.Information)
                    RunRegistration()
                    Exit Function
                Else
                    MsgBox(TextTrialPeriod & myRegManager.RestDays, MsgBoxStyle.Information)
                End If
            ElseIf Not (myRegManager.AllowedOptions = 4160L Or myRegManager.AllowedOptions = 4096L) Then
                If myRegManager.RestDays <= 0 Then
                    MsgBox(TextTrialExpired, MsgBoxStyle.Information)
                    RunRegistration()
                    Exit Function
                Else
                    MsgBox(TextTrialPeriod & myRegManager.RestDays, MsgBoxStyle.Information)
                End If
            End If

            ' Seeds the default settings on the very first start, before the workbook is read.
            LoadFieldsOneStartRTQuotesXL()

            Dim ListArray As New ArrayList
            Dim typeSourseOfData As TypeWebRequest
            Dim strChecked As String = Nothing
            Dim strCheckedVertical As String = Nothing
            Dim IntervalUpdate As Integer = 0


            ' The result is ignored. When parsing fails, ListArray stays empty and the strings
            ' stay Nothing, but typeSourseOfData may already have been set from cell A1, so the
            ' form can open on the source named in the sheet.
            ObrabotkaActiveWorkBook(ListArray, typeSourseOfData, strChecked, strCheckedVertical, IntervalUpdate)

            ' Returns whether the user chose to start downloading in the short form.
            RunManager = FormShortManager(ListArray, typeSourseOfData, strChecked, strCheckedVertical, IntervalUpdate)

        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Runs only while the OneStartRTQuotesXL setting is true. It writes two sample tickers and
    ''' default flag strings, then clears the flag and saves, so later starts keep the user's
    ''' settings.
    ''' </summary>
    Public Shared Sub LoadFieldsOneStartRTQuotesXL()
        Dim mySetings = My.Settings
        If mySetings.OneStartRTQuotesXL Then
            'load in Excel Control
            With mySetings
                ' Each record is the ticker, a colon, then triples of field key, column index and
                ' state, each triple ending in ";". For example
                ' "MSFT:fullname<TAB>1<TAB>0;last<TAB>2<TAB>1;…" stores Full Name as off in column
                ' 1 and Last Trade as on in column 2.
                .ArrayDataGridViev = ListToArrayList(
                    New String() {"MSFT:fullname" & vbTab & "1" & vbTab & "0" & ";last" & vbTab & "2" & vbTab & "1" & ";bid" & vbTab & "3" & vbTab & "1" & ";ask" & vbTab & "4" & vbTab & "1" & _
                                 ";high" & vbTab & "5" & vbTab & "0" & ";low" & vbTab & "6" & vbTab & "0" & ";eps" & vbTab & "7" & vbTab & "0" & ";change" & vbTab & "8" & vbTab & "1" & ";percentchange" & vbTab & "9" & vbTab & "1" & _
                                 ";exchange" & vbTab & "10" & vbTab & "0" & ";fivtytwoweekrange" & vbTab & "11" & vbTab & "0" & ";marketcap" & vbTab & "12" & vbTab & "0" & ";oneyeartargetprice" & vbTab & "13" & vbTab & "0" & _
                                 ";open" & vbTab & "14" & vbTab & "0" & ";pe" & vbTab & "15" & vbTab & "0" & ";previousclose" & vbTab & "16" & vbTab & "0" & ";volume" & vbTab & "17" & vbTab & "0" & _
                                 ";quotekdate" & vbTab & "18" & vbTab & "1" & ";systemtime" & vbTab & "19" & vbTab & "1" & ";",
                            "IBM:fullname" & vbTab & "1" & vbTab & "0" & ";last" & vbTab & "2" & vbTab & "1" & ";bid" & vbTab & "3" & vbTab & "1" & ";ask" & vbTab & "4" & vbTab & "1" & _
                                 ";high" & vbTab & "5" & vbTab & "0" & ";low" & vbTab & "6" & vbTab & "0" & ";eps" & vbTab & "7" & vbTab & "0" & ";change" & vbTab & "8" & vbTab & "1" & ";percentchange" & vbTab & "9" & vbTab & "1" & _
                                 ";exchange" & vbTab & "10" & vbTab & "0" & ";fivtytwoweekrange" & vbTab & "11" & vbTab & "0" & ";marketcap" & vbTab & "12" & vbTab & "0" & ";oneyeartargetprice" & vbTab & "13" & vbTab & "0" & _
                                 ";open" & vbTab & "14" & vbTab & "0" & ";pe" & vbTab & "15" & vbTab & "0" & ";previousclose" & vbTab & "16" & vbTab & "0" & ";volume" & vbTab & "17" & vbTab & "0" & _
                                 ";quotekdate" & vbTab & "18" & vbTab & "1" & ";systemtime" & vbTab & "19" & vbTab & "1" & ";"}
                )


                .CheckBoxAddVerticalQuotes = False

                ' Flag strings hold one character per header of the matching array; position n
                ' belongs to array index n - 1. For example, in CheckedYahoo15MVertical the first
                ' "1" is Ticker, the following "0" is Full Name and the next "1" is Last Trade.
                .CheckedYahoo15M = "11111111111111111111"
                .CheckedYahoo15MVertical = "10111000110000000111"
                .CheckedYahooSummaryQuotes = "111111111111111111111111111111111"
                .CheckedYahooSummaryQuotesVertical = "111111110000000000000000000000001"
                .CheckedYahooOrderBookQuotes = "11111111111"
                .CheckedYahooOrderBookQuotesVertical = "11110101101"
                .CheckedMSNMoney = "111111111111111"
                .CheckedMSNMoneyVertical = "110000110000001"
                .CheckedAlphavantage = "11111111"

                .CheckedAlphavantageVertical = "11000011"

                ' The row limit of 10 and the conditional-format flag reach the downloader through
                ' StartRealTime.
                .CheckBoxLimitNumberOfRowsTo = True
                .NumericUpDownLimitRows = 10
                .FormatConditions = True

                ' Clearing the flag before Save makes the seeding a one-time step; saving first
                ' would repeat it on the next start.
                .OneStartRTQuotesXL = False
                .Save()
            End With
        End If
        mySetings = Nothing
    End Sub

    ''' <summary>
    ''' Copies the non-empty strings in their original order; null or empty entries are dropped, and
    ''' any exception gives Nothing instead of a list.
    ''' </summary>
    Private Shared Function ListToArrayList(ByRef myArray() As String) As ArrayList
        Try
            Dim myArrayList As New ArrayList()
            ListToArrayList = Nothing

            For Each item As String In myArray
                If Not String.IsNullOrEmpty(item) Then
                    myArrayList.Add(item)
                End If
            Next

            ListToArrayList = myArrayList


        Catch ex As Exception
            ListToArrayList = Nothing
        End Try
    End Function


    ''' <summary>
    ''' Opens the full settings form with the parsed values, and starts the downloader if the form
    ''' reports a start. StartRealTime is called without arguments, so it takes its configuration
    ''' from My.Settings rather than from the values passed in here.
    ''' </summary>
    Private Function FormManager(Optional ByRef _DataGrid As ArrayList = Nothing, Optional ByRef SourceType As TypeWebRequest = TypeWebRequest.WebYahooServerFree15mDelayedQuotes, Optional ByRef strCheckedField As String = Nothing, Optional ByRef strCheckedFieldVertical As String = Nothing, Optional ByRef IntervalUpdate As Integer = 0) As Boolean
        Dim myForm As New RTQuotesXLForm
        myForm.DataGrid = _DataGrid
        myForm.CheckedField = strCheckedField
        myForm.CheckedFieldVertical = strCheckedFieldVertical
        myForm.SourceType = SourceType
        myForm.IntervalUpdate = IntervalUpdate


        myForm.ShowDialog()
        If myForm.StartRealTime Then
            StartProcessValue = True
            StartRealTime()
        Else
            StartProcessValue = False
        End If

        Return myForm.StartRealTime
    End Function
    ''' <summary>
    ''' Same flow as FormManager but with the short form; this is the variant RunManager uses.
    ''' </summary>
    Private Function FormShortManager(Optional ByRef _DataGrid As ArrayList = Nothing, Optional ByRef SourceType As TypeWebRequest = TypeWebRequest.WebYahooServerFree15mDelayedQuotes, Optional ByRef strCheckedField As String = Nothing, Optional ByRef strCheckedFieldVertical As String = Nothing, Optional ByRef IntervalUpdate As Integer = 0) As Boolean
        Dim myForm As New RTQuotesXLShortForm
        myForm.DataGrid = _DataGrid
        myForm.CheckedField = strCheckedField
        myForm.CheckedFieldVertical = strCheckedFieldVertical
        myForm.SourceType = SourceType
        myForm.IntervalUpdate = IntervalUpdate


        myForm.ShowDialog()
        If myForm.StartRealTime Then
            StartProcessValue = True
            ' No arguments are passed on, so the downloader reads tickers, source, interval and
            ' flags from My.Settings.
            StartRealTime()
        Else
            StartProcessValue = False
        End If

        Return myForm.StartRealTime
    End Function
    ''' <summary>
    ''' Checks for a newer version through AutoUpdate, using the saved "check automatically" flag,
    ''' then saves that flag. All exceptions are swallowed, so a failed check never interrupts
    ''' StartProcess, StopRealTime or RunUpdateOnce.
    ''' </summary>
    Public Sub RunAutoupdate(Optional ByRef Shown As Boolean = False)

        Try
            Dim mySettings = My.Settings
            Dim CheckBoxAutomatically As Boolean = mySettings.CheckBoxAutomatically

            Dim myautoupdate As New AutoUpdate

            ' The version file name is the product name plus ".version", so GroupNameProduct must
            ' be set before this runs.
            myautoupdate.URLHomeVersion = "http://www.quotes-updates.example/upload/files/" & GroupNameProduct & ".version"
            myautoupdate.URLHomeDownload = "http://www.quotes-updates.example/products"
            myautoupdate.URLHomeNews = "http://www.quotes-updates.example/news/"
            myautoupdate.NameProduct = GroupNameProduct
            ' The update state is kept in the current-user registry under the product's key, in
            ' the CurrentVersion value.
            myautoupdate.HKEYCU = "Software\BRAREREL\" & GroupNameProduct & "\AutoUpdate\"
            myautoupdate.KeyReestr = "CurrentVersion"
            myautoupdate.RunAutoupdate(CheckBoxAutomatically, Shown)

            With mySettings
                ' The local copy is written back and saved each time, whatever the update check
                ' did.
                .CheckBoxAutomatically = CheckBoxAutomatically
                .Save()
            End With
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Starts downloading straight from the workbook, without a form or a registration check. It
    ''' returns True only when the output sheet could be parsed and the downloader was started with
    ''' the values read from it.
    ''' </summary>
    Public Function RunStartProcess() As Boolean
        RunStartProcess = False
        Try
            LoadAllConstantLanguage()


            Dim ListArray As New ArrayList
            Dim typeSourseOfData As TypeWebRequest
            Dim strChecked As String = Nothing
            Dim strCheckedVertical As String = Nothing
            Dim IntervalUpdate As Integer = 0

            ' On success every argument holds values parsed from the sheet: records, source, flag
            ' strings and the interval taken from the title in cell A1.
            If ObrabotkaActiveWorkBook(ListArray, typeSourseOfData, strChecked, strCheckedVertical, IntervalUpdate) Then
                StartProcessValue = True
                StartRealTime(ListArray, typeSourseOfData, strChecked, strCheckedVertical, IntervalUpdate)
                Return StartProcessValue
            Else
                StartProcessValue = False
                Return StartProcessValue
            End If

        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Like RunStartProcess, but the parsed interval is replaced by 0, and a version check follows
    ''' whether or not the sheet could be parsed.
    ''' </summary>
    Public Function RunUpdateOnce() As Boolean
        RunUpdateOnce = False
        Try
            LoadAllConstantLanguage()


            Dim ListArray As New ArrayList
            Dim typeSourseOfData As TypeWebRequest
            Dim strChecked As String = Nothing
            Dim strCheckedVertical As String = Nothing
            Dim IntervalUpdate As Integer = 0

            If ObrabotkaActiveWorkBook(ListArray, typeSourseOfData, strChecked, strCheckedVertical, IntervalUpdate) Then
                StartProcessValue = True
                ' Forcing 0 also changes the title built in StartRealTime, which then shows an
                ' interval of 0 rather than the sheet's interval.
                IntervalUpdate = 0
                StartRealTime(ListArray, typeSourseOfData, strChecked, strCheckedVertical, IntervalUpdate)
                RunUpdateOnce = StartProcessValue
            Else
                StartProcessValue = False
                RunUpdateOnce = StartProcessValue
            End If
            ' Runs after both branches; only an exception skips it.
            RunAutoupdate(False)
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Clears the started flag before aborting, then runs a version check; any exception is
    ''' swallowed.
    ''' </summary>
    Public Sub StopRealTime()

        Try
            StartProcessValue = False
            mDownloaderRealTimeAbortedProcess()
            RunAutoupdate(False)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Stops the current downloader, resets the status colour of the output sheet and releases the
    ''' downloader. The colour is reset even when no downloader exists, as long as an output sheet
    ''' name is set.
    ''' </summary>
    Private Sub mDownloaderRealTimeAbortedProcess()
        Try
            If mDownloaderRealTime IsNot Nothing Then
                mDownloaderRealTime.Aborted()
                ' Lets pending window messages run after the abort, before the handlers are
                ' removed and the colour is changed.
                Application.DoEvents()
                If Not String.IsNullOrEmpty(My.Settings.OutputSheetName) Then
                    RangeColorOff()
                End If
                ' Handlers are detached before the reference is dropped, so events from the old
                ' downloader no longer reach this manager.
                mDownloaderRealTime.mainLoader_RemoveHandler()
                mDownloaderRealTime = Nothing
            Else
                If Not String.IsNullOrEmpty(My.Settings.OutputSheetName) Then
                    RangeColorOff()
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Paints cell A1 of the output sheet solid in the BackColorOff setting. ColorTranslator.ToOle
    ''' turns the .NET colour into the OLE colour value Excel expects. Any failure, such as a
    ''' missing sheet, is cleared and ignored.
    ''' </summary>
    Private Sub RangeColorOff()
        Try
            Dim ColorOff As Color = My.Settings.BackColorOff

            With MyExcel.Worksheets(My.Settings.OutputSheetName).Range("A1").Interior
                .Pattern = Excel.Constants.xlSolid
                .PatternColorIndex = Excel.Constants.xlAutomatic
                .Color = ColorTranslator.ToOle(ColorOff)
                .TintAndShade = 0
                .PatternTintAndShade = 0
            End With
        Catch myEx As Exception
            Err.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' Aborts any running download, builds a new DownloaderRealTime, and configures it either from
    ''' the arguments (when _DataGrid is given) or entirely from My.Settings. It then picks the flag
    ''' string and the header and key lists for the source, and starts the downloader with screen
    ''' updating off.
    ''' </summary>
    Private Sub StartRealTime(Optional ByRef _DataGrid As ArrayList = Nothing, Optional ByRef SourceType As TypeWebRequest = TypeWebRequest.WebYahooServerFree15mDelayedQuotes, Optional ByRef strCheckedField As String = Nothing, Optional ByRef strCheckedFieldVertical As String = Nothing, Optional ByRef IntervalUpdate As Integer = 0)

        Try
            'create
            mDownloaderRealTimeAbortedProcess()

            ' The new downloader replaces the aborted one; the old reference was already cleared
            ' by the abort.
            mDownloaderRealTime = New DownloaderRealTime
            With mDownloaderRealTime
                If _DataGrid IsNot Nothing Then
                    .TickerArray = _DataGrid
                    .WebRequest = SourceType
                    .IntervalUpdate = IntervalUpdate
                    ' The title is the source name, textUpdate, the interval and textSek.
                    ' ObrabotkaTitleRTQSheetName reads this layout back from cell A1, so both
                    ' places must change together.
                    .TitleSourceOfData = TitleSourceOfData(SourceType) & textUpdate & IntervalUpdate & textSek
                Else
                    ' Settings mode: tickers, source and interval all come from My.Settings, and
                    ' so does the title.
                    .TickerArray = My.Settings.ArrayDataGridViev
                    .WebRequest = My.Settings.SourceOfData
                    .IntervalUpdate = My.Settings.NumericUpDownUpdate
                    .TitleSourceOfData = TitleSourceOfData(My.Settings.SourceOfData) & textUpdate & My.Settings.NumericUpDownUpdate & textSek
                End If

                .OutputSheetName = My.Settings.OutputSheetName
                .VerticalOutputSheetName = My.Settings.VerticalOutputSheetName


                .DecimalPlaceFormat = My.Settings.DownloadDecimalPlaces

                .StyleTableExcel = My.Settings.TableStyleIndex
                .ColorOn = My.Settings.BackColorOn
                .ColorOff = My.Settings.BackColorOff


                .LimitNumberOfRowsTo = My.Settings.NumericUpDownLimitRows
                .flagFormatConditions = My.Settings.FormatConditions


                ' A non-Nothing strCheckedField takes priority over the saved flag string of the
                ' same source. Header and key lists are copied as lists in the same index order,
                ' which keeps them aligned.
                Select Case .WebRequest

                    Case TypeWebRequest.WebYahooServerFree15mDelayedQuotes
                        If strCheckedField IsNot Nothing Then
                            .CheckedListBoxFieldOutputs = strCheckedField
                        Else
                            .CheckedListBoxFieldOutputs = My.Settings.CheckedYahoo15M
                        End If
                        .ArrayColumnTitle = ArrayToList(ArrayYahoo15M)
                        .ArrayColumnFieldTitle = ArrayToList(ArrayYahoo15MFields)
                    Case TypeWebRequest.WebYahooServerSummaryQuotes
                        If strCheckedField IsNot Nothing Then
                            .CheckedListBoxFieldOutputs = strCheckedField
                        Else
                            .CheckedListBoxFieldOutputs = My.Settings.CheckedYahooSummaryQuotes
                        End If
                        .ArrayColumnTitle = ArrayToList(ArrayYahooSummaryQuotes)
                        .ArrayColumnFieldTitle = ArrayToList(ArrayYahooSummaryQuotesFields)
                    Case TypeWebRequest.WebYahooServerOrderBookQuotes
                        If strCheckedField IsNot Nothing Then
                            .CheckedListBoxFieldOutputs = strCheckedField
                        Else
                            .CheckedListBoxFieldOutputs = My.Settings.CheckedYahooOrderBookQuotes
                        End If
                        .ArrayColumnTitle = ArrayToList(ArrayYahooOrderBookQuotes)
                        .ArrayColumnFieldTitle = ArrayToList(ArrayYahooOrderBookQuotesFields)

                    Case TypeWebRequest.WebMSNMoney
                        If strCheckedField IsNot Nothing Then
                            .CheckedListBoxFieldOutputs = strCheckedField
                        Else
                            .CheckedListBoxFieldOutputs = My.Settings.CheckedMSNMoney
                        End If
                        .ArrayColumnTitle = ArrayToList(ArrayMSNMoneySnapShotData)
                        .ArrayColumnFieldTitle = ArrayToList(ArrayMSNMoneySnapShotDataFields)
                    Case TypeWebRequest.Alphavantage
                        If strCheckedField IsNot Nothing Then
                            .CheckedListBoxFieldOutputs = strCheckedField
                        Else
                            .CheckedListBoxFieldOutputs = My.Settings.CheckedAlphavantage
                        End If

                        .CheckedListBoxFieldOutputs = My.Settings.CheckedAlphavantage
                        .ArrayColumnTitle = ArrayToList(ArrayAlphavantageSnapShotData)
                        .ArrayColumnFieldTitle = ArrayToList(ArrayAlphavantageSnapShotDataFields)
                    Case TypeWebRequest.AVBatchRealTime
                        If strCheckedField IsNot Nothing Then
                            .CheckedListBoxFieldOutputs = strCheckedField
                        Else
                            .CheckedListBoxFieldOutputs = My.Settings.CheckedAVBatch
                        End If

                        .CheckedListBoxFieldOutputs = My.Settings.CheckedAVBatch
                        .ArrayColumnTitle = ArrayToList(ArrayAVBatchRealTimeData)
                        .ArrayColumnFieldTitle = ArrayToList(ArrayAVBatchRealTimeDataFields)
                    ' An unknown source leaves the new downloader configured but never started;
                    ' screen updating was not yet turned off, so nothing needs restoring.
                    Case Else
                        'nothing
                        Exit Sub
                End Select

                ' Excel redraws nothing and shows a wait cursor while the download is started.
                ExcelScreenUpdating(False)

                .Start()
                ExcelScreenUpdating(True)
            End With
        Catch ex As Exception
            ' Restores screen updating after a failure, so Excel is not left frozen with a wait
            ' cursor.
            ExcelScreenUpdating(True)
        End Try
    End Sub

    ''' <summary>
    ''' Maps a source to its display title; a source outside the cases returns Nothing, which
    ''' concatenates as an empty string in StartRealTime.
    ''' </summary>
    Private Function TitleSourceOfData(ByRef SourceType As TypeWebRequest) As String
        TitleSourceOfData = Nothing
        Select Case SourceType
            Case TypeWebRequest.WebYahooServerFree15mDelayedQuotes
                Return textYahooServerFree15mDelayedQuotes
            Case TypeWebRequest.WebYahooServerSummaryQuotes
                Return textYahooServerSummaryQuotes
            Case TypeWebRequest.WebYahooServerOrderBookQuotes
                Return textYahooServerOrderBookQuotes
            Case TypeWebRequest.WebMSNMoney
                Return textMSNMoneyServer
            Case TypeWebRequest.Alphavantage
                Return textAlphavantageQuotes
            Case TypeWebRequest.AVBatchRealTime
                Return textAVBatchQuotes
        End Select
    End Function

    ''' <summary>
    ''' Copies the array element by element in index order, so a header list and its key list keep
    ''' matching positions.
    ''' </summary>
    Private Function ArrayToList(ByRef myArray() As String) As List(Of String)
        Dim myArrayList As New List(Of String)
        With myArrayList
            For I As Integer = LBound(myArray) To UBound(myArray)
                .Add(myArray(I))
            Next
        End With

        Return myArrayList
    End Function

    ''' <summary>
    ''' Rebuilds the ticker grid from a 1-based Collection whose items are read late-bound: each
    ''' gives a TickerName and a Column Hashtable mapping header names to Booleans. A header sets a
    ''' light only when a grid column has that name, compared without case. It returns False and
    ''' shows a zero count on any exception.
    ''' </summary>
    Public Shared Function LoadCollectionDataGridView(ByRef myDataGridView As DataGridView, ByRef myCollectionDataGridView As Collection, ByRef myLabelCount As Label) As Boolean
        Try
            Dim TickerName As String
            Dim myColumnHeader As String
            Dim myIndexRows As Integer = 0

            With myDataGridView
                .Rows.Clear()

                Dim myColumn As Collections.Hashtable

                For i As Integer = 1 To myCollectionDataGridView.Count

                    TickerName = myCollectionDataGridView.Item(i).TickerName.ToString
                    myColumn = myCollectionDataGridView.Item(i).Column
                    ' Rows are added in Collection order, so myIndexRows always points at the row
                    ' just added.
                    .Rows.Add(TickerName)

                    Dim enumerator As IDictionaryEnumerator = myColumn.GetEnumerator()
                    While enumerator.MoveNext()
                        With CType(enumerator.Current, DictionaryEntry)
                            myColumnHeader = CType(.Key, String)
                            If CheckDublicatNameColumnHeader(myDataGridView, myColumnHeader) > -1 Then
                                ' True becomes TurnedOn; any other value becomes TurnedOff.
                                If .Value = True Then
                                    myDataGridView.Item(myColumnHeader, myIndexRows).Value = LightStatus.TurnedOn
                                Else
                                    myDataGridView.Item(myColumnHeader, myIndexRows).Value = LightStatus.TurnedOff
                                End If
                            End If
                        End With
                    End While

                    myIndexRows += 1
                Next
                ' One is subtracted for the grid's new-row placeholder; for example 3 tickers plus
                ' the placeholder give a count of 3.
                myLabelCount.Text = TextCount & .RowCount - 1
            End With

            Return True

        Catch ex As Exception
            myLabelCount.Text = TextCount & "0"
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Fills only the ticker column from ticker records, taking the text before the first colon and
    ''' ignoring the field flags. Empty records and empty tickers are skipped.
    ''' </summary>
    Public Shared Function LoadArrayToDataGridViewShort(ByRef myDataGridView As DataGridView, ByRef myArrayList As ArrayList, ByRef myLabelCount As Label, ByRef SourceType As TypeWebRequest) As Boolean

        Try
            With myDataGridView
                .Rows.Clear()
                If myArrayList IsNot Nothing Then

                    For Each TextRequest As String In myArrayList

                        If Not String.IsNullOrEmpty(TextRequest) Then

                            Dim myArray() As String = Split(TextRequest, ":")
                            Dim yy As Integer = 0

                            For Each TextColumn As String In myArray
                                If yy = 0 Then
                                    'columnticker
                                    If Not String.IsNullOrEmpty(TextColumn) Then .Rows.Add(TextColumn)
                                End If
                                yy += 1
                            Next
                        End If
                    Next
                Else
                    ' For a Nothing list this zero is then overwritten below by the count taken
                    ' from the grid.
                    myLabelCount.Text = TextCount & "0"
                End If

                myLabelCount.Text = TextCount & .RowCount - 1
            End With

            Return True
        Catch ex As Exception
            myLabelCount.Text = TextCount & "0"
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Rebuilds the ticker grid from records, setting each column's light from the record.
    ''' Placement is by name, not by the stored column index: the field key is turned into its
    ''' header by ReturnNameColumnField and matched against column names. For example
    ''' "MSFT:last&lt;TAB&gt;2&lt;TAB&gt;1;" on the 15-minute source adds row MSFT and lights Last
    ''' Trade.
    ''' </summary>
    Public Shared Function LoadArrayToDataGridView(ByRef myDataGridView As DataGridView, ByRef myArrayList As ArrayList, ByRef myLabelCount As Label, ByRef SourceType As TypeWebRequest) As Boolean

        Try
            Dim myIndexRows As Integer = 0
            With myDataGridView
                .Rows.Clear()
                If myArrayList IsNot Nothing Then

                    For Each TextRequest As String In myArrayList

                        If Not String.IsNullOrEmpty(TextRequest) Then

                            Dim myArray() As String = Split(TextRequest, ":")
                            Dim yy As Integer = 0
                            For Each TextColumn As String In myArray
                                If yy = 0 Then
                                    'columnticker
                                    If Not String.IsNullOrEmpty(TextColumn) Then .Rows.Add(TextColumn)
                                Else
                                    Dim myArray1() As String = Split(TextColumn, ";")
                                    Dim Indx As Integer
                                    For Each TextElements As String In myArray1
                                        ' Only pieces with exactly three parts are used, which
                                        ' skips the empty piece after the final ";".
                                        Dim myArrayElements() As String = Split(TextElements, vbTab)

                                        If myArrayElements.Count = 3 Then


                                            ' A key unknown to the source gives Nothing, which
                                            ' matches no column name, so that flag is skipped.
                                            Indx = CheckDublicatNameColumnHeader(myDataGridView, ReturnNameColumnField(myArrayElements(0), SourceType))

                                            If Indx > -1 Then
                                                ' A non-numeric state makes CInt throw, and the
                                                ' whole load then returns False with a count of
                                                ' zero.
                                                If CInt(myArrayElements(2)) = 1 Then
                                                    .Item(Indx, myIndexRows).Value = LightStatus.TurnedOn
                                                Else
                                                    .Item(Indx, myIndexRows).Value = LightStatus.TurnedOff
                                                End If
                                            End If

                                        End If
                                    Next


                                End If
                                yy += 1
                            Next
                            myIndexRows += 1
                        End If
                    Next
                Else
                    myLabelCount.Text = TextCount & "0"
                End If

                myLabelCount.Text = TextCount & .RowCount - 1
            End With

            Return True
        Catch ex As Exception
            myLabelCount.Text = TextCount & "0"
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Sets every flag cell to mStatus. Columns start at 1, so the ticker column is never touched,
    ''' and rows run only to Count - 1, which leaves out the last row, the new-row placeholder.
    ''' </summary>
    Public Shared Function CheckedUncheckedAllToDataGridView(ByRef myDataGridView As DataGridView, ByVal mStatus As LightStatus) As Boolean
        CheckedUncheckedAllToDataGridView = False
        Try
            Dim I As Integer, j As Integer

            With myDataGridView
                For I = 1 To .Rows.Count - 1
                    For j = 1 To .Columns.Count - 1
                        .Item(j, I - 1).Value = mStatus
                    Next
                Next I
            End With
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns the index of the first column whose Name (not header text) equals the given text,
    ''' ignoring case, or -1 if none does.
    ''' </summary>
    Public Shared Function CheckDublicatNameColumnHeader(ByRef myDataGridView As DataGridView, NameColumnHeader As String) As Integer
        CheckDublicatNameColumnHeader = -1
        With myDataGridView
            For indx As Integer = 0 To .ColumnCount - 1
                If StrComp(.Columns(indx).Name.ToString, NameColumnHeader, vbTextCompare) = 0 Then
                    Return indx
                End If
            Next
        End With
    End Function

    ''' <summary>
    ''' Shows in myLabel the value from column indexColumn of the current row, or Nothing when the
    ''' current row is the new-row placeholder or the grid has no real rows.
    ''' </summary>
    Public Shared Sub PozitionDataGridView(ByRef myDataGridView As DataGridView, ByRef myLabel As Label, Optional indexColumn As Integer = 0)
        Dim myTickerActiveCell As String = Nothing
        Dim rowIndex As Integer

        Dim VL As Integer = 0
        With myDataGridView
            'If used property AllowUserToAddRows = True then 1 else 0
            VL = IIf(.AllowUserToAddRows, 1, 0)

            If .RowCount > VL Then
                rowIndex = .CurrentCell.RowIndex
                If rowIndex >= 0 And rowIndex + VL < .RowCount Then
                    rowIndex = .CurrentCell.RowIndex
                    myTickerActiveCell = .Item(indexColumn, rowIndex).Value
                Else
                    myTickerActiveCell = Nothing
                End If

                myLabel.Text = myTickerActiveCell
            Else
                myLabel.Text = myTickerActiveCell
            End If

        End With


    End Sub

    ''' <summary>
    ''' Shows the number of real rows: with a placeholder 5 rows read as 4, without one 5 rows read
    ''' as 5. Exceptions are shown in a message box.
    ''' </summary>
    Public Shared Sub DataGridCount(ByRef myDataGridView As DataGridView, ByRef myLabel As Label)
        Try
            With myDataGridView
                Dim VL As Integer = 0
                'If used property AllowUserToAddRows = True then 0 else 1
                VL = IIf(.AllowUserToAddRows, 0, 1)
                myLabel.Text = TextCount & (.Rows.Count - 1 + VL).ToString
            End With
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, TitleProject)
        End Try
    End Sub

    ''' <summary>
    ''' Enables the move, delete and delete-all buttons only when the first cell of the first row
    ''' holds text; an empty grid or a blank first ticker disables all four.
    ''' </summary>
    Public Shared Sub EnableGrourButtomDataGridView(ByRef myDataGridView As DataGridView, ByRef ButtonUp As Button, ByRef ButtonDown As Button, ByRef ButtonDel As Button, ByRef ButtonDellAll As Button)
        Try
            Dim myCanEnable As Boolean = False
            With myDataGridView
                If .Rows.Count >= 1 Then
                    If Not String.IsNullOrEmpty(.Item(0, 0).Value) Then
                        myCanEnable = True
                    Else
                        myCanEnable = False
                    End If
                End If

                ButtonUp.Enabled = myCanEnable
                ButtonDown.Enabled = myCanEnable
                ButtonDel.Enabled = myCanEnable
                ButtonDellAll.Enabled = myCanEnable
            End With

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Turns the ticker grid back into records: the ticker in upper case, a colon, then for each
    ''' flag column its field key, its column index and 1 or 0. For example row "msft" with Last
    ''' Trade on in column 2 gives "MSFT:last&lt;TAB&gt;2&lt;TAB&gt;1;". Any exception returns
    ''' Nothing.
    ''' </summary>
    Public Shared Function SaveDataGridViewToArrayList(ByRef myDataGridView As DataGridView, ByRef IndexWeb As TypeWebRequest) As ArrayList
        SaveDataGridViewToArrayList = Nothing
        Dim mTempStrTicker As String
        Dim TextSave As String
        Try
            Dim _DataGrid As New ArrayList
            With myDataGridView
                For rowIndex As Integer = 1 To .Rows.Count
                    mTempStrTicker = UCase(.Item(0, rowIndex - 1).Value)
                    ' Only a ticker made of the single character with code 0 is dropped. An empty
                    ' cell becomes "" through UCase and passes, because its length is 0.
                    If Len(mTempStrTicker) <> 1 OrElse Asc(mTempStrTicker) <> 0 Then
                        TextSave = mTempStrTicker & ":"
                        For columnIndex As Integer = 1 To .Columns.Count - 1
                            Dim ColumnName As String = .Columns(columnIndex).Name.ToString
                            Dim StateColumn As Integer
                            If .Item(columnIndex, rowIndex - 1).Value = LightStatus.TurnedOn Then
                                StateColumn = 1
                            Else
                                StateColumn = 0
                            End If

                            ' A header with no key for this source gives Nothing, which adds an
                            ' empty key to the record.
                            TextSave += ReturnNameField(ColumnName, IndexWeb) & vbTab & columnIndex & vbTab & StateColumn & ";"
                        Next

                        _DataGrid.Add(TextSave)
                    End If
                Next

                SaveDataGridViewToArrayList = _DataGrid
            End With
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Translates a header into its field key by finding its index in the source's header array.
    ''' The match uses the = operator rather than the StrComp text comparison used elsewhere; no
    ''' match, or a source outside the cases, returns Nothing.
    ''' </summary>
    Private Shared Function ReturnNameField(ByRef TextName As String, ByRef typeWeb As TypeWebRequest) As String
        Select Case typeWeb
            Case TypeWebRequest.WebYahooServerFree15mDelayedQuotes
                For i As Integer = LBound(ArrayYahoo15M) To UBound(ArrayYahoo15M)
                    If TextName = ArrayYahoo15M(i) Then
                        Return ArrayYahoo15MFields(i)
                    End If
                Next
            Case TypeWebRequest.Alphavantage
                For i As Integer = LBound(ArrayAlphavantageSnapShotData) To UBound(ArrayAlphavantageSnapShotData)
                    If TextName = ArrayAlphavantageSnapShotData(i) Then
                        Return ArrayAlphavantageSnapShotDataFields(i)
                    End If
                Next
            Case TypeWebRequest.AVBatchRealTime
                For i As Integer = LBound(ArrayAVBatchRealTimeData) To UBound(ArrayAVBatchRealTimeData)
                    If TextName = ArrayAVBatchRealTimeData(i) Then
                        Return ArrayAVBatchRealTimeDataFields(i)
                    End If
                Next

            Case TypeWebRequest.WebYahooServerOrderBookQuotes
                For i As Integer = LBound(ArrayYahooOrderBookQuotes) To UBound(ArrayYahooOrderBookQuotes)
                    If TextName = ArrayYahooOrderBookQuotes(i) Then
                        Return ArrayYahooOrderBookQuotesFields(i)
                    End If
                Next
            Case TypeWebRequest.WebYahooServerSummaryQuotes

                For i As Integer = LBound(ArrayYahooSummaryQuotes) To UBound(ArrayYahooSummaryQuotes)
                    If TextName = ArrayYahooSummaryQuotes(i) Then
                        Return ArrayYahooSummaryQuotesFields(i)
                    End If
                Next
            Case TypeWebRequest.WebMSNMoney
                For i As Integer = LBound(ArrayMSNMoneySnapShotData) To UBound(ArrayMSNMoneySnapShotData)
                    If TextName = ArrayMSNMoneySnapShotData(i) Then
                        Return ArrayMSNMoneySnapShotDataFields(i)
                    End If
                Next
        End Select

    End Function

    ''' <summary>
    ''' Reverse of ReturnNameField: finds a field key in the source's key array and returns the
    ''' header at the same index, or Nothing.
    ''' </summary>
    Public Shared Function ReturnNameColumnField(ByRef TextName As String, ByRef typeWeb As TypeWebRequest) As String
        ReturnNameColumnField = Nothing
        Select Case typeWeb
            Case TypeWebRequest.WebYahooServerFree15mDelayedQuotes
                For i As Integer = LBound(ArrayYahoo15MFields) To UBound(ArrayYahoo15MFields)
                    If TextName = ArrayYahoo15MFields(i) Then
                        Return ArrayYahoo15M(i)
                    End If
                Next
            Case TypeWebRequest.WebYahooServerOrderBookQuotes
                For i As Integer = LBound(ArrayYahooOrderBookQuotesFields) To UBound(ArrayYahooOrderBookQuotesFields)
                    If TextName = ArrayYahooOrderBookQuotesFields(i) Then
                        Return ArrayYahooOrderBookQuotes(i)
                    End If
                Next
            Case TypeWebRequest.Alphavantage
                For i As Integer = LBound(ArrayAlphavantageSnapShotDataFields) To UBound(ArrayAlphavantageSnapShotDataFields)
                    If TextName = ArrayAlphavantageSnapShotDataFields(i) Then
                        Return ArrayAlphavantageSnapShotData(i)
                    End If
                Next

            Case TypeWebRequest.AVBatchRealTime
                For i As Integer = LBound(ArrayAVBatchRealTimeDataFields) To UBound(ArrayAVBatchRealTimeDataFields)
                    If TextName = ArrayAVBatchRealTimeDataFields(i) Then
                        Return ArrayAVBatchRealTimeData(i)
                    End If
                Next
            Case TypeWebRequest.WebYahooServerSummaryQuotes

                For i As Integer = LBound(ArrayYahooSummaryQuotesFields) To UBound(ArrayYahooSummaryQuotesFields)
                    If TextName = ArrayYahooSummaryQuotesFields(i) Then
                        Return ArrayYahooSummaryQuotes(i)
                    End If
                Next
            Case TypeWebRequest.WebMSNMoney
                For i As Integer = LBound(ArrayMSNMoneySnapShotDataFields) To UBound(ArrayMSNMoneySnapShotDataFields)
                    If TextName = ArrayMSNMoneySnapShotDataFields(i) Then
                        Return ArrayMSNMoneySnapShotData(i)
                    End If
                Next
        End Select

    End Function

    ''' <summary>
    ''' Builds one field suffix from the output-fields grid and appends the same suffix to every
    ''' ticker. Column 0 supplies the header, column 2 the Boolean state, and the grid row number
    ''' the stored index. For example rows Ticker, Full Name (on), Last Trade (off) give
    ''' "fullname&lt;TAB&gt;1&lt;TAB&gt;1;last&lt;TAB&gt;2&lt;TAB&gt;0;" for each ticker.
    ''' </summary>
    Public Shared Function SaveShortDataGridViewToArrayList(ByRef myDataGridView As DataGridView, ByRef IndexWeb As TypeWebRequest, ByRef myDataGridViewFields As DataGridView) As ArrayList
        SaveShortDataGridViewToArrayList = Nothing
        Dim mTempStrTicker As String
        Dim TextSave As String
        Dim StateColumn As Integer
        Try
            Dim _DataGrid As New ArrayList
            Dim indexColumnTicker As Integer = 0
            Dim indexColumnCurrent As Integer = 2
            Dim TextColumnHeader As String
            Dim TextField As String = Nothing
            'create fields title
            With myDataGridViewFields
                For rowIndex As Integer = 0 To .Rows.Count - 1
                    TextColumnHeader = .Item(indexColumnTicker, rowIndex).Value
                    ' The Ticker row is skipped but still uses up row index 0, so the other fields
                    ' keep indexes that start at 1.
                    If TextColumnHeader <> textTicker Then
                        If .Item(indexColumnCurrent, rowIndex).Value = True Then
                            StateColumn = 1
                        Else
                            StateColumn = 0
                        End If
                        TextField += ReturnNameField(TextColumnHeader, IndexWeb) & vbTab & rowIndex & vbTab & StateColumn & ";"
                    End If
                Next
            End With


            With myDataGridView
                For rowIndex As Integer = 1 To .Rows.Count
                    mTempStrTicker = UCase(.Item(0, rowIndex - 1).Value)

                    ' Same filter as SaveDataGridViewToArrayList: only a single character with
                    ' code 0 is dropped.
                    If Len(mTempStrTicker) <> 1 OrElse Asc(mTempStrTicker) <> 0 Then
                        TextSave = mTempStrTicker & ":" & TextField
                        _DataGrid.Add(TextSave)
                    End If
                Next
                SaveShortDataGridViewToArrayList = _DataGrid
            End With
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Moves the current ticker one row up and keeps it selected. The first row and the new-row
    ''' placeholder cannot move. Only the column 0 value is carried over, so the reinserted row's
    ''' other cells start empty.
    ''' </summary>
    Public Shared Sub DataGridViewUp(ByRef myDataGridView As DataGridView)
        With myDataGridView
            If .RowCount >= 1 Then
                Dim rowIndex As Integer = .CurrentCell.RowIndex
                If rowIndex > 0 And rowIndex + 1 < .RowCount Then
                    Dim Temp As String = .Item(0, rowIndex).Value.ToString
                    .Rows.RemoveAt(rowIndex)
                    .Rows.Insert(IIf(rowIndex > 0, rowIndex - 1, 0), Temp)
                    .CurrentCell = .Rows(rowIndex - 1).Cells(0)
                    .Rows(rowIndex - 1).Selected = True
                End If
            End If

        End With
    End Sub

    ''' <summary>
    ''' Moves the current ticker one row down when a real row lies below it. For example with A, B
    ''' and the placeholder (RowCount 3), A at row 0 passes 3 &gt; 2, while B at row 1 fails 3 &gt;
    ''' 3. Only column 0 is carried over.
    ''' </summary>
    Public Shared Sub DataGridViewDown(ByRef myDataGridView As DataGridView)
        With myDataGridView
            If .RowCount >= 1 Then
                Dim rowIndex As Integer = .CurrentCell.RowIndex
                If rowIndex >= 0 And .RowCount > rowIndex + 2 Then
                    Dim Temp As String = .Item(0, rowIndex).Value.ToString
                    .Rows.RemoveAt(rowIndex)
                    .Rows.Insert(rowIndex + 1, Temp)
                    .CurrentCell = .Rows(rowIndex + 1).Cells(0)
                    .Rows(rowIndex + 1).Selected = True
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Deletes the current row unless it is the placeholder, then selects the row that took its
    ''' place if that is still a real row.
    ''' </summary>
    Public Shared Sub DataGridViewDel(ByRef myDataGridView As DataGridView)
        With myDataGridView
            If .RowCount > 1 Then
                Dim rowIndex As Integer = .CurrentCell.RowIndex
                If rowIndex + 1 < .RowCount Then
                    .Rows.RemoveAt(rowIndex)
                    If rowIndex >= 0 And .RowCount > rowIndex + 1 Then
                        .CurrentCell = .Rows(rowIndex).Cells(0)
                        .Rows(rowIndex).Selected = True
                    End If
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Deletes the listed row indexes, working from the end of the list so earlier indexes stay
    ''' valid; this assumes the list is in ascending order. For example [1, 3] removes row 3 and
    ''' then row 1. Deletion stops once a single row is left, and exceptions are ignored.
    ''' </summary>
    Public Shared Sub DataGridDelDublicateRecord(ByRef myDataGridView As DataGridView, ByRef listRecord As List(Of Integer))
        Try
            With myDataGridView
                'Start delete from end list record
                For X As Integer = listRecord.Count - 1 To 0 Step -1
                    If .RowCount > 1 Then
                        Dim rowIndex As Integer = listRecord.Item(X)
                        If rowIndex + 1 <= .RowCount Then
                            .Rows.RemoveAt(listRecord.Item(X))

                        End If
                    End If
                Next

            End With


        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Clears every row when there is more than one, then selects the first row that remains, which
    ''' is the regenerated placeholder row.
    ''' </summary>
    Public Shared Sub DataGridViewDelAll(ByRef myDataGridView As DataGridView)
        With myDataGridView
            If .RowCount > 1 Then
                .Rows.Clear()
                .CurrentCell = .Rows(0).Cells(0)
                .Rows(0).Selected = True
            End If
        End With
    End Sub

    ''' <summary>
    ''' Fills an output-fields grid with one row per header and sets two light columns from the flag
    ''' strings: column 1 from strCheckedOutput, column 2 from strCheckedOutputVertical. Z is
    ''' 0-based while Mid is 1-based, hence Z + 1.
    ''' </summary>
    Public Shared Function LoadCollectionOutputFields(ByRef myDataGridView As DataGridView, ByRef myArray() As String, ByRef strCheckedOutput As String, ByRef strCheckedOutputVertical As String) As Boolean
        LoadCollectionOutputFields = False
        Try
            Dim I As Integer = 0


            Dim indexColumnOutpit As Integer = 1
            Dim indexColumnOutpitVertical As Integer = 2

            With myDataGridView
                .Rows.Clear()
                Dim LenCheckedOutput As Integer = Len(strCheckedOutput)
                Dim LenCheckedVerticalOutput As Integer = Len(strCheckedOutputVertical)
                For Z As Long = LBound(myArray) To UBound(myArray)
                    .Rows.Add(myArray(Z))

                    ' The test allows Z equal to the length, where Mid returns "" and the cell
                    ' becomes TurnedOff. For example "101" with 5 headers gives On, Off, On, Off,
                    ' and the fifth row stays unset.
                    If Z <= LenCheckedOutput Then
                        If Mid(strCheckedOutput, Z + 1, 1) = "1" Then
                            .Item(indexColumnOutpit, I).Value = LightStatus.TurnedOn
                        Else
                            .Item(indexColumnOutpit, I).Value = LightStatus.TurnedOff
                        End If
                    End If

                    If Z <= LenCheckedVerticalOutput Then
                        If Mid(strCheckedOutputVertical, Z + 1, 1) = "1" Then
                            .Item(indexColumnOutpitVertical, I).Value = LightStatus.TurnedOn
                        Else
                            .Item(indexColumnOutpitVertical, I).Value = LightStatus.TurnedOff
                        End If
                    End If
                    I += 1
                Next
            End With
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same fill as LoadCollectionOutputFields, but stores True and False for checkbox columns
    ''' instead of LightStatus values.
    ''' </summary>
    Public Shared Function LoadCollectionShortOutputFields(ByRef myDataGridView As DataGridView, ByRef myArray() As String, ByRef strCheckedOutput As String, ByRef strCheckedOutputVertical As String) As Boolean
        LoadCollectionShortOutputFields = False
        Try
            Dim I As Integer = 0


            Dim indexColumnOutpit As Integer = 1
            Dim indexColumnOutpitVertical As Integer = 2

            With myDataGridView
                .Rows.Clear()
                Dim LenCheckedOutput As Integer = Len(strCheckedOutput)
                Dim LenCheckedVerticalOutput As Integer = Len(strCheckedOutputVertical)
                For Z As Long = LBound(myArray) To UBound(myArray)
                    .Rows.Add(myArray(Z))

                    If Z <= LenCheckedOutput Then
                        If Mid(strCheckedOutput, Z + 1, 1) = "1" Then
                            .Item(indexColumnOutpit, I).Value = True
                        Else
                            .Item(indexColumnOutpit, I).Value = False
                        End If
                    End If

                    If Z <= LenCheckedVerticalOutput Then
                        If Mid(strCheckedOutputVertical, Z + 1, 1) = "1" Then
                            .Item(indexColumnOutpitVertical, I).Value = True
                        Else
                            .Item(indexColumnOutpitVertical, I).Value = False
                        End If
                    End If
                    I += 1
                Next
            End With
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reverse of LoadCollectionOutputFields: one character per grid row, "1" for TurnedOn and "0"
    ''' otherwise, so each result is as long as Rows.Count. Both outputs are reset to Nothing first.
    ''' </summary>
    Public Shared Function StrCkeckedOutputFields(ByRef myDataGridView As DataGridView, ByRef strCheckedOutput As String, ByRef strCheckedOutputVertical As String) As Boolean
        StrCkeckedOutputFields = False
        Try
            Dim I As Integer
            Dim indexColumnOutpit As Integer = 1
            Dim indexColumnOutpitVertical As Integer = 2

            strCheckedOutput = Nothing
            strCheckedOutputVertical = Nothing

            With myDataGridView

                For I = 0 To .Rows.Count - 1
                    If .Item(indexColumnOutpit, I).Value = LightStatus.TurnedOn Then
                        strCheckedOutput = strCheckedOutput & "1"
                    Else
                        strCheckedOutput = strCheckedOutput & "0"
                    End If

                    If .Item(indexColumnOutpitVertical, I).Value = LightStatus.TurnedOn Then
                        strCheckedOutputVertical = strCheckedOutputVertical & "1"
                    Else
                        strCheckedOutputVertical = strCheckedOutputVertical & "0"
                    End If

                Next
            End With


            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Checkbox version of StrCkeckedOutputFields; a cell counts as "1" only when its value equals
    ''' True.
    ''' </summary>
    Public Shared Function StrCkeckedShortOutputFields(ByRef myDataGridView As DataGridView, ByRef strCheckedOutput As String, ByRef strCheckedOutputVertical As String) As Boolean
        StrCkeckedShortOutputFields = False
        Try
            Dim I As Integer
            Dim indexColumnOutpit As Integer = 1
            Dim indexColumnOutpitVertical As Integer = 2

            strCheckedOutput = Nothing
            strCheckedOutputVertical = Nothing

            With myDataGridView

                For I = 0 To .Rows.Count - 1
                    If .Item(indexColumnOutpit, I).Value = True Then
                        strCheckedOutput = strCheckedOutput & "1"
                    Else
                        strCheckedOutput = strCheckedOutput & "0"
                    End If

                    If .Item(indexColumnOutpitVertical, I).Value = True Then
                        strCheckedOutputVertical = strCheckedOutputVertical & "1"
                    Else
                        strCheckedOutputVertical = strCheckedOutputVertical & "0"
                    End If

                Next
            End With


            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Loads the non-empty strings into the combo box and shows the item at myIndexPozition, or the
    ''' first item when the index is out of range. Empty strings are skipped, so the index counts
    ''' only the items actually added. Only Text is set, not SelectedIndex.
    ''' </summary>
    Public Shared Sub LoadComboBox(ByRef myComboBox As ComboBox, ByRef myArray() As String, ByRef myIndexPozition As Integer)
        Dim TextItemsArray As String
        With myComboBox
            .Items.Clear()
            If myArray IsNot Nothing Then
                For Each TextItemsArray In myArray
                    If Not String.IsNullOrEmpty(TextItemsArray) Then .Items.Add(TextItemsArray)
                Next
            End If

            If (myIndexPozition > -1 And myIndexPozition <= .Items.Count - 1) Then
                .Text = .Items(myIndexPozition).ToString
            ElseIf .Items.Count > 0 Then
                .Text = .Items(0).ToString
            End If

        End With
    End Sub

    ''' <summary>
    ''' Lists every header, then checks items from the flag string, whose character n belongs to
    ''' item n. Ticker and System Time are always checked, whatever the string says; a short or
    ''' empty string leaves the other items unchecked.
    ''' </summary>
    Public Shared Sub LoadCheckedListBox(ByRef myCheckedListBox As CheckedListBox, ByRef myArray() As String, ByRef strChecked As String)
        Dim TextItemsArray As String = Nothing
        Dim Count1 As Long
        Dim countItems As Long

        With myCheckedListBox
            .Items.Clear()
            Dim LenStrChecked As Integer = Len(strChecked)

            'load list of source of data
            For Count1 = LBound(myArray) To UBound(myArray)
                .Items.Add(myArray(Count1))
            Next

            'set checked state
            countItems = .Items.Count
            For Count1 = 1 To countItems
                TextItemsArray = .Items.Item(Count1 - 1).ToString
                If StrComp(TextItemsArray, textTicker, vbTextCompare) = 0 Or StrComp(TextItemsArray, textSystemTime, vbTextCompare) = 0 Then
                    .SetItemChecked(Count1 - 1, True)
                ElseIf Count1 <= LenStrChecked AndAlso Mid(strChecked, Count1, 1) = "1" Then
                    .SetItemChecked(Count1 - 1, True)
                End If
            Next

        End With
    End Sub
    ''' <summary>
    ''' Builds a flag string with "1" for each checked item. An empty list returns Nothing, and an
    ''' exception returns the preset "1".
    ''' </summary>
    Public Shared Function ReturnStrCheckedListBox(ByRef myCheckedListBox As CheckedListBox) As String

        ReturnStrCheckedListBox = "1"

        Try
            Dim i As Long
            Dim strChecked As String = Nothing
            With myCheckedListBox
                For i = 1 To .Items.Count
                    If .GetItemChecked(i - 1) = True Then
                        strChecked = strChecked & "1"
                    Else
                        strChecked = strChecked & "0"
                    End If
                Next
            End With

            Return strChecked

        Catch ex As Exception
        End Try

    End Function

    ''' <summary>
    ''' Maps specific fill-colour integers to Excel colour-index numbers through a fixed table. Some
    ''' inputs share a result, -4142 is returned unchanged, and any value not listed gives 1.
    ''' </summary>
    Public Function DecodeFillColorXL(ByVal KodFillColor As Integer) As Integer
        DecodeFillColorXL = 1
        Select Case KodFillColor
            Case Is = -16777216
                Return 1
            Case -32640
                Return 38
            Case -65536
                Return 3
            Case -8372160
                Return 53
            Case -8388608
                Return 9
            Case -12582912
                Return 30
            Case -128
                Return 36
            Case -256
                Return 6
            Case -32704
                Return 46
            Case -32768
                Return 45
            Case -8372224
                Return 53
            Case -8355840
                Return 12
            Case -8323200
                Return 4
            Case -8323328
                Return 43
            Case -16711936
                Return 50
            Case -16744448
                Return 10
            Case -16760832
                Return 51
            Case -8355776
                Return 12
            Case -16711808
                Return 4
            Case -16711872
                Return 43
            Case -16744320
                Return 14
            Case -16744384
                Return 10
            Case -16760768
                Return 51
            Case -8355712
                Return 16
            Case -8323073
                Return 8
            Case -16711681
                Return 28
            Case -16760704
                Return 11
            Case -16776961
                Return 5
            Case -16777088
                Return 11
            Case -12550016
                Return 14
            Case -16744193
                Return 41
            Case -16744256
                Return 23
            Case -8355585
                Return 39
            Case -16777056
                Return 11
            Case -16777152
                Return 25
            Case -4144960
                Return 15
            Case -8355648
                Return 37
            Case -8388544
                Return 9
            Case -8388480
                Return 29
            Case -12582848
                Return 21
            Case -32513
                Return 38
            Case -65281
                Return 7
            Case -65408
                Return 26
            Case -8388353
                Return 13
            Case -12582784
                Return 21
            Case -1
                Return 2
            Case -4142
                Return -4142
            Case Else
                Return 1
        End Select

    End Function

    ''' <summary>
    ''' Returns the relative A1 address of the last cell that holds content on the sheet, or
    ''' startAddress if anything fails. Excel's last cell can be one that is only formatted, so when
    ''' it is empty the last row and last column are found with separate backward searches and
    ''' combined. For example a last cell D10 that is blank, with content in B7 and C5, gives "C7".
    ''' </summary>
    Public Shared Function GotoLastCell(ByVal SheetName As String, ByVal startAddress As String) As String
        GotoLastCell = startAddress
        On Error GoTo line1
        GotoLastCell = startAddress


        Dim mSpecialCells As Excel.XlCellType = Excel.XlCellType.xlCellTypeLastCell
        Dim mLookAt As Excel.XlLookAt = Excel.XlLookAt.xlPart
        Dim mLookin As Excel.XlFindLookIn = Excel.XlFindLookIn.xlFormulas
        Dim mSearchOrder As Excel.XlSearchOrder = Excel.XlSearchOrder.xlByRows
        Dim mSearchDirection As Excel.XlSearchDirection = Excel.XlSearchDirection.xlPrevious

        With MyExcel.Worksheets(SheetName)
            Dim cellLastCell As String = .Range(startAddress).SpecialCells(mSpecialCells).Address(False, False, Excel.XlReferenceStyle.xlA1)
            Dim LastValue As String = .Range(cellLastCell).Value
            'check last cell
            If cellLastCell = "A1" Then
                GotoLastCell = cellLastCell
            ElseIf LastValue = "" Or LastValue = " " Then
                ' Searching backward from the start cell wraps around to the end of the range, so
                ' the first hit is the last row holding any text or formula. A search with no hit
                ' makes .Row fail, and the error handler then returns startAddress.
                Dim LastRow As Integer = .Range(startAddress, .Range(startAddress).SpecialCells(mSpecialCells)).Cells.Find(What:="*", After:=.Range(startAddress), LookAt:=mLookAt, LookIn:=mLookin, SearchOrder:=mSearchOrder, SearchDirection:=mSearchDirection, MatchCase:=False).Row
                Dim LastColumn As Integer = .Range(startAddress, .Range(startAddress).SpecialCells(mSpecialCells)).Cells.Find(What:="*", After:=.Range(startAddress), LookAt:=mLookAt, LookIn:=mLookin, SearchOrder:=Excel.XlSearchOrder.xlByColumns, SearchDirection:=mSearchDirection, MatchCase:=False).Column
                GotoLastCell = .Cells(LastRow, LastColumn).Address(False, False)
            Else
                GotoLastCell = .Range(startAddress).SpecialCells(mSpecialCells).Address(False, False, Excel.XlReferenceStyle.xlA1)
            End If
        End With
        Exit Function
' Any error lands here and returns the value already assigned: startAddress, or an address set
' before the failure.
line1:
        Err.Clear()
    End Function
    ''' <summary>
    ''' Turns Excel screen updating on or off, with a wait cursor while it is off. Failures are
    ''' ignored, so calling it without a live Excel is harmless.
    ''' </summary>
    Public Shared Sub ExcelScreenUpdating(ByVal Flag As Boolean)
        Try
            With MyExcel
                .ScreenUpdating = Flag
                If Flag Then
                    .Cursor = Excel.XlMousePointer.xlDefault
                Else
                    .Cursor = Excel.XlMousePointer.xlWait
                End If

            End With
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Same pattern as ExcelScreenUpdating, but toggles whether Excel accepts user input.
    ''' </summary>
    Public Shared Sub ExcelInteractive(ByVal Flag As Boolean)
        Try
            With MyExcel
                .Interactive = Flag
                If Flag Then
                    .Cursor = Excel.XlMousePointer.xlDefault
                Else
                    .Cursor = Excel.XlMousePointer.xlWait
                End If

            End With
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Maps a log event to its localized text; it returns Nothing before LoadAllConstantLanguage
    ''' has run and for events outside the list.
    ''' </summary>
    Public Shared Function DecodeLogEven(ByRef logEven As LogEvent) As String
        Select Case logEven
            Case LogEvent.RequestStarted
                Return textRequestStarted
            Case LogEvent.RequetFinished
                Return textRequetFinished
            Case LogEvent.RequestTimeOuted
                Return textRequestTimeOuted
            Case LogEvent.RequestCanceled
                Return textRequestCanceled
            Case LogEvent.RequestAborted
                Return textRequestAborted
            Case LogEvent.DataError
                Return textDataError
            Case LogEvent.ConnectionError
                Return textConnectionError
            Case LogEvent.ResponseError
                Return textResponseError
            Case LogEvent.NoConnection
                Return textNoConnection

            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Looks for a worksheet of that name in the active workbook, ignoring case. An empty name, or
    ''' any error such as no open workbook, gives False.
    ''' </summary>
    Private Function FindSheetName(ByRef SheetName As String) As Boolean
        FindSheetName = False
        Try
            If Len(SheetName) > 0 Then
                With MyExcel.ActiveWorkbook.Worksheets
                    For I As Integer = 1 To .Count
                        If StrComp(.Item(I).Name.ToString, SheetName, vbTextCompare) = 0 Then
                            Return True
                        End If
                    Next I
                End With
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Reads the title in cell A1 of the output sheet and finds the data source name and the update
    ''' interval, the same layout StartRealTime builds. Sources are tried in a fixed order, and the
    ''' first name found sets TypeSourseOfData even when the interval later fails to parse. It
    ''' returns True only when a numeric interval follows textUpdate.
    ''' </summary>
    Private Function ObrabotkaTitleRTQSheetName(ByRef TypeSourseOfData As TypeWebRequest, ByRef UpdateSheet As Integer) As Boolean
        ObrabotkaTitleRTQSheetName = False
        Try
            'test TitleRTQSheetName 
            Dim TitleRTQSheetName As String



            TitleRTQSheetName = MyExcel.ActiveWorkbook.Worksheets(My.Settings.OutputSheetName).Range("A1").Value
            Dim index As Integer = -1

            If InStr(TitleRTQSheetName, textYahooServerFree15mDelayedQuotes, vbTextCompare) > 0 Then
                TypeSourseOfData = TypeWebRequest.WebYahooServerFree15mDelayedQuotes
                ' index is the first position after the source name. For example "Yahoo! Finance
                ' (default)" starting at 1 and 24 characters long gives 25.
                index = (InStr(TitleRTQSheetName, textYahooServerFree15mDelayedQuotes, vbTextCompare) + Len(textYahooServerFree15mDelayedQuotes))
            ElseIf InStr(TitleRTQSheetName, textYahooServerSummaryQuotes, vbTextCompare) > 0 Then
                TypeSourseOfData = TypeWebRequest.WebYahooServerSummaryQuotes
                index = (InStr(TitleRTQSheetName, textYahooServerSummaryQuotes, vbTextCompare) + Len(textYahooServerSummaryQuotes))
            ElseIf InStr(TitleRTQSheetName, textYahooServerOrderBookQuotes, vbTextCompare) > 0 Then
                TypeSourseOfData = TypeWebRequest.WebYahooServerOrderBookQuotes
                index = (InStr(TitleRTQSheetName, textYahooServerOrderBookQuotes, vbTextCompare) + Len(textYahooServerOrderBookQuotes))
            ElseIf InStr(TitleRTQSheetName, textMSNMoneyServer, vbTextCompare) > 0 Then
                TypeSourseOfData = TypeWebRequest.WebMSNMoney
                index = (InStr(TitleRTQSheetName, textMSNMoneyServer, vbTextCompare) + Len(textMSNMoneyServer))
            ElseIf InStr(TitleRTQSheetName, textAlphavantageQuotes, vbTextCompare) > 0 Then
                TypeSourseOfData = TypeWebRequest.Alphavantage
                index = (InStr(TitleRTQSheetName, textAlphavantageQuotes, vbTextCompare) + Len(textAlphavantageQuotes))
            ElseIf InStr(TitleRTQSheetName, textAVBatchQuotes, vbTextCompare) > 0 Then
                TypeSourseOfData = TypeWebRequest.AVBatchRealTime
                index = (InStr(TitleRTQSheetName, textAVBatchQuotes, vbTextCompare) + Len(textAVBatchQuotes))
            End If
            If index > 0 Then
                ' textUpdate is searched for from the end of the source name, so the interval
                ' belongs to the name just found.
                Dim indexPerodUpdate1 As Integer = InStr(index, TitleRTQSheetName, textUpdate, vbTextCompare)
                If indexPerodUpdate1 > 0 Then
                    Dim TextInterval As String
                    Dim indexPerodUpdate2 As Integer = 0
                    ' The unit text is searched for from index plus the length of textUpdate. With
                    ' the example, "/ Update interval: " (19 characters) at 25 puts the number at
                    ' 44; a unit found at 46 gives Mid(title, 44, 2) = "30".
                    indexPerodUpdate2 = InStr((index + Len(textUpdate)), TitleRTQSheetName, textSek, vbTextCompare)
                    If indexPerodUpdate2 > 0 Then
                        TextInterval = Mid(TitleRTQSheetName, indexPerodUpdate1 + Len(textUpdate), indexPerodUpdate2 - (indexPerodUpdate1 + Len(textUpdate)))
                    Else
                        ' With no unit text, everything after textUpdate is taken as the interval.
                        TextInterval = Mid(TitleRTQSheetName, indexPerodUpdate1 + Len(textUpdate))
                    End If
                    ' A non-numeric interval leaves UpdateSheet unchanged and the result False.
                    If IsNumeric(TextInterval) Then
                        UpdateSheet = CInt(TextInterval)
                        Return True
                    End If

                End If
            End If

        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Collects the column headers of a per-ticker vertical sheet from row 2, reading left to right
    ''' from A2 and stopping at the first empty cell or after 50 columns. It returns True when at
    ''' least one header was found.
    ''' </summary>
    Private Function ObrabotkaColumnVerticalSheet(ByRef SheetNameVertical As String, ByRef listColumn As List(Of String)) As Boolean
        ObrabotkaColumnVerticalSheet = False
        Try

            Dim StartAdressExcel As String = GotoLastCell(My.Settings.OutputSheetName, startAddress:="A1")
            Dim VerticalColumn As Excel.Range = MyExcel.ActiveWorkbook.Worksheets(SheetNameVertical).Range("A2")
            Dim VerticalRow As Excel.Range = MyExcel.ActiveWorkbook.Worksheets(SheetNameVertical).Range(StartAdressExcel)
            Dim myColumn As String
            Dim sRTQRow As Integer = VerticalRow.Row
            listColumn.Clear()
            For I As Integer = 1 To 50

                ' Cells is relative to A2, so Cells(1, I) is row 2, column I.
                myColumn = VerticalColumn.Cells(1, I).value
                If Len(myColumn) > 0 Then
                    listColumn.Add(myColumn)
                Else
                    Exit For
                End If

            Next
            If listColumn.Count > 0 Then
                ObrabotkaColumnVerticalSheet = True
            End If
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Reads the output sheet layout: row 1 holds the title, row 2 the headers (left to right until
    ''' an empty cell, at most 50), and column A from row 3 on holds the tickers. Tickers are read
    ''' until an empty cell or the last used row from GotoLastCell. Both lists must be non-empty for
    ''' True.
    ''' </summary>
    Private Function ObrabotkaColumnRTQSheet(ByRef list As List(Of String), ByRef listColumn As List(Of String)) As Boolean
        ObrabotkaColumnRTQSheet = False
        Try

            Dim StartAdressExcel As String = GotoLastCell(My.Settings.OutputSheetName, startAddress:="A1")
            Dim VerticalColumn As Excel.Range = MyExcel.ActiveWorkbook.Worksheets(My.Settings.OutputSheetName).Range("A1")
            Dim VerticalRow As Excel.Range = MyExcel.ActiveWorkbook.Worksheets(My.Settings.OutputSheetName).Range(StartAdressExcel)
            Dim myColumn As String
            Dim sRTQRow As Integer = VerticalRow.Row
            list.Clear()
            listColumn.Clear()
            For I As Integer = 1 To 50

                myColumn = VerticalColumn.Cells(2, I).value
                If Len(myColumn) > 0 Then
                    listColumn.Add(myColumn)
                Else
                    Exit For
                End If

            Next


            ' The last used row bounds the scan; for example a last cell of F12 reads rows 3 to
            ' 12.
            For I As Integer = 3 To sRTQRow
                myColumn = VerticalColumn.Cells(I, 1).value
                If Len(myColumn) > 0 Then
                    list.Add(myColumn)
                Else
                    Exit For
                End If

            Next
            If list.Count > 0 And listColumn.Count > 0 Then
                ObrabotkaColumnRTQSheet = True
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Builds one record per ticker from the output sheet's headers. A header is on (1) only when
    ''' the ticker's own vertical sheet, named as the vertical sheet setting followed by the ticker
    ''' in parentheses, also lists it; otherwise it is off (0). Index 0, the ticker header, is
    ''' skipped. DataGrid is assigned only on success.
    ''' </summary>
    Private Function CheckListColumnAndReturnArrayList(ByRef list As List(Of String), ByRef listColumn As List(Of String), ByRef IndexWeb As TypeWebRequest, ByRef DataGrid As ArrayList) As Boolean
        CheckListColumnAndReturnArrayList = False
        Try
            Dim _DataGrid As New ArrayList
            Dim mTempStrTicker As String, TextSave As String
            Dim myListColumnVertical As New List(Of String)
            Dim rezCheckTable As Boolean = False
            With list
                For indexTicker As Integer = 1 To .Count

                    mTempStrTicker = .Item(indexTicker - 1)
                    ' The list holds only non-empty tickers, so Asc never receives an empty string
                    ' here.
                    If Len(mTempStrTicker) <> 1 Or Asc(mTempStrTicker) <> 0 Then
                        TextSave = mTempStrTicker & ":"
                        ' For example a vertical setting of "V" and ticker IBM look for a sheet
                        ' named "V(IBM)".
                        Dim titleTable As String = My.Settings.VerticalOutputSheetName & "(" & mTempStrTicker & ")"
                        If FindSheetName(titleTable) Then

                            If ObrabotkaColumnVerticalSheet(titleTable, myListColumnVertical) Then
                                rezCheckTable = True
                            Else
                                rezCheckTable = False
                            End If
                        Else
                            rezCheckTable = False
                        End If

                        For columnIndex As Integer = 1 To listColumn.Count - 1
                            Dim ColumnName As String = listColumn.Item(columnIndex)
                            Dim StateColumn As Integer
                            If rezCheckTable = True Then
                                ' CheckState.Checked and Unchecked are 1 and 0, so the state
                                ' enters the record as the usual 1 or 0.
                                StateColumn = CheckedColumnINVerticalListColumn(ColumnName, myListColumnVertical)
                            Else
                                StateColumn = CheckState.Unchecked
                            End If
                            Dim ReturnNameColumnFieldRez As String = ReturnNameField(ColumnName, IndexWeb)
                            ' One header unknown to the source makes the whole sheet unreadable:
                            ' the method returns False and ObrabotkaActiveWorkBook fails.
                            If ReturnNameColumnFieldRez Is Nothing Then
                                Return False
                            End If
                            ' The stored index is the header's position on the sheet, starting at
                            ' 1 after the ticker column.
                            TextSave += ReturnNameColumnFieldRez & vbTab & columnIndex & vbTab & StateColumn & ";"
                        Next

                        _DataGrid.Add(TextSave)
                    End If
                Next

            End With
            DataGrid = _DataGrid
            Return True
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Reports Checked when the column name appears in the list, compared without case, and
    ''' Unchecked otherwise.
    ''' </summary>
    Private Function CheckedColumnINVerticalListColumn(ByRef ColumnName As String, ByRef VerticalListColumn As List(Of String)) As CheckState
        CheckedColumnINVerticalListColumn = CheckState.Unchecked
        With VerticalListColumn
            For i As Integer = 0 To .Count - 1
                If StrComp(ColumnName, .Item(i), vbTextCompare) = 0 Then
                    Return CheckState.Checked
                End If
            Next
        End With
    End Function
    ''' <summary>
    ''' Builds a flag string with one character per header of the source array, "1" when that header
    ''' appears in listColumn (ignoring case). For example Ticker, Bid and System Time on the
    ''' 15-minute source give "1001", fifteen zeros, then "1". A source outside the cases returns
    ''' Nothing.
    ''' </summary>
    Private Function ListColumnToString(ByRef listColumn As List(Of String), ByRef IndexWeb As TypeWebRequest) As String
        ListColumnToString = Nothing
        Dim myFind As String = "0"
        Select Case IndexWeb
            Case TypeWebRequest.WebYahooServerFree15mDelayedQuotes
                For iA As Integer = LBound(ArrayYahoo15M) To UBound(ArrayYahoo15M)
                    myFind = "0"
                    For iList As Integer = 1 To listColumn.Count
                        If StrComp(listColumn(iList - 1), ArrayYahoo15M(iA), vbTextCompare) = 0 Then
                            myFind = "1"
                            Exit For
                        End If
                    Next
                    ListColumnToString += myFind
                Next
            Case TypeWebRequest.Alphavantage
                For iA As Integer = LBound(ArrayAlphavantageSnapShotData) To UBound(ArrayAlphavantageSnapShotData)
                    myFind = "0"
                    For iList As Integer = 1 To listColumn.Count
                        If StrComp(listColumn(iList - 1), ArrayAlphavantageSnapShotData(iA), vbTextCompare) = 0 Then
                            myFind = "1"
                            Exit For
                        End If
                    Next
                    ListColumnToString += myFind
                Next

            Case TypeWebRequest.AVBatchRealTime
                For iA As Integer = LBound(ArrayAVBatchRealTimeData) To UBound(ArrayAVBatchRealTimeData)
                    myFind = "0"
                    For iList As Integer = 1 To listColumn.Count
                        If StrComp(listColumn(iList - 1), ArrayAVBatchRealTimeData(iA), vbTextCompare) = 0 Then
                            myFind = "1"
                            Exit For
                        End If
                    Next
                    ListColumnToString += myFind
                Next
            Case TypeWebRequest.WebYahooServerOrderBookQuotes
                For iA As Integer = LBound(ArrayYahooOrderBookQuotes) To UBound(ArrayYahooOrderBookQuotes)
                    myFind = "0"
                    For iList As Integer = 1 To listColumn.Count
                        If StrComp(listColumn(iList - 1), ArrayYahooOrderBookQuotes(iA), vbTextCompare) = 0 Then
                            myFind = "1"
                            Exit For
                        End If
                    Next
                    ListColumnToString += myFind
                Next
            Case TypeWebRequest.WebYahooServerSummaryQuotes
                For iA As Integer = LBound(ArrayYahooSummaryQuotes) To UBound(ArrayYahooSummaryQuotes)
                    myFind = "0"
                    For iList As Integer = 1 To listColumn.Count
                        If StrComp(listColumn(iList - 1), ArrayYahooSummaryQuotes(iA), vbTextCompare) = 0 Then
                            myFind = "1"
                            Exit For
                        End If
                    Next
                    ListColumnToString += myFind
                Next
            Case TypeWebRequest.WebMSNMoney
                For iA As Integer = LBound(ArrayMSNMoneySnapShotData) To UBound(ArrayMSNMoneySnapShotData)
                    myFind = "0"
                    For iList As Integer = 1 To listColumn.Count
                        If StrComp(listColumn(iList - 1), ArrayMSNMoneySnapShotData(iA), vbTextCompare) = 0 Then
                            myFind = "1"
                            Exit For
                        End If
                    Next
                    ListColumnToString += myFind
                Next


        End Select
    End Function

    ''' <summary>
    ''' Chains the workbook readers: the output sheet must exist, its title must give a source and
    ''' interval, it must have headers and tickers, and every header must be known to the source.
    ''' Only then are the records, both flag strings and the interval set, and True returned.
    ''' Earlier outputs such as SourceType may still be changed when a later step fails.
    ''' </summary>
    Private Function ObrabotkaActiveWorkBook(ByRef _DataGrid As ArrayList, ByRef SourceType As TypeWebRequest, ByRef strChecked As String, ByRef strCheckedVertical As String, ByRef IntervalUpdate As Integer) As Boolean
        ObrabotkaActiveWorkBook = False
        Dim UpdateSheet As Integer
        Try
            Dim list As New List(Of String)
            Dim listUroven As New List(Of String)
            If FindSheetName(My.Settings.OutputSheetName) Then
                If ObrabotkaTitleRTQSheetName(SourceType, UpdateSheet) Then
                    If ObrabotkaColumnRTQSheet(list, listUroven) Then

                        If CheckListColumnAndReturnArrayList(list, listUroven, SourceType, _DataGrid) Then
                            ' The main flag string comes from the sheet headers, and its length
                            ' sets the length of the vertical string built next.
                            strChecked = ListColumnToString(listUroven, SourceType)
                            strCheckedVertical = ListColumnToStringVerticall(_DataGrid, Len(strChecked), SourceType)
                            IntervalUpdate = UpdateSheet

                            Return True
                        End If

                    End If
                End If
            End If

        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Builds the vertical flag string, which has mLen characters, from the per-ticker states in
    ''' the records. The first character, the ticker column, is always "1". Any exception, such as a
    ''' field key that matches no header and gives a position of -1, shows a message box and returns
    ''' Nothing.
    ''' </summary>
    Private Function ListColumnToStringVerticall(ByRef DataGrid As ArrayList, ByRef mLen As Integer, ByRef IndexWeb As TypeWebRequest) As String
        Dim myFindRow As Integer
        Dim strBlock As String
        Dim strBlockSb As StringBuilder
        Dim myFindColumn As Integer

        Try
            myFindRow = 0
            strBlock = New String("0", (mLen - 1))
            strBlock = "1" & strBlock
            strBlockSb = New StringBuilder(strBlock)
            ' Flags are merged across all tickers: a field becomes "1" if any ticker has it on.
            ' The position is the field's index in the source's display array, found through
            ' ListColumnToString, not the order of fields in the record. Example on the 15-minute
            ' source with the records "A:last<TAB>1<TAB>1;" and "B:last<TAB>1<TAB>0;": the
            ' result is "101" followed by 17 zeros.
            For Each item As String In DataGrid
                ' Everything after the first colon is the field part of the record.
                myFindRow = InStr(item, ":", vbTextCompare)
                If myFindRow > 0 Then
                    Dim ArraySTIcker() As String = Split(Mid(item, myFindRow + 1), ";")
                    For Each itemTickerWebFields As String In ArraySTIcker
                        Dim ArrayTickerWebField() As String = Split(itemTickerWebFields, vbTab)
                        If IsArray(ArrayTickerWebField) Then
                            If Len(ArrayTickerWebField(0)) > 0 And ArrayTickerWebField.Count = 3 Then
                                ' The key is turned into its header and run through
                                ' ListColumnToString, and the position of the single "1" in the
                                ' result is that header's index.
                                myFindColumn = ListColumnToString(New List(Of String) From {ReturnNameColumnField(ArrayTickerWebField(0), IndexWeb)}, IndexWeb).IndexOf("1")
                                If ArrayTickerWebField(2) = "1" Then
                                    strBlockSb.Chars(myFindColumn) = "1"
                                End If
                            End If
                        End If
                    Next
                End If
            Next
            Return strBlockSb.ToString

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, TitleProject)
        End Try
    End Function

    ''' <summary>
    ''' Appends the text to a fixed log file, stamped "[MM/dd/yyyy hh:mm:ss.fff]" with a 12-hour
    ''' clock and followed by a blank line. The three fractional digits come from Timer; for example
    ''' 3725.0456 formats as "3725.046" and gives "046". Empty text writes nothing, and errors are
    ''' ignored.
    ''' </summary>
    Public Shared Sub WriteLogFile(ByRef strText As String)
        Try
            Dim strPathToFolder As String = "F:\VB.Net.Project\RTQuotesXL\RTQuotes.Log"

            If Not String.IsNullOrEmpty(strText) Then
                My.Computer.FileSystem.WriteAllText(strPathToFolder, String.Format("[{0}]: {1}{2}{2}", Format(Now(), "MM/dd/yyyy hh:mm:ss") & "." & Right(Format(DateAndTime.Timer, "#0.000"), 3), strText, vbNewLine), True)
            End If


        Catch myEx As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns the "Path" value stored under the product's key in the current-user registry,
    ''' falling back to the user's Documents folder when the key or the value is missing or empty.
    ''' </summary>
    Public Shared Function PathToFolderAllFiles() As String
        Dim regKey As RegistryKey
        regKey = Registry.CurrentUser.OpenSubKey("Software\BRAREREL\" & GroupNameProduct & "\")
        With regKey
            If regKey IsNot Nothing Then
                Dim strPathToFolder As String = regKey.GetValue("Path")
                ' The key is closed once the value has been read, before any return.
                regKey.Close()

                If Not String.IsNullOrEmpty(strPathToFolder) Then
                    Return strPathToFolder
                Else
                    Return Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
                End If
            Else
                Return Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
            End If
        End With
    End Function
End Class
