' Turns one HTML table row of sixteen td cells into a quote. Each cell is read by its position
' into the properties inherited from RealTimeQuote, whose setters are Protected, plus a share
' count held only here. CreateQuote drives the work and hands each cell to a small Create helper.
' A helper returns 0 or an empty string when its cell is Nothing, so a missing cell does not stop
' the rest of the row.
Imports HtmlParser

Namespace Api.Data
    Public Class MsnSnapShotQuote
        Inherits RealTimeQuote
        ''' <summary>
        ''' Written only by CreateQuote from cell 15, and stays 0 when the row does not have exactly
        ''' 16 cells.
        ''' </summary>
        Private m_SharesOut As Decimal
        Public ReadOnly Property SharesOut() As Decimal
            Get
                Return m_SharesOut
            End Get
        End Property
        ''' <summary>
        ''' row must not be Nothing. Only a row with exactly 16 cells is read; any other count leaves
        ''' every property, Name included, at its default. Cells 1 and 2 are never read.
        ''' </summary>
        Friend Sub CreateQuote(ByRef row As HtmlElement, ByRef symbol As String)
            ' Cells are found by the td name under row, and their positions, not any header text,
            ' decide which property each one fills.
            Dim cells As HtmlNodeCollection = row.Nodes.FindByName(MyLiterals.td)
            If cells.Count = 16 Then
                Dim nameCell As HtmlElement = CType(cells(0), HtmlElement)
                ' FullName is the text of the first child of cell 0, and it keeps its earlier
                ' value when that cell or that child is missing.
                If nameCell IsNot Nothing AndAlso nameCell.FirstChild IsNot Nothing Then Me.FullName = CreateName(CType(nameCell.FirstChild, HtmlElement))
                ' Name comes from the caller's symbol, not from the row.
                Me.Name = symbol
                Me.Last = CreatePrice(CType(cells(3), HtmlElement))
                Me.PreviousClose = CreatePrice(CType(cells(4), HtmlElement))
                Me.High = CreatePrice(CType(cells(5), HtmlElement))
                Me.Low = CreatePrice(CType(cells(6), HtmlElement))
                Me.Volume = CreatePrice(CType(cells(7), HtmlElement))
                ' Change and PercentChange stay as source text, and a cell equal to
                ' MyLiterals.vsNoChange becomes an empty string.
                Me.Change = CreateChange(CType(cells(8), HtmlElement))
                Me.PercentChange = CreateChange(CType(cells(9), HtmlElement))
                ' Cell 11 is passed first and cell 10 second. If cell 10 holds "26.26" and cell 11
                ' holds "32.95", the result is "32.95", then the separator, then "26.26".
                Me.FivtyTwoWeekRange = CreateFivtyTwoWeekRange(CType(cells(11), HtmlElement), CType(cells(10), HtmlElement))
                Me.MarketCap = CreateMarketCap(CType(cells(12), HtmlElement))
                Me.Eps = CreatePrice(CType(cells(13), HtmlElement))
                Me.PE = CreatePrice(CType(cells(14), HtmlElement))
                m_SharesOut = CreatePrice(CType(cells(15), HtmlElement))
            End If
        End Sub
        Private Function CreateName(ByRef s As HtmlElement) As String
            Dim result As String = String.Empty
            If s IsNot Nothing Then
                result = s.Text
            End If
            Return result
        End Function
        Private Function CreatePrice(ByRef s As HtmlElement) As Decimal
            Dim result As Decimal = 0
            If s IsNot Nothing Then
                ' Volume, EPS, P/E and the share count all take this same Utils.ToNumber path as
                ' the prices.
                result = Utils.ToNumber(s.Text)
            End If
            Return result
        End Function
        Private Function CreateChange(ByRef s As HtmlElement) As String
            Dim result As String = String.Empty
            If s IsNot Nothing Then
                If s.Text = MyLiterals.vsNoChange Then
                    result = String.Empty
                Else
                    result = s.Text
                End If
            End If
            Return result
        End Function
        Private Function CreateFivtyTwoWeekRange(ByRef s As HtmlElement, ByRef e As HtmlElement) As String
            Dim result As String = String.Empty
            ' Either cell being Nothing yields an empty string rather than half a range.
            If s IsNot Nothing And e IsNot Nothing Then
                result = s.Text & MyLiterals.vsRangeSeparator & e.Text
            End If
            Return result
        End Function
        Private Function CreateTitle(ByRef s As HtmlElement) As String
            Dim result As String = String.Empty
            If s IsNot Nothing Then
                result = s.Text
            End If
            Return result
        End Function
        Private Function CreateMarketCap(ByRef s As HtmlElement) As String
            Dim result As String = String.Empty
            If s IsNot Nothing Then
                result = s.Text
                ' Replace removes every occurrence of the suffix, not only a trailing one, and
                ' keeps the rest of the text as it is.
                result = result.Replace(MyLiterals.vsMarketCapSuffix, String.Empty)
            End If
            Return result
        End Function
    End Class
End Namespace
