' Turns the summary web page for one symbol into a YahooSnapShotData that holds a single quote of
' the kind the page shows. Parse reads the whole stream into an HtmlDocument and gets the header,
' last price, change, percent change and trade time through the public Parse* helpers. It then
' finds two layout tables by their width attribute and chooses the quote class from the symbol and
' the first table's HTML. Each helper searches the document on its own and returns an empty
' string, zero or the current time when its element is missing.
Imports ObviLin.Api.Data

Imports HtmlParser

Namespace Api.Responses
''' <summary>
''' LoadYahooSnapShotDataResponse
''' </summary>
Public Class LoadYahooSnapShotDataResponse
    Inherits IxdeliaWebResponse

    Public Sub New(ByVal manager As Manager, ByRef symbol As String)
        MyBase.New(manager)
        _symbol = symbol
    End Sub


    Private ReadOnly _symbol As String


    Private _snapShotData As YahooSnapShotData
    Public ReadOnly Property SnapShotData() As YahooSnapShotData
        Get
            Return _snapShotData
        End Get
    End Property

    #Region " Parse "

    Public Overrides Sub Parse(ByRef dataStream As System.IO.StreamReader)
        Try
            Using sr = New IO.StreamReader(dataStream.BaseStream)

                Dim page As String = sr.ReadToEnd()
                Dim current As HtmlDocument = HtmlDocument.Create(page)

                ' When no document can be built, Parse ends here before _snapShotData is assigned,
                ' so SnapShotData keeps the value an earlier call left, or Nothing on a first
                ' call.
                If (current Is Nothing) Then Exit Try

                _snapShotData = New YahooSnapShotData(_symbol)

                ' These values are computed before the quote type is known, so every branch below
                ' gets the same header, price, change, percent and time.
                Dim header As String = ParseHeader(current)
                Dim price As Decimal = ParseLastPrice(current)
                Dim change As Decimal = ParseChange(current)
                Dim percentChange As String = ParsePercentChange(current)
                Dim time As Date = ParseTradeTime(current)



                ' Takes the first table element whose width attribute equals the first configured
                ' width; the next line does the same with the second width, and both tables are
                ' passed whole to whichever quote class is built.
                Dim firstTable As HtmlElement = CType(current.Nodes.FindByName(IxdeliaStrings.Table).FindByAttributeNameValue(IxdeliaStrings.Width, IxdeliaStrings.FirstTableWidth)(0), HtmlElement)
                Dim secondTable As HtmlElement = CType(current.Nodes.FindByName(IxdeliaStrings.Table).FindByAttributeNameValue(IxdeliaStrings.Width, IxdeliaStrings.SecondTableWidth)(0), HtmlElement)

                ' If either table is missing, _snapShotData stays an empty container and QuoteType
                ' is not set here.
                If ((firstTable IsNot Nothing) And (secondTable IsNot Nothing)) Then

                    ' The order of the tests decides the type: a symbol with a caret, plain or
                    ' escaped, is an index whatever the tables contain; next, the first table's
                    ' HTML is checked for commodity, option, ETF and stock markers in that order,
                    ' and a page that matches several markers takes the first one; only after that
                    ' does an equals sign in the symbol mean currency.
                    If ((_symbol.Contains(IxdeliaStrings.Caret)) Or (_symbol.Contains(IxdeliaStrings.EscapedCaret))) Then
                        Dim index As New SnapShotIndex(header, price, change, percentChange, time, firstTable, secondTable)

                        _snapShotData.AddIndex(index)
                        _snapShotData.QuoteType = Enums.QuoteType.Index

                    ElseIf (firstTable.Html.Contains(IxdeliaStrings.ValueCommodity)) Then
                        Dim commodity As New SnapShotCommodity(header, price, change, percentChange, time, firstTable, secondTable)

                        _snapShotData.AddCommodity(commodity)
                        _snapShotData.QuoteType = Enums.QuoteType.Commodities

                    ElseIf (firstTable.Html.Contains(IxdeliaStrings.ValueOption)) Then
                        Dim optionQuote As New SnapShotOption(header, price, change, percentChange, time, firstTable, secondTable)

                        _snapShotData.AddOption(optionQuote)
                        _snapShotData.QuoteType = Enums.QuoteType.Options

                    ElseIf (firstTable.Html.Contains(IxdeliaStrings.ValueETF)) Then
                        Dim etf As New SnapShotETF(header, price, change, percentChange, time, firstTable, secondTable)

                        _snapShotData.AddETF(etf)
                        _snapShotData.QuoteType = Enums.QuoteType.ETF

                    ElseIf (firstTable.Html.Contains(IxdeliaStrings.ValueStock)) Then
                        Dim stock As New SnapShotStock(header, price, change, percentChange, time, firstTable, secondTable)

                        _snapShotData.AddStock(stock)
                        _snapShotData.QuoteType = Enums.QuoteType.Stock

                    ElseIf (_symbol.Contains(IxdeliaStrings.EqualsSign)) Then

                        ' Reached only when no table marker matched, so a symbol with an equals
                        ' sign is treated as currency only if its page has none of the four
                        ' markers.
                        Dim currency As New SnapShotCurrency(header, price, change, percentChange, time, firstTable, secondTable)

                        _snapShotData.AddCurrency(currency)
                        _snapShotData.QuoteType = Enums.QuoteType.Currency

                    Else

                        ' Fallback for any page that failed every earlier test.
                        Dim fund As New SnapShotMutalFund(header, price, change, percentChange, time, firstTable, secondTable)

                        _snapShotData.AddMutalFund(fund)
                        _snapShotData.QuoteType = Enums.QuoteType.MutalFunds
                    End If

                End If

            End Using

        Catch ex As Exception
        Finally
            ' Runs on success, on an early exit and on an exception, so the caller's reader is
            ' always closed.
            If (dataStream IsNot Nothing) Then dataStream.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Returns the text of the first child of the first td whose class attribute matches the
    ''' page-name class. Returns an empty string when that cell or its child is missing, or when any
    ''' exception occurs.
    ''' </summary>
    Public Function ParseHeader(ByRef doc As HtmlDocument) As String
        Try
            Dim header As String = String.Empty

            Dim elements As HtmlNodeCollection = doc.Nodes.FindByName(IxdeliaStrings.td).FindByAttributeNameValue(IxdeliaStrings.Class, IxdeliaStrings.PgName)

            If (elements.Count > 0) Then

                Dim element As HtmlElement = CType(elements(0), HtmlElement)

                If ((element IsNot Nothing) AndAlso (element.FirstChild IsNot Nothing)) Then
                    header = CType(element.FirstChild, HtmlElement).Text
                End If
            End If

            Return header

        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Function ParseLastPrice(ByRef doc As HtmlDocument) As Decimal
        Try
            ' Assigning Nothing to a Decimal gives 0, so a page without the price span returns 0,
            ' and so does any exception during the lookup or the conversion.
            Dim lastPrice As Decimal = Nothing

            Dim elements As HtmlNodeCollection = doc.Nodes.FindByName(IxdeliaStrings.span).FindByAttributeNameValue(IxdeliaStrings.Class, IxdeliaStrings.yfi_price)

            If (elements.Count > 0) Then
                Dim element As HtmlElement = CType(elements(0), HtmlElement)

                If ((element IsNot Nothing) AndAlso (element.FirstChild IsNot Nothing)) Then lastPrice = Utils.ToNumber(CType(element.FirstChild, HtmlElement).Text)
            End If

            Return lastPrice
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Searches elements of every tag name for the up-change class and checks the down-change class
    ''' only when no up element exists; the first child's text goes through Utils.ToNumber, and the
    ''' result is 0 when neither class is found.
    ''' </summary>
    Public Function ParseChange(ByRef doc As HtmlDocument) As Decimal
        Try
            Dim change As Decimal = Nothing

            Dim elements As HtmlNodeCollection = doc.Nodes.FindByAttributeNameValue(IxdeliaStrings.Class, IxdeliaStrings.ChgUp)

            If (elements.Count > 0) Then
                Dim element As HtmlElement = CType(elements(0), HtmlElement)

                If (element Is Nothing) Then Exit Try

                If ((element IsNot Nothing) AndAlso (element.FirstChild IsNot Nothing)) Then change = Utils.ToNumber(CType(element.FirstChild, HtmlElement).Text)
            Else
                elements = doc.Nodes.FindByAttributeNameValue(IxdeliaStrings.Class, IxdeliaStrings.ChgDwn)

                If (elements.Count > 0) Then
                    Dim element As HtmlElement = CType(elements(0), HtmlElement)

                    If ((element IsNot Nothing) AndAlso (element.FirstChild IsNot Nothing)) Then change = Utils.ToNumber(CType(element.FirstChild, HtmlElement).Text)
                End If
            End If

            Return change
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Uses the same up-then-down search as ParseChange but returns the last child's text
    ''' unconverted, so the change and the percentage come from the first and last children of the
    ''' same element.
    ''' </summary>
    Public Function ParsePercentChange(ByRef doc As HtmlDocument) As String
        Try
            Dim percent As String = String.Empty

            Dim elements As HtmlNodeCollection = doc.Nodes.FindByAttributeNameValue(IxdeliaStrings.Class, IxdeliaStrings.ChgUp)

            If (elements.Count > 0) Then
                Dim element As HtmlElement = CType(elements(0), HtmlElement)

                If (element Is Nothing) Then Return percent

                If ((element IsNot Nothing) AndAlso (element.LastChild IsNot Nothing)) Then percent = CType(element.LastChild, HtmlElement).Text
            Else
                elements = doc.Nodes.FindByAttributeNameValue(IxdeliaStrings.Class, IxdeliaStrings.ChgDwn)

                If (elements.Count > 0) Then
                    Dim element As HtmlElement = CType(elements(0), HtmlElement)

                    If ((element IsNot Nothing) AndAlso (element.LastChild IsNot Nothing)) Then percent = CType(element.LastChild, HtmlElement).Text
                End If
            End If

            Return percent
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Function ParseTradeTime(ByRef doc As HtmlDocument) As DateTime
        Try
            ' The current local time is the default here and is also returned on any exception, so
            ' a missing time still gives a value.
            Dim tradeTime As DateTime = DateTime.Now

            Dim elements As HtmlNodeCollection = doc.Nodes.FindByName(IxdeliaStrings.span).FindByAttributeNameValue(IxdeliaStrings.Class, IxdeliaStrings.rtq_sym)

            If (elements.Count > 0) Then
                Dim element As HtmlElement = CType(elements(0), HtmlElement)

                If ((element IsNot Nothing) AndAlso (element.FirstChild IsNot Nothing)) Then

                    ' When the span's first child has no text of its own, the time is read from
                    ' that child's first child, which covers markup where the time sits one level
                    ' deeper.
                    If (String.IsNullOrEmpty(CType(element.FirstChild, HtmlElement).Text)) Then

                        If (CType(element.FirstChild, HtmlElement).FirstChild IsNot Nothing) Then
                            tradeTime = Utils.ToSummaryTime(CType(CType(element.FirstChild, HtmlElement).FirstChild, HtmlElement).Text)
                        End If

                    Else
                        tradeTime = Utils.ToSummaryTime(CType(element.FirstChild, HtmlElement).Text)
                    End If

                End If
            End If

            Return tradeTime
        Catch ex As Exception
            Return DateTime.Now
        End Try
    End Function

    #End Region


End Class
End Namespace
