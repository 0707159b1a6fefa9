Namespace Api.Data
''' <summary>
''' Snapshot of a mutual fund quote. NetAssets, Yield and YtdReturn are kept as text, and "N/A"
''' becomes an empty string.
''' </summary>
Public Class SnapShotMutalFund
    Inherits SnapShotQuote
    ''' <summary>
    ''' With this overload NetAssetValue, Change and TradeTime stay at their type defaults.
    ''' </summary>
    Sub New(ByRef cfullName As String, ByRef firstTable As HtmlParser.HtmlElement, ByRef secondTable As HtmlParser.HtmlElement)
        ' Only FullName is set before parsing, and each table helper returns at once on Nothing.
        ' Passing no tables therefore leaves every field at its start value: 0 for decimals and an
        ' empty string for the text fields.
        Me.FullName = cfullName
        _initFirstTable(firstTable)
        _initSecondTable(secondTable)
    End Sub

    Sub New(ByRef cfullName As String, _
         ByRef cNetAssetValue As Decimal, _
         ByRef cChange As Decimal, _
         ByRef cPercentChange As String, _
         ByRef cTradeTime As DateTime, ByRef firstTable As HtmlParser.HtmlElement, ByRef secondTable As HtmlParser.HtmlElement)
        Me.FullName = cfullName
        ' NetAssetValue comes only from this argument. Neither table helper writes _NetAssetValue,
        ' so the three-argument overload always leaves it at 0.
        _NetAssetValue = cNetAssetValue
        Me.Change = cChange
        ' This binds to GetValue(String) because names are case-insensitive. A Nothing
        ' cPercentChange makes its Contains call throw.
        Me.PercentChange = getValue(cPercentChange)
        Me.TradeTime = cTradeTime
        _initFirstTable(firstTable)
        _initSecondTable(secondTable)
    End Sub

#Region "property"
    Private _NetAssetValue As Decimal
    Private _PrevClose As Decimal
    ''' <summary>
    ''' The text fields start as String.Empty, so a missing row reads as empty rather than Nothing.
    ''' _NetAssets is filled from the second table's "Total Assets:" row.
    ''' </summary>
    Private _NetAssets As String = String.Empty
    Private _Yield As String = String.Empty
    Private _YtdReturn As String = String.Empty
    Public ReadOnly Property NetAssetValue() As Decimal
        Get
            Return _NetAssetValue
        End Get
    End Property

    Public ReadOnly Property PrevClose() As Decimal
        Get
            Return _PrevClose
        End Get
    End Property

    Public ReadOnly Property NetAssets() As String
        Get
            Return _NetAssets
        End Get
    End Property

    Public ReadOnly Property Yield() As String
        Get
            Return _Yield
        End Get
    End Property

    Public ReadOnly Property YtdReturn() As String
        Get
            Return _YtdReturn
        End Get
    End Property
#End Region


#Region "private method"
    Private Sub _initFirstTable(ByRef s As HtmlParser.HtmlElement)
        If (s Is Nothing) Then
            Return
        End If
        ' Each row is cast to HtmlElement. For a repeated label, the last matching row wins.
        For Each node As HtmlParser.HtmlNode In s.Nodes
            Dim name As HtmlParser.HtmlElement = CType(CType(node, HtmlParser.HtmlElement).Nodes.FindByName("th"), HtmlParser.HtmlElementIndexer)(0)
            If (Not name Is Nothing) Then
                ' The branches run in order, so a header containing both "Prev Close:" and "Yield"
                ' sets only _PrevClose. The Count > 0 test ensures that index 0 of the td lookup
                ' exists.
                If (name.Text.Contains("Prev Close:") And CType(node, HtmlParser.HtmlElement).Nodes.FindByName("td").Count > 0) Then
                    Dim eleTd As HtmlParser.HtmlElement = CType(CType(node, HtmlParser.HtmlElement).Nodes.FindByName("td"), HtmlParser.HtmlElementIndexer)(0)
                    _PrevClose = GetNumberValue(eleTd)
                ElseIf (name.Text.Contains("Yield") And CType(node, HtmlParser.HtmlElement).Nodes.FindByName("td").Count > 0) Then
                    Dim eleTd As HtmlParser.HtmlElement = CType(CType(node, HtmlParser.HtmlElement).Nodes.FindByName("td"), HtmlParser.HtmlElementIndexer)(0)
                    ' GetValue keeps the cell as text, so "2.15%" is stored as "2.15%". A cell
                    ' containing "N/A" gives an empty string.
                    _Yield = GetValue(eleTd)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Only the "Total Assets:" and "YTD Return:" rows are read here. A "Prev Close:" or "Yield"
    ''' row in this table is ignored.
    ''' </summary>
    Private Sub _initSecondTable(ByRef s As HtmlParser.HtmlElement)
        If (s Is Nothing) Then
            Return
        End If
        For Each node As HtmlParser.HtmlNode In s.Nodes
            Dim name As HtmlParser.HtmlElement = CType(CType(node, HtmlParser.HtmlElement).Nodes.FindByName("th"), HtmlParser.HtmlElementIndexer)(0)
            If (Not name Is Nothing) Then
                ' GetValue strips " B" and " M", so "12.3 B" is stored as "12.3" and the unit is
                ' lost.
                If (name.Text.Contains("Total Assets:") And CType(node, HtmlParser.HtmlElement).Nodes.FindByName("td").Count > 0) Then
                    Dim eleTd As HtmlParser.HtmlElement = CType(CType(node, HtmlParser.HtmlElement).Nodes.FindByName("td"), HtmlParser.HtmlElementIndexer)(0)
                    _NetAssets = GetValue(eleTd)
                ElseIf (name.Text.Contains("YTD Return:") And CType(node, HtmlParser.HtmlElement).Nodes.FindByName("td").Count > 0) Then
                    Dim eleTd As HtmlParser.HtmlElement = CType(CType(node, HtmlParser.HtmlElement).Nodes.FindByName("td"), HtmlParser.HtmlElementIndexer)(0)
                    ' This follows the same text path as the assets row, so "5.40%" stays "5.40%"
                    ' and the B and M stripping also applies.
                    _YtdReturn = GetValue(eleTd)
                End If
            End If
        Next
    End Sub
#End Region
End Class
End Namespace
